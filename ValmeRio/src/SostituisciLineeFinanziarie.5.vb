' Moves budget rows from one table into another by first replacing NULLs with zero in the numeric
' columns of the source table, then copying every row into the destination with one INSERT ...
' SELECT over a fixed column list, and finally dropping the source table. Every statement runs on
' the connection cn, and much of the statement text is built in the sql variable declared outside
' this method, which the error handler passes on. The order matters: zeroing must come before the
' copy for the zeros to reach the new table, and the drop comes last so a failed copy leaves the
' source in place. No transaction is opened here, so statements that succeeded before a failure
' stay applied.
Partial Module SostituisciLineeFinanziarie



    ''' <summary>
    ''' NomeOld and NomeNew are placed into the SQL text exactly as given. NomeNew must already
    ''' exist with all 60 listed columns, because INSERT INTO adds rows but does not create the
    ''' table.
    ''' </summary>
    Public Sub EsportaBudget(ByVal NomeNew As String, ByVal NomeOld As String)
' Any failing Execute jumps straight to Errore and skips every later statement, including the
' DROP.
On Error GoTo Errore
    ' Each UPDATE matches only rows where that column is NULL, so values already present are
    ' untouched. For example, a row with QuotaOng NULL and QuotaTerzi 5 ends with QuotaOng 0 and
    ' QuotaTerzi 5. If a named column does not exist in NomeOld, Execute fails and the run stops
    ' there.
    cn.Execute("UPDATE  " & NomeOld & " set QuotaOng = 0 where QuotaOng is  NULL")
    cn.Execute("UPDATE  " & NomeOld & " set QuotaTerzi = 0 where QuotaTerzi is   NULL")
    cn.Execute("UPDATE  " & NomeOld & " set QuotaAltri = 0 where QuotaAltri is    NULL")
    sql = "UPDATE   " & NomeOld & " set BudgetApproved=0 where  BudgetApproved is NULL"
    cn.Execute(sql)
    sql = "UPDATE   " & NomeOld & " set Revision1=0 where  Revision1 is NULL"
    cn.Execute(sql)
    sql = "UPDATE   " & NomeOld & " set Revision2=0 where  Revision2 is NULL"
    cn.Execute(sql)
    sql = "UPDATE   " & NomeOld & " set Revision3=0 where  Revision3 is NULL"
    cn.Execute(sql)
    sql = "UPDATE   " & NomeOld & " set Revision4=0 where  Revision4 is NULL"
    cn.Execute(sql)
    sql = "UPDATE   " & NomeOld & " set Revision5=0 where  Revision5 is NULL"
    cn.Execute(sql)
    ' These direct Execute calls do not update sql. If one of them fails, the handler receives the
    ' last statement stored in sql, which is the Revision5 UPDATE.
    cn.Execute("Update  " & NomeOld & " Set  IDConto=0 where IDConto IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  IDValuta=0 where IDValuta IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  IDTipoConto=0 where IDTipoConto IS NULL")

    ' The Expenses, euroexpenses and Budget columns carry two indexes: the first is 1 or 2, and
    ' the second runs 1 to 5 here and 6 in a later block. Every combination is zeroed before the
    ' copy.
    cn.Execute("Update  " & NomeOld & " Set  Expenses_1_1=0 where Expenses_1_1 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Expenses_2_1=0 where Expenses_2_1 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Expenses_1_2=0 where Expenses_1_2 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Expenses_2_2=0 where Expenses_2_2 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Expenses_1_3=0 where Expenses_1_3 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Expenses_2_3=0 where Expenses_2_3 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Expenses_1_4=0 where Expenses_1_4 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Expenses_2_4=0 where Expenses_2_4 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Expenses_1_5=0 where Expenses_1_5 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Expenses_2_5=0 where Expenses_2_5 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  euroexpenses_1_1=0 where euroexpenses_1_1 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  euroexpenses_2_1=0 where euroexpenses_2_1 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  euroexpenses_1_2=0 where euroexpenses_1_2 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  euroexpenses_2_2=0 where euroexpenses_2_2 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  euroexpenses_1_3=0 where euroexpenses_1_3 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  euroexpenses_2_3=0 where euroexpenses_2_3 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  euroexpenses_1_4=0 where euroexpenses_1_4 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  euroexpenses_2_4=0 where euroexpenses_2_4 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  euroexpenses_1_5=0 where euroexpenses_1_5 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  euroexpenses_2_5=0 where euroexpenses_2_5 IS NULL")

    cn.Execute("Update  " & NomeOld & " Set  Budget_1_1=0 where Budget_1_1 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Budget_2_1=0 where Budget_2_1 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Budget_1_2=0 where Budget_1_2 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Budget_2_2=0 where Budget_2_2 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Budget_1_3=0 where Budget_1_3 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Budget_2_3=0 where Budget_2_3 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Budget_1_4=0 where Budget_1_4 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Budget_2_4=0 where Budget_2_4 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Budget_1_5=0 where Budget_1_5 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Budget_2_5=0 where Budget_2_5 IS NULL")

    ' Budgetproposal, BudgetRevised1 to BudgetRevised5 and PContribution are zeroed only in this
    ' block.
    cn.Execute("Update  " & NomeOld & " Set  Budgetapproved=0 where Budgetapproved IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Budgetproposal=0 where Budgetproposal IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Revision1=0 where Revision1 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Revision2=0 where Revision2 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Revision3=0 where Revision3 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Revision4=0 where Revision4 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Revision5=0 where Revision5 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  BudgetRevised1=0 where BudgetRevised1 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  BudgetRevised2=0 where BudgetRevised2 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  BudgetRevised3=0 where BudgetRevised3 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  BudgetRevised4=0 where BudgetRevised4 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  BudgetRevised5=0 where BudgetRevised5 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  PContribution=0 where PContribution IS NULL")

    ' The sixth-index columns and O_Contribution are zeroed only here. ID, Numeroconto, Nomeconto
    ' and ContoReport are never zeroed, so any NULLs in them reach NomeNew unchanged.
    cn.Execute("Update  " & NomeOld & " Set  Expenses_1_6=0 where Expenses_1_6 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Expenses_2_6=0 where Expenses_2_6 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  euroexpenses_1_6=0 where euroexpenses_1_6 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  euroexpenses_2_6=0 where euroexpenses_2_6 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Budget_1_6=0 where Budget_1_6 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  Budget_2_6=0 where Budget_2_6 IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  O_Contribution=0 where O_Contribution IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  QuotaTerzi=0 where QuotaTerzi IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  QuotaOng=0 where QuotaOng IS NULL")
    cn.Execute("Update  " & NomeOld & " Set  QuotaAltri=0 where QuotaAltri IS NULL")

    ' The target list and the SELECT list pair columns by position, not by name. Both hold the
    ' same 60 names in the same order, so the 8th target, Expenses_1_1, receives the 8th selected
    ' value, Expenses_1_1. A new column must be added at the same position in both lists, and to
    ' the zeroing blocks if it should never arrive as NULL.
    sql = "INSERT INTO " & NomeNew & " ("
    sql = sql & vbCrLf & " ID "
    sql = sql & vbCrLf & " , IDConto "
    sql = sql & vbCrLf & " , IDValuta "
    sql = sql & vbCrLf & " , Numeroconto "
    sql = sql & vbCrLf & " , Nomeconto "
    sql = sql & vbCrLf & " , IDTipoConto "
    sql = sql & vbCrLf & " , ContoReport "
    sql = sql & vbCrLf & " , Expenses_1_1 "
    sql = sql & vbCrLf & " , Expenses_2_1 "
    sql = sql & vbCrLf & " , Expenses_1_2 "
    sql = sql & vbCrLf & " , Expenses_2_2 "
    sql = sql & vbCrLf & " , Expenses_1_3 "
    sql = sql & vbCrLf & " , Expenses_2_3 "
    sql = sql & vbCrLf & " , Expenses_1_4 "
    sql = sql & vbCrLf & " , Expenses_2_4 "
    sql = sql & vbCrLf & " , Expenses_1_5 "
    sql = sql & vbCrLf & " , Expenses_2_5 "
    sql = sql & vbCrLf & " , Expenses_1_6 "
    sql = sql & vbCrLf & " , Expenses_2_6 "
    sql = sql & vbCrLf & " , euroexpenses_1_1 "
    sql = sql & vbCrLf & " , euroexpenses_2_1 "
    sql = sql & vbCrLf & " , euroexpenses_1_2 "
    sql = sql & vbCrLf & " , euroexpenses_2_2 "
    sql = sql & vbCrLf & " , euroexpenses_1_3 "
    sql = sql & vbCrLf & " , euroexpenses_2_3 "
    sql = sql & vbCrLf & " , euroexpenses_1_4 "
    sql = sql & vbCrLf & " , euroexpenses_2_4 "
    sql = sql & vbCrLf & " , euroexpenses_1_5 "
    sql = sql & vbCrLf & " , euroexpenses_2_5 "
    sql = sql & vbCrLf & " , euroexpenses_1_6 "
    sql = sql & vbCrLf & " , euroexpenses_2_6 "
    sql = sql & vbCrLf & " , Budget_1_1 "
    sql = sql & vbCrLf & " , Budget_2_1 "
    sql = sql & vbCrLf & " , Budget_1_2 "
    sql = sql & vbCrLf & " , Budget_2_2 "
    sql = sql & vbCrLf & " , Budget_1_3 "
    sql = sql & vbCrLf & " , Budget_2_3 "
    sql = sql & vbCrLf & " , Budget_1_4 "
    sql = sql & vbCrLf & " , Budget_2_4 "
    sql = sql & vbCrLf & " , Budget_1_5 "
    sql = sql & vbCrLf & " , Budget_2_5 "
    sql = sql & vbCrLf & " , Budget_1_6 "
    sql = sql & vbCrLf & " , Budget_2_6 "
    sql = sql & vbCrLf & " , Budgetapproved "
    sql = sql & vbCrLf & " , Budgetproposal "
    sql = sql & vbCrLf & " , Revision1 "
    sql = sql & vbCrLf & " , Revision2 "
    sql = sql & vbCrLf & " , Revision3 "
    sql = sql & vbCrLf & " , Revision4 "
    sql = sql & vbCrLf & " , Revision5 "
    sql = sql & vbCrLf & " , BudgetRevised1 "
    sql = sql & vbCrLf & " , BudgetRevised2 "
    sql = sql & vbCrLf & " , BudgetRevised3 "
    sql = sql & vbCrLf & " , BudgetRevised4 "
    sql = sql & vbCrLf & " , BudgetRevised5 "
    sql = sql & vbCrLf & " , PContribution "
    sql = sql & vbCrLf & " , O_Contribution "
    sql = sql & vbCrLf & " , QuotaTerzi "
    sql = sql & vbCrLf & " , QuotaOng "
    sql = sql & vbCrLf & " , QuotaAltri  "
    sql = sql & vbCrLf & " )"
    ' The SELECT has no WHERE clause, so every row of NomeOld is copied. An empty source inserts
    ' nothing and still goes on to the DROP. ID is copied explicitly, so if ID is unique in
    ' NomeNew, any row whose ID is already there makes the whole insert fail.
    sql = sql & vbCrLf & " SELECT "
    sql = sql & vbCrLf & " ID "
    sql = sql & vbCrLf & ",  IDConto "
    sql = sql & vbCrLf & " , IDValuta "
    sql = sql & vbCrLf & " , Numeroconto "
    sql = sql & vbCrLf & " , Nomeconto "
    sql = sql & vbCrLf & " , IDTipoConto "
    sql = sql & vbCrLf & " , ContoReport "
    sql = sql & vbCrLf & " , Expenses_1_1 "
    sql = sql & vbCrLf & " , Expenses_2_1 "
    sql = sql & vbCrLf & " , Expenses_1_2 "
    sql = sql & vbCrLf & " , Expenses_2_2 "
    sql = sql & vbCrLf & " , Expenses_1_3 "
    sql = sql & vbCrLf & " , Expenses_2_3 "
    sql = sql & vbCrLf & " , Expenses_1_4 "
    sql = sql & vbCrLf & " , Expenses_2_4 "
    sql = sql & vbCrLf & " , Expenses_1_5 "
    sql = sql & vbCrLf & " , Expenses_2_5 "
    sql = sql & vbCrLf & " , Expenses_1_6 "
    sql = sql & vbCrLf & " , Expenses_2_6 "
    sql = sql & vbCrLf & " , euroexpenses_1_1 "
    sql = sql & vbCrLf & " , euroexpenses_2_1 "
    sql = sql & vbCrLf & " , euroexpenses_1_2 "
    sql = sql & vbCrLf & " , euroexpenses_2_2 "
    sql = sql & vbCrLf & " , euroexpenses_1_3 "
    sql = sql & vbCrLf & " , euroexpenses_2_3 "
    sql = sql & vbCrLf & " , euroexpenses_1_4 "
    sql = sql & vbCrLf & " , euroexpenses_2_4 "
    sql = sql & vbCrLf & " , euroexpenses_1_5 "
    sql = sql & vbCrLf & " , euroexpenses_2_5 "
    sql = sql & vbCrLf & " , euroexpenses_1_6 "
    sql = sql & vbCrLf & " , euroexpenses_2_6 "
    sql = sql & vbCrLf & " , Budget_1_1 "
    sql = sql & vbCrLf & " , Budget_2_1 "
    sql = sql & vbCrLf & " , Budget_1_2 "
    sql = sql & vbCrLf & " , Budget_2_2 "
    sql = sql & vbCrLf & " , Budget_1_3 "
    sql = sql & vbCrLf & " , Budget_2_3 "
    sql = sql & vbCrLf & " , Budget_1_4 "
    sql = sql & vbCrLf & " , Budget_2_4 "
    sql = sql & vbCrLf & " , Budget_1_5 "
    sql = sql & vbCrLf & " , Budget_2_5 "
    sql = sql & vbCrLf & " , Budget_1_6 "
    sql = sql & vbCrLf & " , Budget_2_6 "
    sql = sql & vbCrLf & " , Budgetapproved "
    sql = sql & vbCrLf & " , Budgetproposal "
    sql = sql & vbCrLf & " , Revision1 "
    sql = sql & vbCrLf & " , Revision2 "
    sql = sql & vbCrLf & " , Revision3 "
    sql = sql & vbCrLf & " , Revision4 "
    sql = sql & vbCrLf & " , Revision5 "
    sql = sql & vbCrLf & " , BudgetRevised1 "
    sql = sql & vbCrLf & " , BudgetRevised2 "
    sql = sql & vbCrLf & " , BudgetRevised3 "
    sql = sql & vbCrLf & " , BudgetRevised4 "
    sql = sql & vbCrLf & " , BudgetRevised5 "
    sql = sql & vbCrLf & " , PContribution "
    sql = sql & vbCrLf & " , O_Contribution "
    sql = sql & vbCrLf & " , QuotaTerzi "
    sql = sql & vbCrLf & " , QuotaOng "
    sql = sql & vbCrLf & " , QuotaAltri  "
    sql = sql & vbCrLf & " from " & NomeOld & ""
    
    ' The copy is a single statement. If it fails, control reaches Errore before the DROP runs, so
    ' NomeOld keeps its rows, with the zeroing already applied.
    cn.Execute(sql)
    ' The drop runs only after the copy succeeds; from then on the rows exist only in NomeNew.
    ' Storing the statement in sql means a failed drop reports the DROP text.
    sql = "DROP TABLE " & NomeOld

    cn.Execute(sql)


Uscita:
' Exit Sub keeps the normal path from falling through into the error handler.
Exit Sub
Errore:
' The error is shown only in a message box and is not raised again to the caller.
MsgBox(Err.Description)
' Passes SalvaInTxtComando the statement text last stored in sql, which is not necessarily the
' statement that failed.
SalvaInTxtComando(sql)
' Resume Uscita clears the error state and leaves through Exit Sub, so the caller returns normally
' whether or not the export succeeded and cannot tell the two cases apart.
Resume Uscita
    End Sub


End Module
