''' <summary>
''' Brings a SQL Server database schema up to date through the shared ADO connection cn, and through
''' cn_Synchro for a second database in the Synchro routines. Most routines run under On Error
''' Resume Next and issue one ALTER TABLE or CREATE TABLE per column or table, so a statement that
''' fails because the object already exists is skipped and the rest still run. After adding columns,
''' several routines set the remaining NULLs to a default so older and newer rows hold the same
''' values. Steps meant to run once are tracked in the flagfatto table: F_EseguitaSP reads a step's
''' SiNo flag, F_EseguoSP sets it, and F_EliminoEseguoSP deletes it. The module-level sql string and
''' the rrcd1 recordset are reused by one routine after another, so each routine rebuilds sql and
''' opens and closes rrcd1 itself.
''' </summary>
Module ModUpdateDb
    ''' <summary>
    ''' Runs the step that creates the balance-closing date table at most once per database. The
    ''' step's flagfatto entry is checked first, and set before the tables are created.
    ''' CreaTabDataChiusuraBilancio suppresses its own errors, so a later call skips the step even
    ''' if a statement inside it failed.
    ''' </summary>
    Public Sub UpdateTables()
        Dim Stringa As String = "CreaTabDataChiusuraBilancio"
        If Not F_EseguitaSP(Stringa) Then
            ' Stringa is passed ByRef to both calls, so it is set to the step name again before
            ' the flag is written. That keeps the name stored in flagfatto the same one
            ' F_EseguitaSP checks.
            Stringa = "CreaTabDataChiusuraBilancio"
            F_EseguoSP(Stringa)
            CreaTabDataChiusuraBilancio()
        End If
        Exit Sub
        Resume Next
    End Sub
    ''' <summary>
    ''' Returns True only when flagfatto holds a row whose Descrizione matches Stringa and whose
    ''' SiNo field is true. It returns False without running a query when IsNothing.IsNt reports the
    ''' input, and it also returns False when no row matches. F_EseguoSP writes the row that this
    ''' function reads.
    ''' </summary>
    Public Function F_EseguitaSP(ByRef Stringa As String) As Boolean
        F_EseguitaSP = False
        If IsNothing.IsNt(Stringa) Then Exit Function
        Dim Rs As New ADODB.Recordset
        With Rs
            ' LIKE is used, so a % or _ in Stringa acts as a wildcard. A name without them, such
            ' as "CreaTabDataChiusuraBilancio", behaves as an equality test under the column's
            ' collation. Single quotes are doubled so a name like A'B stays one literal instead of
            ' ending the SQL string early.
            .Open("select * from flagfatto where Descrizione like '" & Replace(Stringa, "'", "''") & "'", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' No matching row means the step was never recorded. The recordset is closed before
            ' leaving so rrcd-style reuse of the connection is not held by an open cursor.
            If .EOF Then
                .Close()
                Exit Function
            End If
            ' If several rows match, only the first row's SiNo is read. A row that exists with
            ' SiNo false counts as not done.
            If .Fields("SiNo").Value Then
                F_EseguitaSP = True
            End If
            .Close()
        End With
Uscita:
        Exit Function
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Marks a step as done. It opens the matching flagfatto rows, appends a row named Stringa when
    ''' none exists, then sets SiNo to True and saves. A keyset cursor with pessimistic locking lets
    ''' the row be edited in place through the recordset. As in F_EseguitaSP, empty input per
    ''' IsNothing.IsNt does nothing.
    ''' </summary>
    Public Sub F_EseguoSP(ByRef Stringa As String)
        If IsNothing.IsNt(Stringa) Then Exit Sub
        Dim Rs As New ADODB.Recordset
        With Rs
            .Open("select * from flagfatto where Descrizione like '" & Replace(Stringa, "'", "''") & "'", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                ' AddNew positions the recordset on the new record, so the assignments that follow
                ' fill that record rather than an existing one.
                .AddNew()
                .Fields("descrizione").Value = Stringa
            End If
            ' This runs on both paths. On an existing row it edits the first matching row, and on
            ' a new row it completes the insert. Update then writes whichever one is current.
            .Fields("SiNo").Value = True
            .Update()
            .Close()
        End With
    End Sub
    ''' <summary>
    ''' Deletes every flagfatto row whose Descrizione matches Stringa, so F_EseguitaSP returns False
    ''' afterwards and the step will run again. Because of LIKE, a name containing % or _ can remove
    ''' more than one step's row.
    ''' </summary>
    Public Sub F_EliminoEseguoSP(ByRef Stringa As String)
        If IsNothing.IsNt(Stringa) Then Exit Sub
        cn.Execute("Delete from flagfatto where Descrizione like '" & Replace(Stringa, "'", "''") & "'")
    End Sub
    ''' <summary>
    ''' Registers a table name in ElencoTabelleFormSynchro unless it is already listed. The check
    ''' and the insert are sent as one IF NOT EXISTS batch, so they go to the server in a single
    ''' call. Descr is written to both the Descr and IT columns. When the name already exists, the
    ''' call changes nothing, including the existing description.
    ''' </summary>
    Public Sub AggiungiTabelleSynchro(NomeTabella As String, Descr As String)
        On Error GoTo Errore
        ' Unlike the flagfatto helpers, this test uses exact equality, so wildcard characters in
        ' NomeTabella are matched literally.
        sql = "IF NOT EXISTS (Select NomeTabella from [ElencoTabelleFormSynchro] where NomeTabella = '" & Replace(NomeTabella, "'", "''") & "') "
        sql = sql & vbCrLf & " INSERT INTO [ElencoTabelleFormSynchro]   ([NomeTabella], [Descr], [IT]) "
        sql = sql & vbCrLf & " VALUES ('" & Replace(NomeTabella, "'", "''") & "','" & Replace(Descr, "'", "''") & "','" & Replace(Descr, "'", "''") & "')"
        cn.Execute(sql)
Uscita:
        Exit Sub
Errore:
        ' On a failure the error text is shown and execution resumes after the failing statement.
        ' When cn.Execute is the statement that failed, that point is the Exit Sub under Uscita.
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies EuroDepositi and EuroPrelievi into DareRendiconto and AvereRendiconto for
    ''' partitadoppia rows in the Euro currency dated after the balance date. The text returned by
    ''' F_DataBilancio is appended to the WHERE clause as is, so it must already be a valid SQL date
    ''' expression, including any quotes.
    ''' </summary>
    Public Sub AggiornaRendicontoEuro()
        On Error GoTo Uscita
Uscita:
        sql = "update partitadoppia set DareRendiconto = eurodepositi, AvereRendiconto= europrelievi where IsoValuta = 'Euro' and DataTransazione >  " & F_DataBilancio()
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Adds company-data columns to datiazienda and a Code column to Stati, each in its own ALTER
    ''' statement. Under Resume Next, a column that already exists fails only its own statement, and
    ''' the others are still added. The UPDATEs at the end set defaults on rows that are still NULL.
    ''' </summary>
    Public Sub AggDatiAzienda1()
        On Error Resume Next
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
        ' Adding a NOT NULL column with a default makes SQL Server fill existing rows with that
        ' default, here 0. The same holds for StatoLiquidazione and OrganoGoverno, which are
        ' filled with 'LN'.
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
        sql = sql & "   OrganoGoverno nvarchar (100) NOT NULL Default 'LN'"
        cn.Execute(sql)
        sql = " ALTER TABLE datiazienda ADD"
        sql = sql & "   RappresentanteLegale nvarchar (100) NULL "
        cn.Execute(sql)
        sql = " ALTER TABLE datiazienda ADD"
        sql = sql & "   CFRappresentanteLegale nvarchar(16) NULL "
        cn.Execute(sql)
        ' These updates only change anything on databases where the column already existed as
        ' nullable. On a fresh add, the default has already filled every row. AlterTable4Ets
        ' repeats the same three updates.
        sql = " UPDATE datiazienda SET SocioUnico =0 WHERE SocioUnico IS NULL"
        cn.Execute(sql)

        sql = " UPDATE datiazienda SET StatoLiquidazione = 'LN' WHERE StatoLiquidazione IS NULL"
        cn.Execute(sql)
        sql = " UPDATE datiazienda SET  OrganoGoverno= 'LN' WHERE OrganoGoverno IS NULL"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Fills the synchro table list by calling AggiungiTabelleSynchro once per table name. Each
    ''' call is independent and skips names already present, so the routine can be run repeatedly.
    ''' To include another table, add one more call with its name and description.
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
    ''' Adds a Stati row with IdNazionaleStato 'KRI' when none exists, so running the routine again
    ''' does not add a duplicate. Errors are suppressed, so a failure leaves Stati unchanged without
    ''' notice.
    ''' </summary>
    Public Sub AggiungiKRI()
        On Error Resume Next
        Dim Id_stato As Double = 0

        With rrcd1
            .Open("select Max(IdStato) AS IdStato from Stati ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                Id_stato = .Fields(0).Value
            End If
            .Close()
            ' This lookup is what makes the insert conditional. When a 'KRI' row is found, the
            ' block is skipped and the existing row is not edited.
            .Open("select * from Stati where IdNazionaleStato='KRI'", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields("IdNazionaleStato").Value = Id_stato + 1
                .Fields("DescStato").Value = "Kurdistan Iraq"
                ' A field holds the value assigned to it last, so IdNazionaleStato is saved as
                ' "KRI". That matches the lookup above, which lets a later run find the row.
                .Fields("IdNazionaleStato").Value = "KRI"
                .Fields("IsoValuta").Value = "IQD"
                .Fields("DataIstituzioneStato").Value = "01/01/2021"
                .Fields("Area").Value = "Asia"
                .Update()
            End If
            .Close()
        End With
    End Sub
    ''' <summary>
    ''' Adds IdAreaBilEts to progetti, then fills it from AreaBilProgetti with the highest IdAreaEts
    ''' among the project's rows. For example, a project whose rows hold 1.2 and 2.1 receives 2.1.
    ''' Projects with no rows stay NULL, because MAX over no rows is NULL.
    ''' </summary>
    Public Sub AlterProgettiIdAreaBIL()
        On Error Resume Next
        sql = "alter table progetti ADD "
        sql = sql & " IdAreaBilEts numeric(3, 1) NULL"
        cn.Execute(sql)
        ' Only rows still NULL are filled, so values already set, by hand or by an earlier run,
        ' are kept. numeric(3,1) holds values up to 99.9.
        sql = "UPDATE progetti set  IdAreaBilEts = (select Max(IdAreaEts) from AreaBilProgetti where idprogetto= progetti.id) WHERE IdAreaBilEts IS NULL"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Adds the OnHold flag to DonazioniRicevute. The NOT NULL default 0 fills existing rows, and
    ''' the UPDATE covers a copy where the column was created as nullable.
    ''' </summary>
    Public Sub AddSadOnHold()
        On Error Resume Next
        sql = "alter table DonazioniRicevute ADD "
        sql = sql & " OnHold Bit Not  NULL Default 0"
        cn.Execute(sql)
        sql = "UPDATE DonazioniRicevute set  OnHold = 0 where OnHold IS NULL"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Adds the nullable idgruppoCp column to NoteDiDebito. If the column already exists, the error
    ''' is ignored.
    ''' </summary>
    Public Sub AddColNoteDebito()
        On Error Resume Next
        sql = "ALTER TABLE [NoteDiDebito] ADD "
        sql = sql & vbCrLf & "  [idgruppoCp] [int] NULL"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Adds each column in its own statement, so an idProgetto that already exists does not stop
    ''' idProgettoCp from being added.
    ''' </summary>
    Public Sub AddColNoteDebito1()
        On Error Resume Next
        sql = "ALTER TABLE [NoteDiDebito] ADD "
        sql = sql & vbCrLf & "  [idProgetto] [int] NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE [NoteDiDebito] ADD "
        sql = sql & vbCrLf & "  [idProgettoCp] [int] NULL"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Rebuilds TabellaUilityConti so it keeps only ids below 10, with one row per (id,
    ''' Descrizione) pair holding the smallest Lunghezza. It copies into Tmp_TabellaUilityConti,
    ''' drops the original and renames the copy. For example, (3,5,'A'), (3,2,'A') and (12,1,'B')
    ''' become the single row (3,2,'A').
    ''' </summary>
    Private Sub CompactUtilityConti()
        On Error Resume Next
        sql = "CREATE TABLE  Tmp_TabellaUilityConti ("
        sql = sql & vbCrLf & "id int NULL,"
        sql = sql & vbCrLf & "Lunghezza int NULL,"
        sql = sql & vbCrLf & "Descrizione varchar(50) NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        sql = "INSERT INTO  Tmp_TabellaUilityConti ("
        sql = sql & vbCrLf & "id ,"
        sql = sql & vbCrLf & "Lunghezza ,"
        sql = sql & vbCrLf & "Descrizione "
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "SELECT"
        sql = sql & vbCrLf & "id ,"
        sql = sql & vbCrLf & "Min(Lunghezza) ,"
        sql = sql & vbCrLf & "Descrizione "
        sql = sql & vbCrLf & "FROM TabellaUilityConti"
        sql = sql & vbCrLf & "WHERE id < 10"
        sql = sql & vbCrLf & "GROUP BY"
        sql = sql & vbCrLf & "id ,"
        sql = sql & vbCrLf & "Descrizione "
        cn.Execute(sql)

        ' The original must be dropped before sp_rename, because the rename fails while an object
        ' with the target name still exists.
        sql = "DROP TABLE TabellaUilityConti"
        cn.Execute(sql)
        sql = "EXECUTE sp_rename N'Tmp_TabellaUilityConti', N'TabellaUilityConti', 'OBJECT'"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Adds a nullable DataBlocco date to both donation tables in separate statements, so one
    ''' existing column does not stop the other.
    ''' </summary>
    Private Sub AddDataBlocco()
        On Error Resume Next
        sql = "ALTER TABLE DonazioniAperte ADD DataBlocco smalldatetime null"
        cn.Execute(sql)
        sql = "ALTER TABLE DonazioniRicevute ADD DataBlocco smalldatetime null"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Adds TotalCost to three payslip tables, then creates PSlip_CostRecoveryByContract. A new
    ''' table gets TotMesi, Mesi and Quota at creation. AddNrMesiCR adds those three columns to
    ''' tables created without them.
    ''' </summary>
    Private Sub AddColPslip()
        On Error Resume Next
        sql = "ALTER TABLE PSlip_StaffContract"
        sql = sql & vbCrLf & "ADD TotalCost Decimal(18,2) Null"
        cn.Execute(sql)
        sql = "ALTER TABLE PSlip_StaffResume"
        sql = sql & vbCrLf & "ADD TotalCost Decimal(18,2) Null"
        cn.Execute(sql)
        sql = "ALTER TABLE PSlip_StaffResumeByContract"
        sql = sql & vbCrLf & "ADD TotalCost Decimal(18,2) Null"
        cn.Execute(sql)
        sql = "CREATE TABLE PSlip_CostRecoveryByContract"
        sql = sql & vbCrLf & "("
        ' IdNum is the identity key. Id, IdContract and the other ids are plain nullable ints
        ' filled by the code that writes the table.
        sql = sql & vbCrLf & " IdNum   int  IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & ", Id   int  NULL"
        sql = sql & vbCrLf & ", IdContract Int NULL"
        sql = sql & vbCrLf & ", IdValuta Int NULL"
        sql = sql & vbCrLf & ", S_Date smalldatetime NULL"
        sql = sql & vbCrLf & ", E_Date smalldatetime NULL"
        sql = sql & vbCrLf & ", IdProgetto Int NULL"
        sql = sql & vbCrLf & ", IdContoExp Int NULL"
        sql = sql & vbCrLf & ", CostRate Decimal(18,2) Null"
        sql = sql & vbCrLf & ", TCostRate Decimal(18,2) Null"
        sql = sql & vbCrLf & ", TotalCost Decimal(18,2) Null"
        sql = sql & vbCrLf & ", IdSedeLocale Int NULL"
        sql = sql & vbCrLf & ", TotMesi Int NULL"
        sql = sql & vbCrLf & ", Mesi Int NULL"
        sql = sql & vbCrLf & ", Quota Decimal(18,4) NULL"
        sql = sql & vbCrLf & ")  "
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Adds the BExcl flag to gruppicoge and sets every existing NULL to 0. The column has no
    ''' default, so rows inserted later without a value are NULL until this routine runs again.
    ''' </summary>
    Private Sub AddBexcl()
        On Error Resume Next
        sql = "ALTER TABLE gruppicoge ADD BExcl Bit null"
        cn.Execute(sql)
        sql = "Update      gruppicoge set  BExcl =0 where BExcl is null"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Creates the payslip tables ContatorePSlip, partitadoppiaPSlip and Pslip_Matrix. For an older
    ''' partitadoppiaPSlip, it adds the columns that were defined later. Every statement runs under
    ''' Resume Next, so existing tables and columns are simply skipped.
    ''' </summary>
    Private Sub NewPSlip()
        On Error Resume Next
        sql = "CREATE TABLE ContatorePSlip"
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & "Id int NULL"
        sql = sql & vbCrLf & ", Contatore decimal(18, 2) NULL "
        sql = sql & vbCrLf & ", Label nvarchar(100) NULL"
        sql = sql & vbCrLf & ")  "
        cn.Execute(sql)

        ' The full definition already includes IDContratto, IDBusta, NrRes, Quantita, Prezzo and
        ' NrPr. On a new table, the ALTERs below therefore fail harmlessly, and on a table created
        ' earlier they add whichever of these columns are missing.
        sql = "CREATE TABLE  partitadoppiaPSlip("
        sql = sql & vbCrLf & " IDTransazione int NOT NULL  IDENTITY(1,1) "
        sql = sql & vbCrLf & " ,NumeroTransazionePSlip int NULL"
        sql = sql & vbCrLf & " ,NumeroTransazione int NULL"
        sql = sql & vbCrLf & " ,IdSede int NULL"
        sql = sql & vbCrLf & " ,DataTransazione datetime NULL"
        sql = sql & vbCrLf & " ,DataReport datetime NULL"
        sql = sql & vbCrLf & " ,idgruppo int NULL"
        sql = sql & vbCrLf & " ,IDConto int NULL"
        sql = sql & vbCrLf & " ,IDContatto int NULL"
        sql = sql & vbCrLf & " ,Badge nvarchar (20)  NULL"
        sql = sql & vbCrLf & " ,IdProgetto int NULL"
        sql = sql & vbCrLf & " ,idprogettorendiconto int NULL"
        sql = sql & vbCrLf & " ,IdSedeCompetenza int NULL"
        sql = sql & vbCrLf & " ,IdSedeAmm int NULL"
        sql = sql & vbCrLf & " ,Description nvarchar (60)  NULL"
        sql = sql & vbCrLf & " ,Ref_Nr nvarchar (50)  NULL"
        sql = sql & vbCrLf & " ,IdValuta int NULL"
        sql = sql & vbCrLf & " ,ImportoDepositi Decimal (18,2) NULL "
        sql = sql & vbCrLf & " ,ImportoPrelievi Decimal (18,2) NULL "
        sql = sql & vbCrLf & " ,EuroDepositi Decimal (18,2) NULL "
        sql = sql & vbCrLf & " ,EuroPrelievi Decimal (18,2) NULL "
        sql = sql & vbCrLf & " ,IsoValuta nvarchar (5)  NULL"
        sql = sql & vbCrLf & " ,TassoCambio numeric (19, 6)  NULL"
        sql = sql & vbCrLf & " ,DareRendiconto DECIMAL (18,2)  NULL"
        sql = sql & vbCrLf & " ,AvereRendiconto DECIMAL (18,2)  NULL"
        sql = sql & vbCrLf & " ,Loco bit NULL"
        sql = sql & vbCrLf & " ,ReportLocked bit NULL"
        sql = sql & vbCrLf & " ,NumeroPSlip nvarchar (15)  NULL"
        sql = sql & vbCrLf & " ,DataFattura datetime NULL"
        sql = sql & vbCrLf & " ,Spunta smallint NULL"
        sql = sql & vbCrLf & " ,Correzione smallint NULL"
        sql = sql & vbCrLf & " ,Definito smallint NULL"
        sql = sql & vbCrLf & " ,NumeroTransazioneTemp nvarchar (50)  NULL"
        sql = sql & vbCrLf & " ,IdPrevidenza int NULL"
        sql = sql & vbCrLf & " ,IdImpegnoDettaglio int NULL"
        sql = sql & vbCrLf & " ,Seleziona bit NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & " ,idPagamento int NULL"
        sql = sql & vbCrLf & " ,IDContratto int NULL"
        sql = sql & vbCrLf & " ,IDBusta int NULL"
        sql = sql & vbCrLf & " , NrRes Int NULL"
        sql = sql & vbCrLf & ", Quantita  Decimal(12,2) NULL"
        sql = sql & vbCrLf & ", Prezzo Decimal(18,2) NULL"
        sql = sql & vbCrLf & ",  NrPr nvarchar(20) NULL"

        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        sql = "ALTER  TABLE  partitadoppiaPSlip ADD"
        sql = sql & vbCrLf & "  IDContratto int NULL"
        cn.Execute(sql)

        sql = "ALTER  TABLE  partitadoppiaPSlip ADD"
        sql = sql & vbCrLf & " IDBusta int NULL"
        cn.Execute(sql)
        sql = "ALTER  TABLE  partitadoppiaPSlip ADD"
        sql = sql & vbCrLf & "  NrRes Int NULL"
        cn.Execute(sql)
        sql = "ALTER  TABLE  partitadoppiaPSlip ADD"
        sql = sql & vbCrLf & "  Quantita  Decimal(12,2) NULL"
        cn.Execute(sql)
        sql = "ALTER  TABLE  partitadoppiaPSlip ADD"
        sql = sql & vbCrLf & "  Prezzo Decimal(18,2) NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE   PartitaDoppiaPSlip ADD "
        sql = sql & vbCrLf & "  NrPr nvarchar(20) NULL"
        cn.Execute(sql)

        ' Pslip_Matrix gets a fixed header of staff, contract, period and day-count columns. The
        ' loops below then append decimal(18,2) value columns named Col plus a number, with
        ' subtotal columns named ColT plus a number placed between the groups.
        sql = "CREATE TABLE Pslip_Matrix"
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & "IdNum int NOT NULL IDENTITY (1, 1)"
        sql = sql & vbCrLf & ", IdStaff int  NULL"
        sql = sql & vbCrLf & ", IdContract int  NULL"
        sql = sql & vbCrLf & ", IdSede int  NULL"
        sql = sql & vbCrLf & ", IdValuta int  NULL"
        sql = sql & vbCrLf & ", IdStato int  NULL"
        sql = sql & vbCrLf & ", Position nvarchar(50) NULL"
        sql = sql & vbCrLf & ", StartDate smalldatetime NULL"
        sql = sql & vbCrLf & ", S_Date smalldatetime NULL"
        sql = sql & vbCrLf & ", E_Date smalldatetime NULL"
        sql = sql & vbCrLf & ", S_Period smalldatetime NULL"
        sql = sql & vbCrLf & ", E_Period smalldatetime NULL"
        sql = sql & vbCrLf & ", Terminated Bit NOT NULL Default 0 "
        sql = sql & vbCrLf & ", NrPaym Decimal(6,2) NULL "
        sql = sql & vbCrLf & ", NrDays Decimal(6,2) NULL"
        sql = sql & vbCrLf & ", CheckDays Decimal(6,2) NULL"
        sql = sql & vbCrLf & ", NrDaysTP Decimal(6,2) NULL"
        ' i is the shared loop variable. Each pass appends one column clause, for example i=1
        ' gives ", Col1 decimal(18,2) NULL". This range adds Col1 through Col11.
        For i = 1 To 11
            sql = sql & vbCrLf & ", Col" & i & " decimal(18,2) NULL"
        Next
        For i = 18 To 19
            sql = sql & vbCrLf & ", Col" & i & " decimal(18,2) NULL"
        Next
        For i = 20 To 22
            sql = sql & vbCrLf & ", Col" & i & " decimal(18,2) NULL"
        Next
        sql = sql & vbCrLf & ", ColT22 decimal(18,2) NULL"
        ' Each number in this range adds two columns, ColN and ColNONG. So 32 to 35 yields eight
        ' columns: Col32, Col32ONG and so on up to Col35ONG.
        For i = 32 To 35
            sql = sql & vbCrLf & ", Col" & i & " decimal(18,2) NULL"
            sql = sql & vbCrLf & ", Col" & i & "ONG decimal(18,2) NULL"

        Next
        For i = 36 To 37
            sql = sql & vbCrLf & ", Col" & i & " decimal(18,2) NULL"
        Next
        ' The single-value ranges such as 40 To 40 run once. This one adds Col40 and Col40ONG.
        For i = 40 To 40
            sql = sql & vbCrLf & ", Col" & i & " decimal(18,2) NULL"
            sql = sql & vbCrLf & ", Col" & i & "ONG decimal(18,2) NULL"

        Next

        For i = 41 To 41
            sql = sql & vbCrLf & ", Col" & i & " decimal(18,2) NULL"
        Next
        For i = 49 To 49
            sql = sql & vbCrLf & ", Col" & i & " decimal(18,2) NULL"
        Next
        For i = 50 To 50
            sql = sql & vbCrLf & ", Col" & i & " decimal(18,2) NULL"
        Next
        sql = sql & vbCrLf & ", ColT40 decimal(18,2) NULL"

        For i = 51 To 53
            sql = sql & vbCrLf & ", Col" & i & " decimal(18,2) NULL"
        Next
        For i = 60 To 60
            sql = sql & vbCrLf & ", Col" & i & " decimal(18,2) NULL"
        Next
        sql = sql & vbCrLf & ", ColT50 decimal(18,2) NULL"
        For i = 61 To 62
            sql = sql & vbCrLf & ", Col" & i & " decimal(18,2) NULL"
        Next
        For i = 70 To 70
            sql = sql & vbCrLf & ", Col" & i & " decimal(18,2) NULL"
        Next
        sql = sql & vbCrLf & ", ColT60 decimal(18,2) NULL"
        For i = 71 To 71
            sql = sql & vbCrLf & ", Col" & i & " decimal(18,2) NULL"
        Next

        ' Col79 is part of the table from creation. UpdatePslipMatrix adds Col79 to matrices
        ' created before it was included.
        For i = 79 To 80
            sql = sql & vbCrLf & ", Col" & i & " decimal(18,2) NULL"
        Next
        For i = 81 To 81
            sql = sql & vbCrLf & ", Col" & i & " decimal(18,2) NULL"
        Next
        sql = sql & vbCrLf & ", ColT70 decimal(18,2) NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Adds the three month and share columns to PSlip_CostRecoveryByContract tables created before
    ''' AddColPslip defined them. Each column uses its own statement.
    ''' </summary>
    Private Sub AddNrMesiCR()
        On Error Resume Next
        sql = "ALTER TABLE PSlip_CostRecoveryByContract ADD TotMesi Int NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE PSlip_CostRecoveryByContract ADD Mesi Int NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE PSlip_CostRecoveryByContract ADD Quota Decimal(18,4) NULL"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Adds NrRes to the three double-entry tables, then NrPr to the payslip table, each in its own
    ''' statement so existing columns are skipped one by one.
    ''' </summary>
    Private Sub AddNrRes()
        On Error Resume Next
        sql = "ALTER TABLE PartitaDoppia ADD NrRes Int NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaExtra ADD NrRes Int NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaPSlip ADD NrRes Int NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE   PartitaDoppiaPSlip ADD "
        sql = sql & vbCrLf & "  NrPr nvarchar(20) NULL"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Adds Quantita (12,2) and Prezzo (18,2) to the same three tables. There are six independent
    ''' statements, so a table that already has one column still receives the other.
    ''' </summary>
    Private Sub AddNrRes1()
        On Error Resume Next
        sql = "ALTER TABLE PartitaDoppia ADD Quantita  Decimal(12,2) NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaExtra ADD Quantita  Decimal(12,2) NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaPSlip ADD Quantita  Decimal(12,2) NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE PartitaDoppia ADD Prezzo  Decimal(18,2) NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaExtra ADD Prezzo  Decimal(18,2) NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaPSlip ADD Prezzo  Decimal(18,2) NULL"
        cn.Execute(sql)

    End Sub
    ''' <summary>
    ''' Sets NULL IdConto1 values on Progetti to 0, then creates ContiRes. The loop adds Res1
    ''' through Res20, twenty decimal columns, followed by OtherRes. CDiretto defaults to 1.
    ''' </summary>
    Private Sub UpdateRes()
        On Error Resume Next
        sql = "UPDATE Progetti set IdConto1 = 0 where idconto1 is NULL "
        cn.Execute(sql)
        sql = "CREATE TABLE ContiRes ("
        sql = sql & vbCrLf & " ID int  IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & ", IDConto int  NULL"
        sql = sql & vbCrLf & ", CDiretto Bit NOT NULL Default 1"
        sql = sql & vbCrLf & ", Partner nvarchar(30) NULL"
        sql = sql & vbCrLf & ", NrAtt INT NULL"
        For i = 1 To 20
            sql = sql & vbCrLf & ", Res" & i & " Decimal(18,2) NULL"
        Next
        sql = sql & vbCrLf & ", OtherRes  Decimal(18,2) NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Adds the Islamic flag to the public-holiday table. The NOT NULL default fills existing rows,
    ''' and the UPDATE covers a nullable column created earlier.
    ''' </summary>
    Private Sub UpdateP_Holiday()
        On Error Resume Next
        sql = "ALTER TABLE PSlip_BasicPublicHoliday"
        sql = sql & vbCrLf & "ADD Islamic Bit Not NULL Default '0'"
        cn.Execute(sql)
        sql = "UPDATE PSlip_BasicPublicHoliday SET Islamic =0 where Islamic IS NULL "
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Adds I_Proj to Contatti as a nullable bit without a default, and sets the current NULLs to
    ''' 0.
    ''' </summary>
    Private Sub Update_StaffSystem1()
        On Error Resume Next
        sql = "ALTER TABLE Contatti"
        sql = sql & vbCrLf & "ADD I_Proj Bit Null"
        cn.Execute(sql)
        sql = "UPDATE Contatti SET I_Proj =0 where I_Proj IS NULL "
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Creates PSlip_Shared and makes sure the row with Id 1 exists with its label. A missing row
    ''' is inserted with BitShared set to 1. On an existing row, only Label is rewritten and
    ''' BitShared is left as it is.
    ''' </summary>
    Private Sub PSlipShared()
        On Error Resume Next
        sql = "CREATE TABLE PSlip_Shared"
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & "Id int NOT NULL Identity(1,1)"
        sql = sql & vbCrLf & ", BitShared Bit Not NULL Default '0' "
        sql = sql & vbCrLf & ", Label nvarchar(100) NULL"
        sql = sql & vbCrLf & ")  "
        cn.Execute(sql)
        With rrcd1
            .Open("Select * From PSlip_Shared where id = 1", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                ' Id is not assigned here. It comes from the IDENTITY(1,1) column, which gives 1
                ' to the first row ever inserted into a new table.
                .AddNew()
                .Fields("BitShared").Value = 1
            End If
            .Fields("Label").Value = "Db Shared by Finance"
            .Update()
            .Close()
        End With
    End Sub
    ''' <summary>
    ''' Adds FixBenefit to the basic incomes table and to the contract detail table, and sets any
    ''' remaining NULLs to 0 in both.
    ''' </summary>
    Private Sub PslipBenefitsFix()
        On Error Resume Next
        sql = "ALTER TABLE PSlip_BasicIncomes"
        sql = sql & vbCrLf & "ADD FixBenefit Bit Not NULL Default '0'"
        cn.Execute(sql)
        sql = "UPDATE PSlip_BasicIncomes"
        sql = sql & vbCrLf & "SET FixBenefit =0 WHERE FixBenefit IS  NULL "
        cn.Execute(sql)
        sql = "ALTER TABLE PSlip_StaffContractDetail"
        sql = sql & vbCrLf & "ADD FixBenefit Bit Not NULL Default '0'"
        cn.Execute(sql)
        sql = "UPDATE PSlip_StaffContractDetail"
        sql = sql & vbCrLf & "SET FixBenefit =0 WHERE FixBenefit IS  NULL "
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Adds Col79 to Pslip_Matrix and to this computer's own matrix table, then sets NULL values to
    ''' 0 in both. The second table name is Tmp_Matrix followed by ApriDbSede.NomePc, so a machine
    ''' named PC01 alters Tmp_MatrixPC01. Copies belonging to other machines are not touched.
    ''' </summary>
    Private Sub UpdatePslipMatrix()
        On Error Resume Next
        sql = "ALTER TABLE   Pslip_Matrix ADD "
        sql = sql & vbCrLf & "  Col79 decimal(18,2) NULL"
        cn.Execute(sql)
        sql = "UPDATE Pslip_Matrix"
        sql = sql & vbCrLf & "SET Col79 =0 WHERE Col79 IS  NULL "
        cn.Execute(sql)
        sql = "ALTER TABLE   Tmp_Matrix" & ApriDbSede.NomePc & " ADD "
        sql = sql & vbCrLf & "  Col79 decimal(18,2) NULL"
        cn.Execute(sql)
        sql = "UPDATE Tmp_Matrix" & ApriDbSede.NomePc
        sql = sql & vbCrLf & "SET Col79 =0 WHERE Col79 IS  NULL "
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Drops and recreates CambiaDiretto, so every call leaves the table empty with the current
    ''' definition. When the table does not exist, the DROP error is ignored and the CREATE still
    ''' runs.
    ''' </summary>
    Public Sub CreaNewTabellaCambi()
        On Error Resume Next
        sql = "DROP TABLE  CambiaDiretto"
        cn.Execute(sql)
        sql = "CREATE TABLE  CambiaDiretto("
        sql = sql & vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        sql = sql & vbCrLf & " ,IdProgetto int NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & " ,IdSede int NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & " ,Inizio smalldatetime NULL"
        sql = sql & vbCrLf & " ,Fine smalldatetime NULL"
        sql = sql & vbCrLf & " ,IsoValuta nvarchar (10)  NULL"
        sql = sql & vbCrLf & " ,IsoValutaR nvarchar (10)  NULL"
        sql = sql & vbCrLf & " ,IdValuta int NULL"
        sql = sql & vbCrLf & " ,IdValutaR int NULL"
        sql = sql & vbCrLf & " ,Tasso Float NULL"
        sql = sql & vbCrLf & " ,TassoBase Float  NOT NULL  DEFAULT (0)"
        ' Dividi defaults to 1 and TassoBase to 0, so rows inserted without these values still get
        ' set values.
        sql = sql & vbCrLf & " ,Dividi bit Not NULL  DEFAULT (1)"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Adds NrPr to PartitaDoppia. NewPSlip and AddNrRes cover the payslip table.
    ''' </summary>
    Public Sub AddPnNrPr()
        On Error Resume Next
        sql = "ALTER TABLE   PartitaDoppia ADD "
        sql = sql & vbCrLf & "  NrPr nvarchar(20) NULL"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Sets the description of tabellacontiutili row 27. If that row does not exist, the calls that
    ''' follow fail and are skipped, so no row is changed.
    ''' </summary>
    Public Sub TabSithenDC()
        On Error Resume Next
        rrcd1.Open("Select * from tabellacontiutili where id = 27", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd1.MoveFirst()
        rrcd1.Fields("Description").Value = "Differenza Cambi Non Realizzate"
        rrcd1.Update()
        rrcd1.Close()
    End Sub
    ''' <summary>
    ''' Creates PartitaDoppiaUsers. If creation fails, for example because the table already exists,
    ''' the error is shown and the statement is saved through SalvaInTxtComando. Resume Next then
    ''' reaches Exit Sub.
    ''' </summary>
    Public Sub PdUser()
        On Error GoTo Errore
        sql = "CREATE TABLE [PartitaDoppiaUsers] ("
        sql = sql & vbCrLf & "[ID] [int] IDENTITY(1,1) NOT NULL "
        sql = sql & vbCrLf & ",[AccessName] [nvarchar](255) NULL "
        sql = sql & vbCrLf & ",[IdSede] [Int] Not NULL default 0 "
        sql = sql & vbCrLf & ",[NumeroTransazione] [Int] NULL  "
        sql = sql & vbCrLf & ",[DataCorr] [smalldatetime] NULL  "
        sql = sql & vbCrLf & ",[Upd] [Bit] Not NULL Default 0 "
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
Uscita:
        Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Sets the datiazienda defaults, removes surplus AreaBilProgetti rows on cn so each project
    ''' keeps one, then adds the ETS classification columns to the double-entry, account-group,
    ''' account and project tables. Apart from the pruning step, every statement runs under Resume
    ''' Next.
    ''' </summary>
    Public Sub AlterTable4Ets()
        On Error Resume Next
        sql = " UPDATE datiazienda SET SocioUnico =0 WHERE SocioUnico IS NULL"
        cn.Execute(sql)
        sql = " UPDATE datiazienda SET StatoLiquidazione = 'LN' WHERE StatoLiquidazione IS NULL"
        cn.Execute(sql)
        sql = " UPDATE datiazienda SET  OrganoGoverno= 'LN' WHERE OrganoGoverno IS NULL"
        cn.Execute(sql)
        ' The query returns only the rows of projects that have more than one AreaBilProgetti row.
        ' The inner COUNT uses alias P, and its unqualified Idprogetto is matched against the
        ' outer row's project. The ORDER BY puts each project's lowest IdAreaBil first.
        sql = " SELECT     "
        sql = sql & vbCrLf & "Idprogetto, IdAreaBil"
        sql = sql & vbCrLf & ", (SELECT     COUNT(Idprogetto) AS Expr1"
        sql = sql & vbCrLf & "                            FROM         AreaBilProgetti AS P"
        sql = sql & vbCrLf & "                            WHERE      (Idprogetto =AreaBilProgetti.Idprogetto)) AS Expr1"
        sql = sql & vbCrLf & "FROM        AreaBilProgetti"
        sql = sql & vbCrLf & "WHERE     ((SELECT     COUNT(Idprogetto) AS Expr1"
        sql = sql & vbCrLf & "                         FROM         AreaBilProgetti AS P"
        sql = sql & vbCrLf & "                         WHERE     (Idprogetto = AreaBilProgetti.Idprogetto)) > 1)"
        sql = sql & vbCrLf & "ORDER BY IdProgetto, IdAreaBil"
        With rrcd1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                Dim bIdProgetto As Double
                ' The first row of each project is remembered and kept. Every following row with
                ' the same IdProgetto is deleted. For example, rows (5,1), (5,3), (8,2) and (8,4)
                ' keep (5,1) and (8,2).
                bIdProgetto = .Fields("idprogetto").Value
                .MoveNext()
                Do Until .EOF
                    If bIdProgetto = .Fields("idprogetto").Value Then
                        .Delete()
                        If .EOF Then Exit Do
                        ' From the first deletion on, any error jumps to Uscita, which closes the
                        ' recordset and ends the pruning. The On Error Resume Next after the block
                        ' restores skip-on-error for the ALTERs.
                        On Error GoTo Uscita
                        .MoveNext()
                    Else
                        bIdProgetto = .Fields("idprogetto").Value
                        .MoveNext()
                    End If
                Loop
            End If
Uscita:
            .Close()
        End With
        On Error Resume Next
        sql = "ALTER TABLE macroconticoge ADD IdMacroEts int NULL "
        cn.Execute(sql)
        ' The combined ALTER fails as a whole if any one of its columns already exists. The
        ' single-column ALTERs that follow add whichever columns are still missing on a partly
        ' upgraded table.
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & "  IDMacroP int NULL "
        sql = sql & vbCrLf & " , IDModuloP int NULL "
        sql = sql & vbCrLf & " , IDAreaBilP Numeric(3,1) NULL "
        sql = sql & vbCrLf & " , IDQuadroP int NULL "
        sql = sql & vbCrLf & " , IDGruppiP nvarchar(25) NULL "
        sql = sql & vbCrLf & " , EtsLocked Bit Not NULL Default (0)"
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & "  IDMacroP int NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IDModuloP int NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IDAreaBilP Numeric(3,1) NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IDQuadroP int NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IDGruppiP nvarchar(25) NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & "  EtsLocked Bit Not NULL Default (0)"
        cn.Execute(sql)
        ' The nullable definition only applies when the NOT NULL one was not added. Either way,
        ' the UPDATE turns any NULL EtsLocked into 0.
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & "  EtsLocked Bit   NULL "
        cn.Execute(sql)
        sql = "UPDATE PartitaDoppia set EtsLocked=0 where EtsLocked IS NULL "
        cn.Execute(sql)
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
        sql = sql & vbCrLf & " IDAreaBilP Numeric(3,1) NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & " IDQuadroP int NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & " IDGruppiP nvarchar(25) NULL "
        cn.Execute(sql)

        ' These are the ETS and CEE mapping columns on account groups, accounts and the two
        ' balance-area tables. The same set is applied to cn_Synchro in AlterTable4EtsSynchro.
        sql = "ALTER TABLE GruppiCoge add IdQuadro int NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE GruppiCoge add IdAreaBil int NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE GruppiCoge add IDBilCee  int NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE GruppiCoge add IDBilETS   int NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE GruppiCoge add IDAreaOng  Numeric(3,1) NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE CONTI add IdAreaBil   INT NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE CONTI add IdQuadro   INT NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE CONTI add IdAreaEts   Numeric(3,1) NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE CONTI add IdGruppiEts   nvarchar(25) NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE AreaBilOng add IdAreaEts   Numeric(3,1) NULL"
        cn.Execute(sql)
        sql = " ALTER TABLE   AreaBilProgetti ADD   IdAreaEts   Numeric(3,1) NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE GruppiCogeRiclCee add  Ledger nvarchar (255)  NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE GruppiCogeRiclCee add  Master nvarchar (255)  NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE GruppiCogeRiclCee add  IdGruppoC1 nvarchar(25) NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE GruppiCogeRiclCee add  IdGruppoC2 nvarchar(25) NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE GruppiCogeRiclCee add  IdGruppoC3 nvarchar(25) NULL"
        cn.Execute(sql)
        ' This adds the same column as AlterProgettiIdAreaBIL but does not fill it.
        sql = "alter table progetti ADD   IdAreaBilEts numeric(3, 1) NULL"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Repeats the PartitaDoppia and PartitaDoppiaExtra part of AlterTable4Ets on cn, one column
    ''' per statement, without the pruning or the other tables. This makes it usable on a database
    ''' where the combined ALTER failed.
    ''' </summary>
    Public Sub AlterTable4Ets2()
        On Error Resume Next
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " EtsLocked Bit Not NULL Default (0)"
        cn.Execute(sql)
        sql = "UPDATE PartitaDoppia set EtsLocked=0 where EtsLocked IS NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & "  IDMacroP int NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IDModuloP int NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IDAreaBilP Numeric(3,1) NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IDQuadroP int NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IDGruppiP nvarchar(25) NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & "  IDMacroP int NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & " IDModuloP int NULL "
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
    End Sub

    ''' <summary>
    ''' Prunes AreaBilProgetti through cn_Synchro the same way AlterTable4Ets does on cn, then sends
    ''' the ETS and lock columns to both databases. Where the same text goes to both, cn_Synchro
    ''' runs first and cn second. Some statements target only one of the two, as grouped below.
    ''' </summary>
    Public Sub AlterTable4EtsSynchro()
        On Error Resume Next
        sql = " SELECT     "
        sql = sql & vbCrLf & "Idprogetto, IdAreaBil"
        sql = sql & vbCrLf & ", (SELECT     COUNT(Idprogetto) AS Expr1"
        sql = sql & vbCrLf & "                            FROM         AreaBilProgetti AS P"
        sql = sql & vbCrLf & "                            WHERE      (Idprogetto =AreaBilProgetti.Idprogetto)) AS Expr1"
        sql = sql & vbCrLf & "FROM        AreaBilProgetti"
        sql = sql & vbCrLf & "WHERE     ((SELECT     COUNT(Idprogetto) AS Expr1"
        sql = sql & vbCrLf & "                         FROM         AreaBilProgetti AS P"
        sql = sql & vbCrLf & "                         WHERE     (Idprogetto = AreaBilProgetti.Idprogetto)) > 1)"
        sql = sql & vbCrLf & "ORDER BY IdProgetto, IdAreaBil"
        With rrcd1
            ' This is the same pruning as in AlterTable4Ets, but the recordset is opened on
            ' cn_Synchro, so only the synchro copy of AreaBilProgetti loses rows here.
            .Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                Dim bIdProgetto As Double
                bIdProgetto = .Fields("idprogetto").Value
                .MoveNext()
                Do Until .EOF
                    If bIdProgetto = .Fields("idprogetto").Value Then
                        .Delete()
                        If .EOF Then Exit Do
                        On Error GoTo Uscita
                        .MoveNext()
                    Else
                        bIdProgetto = .Fields("idprogetto").Value
                        .MoveNext()
                    End If
                Loop
            End If
Uscita:
            .Close()
        End With
        On Error Resume Next

        ' Each statement in this group runs against both databases. A failure on one side does not
        ' stop the other, because Resume Next is active again.
        sql = "Alter table partitadoppia add   [ReportLocked] [bit] NULL"

        cn_Synchro.Execute(sql)
        cn.Execute(sql)


        sql = "UPDATE PartitaDoppia set ReportLocked=0 where ReportLocked IS NULL "

        cn_Synchro.Execute(sql)
        cn.Execute(sql)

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

        ' IdMacroEts is added on cn_Synchro only. cn gets it from AlterTable4Ets.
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
        sql = sql & vbCrLf & " IDGruppiP nvarchar(25) NULL "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)
        ' Both EtsLocked definitions and the backfill go to cn_Synchro only. The earlier UPDATE in
        ' this routine already covers cn.
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & "  EtsLocked Bit Not NULL Default (0)"
        cn_Synchro.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & "  EtsLocked Bit  NULL "
        cn_Synchro.Execute(sql)
        sql = "UPDATE PartitaDoppia set EtsLocked=0 where EtsLocked IS NULL "
        cn_Synchro.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & "  IDMacroP int NULL "
        sql = sql & vbCrLf & " , IDModuloP int NULL "
        sql = sql & vbCrLf & " , IDAreaBilP Numeric(3,1) NULL "
        sql = sql & vbCrLf & " , IDQuadroP int NULL "
        sql = sql & vbCrLf & " , IDGruppiP nvarchar(25) NULL "
        cn_Synchro.Execute(sql)
        ' The combined PartitaDoppiaExtra ALTER goes to cn_Synchro above and to cn here. Only cn
        ' then also gets the single-column fallbacks.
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
        sql = sql & vbCrLf & " IDAreaBilP Numeric(3,1) NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & " IDQuadroP int NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & " IDGruppiP nvarchar(25) NULL "
        cn.Execute(sql)

        ' From here to the end, statements run on cn_Synchro only. They mirror the account, area
        ' and reclassification columns that AlterTable4Ets adds on cn.
        sql = "ALTER TABLE GruppiCoge add IdQuadro int NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE GruppiCoge add IdAreaBil int NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE GruppiCoge add IDBilCee  int NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE GruppiCoge add IDBilETS   int NULL"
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
        sql = "ALTER TABLE AreaBilOng add IdAreaEts   Numeric(3,1) NULL"
        cn_Synchro.Execute(sql)
        sql = " ALTER TABLE   AreaBilProgetti ADD "
        sql = sql & vbCrLf & " IdAreaEts   Numeric(3,1) NULL"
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
        sql = "alter table progetti ADD   IdAreaBilEts numeric(3, 1) NULL"
        cn_Synchro.Execute(sql)
    End Sub
    ''' <summary>
    ''' Creates the payroll import and bank, project and field mapping tables in the cn_Synchro
    ''' database only. Each CREATE that fails, for example because the table exists, shows a message
    ''' and saves the statement via SalvaInTxtComando. Resume Next then continues with the next
    ''' table, so an up-to-date database shows one message per table.
    ''' </summary>
    Private Sub CreaTabPersonalizzate()
        On Error GoTo Errore
        sql = " CREATE  TABLE [BustePagaVellalorCodiciPersonale]("
        sql = sql & vbCrLf & "[ID] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[Codicedipendente] [int] NULL,"
        sql = sql & vbCrLf & "[Cognomeenome] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[IdContatto] [int] NOT NULL DEFAULT ((0))"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        sql = " CREATE  TABLE [BustePagaVellalorCodiciPersonale2016]("
        sql = sql & vbCrLf & "[ID] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[Codicedipendente] [nvarchar](15) NULL,"
        sql = sql & vbCrLf & "[Cognomeenome] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[IdContatto] [int] NOT NULL DEFAULT ((0))"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        sql = " CREATE  TABLE [BustePagaVellalorCodiciPersonaleLoco]("
        sql = sql & vbCrLf & "[ID] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[Codicedipendente] [nvarchar](20) NULL,"
        sql = sql & vbCrLf & "[Cognomeenome] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[IdContatto] [int] NULL,"
        sql = sql & vbCrLf & "[Seleziona] [bit] NOT NULL DEFAULT 0"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        sql = " CREATE  TABLE [BustePagaVellalorCodiciProgetto]("
        sql = sql & vbCrLf & "[ID] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[Codice] [nvarchar](20) NULL,"
        sql = sql & vbCrLf & "[TitoloBreve] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[IdProgetto] [int] NOT NULL DEFAULT ((0))"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        sql = " CREATE  TABLE [BustePagaVellalorCollegaCampiConti2016]("
        ' This table has no identity column. id defaults to 0 and must be supplied by the code
        ' that fills it.
        sql = sql & vbCrLf & "[id] [int] NOT NULL DEFAULT ((0)) ,"
        sql = sql & vbCrLf & "[Descrizione] [nvarchar](255) NULL"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        sql = " CREATE  TABLE [BustePagaVellalorDebito]("
        sql = sql & vbCrLf & "[idBusta] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[NumeroTransazione] [int] NULL,"
        sql = sql & vbCrLf & "[DataBusta] [smalldatetime] NULL,"
        sql = sql & vbCrLf & "[Debito] [decimal](18, 2) NOT NULL DEFAULT 0,"
        sql = sql & vbCrLf & "[Credito] [decimal](18, 2) NOT NULL  DEFAULT 0,"
        sql = sql & vbCrLf & "[IdContatto] [int] NULL,"
        sql = sql & vbCrLf & "[IdSede] [int] NULL,"
        sql = sql & vbCrLf & "[IdValuta] [int] NULL"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        sql = " CREATE  TABLE [BustePagaVellalorPagamenti]("
        sql = sql & vbCrLf & "[id] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[idBusta] [int] NOT NULL,"
        sql = sql & vbCrLf & "[DataPagamento] [smalldatetime] NULL,"
        sql = sql & vbCrLf & "[Debito] [decimal](18, 2) NOT NULL DEFAULT ((0)),"
        sql = sql & vbCrLf & "[Credito] [decimal](18, 2) NOT NULL DEFAULT ((0)),"
        sql = sql & vbCrLf & "[NumeroTransazione] [int] NULL,"
        sql = sql & vbCrLf & "[IdConto] [int] NULL,"
        sql = sql & vbCrLf & "[IdSede] [int] NULL,"
        sql = sql & vbCrLf & "[IdValuta] [int] NULL,"
        sql = sql & vbCrLf & "[Flag] [bit] NOT NULL DEFAULT ((0))"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        sql = " CREATE  TABLE [BustePagaVellalorSedi]("
        sql = sql & vbCrLf & "[ID] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[Codicesededilavoro] [int] NULL,"
        sql = sql & vbCrLf & "[Descrsededilavoro] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[IdSede] [int] NULL"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        sql = " CREATE  TABLE [BustePagaVellalorSedi2016]("
        sql = sql & vbCrLf & "[ID] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[Codicesededilavoro] [int] NULL,"
        sql = sql & vbCrLf & "[Descrsededilavoro] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[IdSede] [int] NULL"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        sql = " CREATE  TABLE [BustePagaVellalorTabellaBase]("
        sql = sql & vbCrLf & "[idAutonumber] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[CodiceClassificazioneEconomica] [int] NULL,"
        sql = sql & vbCrLf & "[DescrizioneCodiceClassificazione] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[CampoNpw] [nvarchar](50) NULL,"
        sql = sql & vbCrLf & "[IdContoNpw] [int] NULL"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        sql = " CREATE  TABLE [BustePagaVellalorTabellaBase2016]("
        sql = sql & vbCrLf & "[id] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[CAUSALE] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[DescrizioneCAUSALE] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[CodConto] [int] NULL,"
        sql = sql & vbCrLf & "[DescrConto] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[IdCampoNpw] [int] NOT NULL DEFAULT ((0)),"
        sql = sql & vbCrLf & "[NonLeggere] [bit] NOT NULL DEFAULT ((0))"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        ' Every account column except IdConto is NOT NULL with default 0, so a row that only sets
        ' IdTipoContatto and IdConto still gets 0 in the others.
        sql = " CREATE  TABLE [BustePagaVellalorTabellaOneriTipoAnagr2016]("
        sql = sql & vbCrLf & "[IdTipoContatto] [int] NULL,"
        sql = sql & vbCrLf & "[IdConto] [int] NULL,"
        sql = sql & vbCrLf & "[IdContoL66] [int] NOT NULL DEFAULT ((0)) ,"
        sql = sql & vbCrLf & "[IdContoFondoGaranzia] [int] NOT NULL DEFAULT ((0)) ,"
        sql = sql & vbCrLf & "[IdContoAnticipi] [int] NOT NULL DEFAULT ((0)) ,"
        sql = sql & vbCrLf & "[IdContoNoteSpese] [int] NOT NULL DEFAULT ((0)) ,"
        sql = sql & vbCrLf & "[IdContoAnticipiItalia] [int] NOT NULL DEFAULT ((0)) ,"
        sql = sql & vbCrLf & "[IdContoFdo13ma] [int] NOT NULL DEFAULT ((0)) ,"
        sql = sql & vbCrLf & "[IdContoFdo14ma] [int] NOT NULL DEFAULT ((0)) ,"
        sql = sql & vbCrLf & "[IdContoFdoRol] [int] NOT NULL DEFAULT ((0)) ,"
        sql = sql & vbCrLf & "[IdContoFdoFerie] [int] NOT NULL DEFAULT ((0)) ,"
        sql = sql & vbCrLf & "[IdContoFdoOP13ma] [int] NOT NULL DEFAULT ((0)) ,"
        sql = sql & vbCrLf & "[IdContoFdoOP14ma] [int] NOT NULL DEFAULT ((0)) ,"
        sql = sql & vbCrLf & "[IdContoFdoOPRol] [int] NOT NULL DEFAULT ((0)) ,"
        sql = sql & vbCrLf & "[IdContoFdoOPFerie] [int] NOT NULL DEFAULT ((0)) "
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        sql = "CREATE  TABLE [CollegamentoBancheLoco]("
        sql = sql & vbCrLf & "[Id] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[BancaLoco] [nvarchar](25) NULL,"
        sql = sql & vbCrLf & "[IdConto] [int] NULL,"
        sql = sql & vbCrLf & "[IdSede] [int] NULL,"
        sql = sql & vbCrLf & "[Idprogetto] [int] NULL"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        sql = " CREATE  TABLE [CollegamentoBancheLocoBase]("
        sql = sql & vbCrLf & "[Id] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[BancaLoco] [nvarchar](25) NULL,"
        sql = sql & vbCrLf & "[IdConto] [int] NULL"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        sql = " CREATE  TABLE [CollegamentoProgettiXls]("
        sql = sql & vbCrLf & "[ID1] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[ID] [int] NULL,"
        sql = sql & vbCrLf & "[TitoloBreve] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[titoloBreveXls] [nvarchar](255) NULL"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        sql = " CREATE  TABLE [JLocoListaCampi]("
        sql = sql & vbCrLf & "[id] [int] NOT NULL,"
        sql = sql & vbCrLf & "[Etichetta] [nvarchar](255) NULL"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        sql = " CREATE  TABLE [PnLocoCollegamento]("
        sql = sql & vbCrLf & "[idAutonumber] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[NomeCampo] [nvarchar](25) NULL,"
        sql = sql & vbCrLf & "[Etichetta] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[Collegamento] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[LabelStd] [nvarchar](100) NULL"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        sql = " CREATE  TABLE [PnLocoCollegamentoCombo]("
        sql = sql & vbCrLf & "[id] [int] NOT NULL,"
        sql = sql & vbCrLf & "[Collegamento] [nvarchar](255) NULL"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        sql = " CREATE  TABLE [PRLocoCollegamento]("
        sql = sql & vbCrLf & "[id] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[NomeCampo] [nvarchar](25) NULL,"
        sql = sql & vbCrLf & "[Etichetta] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[Collegamento] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[IdConto] [int] NULL,"
        sql = sql & vbCrLf & "[Pay] [bit] NOT NULL DEFAULT ((0)),"
        sql = sql & vbCrLf & "[Exp] [bit] NOT NULL DEFAULT ((0)),"
        sql = sql & vbCrLf & "[LabelStd] [nvarchar](100) NULL"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)
Uscita:
        Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Creates the ETS balance tables on cn, then makes sure PrevisionaleCF holds the five
    ''' cash-flow headings ordered 1 to 5. Errors are suppressed, so existing tables are skipped.
    ''' Stringa and sql are both used to hold statements.
    ''' </summary>
    Public Sub CreaTabBilanci4ETS()
        On Error Resume Next
        Dim Stringa As String

        ' Columns Par1 to Par5 and IdGruppi are plain text fields. IdEtsConn is a nullable int. No
        ' keys are declared on this table.
        Stringa = "CREATE TABLE BilancioRiclETS (Id Int Not NULL,IdModello Int Not NULL,IdQuadro Int Not NULL,IdArea Int Not NULL,Par1 Nvarchar(2) NULL,Par2 Nvarchar(3) NULL, Par3 Nvarchar(3) NULL, Par4 Nvarchar(3) NULL, Par5 Nvarchar(3) NULL, IdGruppi Nvarchar(20) NULL,Mastro Nvarchar(200) NULL, Conto Nvarchar(200) NULL,Sottoconto Nvarchar(200) NULL,NomeConto Nvarchar(200) NULL, IdEtsConn Int NULL)"
        cn.Execute(Stringa)

        Stringa = "CREATE TABLE BilancioRelazioneDiMissione (IdTipo Int NOT NULL, Descrizione NVarChar(800) Not Null)"
        cn.Execute(Stringa)

        Stringa = "CREATE TABLE BilancioRelazioneDiMissioneAnni (IdNum int NOT NULL  IDENTITY(1,1),IdTipo Int NOT NULL, Anno INT NULL, Descrizione NVarChar(800) Not Null, Fatto Bit Not NULL default 0)"
        cn.Execute(Stringa)

        Stringa = "CREATE TABLE BilancioAreeAttETS (IdTipo Int NOT NULL, DescrArea Nvarchar(40) Not Null, IdArea Int Not NULL, Capitolo Nvarchar(1) NOT NULL, IdAreaAdO Int  NULL)"
        cn.Execute(Stringa)

        Stringa = "CREATE TABLE BilancioQuadriETS (Id Int NOT NULL, IdModello Int NOT NULL, DescrModello Nvarchar(25) NULL, IdQuadro Int NOT NULL, Quadro Nvarchar(40) NULL, Modello Nvarchar(100) NULL, IdQuadroCEE Int NULL,  IdArea Int NULL)"
        cn.Execute(Stringa)


        Stringa = "CREATE TABLE BilancioQuadriETS_CashFlow (Id Int NOT NULL,IdTipo Int NOT NULL, DescrModello Nvarchar(25) Not Null, IdOrdine Int NOT NULL, Quadro Nvarchar(80) NOT NULL, Modello Nvarchar(10) NOT NULL)"
        cn.Execute(Stringa)

        Stringa = "CREATE TABLE BilancioRiclETSConn (Id Int Not NULL,IdModello Int Not NULL,IdQuadro Int Not NULL,IdArea Int NULL,Par1 Nvarchar(2) NULL,Par2 Nvarchar(3) NULL, Par3 Nvarchar(3) NULL, Par4 Nvarchar(3) NULL, Par5 Nvarchar(3) NULL, IdGruppi Nvarchar(20) NULL,Mastro Nvarchar(200) NULL, Conto Nvarchar(200) NULL,Sottoconto Nvarchar(200) NULL,NomeConto Nvarchar(200) NULL, IdEcon int NULL)"
        cn.Execute(Stringa)

        ' The same seven-column group is repeated five times with suffixes _1 to _5, giving up to
        ' five account sets on each IdEcon row.
        sql = "CREATE TABLE BilRendicontoGestionaleConn ("
        sql = sql & vbCrLf & " IdEcon Int Not NULL Default (0)"
        sql = sql & vbCrLf & " , NomeConto Nvarchar(100) NULL"
        sql = sql & vbCrLf & " , Par1_1 Nvarchar(2) NULL, Par2_1 Nvarchar(3) NULL, Par3_1 Nvarchar(3) NULL, Par4_1 Nvarchar(3) NULL, Par5_1 Nvarchar(3) NULL, IdGruppi_1 Nvarchar(20) NULL, NomeConto_1 Nvarchar(100) NULL"
        sql = sql & vbCrLf & " , Par1_2 Nvarchar(2) NULL, Par2_2 Nvarchar(3) NULL, Par3_2 Nvarchar(3) NULL, Par4_2 Nvarchar(3) NULL, Par5_2 Nvarchar(3) NULL, IdGruppi_2 Nvarchar(20) NULL, NomeConto_2 Nvarchar(100) NULL"
        sql = sql & vbCrLf & " , Par1_3 Nvarchar(2) NULL, Par2_3 Nvarchar(3) NULL, Par3_3 Nvarchar(3) NULL, Par4_3 Nvarchar(3) NULL, Par5_3 Nvarchar(3) NULL, IdGruppi_3 Nvarchar(20) NULL, NomeConto_3 Nvarchar(100) NULL"
        sql = sql & vbCrLf & " , Par1_4 Nvarchar(2) NULL, Par2_4 Nvarchar(3) NULL, Par3_4 Nvarchar(3) NULL, Par4_4 Nvarchar(3) NULL, Par5_4 Nvarchar(3) NULL, IdGruppi_4 Nvarchar(20) NULL, NomeConto_4 Nvarchar(100) NULL"
        sql = sql & vbCrLf & " , Par1_5 Nvarchar(2) NULL, Par2_5 Nvarchar(3) NULL, Par3_5 Nvarchar(3) NULL, Par4_5 Nvarchar(3) NULL, Par5_5 Nvarchar(3) NULL, IdGruppi_5 Nvarchar(20) NULL, NomeConto_5 Nvarchar(100) NULL"

        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        Stringa = "CREATE TABLE  BilancioRiclETSConnOneriCee ("
        Stringa = Stringa & vbCrLf & " IdNum int NOT NULL  "
        Stringa = Stringa & vbCrLf & " ,IdQuadro int NULL"
        Stringa = Stringa & vbCrLf & " ,IDMacroCee int NULL"
        Stringa = Stringa & vbCrLf & " ,IdCodiceNew nvarchar (25)  NULL"
        Stringa = Stringa & vbCrLf & " ,IdCodice nvarchar (25)  NULL"
        Stringa = Stringa & vbCrLf & " ,Ledger nvarchar (255)  NULL"
        Stringa = Stringa & vbCrLf & " ,Master nvarchar (255)  NULL"
        Stringa = Stringa & vbCrLf & " ,Conto nvarchar (255)  NULL"
        Stringa = Stringa & vbCrLf & " ,IdGroup nvarchar (20)  NULL"
        Stringa = Stringa & vbCrLf & " ,IdGruppoC nvarchar(25) NULL"
        Stringa = Stringa & vbCrLf & " ,IdGruppoC1 nvarchar(25) NULL"
        Stringa = Stringa & vbCrLf & " ,IdGruppoC2 nvarchar(25) NULL"
        Stringa = Stringa & vbCrLf & " ,IdGruppoC3 nvarchar(25) NULL"
        Stringa = Stringa & vbCrLf & " ,IdNumOrigine int NULL"
        Stringa = Stringa & vbCrLf & " ,BilancioRiclETSConn nvarchar (255)  NULL"
        Stringa = Stringa & vbCrLf & " ,IdNumOneri int NULL"
        Stringa = Stringa & vbCrLf & " ,BilRendicontoGestionaleConn nvarchar (255)  NULL"
        Stringa = Stringa & vbCrLf & " )"
        cn.Execute(Stringa)


        On Error Resume Next
        sql = "Create table PrevisionaleCF ("
        sql = sql & vbCrLf & "  Id   int  NOT NULL IDENTITY(1,1) "
        sql = sql & vbCrLf & ",  IdOrdine   int  NOT NULL"
        sql = sql & vbCrLf & ",  IT   nvarchar (50)  NULL"
        sql = sql & vbCrLf & ",  EN   nvarchar (50)  NULL"
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)
        With rrcd1
            ' For each IdOrdine from 1 to 5, an existing row is reused, or a new one is added when
            ' the lookup finds nothing. The fields are then written and saved, so rerunning resets
            ' the texts without creating duplicates. Id comes from the identity column.
            sql = "select * from PrevisionaleCF where idordine = 1"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()

            End If
            .Fields("idordine").Value = 1
            .Fields("IT").Value = "Saldo Iniziale"
            .Fields("EN").Value = "Starting Balance"
            .Update()
            .Close()
            sql = "select * from PrevisionaleCF where idordine = 2"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()

            End If
            .Fields("idordine").Value = 2
            .Fields("IT").Value = "Installments"
            .Fields("EN").Value = "Installments"
            .Update()
            .Close()
            sql = "select * from PrevisionaleCF where idordine = 3"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()

            End If
            .Fields("idordine").Value = 3
            .Fields("IT").Value = "Trasferimenti"
            .Fields("EN").Value = "Transfers"
            .Update()
            .Close()
            sql = "select * from PrevisionaleCF where idordine = 4"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()

            End If
            .Fields("idordine").Value = 4
            .Fields("IT").Value = "Oneri cash"
            .Fields("EN").Value = "Expenditures Cash"
            .Update()
            .Close()
            sql = "select * from PrevisionaleCF where idordine = 5"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()

            End If
            .Fields("idordine").Value = 5
            .Fields("IT").Value = "Altri Pagamenti cash"
            .Fields("EN").Value = "Payables Cash"
            .Update()
            .Close()
        End With
        Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(Stringa)
        Resume Next
    End Sub
    ''' <summary>
    ''' Gives new numbers to this site's Transfershq rows that have DCambio 0 and whose
    ''' numerotransazionedc equals a NumeroTransazione already present for the same IdSede1,
    ''' including the row itself. Each such row gets a number from
    ''' ErrorHandling.AggiornaProgressivoPrimaNota.
    ''' </summary>
    Public Sub AggNumeroDC()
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
        ' Id_sedeglobale is appended as text, so it must turn into a numeric literal. A value of
        ' 3, for example, gives IdSede1 =3.
        sql = sql & vbCrLf & " (IdSede1 =" & Id_sedeglobale & " ) "
        sql = sql & vbCrLf & " AND (DCambio=0)"
        sql = sql & vbCrLf & " AND EXISTS"
        sql = sql & vbCrLf & "     (SELECT  NumeroTransazione"
        sql = sql & vbCrLf & "       FROM    Transfershq AS T"
        sql = sql & vbCrLf & "       WHERE  (IdSede1 =  Transfershq.IdSede1) "
        sql = sql & vbCrLf & "       AND (NumeroTransazione = Transfershq.numerotransazionedc))"
        With rrcd1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Dim bNumeroTransazione As Double
            Do Until .EOF
                ' The value stored is whatever bNumeroTransazione holds after this call. The call
                ' is made once per row, so each matching row is written with the value produced on
                ' its own pass.
                ErrorHandling.AggiornaProgressivoPrimaNota(bNumeroTransazione)
                .Fields("numerotransazionedc").Value = bNumeroTransazione
                .Update()
                .MoveNext()
            Loop
            .Close()
        End With
    End Sub
    ''' <summary>
    ''' Creates BilancioDataInChiusura, whose Id defaults to 1, and adds the A_DataBilancio
    ''' permission flag to AbilitazioneAccessi. Existing access rows get 0 from the NOT NULL
    ''' default. UpdateTables calls this routine once per database.
    ''' </summary>
    Private Sub CreaTabDataChiusuraBilancio()
        On Error Resume Next
        sql = " CREATE TABLE  BilancioDataInChiusura ("
        sql = sql & vbCrLf & " Id Int NOT NULL Default 1"
        sql = sql & vbCrLf & " , DataFine smalldatetime NULL"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        sql = " ALTER TABLE AbilitazioneAccessi ADD A_DataBilancio Bit Not Null Default (0)"
        cn.Execute(sql)
    End Sub
End Module
