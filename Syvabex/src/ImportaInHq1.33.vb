' Copies note-header rows and debit-note rows from the source database into the target database.
' Both tables are addressed by bracketed three-part SQL Server names, so both databases must be
' reachable from the connection that runs the statement. Each import builds one INSERT … SELECT …
' WHERE NOT EXISTS statement in the shared Ssql string and passes it to CreaEseguiSpImport. It
' then reads source rows through CnS and copies them field by field into rows opened on cn,
' updating a matching row or adding a new one while the ImportaParziale progress bar advances. The
' header import runs this row pass only when errorImp is set, but the debit-note import always
' runs it; both then record the step with AggiornaSynchro.
Partial Module ImportaInHq1

    ''' <summary>
    ''' DbOut and DbSource are inserted as text inside square brackets. They must therefore be
    ''' database names that exist on the server, with no closing bracket in them. Neither argument
    ''' is changed, even though both are ByRef.
    ''' </summary>
    Public Sub Import_NotaIntestazione(ByRef DbOut As String, ByRef DbSource As String)
        ' Any runtime error jumps to the handler at the end. That handler shows the message and
        ' calls ChiudiRecordsetImportHq1, so AggiornaSynchro is never reached for a failed run.
        On Error GoTo ERR_NotaIntestazione
        Dim I As Double
        Dim passo As Double

        Err.Clear()
        ' Ssql is module-level and shared with the other imports, so it is cleared first to avoid
        ' appending to a previous statement.
        Ssql = ""
        ' INSERT … SELECT pairs columns by position. Any column added here must be added to the
        ' SELECT list below at the same position.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[NotaIntestazione] ("
        Ssql = Ssql & vbCrLf & "IdNota"
        Ssql = Ssql & vbCrLf & " ,IdContatto"
        Ssql = Ssql & vbCrLf & " ,NomeSocietà"
        Ssql = Ssql & vbCrLf & " ,Indirizzo"
        Ssql = Ssql & vbCrLf & " ,Città"
        Ssql = Ssql & vbCrLf & " ,StatoOProvincia"
        Ssql = Ssql & vbCrLf & " ,CAP"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,NomeSocietàSpedizione"
        Ssql = Ssql & vbCrLf & " ,IndirizzoSpedizione"
        Ssql = Ssql & vbCrLf & " ,CittàSpedizione"
        Ssql = Ssql & vbCrLf & " ,StatoOProvinciaSpedizione"
        Ssql = Ssql & vbCrLf & " ,CAPSpedizione"
        Ssql = Ssql & vbCrLf & " ,IdStatoSpedizione"
        Ssql = Ssql & vbCrLf & " ,NomeSocietàAmministrazione"
        Ssql = Ssql & vbCrLf & " ,IndirizzoAmministrazione"
        Ssql = Ssql & vbCrLf & " ,CittàAmministrazione"
        Ssql = Ssql & vbCrLf & " ,StatoOProvinciaAmministrazione"
        Ssql = Ssql & vbCrLf & " ,CAPAmministrazione"
        Ssql = Ssql & vbCrLf & " ,IdStatoAmministrazione"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,ImportoNota"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,idgruppo"
        Ssql = Ssql & vbCrLf & " ,SezIva"
        Ssql = Ssql & vbCrLf & " ,TipoIva"
        Ssql = Ssql & vbCrLf & " ,NumeroNota"
        Ssql = Ssql & vbCrLf & " ,DataNota"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,TassoCambio"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
        Ssql = Ssql & vbCrLf & " ,IdBanca"
        Ssql = Ssql & vbCrLf & " ,IdAttivita"
        Ssql = Ssql & vbCrLf & " ,IdOrdine"
        Ssql = Ssql & vbCrLf & " )"

        ' Same columns in the same order as the INSERT list above, read from the source table.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdNota"
        Ssql = Ssql & vbCrLf & " ,IdContatto"
        Ssql = Ssql & vbCrLf & " ,NomeSocietà"
        Ssql = Ssql & vbCrLf & " ,Indirizzo"
        Ssql = Ssql & vbCrLf & " ,Città"
        Ssql = Ssql & vbCrLf & " ,StatoOProvincia"
        Ssql = Ssql & vbCrLf & " ,CAP"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,NomeSocietàSpedizione"
        Ssql = Ssql & vbCrLf & " ,IndirizzoSpedizione"
        Ssql = Ssql & vbCrLf & " ,CittàSpedizione"
        Ssql = Ssql & vbCrLf & " ,StatoOProvinciaSpedizione"
        Ssql = Ssql & vbCrLf & " ,CAPSpedizione"
        Ssql = Ssql & vbCrLf & " ,IdStatoSpedizione"
        Ssql = Ssql & vbCrLf & " ,NomeSocietàAmministrazione"
        Ssql = Ssql & vbCrLf & " ,IndirizzoAmministrazione"
        Ssql = Ssql & vbCrLf & " ,CittàAmministrazione"
        Ssql = Ssql & vbCrLf & " ,StatoOProvinciaAmministrazione"
        Ssql = Ssql & vbCrLf & " ,CAPAmministrazione"
        Ssql = Ssql & vbCrLf & " ,IdStatoAmministrazione"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,ImportoNota"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,idgruppo"
        Ssql = Ssql & vbCrLf & " ,SezIva"
        Ssql = Ssql & vbCrLf & " ,TipoIva"
        Ssql = Ssql & vbCrLf & " ,NumeroNota"
        Ssql = Ssql & vbCrLf & " ,DataNota"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,TassoCambio"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
        Ssql = Ssql & vbCrLf & " ,IdBanca"
        Ssql = Ssql & vbCrLf & " ,IdAttivita"
        Ssql = Ssql & vbCrLf & " ,IdOrdine"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[NotaIntestazione]"
        Ssql = Ssql & vbCrLf & " where "
        ' The Double literal becomes the text 19999999999 when concatenated, because it has no
        ' fractional part. A row with IdNota 20000000001 is taken, but one with exactly
        ' 19999999999 is not.
        Ssql = Ssql & vbCrLf & " idnota  > " & 19999999999.0# 'in questo modo considera solo i record con il nuovo autonumber
        Ssql = Ssql & vbCrLf & " and "
        ' The correlated NOT EXISTS skips source rows whose IdNota is already in the target, so
        ' rerunning the import does not insert duplicates. The outer table has no alias, so the
        ' inner query refers to it by its full three-part name.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdNota  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[NotaIntestazione]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdNota = [" & DbSource & "].[dbo].[NotaIntestazione].IdNota"
        Ssql = Ssql & vbCrLf & ")"

        ' When errorImp is set after this call, the row-by-row pass below runs; otherwise the sub
        ' goes straight to AggiornaSynchro.
        CreaEseguiSpImport(Ssql)
        If errorImp Then
            ' CnS reads the source rows on a separate connection from cn, where the rows are
            ' written. It is closed again after the loop.
            CnS.Open(StringaSynchro)
            ' This query has the same threshold but no NOT EXISTS. Rows already in the target are
            ' read as well, and their target values are overwritten below.
            Ssql = "select * from NotaIntestazione"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idnota  > " & 19999999999.0# 'in questo modo considera solo i record con il nuovo autonumber
            ' A keyset cursor is used so that RecordCount is valid after MoveLast, which the step
            ' size below needs.
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Progress setup happens only when there is at least one row, which avoids dividing by
            ' a RecordCount of zero. With no rows, the loop below does not run.
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "NotaIntestazione"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                ' Example: with a bar Maximum of 100 and 40 rows, passo is 2.5, so the bar fills
                ' once over the whole pass.
                passo = (ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount)
                I = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = I
            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " NotaIntestazione"
                Ssql = Ssql & vbCrLf & " where "
                ' The value is concatenated unquoted, so IdNota is treated as a number in the
                ' lookup.
                Ssql = Ssql & vbCrLf & " IdNota = " & rrcd0.Fields("IDNota").Value
                ' rrcd1 is opened on cn with a pessimistic lock so that a matching row can be
                ' edited in place.
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' When there is no match, a new record is added. Otherwise the assignments below
                ' overwrite the found row, so each source row ends up either inserted or
                ' refreshed.
                If rrcd1.EOF Then rrcd1.AddNew()
                ' The key is copied as well, so that a later run finds this row by the same IdNota
                ' and updates it instead of adding another.
                rrcd1.Fields("IDNota").Value = rrcd0.Fields("IDNota").Value
                rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                rrcd1.Fields("nomesocietà").Value = rrcd0.Fields("nomesocietà").Value
                rrcd1.Fields("indirizzo").Value = rrcd0.Fields("indirizzo").Value
                rrcd1.Fields("Città").Value = rrcd0.Fields("Città").Value
                rrcd1.Fields("statooprovincia").Value = rrcd0.Fields("statooprovincia").Value
                rrcd1.Fields("cap").Value = rrcd0.Fields("cap").Value
                rrcd1.Fields("IdStato").Value = rrcd0.Fields("IdStato").Value
                rrcd1.Fields("NomeSocietàSpedizione").Value = rrcd0.Fields("NomeSocietàSpedizione").Value
                rrcd1.Fields("IndirizzoSpedizione").Value = rrcd0.Fields("IndirizzoSpedizione").Value
                rrcd1.Fields("CittàSpedizione").Value = rrcd0.Fields("CittàSpedizione").Value
                rrcd1.Fields("StatoOProvinciaSpedizione").Value = rrcd0.Fields("StatoOProvinciaSpedizione").Value
                rrcd1.Fields("CAPSpedizione").Value = rrcd0.Fields("CAPSpedizione").Value
                rrcd1.Fields("IdStatoSpedizione").Value = rrcd0.Fields("IdStatoSpedizione").Value
                rrcd1.Fields("NomeSocietàAmministrazione").Value = rrcd0.Fields("NomeSocietàAmministrazione").Value
                rrcd1.Fields("IndirizzoAmministrazione").Value = rrcd0.Fields("IndirizzoAmministrazione").Value
                rrcd1.Fields("CittàAmministrazione").Value = rrcd0.Fields("CittàAmministrazione").Value
                rrcd1.Fields("StatoOProvinciaAmministrazione").Value = rrcd0.Fields("StatoOProvinciaAmministrazione").Value
                rrcd1.Fields("CAPAmministrazione").Value = rrcd0.Fields("CAPAmministrazione").Value
                rrcd1.Fields("IdStatoAmministrazione").Value = rrcd0.Fields("IdStatoAmministrazione").Value
                rrcd1.Fields("Ref_Nr").Value = rrcd0.Fields("Ref_Nr").Value
                rrcd1.Fields("NumeroTransazione").Value = rrcd0.Fields("NumeroTransazione").Value
                rrcd1.Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("ImportoNota").Value = rrcd0.Fields("ImportoNota").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                rrcd1.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                rrcd1.Fields("SezIva").Value = rrcd0.Fields("SezIva").Value
                rrcd1.Fields("tipoiva").Value = rrcd0.Fields("tipoiva").Value
                rrcd1.Fields("NumeroNota").Value = rrcd0.Fields("NumeroNota").Value
                rrcd1.Fields("DataNota").Value = rrcd0.Fields("DataNota").Value
                rrcd1.Fields("TraIva").Value = rrcd0.Fields("TraIva").Value
                rrcd1.Fields("TassoCambio").Value = rrcd0.Fields("TassoCambio").Value
                rrcd1.Fields("IdPagamento").Value = rrcd0.Fields("IdPagamento").Value
                rrcd1.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                rrcd1.Fields("IdBanca").Value = rrcd0.Fields("IdBanca").Value
                rrcd1.Fields("IdAttivita").Value = rrcd0.Fields("IdAttivita").Value
                rrcd1.Fields("IdOrdine").Value = rrcd0.Fields("IdOrdine").Value
                ' Update writes the new or changed row through cn.
                rrcd1.Update()
                ' If the record still reports pending edits after Update, CancelUpdate discards
                ' them so that rrcd1 can be closed and reopened for the next source row.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()

                If I + passo > ImportaParziale.ProgressBar1.Maximum Then
                    I = 0
                End If
                I = I + passo
                ImportaParziale.ProgressBar1.Value = I

                rrcd0.MoveNext()

            Loop

            rrcd0.Close()
            CnS.Close()

        End If
        ' Runs after both the bulk-only path and the fallback path, recording this step for
        ' IdSource.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Note Debito - Intestazioni")

        Exit Sub
' Reached from any failing statement above. After the message, ChiudiRecordsetImportHq1 runs and
' the sub ends without recording synchronisation.
ERR_NotaIntestazione:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
    End Sub
    ''' <summary>
    ''' Same two-stage pattern as the header import, but ComodoAutoNumberSede is the duplicate key
    ''' instead of IdNota, and the rows are filtered on idsedelocale according to Id_SedeGlobale.
    ''' </summary>
    Public Sub Import_NoteDiDebito(ByRef DbOut As String, ByRef DbSource As String)
        ' The handler ends with Resume Next. After the message box, execution continues at the
        ' statement after the failing one, so the loop and AggiornaSynchro still run.
        On Error GoTo ERR_NoteDiDebito
        Dim I As Double
        Dim passo As Double

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[NoteDiDebito] ("
        Ssql = Ssql & vbCrLf & "IDNota"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDContoCp"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IDSede"
        Ssql = Ssql & vbCrLf & " ,DataNotaDebito"
        Ssql = Ssql & vbCrLf & " ,QuotaForfait"
        Ssql = Ssql & vbCrLf & " ,EuroImponibile"
        Ssql = Ssql & vbCrLf & " ,EuroDepositi"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Seleziona"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdNumeroTransazioneRegistrato"
        Ssql = Ssql & vbCrLf & " ,IdSedeRegistrato"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " ,idgruppo"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IDNota"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDContoCp"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IDSede"
        Ssql = Ssql & vbCrLf & " ,DataNotaDebito"
        Ssql = Ssql & vbCrLf & " ,QuotaForfait"
        Ssql = Ssql & vbCrLf & " ,EuroImponibile"
        Ssql = Ssql & vbCrLf & " ,EuroDepositi"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Seleziona"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdNumeroTransazioneRegistrato"
        Ssql = Ssql & vbCrLf & " ,IdSedeRegistrato"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " ,idgruppo"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[NoteDiDebito]"
        Ssql = Ssql & vbCrLf & " where "
        'visto che è una tabella che conteneva i dati a livello di sede
        If Id_SedeGlobale = 1.0# Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' The plain And evaluates F_Coordinamento every time. Example: with Id_SedeGlobale 5
        ' coordinating and Id_sede 3, the clause becomes "idsedelocale > 1 and not idsedelocale =
        ' 5 and NOT Exists(…)".
        If F_Coordinamento(Id_SedeGlobale) And (Not Id_SedeGlobale = Id_sede) Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' Duplicates are detected on ComodoAutoNumberSede, so source rows whose value is already
        ' in the target are skipped.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[NoteDiDebito]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[NoteDiDebito].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"

        ' Unlike the header import, the row-by-row pass below runs after every bulk insert,
        ' whatever the result.
        CreaEseguiSpImport(Ssql)

        CnS.Open(StringaSynchro)
        ' The same idsedelocale filters are rebuilt here without NOT EXISTS, so rows already
        ' present are read again and refreshed.
        Ssql = "select * from NoteDiDebito"
        'visto che è una tabella che conteneva i dati a livello di sede
        If Id_SedeGlobale = 1.0# Then
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
        End If
        If F_Coordinamento(Id_SedeGlobale) And (Not Id_SedeGlobale = Id_sede) Then
            ' "and" is used only when the block above has already opened the WHERE clause.
            ' Example: for Id_SedeGlobale 4 the query gets " where idsedelocale > 1 and not
            ' idsedelocale = 4".
            Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If
        ' A keyset cursor is needed so that RecordCount is valid after MoveLast for the step size.
        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Progress setup is skipped when there are no rows, which avoids a division by zero.
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "NoteDiDebito"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            passo = (ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount)
            I = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = I
        End If
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " NoteDiDebito"
            Ssql = Ssql & vbCrLf & " where "
            ' Each source row is matched in the target by ComodoAutoNumberSede, the same key used
            ' in the bulk NOT EXISTS.
            Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' A new record is added only when no target row has this ComodoAutoNumberSede;
            ' otherwise the existing one is overwritten.
            If rrcd1.EOF Then rrcd1.AddNew()
            rrcd1.Fields("IDNota").Value = rrcd0.Fields("IDNota").Value
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("IDContoCp").Value = rrcd0.Fields("IDContoCp").Value
            rrcd1.Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
            rrcd1.Fields("NumeroTransazione").Value = rrcd0.Fields("NumeroTransazione").Value
            rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
            rrcd1.Fields("DataNotaDebito").Value = rrcd0.Fields("DataNotaDebito").Value
            rrcd1.Fields("QuotaForfait").Value = rrcd0.Fields("QuotaForfait").Value
            rrcd1.Fields("EuroImponibile").Value = rrcd0.Fields("EuroImponibile").Value
            rrcd1.Fields("EuroDepositi").Value = rrcd0.Fields("EuroDepositi").Value
            rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
            rrcd1.Fields("Seleziona").Value = rrcd0.Fields("Seleziona").Value
            ' The match key is written too, so later runs find this row rather than adding
            ' another.
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
            rrcd1.Fields("IdNumeroTransazioneRegistrato").Value = rrcd0.Fields("IdNumeroTransazioneRegistrato").Value
            rrcd1.Fields("IdSedeRegistrato").Value = rrcd0.Fields("IdSedeRegistrato").Value
            rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd1.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            rrcd1.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
            rrcd1.Fields("IdProgettoAdmin").Value = rrcd0.Fields("IdProgettoAdmin").Value
            rrcd1.Update()
            ' If Update left pending edits, they are dropped so that Close and the next Open on
            ' rrcd1 can go ahead.
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()

            ' This is the same wrap guard as in the header import, keeping Value within Maximum
            ' when floating-point steps add up past it.
            If I + passo > ImportaParziale.ProgressBar1.Maximum Then
                I = 0
            End If
            I = I + passo
            ImportaParziale.ProgressBar1.Value = I
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
        ' Because of Resume Next, this also runs after errors inside the loop.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Note Debito - Forfait")

        Exit Sub
ERR_NoteDiDebito:
        MsgBox(Err.Description)
        ' Continues with the statement after the one that failed. A failure partway through a row
        ' can therefore show further messages for that row's later statements.
        Resume Next
    End Sub
End Module
