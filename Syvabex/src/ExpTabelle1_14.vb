' Copies all rows of a series of dbo tables from the database named by ApriDbSede.Nome_Db into the
' same-named tables of the database passed as Nome_Database, with one Sub per table. Each Sub
' builds a single INSERT ... SELECT text in the shared Ssql string and hands it to
' ImportaInHq1.CreaEseguiSpExport to run, so each call replaces the text left by the previous one.
' Every Sub except the first two puts the text from ModuliUniversali.F_Accendi before the
' statement and the text from F_Spegni after it, for the same table, so all three pieces go out in
' one string. On failure, each handler shows the error and calls Spegni for the wrapped tables,
' and the first seven handlers also save the command text. Each handler ends with Resume Next.
Partial Module ExpTabelle1_14
    Public errorImp As Boolean
    Dim NumInd As Double
    Dim PS As Short

    ''' <summary>
    ''' Copies the seven language and description columns of ElencoTabelleFormSynchro. There is no
    ''' F_Accendi/F_Spegni wrapping, so the handler only reports the error and saves the text.
    ''' </summary>
    Public Sub Export_ElencoTabelleFormSynchro(ByRef Nome_Database As String)
        On Error GoTo L0
        ' Clears any error state left by earlier code, so the Err.Description shown in L0 belongs
        ' to this Sub's failure.
        Err.Clear()
        ' Both database names are bracket-quoted, and Replace doubles each closing bracket. A name
        ' such as Db]1 becomes [Db]]1], which T-SQL still reads as one identifier. Each literal
        ' starts with a line break, so the finished text has one column per line and no tokens run
        ' together.
        Ssql = "
INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ElencoTabelleFormSynchro] ("
        Ssql = Ssql & "
 NomeTabella,"
        Ssql = Ssql & "
 Descr,"
        Ssql = Ssql & "
 IT ,"
        Ssql = Ssql & "
 EN ,"
        Ssql = Ssql & "
 PO ,"
        Ssql = Ssql & "
 ES ,"
        Ssql = Ssql & "
 FR "
        Ssql = Ssql & "
 )"
        ' The SELECT columns are matched to the INSERT list by position, not by name. The two
        ' lists must keep the same count and order, or values land in the wrong columns or the
        ' statement fails.
        Ssql = Ssql & "
 SELECT "
        Ssql = Ssql & "
 NomeTabella,"
        Ssql = Ssql & "
 Descr,"
        Ssql = Ssql & "
 IT ,"
        Ssql = Ssql & "
 EN ,"
        Ssql = Ssql & "
 PO ,"
        Ssql = Ssql & "
 ES ,"
        Ssql = Ssql & "
 FR "
        ' There is no WHERE clause, so every source row is sent. Nothing here checks whether
        ' matching rows already exist in the target.
        Ssql = Ssql & "
 from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[ElencoTabelleFormSynchro]"

        ' Execution happens only once the whole text is built. The Exit Sub after it keeps the
        ' success path from falling into L0.
        Call ImportaInHq1.CreaEseguiSpExport(Ssql)
        Exit Sub
L0:

        ' After the message, SalvaInTxtComando receives the text as built so far. Resume Next then
        ' continues after the statement that raised. An error inside CreaEseguiSpExport resumes at
        ' Exit Sub. An error while the string is being built resumes at the next concatenation, so
        ' the statement is still sent.
        MsgBox(Err.Description)
        Call ModuliUniversali.SalvaInTxtComando(Ssql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Two-column copy of AreeBilanci with the same unwrapped shape and handler as the Sub above.
    ''' </summary>
    Public Sub Export_AreeBilanci(ByRef Nome_Database As String)
        On Error GoTo L0
        Err.Clear()
        Ssql = "
INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[AreeBilanci] ("
        Ssql = Ssql & "
IdAreaBil"
        Ssql = Ssql & "
 ,Descrizione"
        Ssql = Ssql & "
 )"
        Ssql = Ssql & "
 SELECT "
        Ssql = Ssql & "
IdAreaBil"
        Ssql = Ssql & "
 ,Descrizione"
        Ssql = Ssql & "
 from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[AreeBilanci]"

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)
        Exit Sub
L0:

        MsgBox(Err.Description)
        Call ModuliUniversali.SalvaInTxtComando(Ssql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Exports the 14 columns of AreeGeografiche. The string sent is the F_Accendi text, then the
    ''' INSERT ... SELECT, then the F_Spegni text, all run by one CreaEseguiSpExport call.
    ''' </summary>
    Public Sub Export_AreeGeografiche(ByRef Nome_Database As String)
        On Error GoTo L0
        Err.Clear()
        ' The vbCrLf before the F_Accendi text, and the one around the F_Spegni text, keep those
        ' pieces on their own lines, apart from the INSERT tokens.
        Ssql = vbCrLf & ModuliUniversali.F_Accendi(Nome_Database, "AreeGeografiche")
        Ssql = Ssql & "
INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[AreeGeografiche] ("
        Ssql = Ssql & "
IdAutonumber"
        Ssql = Ssql & "
 , IdAreaGeo "
        Ssql = Ssql & "
 , Descrizione "
        Ssql = Ssql & "
 , IdSedePrincipale "
        Ssql = Ssql & "
 , IdSede "
        Ssql = Ssql & "
 , idstatoCoordinamento "
        Ssql = Ssql & "
 , Coordinamento "
        Ssql = Ssql & "
 , idstatoSede"
        Ssql = Ssql & "
 , Sede "
        Ssql = Ssql & "
 , idDipendenza"
        Ssql = Ssql & "
 , Dipendenza"
        Ssql = Ssql & "
 , idstatoDipendenza"
        Ssql = Ssql & "
 , ComodoAutoNumberSede"
        Ssql = Ssql & "
 , IdSedelocale "
        Ssql = Ssql & "
 )"
        Ssql = Ssql & "
 SELECT "
        Ssql = Ssql & "
IdAutonumber"
        Ssql = Ssql & "
 , IdAreaGeo "
        Ssql = Ssql & "
 , Descrizione "
        Ssql = Ssql & "
 , IdSedePrincipale "
        Ssql = Ssql & "
 , IdSede "
        Ssql = Ssql & "
 , idstatoCoordinamento "
        Ssql = Ssql & "
 , Coordinamento "
        Ssql = Ssql & "
 , idstatoSede"
        Ssql = Ssql & "
 , Sede "
        Ssql = Ssql & "
 , idDipendenza"
        Ssql = Ssql & "
 , Dipendenza"
        Ssql = Ssql & "
 , idstatoDipendenza"
        Ssql = Ssql & "
 , ComodoAutoNumberSede"
        Ssql = Ssql & "
 , IdSedelocale "
        Ssql = Ssql & "
 from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[AreeGeografiche]"
        ' The table name given here must match the one given to F_Accendi and to Spegni in the
        ' handler. Renaming the table means changing all three literals plus the bracketed names
        ' in INSERT and FROM.
        Ssql = Ssql & vbCrLf & ModuliUniversali.F_Spegni(Nome_Database, "AreeGeografiche") & vbCrLf

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)
        Exit Sub
L0:

        MsgBox(Err.Description)
        Call ModuliUniversali.SalvaInTxtComando(Ssql)
        ' Spegni runs here as a separate call, whether or not the F_Spegni text in the batch was
        ' executed. If F_Accendi itself raised, Resume Next goes on at the INSERT line. The
        ' statement is then still built and sent, without its F_Accendi prefix but with the
        ' F_Spegni suffix.
        Call ModuliUniversali.Spegni(Nome_Database, "AreeGeografiche")
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies the four columns of AreeGeograficheSede, wrapped and handled like AreeGeografiche.
    ''' </summary>
    Public Sub Export_AreeGeograficheSede(ByRef Nome_Database As String)
        On Error GoTo L0
        Err.Clear()
        ' The F_Accendi text comes first in the batch, so anything it sets up is in place before
        ' the INSERT in the same string.
        Ssql = vbCrLf & ModuliUniversali.F_Accendi(Nome_Database, "AreeGeograficheSede")
        Ssql = Ssql & "
INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[AreeGeograficheSede] ("
        Ssql = Ssql & "
idAutonumber"
        Ssql = Ssql & "
 ,IdAreaGeo"
        Ssql = Ssql & "
 ,IdSede"
        Ssql = Ssql & "
 ,DataInvio"
        Ssql = Ssql & "
 )"
        Ssql = Ssql & "
 SELECT "
        Ssql = Ssql & "
idAutonumber"
        Ssql = Ssql & "
 ,IdAreaGeo"
        Ssql = Ssql & "
 ,IdSede"
        Ssql = Ssql & "
 ,DataInvio"
        Ssql = Ssql & "
 from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[AreeGeograficheSede]"
        ' The F_Spegni text is the last piece. The trailing vbCrLf ends the batch with a line
        ' break.
        Ssql = Ssql & vbCrLf & ModuliUniversali.F_Spegni(Nome_Database, "AreeGeograficheSede") & vbCrLf

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)
        Exit Sub
L0:

        MsgBox(Err.Description)
        Call ModuliUniversali.SalvaInTxtComando(Ssql)
        ' The table literal passed to Spegni matches the one used for F_Accendi and F_Spegni
        ' above, so the error path acts on the same table.
        Call ModuliUniversali.Spegni(Nome_Database, "AreeGeograficheSede")
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies the three columns of AreeStati with the same wrap, handler and positional column
    ''' pairing.
    ''' </summary>
    Public Sub Export_AreeStati(ByRef Nome_Database As String)
        On Error GoTo L0
        Err.Clear()
        Ssql = vbCrLf & ModuliUniversali.F_Accendi(Nome_Database, "AreeStati")
        Ssql = Ssql & "
INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[AreeStati] ("
        Ssql = Ssql & "
IdAutonumber"
        Ssql = Ssql & "
 ,IdStato"
        Ssql = Ssql & "
 ,Idsede"
        Ssql = Ssql & "
 )"
        Ssql = Ssql & "
 SELECT "
        Ssql = Ssql & "
IdAutonumber"
        Ssql = Ssql & "
 ,IdStato"
        Ssql = Ssql & "
 ,Idsede"
        ' The source name comes from ApriDbSede.Nome_Db at the moment this line runs. If it
        ' changes between Subs, each table is read from whichever database was named when its text
        ' was built.
        Ssql = Ssql & "
 from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[AreeStati]"
        Ssql = Ssql & vbCrLf & ModuliUniversali.F_Spegni(Nome_Database, "AreeStati") & vbCrLf

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)
        Exit Sub
L0:

        MsgBox(Err.Description)
        Call ModuliUniversali.SalvaInTxtComando(Ssql)
        Call ModuliUniversali.Spegni(Nome_Database, "AreeStati")
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies seven columns of beneficiari, including ComodoAutoNumberSede and idSedeLocale, which
    ''' are listed in the same positions on both sides.
    ''' </summary>
    Public Sub Export_beneficiari(ByRef Nome_Database As String)
        On Error GoTo L0
        Err.Clear()
        Ssql = vbCrLf & ModuliUniversali.F_Accendi(Nome_Database, "beneficiari")
        Ssql = Ssql & "
INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[beneficiari] ("
        Ssql = Ssql & "
Idbeneficiari"
        Ssql = Ssql & "
 ,idProgetto"
        Ssql = Ssql & "
 ,Beneficiari"
        Ssql = Ssql & "
 ,TipoBeneficio"
        Ssql = Ssql & "
 ,Popolazione"
        Ssql = Ssql & "
 ,ComodoAutoNumberSede"
        Ssql = Ssql & "
 ,idSedeLocale"
        Ssql = Ssql & "
 )"
        Ssql = Ssql & "
 SELECT "
        Ssql = Ssql & "
Idbeneficiari"
        Ssql = Ssql & "
 ,idProgetto"
        Ssql = Ssql & "
 ,Beneficiari"
        Ssql = Ssql & "
 ,TipoBeneficio"
        Ssql = Ssql & "
 ,Popolazione"
        Ssql = Ssql & "
 ,ComodoAutoNumberSede"
        Ssql = Ssql & "
 ,idSedeLocale"
        Ssql = Ssql & "
 from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[beneficiari]"
        Ssql = Ssql & vbCrLf & ModuliUniversali.F_Spegni(Nome_Database, "beneficiari") & vbCrLf

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)
        Exit Sub
L0:

        MsgBox(Err.Description)
        Call ModuliUniversali.SalvaInTxtComando(Ssql)
        ' Same error path as the other wrapped exports: report, save the text, call Spegni for
        ' beneficiari, then resume.
        Call ModuliUniversali.Spegni(Nome_Database, "beneficiari")
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies six columns of bilanciomastri.
    ''' </summary>
    Public Sub Export_bilanciomastri(ByRef Nome_Database As String)

        ' Emptying Ssql before the handler is armed means that, if F_Accendi fails on the next
        ' line, SalvaInTxtComando saves an empty text. The other Subs would instead save whatever
        ' text the previous export left in the shared Ssql.
        Ssql = ""
        On Error GoTo L0
        Err.Clear()
        Ssql = vbCrLf & ModuliUniversali.F_Accendi(Nome_Database, "bilanciomastri")
        Ssql = Ssql & "
INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[bilanciomastri] ("
        Ssql = Ssql & "
IDTipoConto"
        Ssql = Ssql & "
 ,TipoConto"
        Ssql = Ssql & "
 ,Descrizione"
        Ssql = Ssql & "
 ,IdMacro"
        Ssql = Ssql & "
 ,ComodoAutoNumberSede"
        Ssql = Ssql & "
 ,idSedeLocale"
        Ssql = Ssql & "
 )"
        Ssql = Ssql & "
 SELECT "
        Ssql = Ssql & "
IDTipoConto"
        Ssql = Ssql & "
 ,TipoConto"
        Ssql = Ssql & "
 ,Descrizione"
        Ssql = Ssql & "
 ,IdMacro"
        Ssql = Ssql & "
 ,ComodoAutoNumberSede"
        Ssql = Ssql & "
 ,idSedeLocale"
        Ssql = Ssql & "
 from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[bilanciomastri]"
        ' Ends the batch with the F_Spegni text for bilanciomastri, the same table name used by
        ' F_Accendi and by Spegni below.
        Ssql = Ssql & vbCrLf & ModuliUniversali.F_Spegni(Nome_Database, "bilanciomastri") & vbCrLf

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)
        Exit Sub
L0:

        MsgBox(Err.Description)
        Call ModuliUniversali.SalvaInTxtComando(Ssql)
        Call ModuliUniversali.Spegni(Nome_Database, "bilanciomastri")
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies eleven columns of BudgetMensili.
    ''' </summary>
    Public Sub Export_BudgetMensili(ByRef Nome_Database As String)
        On Error GoTo L0
        Err.Clear()
        Ssql = vbCrLf & ModuliUniversali.F_Accendi(Nome_Database, "BudgetMensili")
        Ssql = Ssql & "
INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[BudgetMensili] ("
        Ssql = Ssql & "
IDDebito"
        Ssql = Ssql & "
 ,IdBudget"
        Ssql = Ssql & "
 ,IdConto"
        Ssql = Ssql & "
 ,NRrate"
        Ssql = Ssql & "
 ,RataNr"
        Ssql = Ssql & "
 ,DataPagamento"
        Ssql = Ssql & "
 ,ImportoPagamento"
        Ssql = Ssql & "
 ,Note"
        Ssql = Ssql & "
 ,IDPagamento"
        Ssql = Ssql & "
 ,IDBanca"
        Ssql = Ssql & "
 ,AliquotaIva"
        Ssql = Ssql & "
 )"
        Ssql = Ssql & "
 SELECT "
        Ssql = Ssql & "
IDDebito"
        Ssql = Ssql & "
 ,IdBudget"
        Ssql = Ssql & "
 ,IdConto"
        Ssql = Ssql & "
 ,NRrate"
        Ssql = Ssql & "
 ,RataNr"
        Ssql = Ssql & "
 ,DataPagamento"
        Ssql = Ssql & "
 ,ImportoPagamento"
        Ssql = Ssql & "
 ,Note"
        Ssql = Ssql & "
 ,IDPagamento"
        Ssql = Ssql & "
 ,IDBanca"
        Ssql = Ssql & "
 ,AliquotaIva"
        Ssql = Ssql & "
 from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[BudgetMensili]"
        ' Here too, the F_Spegni text is appended to the same string before the single execution
        ' call.
        Ssql = Ssql & vbCrLf & ModuliUniversali.F_Spegni(Nome_Database, "BudgetMensili") & vbCrLf

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)
        Exit Sub
L0:

        ' This handler and the three after it do not call SalvaInTxtComando. On failure, only the
        ' message and the Spegni call follow, and the built text is not saved.
        MsgBox(Err.Description)
        Call ModuliUniversali.Spegni(Nome_Database, "BudgetMensili")
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies all 59 columns of BudgetOng: seven account fields, three ten-column expense and
    ''' budget groups for indexes 1 to 5, the approval and revision fields, and the index-6 group
    ''' plus O_contribution.
    ''' </summary>
    Public Sub Export_BudgetOng(ByRef Nome_Database As String)
        On Error GoTo L0
        Err.Clear()
        Ssql = vbCrLf & ModuliUniversali.F_Accendi(Nome_Database, "BudgetOng")
        Ssql = Ssql & "
INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[BudgetOng] ("
        Ssql = Ssql & "
ID"
        Ssql = Ssql & "
 ,IDConto"
        Ssql = Ssql & "
 ,IDValuta"
        Ssql = Ssql & "
 ,NumeroConto"
        Ssql = Ssql & "
 ,NomeConto"
        Ssql = Ssql & "
 ,IdTipoConto"
        Ssql = Ssql & "
 ,ContoReport"
        ' The Expenses, euroexpenses and Budget groups alternate _1_n and _2_n for each n. The
        ' SELECT list below repeats that exact sequence.
        Ssql = Ssql & "
 ,Expenses_1_1"
        Ssql = Ssql & "
 ,Expenses_2_1"
        Ssql = Ssql & "
 ,Expenses_1_2"
        Ssql = Ssql & "
 ,Expenses_2_2"
        Ssql = Ssql & "
 ,Expenses_1_3"
        Ssql = Ssql & "
 ,Expenses_2_3"
        Ssql = Ssql & "
 ,Expenses_1_4"
        Ssql = Ssql & "
 ,Expenses_2_4"
        Ssql = Ssql & "
 ,Expenses_1_5"
        Ssql = Ssql & "
 ,Expenses_2_5"
        Ssql = Ssql & "
 ,euroexpenses_1_1"
        Ssql = Ssql & "
 ,euroexpenses_2_1"
        Ssql = Ssql & "
 ,euroexpenses_1_2"
        Ssql = Ssql & "
 ,euroexpenses_2_2"
        Ssql = Ssql & "
 ,euroexpenses_1_3"
        Ssql = Ssql & "
 ,euroexpenses_2_3"
        Ssql = Ssql & "
 ,euroexpenses_1_4"
        Ssql = Ssql & "
 ,euroexpenses_2_4"
        Ssql = Ssql & "
 ,euroexpenses_1_5"
        Ssql = Ssql & "
 ,euroexpenses_2_5"
        Ssql = Ssql & "
 ,Budget_1_1"
        Ssql = Ssql & "
 ,Budget_2_1"
        Ssql = Ssql & "
 ,Budget_1_2"
        Ssql = Ssql & "
 ,Budget_2_2"
        Ssql = Ssql & "
 ,Budget_1_3"
        Ssql = Ssql & "
 ,Budget_2_3"
        Ssql = Ssql & "
 ,Budget_1_4"
        Ssql = Ssql & "
 ,Budget_2_4"
        Ssql = Ssql & "
 ,Budget_1_5"
        Ssql = Ssql & "
 ,Budget_2_5"
        Ssql = Ssql & "
 ,BudgetApproved"
        Ssql = Ssql & "
 ,BudgetProposal"
        Ssql = Ssql & "
 ,Revision1"
        Ssql = Ssql & "
 ,Revision2"
        Ssql = Ssql & "
 ,Revision3"
        Ssql = Ssql & "
 ,Revision4"
        Ssql = Ssql & "
 ,Revision5"
        Ssql = Ssql & "
 ,BudgetRevised1"
        Ssql = Ssql & "
 ,BudgetRevised2"
        Ssql = Ssql & "
 ,BudgetRevised3"
        Ssql = Ssql & "
 ,BudgetRevised4"
        Ssql = Ssql & "
 ,BudgetRevised5"
        Ssql = Ssql & "
 ,Pcontribution"
        Ssql = Ssql & "
 ,ComodoAutoNumberSede"
        Ssql = Ssql & "
 ,idSedeLocale"
        ' The _6 columns come after idSedeLocale, and euroexpenses_2_6 comes before
        ' euroexpenses_1_6. The SELECT list uses the same order, which is what keeps each value in
        ' its own column.
        Ssql = Ssql & "
 ,expenses_1_6"
        Ssql = Ssql & "
 ,expenses_2_6"
        Ssql = Ssql & "
 ,euroexpenses_2_6"
        Ssql = Ssql & "
 ,euroexpenses_1_6"
        Ssql = Ssql & "
 ,Budget_1_6"
        Ssql = Ssql & "
 ,Budget_2_6"
        Ssql = Ssql & "
 ,O_contribution"
        Ssql = Ssql & "
 )"
        Ssql = Ssql & "
 SELECT "
        Ssql = Ssql & "
ID"
        Ssql = Ssql & "
 ,IDConto"
        Ssql = Ssql & "
 ,IDValuta"
        Ssql = Ssql & "
 ,NumeroConto"
        Ssql = Ssql & "
 ,NomeConto"
        Ssql = Ssql & "
 ,IdTipoConto"
        Ssql = Ssql & "
 ,ContoReport"
        Ssql = Ssql & "
 ,Expenses_1_1"
        Ssql = Ssql & "
 ,Expenses_2_1"
        Ssql = Ssql & "
 ,Expenses_1_2"
        Ssql = Ssql & "
 ,Expenses_2_2"
        Ssql = Ssql & "
 ,Expenses_1_3"
        Ssql = Ssql & "
 ,Expenses_2_3"
        Ssql = Ssql & "
 ,Expenses_1_4"
        Ssql = Ssql & "
 ,Expenses_2_4"
        Ssql = Ssql & "
 ,Expenses_1_5"
        Ssql = Ssql & "
 ,Expenses_2_5"
        Ssql = Ssql & "
 ,euroexpenses_1_1"
        Ssql = Ssql & "
 ,euroexpenses_2_1"
        Ssql = Ssql & "
 ,euroexpenses_1_2"
        Ssql = Ssql & "
 ,euroexpenses_2_2"
        Ssql = Ssql & "
 ,euroexpenses_1_3"
        Ssql = Ssql & "
 ,euroexpenses_2_3"
        Ssql = Ssql & "
 ,euroexpenses_1_4"
        Ssql = Ssql & "
 ,euroexpenses_2_4"
        Ssql = Ssql & "
 ,euroexpenses_1_5"
        Ssql = Ssql & "
 ,euroexpenses_2_5"
        Ssql = Ssql & "
 ,Budget_1_1"
        Ssql = Ssql & "
 ,Budget_2_1"
        Ssql = Ssql & "
 ,Budget_1_2"
        Ssql = Ssql & "
 ,Budget_2_2"
        Ssql = Ssql & "
 ,Budget_1_3"
        Ssql = Ssql & "
 ,Budget_2_3"
        Ssql = Ssql & "
 ,Budget_1_4"
        Ssql = Ssql & "
 ,Budget_2_4"
        Ssql = Ssql & "
 ,Budget_1_5"
        Ssql = Ssql & "
 ,Budget_2_5"
        Ssql = Ssql & "
 ,BudgetApproved"
        Ssql = Ssql & "
 ,BudgetProposal"
        Ssql = Ssql & "
 ,Revision1"
        Ssql = Ssql & "
 ,Revision2"
        Ssql = Ssql & "
 ,Revision3"
        Ssql = Ssql & "
 ,Revision4"
        Ssql = Ssql & "
 ,Revision5"
        Ssql = Ssql & "
 ,BudgetRevised1"
        Ssql = Ssql & "
 ,BudgetRevised2"
        Ssql = Ssql & "
 ,BudgetRevised3"
        Ssql = Ssql & "
 ,BudgetRevised4"
        Ssql = Ssql & "
 ,BudgetRevised5"
        Ssql = Ssql & "
 ,Pcontribution"
        Ssql = Ssql & "
 ,ComodoAutoNumberSede"
        Ssql = Ssql & "
 ,idSedeLocale"
        ' This must stay position-aligned with the INSERT list: the 53rd entry on each side is
        ' expenses_1_6.
        Ssql = Ssql & "
 ,expenses_1_6"
        Ssql = Ssql & "
 ,expenses_2_6"
        Ssql = Ssql & "
 ,euroexpenses_2_6"
        Ssql = Ssql & "
 ,euroexpenses_1_6"
        Ssql = Ssql & "
 ,Budget_1_6"
        Ssql = Ssql & "
 ,Budget_2_6"
        Ssql = Ssql & "
 ,O_contribution"
        Ssql = Ssql & "
 from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[BudgetOng]"
        Ssql = Ssql & vbCrLf & ModuliUniversali.F_Spegni(Nome_Database, "BudgetOng") & vbCrLf

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)
        Exit Sub
L0:

        ' The error is reported and Spegni is called for BudgetOng. The command text is not saved.
        MsgBox(Err.Description)
        Call ModuliUniversali.Spegni(Nome_Database, "BudgetOng")
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies the fourteen columns of BudgetPagamenti.
    ''' </summary>
    Public Sub Export_BudgetPagamenti(ByRef Nome_Database As String)
        On Error GoTo L0
        Err.Clear()
        Ssql = vbCrLf & ModuliUniversali.F_Accendi(Nome_Database, "BudgetPagamenti")
        Ssql = Ssql & "
INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[BudgetPagamenti] ("
        Ssql = Ssql & "
ID"
        Ssql = Ssql & "
 ,IdDebito"
        Ssql = Ssql & "
 ,IdConto"
        Ssql = Ssql & "
 ,NRrate"
        Ssql = Ssql & "
 ,RataNr"
        Ssql = Ssql & "
 ,IdData"
        Ssql = Ssql & "
 ,DataPagamento"
        Ssql = Ssql & "
 ,ImportoPagamento"
        Ssql = Ssql & "
 ,Note"
        Ssql = Ssql & "
 ,IDPagamento"
        Ssql = Ssql & "
 ,IDBanca"
        Ssql = Ssql & "
 ,AliquotaIva"
        ' Pagato and importopagato are the last two columns. The SELECT side ends with the same
        ' pair in the same order.
        Ssql = Ssql & "
 ,Pagato"
        Ssql = Ssql & "
 ,importopagato"
        Ssql = Ssql & "
 )"
        Ssql = Ssql & "
 SELECT "
        Ssql = Ssql & "
ID"
        Ssql = Ssql & "
 ,IdDebito"
        Ssql = Ssql & "
 ,IdConto"
        Ssql = Ssql & "
 ,NRrate"
        Ssql = Ssql & "
 ,RataNr"
        Ssql = Ssql & "
 ,IdData"
        Ssql = Ssql & "
 ,DataPagamento"
        Ssql = Ssql & "
 ,ImportoPagamento"
        Ssql = Ssql & "
 ,Note"
        Ssql = Ssql & "
 ,IDPagamento"
        Ssql = Ssql & "
 ,IDBanca"
        Ssql = Ssql & "
 ,AliquotaIva"
        Ssql = Ssql & "
 ,Pagato"
        Ssql = Ssql & "
 ,importopagato"
        Ssql = Ssql & "
 from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[BudgetPagamenti]"
        Ssql = Ssql & vbCrLf & ModuliUniversali.F_Spegni(Nome_Database, "BudgetPagamenti") & vbCrLf

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)
        Exit Sub
L0:

        ' Same save-free handler as BudgetMensili. An error in CreaEseguiSpExport resumes at Exit
        ' Sub after the message and the Spegni call.
        MsgBox(Err.Description)
        Call ModuliUniversali.Spegni(Nome_Database, "BudgetPagamenti")
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies the five columns of BudgetRiepilogo, the last export in this module, with the same
    ''' wrapping.
    ''' </summary>
    Public Sub Export_BudgetRiepilogo(ByRef Nome_Database As String)
        On Error GoTo L0
        Err.Clear()
        Ssql = vbCrLf & ModuliUniversali.F_Accendi(Nome_Database, "BudgetRiepilogo")
        Ssql = Ssql & "
INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[BudgetRiepilogo] ("
        Ssql = Ssql & "
idAutonumber"
        Ssql = Ssql & "
 ,Idprogetto"
        Ssql = Ssql & "
 ,BudgetValuta"
        Ssql = Ssql & "
 ,BudgetEuro"
        Ssql = Ssql & "
 ,TassoCambio"
        Ssql = Ssql & "
 )"
        Ssql = Ssql & "
 SELECT "
        Ssql = Ssql & "
idAutonumber"
        Ssql = Ssql & "
 ,Idprogetto"
        Ssql = Ssql & "
 ,BudgetValuta"
        Ssql = Ssql & "
 ,BudgetEuro"
        Ssql = Ssql & "
 ,TassoCambio"
        ' The FROM clause is the final piece of the INSERT ... SELECT. Every source row is read,
        ' as in the other exports.
        Ssql = Ssql & "
 from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[BudgetRiepilogo]"
        Ssql = Ssql & vbCrLf & ModuliUniversali.F_Spegni(Nome_Database, "BudgetRiepilogo") & vbCrLf

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)
        Exit Sub
L0:

        ' As in the three Subs before it, the handler shows the error and calls Spegni without
        ' saving Ssql. Resume Next then continues after the failed statement.
        MsgBox(Err.Description)
        Call ModuliUniversali.Spegni(Nome_Database, "BudgetRiepilogo")
        Resume Next
    End Sub

End Module
