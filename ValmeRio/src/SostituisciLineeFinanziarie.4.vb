' Runs one-off maintenance statements against the database through the shared connection cn, each
' built as text in the module-wide variable sql. Two procedures delete fixed lists of rows from
' Finanziatore, one renames a database object with sp_rename, and one creates a budget table with
' a fixed column layout. Each procedure assigns sql itself before executing it, so they can run in
' any order. Because sql is shared, each error handler reads whatever text the failing procedure
' left there. On failure each routine reports or logs the command text and resumes rather than
' passing the error on.
Option Strict Off
Option Explicit On

Partial Module SostituisciLineeFinanziarie

    ''' <summary>
    ''' Deletes a fixed list of 58 Finanziatore rows by id in one statement, with no parameters and
    ''' no return value.
    ''' </summary>
    Public Sub EliminaRigheFin9()
        On Error GoTo ERR_Elimina

        ' The ids are joined with OR into a single WHERE clause, so the whole list goes to the
        ' server as one DELETE. Ids that no longer exist match no row and cause no error. Each
        ' condition starts on its own line through vbCrLf, which keeps the text readable when the
        ' handler saves it.
        sql = "DELETE FROM  Finanziatore WHERE    IdFinanziatore = 100654"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100655"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 400371"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7500329"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200289"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900206"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200393"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200281"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300244"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200283"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200346"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 8200408"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 8200406"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300210"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300212"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100180"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1100246"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200288"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300242"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300243"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100183"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 400238"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100174"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7500332"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300190"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200349"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200284"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200392"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200282"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200379"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200389"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1200234"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 3900257"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 3900192"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1200225"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1100241"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6600392"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7500327"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6300268"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1200233"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6600422"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200347"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1200231"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6600330"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6600291"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 400236"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6300264"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6300265"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6300266"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6300261"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1200229"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100705"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100653"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100658"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100642"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100638"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100639"


        ' Exit Sub on the next line keeps a successful run from falling through into the error
        ' handler.
        cn.Execute(sql)
        Exit Sub
ERR_Elimina:
        ' Shows the error and then saves the exact failing command through SalvaInTxtComando.
        ' Resume Next continues at the line after cn.Execute, which is Exit Sub, so a failure ends
        ' the procedure without retrying.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Same pattern as EliminaRigheFin9, with a separate list of 22 ids sent as its own DELETE
    ''' statement.
    ''' </summary>
    Public Sub EliminaRigheFin10()
        On Error GoTo ERR_Elimina

        sql = "DELETE FROM  Finanziatore WHERE  IdFinanziatore = 100640"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100624"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100594"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100595"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1200434"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100505"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100494"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100501"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100502"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100554"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100555"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100574"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100581"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100517"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200290"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7500330"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7500333"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 400207"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200386"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200387"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1100245"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200391"



        ' A failure here goes to the same display-save-resume handler as in EliminaRigheFin9.
        cn.Execute(sql)
        Exit Sub
ERR_Elimina:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Renames one database object from NomeOld to NomeNew, logging failures to a text file instead
    ''' of showing them.
    ''' </summary>
    Public Sub RinominaBudget(ByVal NomeOld As String, ByVal NomeNew As String)
        Dim Testo As String

        On Error GoTo ERR_Riga

        ' sp_rename with the 'OBJECT' class renames the object named NomeOld. Single quotes in
        ' both names are doubled, so a name such as A'B becomes N'A''B' and stays one string
        ' literal.
        sql = " EXECUTE sp_rename N'" & Replace(NomeOld, "'", "''") & "', N'" & Replace(NomeNew, "'", "''") & "', 'OBJECT'"
        cn.Execute(sql)
        Exit Sub
ERR_Riga:
        ' The command is rebuilt here rather than read back from sql. It is then prefixed with the
        ' Titolobreve field of the current rrcd0 record, so the log line links the failed rename
        ' to that record.
        sql = " EXECUTE sp_rename N'" & Replace(NomeOld, "'", "''") & "', N'" & Replace(NomeNew, "'", "''") & "', 'OBJECT'"
        Testo = rrcd0.Fields("Titolobreve").Value & "   " & sql
        ' ScriviTxt records the failure in place of the MsgBox used by the other routines, so no
        ' dialog appears.
        ScriviTxt(Testo)

        ' Resumes at Exit Sub, so a failed rename is skipped, not retried.
        Resume Next
    End Sub
    ''' <summary>
    ''' Builds and runs a CREATE TABLE for a budget table named by TblOutput; the argument is passed
    ''' ByRef but never changed.
    ''' </summary>
    Public Sub CreaBudget(ByRef TblOutput As String)

        If IsDBNull(TblOutput) Then Exit Sub
        On Error GoTo ERR_Riga

        sql = ""

        ' TblOutput is inserted unquoted, so it must already be a valid table name. If a table
        ' with that name exists, CREATE TABLE fails and the handler reports it. ID is a plain
        ' nullable int, not an identity or key, so callers supply any ids themselves.
        sql = "CREATE TABLE " & TblOutput & " (ID int  NULL ,"

        sql = sql & vbCrLf & "IDConto INT NULL,"
        sql = sql & vbCrLf & "IDValuta INT NULL,"

        sql = sql & vbCrLf & "Numeroconto nvarchar(255)  NULL,"
        sql = sql & vbCrLf & "Nomeconto nvarchar(255) NULL,"

        'Non imposta il tipoconto perchè il descrizione potrebbe essere uguale al nomeconto

        sql = sql & vbCrLf & "IDTipoConto integer NOT NULL Default 0,"

        'Aggiunto il 7.4.20
        sql = sql & vbCrLf & "ContoReport nvarchar(255) NULL,"


        ' The Expenses, euroexpenses and Budget groups each have twelve columns named _1_1 through
        ' _2_6, with the first number running 1 to 2 and the second 1 to 6. All are money NOT NULL
        ' default 0, so rows inserted without them start at zero rather than NULL.
        sql = sql & vbCrLf & "Expenses_1_1 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_2_1 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_1_2 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_2_2 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_1_3 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_2_3 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_1_4 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_2_4 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_1_5 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_2_5 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_1_6 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Expenses_2_6 money NOT NULL default 0,"

        sql = sql & vbCrLf & "euroexpenses_1_1 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_2_1 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_1_2 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_2_2 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_1_3 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_2_3 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_1_4 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_2_4 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_1_5 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_2_5 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_1_6 money NOT NULL default 0,"
        sql = sql & vbCrLf & "euroexpenses_2_6 money NOT NULL default 0,"

        sql = sql & vbCrLf & "Budget_1_1 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_2_1 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_1_2 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_2_2 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_1_3 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_2_3 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_1_4 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_2_4 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_1_5 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_2_5 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_1_6 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budget_2_6 money NOT NULL default 0,"
        ' Budgetapproved and Budgetproposal, plus the five Revision and five BudgetRevised columns
        ' below, keep the same NOT NULL zero default.
        sql = sql & vbCrLf & "Budgetapproved money NOT NULL default 0,"
        sql = sql & vbCrLf & "Budgetproposal money NOT NULL default 0,"

        sql = sql & vbCrLf & "Revision1 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Revision2 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Revision3 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Revision4 money NOT NULL default 0,"
        sql = sql & vbCrLf & "Revision5 money NOT NULL default 0,"

        sql = sql & vbCrLf & "BudgetRevised1 money NOT NULL default 0,"
        sql = sql & vbCrLf & "BudgetRevised2 money NOT NULL default 0,"
        sql = sql & vbCrLf & "BudgetRevised3 money NOT NULL default 0,"
        sql = sql & vbCrLf & "BudgetRevised4 money NOT NULL default 0,"
        sql = sql & vbCrLf & "BudgetRevised5 money NOT NULL default 0,"

        ' Unlike the money columns, these two integers have no default and accept NULL.
        sql = sql & vbCrLf & "PContribution integer,"
        sql = sql & vbCrLf & "O_Contribution integer,"

        sql = sql & vbCrLf & " QuotaTerzi money NOT NULL default 0,"
        sql = sql & vbCrLf & " QuotaOng money NOT NULL default 0,"
        ' This last column closes the column list. Every earlier fragment ends with a comma, so a
        ' new column must go before this line with its own trailing comma.
        sql = sql & vbCrLf & " QuotaAltri money NOT NULL default 0)"


        cn.Execute(sql)
        Exit Sub
ERR_Riga:
        ' As in the delete routines, the error is shown and the command saved; Resume Next then
        ' reaches Exit Sub, so the table is simply not created.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Module
