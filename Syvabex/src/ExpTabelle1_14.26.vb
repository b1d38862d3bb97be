' Copies every row of several ETS reporting tables from the database named by the shared Nome_Db
' into the same-named tables of the database the caller passes in. Each Sub builds one INSERT ...
' SELECT statement in the shared Ssql variable and hands it to CreaEseguiSpExport. The target
' comes from the parameter and the source from Nome_Db. The Subs do not call each other, so the
' caller sets the order, and none deletes target rows first. All of them handle errors the same
' way: show Err.Description, pass the current Ssql to SalvaInTxtComando, then resume at the next
' statement.
Partial Module ExpTabelle1_14


    Public Sub Export_BilancioRiclETSConnOneriCee(ByRef Nome_Database As String)
        ' The handler stays active for the whole Sub, so a failure while the string is built or
        ' while it runs both reach Errore.
        On Error GoTo Errore


        ' Doubling every "]" keeps the name valid inside the bracketed identifier. For example, a
        ' database named Ab]c becomes [Ab]]c]. The parameter is only read here, so ByRef never
        ' changes the caller's variable.
        Ssql = "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[BilancioRiclETSConnOneriCee] ("
        ' INSERT ... SELECT pairs columns by position, not by name. This list must keep the same
        ' count and order as the SELECT list below, or values land in the wrong columns or the
        ' statement fails.
        Ssql = Ssql & vbCrLf & " IdNum"
        Ssql = Ssql & vbCrLf & "  ,IdQuadro"
        Ssql = Ssql & vbCrLf & "  ,IDMacroCee"
        Ssql = Ssql & vbCrLf & "  ,IdCodiceNew"
        Ssql = Ssql & vbCrLf & "  ,IdCodice"
        Ssql = Ssql & vbCrLf & "  ,Ledger"
        Ssql = Ssql & vbCrLf & "  ,Master"
        Ssql = Ssql & vbCrLf & "  ,Conto"
        Ssql = Ssql & vbCrLf & "  ,IdGroup"
        Ssql = Ssql & vbCrLf & "  ,IdGruppoC"
        Ssql = Ssql & vbCrLf & "  ,IdGruppoC1"
        Ssql = Ssql & vbCrLf & "  ,IdGruppoC2"
        Ssql = Ssql & vbCrLf & "  ,IdGruppoC3"
        Ssql = Ssql & vbCrLf & "  ,IdNumOrigine"
        Ssql = Ssql & vbCrLf & "  ,BilancioRiclETSConn"
        Ssql = Ssql & vbCrLf & "  ,IdNumOneri"
        Ssql = Ssql & vbCrLf & "  ,BilRendicontoGestionaleConn"

        Ssql = Ssql & vbCrLf & " )"


        ' The SELECT has no WHERE clause, so every source row is copied on each call. Running a
        ' Sub twice inserts the same rows twice unless the target's keys reject them.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & " IdNum"
        Ssql = Ssql & vbCrLf & "  ,IdQuadro"
        Ssql = Ssql & vbCrLf & "  ,IDMacroCee"
        Ssql = Ssql & vbCrLf & "  ,IdCodiceNew"
        Ssql = Ssql & vbCrLf & "  ,IdCodice"
        Ssql = Ssql & vbCrLf & "  ,Ledger"
        Ssql = Ssql & vbCrLf & "  ,Master"
        Ssql = Ssql & vbCrLf & "  ,Conto"
        Ssql = Ssql & vbCrLf & "  ,IdGroup"
        Ssql = Ssql & vbCrLf & "  ,IdGruppoC"
        Ssql = Ssql & vbCrLf & "  ,IdGruppoC1"
        Ssql = Ssql & vbCrLf & "  ,IdGruppoC2"
        Ssql = Ssql & vbCrLf & "  ,IdGruppoC3"
        Ssql = Ssql & vbCrLf & "  ,IdNumOrigine"
        Ssql = Ssql & vbCrLf & "  ,BilancioRiclETSConn"
        Ssql = Ssql & vbCrLf & "  ,IdNumOneri"
        Ssql = Ssql & vbCrLf & "  ,BilRendicontoGestionaleConn"

        ' The source name is taken from Nome_Db rather than from the parameter, so Nome_Db must
        ' hold the source database name before any of these Subs runs.
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[BilancioRiclETSConnOneriCee]"

        ' The whole statement is passed as one string. Any error raised inside the call is caught
        ' by this Sub's handler.
        CreaEseguiSpExport(Ssql)

        ' Leaving here keeps the normal path from falling into the error block.
        Exit Sub
Errore:
        ' Only the message text is shown; the error number is not kept.
        MsgBox(Err.Description)
        ' Ssql still holds the statement as far as it was built, so the saved text shows exactly
        ' what failed.
        SalvaInTxtComando(Ssql)
        ' Execution continues with the statement after the failing one. If CreaEseguiSpExport
        ' raised the error, that is Exit Sub. If the error arose while Ssql was being built, the
        ' remaining lines still run and whatever text Ssql then holds is still executed.
        Resume Next
    End Sub


    Public Sub Export_BilRendicontoGestionaleConn(ByRef Nome_Database As String)
        On Error GoTo Errore


        ' Same pattern as the Sub above, for a wider table.
        Ssql = "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[BilRendicontoGestionaleConn] ("
        ' There are 37 columns: IdEcon and NomeConto, then five blocks suffixed _1 to _5. Each
        ' block holds Par1 to Par5, IdGruppi and NomeConto, so 2 + 5 × 7 = 37. A column added to
        ' one block must be added to both lists in the same place.
        Ssql = Ssql & vbCrLf & "  IdEcon"
        Ssql = Ssql & vbCrLf & "  , NomeConto"
        Ssql = Ssql & vbCrLf & "  , Par1_1"
        Ssql = Ssql & vbCrLf & "  , Par2_1"
        Ssql = Ssql & vbCrLf & "  , Par3_1"
        Ssql = Ssql & vbCrLf & "  , Par4_1"
        Ssql = Ssql & vbCrLf & "  , Par5_1"
        Ssql = Ssql & vbCrLf & "  , IdGruppi_1"
        Ssql = Ssql & vbCrLf & "  , NomeConto_1"
        Ssql = Ssql & vbCrLf & "  , Par1_2"
        Ssql = Ssql & vbCrLf & "  , Par2_2"
        Ssql = Ssql & vbCrLf & "  , Par3_2"
        Ssql = Ssql & vbCrLf & "  , Par4_2"
        Ssql = Ssql & vbCrLf & "  , Par5_2"
        Ssql = Ssql & vbCrLf & "  , IdGruppi_2"
        Ssql = Ssql & vbCrLf & "  , NomeConto_2"
        Ssql = Ssql & vbCrLf & "  , Par1_3"
        Ssql = Ssql & vbCrLf & "  , Par2_3"
        Ssql = Ssql & vbCrLf & "  , Par3_3"
        Ssql = Ssql & vbCrLf & "  , Par4_3"
        Ssql = Ssql & vbCrLf & "  , Par5_3"
        Ssql = Ssql & vbCrLf & "  , IdGruppi_3"
        Ssql = Ssql & vbCrLf & "  , NomeConto_3"
        Ssql = Ssql & vbCrLf & "  , Par1_4"
        Ssql = Ssql & vbCrLf & "  , Par2_4"
        Ssql = Ssql & vbCrLf & "  , Par3_4"
        Ssql = Ssql & vbCrLf & "  , Par4_4"
        Ssql = Ssql & vbCrLf & "  , Par5_4"
        Ssql = Ssql & vbCrLf & "  , IdGruppi_4"
        Ssql = Ssql & vbCrLf & "  , NomeConto_4"
        Ssql = Ssql & vbCrLf & "  , Par1_5"
        Ssql = Ssql & vbCrLf & "  , Par2_5"
        Ssql = Ssql & vbCrLf & "  , Par3_5"
        Ssql = Ssql & vbCrLf & "  , Par4_5"
        Ssql = Ssql & vbCrLf & "  , Par5_5"
        Ssql = Ssql & vbCrLf & "  , IdGruppi_5"
        Ssql = Ssql & vbCrLf & "  , NomeConto_5"

        Ssql = Ssql & vbCrLf & " )"


        Ssql = Ssql & vbCrLf & " SELECT "
        ' Mirrors the INSERT list entry for entry, suffixes included.
        Ssql = Ssql & vbCrLf & "  IdEcon"
        Ssql = Ssql & vbCrLf & "  , NomeConto"
        Ssql = Ssql & vbCrLf & "  , Par1_1"
        Ssql = Ssql & vbCrLf & "  , Par2_1"
        Ssql = Ssql & vbCrLf & "  , Par3_1"
        Ssql = Ssql & vbCrLf & "  , Par4_1"
        Ssql = Ssql & vbCrLf & "  , Par5_1"
        Ssql = Ssql & vbCrLf & "  , IdGruppi_1"
        Ssql = Ssql & vbCrLf & "  , NomeConto_1"
        Ssql = Ssql & vbCrLf & "  , Par1_2"
        Ssql = Ssql & vbCrLf & "  , Par2_2"
        Ssql = Ssql & vbCrLf & "  , Par3_2"
        Ssql = Ssql & vbCrLf & "  , Par4_2"
        Ssql = Ssql & vbCrLf & "  , Par5_2"
        Ssql = Ssql & vbCrLf & "  , IdGruppi_2"
        Ssql = Ssql & vbCrLf & "  , NomeConto_2"
        Ssql = Ssql & vbCrLf & "  , Par1_3"
        Ssql = Ssql & vbCrLf & "  , Par2_3"
        Ssql = Ssql & vbCrLf & "  , Par3_3"
        Ssql = Ssql & vbCrLf & "  , Par4_3"
        Ssql = Ssql & vbCrLf & "  , Par5_3"
        Ssql = Ssql & vbCrLf & "  , IdGruppi_3"
        Ssql = Ssql & vbCrLf & "  , NomeConto_3"
        Ssql = Ssql & vbCrLf & "  , Par1_4"
        Ssql = Ssql & vbCrLf & "  , Par2_4"
        Ssql = Ssql & vbCrLf & "  , Par3_4"
        Ssql = Ssql & vbCrLf & "  , Par4_4"
        Ssql = Ssql & vbCrLf & "  , Par5_4"
        Ssql = Ssql & vbCrLf & "  , IdGruppi_4"
        Ssql = Ssql & vbCrLf & "  , NomeConto_4"
        Ssql = Ssql & vbCrLf & "  , Par1_5"
        Ssql = Ssql & vbCrLf & "  , Par2_5"
        Ssql = Ssql & vbCrLf & "  , Par3_5"
        Ssql = Ssql & vbCrLf & "  , Par4_5"
        Ssql = Ssql & vbCrLf & "  , Par5_5"
        Ssql = Ssql & vbCrLf & "  , IdGruppi_5"
        Ssql = Ssql & vbCrLf & "  , NomeConto_5"

        ' Reads from the same-named table in the Nome_Db database.
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[BilRendicontoGestionaleConn]"


        ' The error path below behaves like the first Sub's, including resuming into Exit Sub
        ' after a failed execution.
        CreaEseguiSpExport(Ssql)
        Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(Ssql)
        Resume Next

    End Sub

    Public Sub Export_BilancioRiclETSConn(ByRef Nome_Database As String)
        On Error GoTo Errore


        ' Fifteen columns. The same shape appears in Export_BilancioRiclETS except for the last
        ' column, which there is IdEtsConn instead of IdEcon.
        Ssql = "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[BilancioRiclETSConn] ("
        Ssql = Ssql & vbCrLf & "  Id "
        Ssql = Ssql & vbCrLf & "  , IdModello "
        Ssql = Ssql & vbCrLf & "  , IdQuadro "
        Ssql = Ssql & vbCrLf & "  , IdArea "
        Ssql = Ssql & vbCrLf & "  , Par1 "
        Ssql = Ssql & vbCrLf & "  , Par2 "
        Ssql = Ssql & vbCrLf & "  , Par3 "
        Ssql = Ssql & vbCrLf & "  , Par4 "
        Ssql = Ssql & vbCrLf & "  , Par5 "
        Ssql = Ssql & vbCrLf & "  , IdGruppi "
        Ssql = Ssql & vbCrLf & "  , Mastro "
        Ssql = Ssql & vbCrLf & "  , Conto "
        Ssql = Ssql & vbCrLf & "  , Sottoconto "
        Ssql = Ssql & vbCrLf & "  , NomeConto "
        Ssql = Ssql & vbCrLf & "  , IdEcon "

        Ssql = Ssql & vbCrLf & " )"


        ' Positional pairing with the list above; keep both in step when editing.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "  Id "
        Ssql = Ssql & vbCrLf & "  , IdModello "
        Ssql = Ssql & vbCrLf & "  , IdQuadro "
        Ssql = Ssql & vbCrLf & "  , IdArea "
        Ssql = Ssql & vbCrLf & "  , Par1 "
        Ssql = Ssql & vbCrLf & "  , Par2 "
        Ssql = Ssql & vbCrLf & "  , Par3 "
        Ssql = Ssql & vbCrLf & "  , Par4 "
        Ssql = Ssql & vbCrLf & "  , Par5 "
        Ssql = Ssql & vbCrLf & "  , IdGruppi "
        Ssql = Ssql & vbCrLf & "  , Mastro "
        Ssql = Ssql & vbCrLf & "  , Conto "
        Ssql = Ssql & vbCrLf & "  , Sottoconto "
        Ssql = Ssql & vbCrLf & "  , NomeConto "
        Ssql = Ssql & vbCrLf & "  , IdEcon "

        ' The source table name matches the target table name.
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[BilancioRiclETSConn]"

        ' Executes the statement; failures go to Errore and are logged through SalvaInTxtComando.
        CreaEseguiSpExport(Ssql)
        Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(Ssql)
        Resume Next

    End Sub

    Public Sub Export_BilancioQuadriETS_CashFlow(ByRef Nome_Database As String)
        On Error GoTo Errore


        ' Six columns, copied unchanged from the source table.
        Ssql = "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[BilancioQuadriETS_CashFlow] ("
        Ssql = Ssql & vbCrLf & "  Id "
        Ssql = Ssql & vbCrLf & "  , IdTipo "
        Ssql = Ssql & vbCrLf & "  , DescrModello "
        Ssql = Ssql & vbCrLf & "  , IdOrdine "
        Ssql = Ssql & vbCrLf & "  , Quadro "
        Ssql = Ssql & vbCrLf & "  , Modello "

        Ssql = Ssql & vbCrLf & " )"


        ' Same six columns in the same order as the INSERT list.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "  Id "
        Ssql = Ssql & vbCrLf & "  , IdTipo "
        Ssql = Ssql & vbCrLf & "  , DescrModello "
        Ssql = Ssql & vbCrLf & "  , IdOrdine "
        Ssql = Ssql & vbCrLf & "  , Quadro "
        Ssql = Ssql & vbCrLf & "  , Modello "

        ' Source is the Nome_Db copy of the same table.
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[BilancioQuadriETS_CashFlow]"


        ' Executes the assembled statement.
        CreaEseguiSpExport(Ssql)
        Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(Ssql)
        Resume Next
    End Sub


    Public Sub Export_BilancioQuadriETS(ByRef Nome_Database As String)
        On Error GoTo Errore


        ' Eight columns. IdQuadroCEE and IdArea come last in both lists.
        Ssql = "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[BilancioQuadriETS] ("
        Ssql = Ssql & vbCrLf & "  Id "
        Ssql = Ssql & vbCrLf & "  , IdModello "
        Ssql = Ssql & vbCrLf & "  , DescrModello "
        Ssql = Ssql & vbCrLf & "  , IdQuadro "
        Ssql = Ssql & vbCrLf & "  , Quadro "
        Ssql = Ssql & vbCrLf & "  , Modello "
        Ssql = Ssql & vbCrLf & "  , IdQuadroCEE "
        Ssql = Ssql & vbCrLf & "  , IdArea "


        Ssql = Ssql & vbCrLf & " )"


        ' The order here must match the INSERT list above.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "  Id "
        Ssql = Ssql & vbCrLf & "  , IdModello "
        Ssql = Ssql & vbCrLf & "  , DescrModello "
        Ssql = Ssql & vbCrLf & "  , IdQuadro "
        Ssql = Ssql & vbCrLf & "  , Quadro "
        Ssql = Ssql & vbCrLf & "  , Modello "
        Ssql = Ssql & vbCrLf & "  , IdQuadroCEE "
        Ssql = Ssql & vbCrLf & "  , IdArea "


        ' Source table in the Nome_Db database.
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[BilancioQuadriETS]"


        ' Executes the assembled statement.
        CreaEseguiSpExport(Ssql)
        Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(Ssql)
        Resume Next
    End Sub


    Public Sub Export_BilancioAreeAttETS(ByRef Nome_Database As String)
        On Error GoTo Errore

        ' Five columns. Unlike most tables here, the list starts with IdTipo and has no Id column.
        Ssql = "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[BilancioAreeAttETS] ("
        Ssql = Ssql & vbCrLf & "  IdTipo "
        Ssql = Ssql & vbCrLf & "  , DescrArea "
        Ssql = Ssql & vbCrLf & "  , IdArea "
        Ssql = Ssql & vbCrLf & "  , Capitolo "
        Ssql = Ssql & vbCrLf & "  , IdAreaAdO "

        Ssql = Ssql & vbCrLf & " )"


        ' Same five columns, same order.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "  IdTipo "
        Ssql = Ssql & vbCrLf & "  , DescrArea "
        Ssql = Ssql & vbCrLf & "  , IdArea "
        Ssql = Ssql & vbCrLf & "  , Capitolo "
        Ssql = Ssql & vbCrLf & "  , IdAreaAdO "

        ' Source table in the Nome_Db database.
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[BilancioAreeAttETS]"

        ' Executes the assembled statement.
        CreaEseguiSpExport(Ssql)
        Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(Ssql)
        Resume Next
    End Sub

    Public Sub Export_BilancioRelazioneDiMissione(ByRef Nome_Database As String)
        On Error GoTo Errore

        ' Only two columns are copied, and the closing parenthesis follows them at once.
        Ssql = "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[BilancioRelazioneDiMissione] ("
        Ssql = Ssql & vbCrLf & "  IdTipo "
        Ssql = Ssql & vbCrLf & "  , Descrizione "
        Ssql = Ssql & vbCrLf & " )"


        ' The SELECT and its FROM are built in consecutive lines, with nothing between the column
        ' list and the source.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "  IdTipo "
        Ssql = Ssql & vbCrLf & "  , Descrizione "
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[BilancioRelazioneDiMissione]"

        ' Executes the assembled statement.
        CreaEseguiSpExport(Ssql)
        Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(Ssql)
        Resume Next
    End Sub

    Public Sub Export_BilancioRiclETS(ByRef Nome_Database As String)
        On Error GoTo Errore


        ' Fifteen columns, laid out like BilancioRiclETSConn, with IdEtsConn as the last column.
        Ssql = "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[BilancioRiclETS] ("
        Ssql = Ssql & vbCrLf & "  Id "
        Ssql = Ssql & vbCrLf & "       , IdModello "
        Ssql = Ssql & vbCrLf & "       , IdQuadro "
        Ssql = Ssql & vbCrLf & "       , IdArea "
        Ssql = Ssql & vbCrLf & "       , Par1 "
        Ssql = Ssql & vbCrLf & "       , Par2 "
        Ssql = Ssql & vbCrLf & "       , Par3 "
        Ssql = Ssql & vbCrLf & "       , Par4 "
        Ssql = Ssql & vbCrLf & "       , Par5 "
        Ssql = Ssql & vbCrLf & "       , IdGruppi "
        Ssql = Ssql & vbCrLf & "       , Mastro "
        Ssql = Ssql & vbCrLf & "       , Conto "
        Ssql = Ssql & vbCrLf & "       , Sottoconto "
        Ssql = Ssql & vbCrLf & "       , NomeConto "
        Ssql = Ssql & vbCrLf & "       , IdEtsConn "

        Ssql = Ssql & vbCrLf & " )"


        ' Kept in the same order as the INSERT list; the wider indentation only changes whitespace
        ' in the SQL text.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "  Id "
        Ssql = Ssql & vbCrLf & "       , IdModello "
        Ssql = Ssql & vbCrLf & "       , IdQuadro "
        Ssql = Ssql & vbCrLf & "       , IdArea "
        Ssql = Ssql & vbCrLf & "       , Par1 "
        Ssql = Ssql & vbCrLf & "       , Par2 "
        Ssql = Ssql & vbCrLf & "       , Par3 "
        Ssql = Ssql & vbCrLf & "       , Par4 "
        Ssql = Ssql & vbCrLf & "       , Par5 "
        Ssql = Ssql & vbCrLf & "       , IdGruppi "
        Ssql = Ssql & vbCrLf & "       , Mastro "
        Ssql = Ssql & vbCrLf & "       , Conto "
        Ssql = Ssql & vbCrLf & "       , Sottoconto "
        Ssql = Ssql & vbCrLf & "       , NomeConto "
        Ssql = Ssql & vbCrLf & "       , IdEtsConn "

        ' Source table in the Nome_Db database.
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Db, "]", "]]") & "].[dbo].[BilancioRiclETS]"


        ' Executes the assembled statement.
        CreaEseguiSpExport(Ssql)
        Exit Sub
Errore:
        ' This error block behaves like the others: show the message, save Ssql, then continue
        ' with the next statement.
        MsgBox(Err.Description)
        SalvaInTxtComando(Ssql)
        Resume Next
    End Sub

End Module
