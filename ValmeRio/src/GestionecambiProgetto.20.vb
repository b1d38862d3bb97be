' Recalculates the euro values of ledger entries linked to each income row, using that row's
' exchange rate. An outer recordset walks the per-PC Entrate table. For each row, an inner
' recordset on the ledger table named by NomeContabilità is opened, updated in place and closed
' before the outer cursor moves on. The recordsets, the connection cn and the counters P and PP
' are declared outside this method, and a progress bar on whichever budget report form is loaded
' advances once per income row.
Imports ADODB
Imports VB = Microsoft.VisualBasic


Partial Module GestionecambiProgetto

    Public Sub ConvertiEntratePDFifo(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Check2 As Boolean, ByRef Option5 As Boolean, ByRef C_Progetto As Double, ByRef C_Valuta As Double)
        On Error GoTo errore
        With rrcd1
            ' Only income rows with a positive euro outflow are processed; the keyset cursor
            ' allows the MoveLast and RecordCount count below.
            .Open("select * from Entrate" & NomePc & " where usciteeuro >0 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            P = 0
            PP = 0
            If Not .EOF = True Then
                .MoveLast()
                P = CDbl(.RecordCount)
                ' P is the progress step per row on a 0 to 10000 scale: for example, 400 rows give
                ' P = 25, so PP reaches 10000 at the last row, while an empty set leaves P at 0.
                P = Math.Round(10000 / P, 6)
                .MoveFirst()
            End If
            If IsLd("Gestione_BudgetTabUn") Then

            ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
                Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
                Gestione_BudgetReportAndSAL.ProgressBar2.Visible = True
            ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
                Gestione_BudgetReportAndSALExtra.ProgressBar2.Visible = True
            End If


            Do Until .EOF
                sql = "select * from "

                sql = sql & vbCrLf & " " & NomeContabilità & " B "

                sql = sql & vbCrLf & " where B.numerotransazione = " & .Fields("numerotransazione").Value

                ' Only entries not yet marked as definitive are rewritten.
                sql = sql & vbCrLf & " and (definito= 0 or definito is null)"

                sql = sql & vbCrLf & " and B.idsede = " & .Fields("idsede").Value

                rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


                Do Until rrcd2.EOF
                    ' Each local amount is divided by the income row's Tasso and rounded to cents,
                    ' so 1550 at rate 1.55 gives 1000.00; deposits fill both the euro and Dare
                    ' columns, withdrawals both the euro and Avere columns.
                    rrcd2.Fields("eurodepositi").Value = Math.Round(rrcd2.Fields("importodepositi").Value / .Fields("Tasso").Value, 2)
                    rrcd2.Fields("europrelievi").Value = Math.Round(rrcd2.Fields("importoprelievi").Value / .Fields("Tasso").Value, 2)
                    rrcd2.Fields("Darerendiconto").Value = Math.Round(rrcd2.Fields("importodepositi").Value / .Fields("Tasso").Value, 2)
                    rrcd2.Fields("AvereRendiconto").Value = Math.Round(rrcd2.Fields("importoprelievi").Value / .Fields("Tasso").Value, 2)
                    rrcd2.Fields("TassoCambio").Value = .Fields("Tasso").Value

                    rrcd2.Update()
                    rrcd2.MoveNext()
                Loop
                rrcd2.Close()

                PP = PP + P
                ' Wraps the bar back to one step instead of exceeding its 10000 maximum.
                If PP > 10000 Then PP = P
                If IsLd("Gestione_BudgetTabUn") Then

                ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
                    Gestione_BudgetReportAndSAL.ProgressBar1.Value = CInt(PP)
                ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                    Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = CInt(PP)
                End If


                .MoveNext()
            Loop
            .Close()
        End With
        Exit Sub
errore:
        ' Any error is shown to the user, and execution then resumes at the statement after the
        ' one that failed.
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
