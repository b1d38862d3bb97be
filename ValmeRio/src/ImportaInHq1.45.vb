' Copies two project tables from a source database into a target database, first with a set-based
' INSERT ... SELECT passed to CreaEseguiSpImport and then row by row through ADODB recordsets.
' Each method builds its SQL in the shared sSql string and runs the bulk statement. It then walks
' a recordset read over the StringaSynchro connection and writes each row into a matching or newly
' added row opened on cn. Both methods drive the ImportaParziale label and progress bar and reuse
' the shared rrcd0 and rrcd1 recordsets, so each recordset is closed before it is opened again.
' Errors show their description in a message box and execution continues at the following
' statement.
Imports ADODB


Partial Module ImportaInHq1

    ''' <summary>
    ''' Copies progettiarchivio rows from DbSource into DbOut, keyed on idprogetto. Rows from the
    ''' site filter below are inserted in bulk when their idprogetto is absent, then every filtered
    ''' row is overwritten or added one at a time, and the run is recorded with AggiornaSynchro.
    ''' </summary>
    Public Sub Import_progettiarchivio(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo ERR_Renamed
        Err.Clear()
        ' sSql is shared module state, so it is cleared before the statement is accumulated.
        sSql = ""

        ' The database names are spliced into three-part names, so both databases must be
        ' reachable from the connection CreaEseguiSpImport uses.
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[progettiarchivio] ("
        sSql = sSql & vbCrLf & "idFinanziatore"
        sSql = sSql & vbCrLf & " ,Type"
        sSql = sSql & vbCrLf & " ,Number"
        sSql = sSql & vbCrLf & " ,LineaFinanziaria"
        sSql = sSql & vbCrLf & " ,AmmontareTotale"
        sSql = sSql & vbCrLf & " ,ContributoEF"
        sSql = sSql & vbCrLf & " ,IdDatePresentazione"
        sSql = sSql & vbCrLf & " ,IdDateContratto"
        sSql = sSql & vbCrLf & " ,IdDateStart"
        sSql = sSql & vbCrLf & " ,IdDateEnd"
        sSql = sSql & vbCrLf & " ,ProjectLocation"
        sSql = sSql & vbCrLf & " ,idSottoSettore"
        sSql = sSql & vbCrLf & " ,TipoProgetto"
        sSql = sSql & vbCrLf & " ,Obiettivi"
        sSql = sSql & vbCrLf & " ,Risultati"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,IdStato"
        sSql = sSql & vbCrLf & " ,NumeroTransazione"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IdSede1"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,titoloprogetto"
        sSql = sSql & vbCrLf & " ,PartnersContribution"
        sSql = sSql & vbCrLf & " ,PercOng"
        sSql = sSql & vbCrLf & " ,ContributoONG"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        ' The SELECT list must keep the same column order as the INSERT list above, because values
        ' are matched by position, not by name.
        sSql = sSql & vbCrLf & "idFinanziatore"
        sSql = sSql & vbCrLf & " ,Type"
        sSql = sSql & vbCrLf & " ,Number"
        sSql = sSql & vbCrLf & " ,LineaFinanziaria"
        sSql = sSql & vbCrLf & " ,AmmontareTotale"
        sSql = sSql & vbCrLf & " ,ContributoEF"
        sSql = sSql & vbCrLf & " ,IdDatePresentazione"
        sSql = sSql & vbCrLf & " ,IdDateContratto"
        sSql = sSql & vbCrLf & " ,IdDateStart"
        sSql = sSql & vbCrLf & " ,IdDateEnd"
        sSql = sSql & vbCrLf & " ,ProjectLocation"
        sSql = sSql & vbCrLf & " ,idSottoSettore"
        sSql = sSql & vbCrLf & " ,TipoProgetto"
        sSql = sSql & vbCrLf & " ,Obiettivi"
        sSql = sSql & vbCrLf & " ,Risultati"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,IdStato"
        sSql = sSql & vbCrLf & " ,NumeroTransazione"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IdSede1"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,titoloprogetto"
        sSql = sSql & vbCrLf & " ,PartnersContribution"
        sSql = sSql & vbCrLf & " ,PercOng"
        sSql = sSql & vbCrLf & " ,ContributoONG"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[progettiarchivio]"
        ' The WHERE is always completed by the NOT Exists clause below, so each optional filter
        ' can end with a trailing "and".
        sSql = sSql & vbCrLf & " where "
        ' When the global site id is 1, only rows whose idsedelocale is greater than 1 are copied.
        If Identificasede.Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If
        ' A coordinating site whose global id differs from Id_sede also excludes rows with its own
        ' global id. For example, with Id_SedeGlobale = 4 and Id_sede = 2, the clause becomes
        ' "idsedelocale > 1 and not idsedelocale = 4". When both conditions hold, both filters are
        ' appended.
        If Is_Coordinamento And Not Id_SedeGlobale = Id_sede Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If
        ' Skips source rows whose idprogetto already exists in DbOut, so repeating the import does
        ' not duplicate projects.
        sSql = sSql & vbCrLf & " NOT Exists ( select idprogetto  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[progettiarchivio]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " idprogetto = [" & DbSource & "].[dbo].[progettiarchivio].idprogetto"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)


        ' The row-by-row pass reads from the StringaSynchro connection and writes through cn.
        CnS.Open(StringaSynchro)

        ' The same site filters are applied here, but the WHERE keyword is added only when a
        ' filter is present, because this query has no NOT Exists clause.
        sSql = "select * from progettiarchivio"
        If Identificasede.Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
        End If
        If Is_Coordinamento And Not Id_SedeGlobale = Id_sede Then
            ' Uses " and" when the global-site filter already opened the WHERE clause, and "
            ' where" otherwise.
            sSql = sSql & vbCrLf & If(Identificasede.Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If

        ' A keyset cursor gives rrcd0 a usable RecordCount for the progress calculation.
        rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Dim p As Double
        Dim pTemp As Double
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "progettiarchivio"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            ' Moving to the last record before reading RecordCount makes sure the count covers the
            ' whole set. MoveFirst then returns to the start for the loop.
            rrcd0.MoveLast()
            ' p is the progress step per row. With Maximum = 100 and 40 rows, p = 2.5. After the
            ' first row, CInt(2.5) shows 2, because CInt rounds halves to even.
            p = CDbl(ImportaParziale.ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
            pTemp = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = CInt(pTemp)
        End If

        ' Checking State stops the loop if rrcd0 is no longer open, not only at end of file.
        Do While rrcd0.State = ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            sSql = "select * from "
            sSql = sSql & vbCrLf & " progettiarchivio"
            sSql = sSql & vbCrLf & " where "
            ' idprogetto is concatenated as a bare value, so it is treated as numeric in the
            ' lookup.
            sSql = sSql & vbCrLf & " idprogetto = " & rrcd0.Fields("idprogetto").Value
            rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' If the target has no row for this idprogetto, a new one is added. Otherwise the
            ' existing row is overwritten, so the loop works as an upsert.
            If rrcd1.EOF Then rrcd1.AddNew()
            rrcd1.Fields("IdFinanziatore").Value = rrcd0.Fields("IdFinanziatore").Value
            rrcd1.Fields("Type").Value = rrcd0.Fields("Type").Value
            rrcd1.Fields("Number").Value = rrcd0.Fields("Number").Value
            rrcd1.Fields("LineaFinanziaria").Value = rrcd0.Fields("LineaFinanziaria").Value
            rrcd1.Fields("AmmontareTotale").Value = rrcd0.Fields("AmmontareTotale").Value
            rrcd1.Fields("ContributoEf").Value = rrcd0.Fields("ContributoEf").Value
            rrcd1.Fields("IdDatePresentazione").Value = rrcd0.Fields("IdDatePresentazione").Value
            rrcd1.Fields("IdDateContratto").Value = rrcd0.Fields("IdDateContratto").Value
            rrcd1.Fields("IdDateStart").Value = rrcd0.Fields("IdDateStart").Value
            rrcd1.Fields("IdDateEnd").Value = rrcd0.Fields("IdDateEnd").Value
            rrcd1.Fields("projectlocation").Value = rrcd0.Fields("projectlocation").Value
            rrcd1.Fields("idSottoSettore").Value = rrcd0.Fields("idSottoSettore").Value
            rrcd1.Fields("TipoProgetto").Value = rrcd0.Fields("TipoProgetto").Value
            rrcd1.Fields("Obiettivi").Value = rrcd0.Fields("Obiettivi").Value
            rrcd1.Fields("Risultati").Value = rrcd0.Fields("Risultati").Value
            rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
            rrcd1.Fields("IdStato").Value = rrcd0.Fields("IdStato").Value
            rrcd1.Fields("numerotransazione").Value = rrcd0.Fields("numerotransazione").Value
            rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
            rrcd1.Fields("IdSede1").Value = rrcd0.Fields("IdSede1").Value
            rrcd1.Fields("Description").Value = rrcd0.Fields("Description").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
            rrcd1.Fields("titoloprogetto").Value = rrcd0.Fields("titoloprogetto").Value
            rrcd1.Fields("PartnersContribution").Value = rrcd0.Fields("PartnersContribution").Value
            rrcd1.Fields("PercOng").Value = rrcd0.Fields("PercOng").Value
            rrcd1.Fields("ContributoONG").Value = rrcd0.Fields("ContributoONG").Value
            rrcd1.Update()
            ' If Update leaves the record still in edit mode, the pending change is discarded so
            ' Close does not act on an unfinished edit.
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()

            ' If rounding pushes the running total past Maximum, it restarts from 0 so Value stays
            ' inside the bar's range.
            If pTemp + p > ImportaParziale.ProgressBar1.Maximum Then
                pTemp = 0
            End If
            pTemp = pTemp + p
            ImportaParziale.ProgressBar1.Value = CInt(pTemp)

            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()

        ' Records this import in the synchronisation log under IdSource.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Progetti - Archivio storico", "")

        Exit Sub
' Each error shows its description and then resumes at the next statement. A failure inside the
' loop can therefore show several messages before rrcd0 advances.
ERR_Renamed:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Replaces the recovery-detail rows for one account and site in DbOut, optionally limited to
    ''' one year, then copies source rows. C_Sede and Anno are concatenated into SQL as numbers. An
    ''' Anno for which IsNothing.IsNt returns True means all years.
    ''' </summary>
    Public Sub Import_ProgettiDettaglioRecuperi(ByRef DbOut As String, ByRef DbSource As String, ByRef C_ContoOng As Double, ByRef C_Sede As Double, ByRef Anno As Double)

        On Error GoTo ERR_Renamed
        Err.Clear()
        sSql = ""
        ' Without an account, nothing is deleted or copied.
        If IsNothing.IsNt(C_ContoOng) Then

            Exit Sub
        End If

        ' The DELETE and the INSERT that follows are built into one batch, so the target rows for
        ' this account and site are removed before the copy runs.
        sSql = sSql & vbCrLf & "Delete from [" & DbOut & "].[dbo].[ProgettiDettaglioRecuperi] "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdContoOng = " & C_ContoOng
        ' The year condition is added only when Anno is given. Otherwise every year for the
        ' account and site is deleted.
        If Not IsNothing.IsNt(Anno) Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " anno = " & Anno
        End If
        ' IdSede is always part of the delete, so other sites' rows for the same account are kept.
        sSql = sSql & vbCrLf & " and "
        sSql = sSql & vbCrLf & " IdSede = " & C_Sede

        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ProgettiDettaglioRecuperi] ("
        sSql = sSql & vbCrLf & "IdValutaOrigine"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,IdContoOng"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IdContoProgetto"
        sSql = sSql & vbCrLf & " ,idContatto"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,dataInizio"
        sSql = sSql & vbCrLf & " ,dataFine"
        sSql = sSql & vbCrLf & " ,ValMensile"
        sSql = sSql & vbCrLf & " ,EuroMensile"
        sSql = sSql & vbCrLf & " ,Valore"
        sSql = sSql & vbCrLf & " ,Euro"
        sSql = sSql & vbCrLf & " ,Anno"
        sSql = sSql & vbCrLf & " ,Precedente"
        sSql = sSql & vbCrLf & " ,Mese1"
        sSql = sSql & vbCrLf & " ,Mese2"
        sSql = sSql & vbCrLf & " ,Mese3"
        sSql = sSql & vbCrLf & " ,Mese4"
        sSql = sSql & vbCrLf & " ,Mese5"
        sSql = sSql & vbCrLf & " ,Mese6"
        sSql = sSql & vbCrLf & " ,Mese7"
        sSql = sSql & vbCrLf & " ,Mese8"
        sSql = sSql & vbCrLf & " ,Mese9"
        sSql = sSql & vbCrLf & " ,Mese10"
        sSql = sSql & vbCrLf & " ,Mese11"
        sSql = sSql & vbCrLf & " ,Mese12"
        sSql = sSql & vbCrLf & " ,Successivo"
        sSql = sSql & vbCrLf & " ,TotaleOng"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdValutaOrigine"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,IdContoOng"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IdContoProgetto"
        sSql = sSql & vbCrLf & " ,idContatto"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,dataInizio"
        sSql = sSql & vbCrLf & " ,dataFine"
        sSql = sSql & vbCrLf & " ,ValMensile"
        sSql = sSql & vbCrLf & " ,EuroMensile"
        sSql = sSql & vbCrLf & " ,Valore"
        sSql = sSql & vbCrLf & " ,Euro"
        sSql = sSql & vbCrLf & " ,Anno"
        sSql = sSql & vbCrLf & " ,Precedente"
        sSql = sSql & vbCrLf & " ,Mese1"
        sSql = sSql & vbCrLf & " ,Mese2"
        sSql = sSql & vbCrLf & " ,Mese3"
        sSql = sSql & vbCrLf & " ,Mese4"
        sSql = sSql & vbCrLf & " ,Mese5"
        sSql = sSql & vbCrLf & " ,Mese6"
        sSql = sSql & vbCrLf & " ,Mese7"
        sSql = sSql & vbCrLf & " ,Mese8"
        sSql = sSql & vbCrLf & " ,Mese9"
        sSql = sSql & vbCrLf & " ,Mese10"
        sSql = sSql & vbCrLf & " ,Mese11"
        sSql = sSql & vbCrLf & " ,Mese12"
        sSql = sSql & vbCrLf & " ,Successivo"
        sSql = sSql & vbCrLf & " ,TotaleOng"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[ProgettiDettaglioRecuperi]"
        sSql = sSql & vbCrLf & " where "
        ' The INSERT itself is not limited to C_ContoOng. It copies any source row with no target
        ' row matching on IdContoOng, anno, IdSede and IdContoProgetto, including the rows just
        ' deleted above.
        sSql = sSql & vbCrLf & " NOT Exists ( select IdContoOng  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[ProgettiDettaglioRecuperi]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdContoOng = [" & DbSource & "].[dbo].[ProgettiDettaglioRecuperi].IdContoOng"
        sSql = sSql & vbCrLf & " and "
        sSql = sSql & vbCrLf & " anno = [" & DbSource & "].[dbo].[ProgettiDettaglioRecuperi].anno"
        sSql = sSql & vbCrLf & " and "
        sSql = sSql & vbCrLf & " IdSede = [" & DbSource & "].[dbo].[ProgettiDettaglioRecuperi].IdSede"
        sSql = sSql & vbCrLf & " and "
        sSql = sSql & vbCrLf & " IdContoProgetto = [" & DbSource & "].[dbo].[ProgettiDettaglioRecuperi].IdContoProgetto"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)
        ' This local connection is separate from the CnS used by Import_progettiarchivio and
        ' exists only for this call.
        Dim CnS As New ADODB.Connection

        ' The row-by-row copy runs only when errorImp is True. Otherwise the bulk statement is the
        ' whole import.
        If errorImp = True Then
            CnS.Open(StringaSynchro)
            ' Unlike the bulk copy, this pass reads every source row without any account, year or
            ' site filter.
            sSql = "select * from ProgettiDettaglioRecuperi"
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            Dim p As Double
            Dim pTemp As Double
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "ProgettiDettaglioRecuperi"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                ' Same progress step as the project import: Maximum divided by the row count,
                ' reached after MoveLast.
                p = CDbl(ImportaParziale.ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
                pTemp = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = CInt(pTemp)
            End If

            Do While rrcd0.State = ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                sSql = "select * from "
                sSql = sSql & vbCrLf & " ProgettiDettaglioRecuperi"
                sSql = sSql & vbCrLf & " where "
                ' The lookup key here is idprogetto, anno, IdContoOng and IdContoProgetto, which
                ' differs from the bulk key: it uses idprogetto and does not include IdSede.
                sSql = sSql & vbCrLf & " idprogetto = " & rrcd0.Fields("idprogetto").Value
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " anno = " & rrcd0.Fields("Anno").Value
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " IdContoOng = " & rrcd0.Fields("IdContoOng").Value
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " IdContoProgetto = " & rrcd0.Fields("IdContoProgetto").Value
                ' idContatto narrows the match only when the source row has a contact. Rows
                ' without one match on the other four keys alone.
                If Not IsNothing.IsNt(rrcd0.Fields("idContatto")) Then
                    sSql = sSql & vbCrLf & " and "
                    sSql = sSql & vbCrLf & " idContatto = " & rrcd0.Fields("idContatto").Value
                End If

                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                ' As in the project import, a missing target row is added and an existing one is
                ' overwritten field by field.
                If rrcd1.EOF Then rrcd1.AddNew()
                rrcd1.Fields("IdValutaOrigine").Value = rrcd0.Fields("IdValutaOrigine").Value
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("IdContoOng").Value = rrcd0.Fields("IdContoOng").Value
                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("IdContoProgetto").Value = rrcd0.Fields("IdContoProgetto").Value
                rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Fields("DataInizio").Value = rrcd0.Fields("DataInizio").Value
                rrcd1.Fields("DataFine").Value = rrcd0.Fields("DataFine").Value
                rrcd1.Fields("ValMensile").Value = rrcd0.Fields("ValMensile").Value
                rrcd1.Fields("EuroMensile").Value = rrcd0.Fields("EuroMensile").Value
                rrcd1.Fields("valore").Value = rrcd0.Fields("valore").Value
                rrcd1.Fields("Euro").Value = rrcd0.Fields("Euro").Value
                rrcd1.Fields("Anno").Value = rrcd0.Fields("Anno").Value
                rrcd1.Fields("Precedente").Value = rrcd0.Fields("Precedente").Value
                rrcd1.Fields("mese1").Value = rrcd0.Fields("mese1").Value
                rrcd1.Fields("mese2").Value = rrcd0.Fields("mese2").Value
                rrcd1.Fields("mese3").Value = rrcd0.Fields("mese3").Value
                rrcd1.Fields("mese4").Value = rrcd0.Fields("mese4").Value
                rrcd1.Fields("Mese5").Value = rrcd0.Fields("Mese5").Value
                rrcd1.Fields("Mese6").Value = rrcd0.Fields("Mese6").Value
                rrcd1.Fields("Mese7").Value = rrcd0.Fields("Mese7").Value
                rrcd1.Fields("Mese8").Value = rrcd0.Fields("Mese8").Value
                rrcd1.Fields("Mese9").Value = rrcd0.Fields("Mese9").Value
                rrcd1.Fields("Mese10").Value = rrcd0.Fields("Mese10").Value
                rrcd1.Fields("Mese11").Value = rrcd0.Fields("Mese11").Value
                rrcd1.Fields("Mese12").Value = rrcd0.Fields("Mese12").Value
                rrcd1.Fields("Successivo").Value = rrcd0.Fields("Successivo").Value
                rrcd1.Fields("TotaleOng").Value = rrcd0.Fields("TotaleOng").Value
                rrcd1.Fields("Tasso").Value = rrcd0.Fields("Tasso").Value
                ' This method has no CancelUpdate check after Update, so the record is closed
                ' right after saving.
                rrcd1.Update()
                rrcd1.Close()

                ' The running total restarts at 0 before it can exceed the bar's Maximum.
                If pTemp + p > ImportaParziale.ProgressBar1.Maximum Then
                    pTemp = 0
                End If
                pTemp = pTemp + p
                ImportaParziale.ProgressBar1.Value = CInt(pTemp)

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If

        Exit Sub
' Shows the error text and continues with the statement after the one that failed.
ERR_Renamed:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
