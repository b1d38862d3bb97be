' Builds one summary row per project in the per-machine TempNomiBudget table, taking budget totals
' and revision increases and decreases from two databases. The cn_Synchro pass fills the
' Rev1/Import columns and the cn pass fills the Sql/Hq columns. Each pass runs only when its check
' function returns True for the project's budget table. The shared fields sql, rrcd0, rrcd1 and
' Nomebudget are reused by each query in turn, so each recordset must be closed before it is
' reopened.
Imports ADODB
Partial Friend Class ImportaParziale
    Inherits System.Windows.Forms.Form

    Private Sub AggRiepBudget(ByVal C_Prog As Double)

        ' Closing first with errors ignored lets Open succeed whether or not the connection was
        ' left open; Err.Clear stops a Close failure from being read as an Open failure.
        On Error Resume Next
        cn_Synchro.Close()
        Err.Clear()
        cn_Synchro.Open(StringaSynchro)
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            Exit Sub
        End If

        Dim RsImportCambio As New ADODB.Recordset

        sql = "SELECT "
        sql = sql & vbCrLf & "P.ID"
        sql = sql & vbCrLf & ", P.TitoloBreve"
        sql = sql & vbCrLf & ", P.Description"
        sql = sql & vbCrLf & ", P.IdValutaReport"
        sql = sql & vbCrLf & ", V.Descrizione "
        sql = sql & vbCrLf & "FROM  progetti P "
        sql = sql & vbCrLf & "INNER JOIN valute V ON P.IdValutaReport = V.Id "
        sql = sql & vbCrLf & "where   P.ID =" & C_Prog
        ' From here any error shows its message and Resume Next continues at the following
        ' statement, so one failed query does not stop the row from being written.
        On Error GoTo Err_Loop
        RsImportCambio.Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' The row is looked up by the same project ID, so an existing summary row is overwritten
        ' rather than duplicated.
        sql = "SELECT * FROM TempNomiBudget" & NomePc & " WHERE ID =" & C_Prog
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' The State check keeps the loop from reading EOF on a recordset whose Open failed and was
        ' skipped by Resume Next.
        Do While RsImportCambio.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not RsImportCambio.EOF
            Nomebudget = Trim(RsImportCambio.Fields("Description").Value)

            With rrcd1
                ' Only when no row exists for this ID is a new one added; otherwise the fields
                ' below replace the stored values.
                If .EOF Then .AddNew()
                .Fields("descrizione").Value = RsImportCambio.Fields("titolobreve").Value
                .Fields("id").Value = RsImportCambio.Fields("id").Value
                .Fields("curr").Value = RsImportCambio.Fields("descrizione").Value
                If VerificaTabellaInLoco(Nomebudget) = True Then
                    'Budget della nuova struttura
                    sql = "select "
                    ' A report currency id above 1001 sums BudgetProposal, otherwise
                    ' BudgetApproved, each plus the five revision columns.
                    If RsImportCambio.Fields("IdValutaReport").Value > 1001 Then
                        sql = sql & vbCrLf & " sum(BudgetProposal+Revision1+Revision2+Revision3+Revision4+Revision5) as Budget "
                    Else
                        sql = sql & vbCrLf & " sum(BudgetApproved+Revision1+Revision2+Revision3+Revision4+Revision5) as Budget "

                    End If

                    sql = sql & vbCrLf & ", Count(IdConto) as Righe "

                    sql = sql & vbCrLf & " From " & Nomebudget
                    rrcd0.Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                    ' The zeros give every numeric column a value before the later queries fill
                    ' them; RigheImport ends up as the count of budget lines.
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
                    'Verifichiamo le revisions
                    'aumenti 
                    sql = "select "

                    ' Adds up only positive Revisions for the project, e.g. +100 and +20 give 120
                    ' in AumentiRev1.
                    sql = sql & vbCrLf & " sum(Revisions) as Rev1"

                    sql = sql & vbCrLf & " From Conti"
                    sql = sql & vbCrLf & " WHERE Revisions> 0"
                    sql = sql & vbCrLf & " And IdProgetto =" & RsImportCambio.Fields("id").Value


                    rrcd0.Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                    If Not rrcd0.EOF Then
                        ' SUM over no matching rows returns NULL, so the zero set earlier is kept
                        ' instead of writing NULL.
                        If Not IsDBNull(rrcd0.Fields("Rev1").Value) Then
                            .Fields("AumentiRev1").Value = rrcd0.Fields("Rev1").Value
                        End If

                        .Fields("StornoRev1").Value = 0

                        .Fields("budgetSql").Value = 0
                        .Fields("AumentiSql1").Value = 0
                        .Fields("StornoSql1").Value = 0

                    End If
                    rrcd0.Close()
                    'storni
                    sql = "select "

                    ' Negative Revisions are summed and negated, e.g. -50 and -30 sum to -80 and
                    ' are stored as 80 in StornoRev1.
                    sql = sql & vbCrLf & " sum(Revisions) *-1 as Rev1"

                    sql = sql & vbCrLf & " From Conti"
                    sql = sql & vbCrLf & " WHERE Revisions< 0"
                    sql = sql & vbCrLf & " And IdProgetto =" & RsImportCambio.Fields("id").Value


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

                End If
                'SQL

                If VerificaTabellaInMainDB(Nomebudget) = True Then
                    'Budget della nuova struttura

                    sql = "select "
                    ' Same budget formula as the first pass, but run on cn, so both totals can be
                    ' compared side by side in the row.
                    If RsImportCambio.Fields("IdValutaReport").Value > 1001 Then
                        sql = sql & vbCrLf & " sum(BudgetProposal+Revision1+Revision2+Revision3+Revision4+Revision5) as Budget "
                    Else
                        sql = sql & vbCrLf & " sum(BudgetApproved+Revision1+Revision2+Revision3+Revision4+Revision5) as Budget "

                    End If

                    sql = sql & vbCrLf & ", Count(IdConto) as Righe "

                    sql = sql & vbCrLf & " From " & Nomebudget
                    rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


                    If Not rrcd0.EOF Then
                        ' budgetSql and RigheHq hold the cn results, kept apart from budget and
                        ' RigheImport taken from cn_Synchro.
                        .Fields("budgetSql").Value = rrcd0.Fields("budget").Value
                        .Fields("AumentiSql1").Value = 0
                        .Fields("StornoSql1").Value = 0
                        .Fields("RigheHq").Value = 0
                        .Fields("RigheHq").Value = rrcd0.Fields("Righe").Value
                    End If
                    rrcd0.Close()
                    'aumenti

                    sql = "select "

                    ' Positive revisions read through cn go to AumentiSql1.
                    sql = sql & vbCrLf & " sum(Revisions) as Rev1"

                    sql = sql & vbCrLf & " From Conti"
                    sql = sql & vbCrLf & " WHERE Revisions> 0"
                    sql = sql & vbCrLf & " And IdProgetto =" & RsImportCambio.Fields("id").Value


                    rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                    If Not rrcd0.EOF Then
                        If Not IsDBNull(rrcd0.Fields("Rev1").Value) Then
                            .Fields("AumentiSql1").Value = rrcd0.Fields("Rev1").Value
                        End If

                    End If
                    rrcd0.Close()
                    'storni
                    sql = "select "

                    ' Negated sum of negative revisions read through cn goes to StornoSql1,
                    ' following the same sign rule as StornoRev1.
                    sql = sql & vbCrLf & " sum(Revisions) *-1 as Rev1"

                    sql = sql & vbCrLf & " From Conti"
                    sql = sql & vbCrLf & " WHERE Revisions< 0"
                    sql = sql & vbCrLf & " And IdProgetto =" & RsImportCambio.Fields("id").Value


                    rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                    If Not rrcd0.EOF Then
                        If Not IsDBNull(rrcd0.Fields("Rev1").Value) Then
                            .Fields("StornoSql1").Value = rrcd0.Fields("Rev1").Value
                        End If

                    End If
                    rrcd0.Close()


                End If
                ' Update runs even when neither table check passed, so the row still gets
                ' descrizione, id and curr.
                .Update()
            End With

            RsImportCambio.MoveNext()
        Loop
        rrcd1.Close()
        RsImportCambio.Close()

        ' Closing here matches the Close-then-Open at the start of the method.
        cn_Synchro.Close()
        Exit Sub
Err_Loop:
        ' Resume Next sends control back to the statement after the failing one.
        MsgBox(Err.Description)
        Resume Next

    End Sub
 
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

        ' Tab index 1 selects TabPage4 and index 2 selects TabPage2, so the index order differs
        ' from the page-name order.
        Select Case TabControl1.SelectedIndex

            Case 0
                TabControl1.SelectedTab = Me.TabPage1
            Case 1
                TabControl1.SelectedTab = Me.TabPage4
            Case 2
                TabControl1.SelectedTab = Me.TabPage2
            Case 3
                TabControl1.SelectedTab = Me.TabPage3

        End Select

    End Sub


End Class
