Partial Module ImportaInHq1
    'comodo1


    ''' <summary>
    ''' Copies partitadoppiaExtra rows from DbSource into DbOut when DbOut has no row with the same
    ''' NumeroTransazione, idsede and idprogettorendiconto, so a repeated run skips rows already
    ''' imported. If errorImp is True after the bulk insert, rows are copied one by one instead. The
    ''' synchronisation log entry is written on both paths.
    ''' </summary>
    Public Sub Import_partitadoppiaExtra(ByRef DbOut As String, ByRef DbSource As String)
        'tabellen clp
        On Error Resume Next
        Dim cdsyn As ADODB.Connection
        cdsyn = cn_Synchro
        ' These updates change the source table itself, not only the copy. The row-by-row path
        ' copies IdPrevidenza and idpagamento as stored, so the defaults must be applied first.
        cdsyn.Execute("update [" & DbSource & "].[dbo].[partitadoppiaExtra] set idprevidenza =0 where idprevidenza is NULL")
        cdsyn.Execute("update [" & DbSource & "].[dbo].[partitadoppiaExtra] set idpagamento =1 where idpagamento is NULL")

        ' From here on every error shows its message and resumes after the failing statement, so
        ' the sync log below is still written.
        On Error GoTo errorimp
        Err.Clear()

        Dim ConteggioRecordCorrenteImport As Double
        Dim PassoBarraImport As Double

        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[partitadoppiaExtra] ("
        sSql = sSql & vbCrLf & " NumeroTransazioneTemp"
        sSql = sSql & vbCrLf & " ,NumeroTransazione"
        sSql = sSql & vbCrLf & " ,DataTransazione"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,IDContatto"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,ImportoDepositi"
        sSql = sSql & vbCrLf & " ,ImportoPrelievi"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,Ref_Nr"
        sSql = sSql & vbCrLf & " ,EuroDepositi"
        sSql = sSql & vbCrLf & " ,EuroPrelievi"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,DataReport"
        sSql = sSql & vbCrLf & " ,Spunta"
        sSql = sSql & vbCrLf & " ,Correzione"
        sSql = sSql & vbCrLf & " ,Definito"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,IdProgettoAdmin"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,idprogettorendiconto"
        sSql = sSql & vbCrLf & " ,idgruppo"
        sSql = sSql & vbCrLf & " ,SezIva"
        sSql = sSql & vbCrLf & " ,TipoIva"
        sSql = sSql & vbCrLf & " ,NumeroFattura"
        sSql = sSql & vbCrLf & " ,NumeroFatturaAcquisto"
        sSql = sSql & vbCrLf & " ,DataFattura"
        sSql = sSql & vbCrLf & " ,TraIva"
        sSql = sSql & vbCrLf & " ,Aliquota"
        sSql = sSql & vbCrLf & " ,QuotaDeduzione"
        sSql = sSql & vbCrLf & " ,IdSedeCompetenza"
        sSql = sSql & vbCrLf & " ,IdSedeAmm"
        sSql = sSql & vbCrLf & " ,idpagamento"
        sSql = sSql & vbCrLf & " ,IdPrevidenza"
        sSql = sSql & vbCrLf & " ,IdImpegnoDettaglio"
        sSql = sSql & vbCrLf & " ,Seleziona"
        sSql = sSql & vbCrLf & " ,Badge"
        sSql = sSql & vbCrLf & " ,IdOrigine"
        sSql = sSql & vbCrLf & " ,TassoCambio"
        sSql = sSql & vbCrLf & " ,DareRendiconto"
        sSql = sSql & vbCrLf & " ,AvereRendiconto"
        sSql = sSql & vbCrLf & " ,Dividi"
        sSql = sSql & vbCrLf & " ,IsoValuta"
        sSql = sSql & vbCrLf & " ,NrRes"
        sSql = sSql & vbCrLf & ", Quantita "
        sSql = sSql & vbCrLf & ", Prezzo"
        sSql = sSql & vbCrLf & "  ,IDMacroP  "
        sSql = sSql & vbCrLf & " , IDModuloP   "
        sSql = sSql & vbCrLf & " , IDAreaBilP   "
        sSql = sSql & vbCrLf & " , IDQuadroP   "
        sSql = sSql & vbCrLf & " , IDBilETSP"
        sSql = sSql & vbCrLf & " , IDEconP "
        sSql = sSql & vbCrLf & " , IDGruppiP   "

        sSql = sSql & vbCrLf & " )"


        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "NumeroTransazioneTemp"
        sSql = sSql & vbCrLf & " ,NumeroTransazione"
        sSql = sSql & vbCrLf & " ,DataTransazione"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,IDContatto"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,ImportoDepositi"
        sSql = sSql & vbCrLf & " ,ImportoPrelievi"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,Ref_Nr"
        sSql = sSql & vbCrLf & " ,EuroDepositi"
        sSql = sSql & vbCrLf & " ,EuroPrelievi"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,DataReport"
        sSql = sSql & vbCrLf & " ,Spunta"
        sSql = sSql & vbCrLf & " ,Correzione"
        sSql = sSql & vbCrLf & " ,Definito"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,IdProgettoAdmin"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,idprogettorendiconto"
        sSql = sSql & vbCrLf & " ,idgruppo"
        sSql = sSql & vbCrLf & " ,SezIva"
        sSql = sSql & vbCrLf & " ,TipoIva"
        sSql = sSql & vbCrLf & " ,NumeroFattura"
        sSql = sSql & vbCrLf & " ,NumeroFatturaAcquisto"
        sSql = sSql & vbCrLf & " ,DataFattura"
        sSql = sSql & vbCrLf & " ,TraIva"
        sSql = sSql & vbCrLf & " ,Aliquota"
        sSql = sSql & vbCrLf & " ,QuotaDeduzione"
        sSql = sSql & vbCrLf & " ,IdSedeCompetenza"
        sSql = sSql & vbCrLf & " ,IdSedeAmm"
        sSql = sSql & vbCrLf & " ,idpagamento"
        ' The bulk insert always writes IdPrevidenza as 0, whatever the source holds. The
        ' row-by-row path copies the source value. Columns match the INSERT list by position, so
        ' both lists must change together.
        sSql = sSql & vbCrLf & " ,0"
        sSql = sSql & vbCrLf & " ,IdImpegnoDettaglio"
        sSql = sSql & vbCrLf & " ,Seleziona"
        sSql = sSql & vbCrLf & " ,Badge"
        sSql = sSql & vbCrLf & " ,IdOrigine"
        sSql = sSql & vbCrLf & " ,TassoCambio"
        sSql = sSql & vbCrLf & " ,DareRendiconto"
        sSql = sSql & vbCrLf & " ,AvereRendiconto"
        sSql = sSql & vbCrLf & " ,Dividi"
        sSql = sSql & vbCrLf & " ,IsoValuta"
        sSql = sSql & vbCrLf & " ,NrRes"
        sSql = sSql & vbCrLf & ", Quantita "
        sSql = sSql & vbCrLf & ", Prezzo"
        sSql = sSql & vbCrLf & "  ,IDMacroP  "
        sSql = sSql & vbCrLf & " , IDModuloP   "
        sSql = sSql & vbCrLf & " , IDAreaBilP   "
        sSql = sSql & vbCrLf & " , IDQuadroP   "
        sSql = sSql & vbCrLf & " , IDBilETSP"
        sSql = sSql & vbCrLf & " , IDEconP "
        sSql = sSql & vbCrLf & " , IDGruppiP   "

        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[partitadoppiaExtra]"

        sSql = sSql & vbCrLf & " where "

        ' Each optional filter ends in "and" so the NOT EXISTS test always completes the WHERE
        ' clause. Both filters can apply together.
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If

        If Is_Coordinamento = True And Id_SedeGlobale <> Id_sede Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If

        ' The key triple here must match the lookup in the row-by-row loop, or the two paths would
        ' disagree about what is already imported.
        sSql = sSql & vbCrLf & " NOT Exists ( select NumeroTransazione  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[partitadoppiaExtra]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NumeroTransazione = [" & DbSource & "].[dbo].[partitadoppiaExtra].NumeroTransazione"
        sSql = sSql & vbCrLf & " and idsede = [" & DbSource & "].[dbo].[partitadoppiaExtra].idsede"
        sSql = sSql & vbCrLf & " and idprogettorendiconto = [" & DbSource & "].[dbo].[partitadoppiaExtra].idprogettorendiconto"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)
        If errorImp = True Then
            ' controllo
            CnS.Open(StringaSynchro)
            Dim vNumeroTransazione As Double
            Dim vidsede As Double
            Dim videntificaison As Double
            'Apro

            vNumeroTransazione = 0
            vidsede = 0
            videntificaison = 0
            ' Sorting by the key triple keeps duplicate source rows next to each other. The check
            ' against the previous row's key below depends on that order.
            sSql = "select * from partitadoppiaExtra"
            sSql = sSql & vbCrLf & " where 1 = 1 "
            If Id_SedeGlobale = 1 Then
                sSql = sSql & vbCrLf & " and idsedelocale > 1 "
            End If
            If Is_Coordinamento = True And Id_SedeGlobale <> Id_sede Then
                sSql = sSql & vbCrLf & " and idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If
            sSql = sSql & vbCrLf & " order by "
            sSql = sSql & vbCrLf & " idsede, numerotransazione, IdProgettoRendiconto"

            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "partitadoppiaExtra"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' Moving to the last row before reading RecordCount gives the full count on this
                ' keyset cursor. MoveFirst then restarts the scan.
                rrcd0.MoveLast()
                ' EOF was False, so RecordCount is at least 1 and the division is defined. With
                ' Maximum 100 and 400 rows, each row advances the bar by 0.25.
                PassoBarraImport = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                ConteggioRecordCorrenteImport = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = CInt(ConteggioRecordCorrenteImport)
            End If
            ' With an empty source the loop never runs and the progress bar stays hidden.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False


                sSql = "select * from "
                sSql = sSql & vbCrLf & " partitadoppiaExtra"
                sSql = sSql & vbCrLf & " where "

                sSql = sSql & vbCrLf & " NumeroTransazione =" & rrcd0.Fields("numerotransazione").Value
                sSql = sSql & vbCrLf & " and idsede =" & rrcd0.Fields("idsede").Value
                sSql = sSql & vbCrLf & " and IdProgettoRendiconto =" & rrcd0.Fields("idprogettorendiconto").Value

                ' rrcd1 holds only the target rows with this key. It stays open so AddNew can
                ' append the new row through it.
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                ' A row is added when the target has no row with its key. It is also added when
                ' its key equals the previous row's key, which was just written. Duplicate source
                ' rows are therefore copied together once the first of the group is imported. If
                ' the first already existed, the whole group is skipped.
                If rrcd1.EOF = True Or (vNumeroTransazione = rrcd0.Fields("numerotransazione").Value And vidsede = rrcd0.Fields("idsede").Value And videntificaison = rrcd0.Fields("idprogettorendiconto").Value) Then
                    vNumeroTransazione = rrcd0.Fields("numerotransazione").Value
                    vidsede = rrcd0.Fields("idsede").Value
                    videntificaison = rrcd0.Fields("idprogettorendiconto").Value
                    rrcd1.AddNew()
                    rrcd1.Fields("NumeroTransazioneTemp").Value = rrcd0.Fields("NumeroTransazioneTemp").Value
                    rrcd1.Fields("numerotransazione").Value = rrcd0.Fields("numerotransazione").Value
                    rrcd1.Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
                    rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                    rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                    rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                    rrcd1.Fields("importodepositi").Value = rrcd0.Fields("importodepositi").Value
                    rrcd1.Fields("importoprelievi").Value = rrcd0.Fields("importoprelievi").Value
                    rrcd1.Fields("Description").Value = rrcd0.Fields("Description").Value
                    rrcd1.Fields("ref_nr").Value = rrcd0.Fields("ref_nr").Value
                    rrcd1.Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
                    rrcd1.Fields("europrelievi").Value = rrcd0.Fields("europrelievi").Value
                    rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                    rrcd1.Fields("datareport").Value = rrcd0.Fields("datareport").Value
                    rrcd1.Fields("Spunta").Value = rrcd0.Fields("Spunta").Value
                    rrcd1.Fields("Correzione").Value = rrcd0.Fields("Correzione").Value
                    rrcd1.Fields("Definito").Value = rrcd0.Fields("Definito").Value
                    rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                    rrcd1.Fields("IdProgettoAdmin").Value = rrcd0.Fields("IdProgettoAdmin").Value
                    rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                    rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                    rrcd1.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

                    rrcd1.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                    rrcd1.Fields("SezIva").Value = rrcd0.Fields("SezIva").Value
                    rrcd1.Fields("tipoiva").Value = rrcd0.Fields("tipoiva").Value
                    rrcd1.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFattura").Value
                    rrcd1.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("NumerofatturaAcquisto").Value
                    rrcd1.Fields("DataFattura").Value = rrcd0.Fields("DataFattura").Value
                    rrcd1.Fields("TraIva").Value = rrcd0.Fields("TraIva").Value
                    rrcd1.Fields("Aliquota").Value = rrcd0.Fields("Aliquota").Value
                    rrcd1.Fields("QuotaDeduzione").Value = rrcd0.Fields("QuotaDeduzione").Value
                    rrcd1.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                    rrcd1.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                    rrcd1.Fields("IDPagamento").Value = rrcd0.Fields("IDPagamento").Value
                    rrcd1.Fields("IdPrevidenza").Value = rrcd0.Fields("IdPrevidenza").Value
                    rrcd1.Fields("IdImpegnoDettaglio").Value = rrcd0.Fields("IdImpegnoDettaglio").Value
                    rrcd1.Fields("Seleziona").Value = rrcd0.Fields("Seleziona").Value
                    rrcd1.Fields("Badge").Value = rrcd0.Fields("Badge").Value
                    rrcd1.Fields("idorigine").Value = rrcd0.Fields("idorigine").Value
                    rrcd1.Fields("TassoCambio").Value = rrcd0.Fields("TassoCambio").Value
                    rrcd1.Fields("Darerendiconto").Value = rrcd0.Fields("Darerendiconto").Value
                    rrcd1.Fields("AvereRendiconto").Value = rrcd0.Fields("AvereRendiconto").Value
                    rrcd1.Fields("Dividi").Value = rrcd0.Fields("Dividi").Value
                    rrcd1.Fields("IsoValuta").Value = rrcd0.Fields("IsoValuta").Value
                    ' These columns are set only when the source holds a value. Otherwise the new
                    ' row keeps the target's own value for them.
                    If Not IsDBNull(rrcd0.Fields("NrRes").Value) Then
                        rrcd1.Fields("NrRes").Value = rrcd0.Fields("NrRes").Value
                    End If

                    If Not IsDBNull(rrcd0.Fields("Quantita").Value) Then
                        rrcd1.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
                    End If

                    If Not IsDBNull(rrcd0.Fields("Prezzo").Value) Then
                        rrcd1.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
                    End If

                    If Not IsDBNull(rrcd0.Fields("IDMacroP").Value) Then
                        rrcd1.Fields("IDMacroP").Value = rrcd0.Fields("IDMacroP").Value
                    End If

                    If Not IsDBNull(rrcd0.Fields("IDModuloP").Value) Then
                        rrcd1.Fields("IDModuloP").Value = rrcd0.Fields("IDModuloP").Value
                    End If

                    If Not IsDBNull(rrcd0.Fields("IDAreaBilP").Value) Then
                        rrcd1.Fields("IDAreaBilP").Value = rrcd0.Fields("IDAreaBilP").Value
                    End If

                    If Not IsDBNull(rrcd0.Fields("IDQuadroP").Value) Then
                        rrcd1.Fields("IDQuadroP").Value = rrcd0.Fields("IDQuadroP").Value
                    End If

                    If Not IsDBNull(rrcd0.Fields("IDGruppiP").Value) Then
                        rrcd1.Fields("IDGruppiP").Value = rrcd0.Fields("IDGruppiP").Value
                    End If

                    If Not IsDBNull(rrcd0.Fields("IDBilETSP").Value) Then
                        rrcd1.Fields("IDBilETSP").Value = rrcd0.Fields("IDBilETSP").Value
                    End If


                    If Not IsDBNull(rrcd0.Fields("IDEconP").Value) Then
                        rrcd1.Fields("IDEconP").Value = rrcd0.Fields("IDEconP").Value
                    End If

                    rrcd1.Update()
                    If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                End If

                rrcd1.Close()
                ' Wrapping back to 0 keeps Value from exceeding Maximum when the summed Double
                ' steps run past it.
                If ConteggioRecordCorrenteImport + PassoBarraImport > ImportaParziale.ProgressBar1.Maximum Then
                    ConteggioRecordCorrenteImport = 0
                End If
                ConteggioRecordCorrenteImport = ConteggioRecordCorrenteImport + PassoBarraImport
                ' CInt rounds the fractional position, so with a 0.25 step the bar moves only
                ' about every few rows.
                ImportaParziale.ProgressBar1.Value = CInt(ConteggioRecordCorrenteImport)
                rrcd0.MoveNext()
            Loop
            ' rrcd0 and rrcd1 are module-wide recordsets, so they must be closed before any other
            ' import reuses them.
            rrcd0.Close()                        'FINE PRIMO CICLO x partitadoppiaExtra

            CnS.Close()

        End If
        ' This runs after either path, and also after a handled error, so a sync can be logged
        ' even when some rows failed.
        Call AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Contabilità - Rendiconti Extracontabili", "")
        ' Without this, execution would fall through into the error handler.
        Exit Sub
errorimp:
        MsgBox(Err.Description)
        ' Resume Next continues with the statement after the one that failed, so a failing row in
        ' the loop does not stop the remaining rows.
        Resume Next

    End Sub

End Module
