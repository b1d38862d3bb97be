' Validates a currency-exchange transfer entered on the form and then rewrites its double-entry
' postings in the partitadoppia table. Command1_Click runs every check first, deletes the rows
' held under the form's transaction numbers for the site, and then calls the saving routines in a
' fixed order, negating the amounts around the first pair of calls. It finishes by writing one
' link row in partitadoppiaCollegate and closing the form. The other handlers fill the project and
' currency combos, store the chosen currency ids in C_ValutaSC and C_ValutaC, and move focus
' between fields. The shared string sql is rebuilt by each method before it is used.
Option Explicit On
Partial Friend Class TransfersHQCambiaValutaIECorr
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DcDCambio gets focus when an exchange difference is typed but no difference account is set.
    ''' DcSpese gets focus when bank charges are typed but no charges account is set.
    ''' </summary>
    Public WithEvents DcDCambio As System.Windows.Forms.ComboBox
    Public WithEvents DcSpese As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Any run-time error jumps to Condlerr, which shows the message and resumes at Chiudi, so the
    ''' form closes after both a completed save and a failed one.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Dim C_DataFattura As Date
        Dim DataAttuale As Date
        On Error GoTo Condlerr
        'diamo per scontato che non serve fare l' aggiornamento di progetto questo dovrebbe esserle costante
        If IsDate(Iddate.Text) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If


        ' The exchange difference is optional, but once it is typed its account C_ContoDiffC must
        ' be set.
        If IsNt(C_ContoDiffC) = True And IsNt(DiffCambioCambiati.Text) = False Then
            DcDCambio.Focus()
            Exit Sub
        End If


        If IsNt(C_ProgettoRendiconto) = True Then
            DcProgetto.Focus()
            Exit Sub
        End If
        If IsNt(Descrizione.Text) = True Then
            Descrizione.Focus()
            Exit Sub
        End If


        If IsNt(C_progetto_Crendiconto_C) = True Then
            DcProgetto.Focus()
            Exit Sub
        End If
        If IsNt(C_ContoTransfers) = True Then
            Iddate.Focus()
            Exit Sub
        End If

        If IsNt(C_contobanca) = True Then
            DCBanca1.Focus()
            Exit Sub
        End If
        If IsNt(C_ContoBanca_C) = True Then
            DCBanca1.Focus()
            Exit Sub
        End If


        If IsNt(Descrizione.Text) = True Then
            Descrizione.Focus()
            Exit Sub
        End If
        ' Both rates must be numeric and non-blank before the date checks run.
        If IsNumeric(ExchangeRate.Text) = False Then
            AmountInCurrency.Focus()
            Exit Sub
        End If
        If IsNumeric(ExchangeRate_C.Text) = False Then
            Grossbirr.Focus()
            Exit Sub
        End If
        If IsNt(ExchangeRate.Text) = True Then
            AmountInCurrency.Focus()
            Exit Sub
        End If
        If IsNt(ExchangeRate_C.Text) = True Then
            Grossbirr.Focus()
            Exit Sub
        End If
        ' Both date variables take the same typed date, and ControllaDate checks it twice within
        ' Sede_Passaggio: once against C_ProgettoRendiconto and once against
        ' C_progetto_Crendiconto_C.
        C_DataFattura = Iddate.Text
        DataAttuale = Iddate.Text
        If ControllaDate(C_DataFattura, DataAttuale, C_ProgettoRendiconto, Sede_Passaggio) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        DataAttuale = Iddate.Text
        C_DataFattura = Iddate.Text
        If ControllaDate(DataAttuale, C_DataFattura, C_progetto_Crendiconto_C, Sede_Passaggio) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If


        ' A rate that is numeric but equal to zero, such as "0,00", is rejected here as
        ' incomplete.
        If (IsNumeric(ExchangeRate.Text) = False) Or ExchangeRate.Text = 0 Then
            MsgBox(S_NonCompleto)
            AmountInCurrency.Focus()
            Exit Sub
        End If
        If (IsNumeric(ExchangeRate_C.Text) = False) Or ExchangeRate_C.Text = 0 Then
            MsgBox(S_NonCompleto)
            AmountInCurrency.Focus()
            Exit Sub
        End If

        If (IsNumeric(NetTransferred.Text) = False) Or IsNt(NetTransferred.Text) = True Then
            MsgBox(S_NonCompleto)
            NetTransferred.Focus()
            Exit Sub
        End If
        If (IsNumeric(NetTransferred.Text) = False) Or IsNt(NetTransferred.Text) = True Then
            MsgBox(S_NonCompleto)
            NetTransferred.Focus()
            Exit Sub
        End If
        ' Bank charges are optional, but once they are entered C_ContoSpese_C must be set.
        If (IsNt(Bankcharges.Text) = False) And IsNt(C_ContoSpese_C) Then
            MsgBox(S_NonCompleto)
            DcSpese.Focus()
            Exit Sub
        End If

        If IsNt(C_ValutaSC) = True Then
            MsgBox(S_NonCompleto)
            DataCombo1.Focus()
            Exit Sub
        End If
        ' A missing or non-numeric Importo_cambiato is tolerated only when C_ValutaSC equals 1001.
        If IsNumeric(Importo_cambiato) = False Or IsNt(Importo_cambiato) = True Then
            If Not C_ValutaSC = 1001 Then
                MsgBox(S_NonCompleto)
                NetTransferred.Focus()
                Exit Sub
            End If
        End If
        If (IsNumeric(Grossbirr.Text) = False) Or IsNt(Grossbirr.Text) = True Then
            MsgBox(S_NonCompleto)
            Grossbirr.Focus()
            Exit Sub
        End If
        If (IsNumeric(received.Text) = False) Or IsNt(received.Text) = True Then
            MsgBox(S_NonCompleto)
            received.Focus()
            Exit Sub
        End If
        If IsNt(C_ValutaC) Then
            MsgBox(S_NonCompleto)
            Exit Sub
        End If

        If IsNt(C_ValutaC) Then
            MsgBox(S_NonCompleto)
            Exit Sub
        End If
        If IsNt(C_ValutaSC) Then
            MsgBox(S_NonCompleto)
            Exit Sub
        End If
        ' Both currency ids must be numeric before the save starts.
        If IsNumeric(C_ValutaC) = False Or IsNumeric(C_ValutaSC) = False Then
            MsgBox(S_SelCurr)
            Exit Sub
        End If
        ' These five numbers are concatenated straight into the SQL below, so each must be blank
        ' or a whole number.
        If Not IsNumeroTransazione(Numerotransazione_C.Text) Or Not IsNumeroTransazione(Numerotransazione_S.Text) _
            Or Not IsNumeroTransazione(NumeroTransazioneGcC.Text) Or Not IsNumeroTransazione(NumeroTransazioneGcS.Text) _
            Or Not IsNumeroTransazione(Numerotransazione_D.Text) Then
            MsgBox(S_NonCompleto)
            Exit Sub
        End If
        'muove la causale se c'è
        sql = "delete  from partitadoppia"
        ' Starting from "1 = 0" lets each present number be appended with "or". With C=120 and
        ' S=121 the clause reads "(1 = 0 or numerotransazione = 120 or numerotransazione = 121)
        ' and idsede = ...". If all five are blank, the clause matches nothing.
        sql = sql & vbCrLf & " where (1 = 0"
        If IsNt(Numerotransazione_C.Text) = False Then
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione = " & Numerotransazione_C.Text
        End If
        If IsNt(Numerotransazione_S.Text) = False Then
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione = " & Numerotransazione_S.Text
        End If

        If IsNt(NumeroTransazioneGcC.Text) = False Then
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione = " & NumeroTransazioneGcC.Text
        End If
        If IsNt(NumeroTransazioneGcS.Text) = False Then
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione = " & NumeroTransazioneGcS.Text
        End If
        If IsNt(Numerotransazione_D.Text) = False Then
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione = " & Numerotransazione_D.Text
        End If
        sql = sql & vbCrLf & " ) and idsede = " & Sede_Passaggio
        ' The rows held under these numbers for this site are removed before the saving routines
        ' below run.
        EseguiSqlComm(sql)

        'RIPORTA GIù L'IMPORTO CAMBIATO
        If IsNt(Importo_cambiato) Then Importo_cambiato = AmountInCurrency.Text + 0
        ' Each value is taken from its field only when still empty. The "+ 0" turns the field text
        ' into a number.
        If IsNt(Parziale_Euro_Cambiato) Then Parziale_Euro_Cambiato = NetTransferred.Text + 0
        'SCAMBIO AMOUNT IN CURRENCY DA POSITIVO A NEGAVO Lgg
        AmountInCurrency.Text = FormatNumber((AmountInCurrency.Text * -1), 2)
        NetTransferred.Text = FormatNumber(NetTransferred.Text * -1, 2)
        ' Aggiorna_Lgg and Salvataggio run while AmountInCurrency and NetTransferred are negated,
        ' for example 1.000,00 shown as -1.000,00. Running them after the flip below would give
        ' them positive amounts.
        Aggiorna_Lgg()
        Salvataggio()
        'SCAMBIO AMOUNT IN CURRENCY DA NEGATIVO A POSITIVO  lgg_c..!!
        AmountInCurrency.Text = FormatNumber((AmountInCurrency.Text * -1), 2)
        ' This second negation restores the positive amounts, so Aggiorna_Lgg_C and the three
        ' SalvaRiga routines see the values as typed.
        NetTransferred.Text = FormatNumber(NetTransferred.Text * -1, 2)
        Aggiorna_Lgg_C()
        SalvaRiga()
        SalvaRigaS()
        SalvaRigaOneri()
        ' An exchange-difference posting is made only when a difference was entered. Otherwise the
        ' exchange-difference postings under its transaction number are removed.
        If Not IsNt(DiffCambioCambiati.Text) Then
            ' Aggiorna_LggDiffCambi runs only when a difference is typed. Otherwise the rows
            ' described as 'Differenze cambio' under Numerotransazione_D are deleted, and only
            ' when that number is present.
            Aggiorna_LggDiffCambi()
        Else
            If Not IsNt(Numerotransazione_D.Text) Then
                EseguiSqlComm("delete from partitadoppia where idsede = " & Sede_Passaggio & " and numerotransazione =" & Numerotransazione_D.Text & " and description = 'Differenze cambio'")
            End If
        End If
        ' Salvataggio_C and Aggiorna_Lgg_Sede run after all the rows above have been saved.
        Salvataggio_C() ' 'qui non va in 0hms è giusto così
        Aggiorna_Lgg_Sede()
        'partita doppia sede
        Dim rrcomc As New ADODB.Recordset
        ' The link row is looked up by matching each present number against all four number
        ' columns, so it is found whichever column stored that number.
        sql = "select * from partitadoppiaCollegate"
        sql = sql & vbCrLf & " where (1 = 0"
        If IsNt(Numerotransazione_C.Text) = False Then
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione = " & Numerotransazione_C.Text
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione1 = " & Numerotransazione_C.Text
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione2 = " & Numerotransazione_C.Text
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione3 = " & Numerotransazione_C.Text
        End If

        If IsNt(NumeroTransazioneGcC.Text) = False Then
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione = " & NumeroTransazioneGcC.Text
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione1 = " & NumeroTransazioneGcC.Text
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione2 = " & NumeroTransazioneGcC.Text
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione3 = " & NumeroTransazioneGcC.Text
        End If
        If IsNt(NumeroTransazioneGcS.Text) = False Then
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione = " & NumeroTransazioneGcS.Text
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione1 = " & NumeroTransazioneGcS.Text
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione2 = " & NumeroTransazioneGcS.Text
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione3 = " & NumeroTransazioneGcS.Text
        End If

        If IsNt(Numerotransazione_S.Text) = False Then
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione = " & Numerotransazione_S.Text
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione1 = " & Numerotransazione_S.Text
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione2 = " & Numerotransazione_S.Text
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione3 = " & Numerotransazione_S.Text
        End If

        If IsNt(Sede_Passaggio) Then
            sql = sql & vbCrLf & " ) and idsede = " & Sede_Passaggio
        Else
            sql = sql & vbCrLf & " ) and idsede = " & Sede_Passaggio
        End If
        ' A keyset cursor with pessimistic locking lets the row be edited. When nothing matches a
        ' new row is added, and when several rows match only the first is changed.
        rrcomc.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcomc.EOF Then
            rrcomc.AddNew()
        End If
        ' The form name is written only on a row that has none, cut to 100 characters.
        If IsNt(rrcomc.Fields("Form").Value) Then
            rrcomc.Fields("Form").Value = Strings.Left(Me.Name, 100)
        End If

        ' All four columns are reset to 0 and then filled in a fixed mapping: S goes to
        ' numerotransazione, GcS to 1, C to 2 and GcC to 3. A blank number leaves 0 in its column.
        rrcomc.Fields("numerotransazione").Value = 0
        rrcomc.Fields("NumeroTransazione1").Value = 0
        rrcomc.Fields("NumeroTransazione2").Value = 0
        rrcomc.Fields("NumeroTransazione3").Value = 0
        If IsNt(Numerotransazione_S.Text) = False Then
            rrcomc.Fields("numerotransazione").Value = Numerotransazione_S.Text
        End If
        If IsNt(NumeroTransazioneGcS.Text) = False Then
            rrcomc.Fields("NumeroTransazione1").Value = NumeroTransazioneGcS.Text
        End If
        If IsNt(Numerotransazione_C.Text) = False Then
            rrcomc.Fields("NumeroTransazione2").Value = Numerotransazione_C.Text
        End If
        If IsNt(NumeroTransazioneGcC.Text) = False Then
            rrcomc.Fields("NumeroTransazione3").Value = NumeroTransazioneGcC.Text
        End If
        ' When Sede_Passaggio is empty, the row falls back to Id_SedeGlobale.
        If IsNt(Sede_Passaggio) Then
            rrcomc.Fields("idsede").Value = Id_SedeGlobale
        Else
            rrcomc.Fields("idsede").Value = Sede_Passaggio
        End If
        rrcomc.Update()
        rrcomc.Close()
        rrcomc = Nothing
        ' E_UpdateDataFattura is the last step before the form closes.
        E_UpdateDataFattura()
        'chiude pagina
Chiudi:
        Me.Close()
        Exit Sub
        '========================gestore errori
Condlerr:
        MsgBox(Err.Description)
        Resume Chiudi
    End Sub

    Private Sub Azzera()


    End Sub

    ''' <summary>
    ''' A blank value counts as valid because these numbers are optional. Otherwise the text must
    ''' parse as a Long with the Integer style in the invariant culture: "120", " 120 " and "-5"
    ''' pass, while "12.0" and "1,2" fail.
    ''' </summary>
    Private Function IsNumeroTransazione(ByVal valore As String) As Boolean
        Dim numero As Long
        If IsNt(valore) Then Return True
        Return Long.TryParse(valore, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, numero)
    End Function

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Stores the chosen currency id in C_ValutaSC, which the save checks read. The combo text is
    ''' then replaced with that currency's description from the valute table.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_ValutaSC = DataCombo1.SelectedValue

        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        If Not IsNt(C_ValutaSC) Then DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        AmountInCurrency.Focus()

    End Sub


    ''' <summary>
    ''' Errors are ignored so that a failed description lookup does not stop the field from taking
    ''' focus. The whole text is then selected for overtyping.
    ''' </summary>
    Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
        On Error Resume Next
        If Not IsNt(C_ValutaSC) Then
            DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        End If
        DataCombo1.Select(0, Len(DataCombo1.Text))
    End Sub

    ''' <summary>
    ''' Tab (9) always moves on to the amount. Enter (13) is swallowed and moves on only once a
    ''' currency is stored in C_ValutaSC.
    ''' </summary>
    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        If Asc(e.KeyChar) = 9 Then
            AmountInCurrency.Focus()
            Exit Sub
        End If
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            If Not IsNt(C_ValutaSC) Then
                AmountInCurrency.Focus()
                Exit Sub
            End If
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Works like DataCombo1_Enter, but uses the second currency, C_ValutaC.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        If Not IsNt(C_ValutaC) Then
            DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_ValutaC)
        End If
        DataCombo2.Select(0, Len(DataCombo2.Text))
    End Sub

    Private Sub DcProgetto1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto1.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Dividing KeyData by &H10000 leaves only the Shift, Ctrl and Alt bits, so a value of 0
        ' means the key was pressed alone.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        'TEXT GOING TO MODIFY

        'f8
        If KeyCode = 119 And Shift = 0 Then
            ' F8 (119) filters the projects by the typed text, while F9 (120) below loads them
            ' all. Both fill DcProgetto1 and DcProgetto with the same query.
            sql = "Select id,titolobreve from progetti"
            ' The query was just set without a "where", so control always appends " where " and
            ' jumps to label 5.
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo 5
            End If
            sql = sql & vbCrLf & " and "
5:
            ' The typed text passes through Controlla_Likestringa before it goes into the LIKE
            ' pattern. Only projects with chiuso 0 or null are listed here, and F9 does not apply
            ' this filter.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto1.Text) & "%' "

            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            'carica valore
            On Error Resume Next

            ' After the reload, the text shows the title of the project stored in
            ' C_progetto_Crendiconto_C, and errors in that lookup are ignored.
            DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
            DcProgetto1.Select(0, Len(DcProgetto1.Text))
        End If
        'f9
        If KeyCode = 120 And Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            'carica valore
            On Error Resume Next
            On Error Resume Next

            DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
            DcProgetto1.Select(0, Len(DcProgetto1.Text))
        End If

    End Sub

    Private Sub Descrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Enter
        ' Selects the whole description so that typing replaces it.
        Descrizione.Select(0, Len(Descrizione.Text))

    End Sub

    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Tab and Enter are swallowed here, and focus moves to DcProgetto1 only once a description
        ' has been entered.
        If KeyAscii = 9 Or KeyAscii = 13 Then
            eventArgs.Handled = True
            If Not IsNt(Descrizione.Text) Then
                DcProgetto1.Focus()
            End If
        End If
    End Sub

End Class
