Imports ADODB
Partial Module ImportaInHq1
    ''' <summary>
    ''' Copies partitadoppiaExtra rows from DbSource into DbOut, first with one set-based INSERT
    ''' and, if that reports failure, row by row through ADO. The sync record is written at the end
    ''' in every case.
    ''' </summary>
    Public Sub Import_partitadoppiaExtra(ByRef DbOut As String, ByRef DbSource As String)
        ' Any error shows its message and resumes at the next statement, so a failing step does
        ' not stop the method and AggiornaSynchro still runs.
        On Error GoTo errorI

        Dim Sc As Double
        Dim VLNumeroTransazione, VLidsede, Vlprogrend As Double
        Dim Cf As Double

        Err.Clear()
        Ssql = ""
        ' Doubling "]" keeps a database name that contains a closing bracket inside its bracketed
        ' identifier.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[partitadoppiaExtra] ("
        Ssql = Ssql & vbCrLf & "NumeroTransazioneTemp"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDContatto"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,ImportoDepositi"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,EuroDepositi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,Spunta"
        Ssql = Ssql & vbCrLf & " ,Correzione"
        Ssql = Ssql & vbCrLf & " ,Definito"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,idgruppo"
        Ssql = Ssql & vbCrLf & " ,SezIva"
        Ssql = Ssql & vbCrLf & " ,TipoIva"
        Ssql = Ssql & vbCrLf & " ,NumeroFattura"
        Ssql = Ssql & vbCrLf & " ,NumeroFatturaAcquisto"
        Ssql = Ssql & vbCrLf & " ,DataFattura"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,Aliquota"
        Ssql = Ssql & vbCrLf & " ,QuotaDeduzione"
        Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " ,idpagamento"
        Ssql = Ssql & vbCrLf & " ,IdPrevidenza"
        Ssql = Ssql & vbCrLf & " ,IdImpegnoDettaglio"
        Ssql = Ssql & vbCrLf & " ,Seleziona"
        Ssql = Ssql & vbCrLf & " ,Badge"
        Ssql = Ssql & vbCrLf & " ,IdOrigine"
        Ssql = Ssql & vbCrLf & " ,TassoCambio"
        Ssql = Ssql & vbCrLf & " ,DareRendiconto"
        Ssql = Ssql & vbCrLf & " ,AvereRendiconto"
        Ssql = Ssql & vbCrLf & " ,Dividi"
        Ssql = Ssql & vbCrLf & " ,IsoValuta"
        Ssql = Ssql & vbCrLf & " , NrRes "
        Ssql = Ssql & vbCrLf & ", Quantita  "
        Ssql = Ssql & vbCrLf & ", Prezzo  "
        Ssql = Ssql & vbCrLf & " , IDMacroP  "
        Ssql = Ssql & vbCrLf & " , IDModuloP "
        Ssql = Ssql & vbCrLf & " , IDAreaBilP   "
        Ssql = Ssql & vbCrLf & " , IDQuadroP  "
        Ssql = Ssql & vbCrLf & " , IdBilETSP"
        Ssql = Ssql & vbCrLf & " , IdEconP  "
        Ssql = Ssql & vbCrLf & " , IDGruppiP  "
        Ssql = Ssql & vbCrLf & " , DValuta, AValuta, DContab, AContab "
        Ssql = Ssql & vbCrLf & " )"
        ' INSERT ... SELECT matches columns by position, so this list must stay in the same order
        ' and length as the column list above.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "NumeroTransazioneTemp"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDContatto"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,ImportoDepositi"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,EuroDepositi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,Spunta"
        Ssql = Ssql & vbCrLf & " ,Correzione"
        Ssql = Ssql & vbCrLf & " ,Definito"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,idgruppo"
        Ssql = Ssql & vbCrLf & " ,SezIva"
        Ssql = Ssql & vbCrLf & " ,TipoIva"
        Ssql = Ssql & vbCrLf & " ,NumeroFattura"
        Ssql = Ssql & vbCrLf & " ,NumeroFatturaAcquisto"
        Ssql = Ssql & vbCrLf & " ,DataFattura"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,Aliquota"
        Ssql = Ssql & vbCrLf & " ,QuotaDeduzione"
        Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " ,idpagamento"
        Ssql = Ssql & vbCrLf & " ,IdPrevidenza"
        Ssql = Ssql & vbCrLf & " ,IdImpegnoDettaglio"
        Ssql = Ssql & vbCrLf & " ,Seleziona"
        Ssql = Ssql & vbCrLf & " ,Badge"
        Ssql = Ssql & vbCrLf & " ,IdOrigine"
        Ssql = Ssql & vbCrLf & " ,TassoCambio"
        Ssql = Ssql & vbCrLf & " ,DareRendiconto"
        Ssql = Ssql & vbCrLf & " ,AvereRendiconto"
        Ssql = Ssql & vbCrLf & " ,Dividi"
        Ssql = Ssql & vbCrLf & " ,IsoValuta"
        Ssql = Ssql & vbCrLf & " , NrRes"
        Ssql = Ssql & vbCrLf & ", Quantita  "
        Ssql = Ssql & vbCrLf & ", Prezzo  "
        Ssql = Ssql & vbCrLf & " , IDMacroP  "
        Ssql = Ssql & vbCrLf & " , IDModuloP "
        Ssql = Ssql & vbCrLf & " , IDAreaBilP   "
        Ssql = Ssql & vbCrLf & " , IDQuadroP  "
        Ssql = Ssql & vbCrLf & " , IdBilETSP"
        Ssql = Ssql & vbCrLf & " , IdEconP  "
        Ssql = Ssql & vbCrLf & " , IDGruppiP  "
        Ssql = Ssql & vbCrLf & " , DValuta, AValuta, DContab, AContab "

        Ssql = Ssql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[partitadoppiaExtra]"
        Ssql = Ssql & vbCrLf & " where "
        ' Each optional filter ends with "and" so that the NOT EXISTS clause always completes the
        ' WHERE. If both filters apply, "idsedelocale > 1" appears twice, which is harmless.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If
        If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' A row counts as already present when the target has the same NumeroTransazione, idsede
        ' and idprogettorendiconto. The row-by-row path uses the same three-column key.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select NumeroTransazione  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[partitadoppiaExtra]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NumeroTransazione = [" & Replace(DbSource, "]", "]]") & "].[dbo].[partitadoppiaExtra].NumeroTransazione"
        Ssql = Ssql & vbCrLf & " and idsede = [" & Replace(DbSource, "]", "]]") & "].[dbo].[partitadoppiaExtra].idsede"
        Ssql = Ssql & vbCrLf & " and idprogettorendiconto = [" & Replace(DbSource, "]", "]]") & "].[dbo].[partitadoppiaExtra].idprogettorendiconto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)
        ' Fallback path. It reads from the StringaSynchro connection with the same idsedelocale
        ' filters used in the bulk insert.
        If errorImp = True Then
            CnS.Open(StringaSynchro, "", "", -1)

            VLNumeroTransazione = 0
            VLidsede = 0
            Vlprogrend = 0

            Ssql = "select * from partitadoppiaExtra"
            Ssql = Ssql & vbCrLf & " where 1 = 1 "
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " and idsedelocale > 1 "
            End If
            If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
                Ssql = Ssql & vbCrLf & " and idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If
            Ssql = Ssql & vbCrLf & " order by "
            ' Ordering by the key keeps rows that share a key next to each other, which the
            ' duplicate handling below depends on.
            Ssql = Ssql & vbCrLf & " idsede, numerotransazione, IdProgettoRendiconto"
            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)

            If Not rrcd0.EOF Then
                My.Forms.ImportaParziale.Comunica.Text = "partitadoppiaExtra"
                My.Forms.ImportaParziale.Refresh()
                My.Forms.ImportaParziale.ProgressBar1.Visible = True
                ' Moving to the last row first makes RecordCount reflect the whole set before the
                ' progress step is computed.
                rrcd0.MoveLast()
                ' This is the progress increment per row. For example, Maximum 100 with 400 rows
                ' gives 0.25 per row.
                Sc = My.Forms.ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Cf = 0
                rrcd0.MoveFirst()
                My.Forms.ImportaParziale.ProgressBar1.Value = Cf
            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " partitadoppiaExtra"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " NumeroTransazione =" & rrcd0("NumeroTransazione").Value
                Ssql = Ssql & vbCrLf & " and idsede =" & rrcd0("idsede").Value
                Ssql = Ssql & vbCrLf & " and IdProgettoRendiconto =" & rrcd0("idprogettorendiconto").Value
                ' This looks up the key in the target through cn. An empty result means the key is
                ' missing there.
                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
                ' The row is inserted when the key is missing from the target, or when it equals
                ' the key this loop inserted last. All consecutive source rows that share a key
                ' are therefore copied together. If the key already existed before this run, the
                ' remembered key is not updated, so every row with that key is skipped.
                If rrcd1.EOF Or (VLNumeroTransazione = rrcd0("NumeroTransazione").Value And VLidsede = rrcd0("idsede").Value And Vlprogrend = rrcd0("idprogettorendiconto").Value) Then
                    ' The key is remembered only after an insert, so it marks a key that this loop
                    ' itself added.
                    VLNumeroTransazione = rrcd0("NumeroTransazione").Value
                    VLidsede = rrcd0("idsede").Value
                    Vlprogrend = rrcd0("idprogettorendiconto").Value

                    rrcd1.AddNew()
                    rrcd1("NumeroTransazioneTemp").Value = rrcd0("NumeroTransazioneTemp").Value
                    rrcd1("NumeroTransazione").Value = rrcd0("NumeroTransazione").Value
                    rrcd1("dataTransazione").Value = rrcd0("dataTransazione").Value
                    rrcd1("idconto").Value = rrcd0("idconto").Value
                    rrcd1("idContatto").Value = rrcd0("idContatto").Value
                    rrcd1("IdValuta").Value = rrcd0("IdValuta").Value
                    rrcd1("ImportoDepositi").Value = rrcd0("ImportoDepositi").Value
                    rrcd1("ImportoPrelievi").Value = rrcd0("ImportoPrelievi").Value
                    rrcd1("Description").Value = rrcd0("Description").Value
                    rrcd1("Ref_Nr").Value = rrcd0("Ref_Nr").Value
                    rrcd1("EuroDepositi").Value = rrcd0("EuroDepositi").Value
                    rrcd1("EuroPrelievi").Value = rrcd0("EuroPrelievi").Value
                    rrcd1("idprogetto").Value = rrcd0("idprogetto").Value
                    rrcd1("DataReport").Value = rrcd0("DataReport").Value
                    rrcd1("Spunta").Value = rrcd0("Spunta").Value
                    rrcd1("Correzione").Value = rrcd0("Correzione").Value
                    rrcd1("Definito").Value = rrcd0("Definito").Value
                    rrcd1("idsede").Value = rrcd0("idsede").Value
                    rrcd1("IdProgettoAdmin").Value = rrcd0("IdProgettoAdmin").Value
                    rrcd1("ComodoAutoNumberSede").Value = rrcd0("ComodoAutoNumberSede").Value
                    rrcd1("idsedelocale").Value = rrcd0("idsedelocale").Value
                    rrcd1("idprogettorendiconto").Value = rrcd0("idprogettorendiconto").Value
                    rrcd1("IdGruppo").Value = rrcd0("IdGruppo").Value
                    rrcd1("SezIva").Value = rrcd0("SezIva").Value
                    rrcd1("tipoiva").Value = rrcd0("tipoiva").Value
                    rrcd1("NumeroFattura").Value = rrcd0("NumeroFattura").Value
                    rrcd1("NumeroFatturaAcquisto").Value = rrcd0("NumeroFatturaAcquisto").Value
                    rrcd1("DataFattura").Value = rrcd0("DataFattura").Value
                    rrcd1("TraIva").Value = rrcd0("TraIva").Value
                    rrcd1("Aliquota").Value = rrcd0("Aliquota").Value
                    rrcd1("QuotaDeduzione").Value = rrcd0("QuotaDeduzione").Value
                    rrcd1("IdSedeCompetenza").Value = rrcd0("IdSedeCompetenza").Value
                    rrcd1("IdSedeAmm").Value = rrcd0("IdSedeAmm").Value
                    rrcd1("IdPagamento").Value = rrcd0("IdPagamento").Value
                    rrcd1("IdPrevidenza").Value = rrcd0("IdPrevidenza").Value
                    rrcd1("IdImpegnoDettaglio").Value = rrcd0("IdImpegnoDettaglio").Value
                    rrcd1("Seleziona").Value = rrcd0("Seleziona").Value
                    rrcd1("Badge").Value = rrcd0("Badge").Value
                    rrcd1("idorigine").Value = rrcd0("idorigine").Value
                    ' These four columns are copied here as in the set-based insert.
                    rrcd1("DValuta").Value = rrcd0("DValuta").Value
                    rrcd1("AValuta").Value = rrcd0("AValuta").Value
                    rrcd1("DContab").Value = rrcd0("DContab").Value
                    rrcd1("AContab").Value = rrcd0("AContab").Value
                    rrcd1("TassoCambio").Value = rrcd0("TassoCambio").Value
                    rrcd1("DareRendiconto").Value = rrcd0("DareRendiconto").Value
                    rrcd1("AvereRendiconto").Value = rrcd0("AvereRendiconto").Value
                    rrcd1("Dividi").Value = rrcd0("Dividi").Value
                    rrcd1("IsoValuta").Value = rrcd0("IsoValuta").Value
                    ' Nullable columns are assigned only when the source holds a value. Otherwise
                    ' the target keeps whatever the new row gets by default.
                    If Not IsDBNull(rrcd0("NrRes").Value) Then
                        rrcd1("NrRes").Value = rrcd0("NrRes").Value
                    End If
                    If Not IsDBNull(rrcd0("Quantita").Value) Then
                        rrcd1("Quantita").Value = rrcd0("Quantita").Value
                    End If
                    If Not IsDBNull(rrcd0("Prezzo").Value) Then
                        rrcd1("Prezzo").Value = rrcd0("Prezzo").Value
                    End If
                    If Not IsDBNull(rrcd0("IDMacroP").Value) Then
                        rrcd1("IDMacroP").Value = rrcd0("IDMacroP").Value
                    End If
                    If Not IsDBNull(rrcd0("IDModuloP").Value) Then
                        rrcd1("IDModuloP").Value = rrcd0("IDModuloP").Value
                    End If
                    If Not IsDBNull(rrcd0("IDAreaBilP").Value) Then
                        rrcd1("IDAreaBilP").Value = rrcd0("IDAreaBilP").Value
                    End If
                    If Not IsDBNull(rrcd0("IDQuadroP").Value) Then
                        rrcd1("IDQuadroP").Value = rrcd0("IDQuadroP").Value
                    End If
                    If Not IsDBNull(rrcd0("IDGruppiP").Value) Then
                        rrcd1("IDGruppiP").Value = rrcd0("IDGruppiP").Value
                    End If
                    If Not IsDBNull(rrcd0("IdBilETSP").Value) Then
                        rrcd1("IdBilETSP").Value = rrcd0("IdBilETSP").Value
                    End If

                    If Not IsDBNull(rrcd0("IdEconP").Value) Then
                        rrcd1("IdEconP").Value = rrcd0("IdEconP").Value
                    End If
                    rrcd1.Update()
                    If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()

                End If
                rrcd1.Close()

                ' When the next step would pass Maximum, the bar restarts from zero so that Value
                ' never exceeds its range.
                If Cf + Sc > My.Forms.ImportaParziale.ProgressBar1.Maximum Then
                    Cf = 0
                End If
                Cf = Cf + Sc
                My.Forms.ImportaParziale.ProgressBar1.Value = Cf

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If

        ' This records the synchronisation for IdSource whether the data came from the bulk insert
        ' or the row-by-row copy, and even after an error.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Contabilità - Rendiconti Extracontabili", "")
        Exit Sub
errorI:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
