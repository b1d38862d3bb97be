' Copies note headers (NotaIntestazione) and detail lines (NotaDettaglio) whose idnota is above a
' fixed limit from one database into another. Each routine first runs a single INSERT ... SELECT
' through CreaEseguiSpImport. When errorImp is True afterwards, it falls back to copying row by
' row over ADO recordsets. Both routines share module-level state: the sSql buffer, rrcd0 for
' source rows read through CnS, rrcd1 for target rows written through cn, and the ImportaParziale
' progress form. On success each routine logs its step through AggiornaSynchro; on error it shows
' the message and calls ChiudiRecordsetImportHq1.
Imports VB = Microsoft.VisualBasic

Partial Module ImportaInHq1

    ''' <summary>
    ''' Copies detail lines from DbSource to DbOut, either in bulk or, if that fails, line by line,
    ''' matching target rows by their position within the note.
    ''' </summary>
    Public Sub Import_NotaDettaglio(ByRef DbOut As String, ByRef DbSource As String)
        ' Rit is the progress-bar step per source row and PlusRit the running value; both stay 0
        ' when the fallback finds no rows.
        Dim Rit As Double
        Dim PlusRit As Double
        ' NotaPrec holds the IdNota of the previous source row and Riga counts how many lines of
        ' that note have already been written.
        Dim NotaPrec As Double
        Dim Riga As Integer
        On Error GoTo errori
        ' sSql is module-level, so it is reset here before the statement is built.
        Err.Clear()
        sSql = ""
        ' Doubling any ] inside the database name keeps it a single bracketed identifier, so the
        ' name cannot close the bracket early.
        sSql = sSql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[NotaDettaglio] ("
        sSql = sSql & vbCrLf & "IdNota"
        sSql = sSql & vbCrLf & " ,PrezzoUnitario"
        sSql = sSql & vbCrLf & " ,AliquotaIva"
        sSql = sSql & vbCrLf & " ,TraIva"
        sSql = sSql & vbCrLf & " ,idProgetto"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,IdConto"
        sSql = sSql & vbCrLf & " ,QuotaDeduzione"
        sSql = sSql & vbCrLf & " ,TassoCambio"
        sSql = sSql & vbCrLf & " ,IdNotaDettaglio"

        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdNota"
        sSql = sSql & vbCrLf & " ,PrezzoUnitario"
        sSql = sSql & vbCrLf & " ,AliquotaIva"
        sSql = sSql & vbCrLf & " ,TraIva"
        sSql = sSql & vbCrLf & " ,idProgetto"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,IdConto"
        sSql = sSql & vbCrLf & " ,QuotaDeduzione"
        sSql = sSql & vbCrLf & " ,TassoCambio"
        sSql = sSql & vbCrLf & " ,IdNotaDettaglio"

        sSql = sSql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[NotaDettaglio]"
        sSql = sSql & vbCrLf & " where "
        ' The limit is appended as its decimal text, so the filter compares idnota with the
        ' literal number in SQL.
        sSql = sSql & vbCrLf & " idnota  > " & 19999999999
        sSql = sSql & vbCrLf & " and "
        ' The unqualified IdNota inside the subquery resolves to the target table. So a note is
        ' inserted only when the target has no detail line for it at all; a note that already has
        ' some lines gets none of the missing ones.
        sSql = sSql & vbCrLf & " NOT Exists ( select IdNota  "
        sSql = sSql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[NotaDettaglio]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdNota = [" & Replace(DbSource, "]", "]]") & "].[dbo].[NotaDettaglio].IdNota"
        sSql = sSql & vbCrLf & ")"


        ' The statement is passed as text to CreaEseguiSpImport; the fallback below runs only when
        ' errorImp is True after this call.
        CreaEseguiSpImport(sSql)

        ' The fallback reads through CnS, opened here with StringaSynchro, and writes through cn,
        ' unlike the bulk insert, which names both databases.
        If errorImp = True Then
            CnS.Open(StringaSynchro)
            sSql = "select * from NotaDettaglio"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idnota  > " & 19999999999
            ' Sorting by IdNota keeps all lines of a note together, which the Riga counter needs,
            ' and idAutonumber fixes their order within the note.
            sSql = sSql & vbCrLf & " order by IdNota, idAutonumber"
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' With no source rows, the progress step is never computed, so there is no division by
            ' a zero RecordCount and the loop body is skipped.
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "NotaDettaglio"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' The cursor moves to the end before RecordCount is read and then back to the
                ' start. Example: with a bar Maximum of 100 and 40 rows, Rit is 2.5 and the bar
                ' reaches 100 on the last row.
                rrcd0.MoveLast()
                Rit = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                PlusRit = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = PlusRit
            End If
            Do While Not rrcd0.EOF
                ' Because rows arrive grouped by IdNota, a change of IdNota marks the first line
                ' of a new note and restarts the position count.
                If rrcd0.Fields("IDNota").Value <> NotaPrec Then Riga = 0
                NotaPrec = rrcd0.Fields("IDNota").Value
                sSql = "select * from "
                sSql = sSql & vbCrLf & " NotaDettaglio"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " IdNota = " & rrcd0.Fields("IDNota").Value
                sSql = sSql & vbCrLf & " order by idAutonumber"
                ' Each pass reopens rrcd1 on the target rows of the current note in the same
                ' idAutonumber order, so positions line up with the source order.
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' IdNotaDettaglio is 0 on every line, so the n-th detail line of a note updates the
                ' n-th row the target holds for that note. A new row is added when there is none.
                For k As Integer = 1 To Riga
                    If Not rrcd1.EOF Then rrcd1.MoveNext()
                Next
                ' Example: a note with three source lines and two target rows. The first two lines
                ' skip 0 and 1 rows and overwrite target rows one and two. The third skips 2 rows,
                ' reaches EOF and is added as a new row.
                Riga = Riga + 1
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                ' Existing target rows are overwritten field by field, so this path updates lines
                ' as well as inserting them.
                rrcd1.Fields("IDNota").Value = rrcd0.Fields("IDNota").Value

                rrcd1.Fields("PrezzoUnitario").Value = rrcd0.Fields("PrezzoUnitario").Value
                rrcd1.Fields("AliquotaIva").Value = rrcd0.Fields("AliquotaIva").Value
                rrcd1.Fields("TraIva").Value = rrcd0.Fields("TraIva").Value
                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("QuotaDeduzione").Value = rrcd0.Fields("QuotaDeduzione").Value
                rrcd1.Fields("TassoCambio").Value = rrcd0.Fields("TassoCambio").Value
                rrcd1.Fields("IdNotaDettaglio").Value = rrcd0.Fields("IdNotaDettaglio").Value

                ' Update writes the row, either the new or the changed one, and the recordset is
                ' closed so it can be reopened for the next source row.
                rrcd1.Update()
                rrcd1.Close()
                ' Restarting at 0 keeps Value from exceeding Maximum, which the progress bar would
                ' reject with an error.
                If PlusRit + Rit > ImportaParziale.ProgressBar1.Maximum Then
                    PlusRit = 0
                End If
                PlusRit = PlusRit + Rit
                ImportaParziale.ProgressBar1.Value = PlusRit
                rrcd0.MoveNext()
            Loop
            ' Both the source recordset and the CnS connection are closed here, so the next
            ' routine can open them again.
            rrcd0.Close()
            CnS.Close()
        End If
        ' This is logged whether or not the fallback ran. An error leaves it unlogged.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Note Debito - dettagli", "")
        Exit Sub
errori:


        ' An error shows a message, closes what is open and stops the import, so the
        ' synchronization is not logged.
        MsgBox(Err.Description)
        ' ChiudiRecordsetImportHq1 is left to close whichever recordsets or connections were open
        ' when the error occurred.
        ChiudiRecordsetImportHq1()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Copies note headers from DbSource to DbOut, one row per IdNota, with the same
    ''' bulk-then-fallback scheme as the detail import but without position matching.
    ''' </summary>
    Public Sub Import_NotaIntestazione(ByRef DbOut As String, ByRef DbSource As String)
        ' Rit and PlusRit drive the progress bar as in the detail import.
        Dim Rit As Double
        Dim PlusRit As Double
        On Error GoTo errori
        Err.Clear()
        sSql = ""
        ' As for the details, each database name is bracketed with any ] doubled.
        sSql = sSql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[NotaIntestazione] ("
        sSql = sSql & vbCrLf & "IdNota"
        sSql = sSql & vbCrLf & " ,IdContatto"
        sSql = sSql & vbCrLf & " ,NomeSocietà"
        sSql = sSql & vbCrLf & " ,Indirizzo"
        sSql = sSql & vbCrLf & " ,Città"
        sSql = sSql & vbCrLf & " ,StatoOProvincia"
        sSql = sSql & vbCrLf & " ,CAP"
        sSql = sSql & vbCrLf & " ,IdStato"
        sSql = sSql & vbCrLf & " ,NomeSocietàSpedizione"
        sSql = sSql & vbCrLf & " ,IndirizzoSpedizione"
        sSql = sSql & vbCrLf & " ,CittàSpedizione"
        sSql = sSql & vbCrLf & " ,StatoOProvinciaSpedizione"
        sSql = sSql & vbCrLf & " ,CAPSpedizione"
        sSql = sSql & vbCrLf & " ,IdStatoSpedizione"
        sSql = sSql & vbCrLf & " ,NomeSocietàAmministrazione"
        sSql = sSql & vbCrLf & " ,IndirizzoAmministrazione"
        sSql = sSql & vbCrLf & " ,CittàAmministrazione"
        sSql = sSql & vbCrLf & " ,StatoOProvinciaAmministrazione"
        sSql = sSql & vbCrLf & " ,CAPAmministrazione"
        sSql = sSql & vbCrLf & " ,IdStatoAmministrazione"
        sSql = sSql & vbCrLf & " ,Ref_Nr"
        sSql = sSql & vbCrLf & " ,NumeroTransazione"
        sSql = sSql & vbCrLf & " ,DataTransazione"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,ImportoNota"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,idprogettorendiconto"
        sSql = sSql & vbCrLf & " ,idgruppo"
        sSql = sSql & vbCrLf & " ,SezIva"
        sSql = sSql & vbCrLf & " ,TipoIva"
        sSql = sSql & vbCrLf & " ,NumeroNota"
        sSql = sSql & vbCrLf & " ,DataNota"
        sSql = sSql & vbCrLf & " ,TraIva"
        sSql = sSql & vbCrLf & " ,TassoCambio"
        sSql = sSql & vbCrLf & " ,IDPagamento"
        sSql = sSql & vbCrLf & " ,IdSedeCompetenza"
        sSql = sSql & vbCrLf & " ,IdBanca"
        sSql = sSql & vbCrLf & " ,IdAttivita"
        sSql = sSql & vbCrLf & " ,IdOrdine"

        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdNota"
        sSql = sSql & vbCrLf & " ,IdContatto"
        sSql = sSql & vbCrLf & " ,NomeSocietà"
        sSql = sSql & vbCrLf & " ,Indirizzo"
        sSql = sSql & vbCrLf & " ,Città"
        sSql = sSql & vbCrLf & " ,StatoOProvincia"
        sSql = sSql & vbCrLf & " ,CAP"
        sSql = sSql & vbCrLf & " ,IdStato"
        sSql = sSql & vbCrLf & " ,NomeSocietàSpedizione"
        sSql = sSql & vbCrLf & " ,IndirizzoSpedizione"
        sSql = sSql & vbCrLf & " ,CittàSpedizione"
        sSql = sSql & vbCrLf & " ,StatoOProvinciaSpedizione"
        sSql = sSql & vbCrLf & " ,CAPSpedizione"
        sSql = sSql & vbCrLf & " ,IdStatoSpedizione"
        sSql = sSql & vbCrLf & " ,NomeSocietàAmministrazione"
        sSql = sSql & vbCrLf & " ,IndirizzoAmministrazione"
        sSql = sSql & vbCrLf & " ,CittàAmministrazione"
        sSql = sSql & vbCrLf & " ,StatoOProvinciaAmministrazione"
        sSql = sSql & vbCrLf & " ,CAPAmministrazione"
        sSql = sSql & vbCrLf & " ,IdStatoAmministrazione"
        sSql = sSql & vbCrLf & " ,Ref_Nr"
        sSql = sSql & vbCrLf & " ,NumeroTransazione"
        sSql = sSql & vbCrLf & " ,DataTransazione"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,ImportoNota"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,idprogettorendiconto"
        sSql = sSql & vbCrLf & " ,idgruppo"
        sSql = sSql & vbCrLf & " ,SezIva"
        sSql = sSql & vbCrLf & " ,TipoIva"
        sSql = sSql & vbCrLf & " ,NumeroNota"
        sSql = sSql & vbCrLf & " ,DataNota"
        sSql = sSql & vbCrLf & " ,TraIva"
        sSql = sSql & vbCrLf & " ,TassoCambio"
        sSql = sSql & vbCrLf & " ,IDPagamento"
        sSql = sSql & vbCrLf & " ,IdSedeCompetenza"
        sSql = sSql & vbCrLf & " ,IdBanca"
        sSql = sSql & vbCrLf & " ,IdAttivita"
        sSql = sSql & vbCrLf & " ,IdOrdine"

        sSql = sSql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[NotaIntestazione]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " idnota  > " & 19999999999
        sSql = sSql & vbCrLf & " and "
        ' A header is inserted only if DbOut has no header with the same IdNota; headers already
        ' there are left unchanged by the bulk step.
        sSql = sSql & vbCrLf & " NOT Exists ( select IdNota  "
        sSql = sSql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[NotaIntestazione]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdNota = [" & Replace(DbSource, "]", "]]") & "].[dbo].[NotaIntestazione].IdNota"
        sSql = sSql & vbCrLf & ")"


        ' errorImp, checked next, decides whether the row-by-row copy runs.
        CreaEseguiSpImport(sSql)


        If errorImp = True Then
            CnS.Open(StringaSynchro)
            ' No ORDER BY is needed here, since each header is handled on its own and nothing
            ' depends on the order of the rows.
            sSql = "select * from NotaIntestazione"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idnota  > " & 19999999999
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "NotaIntestazione"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' Moving to the last row before reading RecordCount, then back to the first, gives
                ' the per-row step Rit = Maximum / RecordCount.
                rrcd0.MoveLast()
                Rit = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                PlusRit = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = PlusRit
            End If
            Do While Not rrcd0.EOF

                sSql = "select * from "
                sSql = sSql & vbCrLf & " NotaIntestazione"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " IdNota = " & rrcd0.Fields("IDNota").Value
                ' At most the first target row with this IdNota is used, since no navigation
                ' follows; any further rows with the same IdNota are left as they are.
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' When the target has no header for this IdNota, a new row is added; otherwise the
                ' existing one is overwritten, so the fallback also updates headers the bulk step
                ' skipped.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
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
                rrcd1.Fields("ref_nr").Value = rrcd0.Fields("ref_nr").Value
                rrcd1.Fields("numerotransazione").Value = rrcd0.Fields("numerotransazione").Value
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
                rrcd1.Fields("IDPagamento").Value = rrcd0.Fields("IDPagamento").Value
                rrcd1.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                rrcd1.Fields("IdBanca").Value = rrcd0.Fields("IdBanca").Value
                rrcd1.Fields("IdAttivita").Value = rrcd0.Fields("IdAttivita").Value
                rrcd1.Fields("IdOrdine").Value = rrcd0.Fields("IdOrdine").Value

                ' The row is saved and rrcd1 closed before the next header reopens it.
                rrcd1.Update()
                rrcd1.Close()
                ' The bar is wrapped back to 0 rather than set above Maximum.
                If PlusRit + Rit > ImportaParziale.ProgressBar1.Maximum Then
                    PlusRit = 0
                End If
                PlusRit = PlusRit + Rit
                ImportaParziale.ProgressBar1.Value = PlusRit
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        ' The log entry is written after either path, naming the target database in its text.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Note Debito - Intestazioni", "")
        Exit Sub
errori:


        ' An error stops the import after closing what is open, so the log call does not run.
        MsgBox(Err.Description)
        ' The same cleanup routine as the detail import closes any recordsets left open.
        ChiudiRecordsetImportHq1()
        Exit Sub
    End Sub

End Module
