' Drives the synchronisation start screen of a multi-site accounting database. On load and first
' display it adds missing columns and tables, zeroes NULL amounts and prunes orphaned rows, and it
' refuses to run at all when Id_SedeGlobale is 1. Before any export or import,
' AggornaTabellaContatori removes a fixed list of names from tabellecontatori, and
' AggiornaTutteLeTabelleLista then walks the rows that remain, stamping each listed table with the
' local site in idsedelocale and a cross-site key in comodoautonumbersede. Command2 runs that
' preparation plus data cleanup and opens LocoExpSynchro; Command6 runs it, drops this PC's
' synchro database and opens Avvio_Importa; Command9 loads three exchange-rate text files into
' scratch tables and upserts them into the live ones. Nearly every step runs under On Error Resume
' Next or a handler that only resumes, so a failing statement is skipped and the sequence carries
' on.
Option Strict Off
Option Explicit On
Imports ADODB
Friend Class Avvio_Synchro
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prepares the database for export in a fixed order: renumbering through
    ''' AggornaTabellaContatori, then cleanup of dates, flags, merge tables and closed contacts,
    ''' then opening LocoExpSynchro and hiding this form.
    ''' </summary>
    Private Sub Command2_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command2.Click
        Me.Cursor = Cursors.WaitCursor

        ' This is set only after AggornaTabellaContatori, which uses its own handler; from here on
        ' every failed statement is skipped silently and the export form still opens.
        On Error Resume Next
        Call AggornaTabellaContatori()


        sql = "DELETE FROM CONTITITOLI WHERE  (BudgetItem IS NULL)"
        cn.Execute(sql)


        ' Casting to date drops the time of day, so for example 14:30 on a given day becomes 00:00
        ' of that same day. The WHERE clause limits each of the three UPDATEs to rows that
        ' actually carry a time, and all three go to the server in one batch through a single
        ' Execute.
        sql = " UPDATE  partitadoppia    SET     DataTransazione =cast(DataTransazione as date)"
        sql += vbNewLine & " WHERE cast(DataTransazione as time) > '00:00'"
        sql += vbNewLine & " UPDATE  partitadoppia    SET     DataReport =cast(DataReport as date)"
        sql += vbNewLine & " WHERE cast(DataReport as time) > '00:00'"
        sql += vbNewLine & " UPDATE  partitadoppia    SET     DataFattura=cast(DataFattura as date)"
        sql += vbNewLine & " WHERE cast(DataFattura as time) > '00:00'"
        cn.Execute(sql)


        ' Rows with EtsLocked NULL get 0, so a filter such as EtsLocked=0 includes them.
        sql = "UPDATE PartitaDoppia set EtsLocked=0 where EtsLocked IS NULL "
        cn.Execute(sql)

        ' Drops merge records whose surviving contact (IdNuovo) no longer exists in Contatti, and
        ' the badge table below is pruned the same way by BadgeNuovo. Both run before the
        ' reopening query, which reads these two tables to exclude contacts that were merged away.
        sql = "Delete from ContattiRaggruppa"
        sql += vbNewLine & " Where Not Exists (Select IdContatto from Contatti where IdContatto = Contattiraggruppa.IdNuovo)"
        cn.Execute(sql)


        sql = "Delete from ContattiRaggruppaBadge"
        sql += vbNewLine & " Where Not Exists (Select Badge from Contatti where Badge = ContattiraggruppaBadge.BadgeNuovo)"
        cn.Execute(sql)

        ' Reopens a contact (CHIUSO = 0) only when all of these hold: it has a PartitaDoppia
        ' transaction dated after Id_DataBilancio; no contact with the same NomeSocietà is open
        ' (alias C makes Chiuso refer to the inner row, while Contatti.NomeSocietà is the row
        ' being updated); and it is not recorded as cancelled by IdContatto or Badge in either
        ' merge table. A contact that is already open matches itself in the second test and is
        ' left as it is.
        sql = "UPDATE Contatti  SET CHIUSO = 0"
        sql += vbNewLine & "WHERE EXISTS (SELECT IdContatto From PartitaDoppia Where IdContatto=Contatti.IdContatto AND DataTransazione >  " & StringaData(Id_DataBilancio) & ")"
        sql += vbNewLine & "AND NOT EXISTS (SELECT NomeSocietà From Contatti C Where NomeSocietà=Contatti.NomeSocietà and Chiuso=0)"
        sql += vbNewLine & "And Not EXISTS (SELECT IdContatto From ContattiRaggruppa C1 Where idCancella=Contatti.IdContatto) "

        sql += vbNewLine & "And Not EXISTS (SELECT Badge From ContattiRaggruppaBadge C2 Where BadgeCancella=Contatti.Badge) "
        ' The finished statement is handed to SalvaInTxtComando before it is executed.
        SalvaInTxtComando(sql)
        cn.Execute(sql)


        LoadForm("LocoExpSynchro", True)


        Me.Hide()
        Me.Cursor = Cursors.Default

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Prepares an import: counters are renumbered first, then the per-machine synchro database is
    ''' removed and the import form is opened. Only the drop runs under On Error Resume Next, so a
    ''' missing database or a failed connection still leads to Avvio_Importa.
    ''' </summary>
    Private Sub Command6_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command6.Click
        Call AggornaTabellaContatori()
        On Error Resume Next
        cn_temp.Open(ConnServer)
        ' The synchro database name is fixed per machine: CogeDatiSynchro followed by NomePc.
        NomeDbSynchro = "CogeDatiSynchro" & NomePc
        ' The name is escaped separately for each of its two contexts: single quotes are doubled
        ' for the N'...' lookup in master.dbo.sysdatabases, and closing brackets are doubled
        ' inside [ ]. For example, a name ending in PC]1 is dropped as [CogeDatiSynchroPC]]1]. IF
        ' EXISTS keeps the DROP from running when no such database is listed.
        cn_temp.Execute("IF EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'" & Replace(NomeDbSynchro, "'", "''") & "') DROP DATABASE [" & Replace(NomeDbSynchro, "]", "]]") & "]")
        cn_temp.Close()
        LoadForm("Avvio_Importa", False)

        Me.Hide()
    End Sub

    ''' <summary>
    ''' Exit button: Close_rrcd runs before the form closes, and closing raises FormClosed, which
    ''' calls Back_Form.
    ''' </summary>
    Private Sub Command7_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command7.Click

        On Error Resume Next
        Close_rrcd()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Imports exchange rates in three phases: rebuild the scratch tables on cn_temp, fill them
    ''' from text files the user picks, then copy each scratch row into the same-named table on cn
    ''' and refresh the currency ids. CheckErr only resumes, so a DROP of a scratch table that does
    ''' not exist yet is skipped and the CREATE still runs.
    ''' </summary>
    Private Sub Command9_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command9.Click
        Dim counter As Double
        Dim Passi As Double

        Apri_SCTemp()

        On Error GoTo CheckErr
        sql = "drop TABLE [CambiInforEuro] "
        cn_temp.Execute(sql)

        sql = "drop TABLE [CambiUic] "
        cn_temp.Execute(sql)

        sql = "drop TABLE [CambiUn] "
        cn_temp.Execute(sql)





        ' The three scratch tables share the columns IsoValuta, Inizio, Fine and Tasso. Only the
        ' identity column name differs: idAutoNumber for the first two and id for CambiUN.
        sql = "CREATE TABLE [CambiInforEuro] ("
        sql += vbNewLine & "  [idAutoNumber] [int] IDENTITY (1, 1) NOT NULL ,"
        sql += vbNewLine & "  [IsoValuta] [nvarchar] (10) COLLATE Latin1_General_CI_AS NULL ,"
        sql += vbNewLine & "  [Inizio] [datetime] NULL ,"
        sql += vbNewLine & "  [Fine] [datetime] NULL ,"
        sql += vbNewLine & "  [Tasso] [float] NULL "
        sql += vbNewLine & ") "
        cn_temp.Execute(sql)


        sql = "CREATE TABLE [CambiUic] ("
        sql += vbNewLine & "  [idAutoNumber] [int] IDENTITY (1, 1) NOT NULL ,"
        sql += vbNewLine & "  [IsoValuta] [nvarchar] (10) COLLATE Latin1_General_CI_AS NULL ,"
        sql += vbNewLine & "  [Inizio] [datetime] NULL ,"
        sql += vbNewLine & "  [Fine] [datetime] NULL ,"
        sql += vbNewLine & "  [Tasso] [float] NULL "
        sql += vbNewLine & ") "
        cn_temp.Execute(sql)


        sql = "CREATE TABLE [CambiUN] ("
        sql += vbNewLine & "  [id] [int] IDENTITY (1, 1) NOT NULL ,"
        sql += vbNewLine & "  [IsoValuta] [nvarchar] (10) COLLATE Latin1_General_CI_AS NULL ,"
        sql += vbNewLine & "  [Inizio] [datetime] NULL ,"
        sql += vbNewLine & "  [Fine] [datetime] NULL ,"
        sql += vbNewLine & "  [Tasso] [float] NULL "
        sql += vbNewLine & ") "
        cn_temp.Execute(sql)

        ' Each dialog is preset with a file name and a filter. Cancelling a dialog, or choosing a
        ' name for which IsNt is True, skips that import, so that scratch table stays as just
        ' created.
        CommonDialog1Open.FileName = "CambiInforEuro.Txt"

        CommonDialog1Open.Filter = "Text files | CambiInforEuro*.txt"
        If CommonDialog1Open.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso IsNt(CommonDialog1Open.FileName) = False Then ImportazioneInforEuroTxt(CommonDialog1Open.FileName)


        CommonDialog1Open.FileName = "CambiUic.Txt"

        CommonDialog1Open.Filter = "Text files | *UIC*.txt"
        If CommonDialog1Open.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso IsNt(CommonDialog1Open.FileName) = False Then ImportazioneUICTxt(CommonDialog1Open.FileName)

        CommonDialog1Open.FileName = "CambiUn.Txt"

        CommonDialog1Open.Filter = "Text files | *UN.txt"
        If CommonDialog1Open.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso IsNt(CommonDialog1Open.FileName) = False Then ImportazioneUNTxt(CommonDialog1Open.FileName)
        ' Apri_SCTemp is called again after the three imports and before the scratch tables are
        ' read back, and On Error GoTo CheckErr is re-armed at the same point.
        Apri_SCTemp()

        On Error GoTo CheckErr
        ' The Not EOF guard keeps RecordCount above zero for the division. Passi is Maximum
        ' divided by RecordCount, so Maximum 100 with 8 rows gives 12.5 per row. MoveLast followed
        ' by MoveFirst leaves the cursor on the first row for the loop.
        rrcd0.Open("Cambiun", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ProgressBar1.Visible = True

            Passi = 0
            counter = 0
            rrcd0.MoveLast()

            'Set the passi
            Passi = ProgressBar1.Maximum / rrcd0.RecordCount
            rrcd0.MoveFirst()
        End If
        ' Upsert keyed on the trimmed IsoValuta plus Inizio. If cn already has a CambiUn row for
        ' that currency and start date, it is overwritten; otherwise AddNew inserts one. Quotes in
        ' the code are doubled for the SQL literal, and the date literal comes from StringaData.
        ' IdValuta is looked up by F_Valuta from the code, and idprogetto and idsede are set to 0
        ' on every row written.
        Do Until rrcd0.EOF
            With rrcd1
                sql = "select * from cambiun where"
                sql += vbNewLine & " isovaluta = '" & Replace(Trim(rrcd0.Fields("IsoValuta").Value), "'", "''") & "'"
                sql += vbNewLine & " and inizio = " & StringaData(rrcd0.Fields("Inizio").Value)
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If .EOF = True Then
                    .AddNew()
                End If
                .Fields("IsoValuta").Value = Trim(rrcd0.Fields("IsoValuta").Value)
                .Fields("IdValuta").Value = F_Valuta(.Fields("IsoValuta").Value)
                .Fields("idprogetto").Value = 0
                .Fields("idsede").Value = 0
                .Fields("Inizio").Value = rrcd0.Fields("Inizio").Value
                .Fields("Fine").Value = rrcd0.Fields("Fine").Value
                .Fields("Tasso").Value = rrcd0.Fields("Tasso").Value
                .Update()
                .Close()
            End With
            ' The counter wraps to 0 rather than exceed Maximum. With Passi 12.5 and Maximum 100
            ' it runs 12.5, 25, … 100, and a ninth step would restart at 12.5. Under Option Strict
            ' Off the Double is converted implicitly when assigned to Value.
            If counter + Passi > ProgressBar1.Maximum Then
                counter = 0
            End If
            counter = counter + Passi
            ProgressBar1.Value = counter
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()

        ' The same upsert for CambiUic, with the identical key and field list.
        rrcd0.Open("CambiUic", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ProgressBar1.Visible = True

            Passi = 0
            counter = 0
            rrcd0.MoveLast()

            'Set the passi
            Passi = ProgressBar1.Maximum / rrcd0.RecordCount
            rrcd0.MoveFirst()

        End If
        Do Until rrcd0.EOF
            With rrcd1
                sql = "select * from cambiuic where"
                sql += vbNewLine & " isovaluta = '" & Replace(Trim(rrcd0.Fields("IsoValuta").Value), "'", "''") & "'"
                sql += vbNewLine & " and inizio = " & StringaData(rrcd0.Fields("Inizio").Value)
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If .EOF = True Then
                    .AddNew()
                End If
                .Fields("IsoValuta").Value = Trim(rrcd0.Fields("IsoValuta").Value)
                .Fields("IdValuta").Value = F_Valuta(.Fields("IsoValuta").Value)
                .Fields("idprogetto").Value = 0
                .Fields("idsede").Value = 0
                .Fields("Inizio").Value = rrcd0.Fields("Inizio").Value
                .Fields("Fine").Value = rrcd0.Fields("Fine").Value
                .Fields("Tasso").Value = rrcd0.Fields("Tasso").Value
                .Update()
                .Close()
            End With
            If counter + Passi > ProgressBar1.Maximum Then counter = 0
            counter = counter + Passi
            ProgressBar1.Value = counter
            rrcd0.MoveNext()

        Loop
        rrcd0.Close()

        ' CambiInforEuro scratch rows are looked up in CambiInfoEuro on cn with the same key. This
        ' loop writes only IsoValuta, Inizio, Fine and Tasso, not IdValuta, idprogetto or idsede.
        rrcd0.Open("CambiInforEuro", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ProgressBar1.Visible = True

            Passi = 0
            counter = 0
            rrcd0.MoveLast()

            'Set the passi
            Passi = ProgressBar1.Maximum / rrcd0.RecordCount
            rrcd0.MoveFirst()
        End If
        Do Until rrcd0.EOF
            With rrcd1
                sql = "select * from CambiInfoEuro where"
                sql += vbNewLine & " isovaluta = '" & Replace(Trim(rrcd0.Fields("IsoValuta").Value), "'", "''") & "'"
                sql += vbNewLine & " and inizio = " & StringaData(rrcd0.Fields("Inizio").Value)
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If .EOF = True Then .AddNew()

                .Fields("IsoValuta").Value = Trim(rrcd0.Fields("IsoValuta").Value)
                .Fields("Inizio").Value = rrcd0.Fields("Inizio").Value
                .Fields("Fine").Value = rrcd0.Fields("Fine").Value
                .Fields("Tasso").Value = rrcd0.Fields("Tasso").Value
                .Update()
                .Close()
            End With
            If counter + Passi > ProgressBar1.Maximum Then counter = 0
            counter = counter + Passi
            ProgressBar1.Value = counter
            rrcd0.MoveNext()

        Loop
        rrcd0.Close()

        ' A second pass over the live CambiUic on cn, covering every row and not only those just
        ' imported: each IdValuta is recomputed from IsoValuta through F_Valuta and saved in
        ' place. The pass below does the same for CambiUn.
        rrcd1.Open("select * from CambiUic ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            ProgressBar1.Visible = True

            Passi = 0
            counter = 0
            rrcd1.MoveLast()

            'Set the passi
            Passi = ProgressBar1.Maximum / rrcd1.RecordCount
            rrcd1.MoveFirst()
        End If
        Do Until rrcd1.EOF
            rrcd1.Fields("IdValuta").Value = F_Valuta(rrcd1.Fields("IsoValuta").Value)
            rrcd1.Update()
            If counter + Passi > ProgressBar1.Maximum Then counter = 0
            counter = counter + Passi
            ProgressBar1.Value = counter
            rrcd1.MoveNext()

        Loop
        rrcd1.Close()

        rrcd1.Open("select * from CambiUn ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            ProgressBar1.Visible = True

            Passi = 0
            counter = 0
            rrcd1.MoveLast()

            'Set the passi
            Passi = ProgressBar1.Maximum / rrcd1.RecordCount
            rrcd1.MoveFirst()
        End If
        Do Until rrcd1.EOF
            rrcd1.Fields("IdValuta").Value = F_Valuta(rrcd1.Fields("IsoValuta").Value)
            rrcd1.Update()
            If counter + Passi > ProgressBar1.Maximum Then counter = 0
            counter = counter + Passi
            ProgressBar1.Value = counter
            rrcd1.MoveNext()

        Loop
        rrcd1.Close()

        ProgressBar1.Visible = False
        Exit Sub
CheckErr:
        Resume Next
    End Sub

    Private Sub Avvio_Synchro_Activated(eventSender As System.Object, eventArgs As System.EventArgs) Handles Me.Activated

    End Sub
    ''' <summary>
    ''' Deletes a fixed list of table names from tabellecontatori, then calls
    ''' AggiornaTutteLeTabelleLista, which walks every row still there, so any name removed here is
    ''' skipped by that walk. A DELETE for an absent name matches nothing, so the method can run
    ''' repeatedly. Errors, including those raised inside AggiornaTutteLeTabelleLista before its own
    ''' handler is armed, show Err.Description; Resume Next then continues here after the Call.
    ''' </summary>
    Private Sub AggornaTabellaContatori()
        On Error GoTo CheckErr

        '----------------------------------------------------------------------------------------------------------
        sql = "delete FROM tabellecontatori where nomi = 'Altridebiti'"
        cn.Execute("delete FROM tabellecontatori where nomi = 'AltriPagamenti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'Banca'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'BaseConti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'BudgetPagamenti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'BudgetVenditeIncassi'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'BudgetVenditeMensili'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ClientiCrediti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ClientiIncassi'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'CodiciTributo'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'DatiGenerali'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'F24Pagamenti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'FornitoriAcquisti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'FornitoriAcquistiPagamenti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'FornitoriDebiti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'FornitoriPagamenti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'IndiceStagionalità'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'IvaMensile'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'IvaTipoTrattamento'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'IvaTrattamento'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'Mutui'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'MutuiRate'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ParametriValoriStorici'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'PortafoglioCrediti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'PortafoglioDisponibile'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'PortafoglioSbf'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ProgettiDettaglioImmobilizziPagamenti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'Scadenze'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ScadenzeIncassi'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ScadenzeMensili'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ScadenzePagamenti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'StagionalitàMesi'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ValoriStartUp'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'valoristorici'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ValoriStoriciParametri'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ValoriStoriciTemp'")


        ' The second group follows the same rule and includes tabellecontatori itself. A name
        ' listed twice only leads to a second DELETE that finds nothing.
        cn.Execute("delete FROM tabellecontatori where nomi = 'AbilitazioneAccessi'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'CollegamentoBanche'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'CollegamentoContiEvdarex'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'CollegamentoProgettiEvdarex'")

        cn.Execute("delete FROM tabellecontatori where nomi = 'ContiDipendenze'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'DatiAzienda'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'FatturaDettaglio'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'FatturaIntestazione'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'FatturaPiede'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'GruppiCogeRiclCee'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'IvaSezionale'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'Lotti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'LottiDettaglio'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'NaturaServizi'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'OrdineBilancio'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'OrdineDettaglio'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ordineIntestazione'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'OrdinePiede'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'PDoppiaDipendenze'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'tabellecontatori'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ZoneGeografiche'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'BilancioRiassunto'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'BilancioRiassuntoDettagliato'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'BilancioRiassuntoMcs'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'BilancioRiassuntoMcsDettagliato'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'BudgetMensili'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'CodiceRegione'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'CubiBItem'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'dtproperties'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ElaborazioniBilanci'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ElencoFiles'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ElencoFilesScadenze'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ElencoTabelle'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ElencoTabelleInstallazione'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'F24Debiti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'F24Gruppi'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'F24Riclassifica'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'GruppiCogeRiclCeeNew'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'link_programma'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'PartitaDoppiaCDO'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'TmpBilancio'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'TmpBilancioRiassunto'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'TmpBilancioRiassuntoA3'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'TmpBilancioTmp'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'TmpBilancioTmp'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'budgetscofinanziati'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'budgetscofinanziatori'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'Cambiun'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ContabilitaProgettoadministrator'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'PropostaECHOcomp125'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'CollegamentoProgettiEvdarex'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'AltriDebiti'")
        cn.Execute("delete from tabellecontatori where nomi = 'AltriDebitiPagamenti'")


        '-------------------------------------------------------------------------------------
        'altre
        Call AggiornaTutteLeTabelleLista()

        Close_rrcd()

        Exit Sub
CheckErr:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Gives every table listed in tabellecontatori a local site number and a cross-site key. Nomi
    ''' is the table name and NomeAutonumber the name of its identity column, and both are spliced
    ''' into the SQL as stored. Passi and Passo_attuale are not declared in this method.
    ''' </summary>
    Private Sub AggiornaTutteLeTabelleLista()

        Dim NomeAutonumber As String

        '-------------------------------------------------------------------------------------------
        TblOutput = "select * from tabellecontatori"
        ' The recordset opens before this method has any error handler, so a failure here passes
        ' to the handler in AggornaTabellaContatori, which shows the message and skips the rest of
        ' this method.
        rrcd10.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        'Set the passi
        Passo_attuale = 0


        ' Step size is set up as in Command9, with the EOF guard keeping RecordCount above zero.
        If Not rrcd10.EOF Then

            rrcd10.MoveLast()

            'Set the passi
            Passi = ProgressBar1.Maximum / rrcd10.RecordCount
            rrcd10.MoveFirst()
        End If
        Passo_attuale = 0

        Do Until rrcd10.EOF
            ' The handler is armed on the first pass and then stays active for the rest of the
            ' method, including the fixed updates after the loop. If tabellecontatori has no rows
            ' it is never armed, and a failing statement after the loop goes to the caller's
            ' handler instead.
            On Error GoTo CheckErr1
            NomeAutonumber = rrcd10.Fields("Nomi").Value

            ' Like with no wildcard characters is a whole-string match under the file's Option
            ' Compare setting. partitadoppia keeps its own site: idsedelocale is copied from
            ' idsede, and comodoautonumbersede is taken straight from idtransazione without the
            ' site multiplier. Its UnicoIdent column is dropped; on later runs that DROP fails and
            ' the handler skips it.
            If NomeAutonumber Like "partitadoppia" Then
                sql = "Update " & NomeAutonumber
                sql += vbNewLine & " set idsedelocale = idsede"
                sql += vbNewLine & " where  idsedelocale is null OR idsedelocale =0"
                cn.Execute(sql)
                ' When the NomeAutonumber field is empty according to IsNt, the key step is
                ' skipped, but progress still advances at CheckErr0.
                If IsNt(rrcd10.Fields("NomeAutonumber").Value) = True Then GoTo CheckErr0
                sql = "Update " & NomeAutonumber
                sql += vbNewLine & " set comodoautonumbersede = (idtransazione"
                sql += vbNewLine & " )"
                sql += vbNewLine & " where comodoautonumbersede is null and not idsede is null  and not idtransazione is null"
                cn.Execute(sql)
                sql = "alter table " & NomeAutonumber & " DROP COLUMN UnicoIdent "
                cn.Execute(sql)

            Else
                ' For every other table, a missing or zero idsedelocale becomes Id_SedeGlobale.
                ' Then comodoautonumbersede is set to identity × 1000 + Id_SedeGlobale, so row 42
                ' at site 3 gives 42003. Only this site's rows that still lack the value are
                ' touched, so earlier keys are never rewritten. Keys from different sites stay
                ' distinct as long as Id_SedeGlobale is below 1000.
                sql = "Update " & NomeAutonumber
                sql += vbNewLine & " set idsedelocale = " & Id_SedeGlobale
                sql += vbNewLine & " where  idsedelocale is null OR idsedelocale =0"
                cn.Execute(sql)

                If IsNt(rrcd10.Fields("NomeAutonumber").Value) = True Then GoTo CheckErr0
                sql = "Update " & NomeAutonumber
                sql += vbNewLine & " set comodoautonumbersede = (" & rrcd10.Fields("NomeAutonumber").Value

                sql += vbNewLine & " * 1000) + " & Id_SedeGlobale
                sql += vbNewLine & " where (comodoautonumbersede is null and idsedelocale = " & Id_SedeGlobale & ") and not " & rrcd10.Fields("NomeAutonumber").Value & " is null"
                cn.Execute(sql)

            End If

CheckErr0:
            ' Here the step is kept only while strictly below Maximum; otherwise it restarts at 0.
            ' With Passi 12.5 and Maximum 100, 87.5 + 12.5 is not below 100, so the eighth row
            ' shows 0.
            If Passo_attuale + Passi < ProgressBar1.Maximum Then
                Passo_attuale = Passo_attuale + Passi
            Else
                Passo_attuale = 0
            End If
            ProgressBar1.Value = Passo_attuale
            rrcd10.MoveNext()

        Loop
        rrcd10.Close()


        'IdReport..non va per il + .............
        NomeAutonumber = "DateReport"
        sql = "Update " & NomeAutonumber
        sql += vbNewLine & " set idsedelocale = " & Id_SedeGlobale
        sql += vbNewLine & " where  idsedelocale is null OR idsedelocale =0"
        cn.Execute(sql)

        sql = "Update " & NomeAutonumber
        sql += vbNewLine & " set comodoautonumbersede = (idAutonumber"
        sql += vbNewLine & " * 1000) + idsedelocale"
        sql += vbNewLine & " where (comodoautonumbersede is null ) and not idAutonumber is null"
        cn.Execute(sql)

        'confronto
        sql = "Update conti"
        sql += vbNewLine & " set comodoautonumbersede = idconto"
        cn.Execute(sql)

        sql = "Update Gruppicoge set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL OR idsedelocale =0"
        cn.Execute(sql)
        sql = "Update conti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL OR idsedelocale =0"
        cn.Execute(sql)
        sql = "Update valute"
        sql += vbNewLine & " set comodoautonumbersede = id"
        cn.Execute(sql)
        ' valute and valuteloco get idsedelocale = Id_SedeGlobale on every row. Gruppicoge, conti
        ' and transfershq change only NULL or 0, and CambiFissi and Cambi only NULL.
        sql = "Update valute"
        sql += vbNewLine & " set idsedelocale = " & Id_SedeGlobale
        cn.Execute(sql)
        sql = "Update valuteloco"
        sql += vbNewLine & " set comodoautonumbersede = idold"
        cn.Execute(sql)
        sql = "Update valuteloco"
        sql += vbNewLine & " set idsedelocale = " & Id_SedeGlobale
        cn.Execute(sql)
        sql = "Update finanziatore"
        sql += vbNewLine & " set comodoautonumbersede = IdFinanziatoreComodo"
        sql += vbNewLine & " where comodoautonumbersede is null"
        cn.Execute(sql)
        sql = "Update gruppicoge"
        sql += vbNewLine & " set comodoautonumbersede = idgruppo"
        cn.Execute(sql)
        sql = "Update transfershq"
        sql += vbNewLine & " set comodoautonumbersede = id"
        cn.Execute(sql)
        sql = "Update progetti"
        sql += vbNewLine & " set comodoautonumbersede = id"
        cn.Execute(sql)
        sql = "Update contatti"
        sql += vbNewLine & " set comodoautonumbersede = idcontatto"
        cn.Execute(sql)
        sql = "Update tipi_di_conto"
        sql += vbNewLine & " set comodoautonumbersede = IDTipoConto"
        cn.Execute(sql)
        sql = "Update valute"
        sql += vbNewLine & " set comodoautonumbersede = id"
        cn.Execute(sql)
        sql = "Update transfershq set ComodoAutoNumberSede=ID Where ComodoAutoNumberSede IS NULL"
        cn.Execute(sql)
        sql = "Update transfershq set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL OR idsedelocale =0"
        cn.Execute(sql)

        sql = "Update CambiFissi set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"
        cn.Execute(sql)
        sql = "Update Cambi set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"
        cn.Execute(sql)


        Exit Sub


CheckErr1:
        Resume Next

    End Sub

    ''' <summary>
    ''' Runs on every load. It makes sure Id_SedeGlobale is set through IdSedeGlobal, and closes
    ''' this form and About when AB_Synchro is False. It then applies schema changes and data fixes
    ''' meant to be repeated. From the On Error Resume Next onward errors are ignored, so an ALTER
    ''' that adds a column already present simply fails and the next statement runs.
    ''' </summary>
    Private Sub Avvio_Synchro_Load(eventSender As System.Object, eventArgs As System.EventArgs) Handles Me.Load

        If IsNt(Id_SedeGlobale) = True Then Call IdSedeGlobal()

        If AB_Synchro = False Then
            MsgBox(S_NonAutorizzato)
            Me.Close()
            About.Close()
            Exit Sub
        End If
        '-----------------------------------------------------------------
        On Error Resume Next

        sql = "Alter Table Elencosedi add DataDefPSlip smalldatetime NULL"
        cn.Execute(sql)



        ' NULL Oneri0–4 and OneriONG0–4 in bustetesta become 0, so arithmetic across these columns
        ' does not yield NULL.
        cn.Execute("UPDATE      bustetesta Set  Oneri0=0 where  Oneri0 IS NULL")
        cn.Execute("UPDATE      bustetesta Set  Oneri1=0 where  Oneri1 IS NULL")
        cn.Execute("UPDATE      bustetesta Set  Oneri2=0 where  Oneri2 IS NULL")
        cn.Execute("UPDATE      bustetesta Set  Oneri3=0 where  Oneri3 IS NULL")
        cn.Execute("UPDATE      bustetesta Set  Oneri4=0 where  Oneri4 IS NULL")

        cn.Execute("UPDATE      bustetesta Set  OneriONG0=0 where  OneriONG0 IS NULL")
        cn.Execute("UPDATE      bustetesta Set  OneriONG1=0 where  OneriONG1 IS NULL")
        cn.Execute("UPDATE      bustetesta Set  OneriONG2=0 where  OneriONG2 IS NULL")
        cn.Execute("UPDATE      bustetesta Set  OneriONG3=0 where  OneriONG3 IS NULL")
        cn.Execute("UPDATE      bustetesta Set  OneriONG4=0 where  OneriONG4 IS NULL")

        On Error Resume Next
        ' Each *Old column is added once and filled only where it is still NULL. The first run
        ' therefore records the current Description, Type and Number, and later runs keep that
        ' snapshot even if the live values change.
        sql = "alter table progetti ADD   NomeOld   nvarchar(50) Null"
        cn.Execute(sql)

        sql = "Update progetti set NomeOld  =Description WHERE NomeOld IS NULL"
        cn.Execute(sql)

        sql = "alter table progetti ADD   TypeOld   nvarchar(10) Null"
        cn.Execute(sql)

        sql = "Update progetti set TypeOld  =Type WHERE TypeOld IS NULL"
        cn.Execute(sql)

        sql = "alter table progetti ADD   NumberOld   nvarchar(30) Null"
        cn.Execute(sql)

        sql = "Update progetti set NumberOld  =Number WHERE NumberOld IS NULL"
        cn.Execute(sql)
        ' Id_Source is overwritten with IdSede on every load, with no WHERE.
        sql = "Alter TABLE Sede Add Id_Source INT NULL"
        cn.Execute(sql)


        sql = "UPDATE Sede Set Id_Source = IdSede "
        cn.Execute(sql)


        'dizionario

        'pulisco dizionario da budgetitem inesistenti
        sql = "DELETE FROM dizionario "
        ' dizionario entries are pruned per Nometabella when their BudgetItem has no match: in
        ' GruppiCoge by BudgetItem, in Conti by Contoreport, and in ContiTitoli by BudgetItem. The
        ' Conti and ContiTitoli checks count only rows with idprogetto 10000001, and entries for
        ' other Nometabella values are untouched.
        sql += vbNewLine & " Where "
        sql += vbNewLine & " Not exists (Select BudgetItem  From GruppiCoge  D where BudgetItem=dizionario.BudgetItem) and Nometabella = 'GruppiCoge'"
        cn.Execute(sql)

        sql = "DELETE FROM dizionario "
        sql += vbNewLine & " Where "
        sql += vbNewLine & " Not exists (Select Contoreport  From Conti  D where Contoreport=dizionario.BudgetItem  and idprogetto = 10000001) and Nometabella = 'Conti'"
        cn.Execute(sql)

        sql = "DELETE FROM dizionario "
        sql += vbNewLine & " Where "
        sql += vbNewLine & " Not exists (Select BudgetItem  From ContiTitoli D where BudgetItem=Dizionario.BudgetItem and idprogetto = 10000001)   and Nometabella = 'ContiTitoli'"
        cn.Execute(sql)
        '------------------------------------------------------------------------

        Close_rrcd()
        ' NULL quota columns and IdContatto in BudgetsMae become 0.
        sql = "update BudgetsMae set"
        sql += vbNewLine & " QuotaTerzi=0 where quotaterzi is NULL "
        cn.Execute(sql)

        sql = "update BudgetsMae set"
        sql += vbNewLine & " QuotaOng=0 where QuotaOng is NULL "
        cn.Execute(sql)

        sql = "update BudgetsMae set"
        sql += vbNewLine & " QuotaAltri=0 where QuotaAltri is NULL "
        cn.Execute(sql)

        sql = "update BudgetsMae set"
        sql += vbNewLine & " QuotaOngV=0 where QuotaOngV is NULL "
        cn.Execute(sql)

        sql = "update BudgetsMae set"
        sql += vbNewLine & " IdContatto=0 where IdContatto is NULL "
        cn.Execute(sql)

        Close_rrcd()

        Combo3.Text = Nome_Azienda


    End Sub

    Private Sub Avvio_Synchro_FormClosed(eventSender As System.Object, eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call Back_Form()

    End Sub

    ''' <summary>
    ''' On first display it refuses to run when Id_SedeGlobale is 1, which the message text
    ''' describes as the main database. Otherwise it creates two tables if they are missing,
    ''' registers BustePagaLocoLocalCharges for renumbering and applies the UI language.
    ''' </summary>
    Private Sub Avvio_Synchro_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        '############################################################################################

        If Id_SedeGlobale = 1 Then
            ITA = "Sei connesso al DataBase Principale!!!!" & vbNewLine & "questa attività non è consentita!!!!!"
            ENG = "You are connected to Main Database," & vbNewLine & "this activity is not allowed!!!!!!!!"
            ESP = "Está conectado a la base de datos principal," & vbNewLine & "esta actividad no está permitida !!!!!!!!"
            POR = "Você está conectado ao banco de dados principal," & vbNewLine & "esta atividade não é permitido !!!!!!!!"
            FRA = "Vous êtes connecté à la base de données principale," & vbNewLine & "Cette activité est pas autorisé !!!!!!!!"
            ' ITA, ENG, ESP, POR and FRA are filled just before S_Ask is shown. Exit Sub after
            ' Close keeps the rest of the handler from running.
            MsgBox(S_Ask)
            Me.Close()
            Exit Sub
        End If
        '############################################################################################
        Stringa = Id_SedeGlobale

        '-----------------------------------------------------------------
        On Error Resume Next
        ' CREATE TABLE fails when the table already exists; under Resume Next that error is
        ' skipped, so these blocks can run on every display without stopping.
        sql = "CREATE TABLE [ElencoSediBilanci]("
        sql += vbNewLine & "   [Id] [int] NOT NULL,"
        sql += vbNewLine & "   [Flag] [Bit] not NULL DEFAULT (0)"
        sql += vbNewLine & ")"
        cn.Execute(sql)

        On Error Resume Next
        sql = "CREATE TABLE BustePagaLocoLocalCharges"
        sql += vbNewLine & " ("
        sql += vbNewLine & " IdAutonumber int NOT NULL IDENTITY (1, 1),"
        sql += vbNewLine & " Descrizione nvarchar(50) NULL,"
        sql += vbNewLine & " idConto int not NULL default 0,"
        sql += vbNewLine & " idSede int not NULL default 0,"
        sql += vbNewLine & " idStato int not NULL default 0,"
        sql += vbNewLine & " idSedeLocale int not NULL default 0,"
        sql += vbNewLine & " Comodoautonumbersede int not NULL default 0"
        sql += vbNewLine & " ) "
        cn.Execute(sql)

        'aggiunto in aziende anche nella 735

        sql = "select * from tabellecontatori where nomi = 'BustePagaLocoLocalCharges'"
        ' The tabellecontatori row is added only when no row with this Nomi exists, with
        ' NomeAutonumber idAutoNumber and counter 0. AggiornaTutteLeTabelleLista then includes the
        ' new table in its walk, under the general branch.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF() = True Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "BustePagaLocoLocalCharges"
                .Fields("NomeAutonumber").Value = "idAutoNumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If
        rrcd1.Close()
        '-------------------------------------------------------------------------------------------------------------------
        On Error Resume Next
        ' ComboLingua is hidden and only mirrors Id_LinguaClient; TraduciFormAvvio_Synchro sets
        ' the captions.
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        Call TraduciFormAvvio_Synchro()

    End Sub
    ''' <summary>
    ''' Sets captions according to Id_LinguaClient: EN, ES, PO and FR each get their own texts, and
    ''' any other code falls to Case Else, which gives the Italian captions. Command2 and the two
    ''' labels read the same in every branch.
    ''' </summary>
    Private Sub TraduciFormAvvio_Synchro()
        On Error Resume Next

        Select Case Id_LinguaClient

            Case "EN"

                Command2.Text = "E-mail DataBase"
                Command6.Text = "Import"
                Command9.Text = "Import Exchange Rates"
                Label21.Text = "Synchro"
                Label3.Text = "DataBase"
            Case "ES"
                Command2.Text = "E-mail DataBase"
                Command6.Text = "Importar"
                Command9.Text = "Importar tablas de Cambio"
                Label21.Text = "Synchro"
                Label3.Text = "DataBase"
            Case "PO"
                Command2.Text = "E-mail DataBase"
                Command6.Text = "Importar"
                Command9.Text = "Importar tabelas de Câmbio"
                Label21.Text = "Synchro"
                Label3.Text = "DataBase"
            Case "FR"
                Command2.Text = "E-mail DataBase"
                Command6.Text = "Importer"
                Command9.Text = "Importer Taux de change"
                Label21.Text = "Synchro"
                Label3.Text = "DataBase"
            Case Else
                Command2.Text = "E-mail DataBase"
                Command6.Text = "Importa"
                Command9.Text = "Importa Tassi Cambio"
                Label21.Text = "Synchro"
                Label3.Text = "DataBase"
        End Select

    End Sub
End Class
