' Computes totals for the checked rows of the working table named by NomeTabellaGv, lets the user
' empty that table, and runs a currency closing over its checked rows. Button10GV_Click validates
' the form, then sends rows whose IdValuta differs from C_ValutaDest to ChiudiACurr, and sends
' rows already in that currency to ChiudiAEuro only under the conditions checked in the loop. The
' methods share the connection cn, the recordsets rrcd0, rrcd1 and rrcd4, the sql string and the
' C_ globals.
Imports ADODB

Partial Friend Class ChiusuraC_PAtrimonialiACurr
    Inherits System.Windows.Forms.Form


    Private Sub CalcolaTotaliGV()
        ' Errors are ignored here, so a failing query or field read leaves the labels at the zeros
        ' set below instead of stopping the form.
        On Error Resume Next
        TDareGV.Text = FormatNumber(0, 2)
        TAvereGV.Text = FormatNumber(0, 2)
        SaldoGV.Text = FormatNumber(0, 2)
        BalanceGV.Text = FormatNumber(0, 2)
        TDareGV.Text = FormatNumber(0, 2)
        TAvereGV.Text = FormatNumber(0, 2)
        SaldoGV.Text = FormatNumber(0, 2)
        BalanceGV.Text = FormatNumber(0, 2)

        With rrcd1
            sql = "select sum(Importodepositi) as dare, sum(Importoprelievi) as avere from " & NomeTabellaGv
            sql = sql & vbCrLf & " WHERE Spunta = 1 "
            ' The debit and credit sums skip rows already in the destination currency.
            sql = sql & vbCrLf & " AND NOT  IdValuta =  " & C_ValutaDest
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            Dim Id As Double = 0
            Dim TDare As Double = 0
            Dim TAvere As Double = 0

            If Not .EOF Then
                If Not IsDBNull(!dare.Value) Then
                    TDare = !dare.Value
                    Id = !dare.Value
                    TDareGV.Text = FormatNumber(TDare, 2)
                End If
                If Not IsDBNull(!avere.Value) Then
                    TAvere = !avere.Value
                    TAvereGV.Text = FormatNumber(TAvere, 2)
                End If
            End If


            ' Balance is debit minus credit: dare 150 and avere 40 give 110.00, and 0.00 when both
            ' sums are NULL.
            Id = TDare - TAvere
            BalanceGV.Text = FormatNumber(Id, 2)
            .Close()
        End With

        With rrcd1
            ' Unlike the first query, this one includes checked rows in every currency; a row with
            ' SaldoAvere 500 and SaldoDare 200 adds 300.
            sql = "select sum(SaldoAvere-SaldoDare) as Saldo from " & NomeTabellaGv
            sql = sql & vbCrLf & " WHERE Spunta = 1 "
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsDBNull(!Saldo.Value) Then

                    SaldoGV.Text = FormatNumber(!Saldo.Value, 2)
                End If
            End If
            .Close()
        End With


    End Sub

    Private Sub DescrizioneGV_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DescrizioneGV.Enter
        With DescrizioneGV
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DescrizioneGV_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DescrizioneGV.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter (13) or Tab (9) is consumed and focus moves to DCOr.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = 1
            On Error Resume Next
            DCOr.Focus()
        End If
    End Sub

    Private Sub Button2GV_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button2GV.Click

        Dim MsgTxt As String
        MsgTxt = S_Ask_UnFlagtAll()

        If MsgBox(MsgTxt, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
            Exit Sub
        End If

        ' Every row of the working table is deleted, checked or not; the account, project and site
        ' selections then go back to 0 and the labels to zero.
        sql = "Delete FROM " & NomeTabellaGv
        EseguiSqlComm(sql)

        C_Conto = 0
        C_Progetto = 0
        C_Sede = 0
        RidimensionaGV()

        TDareGV.Text = FormatNumber(0, 2)
        TAvereGV.Text = FormatNumber(0, 2)
        SaldoGV.Text = FormatNumber(0, 2)
        BalanceGV.Text = FormatNumber(0, 2)

        On Error Resume Next

    End Sub

    Private Sub Button10GV_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button10GV.Click
        Dim P_DataDocumento As Date
        Dim P_DataRegistrazione As Date

        If MsgBox(S_Sicuro(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
            Exit Sub
        End If

        If IsNt(C_Conto) Then
            Errore = True
            DCBItem.Focus()
            Exit Sub
        End If

        If IsNt(C_ValutaOr) Then
            Errore = True
            MsgBox(S_SelCurr())
            Exit Sub
        End If

        If IsNt(C_ValutaDest) Then
            Errore = True
            MsgBox(S_SelCurr())
            Exit Sub
        End If


        If IsNt(DescrizioneGV.Text) Then
            DescrizioneGV.Focus()
            Exit Sub
        End If
        If IsNt(DataTransazione.Text) Then
            DataTransazione.Focus()
            Errore = True
            MsgBox(S_SelProj)
            Exit Sub
        End If
        If IsNt(DataTransazione.Text) Or Not IsDate(DataTransazione.Text) Then
            DataTransazione.Focus()
            Errore = True
            MsgBox(S_WrongDate)
            Exit Sub

        End If
        If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus()
            Exit Sub
        End If


        ' Both dates passed to ControllaDate come from DataTransazione; DataFine is only checked
        ' to be a date and is later handed to the closing routines.
        P_DataDocumento = DataTransazione.Text
        P_DataRegistrazione = DataTransazione.Text

        If Not ControllaDate(P_DataDocumento, P_DataRegistrazione, C_Progetto, 0) Then
            Errore = True
            DataFine.Focus()
            Exit Sub
        End If

        ' A site is required only when the project id equals 10000001.
        If IsNt(C_Sede) And C_Progetto = 10000001 Then
            DCSede.Focus()
            Exit Sub
        End If

        ProgressBar1.Visible = True

        sql = "select * from " & NomeTabellaGv & " where not spunta = 0"

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rrcd0.EOF Then

            ProgressBar1.Visible = True
            PassiBarra = 0
            PosizioneBarra = 0

            ' The cursor moves to the last row before RecordCount is read, and MoveFirst rewinds
            ' it for the loop. With Maximum 100 and 8 rows the step is 12.5.
            rrcd0.MoveLast()
            PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount

            rrcd0.MoveFirst()
        End If

        Dim Saldodarebil As Double



        Do Until rrcd0.EOF

            ' Err is cleared for each row, so the check below sees only this row's field reads; a
            ' failed read is shown and the row is skipped.
            On Error Resume Next
            Err.Clear()

            Dim P_Sede As Double
            Dim C_Valuta As Double

            Saldodarebil = rrcd0.Fields("SaldoAvere").Value - rrcd0.Fields("SaldoDare").Value
            ' importo runs opposite to the on-screen totals: prelievi 80 and depositi 100 give
            ' -20.
            importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value ' FUNZIONE CHIUDICSF TRATTA IMPORTO GD AL CONTRARIO DELL' IMPORTO GV
            Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
            DValuta = rrcd0.Fields("AValuta").Value - rrcd0.Fields("DValuta").Value
            ' nr_record restarts at 0 for each row and is passed to the closing routine; its value
            ' afterwards is shown in Nr_RecordTGV.
            nr_record = 0

            P_Sede = rrcd0.Fields("IdSedeCompetenza").Value
            C_Valuta = rrcd0.Fields("IdValuta").Value

            If Err.Number <> 0 Then
                MsgBox(Err.Description)
            ElseIf Not C_Valuta = C_ValutaDest Then

                ' rrcd4 is opened on partitadoppia filtered to IdTransazione = 0 before each
                ' closing call, so it is open while the routine runs.
                Tbloutput1 = "select * from partitadoppia where IdTransazione =0"
                rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ChiudiACurr(P_Sede, P_Sede, C_Valuta, C_ValutaDest, importo, Saldodarebil, Euro, DValuta, DataFine.Text, DataTransazione.Text, DescrizioneGV.Text, Me.Name, nr_record, (Check2.CheckState), Inizio, Fine)
                If Err.Number <> 0 Then MsgBox(Err.Description)
                Nr_RecordTGV.Text = CStr(nr_record)

            Else

                ' A row already in the destination currency is closed only if it has a nonzero
                ' euro amount and its competence site differs from its administrative site.
                If Not Euro = 0 And Not rrcd0.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeAmm").Value Then
                    ' CHIUSURE CREDI_DEBITI esclusivamento intracompetenza lette NON intraammin

                    If Not rrcd0.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeAmm").Value Then

                        Tbloutput1 = "select * from partitadoppia where IdTransazione =0"
                        rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                        ChiudiAEuro(P_Sede, P_Sede, C_Valuta, importo, Euro, DValuta, DataFine.Text, DataTransazione.Text, DescrizioneGV.Text, Me.Name, nr_record, (Check2.CheckState), Inizio, Fine)
                        If Err.Number <> 0 Then MsgBox(Err.Description)
                        Nr_RecordTGV.Text = CStr(nr_record)


                    End If

                End If

            End If

            ' When the next step would reach Maximum, the bar wraps to 0; with a step of 12.5 it
            ' reaches 87.5 and then returns to 0 on the eighth row.
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            rrcd0.MoveNext()
        Loop

        ' The recordsets are closed first, then P_AggiornaLocoSerie receives the Inizio and Fine
        ' values passed through the closing calls, and only then is the grid reloaded.
        Close_rrcd()
        P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)

        ProgressBar1.Visible = False

        CaricaChiusureNEWGV()

    End Sub

End Class
