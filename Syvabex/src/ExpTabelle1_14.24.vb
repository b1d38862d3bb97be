' Copies rows of several tables from the database named by ApriDbSede.Nome_Db into the same-named
' tables of the database passed as Nome_Database. Each sub builds one INSERT INTO ... SELECT
' statement in the shared Ssql string and passes it to CreaEseguiSpExport. Both database names go
' into three-part [db].[dbo].[table] names with every ']' doubled, so a name containing a bracket
' still reads as one identifier. Several subs copy only rows whose key already exists in a table
' of the target database (Progetti, Finanziatore, Conti, Partitadoppia), so those target tables
' must be filled before these subs run, or the filtered copies add nothing. Each sub reports
' errors in a message box and carries on instead of stopping.
Partial Module ExpTabelle1_14


    ''' <summary>
    ''' Copies ProventiPartners rows that belong to projects already present in the target. The
    ''' first 26 columns come straight from the source, while the 14 Spese columns are written as
    ''' zero, so amounts held in the source Spese columns are not carried over.
    ''' </summary>
    Public Sub Export_ProventiPartners(ByRef Nome_Database As String, ByRef C_Sede As Double)


        ' Any runtime error jumps to Errore, so no exception reaches the caller; the only sign of
        ' a failure is the message box.
        On Error GoTo Errore


        ' Clears any error left in the Err object by earlier code, so the handler's
        ' Err.Description can only come from this sub.
        Err.Clear()


        ' Ssql is shared by every export sub, so it is reset before building; without this the new
        ' statement would be appended to the previous sub's SQL.
        Ssql = ""


        ' Doubling ']' escapes it inside the bracketed identifier: a target named Db]X becomes
        ' [Db]]X].[dbo].[ProventiPartners]. The column list must keep the same order and count as
        ' the SELECT list below, 40 columns each.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ProventiPartners] ("
        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,idData"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,IdTipoContributo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " ,idSede"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,Anno"
        Ssql = Ssql & vbCrLf & " ,Precedente"
        Ssql = Ssql & vbCrLf & " ,Mese1"
        Ssql = Ssql & vbCrLf & " ,Mese2"
        Ssql = Ssql & vbCrLf & " ,Mese3"
        Ssql = Ssql & vbCrLf & " ,Mese4"
        Ssql = Ssql & vbCrLf & " ,Mese5"
        Ssql = Ssql & vbCrLf & " ,Mese6"
        Ssql = Ssql & vbCrLf & " ,Mese7"
        Ssql = Ssql & vbCrLf & " ,Mese8"
        Ssql = Ssql & vbCrLf & " ,Mese9"
        Ssql = Ssql & vbCrLf & " ,Mese10"
        Ssql = Ssql & vbCrLf & " ,Mese11"
        Ssql = Ssql & vbCrLf & " ,Mese12"
        Ssql = Ssql & vbCrLf & " ,Successivo"
        ' The 14 Spese columns, Spese1 to Spese12 then SpeseP and SpeseD, pair one-to-one and in
        ' order with the 14 literal zeros in the SELECT list.
        Ssql = Ssql & vbCrLf & "  ,Spese1  "
        Ssql = Ssql & vbCrLf & "  ,Spese2  "
        Ssql = Ssql & vbCrLf & "  ,Spese3  "
        Ssql = Ssql & vbCrLf & "  ,Spese4  "
        Ssql = Ssql & vbCrLf & "  ,Spese5  "
        Ssql = Ssql & vbCrLf & "  ,Spese6  "
        Ssql = Ssql & vbCrLf & "  ,Spese7  "
        Ssql = Ssql & vbCrLf & "  ,Spese8  "
        Ssql = Ssql & vbCrLf & "  ,Spese9  "
        Ssql = Ssql & vbCrLf & "  ,Spese10  "
        Ssql = Ssql & vbCrLf & "  ,Spese11  "
        Ssql = Ssql & vbCrLf & "  ,Spese12  "
        Ssql = Ssql & vbCrLf & "  ,SpeseP  "
        Ssql = Ssql & vbCrLf & "  ,SpeseD  "
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,idData"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,IdTipoContributo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " ,idSede"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,Anno"
        Ssql = Ssql & vbCrLf & " ,Precedente"
        Ssql = Ssql & vbCrLf & " ,Mese1"
        Ssql = Ssql & vbCrLf & " ,Mese2"
        Ssql = Ssql & vbCrLf & " ,Mese3"
        Ssql = Ssql & vbCrLf & " ,Mese4"
        Ssql = Ssql & vbCrLf & " ,Mese5"
        Ssql = Ssql & vbCrLf & " ,Mese6"
        Ssql = Ssql & vbCrLf & " ,Mese7"
        Ssql = Ssql & vbCrLf & " ,Mese8"
        Ssql = Ssql & vbCrLf & " ,Mese9"
        Ssql = Ssql & vbCrLf & " ,Mese10"
        Ssql = Ssql & vbCrLf & " ,Mese11"
        Ssql = Ssql & vbCrLf & " ,Mese12"
        Ssql = Ssql & vbCrLf & " ,Successivo"
        ' Fourteen zeros fill Spese1 through SpeseD; adding or removing a Spese column above needs
        ' a matching change here, or SQL Server rejects the INSERT for a column count mismatch.
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "

        ' Rows are read from the source database, whose name is escaped the same way as the
        ' target's.
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[ProventiPartners]"
        Ssql = Ssql & vbCrLf & " where "

        'condizioni per esportare solo il giusto


        Ssql = Ssql & vbCrLf & " Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        ' The subquery is correlated through the fully qualified source table name: a source row
        ' with IdProgetto 7 is copied only if the target Progetti already holds ID 7, and rows for
        ' projects not yet in the target are skipped.
        Ssql = Ssql & vbCrLf & " ID = [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[ProventiPartners].IdProgetto"
        Ssql = Ssql & vbCrLf & " ) "

        CreaEseguiSpExport(Ssql)


        Exit Sub
Errore:
        MsgBox(Err.Description)
        ' Resume Next continues with the statement after the failing one; a failure inside
        ' CreaEseguiSpExport therefore falls through to the end of the sub, while a failure during
        ' string building lets building go on.
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies ProventiRicavi rows from source to target, 11 columns in matching order, with no link
    ''' to the target's project table.
    ''' </summary>
    Public Sub Export_ProventiRicavi(ByRef Nome_Database As String, ByRef C_Sede As Double)


        On Error GoTo Errore


        Err.Clear()


        Ssql = ""


        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ProventiRicavi] ("
        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,idData"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,IdTipoContributo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " ,IdRisorsa"
        Ssql = Ssql & vbCrLf & " ,IdAutonumberOrigine"
        Ssql = Ssql & vbCrLf & " ,tabellaorigine"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,idData"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,IdTipoContributo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " ,IdRisorsa"
        Ssql = Ssql & vbCrLf & " ,IdAutonumberOrigine"
        Ssql = Ssql & vbCrLf & " ,tabellaorigine"
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[ProventiRicavi]"
        ' 1 = 1 is always true, so the statement stays valid whatever follows it. ExportField,
        ' ExportBranch and ExportArea are tested in that order and the first true flag picks a
        ' branch, but every branch appends only a line break, so all source rows are copied
        ' whatever the flags hold.
        Ssql = Ssql & vbCrLf & " where 1 = 1 "
        If ExportField = True Then
            Ssql = Ssql & vbCrLf & ""
        Else
            If ExportBranch = True Then
                Ssql = Ssql & vbCrLf & ""
            Else
                If ExportArea = True Then
                    Ssql = Ssql & vbCrLf & ""
                Else
                    Ssql = Ssql & vbCrLf & ""
                End If
            End If
        End If

        ' The finished statement goes to CreaEseguiSpExport; nothing here checks how many rows
        ' were inserted.
        CreaEseguiSpExport(Ssql)


        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies NomeFornitore, ComodoAutoNumberSede and idSedeLocale for Risorse rows; the flag
    ''' checks below behave as in Export_ProventiRicavi and leave the filter at 1 = 1, so every
    ''' source row is taken.
    ''' </summary>
    Public Sub Export_Risorse(ByRef Nome_Database As String, ByRef C_Sede As Double)


        On Error GoTo Errore


        Err.Clear()


        Ssql = ""


        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[Risorse] ("
        Ssql = Ssql & vbCrLf & "NomeFornitore"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "NomeFornitore"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[Risorse]"
        Ssql = Ssql & vbCrLf & " where 1 = 1 "
        If ExportField = True Then
            Ssql = Ssql & vbCrLf & ""
        Else
            If ExportBranch = True Then
                Ssql = Ssql & vbCrLf & ""
            Else
                If ExportArea = True Then
                    Ssql = Ssql & vbCrLf & ""
                Else
                    Ssql = Ssql & vbCrLf & ""
                End If
            End If
        End If

        CreaEseguiSpExport(Ssql)


        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies account types whose funder already exists in the target Finanziatore table. Rows with
    ''' IdFinanziatore 1 are copied even when the target lacks that funder.
    ''' </summary>
    Public Sub Export_tipi_di_conto(ByRef Nome_Database As String)


        On Error GoTo Errore


        Err.Clear()


        Ssql = ""


        ' IDTipoConto is copied explicitly, so the target keeps the source's account type ids,
        ' paired by position with the nine-column SELECT list below.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[tipi_di_conto] ("
        Ssql = Ssql & vbCrLf & "IDTipoConto"
        Ssql = Ssql & vbCrLf & " ,TipoConto"
        Ssql = Ssql & vbCrLf & " ,BudgetItem"
        Ssql = Ssql & vbCrLf & " ,IdFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Category"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,IdMastro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IDTipoConto"
        Ssql = Ssql & vbCrLf & " ,TipoConto"
        Ssql = Ssql & vbCrLf & " ,BudgetItem"
        Ssql = Ssql & vbCrLf & " ,IdFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Category"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,IdMastro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[tipi_di_conto]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( select idFinanziatore  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[Finanziatore]"
        Ssql = Ssql & vbCrLf & " where "
        ' Inside the subquery the unqualified IdFinanziatore resolves to the target Finanziatore
        ' column, while the qualified name reaches back to the outer source row being tested.
        Ssql = Ssql & vbCrLf & " IdFinanziatore = [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[tipi_di_conto].idFinanziatore"
        Ssql = Ssql & vbCrLf & ")"
        ' OR joins the EXISTS test with IdFinanziatore = 1 at the outer level, where
        ' IdFinanziatore is the source row's own column. For example, a row with IdFinanziatore 1
        ' is copied even into an empty target, while a row with 4 needs Finanziatore id 4 in the
        ' target.
        Ssql = Ssql & vbCrLf & " OR "
        Ssql = Ssql & vbCrLf & " IdFinanziatore = 1"

        CreaEseguiSpExport(Ssql)


        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies ContiTitoli rows, 14 columns in matching order, only where the target Conti table
    ''' already has a row with the same idTitolo.
    ''' </summary>
    Public Sub Export_ContiTitoli(ByRef Nome_Database As String)


        On Error GoTo Errore


        Err.Clear()


        Ssql = ""


        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[ContiTitoli] ("
        Ssql = Ssql & vbCrLf & "   IdTitolo "
        Ssql = Ssql & vbCrLf & ",  T1 "
        Ssql = Ssql & vbCrLf & ",  T2 "
        Ssql = Ssql & vbCrLf & ",  T3 "
        Ssql = Ssql & vbCrLf & ",  T4 "
        Ssql = Ssql & vbCrLf & ",  T5 "
        Ssql = Ssql & vbCrLf & ",  DT1 "
        Ssql = Ssql & vbCrLf & ",  DT2 "
        Ssql = Ssql & vbCrLf & ",  DT3 "
        Ssql = Ssql & vbCrLf & ",  DT4 "
        Ssql = Ssql & vbCrLf & ",  DT5 "
        Ssql = Ssql & vbCrLf & ",  BudgetItem"
        Ssql = Ssql & vbCrLf & ",  Titolo"
        Ssql = Ssql & vbCrLf & ",  IdProgetto"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "   IdTitolo "
        Ssql = Ssql & vbCrLf & ",  T1 "
        Ssql = Ssql & vbCrLf & ",  T2 "
        Ssql = Ssql & vbCrLf & ",  T3 "
        Ssql = Ssql & vbCrLf & ",  T4 "
        Ssql = Ssql & vbCrLf & ",  T5 "
        Ssql = Ssql & vbCrLf & ",  DT1 "
        Ssql = Ssql & vbCrLf & ",  DT2 "
        Ssql = Ssql & vbCrLf & ",  DT3 "
        Ssql = Ssql & vbCrLf & ",  DT4 "
        Ssql = Ssql & vbCrLf & ",  DT5 "
        Ssql = Ssql & vbCrLf & ",  BudgetItem"
        Ssql = Ssql & vbCrLf & ",  Titolo"
        Ssql = Ssql & vbCrLf & ",  IdProgetto"
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[ContiTitoli]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( select idTitolo  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[Conti]"
        Ssql = Ssql & vbCrLf & " where "
        ' A source title with idTitolo 12 is copied only when target Conti holds a row with
        ' idTitolo 12; the match is on that one column alone, with no check on IdProgetto.
        Ssql = Ssql & vbCrLf & " IdTitolo = [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[ContiTitoli].idTitolo"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)


        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies transfers, including their ID column, when the target Partitadoppia already holds a
    ''' matching transaction for the transfer's idsede1. Two EXISTS tests let either
    ''' numerotransazione or numerotransazionedc supply the match.
    ''' </summary>
    Public Sub Export_Transfershq(ByRef Nome_Database As String, ByRef C_Sede As Double)


        On Error GoTo Errore


        Err.Clear()


        Ssql = ""


        ' The target column list has 32 entries and must match the 32-entry SELECT list below in
        ' order, since values are assigned by position, not by name.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[Transfershq] ("
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,IdDate"
        Ssql = Ssql & vbCrLf & " ,GrossTransferred"
        Ssql = Ssql & vbCrLf & " ,TransferCharges"
        Ssql = Ssql & vbCrLf & " ,NetTransferred"
        Ssql = Ssql & vbCrLf & " ,GrossBirr"
        Ssql = Ssql & vbCrLf & " ,BankCharges"
        Ssql = Ssql & vbCrLf & " ,Received"
        Ssql = Ssql & vbCrLf & " ,ExchangeRate"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IDContoBanca"
        Ssql = Ssql & vbCrLf & " ,IDContoSpese"
        Ssql = Ssql & vbCrLf & " ,Valuta"
        Ssql = Ssql & vbCrLf & " ,ExchangeRateAltraValuta"
        Ssql = Ssql & vbCrLf & " ,AmountInCurrency"
        Ssql = Ssql & vbCrLf & " ,TransferChargesAV"
        Ssql = Ssql & vbCrLf & " ,ValutaCaricata"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdSede1"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idgruppo1"
        Ssql = Ssql & vbCrLf & " ,idgruppo2"
        Ssql = Ssql & vbCrLf & " ,idgruppo3"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf & " ,numerotransazionedc"
        Ssql = Ssql & vbCrLf & " ,DCambio"
        Ssql = Ssql & vbCrLf & " ,IDContoDC"
        Ssql = Ssql & vbCrLf & " ,IdDestinazione"
        Ssql = Ssql & vbCrLf & " ,IdOrigine"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,IdDate"
        Ssql = Ssql & vbCrLf & " ,GrossTransferred"
        Ssql = Ssql & vbCrLf & " ,TransferCharges"
        Ssql = Ssql & vbCrLf & " ,NetTransferred"
        Ssql = Ssql & vbCrLf & " ,GrossBirr"
        Ssql = Ssql & vbCrLf & " ,BankCharges"
        Ssql = Ssql & vbCrLf & " ,Received"
        Ssql = Ssql & vbCrLf & " ,ExchangeRate"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IDContoBanca"
        Ssql = Ssql & vbCrLf & " ,IDContoSpese"
        Ssql = Ssql & vbCrLf & " ,Valuta"
        Ssql = Ssql & vbCrLf & " ,ExchangeRateAltraValuta"
        Ssql = Ssql & vbCrLf & " ,AmountInCurrency"
        Ssql = Ssql & vbCrLf & " ,TransferChargesAV"
        Ssql = Ssql & vbCrLf & " ,ValutaCaricata"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdSede1"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idgruppo1"
        Ssql = Ssql & vbCrLf & " ,idgruppo2"
        Ssql = Ssql & vbCrLf & " ,idgruppo3"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf & " ,numerotransazionedc"
        Ssql = Ssql & vbCrLf & " ,DCambio"
        Ssql = Ssql & vbCrLf & " ,IDContoDC"
        Ssql = Ssql & vbCrLf & " ,IdDestinazione"
        Ssql = Ssql & vbCrLf & " ,IdOrigine"
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[Transfershq]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( select numerotransazione  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[Partitadoppia]"
        Ssql = Ssql & vbCrLf & " where "
        ' Both conditions compare target Partitadoppia rows with the same source row. A transfer
        ' with numerotransazione 500 and idsede1 3 qualifies when the target has a Partitadoppia
        ' row with numerotransazione 500 and idsede 3; the transfer's own IdSede is not part of
        ' the match.
        Ssql = Ssql & vbCrLf & " numerotransazione = [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[Transfershq].numerotransazione"
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " idsede = [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[Transfershq].idsede1"
        Ssql = Ssql & vbCrLf & ")"
        Ssql = Ssql & vbCrLf & " OR "
        ' The second test uses numerotransazionedc, still paired with idsede1. For example,
        ' numerotransazionedc 812 with idsede1 3 is enough even if numerotransazione 500 finds no
        ' match, and a row passing both tests is still inserted once.
        Ssql = Ssql & vbCrLf & " Exists ( select numerotransazione  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[Partitadoppia]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " numerotransazione = [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[Transfershq].numerotransazionedc"
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " idsede = [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[Transfershq].idsede1"
        Ssql = Ssql & vbCrLf & ")"

        ' The whole filtered copy runs as one statement passed to CreaEseguiSpExport, so
        ' qualifying rows are chosen by the target's contents at the moment it executes.
        CreaEseguiSpExport(Ssql)


        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub


End Module
