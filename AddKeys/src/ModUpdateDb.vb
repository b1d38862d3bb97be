' Brings the application database up to the schema and data it expects, mostly by running fixed
' SQL through the shared connection cn and, for ETS synchronisation, through cn_Synchro.
' UpdateTables is the main path: it cleans orphaned or incomplete rows, renumbers colliding
' transfer numbers, creates tables, and then runs one-time steps only when their name is not yet
' marked done in the FlagFatto table. F_EseguitaSP reads that mark, F_EseguoSP sets it, and
' F_EliminoEseguoSP removes it so a step runs again. Most routines swallow errors so that a
' statement that fails, such as adding a column that already exists, does not stop the ones after
' it. The module-level variables sql and rrcd1 are reused by every routine, so each builds its own
' text and closes rrcd1 before returning.
Imports ADODB
Module ModUpdateDb
	
    ''' <summary>
    ''' Runs every maintenance step in a fixed order: data cleanup first, then the FlagFatto table
    ''' that the flag checks query, then the flagged one-time steps. Errors raised inside called
    ''' routines that have no handler of their own come back here and are skipped by Resume Next.
    ''' </summary>
    Public Sub UpdateTables()
        ' Every statement below may fail on a database that is already up to date; Resume Next
        ' lets the rest of the sequence continue.
        On Error Resume Next
        'Prima rimuovo i valori non assegnati
        cn.Execute("delete FROM  stati WHERE (DescStato IS NULL)")
        'scrivo il codice della riclassificazione bilancio ce per tutti i codici 
        'riclassificazione del piano dei conti mi evita di sceglierlo ogni
        'volta.
        cn.Execute("UPDATE  gruppicoge  SET IDBilCee = (Select IdAutonumber FROM  GruppiCogeRiclCee WHERE gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND gruppicoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge)")
        ' Removes currencies that have no description, but only those no partitadoppia row refers
        ' to through idvaluta, so entries already in use stay.
        cn.Execute("Delete from valute where Descrizione is null and not exists (Select idvaluta from partitadoppia where idvaluta = valute.id)")
        ' Removes contititoli rows whose IDTitolo no longer appears in any conti row.
        sql = "DELETE From contititoli WHERE Not Exists (select  IDTitolo from conti   where IDTitolo = contititoli.IDTitolo)"
        cn.Execute(sql)
        ' Ledger rows with no sede, either NULL or 0, are deleted outright, along with any amounts
        ' they carry.
        sql = "DELETE FROM Partitadoppia   where IdSede IS NULL OR IdSede =0"
        cn.Execute(sql)

        ' Renumbering runs before any schema step, so it works only against columns that already
        ' exist on Transfershq.
        AggNumeroDC()


        ' FlagFatto must exist before the first F_EseguitaSP call below, because each check opens
        ' a recordset on it. On later runs the CREATE fails because the table exists, and the
        ' error is skipped. SiNo defaults to 0, meaning not done.
        On Error Resume Next
        sql = "CREATE TABLE [FlagFatto]("
        sql += vbCrLf & "[ID] [int] IDENTITY(1,1) NOT NULL,"
        sql += vbCrLf & "[Descrizione] [nvarchar](255) NULL,"
        sql += vbCrLf & "[SiNo] [Bit] Not NULL default 0 "
        sql += vbCrLf & ")"
        cn.Execute(sql)

        ' Created on every run with no flag; once the table exists, the error from the repeated
        ' CREATE is ignored.
        sql = "CREATE TABLE [TabellaContiSpesoSede]("
        sql += vbCrLf & " " & vbTab & "[id] [int] IDENTITY(1,1) NOT NULL"
        sql += vbCrLf & " ," & vbTab & "[idConto] [int] NULL"
        sql += vbCrLf & " ," & vbTab & "[Sel] [bit] NULL"
        sql += vbCrLf & " ) "
        cn.Execute(sql)

        ' Each block follows the same order: check the flag, write the flag, then run the step.
        ' Because the mark is stored before the step runs, a step that fails partway is still
        ' recorded as done and is skipped on later runs.
        On Error Resume Next
        If F_EseguitaSP("CreaNewTabellaCambi") = False Then
            F_EseguoSP("CreaNewTabellaCambi")
            CreaNewTabellaCambi()
        End If
        If F_EseguitaSP("AbilitaTabPd2") = False Then
            F_EseguoSP("AbilitaTabPd2")
            AbilitaTabPd2()
        End If
        If F_EseguitaSP("CreaPD_users") = False Then
            F_EseguoSP("CreaPD_users")
            CreaPD_users()
        End If


        ' The AdE tables are created under one flag and filled under another, so the load can be
        ' repeated on its own by deleting only its flag. Changing the suffix in a flag name makes
        ' the step run once more on every database, since the new name matches no existing row.
        If F_EseguitaSP("CreaTabelleAdE1") = False Then
            F_EseguoSP("CreaTabelleAdE1")
            AgenziaDelleEntrateBase.CreaTabelleAdE()
        End If
        If F_EseguitaSP("CaricaTabelleAdE1") = False Then
            F_EseguoSP("CaricaTabelleAdE1")
            AgenziaDelleEntrateDati.CaricaTabelleAdE()
        End If

        ' The flag name carries a suffix that differs from the other flags, so it is a separate
        ' FlagFatto row from any earlier name for this step.
        If F_EseguitaSP("CreaFattureElettroniche12") = False Then
            F_EseguoSP("CreaFattureElettroniche12")
            CreaFattureElettroniche()
        End If


        ' Runs whatever the flag says. Once PartitaDoppiaUsers exists, its CREATE fails and
        ' CreaPD_users' own Resume Next ignores it.
        CreaPD_users()
        Exit Sub
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns True only when FlagFatto holds a row matching the name with SiNo set; a missing row,
    ''' SiNo false, or IsNt returning True all give False. Stringa is passed ByRef but is only read.
    ''' </summary>
    Public Function F_EseguitaSP(ByRef Stringa As String) As Boolean
        Dim rs As Recordset
        Dim TrovatoSP As Boolean
        TrovatoSP = False
        ' Exiting here returns the Boolean default, False, so the caller treats the step as not
        ' done and F_EseguoSP then exits at its own IsNt test without writing a flag.
        If IsNt(Stringa) = True Then Exit Function
        rs = New Recordset
        ' Single quotes in the name are doubled so they cannot close the SQL literal. The match
        ' uses LIKE, so % or _ in a flag name act as wildcards and can match other flag rows.
        rs.Open("select * from flagfatto where Descrizione like '" & Replace(Stringa, "'", "''") & "'", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' No matching row means the step has never been recorded; the result stays False.
        If rs.EOF = True Then
            rs.Close()
        Else
            ' Only the first matching row is read; if LIKE matched several rows, the others play
            ' no part in the answer.
            If CBool(rs.Fields("SiNo").Value) = True Then
                TrovatoSP = True
            End If
            rs.Close()
            rs = Nothing
            F_EseguitaSP = TrovatoSP
            Exit Function
            MsgBox(Err.Description)
            Resume Next
        End If
    End Function
    ''' <summary>
    ''' Records a step as done: when no row matches the name, a new one is added with that
    ''' description, and then SiNo is set to True on the current row. Calling it twice for the same
    ''' name leaves one row, not two.
    ''' </summary>
    Public Sub F_EseguoSP(ByRef Stringa As String)
        Dim rs As Recordset
        If IsNt(Stringa) = True Then Exit Sub
        rs = New Recordset
        ' A keyset cursor with pessimistic locking is needed here because the recordset is written
        ' back through AddNew and Update.
        rs.Open("select * from flagfatto where Descrizione like '" & Replace(Stringa, "'", "''") & "'", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = True Then
            rs.AddNew()
            rs.Fields("descrizione").Value = Stringa
        End If
        ' Runs for both the newly added row and an existing one, so a row previously left at SiNo
        ' = 0 is switched to done as well.
        rs.Fields("SiNo").Value = True
        rs.Update()
        rs.Close()
        rs = Nothing
    End Sub
    ''' <summary>
    ''' Deletes every FlagFatto row whose description matches the name, so the matching step in
    ''' UpdateTables runs again on its next call. LIKE wildcards in the name widen the delete in the
    ''' same way as in the check.
    ''' </summary>
    Public Sub F_EliminoEseguoSP(ByRef Stringa As String)
        If IsNt(Stringa) = True Then Exit Sub
        cn.Execute("Delete from flagfatto where Descrizione like '" & Replace(Stringa, "'", "''") & "'")
    End Sub
    ''' <summary>
    ''' Registers a table in ElencoTabelleFormSynchro only when its name is not already listed, so
    ''' repeated calls add nothing. Descr is written both to Descr and to the IT column.
    ''' </summary>
    Public Sub AggiungiTabelleSynchro(ByVal NomeTabella As String, ByVal Descr As String)
        On Error GoTo L0
        ' The existence test and the insert go in one batch, so the check and the insert are sent
        ' to the server as a single command.
        sql = "IF NOT EXISTS (Select NomeTabella from [ElencoTabelleFormSynchro] where NomeTabella = '" & Replace(NomeTabella, "'", "''") & "') "
        sql = sql & vbCrLf & " INSERT INTO [ElencoTabelleFormSynchro]   ([NomeTabella], [Descr], [IT]) "
        sql = sql & vbCrLf & " VALUES ('" & Replace(NomeTabella, "'", "''") & "','" & Replace(Descr, "'", "''") & "','" & Replace(Descr, "'", "''") & "')"
        cn.Execute(sql)
        Exit Sub
L0:
        ' A failure is shown to the user and execution resumes after the Execute, reaching Exit
        ' Sub, so the caller continues with its next table.
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Copies the euro amounts into the report columns: eurodepositi goes to DareRendiconto and
    ''' europrelievi to AvereRendiconto, for rows in 'Euro' dated after the balance date.
    ''' </summary>
    Public Sub AggiornaRendicontoEuro()
        On Error GoTo L0
L0:
        'Aggiorno i campi Dare -Avere Rendiconto
        sql = "update partitadoppia set DareRendiconto = eurodepositi, AvereRendiconto= europrelievi where IsoValuta = 'Euro' and DataTransazione >  " & F_DataBilancio()
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Adds the company-data columns one statement at a time, so under Resume Next a column that
    ''' already exists fails alone and the others are still added.
    ''' </summary>
    Public Sub AggDatiAzienda1()

        On Error Resume Next
        ' Stati gets a two-character Code column in the same pass as the company table changes.
        sql = " ALTER TABLE Stati ADD"
        sql = sql & " Code char(2) NULL "
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql = sql & " Provincia nvarchar (2) NULL "
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql = sql & "  NumeroREA nvarchar (20)  NULL"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql = sql & "   Codice_FattEl nvarchar (7)  NULL"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql = sql & "   CodiceINPS nvarchar (20)  NULL"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql = sql & "   CodiceINAIL nvarchar (20)  NULL"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql = sql & "   CapitaleSociale Decimal(18,2)  NULL"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        ' When a column is added as NOT NULL with a default, existing rows receive that default.
        ' If the column already existed, the ADD fails and its rows are left as they were.
        sql = sql & "   SocioUnico Bit not null default'0'"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql = sql & "   IdPaese Char(2) NULL"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql = sql & "   PEC nvarchar (255)  NULL"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql = sql & "   RegimeFiscale nvarchar (4)  NULL"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql = sql & "   RegimeFisco nvarchar (100) NULL"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql = sql & "   StatoLiquidazione nvarchar (2) NOT NULL Default 'LN'"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql = sql & "   AttivitaIG ntext NULL "
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql = sql & "   SezioneRU ntext NULL"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql = sql & "   Sedi ntext NULL"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql = sql & "   Attivita ntext NULL"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        ' OrganoGoverno receives the same 'LN' default that StatoLiquidazione uses.
        sql = sql & "   OrganoGoverno nvarchar (100) NOT NULL Default 'LN'"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql = sql & "   RappresentanteLegale nvarchar (100) NULL "
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql = sql & "   CFRappresentanteLegale nvarchar(16) NULL "
        cn.Execute(sql)

        ' These UPDATEs give the defaults to rows still holding NULL, which covers the case where
        ' the column existed before and the ADD above failed.
        sql = " UPDATE datiazienda SET SocioUnico =0 WHERE SocioUnico IS NULL"
        cn.Execute(sql)

        sql = " UPDATE datiazienda SET StatoLiquidazione = 'LN' WHERE StatoLiquidazione IS NULL"
        cn.Execute(sql)

        sql = " UPDATE datiazienda SET  OrganoGoverno= 'LN' WHERE OrganoGoverno IS NULL"
        cn.Execute(sql)

    End Sub
    ''' <summary>
    ''' Lists every table the synchronisation form can offer, one call per table. Calling it again
    ''' is harmless because AggiungiTabelleSynchro skips names already stored.
    ''' </summary>
    Public Sub CaricaTabelleSynchro()
        AggiungiTabelleSynchro("AreaBilOng", "Area Bilancio")
        AggiungiTabelleSynchro("AreaBilProgetti", "Area Bilancio per Progetti")
        AggiungiTabelleSynchro("AreeBilanci", "Aree Bilanci")
        AggiungiTabelleSynchro("AreeGeografiche", "Aree Geografiche")
        AggiungiTabelleSynchro("AreeGeograficheSede", "Aree Geografiche Sede")

        AggiungiTabelleSynchro("BilancioMastri", "Mastri dei Conti")
        AggiungiTabelleSynchro("BudgetRiepilogo", "Riepilogo Valori Budget")
        AggiungiTabelleSynchro("BustePagaLocoLocalCharges", "Local Charges Buste Paga Loco")
        AggiungiTabelleSynchro("cambi", "Cambi")
        AggiungiTabelleSynchro("CambiDiretti", "Cambi Diretti")
        AggiungiTabelleSynchro("CambiFissi", "Cambi Fissi")
        AggiungiTabelleSynchro("CambiInfoEuro", "Cambi InfoEuro")
        AggiungiTabelleSynchro("CambiUic", "Cambi Ufficiali Banca Centrale")
        AggiungiTabelleSynchro("CambiUn", "Cambi Un")

        AggiungiTabelleSynchro("Cespiti", "Cespiti")
        AggiungiTabelleSynchro("comuni", "Comuni")
        AggiungiTabelleSynchro("CondizioniPagamento", "Condizioni di Pagamento")

        AggiungiTabelleSynchro("contatti", "Debitori e Creditori")
        AggiungiTabelleSynchro("ContattiRaggruppa", "Debitori e Creditori - Raggruppamento codici")
        AggiungiTabelleSynchro("ContattiSedi", "Debitori e Creditori delle Sedi")

        ' The stored description differs from the table name here: Conti is listed as Budget
        ' Lines.
        AggiungiTabelleSynchro("Conti", "Budget Lines")
        AggiungiTabelleSynchro("ContiBadge", "Conti Badge")
        AggiungiTabelleSynchro("ContiDipendenze", "Elenco Conti delle Sedi")
        AggiungiTabelleSynchro("ContiForfait", "Conti Forfait")
        AggiungiTabelleSynchro("ContiOneriStruttura", "Conti Oneri Struttura")
        AggiungiTabelleSynchro("ControlloProceduraAcquisti", "Cespiti - Controllo Procedura Acquisti")

        AggiungiTabelleSynchro("datereport", "Date report")
        AggiungiTabelleSynchro("dizionario", "Dizionario")

        AggiungiTabelleSynchro("Elencocoordinamenti", "Elenco coordinamenti")
        AggiungiTabelleSynchro("elencosedi", "Elenco sedi")

        AggiungiTabelleSynchro("finanziatore", "finanziatore")
        AggiungiTabelleSynchro("funzione", "Funzione Staff")

        AggiungiTabelleSynchro("gruppicoge", "Piano dei Conti")

        AggiungiTabelleSynchro("info_amministrative", "Info amministrative")

        AggiungiTabelleSynchro("partitadoppiaCollegate", "Partita doppia - Fonte Inserimento")
        AggiungiTabelleSynchro("PartitaDoppiaRipartizioni", "Partita Doppia - Ripartizioni")
        AggiungiTabelleSynchro("ProgetiTipoSpesa", "Progeti Tipo di Spesa")
        AggiungiTabelleSynchro("progetti", "Progetti")
        AggiungiTabelleSynchro("progettiarchivio", "Progetti - Archivio")
        AggiungiTabelleSynchro("ProgettiDipendenze", "Progetti - Dipendenze")
        AggiungiTabelleSynchro("ProgettiReports", "Progetti - Reports")
        AggiungiTabelleSynchro("ProgettiSedi", "Progetti per Sedi")

        AggiungiTabelleSynchro("stati", "Stati")

        AggiungiTabelleSynchro("tipo_infoamministrative", "Info Amministrative - Tipo")
        AggiungiTabelleSynchro("transfershq", "Transfers")

        AggiungiTabelleSynchro("valute", "Valute")

        AggiungiTabelleSynchro("ZoneGeografiche", "Zone Geografiche")

    End Sub
    ''' <summary>
    ''' Finds transfers of the current sede whose numerotransazionedc equals the NumeroTransazione
    ''' of a transfer of the same sede, and gives each a new number from
    ''' AggiornaProgressivoPrimaNota.
    ''' </summary>
    Public Sub AggNumeroDC()
        Dim NumeroL As Double
        On Error Resume Next
        sql = " SELECT  "
        sql = sql & vbCrLf & " ID"
        sql = sql & vbCrLf & " , NumeroTransazione"
        sql = sql & vbCrLf & " , numerotransazionedc"
        sql = sql & vbCrLf & " , IdSede"
        sql = sql & vbCrLf & " , IdSede1"
        sql = sql & vbCrLf & " , idSedeLocale"

        sql = sql & vbCrLf & " FROM Transfershq"
        sql = sql & vbCrLf & " WHERE  "
        ' Id_sedeGlobale is concatenated as it is, so it has to be numeric for the WHERE clause to
        ' parse.
        sql = sql & vbCrLf & " (IdSede1 =" & Id_sedeGlobale & " ) "
        sql = sql & vbCrLf & " AND (DCambio=0)"
        ' Inside the subquery, the unqualified IdSede1 and NumeroTransazione belong to alias T,
        ' while Transfershq. refers to the outer row. For example, a row with numerotransazionedc
        ' = 40 is selected when any row of the same IdSede1 has NumeroTransazione = 40.
        sql = sql & vbCrLf & " AND EXISTS"
        sql = sql & vbCrLf & "     (SELECT  NumeroTransazione"
        sql = sql & vbCrLf & "       FROM    Transfershq AS T"
        sql = sql & vbCrLf & "       WHERE  (IdSede1 =  Transfershq.IdSede1) "
        sql = sql & vbCrLf & "       AND (NumeroTransazione = Transfershq.numerotransazionedc))"
        ' The keyset, pessimistic cursor lets each row be updated in place through the recordset
        ' while the loop walks it.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While rrcd1.EOF = False
            ' The value left in NumeroL after the call is written to the current row, so each
            ' selected row gets whatever number the call produces at that moment.
            AggiornaProgressivoPrimaNota(NumeroL)
            rrcd1.Fields("numerotransazionedc").Value = NumeroL
            rrcd1.Update()
            rrcd1.MoveNext()
        End While
        ' rrcd1 is shared with other routines and must be closed here so the next routine can open
        ' it again.
        rrcd1.Close()
    End Sub
    ''' <summary>
    ''' Drops CambiaDiretto and creates it empty, so any rows it held are lost. UpdateTables runs
    ''' this only while its flag is unset. If the table is absent, the failing DROP is skipped.
    ''' </summary>
    Public Sub CreaNewTabellaCambi()
        On Error Resume Next
        sql = "DROP TABLE  CambiaDiretto"
        cn.Execute(sql)

        sql = "CREATE TABLE  CambiaDiretto("
        sql = sql & vbCrLf & "ID int NOT NULL  IDENTITY(1,1) "
        sql = sql & vbCrLf & ",IdProgetto int NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & ",IdSede int NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & ",Inizio smalldatetime NULL"
        sql = sql & vbCrLf & ",Fine smalldatetime NULL"
        sql = sql & vbCrLf & ",IsoValuta nvarchar (10)  NULL"
        sql = sql & vbCrLf & ",IsoValutaR nvarchar (10)  NULL"
        sql = sql & vbCrLf & ",IdValuta int NULL"
        sql = sql & vbCrLf & ",IdValutaR int NULL"
        sql = sql & vbCrLf & ",Tasso Float NULL"
        sql = sql & vbCrLf & ",TassoBase Float  NOT NULL  DEFAULT (0)"
        ' Dividi defaults to 1 and TassoBase to 0, so rows inserted without these columns get
        ' those values.
        sql = sql & vbCrLf & ",Dividi bit Not NULL  DEFAULT (1)"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Against the synchronisation database, keeps one AreaBilProgetti row per project and deletes
    ''' the rest, then adds the ETS-related columns and zero defaults to both databases or only to
    ''' the synchronisation one, statement by statement.
    ''' </summary>
    Public Sub AlterTable4EtsSynchro()
        Dim Idprogetto As Double
        On Error Resume Next
        sql = " SELECT     "
        sql = sql & vbCrLf & "Idprogetto, IdAreaBil"
        ' The same count subquery appears in the SELECT list and in the WHERE clause; only
        ' projects with more than one AreaBilProgetti row are returned.
        sql = sql & vbCrLf & ", (SELECT     COUNT(Idprogetto) AS Expr1"
        sql = sql & vbCrLf & "                            FROM         AreaBilProgetti AS P"
        sql = sql & vbCrLf & "                            WHERE      (Idprogetto =AreaBilProgetti.Idprogetto)) AS Expr1"
        sql = sql & vbCrLf & "FROM        AreaBilProgetti"
        sql = sql & vbCrLf & "WHERE     ((SELECT     COUNT(Idprogetto) AS Expr1"
        sql = sql & vbCrLf & "                         FROM         AreaBilProgetti AS P"
        sql = sql & vbCrLf & "                         WHERE     (Idprogetto = AreaBilProgetti.Idprogetto)) > 1)"
        ' Sorting by project and then area makes the first row of each project the one with the
        ' lowest IdAreaBil. For example, project 7 with areas 1, 3 and 4 keeps area 1 and loses 3
        ' and 4.
        sql = sql & vbCrLf & "ORDER BY IdProgetto, IdAreaBil"
        rrcd1.Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = False Then
            ' The first row's project is remembered and the row is skipped, so it survives.
            Idprogetto = rrcd1.Fields("idprogetto").Value
            rrcd1.MoveNext()
            While rrcd1.EOF = False
                ' Each later row of the same project is deleted; the first row of a new project
                ' becomes the one kept.
                If Idprogetto = rrcd1.Fields("idprogetto").Value Then
                    rrcd1.Delete()
                    If rrcd1.EOF = True Then Exit While
                    ' From here, a failing MoveNext jumps to L0 instead of being skipped, which
                    ' ends the loop.
                    On Error GoTo L0
                    rrcd1.MoveNext()
                Else
                    Idprogetto = rrcd1.Fields("idprogetto").Value
                    rrcd1.MoveNext()
                End If
            End While
        End If
L0:
        ' On Error GoTo -1 clears the error taken by the jump to L0, so Resume Next can take
        ' effect again for the schema statements below.
        On Error GoTo -1
        On Error Resume Next
        rrcd1.Close()
        On Error Resume Next
        ' Most statements from here run on both cn_Synchro and cn; each one that fails, for
        ' example because a column already exists, is skipped.
        sql = "Alter table partitadoppia add   [ReportLocked] [bit] NULL"
        cn_Synchro.Execute(sql)
        cn.Execute(sql)
        sql = "UPDATE PartitaDoppia set ReportLocked=0 where ReportLocked IS NULL "
        cn_Synchro.Execute(sql)
        cn.Execute(sql)
        ' On a database that does not yet have EtsLocked, this UPDATE fails and is skipped; the
        ' column is added further down, and the update is repeated on cn_Synchro afterwards.
        sql = "UPDATE PartitaDoppia set EtsLocked=0 where EtsLocked IS NULL "
        cn_Synchro.Execute(sql)
        cn.Execute(sql)

        sql = "UPDATE PartitaDoppiaExtra set EtsLocked=0 where EtsLocked IS NULL "
        cn_Synchro.Execute(sql)
        cn.Execute(sql)

        sql = "Alter table Progetti add [DateReportLocked] [smalldatetime] NULL"
        cn_Synchro.Execute(sql)
        cn.Execute(sql)

        sql = "Alter table Progetti add IdAreaBilEts numeric(3,1) NULL"
        cn_Synchro.Execute(sql)
        cn.Execute(sql)

        sql = "Alter table partitadoppia add  NrPr nvarchar(20) NULL"
        cn_Synchro.Execute(sql)
        cn.Execute(sql)

        sql = "Alter TABLE Sede Add Id_Source INT NULL"
        cn_Synchro.Execute(sql)
        cn.Execute(sql)

        ' IdMacroEts is added to macroconticoge on the synchronisation database only.
        sql = "ALTER TABLE macroconticoge ADD IdMacroEts int NULL "
        cn_Synchro.Execute(sql)

        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & "  IDMacroP int NULL "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IDModuloP int NULL "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IDAreaBilP Numeric(3,1) NULL "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IDQuadroP int NULL "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IdBilETSP int NULL "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IdEconP int NULL "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IDGruppiP nvarchar(25) NULL "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        ' The NOT NULL form with default 0 is tried first. If it fails, the nullable form is
        ' tried, and the UPDATE that follows sets any remaining NULLs to 0. Both forms run on
        ' cn_Synchro only.
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & "  EtsLocked Bit Not NULL Default (0)"
        cn_Synchro.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & "  EtsLocked Bit  NULL "
        cn_Synchro.Execute(sql)

        sql = "UPDATE PartitaDoppia set EtsLocked=0 where EtsLocked IS NULL "
        cn_Synchro.Execute(sql)


        'Poi aggiorno la PartitaDoppiaExtra
        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        ' In SQL Server one ALTER adding several columns fails as a whole if any of them exists,
        ' so on cn the single-column ADDs below add each column that is still missing. On
        ' cn_Synchro only this combined form runs.
        sql = sql & vbCrLf & "  IDMacroP int NULL "
        sql = sql & vbCrLf & " , IDModuloP int NULL "
        sql = sql & vbCrLf & " , IDAreaBilP Numeric(3,1) NULL "
        sql = sql & vbCrLf & " , IDQuadroP int NULL "
        sql = sql & vbCrLf & " , IDGruppiP nvarchar(25) NULL "
        cn_Synchro.Execute(sql)
        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & "  IDMacroP int NULL "
        sql = sql & vbCrLf & " , IDModuloP int NULL "
        sql = sql & vbCrLf & " , IDAreaBilP Numeric(3,1) NULL "
        sql = sql & vbCrLf & " , IDQuadroP int NULL "
        sql = sql & vbCrLf & " , IDGruppiP nvarchar(25) NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & "  IDMacroP int NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & " IDModuloP int NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & " IdBilETSP int NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & " IdEconP int NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & " IDAreaBilP Numeric(3,1) NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & " IDQuadroP int NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & " IDGruppiP nvarchar(25) NULL "
        cn.Execute(sql)

        ' The GruppiCoge, CONTI, AreaBilOng, AreaBilProgetti and GruppiCogeRiclCee additions from
        ' here run on the synchronisation database only.
        sql = "ALTER TABLE GruppiCoge add IdQuadro int NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE GruppiCoge add IdAreaBil int NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE GruppiCoge add IDBilCee  int NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE GruppiCoge add IdBilETS   int NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE GruppiCoge add IDEcon   int NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE GruppiCoge add IDAreaOng  Numeric(3,1) NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE CONTI add IdAreaBil   INT NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE CONTI add IdQuadro   INT NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE CONTI add IdAreaEts   Numeric(3,1) NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE CONTI add IdGruppiEts   nvarchar(25) NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE CONTI add IdBilETS   INT NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE CONTI add IdEcon  INT NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE AreaBilOng add IdAreaEts   Numeric(3,1) NULL"
        cn_Synchro.Execute(sql)

        sql = " ALTER TABLE   AreaBilProgetti ADD "
        sql = sql & vbCrLf & "IdAreaEts   Numeric(3,1) NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE GruppiCogeRiclCee add  Ledger nvarchar (255)  NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE GruppiCogeRiclCee add  Master nvarchar (255)  NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE GruppiCogeRiclCee add  IdGruppoC1 nvarchar(25) NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE GruppiCogeRiclCee add  IdGruppoC2 nvarchar(25) NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE GruppiCogeRiclCee add  IdGruppoC3 nvarchar(25) NULL"
        cn_Synchro.Execute(sql)

        ' Repeats the IdAreaBilEts addition made earlier on both connections; on cn_Synchro it
        ' fails when that column already exists and the error is skipped.
        sql = "alter table progetti ADD   IdAreaBilEts numeric(3, 1) NULL"
        cn_Synchro.Execute(sql)
    End Sub
    ''' <summary>
    ''' Rebuilds the AbilitaTabs lookup from scratch: drops it if present, creates it, and inserts
    ''' 27 fixed rows that give each tab of the I_PD and I_PD_fondi forms a label in five languages
    ''' and HQ/Loco bits. No handler here, so an error returns to UpdateTables and the remaining
    ''' statements of this routine do not run.
    ''' </summary>
    Private Sub AbilitaTabPd2()
        cn.Execute("IF Exists (select  TABLE_NAME FROM INFORMATION_SCHEMA.TABLES where TABLE_NAME ='AbilitaTabs') DROP TABLE AbilitaTabs")
        ' Right after the DROP the table is absent, so this IF NOT EXISTS holds whenever the DROP
        ' succeeded.
        sql = " IF NOT Exists (select  TABLE_NAME FROM INFORMATION_SCHEMA.TABLES where TABLE_NAME ='AbilitaTabs') Create Table AbilitaTabs"
        sql = sql & vbCrLf & "  (Id Int Null"
        ' Nform and TabName are limited to 12 characters; the longest values inserted,
        ' 'I_PD_fondi' and 'TabPage25', fit.
        sql = sql & vbCrLf & " , Nform NvarChar (12) NULL"
        sql = sql & vbCrLf & " , TabName NvarChar (12) NULL"
        sql = sql & vbCrLf & " , IT NvarChar (100) NULL"
        sql = sql & vbCrLf & " , EN NvarChar (100) NULL"
        sql = sql & vbCrLf & " , ES NvarChar (100) NULL"
        sql = sql & vbCrLf & " , FR NvarChar (100) NULL"
        sql = sql & vbCrLf & " , PO NvarChar (100) NULL"
        ' HQ and Loco default to 1, but every inserted row supplies both. For example, row 2 sets
        ' HQ = 1 and Loco = 0.
        sql = sql & vbCrLf & " , HQ Bit NOT Null Default 1"
        sql = sql & vbCrLf & " , Loco Bit NOT Null Default 1)"
        cn.Execute(sql)
        sql = " INSERT INTO AbilitaTabs"
        sql = sql & vbCrLf & "  (Id"
        sql = sql & vbCrLf & " , Nform"
        sql = sql & vbCrLf & " , TabName"
        sql = sql & vbCrLf & " , IT"
        sql = sql & vbCrLf & " , EN"
        sql = sql & vbCrLf & " , ES"
        sql = sql & vbCrLf & " , FR"
        sql = sql & vbCrLf & " , PO"
        sql = sql & vbCrLf & " , HQ"
        sql = sql & vbCrLf & " , Loco)"
        ' All 27 rows go in one INSERT with a multi-row VALUES list, so one bad row makes the
        ' whole insert fail.
        sql = sql & vbCrLf & "VALUES "
        sql = sql & vbCrLf & " (1,'I_PD','TabPage1','Incasso - Semplice a Semplice','Received - Simple Post','Colecciones Simple a Simple','Collections simples à simples','Coleções Simples a Simples',1,1)"
        sql = sql & vbCrLf & " , (2,'I_PD','TabPage10','Buste Paga  Dipendenti','Pay Slip','Recibo de pago de la sede','Bulletin de paie du siège social','Itália - Folha de Pagamento',1,0)"
        sql = sql & vbCrLf & " , (3,'I_PD','TabPage11','Inserimento Percipienti','Tax Withdrawed Payment','Pago con Retiro de Impuestos','Paiement avec prélèvement fiscal','Pagamento com Retirada Fiscal',1,0)"
        sql = sql & vbCrLf & " , (4,'I_PD','TabPage12','Buste Paga Loco','Local Staff','Personal local','Personnel local','Folha de pagamento nos países',1,1)"
        sql = sql & vbCrLf & " , (5,'I_PD','TabPage17','Acquisto Valuta','Currency purchase','Compra de divisas','Achat de devises','Compra de moeda',1,0)"
        sql = sql & vbCrLf & " , (6,'I_PD','TabPage2','Trasferimenti a Progetti','Transfers to Project','Transferencias a Proyecto','Transferts vers le projet','Transferências para Projeto',1,0)"
        sql = sql & vbCrLf & " , (7,'I_PD','TabPage20','Prelievo in Banca','Bank Withdrawal','Retiro bancario','Retrait bancaire','Retirada Bancária',1,1)"
        sql = sql & vbCrLf & " , (8,'I_PD','TabPage3','Trasferimenti a Partner','Transfers to Partner','Transferencias a Socio','Transferts au partenaire','Transferências para Parceiro',1,1)"
        sql = sql & vbCrLf & " , (9,'I_PD','TabPage4','Percipienti Semplificato','Tax Withdrawed Payment - Simplified','Pago con Retiro de Impuestos - Simple','Paiement avec prélèvement fiscal - Simples','Pagamento com Retirada Fiscal - Simples',1,1)"
        sql = sql & vbCrLf & " , (10,'I_PD','TabPage5','Contabilità - Partita Doppia','Bookkeeping - Double Entry','Contabilidad - partida doble','Comptabilité - partie double','Escrituração Dupla Partida',1,1)"
        ' The apostrophe in the French label is written as a backquote, which avoids the quote
        ' that would close the SQL string.
        sql = sql & vbCrLf & " , (11,'I_PD','TabPage6','Incasso da Donatore Privato','Cash from private donor','Efectivo de donante privado','Argent provenant d`un donateur privé','Dinheiro de doador privado',1,1)"
        sql = sql & vbCrLf & " , (12,'I_PD','TabPage7','Anticipi allo staff','Advance for Staff','Anticipo para el personal','Avance pour le personnel','Adiantamento para Funcionários',1,1)"
        sql = sql & vbCrLf & " , (13,'I_PD','TabPage8','Pagamento Semplice a Semplice','Payment - Simple Post','Pago - Entrada simple','Paiement - Saisie simple','Pagamento - Entrada simples',1,1)"
        sql = sql & vbCrLf & " , (14,'I_PD','TabPage9','Giroconto','Diversion','Desviación','Diversion','Desvio',1,1)"
        sql = sql & vbCrLf & " , (15,'I_PD_fondi','TabPage1','Prestiti a Progetti','Loans to Projects','Préstamos para proyectos','Prêts pour projets','Empréstimos para Projetos',1,1)"
        sql = sql & vbCrLf & " , (16,'I_PD_fondi','TabPage14','Firma Progetto','Project Subscription','Suscripción del proyecto','Souscription de projet','Assinatura do projeto',1,1)"
        sql = sql & vbCrLf & " , (17,'I_PD_fondi','TabPage15','Incasso Donor HQ','Cash from Donor HQ','En la sede Efectivo del donante','Au siège Cash du donateur','Na sede Dinheiro do doador',1,0)"
        sql = sql & vbCrLf & " , (18,'I_PD_fondi','TabPage16','Incasso Donor Loco','Cash from Donor on Field','Efectivo de un donante en el campo ','Cash du donateur dans les pays','Dinheiro do doador nos países',1,1)"
        sql = sql & vbCrLf & " , (19,'I_PD_fondi','TabPage17','Acquisto Valuta','Purchase Of Currency','Compra de moneda','Achat de devises','Compra de Moeda',1,0)"
        sql = sql & vbCrLf & " , (20,'I_PD_fondi','TabPage18','Transfers dalla Sede','Transfer of Currency','Transferencia de moneda','Transfert de devises','Transferência de Moeda',1,0)"
        sql = sql & vbCrLf & " , (21,'I_PD_fondi','TabPage19','Ricezione Fondi','Transfers received','Transferencias recibidas','Virements reçus','transferências recebidas',1,1)"
        sql = sql & vbCrLf & " , (22,'I_PD_fondi','TabPage20','Cambio Valuta / Invio tra Pr','Change of Currency/ Transfer to Pr.','Cambio de Moneda/ Transferencia a Pr.','Changement de devise/Transfert sur Pr.','Mudança de Moeda/ Transferência Pr.',1,1)"
        sql = sql & vbCrLf & " , (23,'I_PD_fondi','TabPage21','Rimborsi a ONG','Refund to NGO','Reembolso a ONG','Remboursement à ONG','Reembolsar a ONG',1,1)"
        sql = sql & vbCrLf & " , (24,'I_PD_fondi','TabPage22','Invio fondi ad HQ','Funds sent to HQ','Fondos enviados a la sede','Fonds envoyés au siège','Fundos enviados para a sede',1,1)"
        sql = sql & vbCrLf & " , (25,'I_PD_fondi','TabPage23','Compensazioni tra progetti','Compensation','Compensación entre proyectos','Compensation entre projets','Compensação Entre Projetos',1,1)"
        sql = sql & vbCrLf & " , (26,'I_PD_fondi','TabPage25','Prestito tra sedi','Loan tbetween Branches','Préstamo entre Sucursales','Prêt entre agences','Empréstimo entre Filiais',1,1)"
        sql = sql & vbCrLf & " , (27,'I_PD_fondi','TabPage2','Prestiti/Rimb.a ONG Ricevuti','Loans/ Reimb.to HQ received','Prêts reçus','Fonds reçus des succursales','Fundos recebidos das Filiais',1,1)"
        cn.Execute(sql)

    End Sub

    ''' <summary>
    ''' Creates FattureElettroniche and then tries four ALTER ADDs. Any error jumps to L0, and
    ''' Resume Next continues with the statement after the one that failed, so every statement is
    ''' tried.
    ''' </summary>
    Private Sub CreaFattureElettroniche()
        On Error GoTo L0
        sql = "Create table FattureElettroniche ("
        sql = sql & vbCrLf & "IDNum int NOT NULL  IDENTITY(1,1) "
        sql = sql & vbCrLf & ", Id Int NULL"
        sql = sql & vbCrLf & ", IdPaese nvarchar(2) NULL"
        sql = sql & vbCrLf & ", IdCodice NVarchar(20) NULL"
        sql = sql & vbCrLf & ", FormatoTrasmissione nvarchar(10) NULL"
        sql = sql & vbCrLf & ", CodiceDestinatario nvarchar(50) NULL"
        sql = sql & vbCrLf & ", PartitaIva nvarchar(13) NULL"
        sql = sql & vbCrLf & ", CodiceFiscale nvarchar(16) NULL"
        sql = sql & vbCrLf & ", NomeSocietà nvarchar(50) NULL"
        sql = sql & vbCrLf & ", Indirizzo nvarchar(255) NULL"
        sql = sql & vbCrLf & ", CAP nvarchar(20) NULL"
        sql = sql & vbCrLf & ", Città nvarchar(50) NULL"
        sql = sql & vbCrLf & ", StatoOProvincia nvarchar(20) NULL"
        sql = sql & vbCrLf & ", Nazione nvarchar(2) NULL"
        sql = sql & vbCrLf & ", IdPaesePIVA nvarchar(2) NULL"
        sql = sql & vbCrLf & ", IdParIvaC nvarchar(20) NULL"
        sql = sql & vbCrLf & ", TipoDocumento nvarchar(4) NULL"
        sql = sql & vbCrLf & ", ISOVal nvarchar(4) NULL"
        sql = sql & vbCrLf & ", Data smalldatetime NULL"
        sql = sql & vbCrLf & ", Numero nvarchar(50) NULL"
        sql = sql & vbCrLf & ", ImportoTotaleDocumento Decimal(18,2) NULL"
        sql = sql & vbCrLf & ", Causale nvarchar(250) NULL"
        sql = sql & vbCrLf & ", NumeroLinea Int NULL"
        sql = sql & vbCrLf & ", Descrizione nvarchar(MAX) NULL"
        sql = sql & vbCrLf & ", Quantita Decimal(18,2) NULL"
        sql = sql & vbCrLf & ", PrezzoUnitario Decimal(18,2) NULL"
        sql = sql & vbCrLf & ", PrezzoTotale Decimal(18,2) NULL"
        sql = sql & vbCrLf & ", AliquotaIVA Decimal(4,2) NULL"
        sql = sql & vbCrLf & ", QuotaIVA Decimal(18,2) NULL"
        sql = sql & vbCrLf & ", AliquotaIVAT Decimal(4,2) NULL"
        sql = sql & vbCrLf & ", ImponibileImporto Decimal(18,2) NULL"
        sql = sql & vbCrLf & ", Imposta Decimal(18,2) NULL"
        sql = sql & vbCrLf & ", EsigibilitaIVA nvarchar(5) NULL"
        sql = sql & vbCrLf & ", RiferimentoNormativo nvarchar(100) NULL"
        sql = sql & vbCrLf & ", CondizioniPagamento nvarchar(4) NULL"
        sql = sql & vbCrLf & ", ModalitaPagamento nvarchar(4) NULL"
        sql = sql & vbCrLf & ", DataScadenzaPagamento smalldatetime NULL"
        sql = sql & vbCrLf & ", ImportoPagamento Decimal(18,2) NULL"
        sql = sql & vbCrLf & ", IBAN nvarchar(50) NULL"
        sql = sql & vbCrLf & ", DataTransazione smalldatetime NULL"
        sql = sql & vbCrLf & ", DataReport smalldatetime NULL"
        sql = sql & vbCrLf & ", NumeroFatturaIva INT NULL"
        sql = sql & vbCrLf & ", SezIva INT NULL"
        sql = sql & vbCrLf & ", NumeroTransazione INT NULL"
        sql = sql & vbCrLf & ", IdSede INT NULL"
        sql = sql & vbCrLf & ", IdContatto INT NULL"
        sql = sql & vbCrLf & ", IdValuta INT NULL"
        sql = sql & vbCrLf & ", IdProgettoRendiconto INT NULL"
        sql = sql & vbCrLf & ", IdProgetto INT NULL"
        sql = sql & vbCrLf & ", IdConto INT NULL"
        sql = sql & vbCrLf & ", IdGruppo INT NULL"
        sql = sql & vbCrLf & ", IdContoIva INT NULL"
        sql = sql & vbCrLf & ", IdTraiva INT NULL"
        sql = sql & vbCrLf & ", IdSedeComp INT NULL"
        sql = sql & vbCrLf & ", IdSedeAmm INT NULL"
        sql = sql & vbCrLf & ", IdPagamento INT NULL"
        sql = sql & vbCrLf & ", TipoIva nvarchar(2) NULL"
        sql = sql & vbCrLf & ", QuotaDeduzione  float" & vbTab & "NULL"
        ' Deducibile and QuotaIvaDed are in the CREATE and also in the ALTERs below. On a new
        ' table the two matching ALTERs fail and are skipped; on a table created without them, the
        ' CREATE fails and the ALTERs add them.
        sql = sql & vbCrLf & ", Deducibile  Bit Not Null Default 1"
        sql = sql & vbCrLf & ", QuotaIvaDed  Decimal(18,2) NULL"
        sql = sql & vbCrLf & "   )"
        On Error GoTo L0
        cn.Execute(sql)


        sql = "ALTER table FattureElettroniche ADD"
        sql = sql & vbCrLf & " Deducibile  Bit Not Null Default 1"
        cn.Execute(sql)


        sql = "ALTER table FattureElettroniche ADD"
        sql = sql & vbCrLf & " QuotaIvaDed  Decimal(18,2) NULL"
        cn.Execute(sql)


        ' IdContattoBadge and Badge are added only through ALTER, so they exist both on new tables
        ' and on older ones.
        sql = "ALTER table FattureElettroniche ADD"
        sql = sql & vbCrLf & " IdContattoBadge  int NULL"
        cn.Execute(sql)

        sql = "ALTER table FattureElettroniche ADD"
        sql = sql & vbCrLf & " Badge  NVarchar(20) NULL"
        cn.Execute(sql)

        Exit Sub
L0:
        Resume Next

    End Sub

    ''' <summary>
    ''' Creates PartitaDoppiaUsers. Upd is NOT NULL with no default, so every insert into this table
    ''' must supply it. A repeated call fails on the existing table and Resume Next ignores it.
    ''' </summary>
    Private Sub CreaPD_users()
        On Error Resume Next

        sql = " CREATE TABLE PartitaDoppiaUsers("
        sql = sql & vbCrLf & " ID int IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & " AccessName nvarchar(255) NULL,"
        sql = sql & vbCrLf & " IdSede int NOT NULL,"
        sql = sql & vbCrLf & " NumeroTransazione int NULL,"
        sql = sql & vbCrLf & " DataCorr smalldatetime NULL,"
        sql = sql & vbCrLf & " Upd bit NOT NULL"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
    End Sub

End Module
