' Refreshes, for one project, a summary row that sets budget totals and revision sums read through
' two ADO connections side by side, and routes tab selection on the form. AggRiepBudget reads the
' project and its report currency through cn_Synchro, finds or creates the matching row in the
' TempNomiBudget table suffixed with NomePc through cn, then fills the plain fields from
' cn_Synchro queries and the Sql-suffixed fields and RigheHq from cn queries. Each side is read
' only when its existence check for the project's budget table succeeds. The recordsets rrcd0 and
' rrcd1 and the sql string are shared and reused in turn, so each query is closed before the next
' one opens.
Imports ADODB
Imports System.Reflection.Missing
Imports System.Data.OleDb

Partial Friend Class ImportaParziale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' C_Prog is the project ID, written into the queries as text, so only the row with that ID is
    ''' read and refreshed; nothing is returned and failures surface only as message boxes.
    ''' </summary>
    Private Sub AggRiepBudget(ByVal C_Prog As Double)
        On Error Resume Next
        ' Closing first lets the connection be reopened whether or not it was already open; under
        ' Resume Next a close on a closed connection does not stop the method.
        cn_Synchro.Close()
        ' Clearing here makes the check below reflect only the Open call.
        Err.Clear()
        cn_Synchro.Open(StringaSynchro)
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            Exit Sub
        End If

        Dim rsProg As New Recordset

        sql = "SELECT "
        sql = sql & vbCrLf & "P.ID"
        sql = sql & vbCrLf & ", P.TitoloBreve"
        sql = sql & vbCrLf & ", P.Description"
        sql = sql & vbCrLf & ", P.IdValutaReport"
        sql = sql & vbCrLf & ", P.FieldPrev"
        sql = sql & vbCrLf & ", V.Descrizione "
        sql = sql & vbCrLf & "FROM  progetti P "
        sql = sql & vbCrLf & "INNER JOIN valute V ON P.IdValutaReport = V.Id "
        sql = sql & vbCrLf & "where   P.ID =" & C_Prog

        ' From here any error shows its description and execution resumes at the statement after
        ' the failing one, so a failed query leaves its recordset unopened rather than ending the
        ' method.
        On Error GoTo errApriProgetto
        'verifico la presenza del progetto
        rsProg.Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        sql = "SELECT * FROM TempNomiBudget" & NomePc & " WHERE ID =" & C_Prog
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Testing State first means a project query that failed to open skips the loop and goes
        ' straight to closing.
        Do While rsProg.State = ObjectStateEnum.adStateOpen AndAlso Not rsProg.EOF

            ' The project's Description, trimmed, is used as the name of its budget table in both
            ' databases.
            Nomebudget = Trim(rsProg.Fields("Description").Value)
            With rrcd1
                ' An existing summary row for this ID is overwritten in place and only a missing
                ' one is added, so fields not reached below keep the values the existing row
                ' already had.
                If .EOF Then
                    .AddNew()
                End If

                .Fields("descrizione").Value = rsProg.Fields("titolobreve").Value
                .Fields("ImpIdWhat").Value = 0
                .Fields("ImpCambi").Value = rsProg.Fields("FieldPrev").Value
                .Fields("id").Value = rsProg.Fields("id").Value

                .Fields("curr").Value = rsProg.Fields("descrizione").Value

                If VerificaTabellaInLoco(Nomebudget) = True Then
                    sql = "select "
                    ' IdValutaReport above 1001 totals BudgetProposal, otherwise BudgetApproved,
                    ' each plus the five revision columns; for example 1002 takes BudgetProposal
                    ' while 1001 takes BudgetApproved.
                    If rsProg.Fields("IdValutaReport").Value > 1001 Then
                        sql = sql & vbCrLf & " sum(BudgetProposal+Revision1+Revision2+Revision3+Revision4+Revision5) as Budget "
                    Else
                        sql = sql & vbCrLf & " sum(BudgetApproved+Revision1+Revision2+Revision3+Revision4+Revision5) as Budget "
                    End If

                    sql = sql & vbCrLf & ", Count(IdConto) as Righe "

                    sql = sql & vbCrLf & " From " & Nomebudget

                    rrcd0.Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    ' When the total comes back, every comparison field is reset to zero so the
                    ' revision and main-database steps below start from a known value.
                    If Not rrcd0.EOF Then
                        .Fields("budget").Value = rrcd0.Fields("budget").Value
                        .Fields("AumentiRev1").Value = 0
                        .Fields("StornoRev1").Value = 0
                        .Fields("budgetSql").Value = 0
                        .Fields("AumentiSql1").Value = 0
                        .Fields("StornoSql1").Value = 0
                        .Fields("RigheHq").Value = 0
                        .Fields("RigheImport").Value = 0
                        .Fields("RigheImport").Value = rrcd0.Fields("Righe").Value
                    End If
                    rrcd0.Close()
                    '---------
                    'Revisions - positivo
                    sql = "select "
                    ' Only increases are summed: Revisions of 50, -20 and 30 for this project give
                    ' 80 in AumentiRev1.
                    sql = sql & vbCrLf & " sum(Revisions) as Rev1"
                    sql = sql & vbCrLf & " From Conti"
                    sql = sql & vbCrLf & " WHERE Revisions> 0"
                    sql = sql & vbCrLf & " And IdProgetto =" & rsProg.Fields("id").Value

                    rrcd0.Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        ' SUM over no matching rows gives Null, so this guard keeps the zero set
                        ' above; an aggregate query still returns one row, so EOF does not mark
                        ' the empty case.
                        If Not IsDBNull(rrcd0.Fields("Rev1").Value) Then
                            .Fields("AumentiRev1").Value = rrcd0.Fields("Rev1").Value
                        End If
                        .Fields("StornoRev1").Value = 0
                        .Fields("budgetSql").Value = 0
                        .Fields("AumentiSql1").Value = 0
                        .Fields("StornoSql1").Value = 0
                    End If
                    rrcd0.Close()
                    '---------
                    'Revisions - negativo
                    sql = "select "
                    ' Multiplying by -1 stores reductions as a positive amount: Revisions of -20
                    ' and -5 sum to -25, stored as 25 in StornoRev1.
                    sql = sql & vbCrLf & " sum(Revisions) *-1 as Rev1"
                    sql = sql & vbCrLf & " From Conti"
                    sql = sql & vbCrLf & " WHERE Revisions< 0"
                    sql = sql & vbCrLf & " And IdProgetto =" & rsProg.Fields("id").Value

                    rrcd0.Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        If Not IsDBNull(rrcd0.Fields("Rev1").Value) Then
                            .Fields("StornoRev1").Value = rrcd0.Fields("Rev1").Value
                        End If
                        .Fields("budgetSql").Value = 0
                        .Fields("AumentiSql1").Value = 0
                        .Fields("StornoSql1").Value = 0
                    End If
                    rrcd0.Close()

                    sql = "select "
                    sql = sql & vbCrLf & "Count(IdConto) as Righe "

                    sql = sql & vbCrLf & " From " & Nomebudget

                    rrcd0.Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        ' RigheHq is cleared so that it holds a count only when the main-database
                        ' branch below sets it.
                        .Fields("RigheHq").Value = 0
                        .Fields("RigheImport").Value = rrcd0.Fields("Righe").Value
                    End If
                    rrcd0.Close()

                End If

                ' The same totals are read through cn and stored in the Sql-suffixed fields, with
                ' the row count going to RigheHq instead of RigheImport.
                If VerificaTabellaInMainDB(Nomebudget) = True Then
                    sql = "select "
                    If rsProg.Fields("IdValutaReport").Value > 1001 Then
                        sql = sql & vbCrLf & " sum(Budgetproposal+Revision1+Revision2+Revision3+Revision4+Revision5) as Budget "
                    Else
                        sql = sql & vbCrLf & " sum(BudgetApproved+Revision1+Revision2+Revision3+Revision4+Revision5) as Budget "
                    End If

                    sql = sql & vbCrLf & ", Count(IdConto) as Righe "

                    sql = sql & vbCrLf & " From " & Nomebudget

                    rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        ' AumentiSql1 and StornoSql1 are zeroed again so the two revision queries
                        ' below fill them only when their sums are not Null.
                        .Fields("budgetSql").Value = rrcd0.Fields("budget").Value
                        .Fields("AumentiSql1").Value = 0
                        .Fields("StornoSql1").Value = 0
                        .Fields("RigheHq").Value = rrcd0.Fields("Righe").Value
                    End If
                    rrcd0.Close()

                    'Revisions - positivo
                    sql = "select "
                    sql = sql & vbCrLf & " sum(Revisions) as Rev1"
                    sql = sql & vbCrLf & " From Conti"
                    sql = sql & vbCrLf & " WHERE Revisions> 0"
                    sql = sql & vbCrLf & " And IdProgetto =" & rsProg.Fields("id").Value

                    rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        If Not IsDBNull(rrcd0.Fields("Rev1").Value) Then
                            .Fields("AumentiSql1").Value = rrcd0.Fields("Rev1").Value
                        End If
                    End If
                    rrcd0.Close()
                    '---------
                    'Revisions - negativo
                    sql = "select "
                    sql = sql & vbCrLf & " sum(Revisions) *-1 as Rev1"
                    sql = sql & vbCrLf & " From Conti"
                    sql = sql & vbCrLf & " WHERE Revisions< 0"
                    sql = sql & vbCrLf & " And IdProgetto =" & rsProg.Fields("id").Value

                    rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        If Not IsDBNull(rrcd0.Fields("Rev1").Value) Then
                            .Fields("StornoSql1").Value = rrcd0.Fields("Rev1").Value
                        End If
                    End If
                    rrcd0.Close()
                End If

                ' Update writes the row whether it was added or edited; if it fails, the handler
                ' reports it and the loop continues with the next project row.
                .Update()
            End With

            rsProg.MoveNext()


        Loop
        ' cn itself is left open; only cn_Synchro, which this method opened, is closed.
        rrcd1.Close()
        rsProg.Close()
        cn_Synchro.Close()

        Exit Sub
' Resume Next returns to the statement after the one that failed, so one bad query or field costs
' only that step, not the whole refresh.
errApriProgetto:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Each selected index is pointed at a fixed page, so index 1 shows TabPage4 and index 2 shows
    ''' TabPage2; an index above 3 matches no case and leaves the selection unchanged.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Select Case TabControl1.SelectedIndex
            Case 0
                TabControl1.SelectedTab = TabPage1
            Case 1
                TabControl1.SelectedTab = TabPage4
            Case 2
                TabControl1.SelectedTab = TabPage2
            Case 3
                TabControl1.SelectedTab = TabPage3

        End Select
    End Sub

End Class
