''' <summary>
''' Copies budget data from a source database into a destination database for each project whose id
''' is above 10000001, reading the project list through the synchronization connection. For each
''' project, the per-project routine checks that its temporary budget table exists locally, makes
''' sure that table exists on the main connection and empties it there, and then runs two batches.
''' The first batch copies the budget table across catalogs with INSERT…SELECT. The second replaces
''' the sub-budget rows of that project's accounts. It then recomputes the FirstBudget and Revisions
''' totals of the project's accounts through cn. State is shared through the recordset rrcd2, the
''' connections cn and cn_Synchro, and the table name VariabiliComuni.Nome_tabella.
''' </summary>
Module SincronizzaBudgetDaLoco

    ''' <summary>
    ''' Walks the project list in recordset order and calls ImportaTabBudegtInMainDb once per id,
    ''' passing the destination and source catalog names through unchanged.
    ''' </summary>
    Sub ImportBudgetsDaLoco(ByRef NomeDbDest As String, ByRef Nb_Fonte As String)

        '=======================
        '  salva i budgets

        TblInput = "select * from progetti where   id > 10000001 "
        ' The filter is strict, so id 10000001 itself is skipped and 10000002 is the first
        ' included; TblInput is shared, so its previous value is overwritten.
        rrcd2.Open(TblInput, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' The Try starts only after Open succeeds; from here on, Finally closes rrcd2 even when an
        ' import throws, and that exception also ends the loop for the remaining projects.
        Try
        Do While rrcd2.EOF = False
            Dim campo_id As ADODB.Field

            campo_id = rrcd2("id")
            ' The field value is converted to the Double ByRef parameter; any exception raised
            ' inside the import stops the whole walk.
            ImportaTabBudegtInMainDb(campo_id.Value, NomeDbDest, Nb_Fonte)

            ' Without this advance the loop would import the same project forever.
            rrcd2.MoveNext()
        Loop
        Finally
            rrcd2.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Has no return value; its whole effect is on the tables behind cn and on the destination and
    ''' source catalogs named by NomeDbDest and Nb_Fonte.
    ''' </summary>
    Sub ImportaTabBudegtInMainDb(ByRef id As Double, ByRef NomeDbDest As String, ByRef Nb_Fonte As String)

        Dim idValutaLoco As Double
        ' Per-project temporary table name, derived from the id by F_TabBudgetTempDb.
        Dim NomeTabBudgetTemp As String = F_TabBudgetTempDb(id)
        Dim sqlImport As String
        ' Read up front; it chooses below whether FirstBudget comes from BudgetProposal (values
        ' above 1001) or from BudgetApproved.
        idValutaLoco = F_ValutaReport(id)

        ' A project with no local temporary table is skipped entirely: no table is created and no
        ' budget or sub-budget rows are touched.
        If VerificaTabellaInLoco(NomeTabBudgetTemp) = False Then Exit Sub

        '=====================================
        'Crea la tabella se non esiste su hq1

        If VerificaTabellaInMainDB(NomeTabBudgetTemp) = False Then
            ' Runs only when the table is absent on the main side, so the Delete below always has
            ' a table to work on.
            CreaTabellaBudget(NomeTabBudgetTemp)
        End If


        '=====================================
        'ESEGUE LE OPERAZIONI DI VERIFICA E PULIZIA PRECEDENTI per tutti i rcd di budget di tutti progeti del ramo
        cn.Execute("Delete  from " & NomeTabBudgetTemp)
        ' Resets only the VB Err object; an exception thrown by the Execute above is not caught
        ' here and leaves the sub.
        Err.Clear()


        cn.Execute("UPDATE " & NomeTabBudgetTemp & " SET IDTipoConto=0 where IDTipoConto is null")
        ' The same table name is normalized on the synchronization connection, so null account
        ' types read there appear as 0.
        cn_Synchro.Execute("UPDATE " & NomeTabBudgetTemp & " SET IDTipoConto=0 where IDTipoConto is null")


        '==============================================
        'imposta sql per spostare i dati sul balance sale da loco a HQ1

        'INSERISCE I BUDGET SU HQ1
        '-----------------
        sqlImport = ""
        ' The INSERT and SELECT lists pair columns by position, so a column added to one list must
        ' be added at the same place in the other; only the catalog differs between destination
        ' and source.
        sqlImport = sqlImport & vbCrLf & "INSERT INTO [" & NomeDbDest & "].[dbo].[" & VariabiliComuni.Nome_tabella & "] ("

        sqlImport = sqlImport & vbCrLf & " [ID]"
        sqlImport = sqlImport & vbCrLf & ", [IDConto]"
        sqlImport = sqlImport & vbCrLf & " ,[IDValuta]"
        sqlImport = sqlImport & vbCrLf & " ,[Numeroconto]"
        sqlImport = sqlImport & vbCrLf & " ,[Nomeconto]"
        sqlImport = sqlImport & vbCrLf & " ,[IDTipoConto]"
        sqlImport = sqlImport & vbCrLf & " ,[ContoReport]"
        ' Each of the Expenses, euroexpenses and Budget families has twelve columns, _1_n and _2_n
        ' for n from 1 to 6.
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_1_1]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_2_1]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_1_2]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_2_2]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_1_3]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_2_3]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_1_4]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_2_4]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_1_5]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_2_5]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_1_6]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_2_6]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_1_1]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_2_1]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_1_2]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_2_2]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_1_3]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_2_3]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_1_4]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_2_4]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_1_5]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_2_5]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_1_6]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_2_6]"

        sqlImport = sqlImport & vbCrLf & " ,[Budget_1_1]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_2_1]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_1_2]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_2_2]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_1_3]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_2_3]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_1_4]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_2_4]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_1_5]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_2_5]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_1_6]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_2_6]"

        sqlImport = sqlImport & vbCrLf & " ,[Budgetapproved]"
        sqlImport = sqlImport & vbCrLf & " ,[Budgetproposal]"
        sqlImport = sqlImport & vbCrLf & " ,[Revision1]"
        sqlImport = sqlImport & vbCrLf & " ,[Revision2]"
        sqlImport = sqlImport & vbCrLf & " ,[Revision3]"
        sqlImport = sqlImport & vbCrLf & " ,[Revision4]"
        sqlImport = sqlImport & vbCrLf & " ,[Revision5]"
        sqlImport = sqlImport & vbCrLf & " ,[BudgetRevised1]"
        sqlImport = sqlImport & vbCrLf & " ,[BudgetRevised2]"
        sqlImport = sqlImport & vbCrLf & " ,[BudgetRevised3]"
        sqlImport = sqlImport & vbCrLf & " ,[BudgetRevised4]"
        sqlImport = sqlImport & vbCrLf & " ,[BudgetRevised5]"
        sqlImport = sqlImport & vbCrLf & " ,[PContribution]"
        sqlImport = sqlImport & vbCrLf & " ,[O_Contribution]"
        sqlImport = sqlImport & vbCrLf & " ,[QuotaTerzi]"
        sqlImport = sqlImport & vbCrLf & " ,[QuotaOng]"
        sqlImport = sqlImport & vbCrLf & " ,[QuotaAltri] "
        sqlImport = sqlImport & vbCrLf & " )"

        sqlImport = sqlImport & vbCrLf & " SELECT "
        sqlImport = sqlImport & vbCrLf & " [ID]"
        sqlImport = sqlImport & vbCrLf & ", [IDConto]"
        sqlImport = sqlImport & vbCrLf & " ,[IDValuta]"
        sqlImport = sqlImport & vbCrLf & " ,[Numeroconto]"
        sqlImport = sqlImport & vbCrLf & " ,[Nomeconto]"
        sqlImport = sqlImport & vbCrLf & " ,[IDTipoConto]"
        sqlImport = sqlImport & vbCrLf & " ,[ContoReport]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_1_1]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_2_1]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_1_2]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_2_2]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_1_3]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_2_3]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_1_4]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_2_4]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_1_5]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_2_5]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_1_6]"
        sqlImport = sqlImport & vbCrLf & " ,[Expenses_2_6]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_1_1]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_2_1]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_1_2]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_2_2]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_1_3]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_2_3]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_1_4]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_2_4]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_1_5]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_2_5]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_1_6]"
        sqlImport = sqlImport & vbCrLf & " ,[euroexpenses_2_6]"

        sqlImport = sqlImport & vbCrLf & " ,[Budget_1_1]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_2_1]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_1_2]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_2_2]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_1_3]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_2_3]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_1_4]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_2_4]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_1_5]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_2_5]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_1_6]"
        sqlImport = sqlImport & vbCrLf & " ,[Budget_2_6]"

        sqlImport = sqlImport & vbCrLf & " ,[Budgetapproved]"
        sqlImport = sqlImport & vbCrLf & " ,[Budgetproposal]"
        sqlImport = sqlImport & vbCrLf & " ,[Revision1]"
        sqlImport = sqlImport & vbCrLf & " ,[Revision2]"
        sqlImport = sqlImport & vbCrLf & " ,[Revision3]"
        sqlImport = sqlImport & vbCrLf & " ,[Revision4]"
        sqlImport = sqlImport & vbCrLf & " ,[Revision5]"
        sqlImport = sqlImport & vbCrLf & " ,[BudgetRevised1]"
        sqlImport = sqlImport & vbCrLf & " ,[BudgetRevised2]"
        sqlImport = sqlImport & vbCrLf & " ,[BudgetRevised3]"
        sqlImport = sqlImport & vbCrLf & " ,[BudgetRevised4]"
        sqlImport = sqlImport & vbCrLf & " ,[BudgetRevised5]"
        sqlImport = sqlImport & vbCrLf & " ,[PContribution]"
        sqlImport = sqlImport & vbCrLf & " ,[O_Contribution]"
        sqlImport = sqlImport & vbCrLf & " ,[QuotaTerzi]"
        sqlImport = sqlImport & vbCrLf & " ,[QuotaOng]"
        sqlImport = sqlImport & vbCrLf & " ,[QuotaAltri] "

        ' No WHERE clause here, so every row of the source table is copied on each call, whatever
        ' id is.
        sqlImport = sqlImport & vbCrLf & " from [" & Nb_Fonte & "].[dbo].[" & VariabiliComuni.Nome_tabella & "]"

        ' CreaEseguiSpImport receives the finished SQL text.
        CreaEseguiSpImport(sqlImport)


        '========================================
        'IMPORTA ANCHE I SUB BUDGET
        '-------------------------------
        sqlImport = "DELETE FROM [" & NomeDbDest & "].[dbo].[ContiRes] "
        ' The DELETE removes destination ContiRes rows whose idConto the source CONTI maps to this
        ' project. For example, if source accounts 5 and 7 belong to the project and have source
        ' ContiRes rows, destination rows 5 and 7 go, while destination-only accounts stay.
        sqlImport = sqlImport & vbCrLf & " where "
        sqlImport = sqlImport & vbCrLf & " Exists( select CR.idConto"
        sqlImport = sqlImport & vbCrLf & " from [" & Nb_Fonte & "].[dbo].[ContiRes] CR"
        sqlImport = sqlImport & vbCrLf & " INNER Join [" & Nb_Fonte & "].[dbo].[CONTI]  C ON Cr.idconto=C.idconto"
        sqlImport = sqlImport & vbCrLf & " where "
        sqlImport = sqlImport & vbCrLf & " CR.idConto = [" & NomeDbDest & "].[dbo].[ContiRes].idConto"
        sqlImport = sqlImport & vbCrLf & " AND C.idProgetto =" & id
        sqlImport = sqlImport & vbCrLf & ") "

        ' Appended to the same string as the DELETE, so both run in one batch and the project's
        ' rows are replaced rather than duplicated.
        sqlImport = sqlImport & vbCrLf & "INSERT INTO [" & NomeDbDest & "].[dbo].[ContiRes] ("

        sqlImport = sqlImport & vbCrLf & "  IDConto "
        sqlImport = sqlImport & vbCrLf & ", CDiretto "
        sqlImport = sqlImport & vbCrLf & ", Partner "
        sqlImport = sqlImport & vbCrLf & ", NrAtt"

        ' Adds Res1 through Res20; the loop under SELECT must produce the identical list so
        ' positions match.
        For i = 1 To 20
            sqlImport = sqlImport & vbCrLf & ", Res" & i
        Next

        sqlImport = sqlImport & vbCrLf & ", OtherRes"

        sqlImport = sqlImport & vbCrLf & ")"
        sqlImport = sqlImport & vbCrLf & "  SELECT "

        ' IDConto is qualified with CR because the joined CONTI also has an idconto column.
        sqlImport = sqlImport & vbCrLf & "  CR.IDConto "
        sqlImport = sqlImport & vbCrLf & ", CDiretto "
        sqlImport = sqlImport & vbCrLf & ", Partner "
        sqlImport = sqlImport & vbCrLf & ", NrAtt"

        For i = 1 To 20
            sqlImport = sqlImport & vbCrLf & ", Res" & i
        Next
        sqlImport = sqlImport & vbCrLf & ", OtherRes"


        sqlImport = sqlImport & vbCrLf & " from [" & Nb_Fonte & "].[dbo].[ContiRes] CR"
        sqlImport = sqlImport & vbCrLf & " INNER Join [" & Nb_Fonte & "].[dbo].[CONTI]  C ON Cr.idconto=C.idconto"
        sqlImport = sqlImport & vbCrLf & " where "
        ' id is a Double concatenated as text; whole ids such as 10000002 print without decimals.
        sqlImport = sqlImport & vbCrLf & " C.idProgetto =" & id

        CreaEseguiSpImport(sqlImport)


        ''AGGIORNA INDICE PRIMO BUDGET e revision 

        If idValutaLoco > 1001 Then
            ' Runs on cn with an unqualified table name, so it reads that table in cn's current
            ' database. The HAVING makes the subquery return no row for an account with no rows or
            ' only null proposals, which sets FirstBudget to NULL until the later update turns it
            ' into 0.
            sql = "UPDATE conti SET FirstBudget = (Select Max(BudgetProposal) As Massimo FROM " & VariabiliComuni.Nome_tabella
            sql = sql & vbCrLf & "    where  idconto = conti.idconto HAVING not  Max(BudgetProposal) is null ) where idprogetto =" & id
            cn.Execute(sql)
        Else
            ' Same pattern as above, with BudgetApproved used for currency ids of 1001 or below.
            sql = "UPDATE conti SET FirstBudget = (Select Max(BudgetApproved) As Massimo FROM " & VariabiliComuni.Nome_tabella
            sql = sql & vbCrLf & "    where  idconto = conti.idconto HAVING not  Max(BudgetApproved) is null ) where idprogetto =" & id
            cn.Execute(sql)
        End If

        ' The five-revision sum is null when any one revision is null, and MAX skips such rows.
        ' For example, rows summing 10+0+5+0+0=15 and 20 give Revisions=20, and a row with
        ' Revision3 null is left out.
        sql = "UPDATE conti SET Revisions = (Select Max(Revision1+Revision2+Revision3+Revision4+Revision5) as massimo FROM " & VariabiliComuni.Nome_tabella
        sql = sql & vbCrLf & "  where  idconto = conti.idconto having not Max(Revision1+Revision2+Revision3+Revision4+Revision5) is NULL) where idprogetto =" & id
        cn.Execute(sql)

        ' Must follow the updates above, because it replaces the NULLs they leave for accounts
        ' without usable rows.
        sql = "UPDATE conti SET FirstBudget = 0 where FirstBudget IS NULL AND idprogetto =" & id
        cn.Execute(sql)
        sql = "UPDATE conti SET Revisions = 0 where Revisions IS NULL AND idprogetto =" & id
        cn.Execute(sql)

        On Error Resume Next
        Exit Sub
    End Sub

End Module
