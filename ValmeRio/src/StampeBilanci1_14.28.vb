' Copies accounts from conti into each open project's own budget table and records in
' AControllaBudget which projects were missing accounts. For each project it gets a currency value
' from F_ValutaReport and a table name from F_TabBudget. It logs the project if any of its
' accounts are absent from that table, inserts the absent accounts, then logs again any still
' absent. Progress is shown on whichever of two forms is loaded. Null Revisions, FirstBudget and
' SpesoEuro values are set to zero, and later errors are shown and then skipped.
Partial Module StampeBilanci1_14
    Public Sub AggiornaContiTabBudget()
        Dim Aggiorn As Double = 0
        Dim ProgAvanzamento As Double = 0
        Dim SBudgetTabella As String
        Dim UnIdProgetto As Double
        Dim ValutaProgetto As Double
        Dim QValutaProgetto As Double
        ' An error here, such as the table already existing, is ignored, and the table is then
        ' emptied, so rows from earlier runs do not stay.
        On Error Resume Next
        '**************CREA Db Report
        sql = "CREATE TABLE AControllaBudget ("
        sql = sql & vbCrLf & " IdProgetto int NULL,"
        sql = sql & vbCrLf & " TitoloBreve nvarchar(30) NULL"
        sql = sql & vbCrLf & " ) "
        cn.Execute(sql)
        sql = "DELETE FROM AControllaBudget"
        cn.Execute(sql)
        On Error GoTo Trattato
        ' Nulls are zeroed before the copy, so FirstBudget and Revisions reach the budget table as
        ' 0 rather than null.
        sql = "UPDATE conti SET Revisions = 0 where  Revisions is null "
        cn.Execute(sql)
        sql = "UPDATE conti SET FirstBudget = 0 where  FirstBudget is null "
        cn.Execute(sql)
        sql = "select id, titolobreve from progetti "
        ' Only projects whose chiuso flag is 0 or null and whose id is above 10000001 are
        ' processed.
        sql = sql & vbCrLf & " where (progetti.chiuso = 0 or progetti.chiuso is null) and id > 10000001"
        sql = sql & vbCrLf & "order by titolobreve,Id"
        ' A keyset cursor is used so that RecordCount holds the row count after MoveLast, which
        ' the progress step needs.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If TreatForms.IsLd("Avvia_Bilanci") Then

            Aggiorn = 0
            ProgAvanzamento = 0
            rrcd0.MoveLast()
            ' The step per project is the bar maximum divided by the project count; for example, a
            ' maximum of 100 and 40 projects gives 2.5.
            ProgAvanzamento = (Avvia_Bilanci.ProgressBar1.Maximum) / rrcd0.RecordCount
            Avvia_Bilanci.ProgressBar1.Visible = True
            rrcd0.MoveFirst()
        End If

        ' If both forms are loaded, this block runs second and its step replaces the one set
        ' above.
        If TreatForms.IsLd("Avvio_budget") Then

            Aggiorn = 0
            ProgAvanzamento = 0
            rrcd0.MoveLast()
            ProgAvanzamento = (Avvio_budget.ProgressBar1.Maximum) / rrcd0.RecordCount
            Avvio_budget.ProgressBar1.Visible = True
            rrcd0.MoveFirst()
        End If
        Do While rrcd0.EOF = False
            UnIdProgetto = rrcd0!id
            ' The currency value is written as a literal into the IDValuta column of every account
            ' row inserted for this project.
            ValutaProgetto = F_ValutaReport(UnIdProgetto)
            QValutaProgetto = ValutaProgetto

            SBudgetTabella = F_TabBudget(UnIdProgetto)


            ' Everything below runs only when VerificaBudgetNome returns True for the table name.
            If VerificaBudgetNome(SBudgetTabella) = True Then
                ' Before the copy, the project is logged once, thanks to GROUP BY, if any of its
                ' accounts has no row in its budget table.
                sql = "INSERT INTO  AControllaBudget"
                sql = sql & vbCrLf & " (IdProgetto, TitoloBreve"
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " SELECT     IdProgetto, TitoloBreve"
                sql = sql & vbCrLf & " FROM conti INNER JOIN Progetti P on P.Id=Conti.idprogetto"
                sql = sql & vbCrLf & " WHERE NOT EXISTS"
                sql = sql & vbCrLf & "  (SELECT     IDConto"
                sql = sql & vbCrLf & "  FROM " & SBudgetTabella
                sql = sql & vbCrLf & "  WHERE      (IDConto = conti.IdConto)) AND (IdProgetto = " & UnIdProgetto & ")"
                sql = sql & vbCrLf & "  GROUP BY     IdProgetto, TitoloBreve"

                cn.Execute(sql)


                ' NOT EXISTS limits the copy to absent accounts, so a rerun adds only new ones.
                ' For example, with accounts 1, 2 and 3 and only 1 already in the table, rows for
                ' 2 and 3 are added. FirstBudget fills both Budgetapproved and Budgetproposal,
                ' Revisions fills Revision1, and the four quota columns start at 0.
                sql = "INSERT INTO  " & SBudgetTabella
                sql = sql & vbCrLf & "            (IDConto"
                sql = sql & vbCrLf & "            ,IDValuta"
                sql = sql & vbCrLf & "            ,Numeroconto"
                sql = sql & vbCrLf & "            ,Nomeconto"
                sql = sql & vbCrLf & "            ,IDTipoConto"
                sql = sql & vbCrLf & "            ,ContoReport"
                sql = sql & vbCrLf & "            ,Budgetapproved"
                sql = sql & vbCrLf & "            ,Budgetproposal"
                sql = sql & vbCrLf & "            ,Revision1"
                sql = sql & vbCrLf & "            ,O_Contribution"
                sql = sql & vbCrLf & "            ,QuotaTerzi"
                sql = sql & vbCrLf & "            ,QuotaOng"
                sql = sql & vbCrLf & "            ,QuotaAltri)"
                sql = sql & vbCrLf & " Select"
                sql = sql & vbCrLf & "            IDConto"
                sql = sql & vbCrLf & " ," & QValutaProgetto
                sql = sql & vbCrLf & "            ,Numeroconto"
                sql = sql & vbCrLf & "            ,Nomeconto"
                sql = sql & vbCrLf & "            ,IDTipoConto"
                sql = sql & vbCrLf & "            ,ContoReport"
                sql = sql & vbCrLf & "           ,FirstBudget"
                sql = sql & vbCrLf & "            ,FirstBudget"
                sql = sql & vbCrLf & "            ,Revisions"
                sql = sql & vbCrLf & " ,0"
                sql = sql & vbCrLf & " ,0"
                sql = sql & vbCrLf & " ,0"
                sql = sql & vbCrLf & " ,0"
                sql = sql & vbCrLf & "            from conti"
                sql = sql & vbCrLf & "            where NOT  exists (Select idconto from " & SBudgetTabella & " where IDConto = conti.IdConto)"
                sql = sql & vbCrLf & "            and IdProgetto = " & UnIdProgetto
                cn.Execute(sql)

                ' This repeats the first check after the copy, so a second log row appears only
                ' when accounts are still absent, such as after an insert error was skipped by the
                ' handler.
                sql = "INSERT INTO  AControllaBudget"
                sql = sql & vbCrLf & " (IdProgetto, TitoloBreve"
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " SELECT     IdProgetto, TitoloBreve"
                sql = sql & vbCrLf & " FROM conti INNER JOIN Progetti P on P.Id=Conti.idprogetto"
                sql = sql & vbCrLf & " WHERE NOT EXISTS"
                sql = sql & vbCrLf & "  (SELECT     IDConto"
                sql = sql & vbCrLf & "  FROM " & SBudgetTabella
                sql = sql & vbCrLf & "  WHERE      (IDConto = conti.IdConto)) AND (IdProgetto = " & UnIdProgetto & ")"
                sql = sql & vbCrLf & "  GROUP BY     IdProgetto, TitoloBreve"
                cn.Execute(sql)

            End If

            If TreatForms.IsLd("Avvio_budget") Then
                Aggiorn = Aggiorn + ProgAvanzamento
                ' Added steps can go past the maximum, so the value is capped at the maximum
                ' before it is assigned to the bar.
                If Aggiorn > Avvio_budget.ProgressBar1.Maximum Then
                    Aggiorn = Avvio_budget.ProgressBar1.Maximum
                End If
                Avvio_budget.ProgressBar1.Value = Aggiorn
            End If
            If TreatForms.IsLd("Avvia_Bilanci") Then
                Aggiorn = Aggiorn + ProgAvanzamento
                If Aggiorn > Avvia_Bilanci.ProgressBar1.Maximum Then
                    Aggiorn = Avvia_Bilanci.ProgressBar1.Maximum
                End If
                Avvia_Bilanci.ProgressBar1.Value = Aggiorn
            End If

            rrcd0.MoveNext()
        Loop
        rrcd0.Close()

        ' Nulls are zeroed again after the loop.
        sql = "UPDATE conti SET Revisions = 0 where  Revisions is null "
        cn.Execute(sql)
        sql = "UPDATE conti SET FirstBudget = 0 where  FirstBudget is null "
        cn.Execute(sql)

        If TreatForms.IsLd("Avvio_budget") Then
            Avvio_budget.ProgressBar1.Visible = False
        End If
        If TreatForms.IsLd("Avvia_Bilanci") Then
            Avvia_Bilanci.ProgressBar1.Visible = False
        End If
        sql = "update conti Set SpesoEuro =0 where SpesoEuro IS NULL"
        EseguiSqlComm(sql)

        Exit Sub
' The handler shows the error and resumes at the next statement, so a failing statement for one
' project does not stop the rest of the run.
Trattato:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
