' Saves one line of a VAT entry into the per-session temporary table NomeTemp and keeps the
' related form state in step. Salvataggio validates the inputs and then inserts or edits the row
' chosen by N_riga. The totals functions read the TraIva = 1 rows back from the same table.
' MemorizzaData moves the register's last purchase or sales date forward. The account combo
' handlers fill C_Conto from the VAT treatment type, the contact or a user pick, and Salvataggio
' then writes C_Conto into the row.
Imports System.Math
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Partial Friend Class I_IvaIntra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validation stops at the first failing check, sets Errore and focuses the offending field;
    ''' the save branch runs only when every check passes.
    ''' </summary>
    Private Sub Salvataggio()
        If IsNumeric(C_Valuta) = False Then
            MsgBox(S_SelCurr)

            DataCombo3.Enabled = True
            DataCombo3.Focus()
        End If
        If IsDate(Data.Text) = False Then
            MsgBox(S_WrongDate)
            Data.Focus()

            Errore = True
        ElseIf IsDate(Data_report.Text) = False Then
            MsgBox(S_WrongDate)
            Data_report.Focus()

            Errore = True

        ElseIf IsDate(DataFattura.Text) = False Then
            MsgBox(S_WrongDate)
            DataFattura.Focus()
            Errore = True
        ElseIf IsNumeric(Eurodepositi.Text) = False Then
            MsgBox(S_WrongAmount)
            Eurodepositi.Focus()

            Errore = True
        ElseIf IsNumeric(Europrelievi.Text) = False Then
            MsgBox(S_WrongAmount)
            Europrelievi.Focus()

            Errore = True

        ElseIf IsNt(C_traiva) Then
            MsgBox(S_NonCompleto)

            Errore = True
        ElseIf IsNt(tipoiva) Then
            MsgBox(S_NonCompleto)

            Errore = True
        ElseIf IsNt(C_Contatto) Then
            MsgBox(S_NonCompleto)

            Errore = True
        ElseIf IsNt(C_Conto) Then
            MsgBox(S_NonCompleto)

            Errore = True
        ElseIf IsNt(Eurodepositi.Text) And IsNt(Europrelievi.Text) And IsNt(ImportoDepositi.Text) And IsNt(ImportoPrelievi.Text) Then
            MsgBox(S_WrongAmount)

            Errore = True
        ElseIf IsNt(DescrizioneRiga.Text) Then
            MsgBox(S_NonCompleto)
            DescrizioneRiga.Focus()


            Errore = True

        ElseIf IsNt(C_Conto) Or IsNt(C_Valuta) Then
        Else

            ' An empty N_riga means a new row is appended; otherwise the existing row with that
            ' IDTransazione is opened and edited in place.
            If IsNt(N_riga) Then
                TblInput = "select * from  " & NomeTemp

                rrcd1.Open(TblInput, cn, adOpenKeyset, adLockOptimistic) 'aggiorna
                rrcd1.AddNew()

            Else
                TblInput = "select * from  " & NomeTemp & " where " & "IDTransazione" & "=" & N_riga
                rrcd1.Open(TblInput, cn, adOpenKeyset, adLockOptimistic) 'aggiorna
                rrcd1.MoveFirst()
            End If
            rrcd1.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd1.Fields("idsede").Value = Id_SedeGlobale
            rrcd1.Fields("dataTransazione").Value = Data.Text
            rrcd1.Fields("idconto").Value = C_Conto
            ' Group and project are looked up from the account just written, so idconto must be
            ' assigned before these two lines.
            rrcd1.Fields("IdGruppo").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)
            rrcd1.Fields("idprogetto").Value = Progetto_Collegato(rrcd1.Fields("idconto").Value)
            ' Descriptions of 61 or more characters are cut to their first 60; a 75-character text
            ' keeps characters 1 to 60.
            If Len(DescrizioneRiga.Text) < 61 Then
                rrcd1.Fields("Description").Value = DescrizioneRiga.Text
            Else
                rrcd1.Fields("Description").Value = Mid$(DescrizioneRiga.Text, 1, 60)
            End If
            rrcd1.Fields("idpagamento").Value = C_Pagamento
            rrcd1.Fields("Ref_Nr").Value = Ref_Nr.Text
            rrcd1.Fields("DataReport").Value = Data_report.Text
            rrcd1.Fields("IdValuta").Value = C_Valuta
            rrcd1.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            ' Empty foreign-currency amounts are stored as 0, while the euro amounts are stored
            ' exactly as typed.
            rrcd1.Fields("importoprelievi").Value = IIf(IsNt(ImportoPrelievi.Text), 0, ImportoPrelievi.Text)
            rrcd1.Fields("europrelievi").Value = Europrelievi.Text
            rrcd1.Fields("importodepositi").Value = IIf(IsNt(ImportoDepositi.Text), 0, ImportoDepositi.Text)
            rrcd1.Fields("eurodepositi").Value = Eurodepositi.Text

            rrcd1.Fields("SezIva").Value = Sezionale_Iva
            rrcd1.Fields("tipoiva").Value = tipoiva
            ' NumeroFattura is always written as 0 here, and the purchase invoice number is set
            ' only when one was entered.
            rrcd1.Fields("NumeroFattura").Value = 0
            If Not IsNt(NumeroFattura.Text) Then
                rrcd1.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
            End If


            rrcd1.Fields("DataFattura").Value = DataFattura.Text
            rrcd1.Fields("TraIva").Value = C_traiva

            ' The contact is stored only for treatment 1; other treatments leave idContatto as it
            ' was.
            If C_traiva = 1 Then
                rrcd1.Fields("idContatto").Value = C_Contatto
            End If
            If Not IsNt(Aliquota.Text) Then
                rrcd1.Fields("Aliquota").Value = Aliquota.Text
            End If
            If Not IsNt(Detrazione.Text) Then
                rrcd1.Fields("QuotaDeduzione").Value = FormatNumber(Detrazione.Text, 2)
            End If

            rrcd1.Fields("TassoCambio").Value = TassoCambio.Text

            ' A badge is attached only when the chosen account is flagged for badge use.
            If F_UsaBadge(rrcd1.Fields("idconto").Value) Then
                rrcd1.Fields("Badge").Value = F_Badge(C_Contatto)

            End If

            rrcd1.Update()

            rrcd1.Close()
            Dim xx As Double
            ' Tipo of the selected VAT treatment decides whether CaricaIva runs, which happens
            ' only for values strictly between 1 and 10.
            xx = CaricaValore("ivatrattamento", "Tipo", "IdAutoNumber", C_traiva)

            On Error Resume Next
            If xx > 1 And xx < 10 Then
                CaricaIva()


            End If

            Ridimensiona()
            Option12.Checked = True
            ' Resetting N_riga makes the next save append a new row instead of overwriting the one
            ' just edited.
            N_riga = 0
        End If


    End Sub

    ''' <summary>
    ''' Moves the register's last purchase date (types A, AR) or last sales date (V, VR, VD) forward
    ''' to Data, but never backward; other types change nothing.
    ''' </summary>
    Private Sub MemorizzaData()

        ' With Resume Next, a bad date or a missing register row makes the update skip silently.
        On Error Resume Next
        TblInput = " select * from ivasezionale where id = " & Sezionale_Iva

        rrcd0.Open(TblInput, cn, adOpenKeyset, adLockPessimistic)
        If Not rrcd0.EOF Then
            rrcd0.MoveFirst()
            If tipoiva = "A" Or tipoiva = "AR" Then 'if acquisti
                If CDate(Data.Text) > CDate(rrcd0.Fields("UltimaDataAcquisti").Value) Then
                    rrcd0.Fields("UltimaDataAcquisti").Value = Data.Text
                    rrcd0.Update()
                End If
            ElseIf tipoiva = "V" Or tipoiva = "VR" Or tipoiva = "VD" Then 'if vendite
                If CDate(Data.Text) > CDate(rrcd0.Fields("UltimaDatavendite").Value) Then
                    rrcd0.Fields("UltimaDatavendite").Value = Data.Text
                    rrcd0.Update()
                End If
            End If
        End If
        rrcd0.Close()
    End Sub

    ''' <summary>
    ''' Empties the totals temp table and resets the four balance boxes to zero text.
    ''' </summary>
    Private Sub Elimina_tmp()

        On Error Resume Next

        sql = "delete  from " & "templgg" & NomePc
        sql = "delete  from " & NomeTempTotali
        EseguiSqlComm(sql)

        Ridimensiona()
        Dare.Text = "0,00"
        avere.Text = "0,00"
        saldoeuro.Text = "0,00"
        Saldo1.Text = "0,00"

    End Sub
    ''' <summary>
    ''' Converts the entered foreign amount to euro using the rate valid on the report date. It
    ''' returns 0 when the date or currency is missing or no rate row matches.
    ''' </summary>
    Private Function Cambio() As Decimal

        Cambio = 0
        If IsDate(Data_report.Text) = False Then
            Exit Function
        End If
        If IsNt(Data_report.Text) Then
            Exit Function
        End If
        If IsNt(DataCombo3.Text) Then
            Exit Function
        End If
        Dim dd As Date
        dd = DateSerial(Year(Data_report.Text), Month(Data_report.Text), Microsoft.VisualBasic.DateAndTime.Day(Data_report.Text))

        sql = "select * from "
        ' The rate table is CambiUIC or CambiInfoEuro depending on F_UsaUic; both are queried for
        ' a period whose start and end include the date.
        If F_UsaUic() Then
            sql &= vbCrLf & " CambiUIC  "

        Else
            sql &= vbCrLf & " CambiInfoEuro  "
        End If
        sql &= vbCrLf & " where ("
        sql &= vbCrLf & " (inizio <" & StringaData(dd)
        sql &= vbCrLf & " or inizio = " & StringaData(dd) & ")"
        sql &= vbCrLf & " and  "
        sql &= vbCrLf & " (fine >" & StringaData(dd)
        sql &= vbCrLf & " or fine = " & StringaData(dd) & ")"
        sql &= vbCrLf & ") AND "
        sql &= vbCrLf & " ("
        sql &= vbCrLf & " isoValuta = '" & Replace(DataCombo3.Text, "'", "''")
        sql &= "' )"
        ' Newest period first, so the first row read is the most recent rate that applies.
        sql &= vbCrLf & " ORDER BY Inizio desc"

        Dim Importo As Decimal
        Dim TassoCambio As Decimal

        Importo = 0
        ' Only currency ids above 1001 use an amount; if both boxes are filled, the withdrawal
        ' amount wins because it is assigned last.
        If Not IsNt(ImportoDepositi.Text) And C_Valuta > 1001 Then
            Importo = ImportoDepositi.Text
        End If
        If Not IsNt(ImportoPrelievi.Text) And C_Valuta > 1001 Then
            Importo = ImportoPrelievi.Text
        End If

        rrcd30.Open(sql, cn, adOpenKeyset, adLockPessimistic)
        On Error Resume Next
        'Add 6 lug 2009 corregge blocco su datacosto errata
        If rrcd30.EOF Or rrcd30.BOF Then
            Cambio = 0
        Else

            If Not IsNt(rrcd30.Fields("Tasso").Value) Then
                ' The rate is scaled by 1,000,000 and rounded, keeping six decimals. For example,
                ' rate 1.2345 becomes 1234500, and 100 / 1234500 * 1000000 = 81.0045, which rounds
                ' to 81.00.
                TassoCambio = Round(rrcd30.Fields("Tasso").Value * 1000000)
            End If
            If IsNt(TassoCambio) Then
                Cambio = 0
            Else
                Cambio = Round((Importo + (0)) / TassoCambio * 1000000, 2)
            End If
        End If

        rrcd30.Close()

    End Function

    Private Function LeggiC_Totalefattura() As Decimal

        ' The sign of the total depends on the register type. For A and VR, withdrawals minus
        ' deposits; for V, VD, RA and AR, deposits minus withdrawals. Only rows with TraIva = 1 are
        ' summed.
        If tipoiva = "A" Or tipoiva = "VR" Then
            TblInput = "SELECT Sum([EuroPrelievi]-[EuroDepositi]) AS TotaleFattura FROM  " & NomeTemp & " WHERE ((( " & NomeTemp & ".TraIva)=1))"
        ElseIf tipoiva = "V" Or tipoiva = "VD" Or tipoiva = "RA" Or tipoiva = "AR" Then
            TblInput = "SELECT Sum([EuroDepositi]-[EuroPrelievi]) AS TotaleFattura FROM  " & NomeTemp & " WHERE ((( " & NomeTemp & ".TraIva)=1))"
        End If
        On Error GoTo L0
        rrcd21.Open(TblInput, cn, adOpenDynamic, adLockReadOnly)

        ' A SUM over no matching rows comes back as a null value, which is mapped to 0.
        LeggiC_Totalefattura = 0
        If Not rrcd21.EOF Then
            rrcd21.MoveFirst()

            If Not IsNt(rrcd21.Fields("TotaleFattura").Value) Then
                LeggiC_Totalefattura = rrcd21.Fields("TotaleFattura").Value
            Else
                LeggiC_Totalefattura = 0
            End If
        End If
        rrcd21.Close()
        Exit Function
L0:
        ' Errors are shown to the user and execution continues at the next line, so the function
        ' can still return 0.
        MsgBox(Err.Description)
        Resume Next


    End Function
    ''' <summary>
    ''' Returns True when the temp table holds at least one row with TraIva = 1.
    ''' </summary>
    Private Function F_TotaleFattura() As Boolean
        On Error GoTo L0
        F_TotaleFattura = False

        TblInput = "SELECT Traiva FROM  " & NomeTemp & " WHERE  " & NomeTemp & ".TraIva=1"

        rrcd21.Open(TblInput, cn, adOpenDynamic, adLockReadOnly)


        If Not rrcd21.EOF Then
            F_TotaleFattura = True
        End If
        rrcd21.Close()
        Exit Function
L0:
        MsgBox(Err.Description)
        Resume Next

    End Function

    Private Sub DCBItem_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCBItem.KeyUp
        ' The Delete key (key value 46) clears the chosen account.
        If eventArgs.KeyValue = 46 Then
            C_Conto = 0
            DCBItem.Text = ""
        Else


        End If
    End Sub

    Private Sub DCBitem_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then Exit Sub


        ' C_Conto follows the value member loaded by CaricaCB, so it holds an account id.
        C_Conto = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)

        If IsNt(C_Conto) Then
            Exit Sub
        End If
        Ref_Nr.Focus()

        Exit Sub

L0:
        MsgBox(Err.Description)
        Resume Next


    End Sub

    ''' <summary>
    ''' Fills the account combo on entry according to the selected treatment's Tipo, which is 0 when
    ''' no treatment is chosen.
    ''' </summary>
    Private Sub DCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        On Error Resume Next
        Dim xx As Double = 0
        If Not IsNt(C_traiva) Then
            xx = CaricaValore("ivatrattamento", "Tipo", "IdAutoNumber", C_traiva)
        End If

        ' Treatment type 1 needs a contact first, so focus goes back to the contact combo until
        ' one is chosen.
        If xx = 1 And IsNt(C_Contatto) Then
            DataCombo2.Focus()
            Exit Sub
        ElseIf xx = 1 Then
            ' The account comes from the registry type linked to the contact, and the combo is
            ' then loaded with that single account.
            TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica"
            TblInput &= vbCrLf & ", tipoanagrafica.IDConto"
            TblInput &= vbCrLf & " FROM "
            TblInput &= vbCrLf & " contatti "
            TblInput &= vbCrLf & " INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  "
            TblInput &= vbCrLf & " where idcontatto = " & C_Contatto


            rrcd21.Open(TblInput, cn, adOpenKeyset, adLockPessimistic)
            If rrcd21.EOF = False Then

                C_Conto = rrcd21.Fields("idconto").Value
                DataFattura.Focus()

            End If
            rrcd21.Close()

            sql = "select idconto, nomeconto + ' ' + contoreport as NomeConto from Conti where idconto =" & C_Conto
            CaricaCB(DCBItem, sql, "NomeConto", "Idconto")


            On Error Resume Next
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            Ref_Nr.Focus()
        Else

            ' Types above 89 take a fixed VAT account from ivaTabellaContiUtili, using row 1 for
            ' purchase registers and row 2 for sales registers.
            If xx > 89 Then
                DCBItem.Enabled = True
                Dim Rs1 As Recordset

                IdContoiva = 0
                ' Rs1 refers to the same recordset object as rrcd0, so it must be closed here
                ' before rrcd0 is opened again elsewhere; setting Rs1 to Nothing clears only the
                ' local reference.
                Rs1 = rrcd0
                TblInput = "SELECT idconto, idconto1 FROM ivaTabellaContiUtili"
                If tipoiva = "A" Or tipoiva = "AR" Then
                    TblInput = TblInput & " where id = 1"
                End If
                If tipoiva = "V" Or tipoiva = "VR" Or tipoiva = "VD" Then
                    TblInput = TblInput & " where id = 2"
                End If

                Rs1.Open(TblInput, cn, adOpenKeyset, adLockPessimistic)

                IdContoiva = Rs1.Fields("idconto").Value

                C_Conto = IdContoiva
                Rs1.Close()
                Rs1 = Nothing
                sql = "select idconto, nomeconto + ' ' + contoreport as NomeConto from Conti where idconto =" & C_Conto
                CaricaCB(DCBItem, sql, "NomeConto", "Idconto")


                On Error Resume Next
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            Else
                DCBItem.Enabled = True
                ' For all other types the full account list is loaded and the user chooses.
                CaricaDcBitem()

            End If
            If Not IsNt(C_Conto) Then
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

            Else
                DCBItem.Text = "Seleziona"
            End If

            ' Selecting the whole text lets the user type over it at once.
            DCBItem.Select(0, Len(DCBItem.Text))

        End If


    End Sub



    Private Sub DCBitem_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        ' Enter (13) and Tab (9) are consumed; focus moves to Ref_Nr only once an account is set.
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            eventArgs.Handled = True
            If IsNt(C_Conto) Then Exit Sub

            Ref_Nr.Enabled = True
            Ref_Nr.Focus()
        End If
    End Sub
End Class
