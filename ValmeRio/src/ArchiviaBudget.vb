''' <summary>
''' Archives each project's budget table. ArchiviaTabBudget walks every project and derives a table
''' name for it. When VerificaArchivioBudget cannot open that table through cn_Synchro, it creates
''' it with CreaBudgetCDLoco. It then zeroes NULL quota columns and copies all rows from the Nome_Db
''' database into the same-named table in the NomeArchivio database. VerificaArchivioBudget reports
''' through its ByRef flag instead of a return value. Both routines use the shared
''' TblInput/TblOutput variables and the shared recordsets rrcd10 and rrcd2, which must be closed on
''' entry because an ADO Open on an open recordset fails.
''' </summary>
Module ArchiviaBudget
    ''' <summary>
    ''' Sets verofalso to True only when the project's budget table can be opened as a recordset
    ''' through cn_Synchro. Any error in the Open, or in the Close after it, lands at L0 and leaves
    ''' it False.
    ''' </summary>
    Public Sub VerificaArchivioBudget(ByRef idprogetto As Double, ByRef verofalso As Boolean)
        ' An id rejected by IsNt returns False without touching the database.
        If IsNt(idprogetto) Then
            verofalso = False
            Exit Sub
        End If
        TblInput = F_TabBudget(idprogetto)
        On Error Resume Next
        verofalso = False
        With rrcd10
            On Error GoTo L0
            ' Only the table name is passed as Source, and Options -1 (adOptionUnspecified) lets
            ' ADO infer the command type, so a missing table raises an error here, which is what
            ' the check relies on.
            .Open(Source:=TblInput, ActiveConnection:=cn_Synchro, CursorType:=ADODB.CursorTypeEnum.adOpenKeyset, LockType:=ADODB.LockTypeEnum.adLockPessimistic, Options:=-1)
            verofalso = True
            .Close()
        End With
        ' Without this exit the success path would fall into L0 and overwrite the True result.
        Exit Sub
L0:
        verofalso = False
    End Sub

    ''' <summary>
    ''' Walks all projects in titolobreve order on the main connection cn. Projects whose derived
    ''' table name fails VerificaBudgetNome are skipped with no database work.
    ''' </summary>
    Public Sub ArchiviaTabBudget()
        Dim Pippo As String
        Dim verofalso As Boolean
        Dim sSql As String


        ' For every project, an error shows its message and execution resumes at the next
        ' statement, so one failing statement does not stop the loop.
        On Error GoTo L0
        TblInput = "select * from progetti order by titolobreve"
        rrcd2.Open(Source:=TblInput, ActiveConnection:=cn, CursorType:=ADODB.CursorTypeEnum.adOpenKeyset, LockType:=ADODB.LockTypeEnum.adLockPessimistic, Options:=-1)
        ' With no projects the routine only calls Close_rrcd and returns, leaving the label
        ' unchanged.
        If rrcd2.EOF Then
            Close_rrcd()
            Exit Sub
        End If

        Do While Not rrcd2.EOF
            ' Pippo holds the project's budget table name and is reused unchanged as the target
            ' table in the archive database, so both databases must name the table the same way.
            Pippo = F_TabBudget(rrcd2.Fields("id").Value)
            If Not VerificaBudgetNome(Pippo) Then
                GoTo Prossimo
            End If

            ' Refresh repaints the label at once, since the loop runs without yielding to the
            ' message loop.
            Avvio_contabilita.Label0.Text = rrcd2.Fields("titolobreve").Value
            Avvio_contabilita.Label0.Refresh()


            ' The probe derives the table name from the id again with F_TabBudget, so it checks
            ' the same table that Pippo names.
            VerificaArchivioBudget(rrcd2.Fields("id").Value, verofalso)

            ' Creation comes before the updates and the copy, so they find a table to act on
            ' whenever creation succeeds.
            If verofalso = False Then
                CreaBudgetCDLoco(Pippo)
            End If

            ' These updates use the unqualified table name, so they act on whatever database
            ' EseguiSqlComm's connection points at. When that is Nome_Db, the copied QuotaTerzi,
            ' QuotaOng and QuotaAltri values are 0 instead of NULL.
            sSql = "update " & Pippo & " set QuotaTerzi=0 where QuotaTerzi is null"
            EseguiSqlComm(sSql)
            sSql = "update " & Pippo & " set QuotaOng =0 where QuotaOng is null"
            EseguiSqlComm(sSql)
            sSql = "update " & Pippo & " set QuotaAltri=0 where QuotaAltri is null"
            EseguiSqlComm(sSql)

            TblOutput = Pippo
            'Nota Bene non meglio sviluppato il "noembeddedDb" ma in questo caso non serve!
            sSql = "INSERT INTO [" & NomeArchivio & "].[dbo].[" & TblOutput & "] ("
            ' The insert list and the select list name the same 60 columns in the same order. A
            ' column added or moved in one list must be matched in the other, or values land in
            ' the wrong column.
            sSql = sSql & vbCrLf & "           [ID]"
            sSql = sSql & vbCrLf & "           ,[IDConto]"
            sSql = sSql & vbCrLf & "           ,[IDValuta]"
            sSql = sSql & vbCrLf & "           ,[Numeroconto]"
            sSql = sSql & vbCrLf & "           ,[Nomeconto]"
            sSql = sSql & vbCrLf & "           ,[IDTipoConto]"
            sSql = sSql & vbCrLf & "           ,[ContoReport]"
            sSql = sSql & vbCrLf & "           ,[Expenses_1_1]"
            sSql = sSql & vbCrLf & "           ,[Expenses_2_1]"
            sSql = sSql & vbCrLf & "           ,[Expenses_1_2]"
            sSql = sSql & vbCrLf & "           ,[Expenses_2_2]"
            sSql = sSql & vbCrLf & "           ,[Expenses_1_3]"
            sSql = sSql & vbCrLf & "           ,[Expenses_2_3]"
            sSql = sSql & vbCrLf & "           ,[Expenses_1_4]"
            sSql = sSql & vbCrLf & "           ,[Expenses_2_4]"
            sSql = sSql & vbCrLf & "           ,[Expenses_1_5]"
            sSql = sSql & vbCrLf & "           ,[Expenses_2_5]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_1_1]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_2_1]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_1_2]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_2_2]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_1_3]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_2_3]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_1_4]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_2_4]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_1_5]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_2_5]"
            sSql = sSql & vbCrLf & "           ,[Budget_1_1]"
            sSql = sSql & vbCrLf & "           ,[Budget_2_1]"
            sSql = sSql & vbCrLf & "           ,[Budget_1_2]"
            sSql = sSql & vbCrLf & "           ,[Budget_2_2]"
            sSql = sSql & vbCrLf & "           ,[Budget_1_3]"
            sSql = sSql & vbCrLf & "           ,[Budget_2_3]"
            sSql = sSql & vbCrLf & "           ,[Budget_1_4]"
            sSql = sSql & vbCrLf & "           ,[Budget_2_4]"
            sSql = sSql & vbCrLf & "           ,[Budget_1_5]"
            sSql = sSql & vbCrLf & "           ,[Budget_2_5]"
            sSql = sSql & vbCrLf & "           ,[Budgetapproved]"
            sSql = sSql & vbCrLf & "           ,[Budgetproposal]"
            sSql = sSql & vbCrLf & "           ,[Revision1]"
            sSql = sSql & vbCrLf & "           ,[Revision2]"
            sSql = sSql & vbCrLf & "           ,[Revision3]"
            sSql = sSql & vbCrLf & "           ,[Revision4]"
            sSql = sSql & vbCrLf & "           ,[Revision5]"
            sSql = sSql & vbCrLf & "           ,[BudgetRevised1]"
            sSql = sSql & vbCrLf & "           ,[BudgetRevised2]"
            sSql = sSql & vbCrLf & "           ,[BudgetRevised3]"
            sSql = sSql & vbCrLf & "           ,[BudgetRevised4]"
            sSql = sSql & vbCrLf & "           ,[BudgetRevised5]"
            sSql = sSql & vbCrLf & "           ,[PContribution]"
            sSql = sSql & vbCrLf & "           ,[Expenses_1_6]"
            sSql = sSql & vbCrLf & "           ,[Expenses_2_6]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_1_6]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_2_6]"
            sSql = sSql & vbCrLf & "           ,[Budget_1_6]"
            sSql = sSql & vbCrLf & "           ,[Budget_2_6]"
            sSql = sSql & vbCrLf & "           ,[O_Contribution]"
            sSql = sSql & vbCrLf & "           ,[QuotaTerzi]"
            sSql = sSql & vbCrLf & "           ,[QuotaOng]"
            sSql = sSql & vbCrLf & "           ,[QuotaAltri])"
            sSql = sSql & vbCrLf & " SELECT "
            sSql = sSql & vbCrLf & "           [ID]"
            sSql = sSql & vbCrLf & "           ,[IDConto]"
            sSql = sSql & vbCrLf & "           ,[IDValuta]"
            sSql = sSql & vbCrLf & "           ,[Numeroconto]"
            sSql = sSql & vbCrLf & "           ,[Nomeconto]"
            sSql = sSql & vbCrLf & "           ,[IDTipoConto]"
            sSql = sSql & vbCrLf & "           ,[ContoReport]"
            sSql = sSql & vbCrLf & "           ,[Expenses_1_1]"
            sSql = sSql & vbCrLf & "           ,[Expenses_2_1]"
            sSql = sSql & vbCrLf & "           ,[Expenses_1_2]"
            sSql = sSql & vbCrLf & "           ,[Expenses_2_2]"
            sSql = sSql & vbCrLf & "           ,[Expenses_1_3]"
            sSql = sSql & vbCrLf & "           ,[Expenses_2_3]"
            sSql = sSql & vbCrLf & "           ,[Expenses_1_4]"
            sSql = sSql & vbCrLf & "           ,[Expenses_2_4]"
            sSql = sSql & vbCrLf & "           ,[Expenses_1_5]"
            sSql = sSql & vbCrLf & "           ,[Expenses_2_5]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_1_1]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_2_1]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_1_2]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_2_2]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_1_3]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_2_3]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_1_4]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_2_4]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_1_5]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_2_5]"
            sSql = sSql & vbCrLf & "           ,[Budget_1_1]"
            sSql = sSql & vbCrLf & "           ,[Budget_2_1]"
            sSql = sSql & vbCrLf & "           ,[Budget_1_2]"
            sSql = sSql & vbCrLf & "           ,[Budget_2_2]"
            sSql = sSql & vbCrLf & "           ,[Budget_1_3]"
            sSql = sSql & vbCrLf & "           ,[Budget_2_3]"
            sSql = sSql & vbCrLf & "           ,[Budget_1_4]"
            sSql = sSql & vbCrLf & "           ,[Budget_2_4]"
            sSql = sSql & vbCrLf & "           ,[Budget_1_5]"
            sSql = sSql & vbCrLf & "           ,[Budget_2_5]"
            sSql = sSql & vbCrLf & "           ,[Budgetapproved]"
            sSql = sSql & vbCrLf & "           ,[Budgetproposal]"
            sSql = sSql & vbCrLf & "           ,[Revision1]"
            sSql = sSql & vbCrLf & "           ,[Revision2]"
            sSql = sSql & vbCrLf & "           ,[Revision3]"
            sSql = sSql & vbCrLf & "           ,[Revision4]"
            sSql = sSql & vbCrLf & "           ,[Revision5]"
            sSql = sSql & vbCrLf & "           ,[BudgetRevised1]"
            sSql = sSql & vbCrLf & "           ,[BudgetRevised2]"
            sSql = sSql & vbCrLf & "           ,[BudgetRevised3]"
            sSql = sSql & vbCrLf & "           ,[BudgetRevised4]"
            sSql = sSql & vbCrLf & "           ,[BudgetRevised5]"
            sSql = sSql & vbCrLf & "           ,[PContribution]"
            sSql = sSql & vbCrLf & "           ,[Expenses_1_6]"
            sSql = sSql & vbCrLf & "           ,[Expenses_2_6]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_1_6]"
            sSql = sSql & vbCrLf & "           ,[euroexpenses_2_6]"
            sSql = sSql & vbCrLf & "           ,[Budget_1_6]"
            sSql = sSql & vbCrLf & "           ,[Budget_2_6]"
            sSql = sSql & vbCrLf & "           ,[O_Contribution]"
            sSql = sSql & vbCrLf & "           ,[QuotaTerzi]"
            sSql = sSql & vbCrLf & "           ,[QuotaOng]"
            sSql = sSql & vbCrLf & "           ,[QuotaAltri]"
            sSql = sSql & vbCrLf & " from [" & Nome_Db & "].[dbo].[" & TblOutput & "]"

            EseguiSqlComm(sSql)

' Both skipped and processed projects arrive here, so the cursor always advances and the loop ends
' at EOF.
Prossimo:
            ' The L0 handler stays active, so errors in later projects also show their message.
            On Error GoTo L0
            rrcd2.MoveNext()

        Loop

        Close_rrcd()

        Exit Sub

L0:
        ' For a failure inside the loop, Resume Next continues with the same project's later steps
        ' rather than jumping to the next project.
        MsgBox(Err.Description)
        Resume Next

    End Sub

End Module
