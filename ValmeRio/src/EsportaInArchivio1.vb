' Copies accounting data from the working database into the archive database named by
' NomeArchivio, then drives the rest of the archiving run. EsportaArchivio is the entry point: it
' checks DataArchivia, reconnects cn_Synchro and calls EsportaInArchivioPD, and it runs the other
' export steps and EliminaArchiviato only while ErrArchivia stays False. EsportaInArchivioPD
' builds INSERT ... SELECT statements month by month and sede by sede, then for the related
' tables, and passes each one to F_EseguiSpExportArc. That function wraps the text between the
' module strings s1 and s2 in a stored procedure on cn_Synchro, runs it with retries and drops it
' again. ErrArchivia is the shared flag through which the steps shown here report failure.
Imports ADODB

Partial Module EsportaInArchivio1
    ''' <summary>
    ''' End date of the month currently being exported; it starts at 31 January of AnnoIn and moves
    ''' forward one month per loop pass.
    ''' </summary>
    Dim DataAr As Date
    ''' <summary>
    ''' Upper bound of the sede loop: the largest IdSedeCompetenza found in partitadoppia, or 1 when
    ''' none is found. Every id from 1 to this value is tried, even one with no rows.
    ''' </summary>
    Dim c_sedeExp As Double
    ''' <summary>
    ''' Earliest transaction year in partitadoppia, or 2000 when none is found; the monthly export
    ''' starts in January of this year.
    ''' </summary>
    Dim AnnoIn As Short
    ''' <summary>
    ''' Text placed before the command inside the generated procedure body (s2 goes after it).
    ''' F_EseguiSpExportArc clears both on exit, and every caller here sets both to empty first.
    ''' </summary>
    Dim s1 As String
    Dim s2 As String
    ''' <summary>
    ''' Returns True when the generated procedure ran, including when a retry succeeds. Comando must
    ''' be a complete T-SQL batch body, because it becomes the content of a CREATE PROCEDURE.
    ''' </summary>
    Private Function F_EseguiSpExportArc(ByRef Comando As String) As Boolean
        Dim k As Short
        Dim sSQL As String
        Dim i As Integer

        k = 0
        F_EseguiSpExportArc = False

        ' Drops any procedure left over from an earlier run; the error raised when none exists is
        ' ignored.
        On Error Resume Next
        ' The procedure name carries NomePc, so each value of NomePc gets its own procedure and
        ' one does not overwrite another.
        sSQL = vbCrLf & " DROP PROCEDURE [Sp_ExpTabella" & NomePc & "]" & vbCrLf
        cn_Synchro.Execute(sSQL)
        On Error GoTo Err_F_EseguiSpExportArc

        ' The body is s1, then Comando, then s2. As a result, the callers' SET IDENTITY_INSERT ON,
        ' the INSERT and the OFF all run together as one batch on the server.
        sSQL = vbCrLf
        sSQL = sSQL & "CREATE PROCEDURE [Sp_ExpTabella" & NomePc & "]" & vbCrLf
        sSQL = sSQL & "AS " & vbCrLf
        sSQL = sSQL & "BEGIN " & vbCrLf
        sSQL = sSQL & s1 & vbCrLf
        sSQL = sSQL & Comando & vbCrLf
        sSQL = sSQL & s2 & vbCrLf
        sSQL = sSQL & "End " & vbCrLf

        ' An error while creating the procedure also goes to the handler below, and its retry
        ' resumes at the execute step, not here.
        cn_Synchro.Execute(sSQL)

        On Error GoTo sspexecute
sspexecute:
        On Error GoTo Err_F_EseguiSpExportArc
        ' Running the procedure performs the actual copy; after a failure, control comes back here
        ' until the retry limit is reached.
        cn_Synchro.Execute("[Sp_ExpTabella" & NomePc & "]")


        F_EseguiSpExportArc = True


uscita_F_EseguiSpExportArc:

        ' Cleanup runs both on success and after the final failure. The procedure is dropped with
        ' errors ignored, and s1 and s2 are cleared so the next call starts empty.
        On Error Resume Next
        sSQL = vbCrLf & " DROP PROCEDURE [Sp_ExpTabella" & NomePc & "]" & vbCrLf
        cn_Synchro.Execute(sSQL)
        s1 = ""
        s2 = ""
        Exit Function
' Each failure shows the error, saves the command through SalvaInTxtComando and is counted. With k
' starting at 0, failures 1 and 2 retry the execute and the third gives up, so the procedure runs
' at most three times and the user may see three message boxes.
Err_F_EseguiSpExportArc:
        i = Err.Number
        MsgBox(Err.Number & " " & Err.Description)
        F_EseguiSpExportArc = False
        k = k + 1
        SalvaInTxtComando(Comando)
        If (k < 3) Then Resume sspexecute
        Resume uscita_F_EseguiSpExportArc
    End Function

    ''' <summary>
    ''' Copies partitadoppia per month and per sede, then PartitaDoppiaRipartizioni per sede, then
    ''' partitadoppiaCollegate once. A failed copy sets ErrArchivia instead of stopping the run.
    ''' </summary>
    Public Sub EsportaInArchivioPD()
        Dim DataDef As Date

        ' Defaults used when the queries below return no rows or a null first value.
        c_sedeExp = 1
        AnnoIn = 2000
        ' Ascending order puts the earliest year in the first row, which is the only row read.
        sql = "select Year(datatransazione) as Anno from partitadoppia  " & _
              " group by Year(datatransazione) order by Year(datatransazione) asc"
        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If (Not .EOF = True) Then
                If Not (IsNt(.Fields("Anno").Value)) Then AnnoIn = .Fields("Anno").Value
            End If

            .Close()
        End With
        ' Descending order puts the largest sede id in the first row; that value becomes the loop
        ' bound.
        sql = "select idsedecompetenza from partitadoppia  " & _
              " group by idsedecompetenza order by idsedecompetenza desc"

        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If (Not .EOF = True) Then
                If Not (IsNt(.Fields("IdSedeCompetenza").Value)) Then c_sedeExp = .Fields("IdSedeCompetenza").Value
            End If

            .Close()
        End With


        ' From here until the handler is switched on, errors outside F_EseguiSpExportArc are
        ' skipped silently and do not set ErrArchivia.
        On Error Resume Next

        ' Month ends drive the loop. Example with DataDef 15 March 2000: 31 January and 29
        ' February are exported, then 31 March is past DataDef and ends the loop. So only months
        ' ending on or before DataDef are copied.
        DataAr = DateSerial(AnnoIn, 1, 31)

        DataDef = LaDataDef()

        Do Until DataAr > DataDef

            For i = 1 To c_sedeExp

                ' IDENTITY_INSERT lets the copied rows keep their IDTransazione values from the
                ' source, instead of receiving new identity values in the archive.
                sql = "set identity_insert  [" & NomeArchivio & "].[dbo].[partitadoppia] ON"
                sql = sql & vbCrLf & "Insert into [" & NomeArchivio & "].[dbo].[partitadoppia]("
                sql = sql & vbCrLf & "   [IDTransazione],"
                sql = sql & vbCrLf & "   [NumeroTransazioneTemp] ,"
                sql = sql & vbCrLf & "   [NumeroTransazione],"
                sql = sql & vbCrLf & "   [DataTransazione],"
                sql = sql & vbCrLf & "   [IDConto],"
                sql = sql & vbCrLf & "   [IDContatto],"
                sql = sql & vbCrLf & "   [IdValuta],"
                sql = sql & vbCrLf & "   [ImportoDepositi],"
                sql = sql & vbCrLf & "   [ImportoPrelievi],"
                sql = sql & vbCrLf & "   [Description] ,"
                sql = sql & vbCrLf & "   [Ref_Nr] ,"
                sql = sql & vbCrLf & "   [EuroDepositi],"
                sql = sql & vbCrLf & "   [EuroPrelievi],"
                sql = sql & vbCrLf & "   [IdProgetto],"
                sql = sql & vbCrLf & "   [DataReport],"
                sql = sql & vbCrLf & "   [Spunta],"
                sql = sql & vbCrLf & "   [Correzione],"
                sql = sql & vbCrLf & "   [Definito],"
                sql = sql & vbCrLf & "   [IdSede],"
                sql = sql & vbCrLf & "   [IdProgettoAdmin],"
                sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
                sql = sql & vbCrLf & "   [idSedeLocale],"
                sql = sql & vbCrLf & "   [idprogettoRendiconto],"
                sql = sql & vbCrLf & "   [idgruppo],"
                sql = sql & vbCrLf & "   [SezIva],"
                sql = sql & vbCrLf & "   [TipoIva],"
                sql = sql & vbCrLf & "   [NumeroFattura],"
                sql = sql & vbCrLf & "   [NumeroFatturaAcquisto],"
                sql = sql & vbCrLf & "   [DataFattura],"
                sql = sql & vbCrLf & "   [TraIva],"
                sql = sql & vbCrLf & "   [Aliquota],"
                sql = sql & vbCrLf & "   [QuotaDeduzione],"
                sql = sql & vbCrLf & "   [TassoCambio],"
                sql = sql & vbCrLf & "   [IdSedeCompetenza],"
                sql = sql & vbCrLf & "   [IdSedeAmm],"
                sql = sql & vbCrLf & "   [idpagamento],"
                sql = sql & vbCrLf & "   [IdImpegnoDettaglio],"
                sql = sql & vbCrLf & "   [Seleziona],"
                sql = sql & vbCrLf & "   [Badge],"
                sql = sql & vbCrLf & "   [DareRendiconto] , "
                sql = sql & vbCrLf & "   [AvereRendiconto], "
                sql = sql & vbCrLf & "   [EuroDepositiInforEuro],"
                sql = sql & vbCrLf & "   [EuroPrelieviInforEuro] ,"
                sql = sql & vbCrLf & "   [EuroDepositiUic],"
                sql = sql & vbCrLf & "   [EuroPrelieviUic],"
                sql = sql & vbCrLf & "   [EuroCont],"
                sql = sql & vbCrLf & "   [eurobilancio],"
                sql = sql & vbCrLf & "   [EuroReport], "
                sql = sql & vbCrLf & "   [DiffCambioInforEuro] ,"
                sql = sql & vbCrLf & "   [DiffCambioUic], [isoValuta],"
                sql = sql & vbCrLf & "   [ReportLocked]"

                sql = sql & vbCrLf & " , [NrRes]"
                sql = sql & vbCrLf & ",[Quantita] "
                sql = sql & vbCrLf & ",[Prezzo] "
                sql = sql & vbCrLf & ",[NrPr]  "

                sql = sql & vbCrLf & ") select"
                sql = sql & vbCrLf & "   [IDTransazione],"
                sql = sql & vbCrLf & "   [NumeroTransazioneTemp] ,"
                sql = sql & vbCrLf & "   [NumeroTransazione],"
                sql = sql & vbCrLf & "   [DataTransazione],"
                sql = sql & vbCrLf & "   [IDConto],"
                sql = sql & vbCrLf & "   [IDContatto],"
                sql = sql & vbCrLf & "   [IdValuta],"
                sql = sql & vbCrLf & "   [ImportoDepositi],"
                sql = sql & vbCrLf & "   [ImportoPrelievi],"
                sql = sql & vbCrLf & "   [Description] ,"
                sql = sql & vbCrLf & "   [Ref_Nr] ,"
                sql = sql & vbCrLf & "   [EuroDepositi],"
                sql = sql & vbCrLf & "   [EuroPrelievi],"
                sql = sql & vbCrLf & "   [IdProgetto],"
                sql = sql & vbCrLf & "   [DataReport],"
                sql = sql & vbCrLf & "   [Spunta],"
                sql = sql & vbCrLf & "   [Correzione],"
                sql = sql & vbCrLf & "   [Definito],"
                sql = sql & vbCrLf & "   [IdSede],"
                sql = sql & vbCrLf & "   [IdProgettoAdmin],"
                sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
                sql = sql & vbCrLf & "   [idSedeLocale],"
                sql = sql & vbCrLf & "   [idprogettoRendiconto],"
                sql = sql & vbCrLf & "   [idgruppo],"
                sql = sql & vbCrLf & "   [SezIva],"
                sql = sql & vbCrLf & "   [TipoIva],"
                sql = sql & vbCrLf & "   [NumeroFattura],"
                sql = sql & vbCrLf & "   [NumeroFatturaAcquisto],"
                sql = sql & vbCrLf & "   [DataFattura],"
                sql = sql & vbCrLf & "   [TraIva],"
                sql = sql & vbCrLf & "   [Aliquota],"
                sql = sql & vbCrLf & "   [QuotaDeduzione],"
                sql = sql & vbCrLf & "   [TassoCambio],"
                sql = sql & vbCrLf & "   [IdSedeCompetenza],"
                sql = sql & vbCrLf & "   [IdSedeAmm],"
                sql = sql & vbCrLf & "   [idpagamento],"
                sql = sql & vbCrLf & "   [IdImpegnoDettaglio],"
                sql = sql & vbCrLf & "   [Seleziona],"
                sql = sql & vbCrLf & "   [Badge],"
                sql = sql & vbCrLf & "   [DareRendiconto] , "
                sql = sql & vbCrLf & "   [AvereRendiconto], "
                sql = sql & vbCrLf & "   [EuroDepositiInforEuro],"
                sql = sql & vbCrLf & "   [EuroPrelieviInforEuro] ,"
                sql = sql & vbCrLf & "   [EuroDepositiUic],"
                sql = sql & vbCrLf & "   [EuroPrelieviUic],"
                sql = sql & vbCrLf & "   [EuroCont],"
                sql = sql & vbCrLf & "   [eurobilancio],"
                sql = sql & vbCrLf & "   [EuroReport],"
                sql = sql & vbCrLf & "   [DiffCambioInforEuro] ,"
                sql = sql & vbCrLf & "   [DiffCambioUic], [isoValuta],"
                sql = sql & vbCrLf & "   [ReportLocked]"

                sql = sql & vbCrLf & " , [NrRes]"
                sql = sql & vbCrLf & ",[Quantita] "
                sql = sql & vbCrLf & ",[Prezzo] "
                sql = sql & vbCrLf & ",[NrPr] "


                ' The date and sede conditions below begin with "and", so they extend the filter
                ' at the end of the text that S_Da returns.
                sql = sql & vbCrLf & S_Da("partitadoppia", "IDTransazione")
                ' The range runs from the first day of DataAr's month to DataAr itself, for
                ' example 1 to 29 February 2000.
                sql = sql & vbCrLf & " and datatransazione between " & StringaData(DateSerial(Year(DataAr), Month(DataAr), 1)) & " and " & StringaData(DataAr)

                ' This gives one statement per month and sede; for example, 12 months and 3 sedi
                ' make 36 calls.
                sql = sql & vbCrLf & " and idsedecompetenza = " & i
                sql = sql & vbCrLf & " set identity_insert  [" & NomeArchivio & "].[dbo].[partitadoppia] OFF"

                ' Runs the call with s1 and s2 reset; if it still returns False, ErrArchivia is
                ' set so the caller stops.
                Avvio_contabilita.Label0.Text = DataAr & " Sede " & i
                Avvio_contabilita.Label0.Refresh()
                s1 = ""
                s2 = ""
                If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True
            Next i

            ' Day 0 of the month after next is the last day of the next month. From 31 January
            ' 2000, DateSerial(2000, 3, 0) gives 29 February 2000; from 31 December, the month
            ' value 14 rolls over to 31 January of the following year.
            DataAr = DateSerial(Year(DataAr), Month(DataAr) + 2, 0)
            Avvio_contabilita.Label0.Text = DataAr
            Avvio_contabilita.Label0.Refresh()
        Loop

        ' From here on, a runtime error shows its message, sets ErrArchivia and continues with the
        ' next statement.
        On Error Resume Next
        On Error GoTo Err_EsportaInArchivioPD
        s1 = ""
        s2 = ""
        ' This loop must run after the partitadoppia loop. A split row is copied only when the
        ' archive already holds a partitadoppia row with the same NumeroTransazione and idsede and
        ' with IdSedeCompetenza i, so no date filter is needed here.
        For i = 1 To c_sedeExp

            sql = "set identity_insert  [" & NomeArchivio & "].[dbo].[PartitaDoppiaRipartizioni] ON"
            sql = sql & vbCrLf & "Insert into [" & NomeArchivio & "].[dbo].[PartitaDoppiaRipartizioni]("
            sql = sql & vbCrLf & "   [IDAutonumber],"
            sql = sql & vbCrLf & "   [NumeroTransazione],"
            sql = sql & vbCrLf & "   [IdSede],"
            sql = sql & vbCrLf & "   [NumeroTransazioneOrigine],"
            sql = sql & vbCrLf & "   [IdSedeOrigine]"
            sql = sql & vbCrLf & ") select"
            sql = sql & vbCrLf & "   [IDAutonumber],"
            sql = sql & vbCrLf & "   [NumeroTransazione],"
            sql = sql & vbCrLf & "   [IdSede],"
            sql = sql & vbCrLf & "   [NumeroTransazioneOrigine],"
            sql = sql & vbCrLf & "   [IdSedeOrigine]"
            sql = sql & vbCrLf & S_Da("PartitaDoppiaRipartizioni", "IdAutonumber")

            sql = sql & vbCrLf & " and exists (select numerotransazione from "

            sql = sql & vbCrLf & "  [" & NomeArchivio & "].[dbo].[PartitaDoppia]"
            ' Nome_Db names the working database, so this condition ties the source row being
            ' selected to the transaction already in the archive.
            sql = sql & vbCrLf & " where   [" & Nome_Db & "].[dbo].[PartitaDoppiaRipartizioni].[NumeroTransazione]"
            sql = sql & vbCrLf & "     =   [" & NomeArchivio & "].[dbo].[PartitaDoppia].[NumeroTransazione]"
            sql = sql & vbCrLf & " and     [" & NomeArchivio & "].[dbo].[PartitaDoppia].[idsedecompetenza]= " & i
            sql = sql & vbCrLf & " and     [" & Nome_Db & "].[dbo].[PartitaDoppiaRipartizioni].[idsede]"
            sql = sql & vbCrLf & "     =   [" & NomeArchivio & "].[dbo].[PartitaDoppia].[idsede])"

            sql = sql & vbCrLf & " set identity_insert  [" & NomeArchivio & "].[dbo].[PartitaDoppiaRipartizioni] OFF"

            If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        Next i
        ' Linked entries are copied for every date. NOT EXISTS on NumeroTransazione and IDSede
        ' skips pairs already in the archive, so a rerun adds nothing twice. This runs once.
        sql = ""

        sql = sql & vbCrLf & "INSERT INTO [" & NomeArchivio & "].[dbo].[partitadoppiaCollegate] ("
        sql = sql & vbCrLf & "NumeroTransazione"
        sql = sql & vbCrLf & " ,NumeroTransazione1"
        sql = sql & vbCrLf & " ,NumeroTransazione2"
        sql = sql & vbCrLf & " ,NumeroTransazione3"
        sql = sql & vbCrLf & " ,IDSede"
        sql = sql & vbCrLf & " ,Form"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & "NumeroTransazione"
        sql = sql & vbCrLf & " ,NumeroTransazione1"
        sql = sql & vbCrLf & " ,NumeroTransazione2"
        sql = sql & vbCrLf & " ,NumeroTransazione3"
        sql = sql & vbCrLf & " ,IDSede"
        sql = sql & vbCrLf & " ,Form"

        sql = sql & vbCrLf & " from [" & Nome_Db & "].[dbo].[partitadoppiaCollegate]"

        sql = sql & vbCrLf & " where  NOT Exists  ( select numerotransazione  "
        sql = sql & vbCrLf & " from [" & NomeArchivio & "].[dbo].[partitadoppiaCollegate]"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " numerotransazione = [" & Nome_Db & "].[dbo].[partitadoppiaCollegate].numerotransazione"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " idsede = [" & Nome_Db & "].[dbo].[partitadoppiaCollegate].idsede"

        sql = sql & vbCrLf & ")"

        ' This is the last copy. If it fails, execution still reaches Exit Sub with ErrArchivia
        ' set, for EsportaArchivio to check.
        If Not F_EseguiSpExportArc(sql) Then ErrArchivia = True

        Exit Sub
' Resume Next lets the remaining sedi and tables still be attempted after an error.
Err_EsportaInArchivioPD:
        MsgBox(Err.Description)
        ErrArchivia = True
        Resume Next
    End Sub
    ''' <summary>
    ''' Entry point of the archiving run. ErrArchivia is set to True first, so the early exits for a
    ''' null or non-date DataArchivia leave the run marked as failed.
    ''' </summary>
    Public Sub EsportaArchivio()
        ErrArchivia = True
        If (IsNt(DataArchivia) = True) Then
            Exit Sub
        End If
        If (IsDate(DataArchivia) = False) Then
            Exit Sub
        End If

        ErrArchivia = False

        s1 = ""
        s2 = ""

        ErrArchivia = False

        ' Reopens on ConnServer with no database name; the statements built below name the archive
        ' with three-part [NomeArchivio].[dbo] names.
        cn_Synchro.Close()
        cn_Synchro.Open(ConnServer)

        ' Sets the server option 'query timeout' to 0 through this connection before the long copy
        ' statements run.
        cn_Synchro.Execute("sp_configure 'query timeout',0 RECONFIGURE")

        AzzeraIISynchro()

        ' The accounting copy acts as a gate: if it fails, nothing else is exported and nothing is
        ' deleted.
        EsportaInArchivioPD()

        If (ErrArchivia = True) Then
            MsgBox("Errore esportando la contabilità, non ha senso proseguire!!!")
            AzzeraIISynchro()
            cn_Synchro.Close()
            Exit Sub
        End If

        AzzeraIISynchro()

        ' These steps run in this order whatever each one's result; only the flag checked
        ' afterwards decides whether EliminaArchiviato runs.
        EsportaArchivio0()
        EsportaArchivio1()
        EsportaArchivio2()
        EsportaArchivio3()
        EsportaArchivio4()
        EsportaArchivio5()
        EsportaArchivio6()
        EsportaArchivio7()
        EsportaArchivio8()
        EsportaArchivio9()
        EsportaArchivio10()
        If (ErrArchivia = True) Then
            Avvio_contabilita.Label0.Text = "Errore - non posso cancellare i dati"
            Avvio_contabilita.Label0.Refresh()
            cn_Synchro.Close()
            Exit Sub
        End If


        ' Reached only when the exports above finished without setting ErrArchivia, so working
        ' data is removed only after they report success.
        EliminaArchiviato()

        ' All remaining steps run with errors ignored, so a failure in them neither stops the
        ' procedure nor sets ErrArchivia.
        On Error Resume Next
        Close_rrcd()

        cn_Synchro.Close()
        ' Appending "DATABase=" to ConnServer makes the archive the default database for the
        ' following steps, so ConnServer must end with a separator.
        cn_Synchro.Open(ConnServer & "DATABase=" & NomeArchivio)


        Avvio_contabilita.Label0.Text = "Tabelle di base"
        Avvio_contabilita.Label0.Refresh()
        CreaPogettiTipiOneri()

        Close_rrcd()
        ' The connection is reopened on the archive after Close_rrcd before each of the following
        ' steps.
        cn_Synchro.Open(ConnServer & "DATABase=" & NomeArchivio)
        ArchiviaTabBudget()

        Close_rrcd()
        cn_Synchro.Open(ConnServer & "DATABase=" & NomeArchivio)


        Close_rrcd()

        Avvio_contabilita.Label0.Text = "Procedura conclusa"
        Avvio_contabilita.Label0.Refresh()
    End Sub
End Module
