' Creates SQL Server tables over the shared connection cn_Synchro and seeds one of them, building
' each statement in the shared sql string before executing it. CreaTabCashFlows creates
' PrevisionaleCF and then writes five label rows through the shared recordset rrcd1, one idordine
' at a time. CreaTabPersonalizzate runs a long series of independent CREATE TABLE statements. Both
' routines resume after an error, so one failing statement, such as creating a table that already
' exists, does not stop the rest. Only CreaTabPersonalizzate reports the failure and logs the
' statement.
Imports ADODB

Partial Module CreaTabelle_14


    ''' <summary>
    ''' Creates the PrevisionaleCF table and makes sure rows with idordine 1 to 5 exist with fixed
    ''' Italian and English labels. Running it again does not add duplicates: the CREATE fails and
    ''' is skipped, and each existing row has its labels rewritten.
    ''' </summary>
    Public Sub CreaTabCashFlows()

        On Error Resume Next

        ' Any error jumps to Err_Renamed, which resumes with the following statement and shows
        ' nothing. A failed CREATE (for example, because the table exists) therefore still lets
        ' the seeding below run.
        On Error GoTo Err_Renamed

        ' Neither column has a primary key or unique constraint, so only the select-then-add
        ' pattern below keeps one row per IdOrdine.
        sql = "Create table PrevisionaleCF ("
        sql = sql & vbCrLf & "  Id   int  NOT NULL IDENTITY(1,1) "
        sql = sql & vbCrLf & ",  IdOrdine   int  NOT NULL"
        sql = sql & vbCrLf & ",  IT   nvarchar (50)  NULL"
        sql = sql & vbCrLf & ",  EN   nvarchar (50)  NULL"
        sql = sql & vbCrLf & ") "

        cn_Synchro.Execute(sql)

        With rrcd1

            ' Each block selects the row for one idordine. The Close at the end of each block is
            ' required because ADO refuses to Open a recordset object that is still open, and
            ' rrcd1 is reused for every block.
            sql = "select * from PrevisionaleCF where idordine = 1"
            ' A keyset cursor with pessimistic locking gives an updatable recordset, which AddNew
            ' and Update need.
            .Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' When no row matches, a new row is added. Otherwise the assignments below edit the
            ' current row, which is the first match if several rows share this idordine. Example:
            ' on a second run, idordine 2 is found, EOF is False, and Update rewrites IT to "Rate"
            ' and EN to "Installments".
            If .EOF Then .AddNew()
            ' For a new row this fills the NOT NULL IdOrdine column. Without it, Update would
            ' fail; for an existing row it rewrites the same value.
            .Fields("idordine").Value = 1
            .Fields("IT").Value = "Saldo Iniziale"
            .Fields("EN").Value = "Starting Balance"
            .Update()
            .Close()
            sql = "select * from PrevisionaleCF where idordine = 2"
            .Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF Then .AddNew()
            .Fields("idordine").Value = 2
            .Fields("IT").Value = "Rate"
            .Fields("EN").Value = "Installments"
            .Update()
            .Close()
            sql = "select * from PrevisionaleCF where idordine = 3"
            .Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF Then .AddNew()
            .Fields("idordine").Value = 3
            .Fields("IT").Value = "Trasferimenti"
            .Fields("EN").Value = "Transfers"
            .Update()
            .Close()
            sql = "select * from PrevisionaleCF where idordine = 4"
            .Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF Then .AddNew()
            .Fields("idordine").Value = 4
            .Fields("IT").Value = "Oneri cash"
            .Fields("EN").Value = "Expenditures Cash"
            .Update()
            .Close()
            sql = "select * from PrevisionaleCF where idordine = 5"
            .Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF Then .AddNew()
            .Fields("idordine").Value = 5
            .Fields("IT").Value = "Altri Pagamenti cash"
            .Fields("EN").Value = "Payables Cash"
            .Update()
            .Close()


        End With

Exit_Sub:

        Exit Sub

' The handler only resumes, so a failing Open also makes the following field assignments and
' Update fail silently for that block.
Err_Renamed:

        Resume Next

    End Sub

    ''' <summary>
    ''' Creates a set of mapping and payroll tables, each with its own Execute. When a statement
    ''' fails, the handler shows the error, saves the statement text and resumes at the next
    ''' assignment, which is the start of the next table. Re-running it on a database that already
    ''' has these tables shows one message per table.
    ''' </summary>
    Private Sub CreaTabPersonalizzate()
        On Error GoTo Err_Renamed


        ' Bracketed names and ON [PRIMARY] are T-SQL, so cn_Synchro must reach SQL Server. The
        ' IDENTITY column is not declared as a primary key.
        sql = " CREATE  TABLE [BustePagaVellalorCodiciPersonale]("
        sql = sql & vbCrLf & "[ID] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[Codicedipendente] [int] NULL,"
        sql = sql & vbCrLf & "[Cognomeenome] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[IdContatto] [int] NOT NULL DEFAULT ((0))"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        ' Same layout as the previous table, except that Codicedipendente is nvarchar(15) instead
        ' of int.
        sql = " CREATE  TABLE [BustePagaVellalorCodiciPersonale2016]("
        sql = sql & vbCrLf & "[ID] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[Codicedipendente] [nvarchar](15) NULL,"
        sql = sql & vbCrLf & "[Cognomeenome] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[IdContatto] [int] NOT NULL DEFAULT ((0))"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)


        ' Here Codicedipendente is nvarchar(20), IdContatto may be NULL, and a Seleziona bit
        ' column is added that defaults to 0.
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

        ' The id column is not IDENTITY and defaults to 0, so inserts that omit it all store 0.
        sql = " CREATE  TABLE [BustePagaVellalorCollegaCampiConti2016]("
        sql = sql & vbCrLf & "[id] [int] NOT NULL DEFAULT ((0)) ,"
        sql = sql & vbCrLf & "[Descrizione] [nvarchar](255) NULL"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        ' Debito and Credito are NOT NULL with default 0, so an insert that omits either stores 0
        ' rather than NULL. idBusta is generated here by IDENTITY.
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
        ' Every payment must name an idBusta, but nothing checks that it matches a row in
        ' BustePagaVellalorDebito.
        sql = sql & vbCrLf & "[idBusta] [int] NOT NULL,"
        sql = sql & vbCrLf & "[DataPagamento] [smalldatetime] NULL,"
        ' As in BustePagaVellalorDebito, the amounts default to 0 instead of NULL, and Flag
        ' defaults to 0.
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

        ' Column for column identical to BustePagaVellalorSedi.
        sql = " CREATE  TABLE [BustePagaVellalorSedi2016]("
        sql = sql & vbCrLf & "[ID] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[Codicesededilavoro] [int] NULL,"
        sql = sql & vbCrLf & "[Descrsededilavoro] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[IdSede] [int] NULL"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)


        ' The generated key here is named idAutonumber, not ID.
        sql = " CREATE  TABLE [BustePagaVellalorTabellaBase]("
        sql = sql & vbCrLf & "[idAutonumber] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[CodiceClassificazioneEconomica] [int] NULL,"
        sql = sql & vbCrLf & "[DescrizioneCodiceClassificazione] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[CampoNpw] [nvarchar](50) NULL,"
        sql = sql & vbCrLf & "[IdContoNpw] [int] NULL"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        ' IdCampoNpw and NonLeggere are NOT NULL with default 0, so rows inserted without them
        ' read as unlinked (0) and as a False bit.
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


        ' Has no IDENTITY column. Each of the thirteen IdConto columns after IdConto defaults to
        ' 0, so a row inserted with only IdTipoContatto and IdConto gets 0 in all thirteen.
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
        ' The last column carries no trailing comma. Appending a column means adding a comma here
        ' as well.
        sql = sql & vbCrLf & "[IdContoFdoOPFerie] [int] NOT NULL DEFAULT ((0)) "
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        ' Extends CollegamentoBancheLocoBase, created next, with IdSede and Idprogetto columns.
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

        ' ID1 is the generated key, while ID is a plain nullable int that the inserting code must
        ' fill.
        sql = " CREATE  TABLE [CollegamentoProgettiXls]("
        sql = sql & vbCrLf & "[ID1] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[ID] [int] NULL,"
        sql = sql & vbCrLf & "[TitoloBreve] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & "[titoloBreveXls] [nvarchar](255) NULL"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        ' id is NOT NULL with no IDENTITY or default, so every insert must supply it.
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


        ' Like JLocoListaCampi, id must be supplied on every insert.
        sql = " CREATE  TABLE [PnLocoCollegamentoCombo]("
        sql = sql & vbCrLf & "[id] [int] NOT NULL,"
        sql = sql & vbCrLf & "[Collegamento] [nvarchar](255) NULL"
        sql = sql & vbCrLf & ") ON [PRIMARY]"
        cn_Synchro.Execute(sql)

        ' Pay and Exp are bit flags that default to 0 when an insert omits them.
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


Exit_Sub:

        Exit Sub

Err_Renamed:
        ' sql still holds the statement that failed, because the error is raised by Execute before
        ' the next block reassigns sql.
        MsgBox(Err.Description)
        ' Saves the failing statement text with SalvaInTxtComando before execution moves on.
        SalvaInTxtComando(sql)
        ' Resumes at the statement after the failed Execute, which starts building the next table,
        ' so the remaining tables are still attempted.
        Resume Next
    End Sub

End Module
