' Handles a form that records a compensating transfer between two projects, each with its own bank
' account, rate and transaction numbers. The Save button checks dates, ids and amounts, then
' deletes the double-entry rows already stored under this form's transaction numbers for the
' current site. It then calls the save helpers in a fixed order, first with the amount fields
' negated and then with them restored. Last, it adds or updates one row in partitadoppiaCollegate
' that ties the transaction numbers together, and closes the form. The remaining handlers fill the
' currency and project pickers and work out the exchange rate and the exchange difference from the
' entered amounts.
Imports System.Data.SqlClient
Imports ADODB
Partial Friend Class TransfersHQCompensazioniCorr
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Runs a chain of checks; each failed check moves focus to a related control and exits before
	''' anything is written. A save happens only in the final Else branch, once both currency ids
	''' are present and numeric.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		
		' A runtime error jumps to ErrH, which shows the message and then closes the form.
		On Error GoTo ErrH
        
        ' The later CDate(Iddate.Text) calls depend on this check, so the date must parse before
        ' anything else uses it.
        If Not IsDate(Iddate.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        
        
        ' An exchange difference may only be entered once a difference account is chosen in
        ' DcDCambio.
        If IsNt(C_ContoDiffC) And Not IsNt(DiffCambioCambiati.Text) Then
            DcDCambio.Focus()
            Exit Sub
        End If
        
        
        ' The project, transfer account and bank account ids are required on both sides. A missing
        ' id only moves focus to its picker and shows no message.
        If IsNt(C_ProgettoRendiconto) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        
        
        If IsNt(Descrizione.Text) Then
            Descrizione.Focus()
            Exit Sub
        End If
        
        
        
        If IsNt(C_progetto_Crendiconto_C) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        
        
        
        If IsNt(C_ContoTransfers) Then
            Iddate.Focus()
            Exit Sub
        End If
       
        
        
        If IsNt(C_contobanca) Then
            DCBanca1.Focus()
            Exit Sub
        End If
        
        
        
        If IsNt(C_ContoBanca_C) Then
            DCBanca1.Focus()
            Exit Sub
        End If
       
        
        
        If IsNt(Descrizione.Text) Then
            Descrizione.Focus()
            Exit Sub
        End If
        
        ' Or evaluates both of its operands, so the later "= 0" comparisons on these rates would
        ' raise a conversion error on non-numeric text. These earlier tests make sure the text is
        ' numeric before that point.
        If Not IsNumeric(ExchangeRate.Text) Then
            AmountInCurrency.Focus()
            Exit Sub
        End If
        
        If Not IsNumeric(ExchangeRate_C.Text) Then
            grossbirr.Focus()
            Exit Sub
        End If
        
        
        If IsNt(ExchangeRate.Text) Then
            AmountInCurrency.Focus()
            Exit Sub
        End If
        
        
        If IsNt(ExchangeRate_C.Text) Then
            grossbirr.Focus()
            Exit Sub
        End If
        
        ' The same date is passed as both start and end, and it is checked against both projects
        ' for Sede_Passaggio.
        If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Sede_Passaggio) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        
        If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_progetto_Crendiconto_C, Sede_Passaggio) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        
        ' A rate that parses to zero, such as "0,000000", counts as incomplete.
        If Not IsNumeric(ExchangeRate.Text) Or (ExchangeRate.Text = 0) Then
            MsgBox(S_NonCompleto)
            AmountInCurrency.Focus()
            Exit Sub
        End If
	
        If Not IsNumeric(ExchangeRate_C.Text) Or (ExchangeRate_C.Text = 0) Then
            MsgBox(S_NonCompleto)
            AmountInCurrency.Focus()
            Exit Sub
        End If
        
        If Not IsNumeric(NetTransferred.Text) Or IsNt(NetTransferred.Text) Then
            MsgBox(S_NonCompleto)
            NetTransferred.Focus()
            Exit Sub
        End If
            
		
        If Not IsNumeric(NetTransferred.Text) Or IsNt(NetTransferred.Text) Then
            MsgBox(S_NonCompleto)
            NetTransferred.Focus()
            Exit Sub
        End If
        
		' Bank charges need a charges account. If Bankcharges is empty, no account is required.
		If Not IsNt(Bankcharges.Text) And IsNt(C_ContoSpese_C) Then
            
            MsgBox(S_NonCompleto)
            DcSpese.Focus()
            Exit Sub
        End If
		
        If IsNt(C_ValutaSC) Then
            MsgBox(S_NonCompleto)
            DataCombo1.Focus()
            
            Exit Sub
        End If
        
        ' The converted amount may be empty or non-numeric only when C_ValutaSC equals 1001.
        If Not IsNumeric(Importo_cambiato) Or IsNt(Importo_cambiato) Then
            If C_ValutaSC <> 1001 Then
                MsgBox(S_NonCompleto)
                NetTransferred.Focus()
                Exit Sub
            End If
        End If
        
        
        ' The gross amount and the received amount must both be filled in with numbers.
        If Not IsNumeric(grossbirr.Text) Or IsNt(grossbirr.Text) Then
            MsgBox(S_NonCompleto)
            grossbirr.Focus()
            Exit Sub
        End If
                
        If Not IsNumeric(received.Text) Or IsNt(received.Text) Then
            MsgBox(S_NonCompleto)
            received.Focus()
            Exit Sub
            
            
        End If
        ' Only the Else branch saves. The other branches show a message and leave the form open
        ' with its values intact.
        If IsNt(C_ValutaC) Then
            MsgBox(S_NonCompleto)
        ElseIf IsNt(C_ValutaC) Then
            MsgBox(S_NonCompleto)
        ElseIf IsNt(C_ValutaSC) Then
            MsgBox(S_NonCompleto)
            
        ElseIf Not IsNumeric(C_ValutaC) Or Not IsNumeric(C_ValutaSC) Then
            MsgBox(S_SelCurr)
        Else
            
            ' Removes every double-entry row under the two main transaction numbers, plus the
            ' optional GcC, GcS and D numbers, so the save helpers below start from empty.
            ' Example: C=15, S=16, D=17 with both Gc boxes empty gives "where (numerotransazione =
            ' 15 or numerotransazione = 16 or numerotransazione = 17) and idsede = …".
            sql = "delete  from partitadoppia"
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " numerotransazione = " & NumeroSql(Numerotransazione_C.Text)
            sql = sql & vbCrLf & " or"
            
            sql = sql & vbCrLf & " numerotransazione = " & NumeroSql(Numerotransazione_S.Text)
            
            If Not IsNt(NumeroTransazioneGcC.Text) Then
                sql = sql & vbCrLf & " or"
                
                sql = sql & vbCrLf & " numerotransazione = " & NumeroSql(NumeroTransazioneGcC.Text)
            End If
            
            If Not IsNt(NumeroTransazioneGcS.Text) Then
                sql = sql & vbCrLf & " or"
                
                sql = sql & vbCrLf & " numerotransazione = " & NumeroSql(NumeroTransazioneGcS.Text)
            End If
            
            If Not IsNt(Numerotransazione_D.Text) Then
                sql = sql & vbCrLf & " or"
                
                sql = sql & vbCrLf & " numerotransazione = " & NumeroSql(Numerotransazione_D.Text)
            End If
            
            ' The closing parenthesis makes the idsede filter apply to every OR alternative, not
            ' just the last one.
            sql = sql & vbCrLf & " ) and idsede = " & Sede_Passaggio
            
            Call EseguiSqlComm(sql)
            ' Keeps the net amount with its entered sign before the fields are negated below.
            Parziale_Euro_Cambiato = CDbl(NetTransferred.Text)
            ' The first pair of helpers sees negated amounts, and the fields are restored before
            ' the _C helpers run. FormatNumber keeps two decimals, so 10.456 becomes -10.46 and
            ' then 10.46.
            AmountInCurrency.Text = FormatNumber(CDbl(AmountInCurrency.Text) * -1, 2)
            NetTransferred.Text = FormatNumber(CDbl(NetTransferred.Text) * -1, 2)
            Call Aggiorna_Lgg()
            Salvataggio()
            
            
            AmountInCurrency.Text = FormatNumber(CDbl(AmountInCurrency.Text) * -1, 2)
            NetTransferred.Text = FormatNumber(CDbl(NetTransferred.Text) * -1, 2)

            Aggiorna_Lgg_C()
            SalvaRiga()
            SalvaRigaS()
            SalvaRigaOneri()
            
            ' With no exchange difference, the rows under the D number are removed. This is
            ' skipped when D equals the C number, since that would delete rows just written under
            ' C.
            If Not IsNt(DiffCambioCambiati.Text) Then
                Call Aggiorna_LggDiffCambi()
            Else
                If Not IsNt(Numerotransazione_D.Text) And Not IsNt(Sede_Passaggio) Then
                    If Not Numerotransazione_D.Text = Numerotransazione_C.Text Then
                        Call EseguiSqlComm("delete from partitadoppia where idsede = " & Sede_Passaggio & " and numerotransazione =" & NumeroSql(Numerotransazione_D.Text))
                    End If
                End If
                
            End If
            Call Salvataggio_C()
            
            Call Aggiorna_Lgg_Sede()
            
            ' Looks for an existing link row that mentions any of the transaction numbers in any
            ' of its four number columns. It reuses the first match, or adds a row when there is
            ' none.
            With rrcd1
                sql = "select * from partitadoppiaCollegate"
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " numerotransazione = " & NumeroSql(Numerotransazione_C.Text)
                sql = sql & vbCrLf & " or"
                
                sql = sql & vbCrLf & " numerotransazione1 = " & NumeroSql(Numerotransazione_C.Text)
                sql = sql & vbCrLf & " or"
                
                sql = sql & vbCrLf & " numerotransazione2 = " & NumeroSql(Numerotransazione_C.Text)
                sql = sql & vbCrLf & " or"
                
                sql = sql & vbCrLf & " numerotransazione3 = " & NumeroSql(Numerotransazione_C.Text)
                
                If Not IsNt(NumeroTransazioneGcC.Text) Then
                    sql = sql & vbCrLf & " or"
                    
                    sql = sql & vbCrLf & " numerotransazione = " & NumeroSql(NumeroTransazioneGcC.Text)
                    
                    sql = sql & vbCrLf & " or"
                    
                    sql = sql & vbCrLf & " numerotransazione1 = " & NumeroSql(NumeroTransazioneGcC.Text)
                    
                    sql = sql & vbCrLf & " or"
                    
                    sql = sql & vbCrLf & " numerotransazione2 = " & NumeroSql(NumeroTransazioneGcC.Text)
                    
                    sql = sql & vbCrLf & " or"
                    
                    sql = sql & vbCrLf & " numerotransazione3 = " & NumeroSql(NumeroTransazioneGcC.Text)
                    
                End If
                
                If Not IsNt(NumeroTransazioneGcS.Text) Then
                    sql = sql & vbCrLf & " or"
                    
                    sql = sql & vbCrLf & " numerotransazione = " & NumeroSql(NumeroTransazioneGcS.Text)
                    
                    sql = sql & vbCrLf & " or"
                    
                    sql = sql & vbCrLf & " numerotransazione1 = " & NumeroSql(NumeroTransazioneGcS.Text)
                    
                    sql = sql & vbCrLf & " or"
                    
                    sql = sql & vbCrLf & " numerotransazione2 = " & NumeroSql(NumeroTransazioneGcS.Text)
                    
                    sql = sql & vbCrLf & " or"
                    
                    sql = sql & vbCrLf & " numerotransazione3 = " & NumeroSql(NumeroTransazioneGcS.Text)
                    
                End If
                
                sql = sql & vbCrLf & " or"
                
                sql = sql & vbCrLf & " numerotransazione = " & NumeroSql(Numerotransazione_S.Text)
                
                sql = sql & vbCrLf & " or"
                
                sql = sql & vbCrLf & " numerotransazione1 = " & NumeroSql(Numerotransazione_S.Text)
                
                sql = sql & vbCrLf & " or"
                
                sql = sql & vbCrLf & " numerotransazione2 = " & NumeroSql(Numerotransazione_S.Text)
                
                sql = sql & vbCrLf & " or"
                
                sql = sql & vbCrLf & " numerotransazione3 = " & NumeroSql(Numerotransazione_S.Text)
                
                ' Falls back to Id_SedeGlobale when no site was passed. The same rule at the
                ' idsede assignment below stores the row under the site it was searched in.
                If IsNt(Sede_Passaggio) Then
                    sql = sql & vbCrLf & " ) and idsede = " & Id_SedeGlobale
                Else
                    
                    sql = sql & vbCrLf & " ) and idsede = " & Sede_Passaggio
                End If
                
                ' A keyset cursor with pessimistic locking lets the found row be edited and
                ' written back in place.
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If .EOF Then
                    .AddNew()
                End If
                ' Form is set only on new rows or rows where it is empty, so an existing value is
                ' kept.
                If IsNt(.Fields("Form").Value) Then
                    .Fields("Form").Value = "TransfersHQCompensazioni"
                End If
                
                ' All four columns are reset to 0 first, so a number that is now empty does not
                ' keep a value from an earlier save.
                .Fields("numerotransazione").Value = 0
                
                .Fields("NumeroTransazione1").Value = 0
                
                .Fields("NumeroTransazione2").Value = 0
                
                .Fields("NumeroTransazione3").Value = 0
                
                ' Column mapping: S goes to numerotransazione, GcS to NumeroTransazione1, C to
                ' NumeroTransazione2 and GcC to NumeroTransazione3.
                If Not IsNt(Numerotransazione_S.Text) Then
                    .Fields("numerotransazione").Value = Numerotransazione_S.Text
                End If
                If Not IsNt(NumeroTransazioneGcS.Text) Then
                    .Fields("NumeroTransazione1").Value = NumeroTransazioneGcS.Text
                End If
                If Not IsNt(Numerotransazione_C.Text) Then
                    .Fields("NumeroTransazione2").Value = Numerotransazione_C.Text
                End If
                If Not IsNt(NumeroTransazioneGcC.Text) Then
                    .Fields("NumeroTransazione3").Value = NumeroTransazioneGcC.Text
                End If
                
                If IsNt(Sede_Passaggio) Then
                    .Fields("idsede").Value = Id_SedeGlobale
                Else
                    .Fields("idsede").Value = Sede_Passaggio
                End If
                .Update()
                .Close()
            End With
            Call E_UpdateDataFattura()
' Both the normal path and the error path end here, so the form closes either way.
L0:
            Close()
            
            Exit Sub
ErrH:
            MsgBox(Err.Description)

            Resume L0
        End If

    End Sub
    
    Private Sub Azzera()
        
       
    End Sub
    
    ''' <summary>
    ''' Turns text into an integer string for SQL. CLng rounds halves to even and raises an error on
    ''' empty or non-numeric text, which in Command1_Click goes to ErrH. Invariant formatting gives
    ''' plain digits, e.g. 12345 becomes "12345".
    ''' </summary>
    Private Function NumeroSql(ByVal Testo As String) As String
        Return CLng(Testo).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
    
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Close()
    End Sub
    
    ''' <summary>
    ''' Stores the chosen currency id in C_ValutaSC, which the Save checks read. A Nothing selection
    ''' keeps the previous id.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then Exit Sub
        C_ValutaSC = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        
        If Not IsNt(C_ValutaSC) Then AmountInCurrency.Focus()
        
    End Sub
	
    ''' <summary>
    ''' Selecting all the text on entry lets typing replace it.
    ''' </summary>
    Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
        With DataCombo1
            .Select(0, Len(DataCombo1.Text))
        End With
    End Sub
	
    ''' <summary>
    ''' Tab keeps focus on the combo. Enter moves on to the amount only once a currency has been
    ''' picked.
    ''' </summary>
    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        
        Dim KeyAscii As Short = Asc(e.KeyChar)
        
        If KeyAscii = 9 Then
            DataCombo1.Focus()
            
            Exit Sub
            
            
        End If
        
        If KeyAscii = 13 Then
            If Not IsNt(C_ValutaSC) Then AmountInCurrency.Focus()
            
            Exit Sub
            
        End If
        
    End Sub
	
    ''' <summary>
    ''' Reloads the text from the description in valute for the stored C_ValutaC, then selects it
    ''' all.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        
        If Not IsNt(C_ValutaC) Then
            DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_ValutaC)
        End If
        
        With DataCombo2
            .Select(0, Len(DataCombo2.Text))
        End With
    End Sub
    ''' <summary>
    ''' With Shift not held, F8 reloads both project pickers with open projects (chiuso 0 or null)
    ''' whose short title contains the typed text. F9 reloads them with every project. Both keys
    ''' then show the stored C_progetto_Crendiconto_C again.
    ''' </summary>
    Private Sub DcProgetto1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto1.KeyUp
        
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
           
            sql = "Select id,titolobreve from progetti"
            If InStr(1, sql, "where") <> 0 Then
                
                sql = sql & vbCrLf & " and "
                
	
            Else
                
                sql = sql & vbCrLf & " where "
                
                
            End If
            
            ' The typed text goes through Controlla_Likestringa before it is placed inside the
            ' '%…%' pattern.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto1.Text) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            
            Call CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")
            Call CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            
            ' From here on, errors are ignored, so a failing lookup leaves the newly loaded lists
            ' in place with no message.
            On Error Resume Next
            
            
            DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
            
            With DcProgetto1
                .Select(0, Len(.Text))
            End With
            
            

        End If
        ' Unlike F8, this list has no title filter and no chiuso filter.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            
            Call CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")
            Call CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            
            On Error Resume Next
            
            
            
            On Error Resume Next
            
            
            DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
            
            With DcProgetto1
                .Select(0, Len(.Text))
            End With
            

           
        End If
	
    End Sub
    Private Sub Descrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Enter
        With Descrizione
            .Select(0, Len(Descrizione.Text))
        End With
    End Sub
    ''' <summary>
    ''' Tab or Enter moves to the project picker only when a description is present. With an empty
    ''' description, focus stays here.
    ''' </summary>
    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 9 Or KeyAscii = 13 Then
            
            If IsNt(Descrizione.Text) Then
                
                
            Else
                DcProgetto1.Focus()
                
            End If
            
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Fills in the derived fields each time the difference box is entered. It first needs a
    ''' currency in DataCombo2 (not empty and not "Seleziona") and a gross amount; otherwise it
    ''' sends focus to the missing field.
    ''' </summary>
    Private Sub DiffCambioCambiati_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DiffCambioCambiati.Enter
        
        
        
        If IsNt(DataCombo2.Text) Then
            DataCombo2.Focus()
            Exit Sub
            
        End If
        
        If DataCombo2.Text = "Seleziona" Then
            DataCombo2.Focus()
            Exit Sub
            
        End If
        
        If IsNt(grossbirr.Text) Then
            grossbirr.Focus()
            Exit Sub
            
        End If
        
        
        ' With no or a zero converted amount, the rate defaults to 1.
        If IsNt(CambiatiInforEuro.Text) OrElse CDbl(CambiatiInforEuro.Text) = 0 Then
            ExchangeRate_C.Text = FormatNumber(1, 6)
            
            
            
        Else
            ' Rate = gross / converted, rounded to 6 decimals. For example, 57,000 / 1,000 gives
            ' 57.000000.
            ExchangeRate_C.Text = FormatNumber(System.Math.Round(CDbl(grossbirr.Text) / CDbl(CambiatiInforEuro.Text), 6), 6)
            
        End If
        
        
        ' An empty net amount takes the converted amount as its default, which makes the
        ' difference below 0.00.
        If IsNt(NetTransferred.Text) Then
            NetTransferred.Text = CambiatiInforEuro.Text
            
        End If
        
        
        
        If Not IsNt(NetTransferred.Text) Then
            ' Difference = net − converted. For example, a net of 1,020 and a converted amount of
            ' 1,000 give 20.00.
            DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)
            
        Else
            DiffCambioCambiati.Text = FormatNumber(0, 2)
        End If
        
        
        
        ' Selecting all the text lets the computed difference be overwritten by typing.
        With DiffCambioCambiati
            .Select(0, Len(DiffCambioCambiati.Text))
        End With
    End Sub
End Class
