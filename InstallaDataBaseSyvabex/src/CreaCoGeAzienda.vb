''' <summary>
''' Creates the CoGeDatiAzienda SQL Server database and its two link tables if they are not there
''' yet, and copies matching column values between two record sets. The two public Subs follow the
''' same steps against different connection settings (ConnServer or ConnServerLocale). Each opens
''' the shared Cn_Db on the server and looks up the name in master.dbo.sysdatabases. If the database
''' is missing and no .mdf file sits in the data folder, it creates the database, applies the option
''' set for the version in VerSql, reconnects to the new database and creates the tables. The result
''' goes to the shared trovato flag, and Cn_Db must be closed before either Sub is called.
''' </summary>
Module CreaCoGeAzienda
    ''' <summary>
    ''' Shared by both creation Subs. It is opened at the start of each and closed before each
    ''' normal return, so the two Subs must not overlap: Open on a connection that is already open
    ''' raises an error.
    ''' </summary>
    Dim Cn_Db As New ADODB.Connection
    ''' <summary>
    ''' Read-only keyset cursor over the sysdatabases lookup. It is only a presence test, so only
    ''' EOF is read and no field is used.
    ''' </summary>
    Dim RcdSql As New ADODB.Recordset
    ''' <summary>
    ''' Leaves trovato True when the database already exists or when it was created along with both
    ''' tables. It leaves trovato False when a table step failed, and leaves it unchanged when the
    ''' exit is taken because the .mdf file is already on disk.
    ''' </summary>
    Public Sub CreaDBAzienda()
        ' Errors jump to Errore, which only does Resume Next, so every failing statement is
        ' skipped and execution carries on with the next one. A failed ALTER is not reported to
        ' the caller, while a failure from the table step onward leaves trovato False.
        On Error GoTo Errore
        ' Used only in the sysdatabases lookup. The CREATE and ALTER statements below write the
        ' database name out literally, so renaming the database means changing both.
        Dim nomedb As String = "CoGeDatiAzienda"
        ' Set to False by the error handler on each failing statement. It is reset to True just
        ' before the table step, so only failures from there on reach trovato.
        Dim esito As Boolean = True
        ' Leggi_Server runs before ConnServer is read. Its return value goes into the shared sql
        ' variable, which later steps overwrite.
        sql = Leggi_Server()
        Stringa = ConnServer
        ' The server-level connection used for the lookup and for CREATE DATABASE, since it names
        ' no database of its own.
        Cn_Db.Open(Stringa)
        ' nomedb is a fixed literal here, so the filter is always the same constant name. An empty
        ' recordset (EOF) means the server has no database of that name.
        RcdSql.Open("SELECT * FROM master.dbo.sysdatabases WHERE name = N'" & nomedb & "' ", Cn_Db, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        ' The exact text of VerSql picks the option branch below.
        VerSql = F_SqlVersion()
        ' The file names are appended to this value with no separator, so it must end with a path
        ' separator. For example, a folder "D:\Sql\" gives "D:\Sql\CoGeDatiAzienda.mdf", while
        ' "D:\Sql" would give "D:\SqlCoGeDatiAzienda.mdf".
        Stringa = IndirizzoDbSql()
        'lo sistemo qui in quanto in fase di istallazione copio l'archivio
        If RcdSql.EOF Then
            ' A data file on disk with no database registered counts as an archive to be attached
            ' elsewhere, so nothing is created. trovato is not assigned on this path and keeps the
            ' value it had before the call.
            If Dir(Stringa & "CoGeDatiAzienda.mdf") <> "" Then
                Cn_Db.Close()
                Exit Sub
            Else
                If Dir(Stringa & "CoGeDatiAzienda.ldf") <> "" Then
                    ' A leftover log file with no data file is deleted so CREATE DATABASE can
                    ' write a new .ldf at the same path without a file clash.
                    Kill(Stringa & "CoGeDatiAzienda.ldf")
                End If
            End If
            ' The data file gets no SIZE, so the server's default applies. The log starts at 2 MB.
            ' Both grow by 10 percent, and the whole database uses the case-insensitive,
            ' accent-sensitive Latin1_General_CI_AS collation.
            Cn_Db.Execute("CREATE DATABASE [CoGeDatiAzienda]  ON (NAME = N'CoGeDatiAzienda_dat', FILENAME = N'" & Stringa & "CoGeDatiAzienda.mdf' ,  FILEGROWTH = 10%) LOG ON (NAME = N'CoGeDatiAzienda_log', FILENAME = N'" & Stringa & "CoGeDatiAzienda.ldf' , SIZE = 2, FILEGROWTH = 10%) COLLATE Latin1_General_CI_AS")

            ' Only the exact strings "2008", "2016", "2019" and "2022" select a branch. Any other
            ' value leaves the new database with the server's default options and goes straight to
            ' the table step. This branch uses sp_dboption, while the later branches set
            ' comparable options through ALTER DATABASE SET.
            If VerSql = "2008" Then
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'autoclose', N'true'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'bulkcopy', N'true'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'trunc. log', N'true'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'torn page detection', N'true'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'read only', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'dbo use', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'single', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'autoshrink', N'true'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'ANSI null default', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'recursive triggers', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'ANSI nulls', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'concat null yields null', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'cursor close on commit', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'default to local cursor', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'quoted identifier', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'ANSI warnings', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'auto create statistics', N'true'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'auto update statistics', N'true'")
                ' The leading CR/LF is only whitespace to the server. Assigning here overwrites
                ' the shared sql value taken from Leggi_Server.
                sql = vbCrLf & "ALTER DATABASE [CoGeDatiAzienda] SET MULTI_USER"
                Cn_Db.Execute(sql)

            ElseIf VerSql = "2016" Then

                ' Compatibility level 130 matches this branch's version. Unlike the 2008 branch,
                ' AUTO_CLOSE and AUTO_SHRINK are set OFF below.
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET COMPATIBILITY_LEVEL = 130")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_NULL_DEFAULT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_NULLS OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_PADDING OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_WARNINGS OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ARITHABORT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_CLOSE OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_SHRINK OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_UPDATE_STATISTICS ON ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET CURSOR_DEFAULT  GLOBAL ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET CONCAT_NULL_YIELDS_NULL OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET NUMERIC_ROUNDABORT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET QUOTED_IDENTIFIER OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET RECURSIVE_TRIGGERS OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET  DISABLE_BROKER ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET READ_COMMITTED_SNAPSHOT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET  READ_WRITE ")
                ' This branch uses FULL recovery, while the 2019 and 2022 branches use SIMPLE. The
                ' log then keeps growing by 10 percent steps until it is backed up.
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET RECOVERY FULL ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET  MULTI_USER ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET PAGE_VERIFY CHECKSUM  ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET DELAYED_DURABILITY = DISABLED ")
                ' DATABASE SCOPED CONFIGURATION acts on the connection's current database, so this
                ' USE is what points the following statements at the new database instead of the
                ' one the server connection started in.
                Cn_Db.Execute("USE [CoGeDatiAzienda]")
                ' Each pair sets the primary value and makes secondaries follow the primary.
                ' MAXDOP = 0 leaves the degree of parallelism to the server.
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                Cn_Db.Execute("USE [CoGeDatiAzienda]")
                ' The IF NOT EXISTS guard sends the MODIFY FILEGROUP only when PRIMARY is not
                ' already the default filegroup.
                Cn_Db.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CoGeDatiAzienda] MODIFY FILEGROUP [PRIMARY] DEFAULT")


            ElseIf VerSql = "2019" Then

                ' The same statements as the 2016 branch, apart from compatibility level 150 and
                ' SIMPLE recovery.
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET COMPATIBILITY_LEVEL = 150")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_NULL_DEFAULT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_NULLS OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_PADDING OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_WARNINGS OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ARITHABORT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_CLOSE OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_SHRINK OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_UPDATE_STATISTICS ON ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET CURSOR_DEFAULT  GLOBAL ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET CONCAT_NULL_YIELDS_NULL OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET NUMERIC_ROUNDABORT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET QUOTED_IDENTIFIER OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET RECURSIVE_TRIGGERS OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET  DISABLE_BROKER ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET READ_COMMITTED_SNAPSHOT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET  READ_WRITE ")
                ' SIMPLE recovery lets the log be reused after checkpoints, so the 2 MB log does
                ' not need log backups to stay small.
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET RECOVERY SIMPLE ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET  MULTI_USER ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET PAGE_VERIFY CHECKSUM  ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET DELAYED_DURABILITY = DISABLED ")
                Cn_Db.Execute("USE [CoGeDatiAzienda]")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                Cn_Db.Execute("USE [CoGeDatiAzienda]")
                Cn_Db.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CoGeDatiAzienda] MODIFY FILEGROUP [PRIMARY] DEFAULT")


            ElseIf VerSql = "2022" Then

                ' The same statements as the 2019 branch, with compatibility level 160.
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET COMPATIBILITY_LEVEL = 160")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_NULL_DEFAULT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_NULLS OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_PADDING OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_WARNINGS OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ARITHABORT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_CLOSE OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_SHRINK OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_UPDATE_STATISTICS ON ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET CURSOR_DEFAULT  GLOBAL ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET CONCAT_NULL_YIELDS_NULL OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET NUMERIC_ROUNDABORT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET QUOTED_IDENTIFIER OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET RECURSIVE_TRIGGERS OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET  DISABLE_BROKER ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET READ_COMMITTED_SNAPSHOT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET  READ_WRITE ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET RECOVERY SIMPLE ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET  MULTI_USER ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET PAGE_VERIFY CHECKSUM  ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET DELAYED_DURABILITY = DISABLED ")
                Cn_Db.Execute("USE [CoGeDatiAzienda]")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                Cn_Db.Execute("USE [CoGeDatiAzienda]")
                Cn_Db.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CoGeDatiAzienda] MODIFY FILEGROUP [PRIMARY] DEFAULT")

            End If

            ' trovato goes to True at the end only when opening the new database and creating the
            ' tables succeed; failed options above are still skipped by the handler.
            trovato = False
            ' Any error from here on, in the reconnection or either CREATE TABLE, clears esito
            ' again and ends up in trovato.
            esito = True
            ' Closed before reopening, because Open on an open ADODB connection fails. The reopen
            ' below also names the new database directly, instead of relying on the USE statements
            ' above.
            Cn_Db.Close()
            'CREA la tabella dei link;
            nomedb = "CoGeDatiAzienda"

            Stringa = ConnServer
            ' The key is appended straight after ConnServer. The result parses only if ConnServer
            ' ends in a way that keeps "DATABase=" a separate keyword, such as a trailing
            ' semicolon. The key name itself is matched without regard to case.
            Stringa = Stringa & "DATABase=CoGeDatiAzienda"
            Cn_Db.Open(Stringa)
            On Error GoTo Errore
            ' The column list is built one fragment at a time. Each fragment after the first
            ' starts with its own comma, so a column can be added or removed by adding or removing
            ' its line. Note that Npassw and nometerminale have no trailing space, but the
            ' following fragment begins with spaces.
            sql = "CREATE TABLE [link_programma] ("
            sql = sql & "  [id] [int] IDENTITY (1, 1) NOT NULL "
            sql = sql & "  ,[NomeAzienda] [varchar] (255) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[Stringa_connessione_sql] [nvarchar] (255) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[npw_access] [nvarchar] (255) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[npw_sql] [nvarchar] (255) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[wzzip] [nvarchar] (255) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[wzunzip] [nvarchar] (50) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[Nserver] [nvarchar] (250) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[dbname] [nvarchar] (50) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[nRoot] [nvarchar] (50) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[Npassw] [nvarchar] (50) COLLATE Latin1_General_CI_AS NULL"
            ' ultimo is a non-null bit, and the string default '0' is converted to 0, so new rows
            ' start unset unless a value is given.
            sql = sql & "  ,[ultimo] bit not null default '0' "
            sql = sql & "  ,[IndirizzoMdf] [nvarchar] (255) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[IndirizzoLdf] [nvarchar] (255) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[nometerminale] [nvarchar] (255) COLLATE Latin1_General_CI_AS NULL"
            sql = sql & vbCrLf & ") "
            ' If link_programma already exists, this raises an error that clears esito, and
            ' execution goes on to the second table anyway.
            Cn_Db.Execute(sql)

            ' The second table keeps ultimo as a non-null int defaulting to 0, not a bit as in
            ' link_programma, so it can hold values other than 0 and 1.
            sql = "create table link_programmaTerminale "
            sql = sql & vbCrLf & " (idAutonumber int NOT NULL IDENTITY (1, 1),"
            sql = sql & vbCrLf & " Nometerminale nvarchar(255) null,"
            sql = sql & vbCrLf & " ultimo int not null default 0)"
            Cn_Db.Execute(sql)
            Cn_Db.Close()
            ' The result is True only if the reconnection and both CREATE TABLE statements raised
            ' no error.
            trovato = esito
        Else
            ' The database is already registered. Both objects are closed so that the next call
            ' can reopen them.
            RcdSql.Close()
            Cn_Db.Close()
            ' An existing database counts as success, even if it lacks the link tables. The tables
            ' are not checked here.
            trovato = True
        End If

        ' Without this exit, the normal path would fall through into Errore and set esito with no
        ' error active. Resume Next would then fail because no error is pending.
        Exit Sub
' Reached from any failing statement in the Sub, including the connection Open and the
' sysdatabases lookup.
Errore:
        esito = False
        ' Goes on with the statement after the failing one. A failed Execute therefore only skips
        ' that single SQL command.
        Resume Next
    End Sub

    ''' <summary>
    ''' Same steps as CreaDBAzienda, but the server comes from Leggi_ServerLocal and
    ''' ConnServerLocale. The database and file names are identical, so both Subs aimed at one
    ''' server find the same database. The file folder still comes from IndirizzoDbSql for both.
    ''' </summary>
    Public Sub CreaDBAziendaTemp()
        ' Errors are absorbed one statement at a time, as in CreaDBAzienda.
        On Error GoTo Errore
        Dim nomedb As String = "CoGeDatiAzienda"
        Dim esito As Boolean = True

        ' Its return value goes into the shared sql variable and is overwritten by later
        ' assignments.
        sql = Leggi_ServerLocal()
        Stringa = ConnServerLocale
        ' Opens the shared Cn_Db, which must be closed at this point, for example by a previous
        ' call returning on its normal path.
        Cn_Db.Open(Stringa)
        ' An empty result means the database is not registered on the local server.
        RcdSql.Open("SELECT * FROM master.dbo.sysdatabases WHERE name = N'" & nomedb & "' ", Cn_Db, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        VerSql = F_SqlVersion()
        ' Must end with a path separator, because the .mdf and .ldf names are appended to it
        ' directly.
        Stringa = IndirizzoDbSql()
        'lo sistemo qui in quanto in fase di istallazione copio l'archivio
        If RcdSql.EOF Then
            ' Returning here leaves trovato unassigned, with the value it had before the call.
            If Dir(Stringa & "CoGeDatiAzienda.mdf") <> "" Then
                Cn_Db.Close()
                Exit Sub
            Else
                If Dir(Stringa & "CoGeDatiAzienda.ldf") <> "" Then
                    ' Removes an orphan log so the new LOG ON file can be created at that path.
                    Kill(Stringa & "CoGeDatiAzienda.ldf")
                End If
            End If
            ' The same file layout and collation as in CreaDBAzienda.
            Cn_Db.Execute("CREATE DATABASE [CoGeDatiAzienda]  ON (NAME = N'CoGeDatiAzienda_dat', FILENAME = N'" & Stringa & "CoGeDatiAzienda.mdf' ,  FILEGROWTH = 10%) LOG ON (NAME = N'CoGeDatiAzienda_log', FILENAME = N'" & Stringa & "CoGeDatiAzienda.ldf' , SIZE = 2, FILEGROWTH = 10%) COLLATE Latin1_General_CI_AS")

            ' Unmatched VerSql values skip every option statement and keep the server defaults.
            If VerSql = "2008" Then
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'autoclose', N'true'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'bulkcopy', N'true'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'trunc. log', N'true'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'torn page detection', N'true'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'read only', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'dbo use', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'single', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'autoshrink', N'true'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'ANSI null default', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'recursive triggers', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'ANSI nulls', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'concat null yields null', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'cursor close on commit', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'default to local cursor', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'quoted identifier', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'ANSI warnings', N'false'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'auto create statistics', N'true'")
                Cn_Db.Execute(" sp_dboption N'CoGeDatiAzienda', N'auto update statistics', N'true'")
                sql = vbCrLf & "ALTER DATABASE [CoGeDatiAzienda] SET MULTI_USER"
                Cn_Db.Execute(sql)

            ElseIf VerSql = "2016" Then


                ' Compatibility level 130, with AUTO_CLOSE and AUTO_SHRINK turned OFF, the
                ' opposite of the 2008 branch.
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET COMPATIBILITY_LEVEL = 130")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_NULL_DEFAULT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_NULLS OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_PADDING OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_WARNINGS OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ARITHABORT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_CLOSE OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_SHRINK OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_UPDATE_STATISTICS ON ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET CURSOR_DEFAULT  GLOBAL ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET CONCAT_NULL_YIELDS_NULL OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET NUMERIC_ROUNDABORT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET QUOTED_IDENTIFIER OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET RECURSIVE_TRIGGERS OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET  DISABLE_BROKER ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET READ_COMMITTED_SNAPSHOT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET  READ_WRITE ")
                ' FULL recovery here, against SIMPLE in the 2019 and 2022 branches below.
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET RECOVERY FULL ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET  MULTI_USER ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET PAGE_VERIFY CHECKSUM  ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET DELAYED_DURABILITY = DISABLED ")
                ' Switches the current database so the scoped configuration statements below apply
                ' to CoGeDatiAzienda.
                Cn_Db.Execute("USE [CoGeDatiAzienda]")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                Cn_Db.Execute("USE [CoGeDatiAzienda]")
                ' Makes PRIMARY the default filegroup only when it is not already the default.
                Cn_Db.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CoGeDatiAzienda] MODIFY FILEGROUP [PRIMARY] DEFAULT")

            ElseIf VerSql = "2019" Then

                ' Level 150, otherwise the same as the 2016 list except for SIMPLE recovery.
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET COMPATIBILITY_LEVEL = 150")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_NULL_DEFAULT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_NULLS OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_PADDING OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_WARNINGS OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ARITHABORT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_CLOSE OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_SHRINK OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_UPDATE_STATISTICS ON ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET CURSOR_DEFAULT  GLOBAL ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET CONCAT_NULL_YIELDS_NULL OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET NUMERIC_ROUNDABORT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET QUOTED_IDENTIFIER OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET RECURSIVE_TRIGGERS OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET  DISABLE_BROKER ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET READ_COMMITTED_SNAPSHOT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET  READ_WRITE ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET RECOVERY SIMPLE ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET  MULTI_USER ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET PAGE_VERIFY CHECKSUM  ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET DELAYED_DURABILITY = DISABLED ")
                Cn_Db.Execute("USE [CoGeDatiAzienda]")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                Cn_Db.Execute("USE [CoGeDatiAzienda]")
                Cn_Db.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CoGeDatiAzienda] MODIFY FILEGROUP [PRIMARY] DEFAULT")

            ElseIf VerSql = "2022" Then

                ' Level 160, otherwise the same as the 2019 list.
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET COMPATIBILITY_LEVEL = 160")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_NULL_DEFAULT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_NULLS OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_PADDING OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ANSI_WARNINGS OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET ARITHABORT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_CLOSE OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_SHRINK OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_UPDATE_STATISTICS ON ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET CURSOR_DEFAULT  GLOBAL ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET CONCAT_NULL_YIELDS_NULL OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET NUMERIC_ROUNDABORT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET QUOTED_IDENTIFIER OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET RECURSIVE_TRIGGERS OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET  DISABLE_BROKER ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET READ_COMMITTED_SNAPSHOT OFF ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET  READ_WRITE ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET RECOVERY SIMPLE ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET  MULTI_USER ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET PAGE_VERIFY CHECKSUM  ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                Cn_Db.Execute("ALTER DATABASE [CoGeDatiAzienda] SET DELAYED_DURABILITY = DISABLED ")
                Cn_Db.Execute("USE [CoGeDatiAzienda]")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                Cn_Db.Execute("USE [CoGeDatiAzienda]")
                Cn_Db.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CoGeDatiAzienda] MODIFY FILEGROUP [PRIMARY] DEFAULT")

            End If

            ' From here on, trovato can only end up True through esito.
            trovato = False
            ' Discards any failures recorded while the options above were applied.
            esito = True
            ' Must be closed before the reopen below, since the same connection object is reused.
            Cn_Db.Close()
            'CREA la tabella dei link;

            nomedb = "CoGeDatiAzienda"

            Stringa = ConnServerLocale
            ' Concatenated with no separator added, so ConnServerLocale must already end with one
            ' for the database keyword to parse.
            Stringa = Stringa & "DATABase=CoGeDatiAzienda"
            ' Connects directly to the new database, so the unqualified table names below are
            ' created there.
            Cn_Db.Open(Stringa)
            On Error GoTo Errore
            ' The same table definition as in CreaDBAzienda. The two copies must be kept in step
            ' when a column changes.
            sql = "CREATE TABLE [link_programma] ("
            sql = sql & "  [id] [int] IDENTITY (1, 1) NOT NULL "
            sql = sql & "  ,[NomeAzienda] [varchar] (255) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[Stringa_connessione_sql] [nvarchar] (255) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[npw_access] [nvarchar] (255) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[npw_sql] [nvarchar] (255) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[wzzip] [nvarchar] (255) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[wzunzip] [nvarchar] (50) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[Nserver] [nvarchar] (250) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[dbname] [nvarchar] (50) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[nRoot] [nvarchar] (50) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[Npassw] [nvarchar] (50) COLLATE Latin1_General_CI_AS NULL"
            sql = sql & "  ,[ultimo] bit not null default '0' "
            sql = sql & "  ,[IndirizzoMdf] [nvarchar] (255) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[IndirizzoLdf] [nvarchar] (255) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[nometerminale] [nvarchar] (255) COLLATE Latin1_General_CI_AS NULL"
            sql = sql & vbCrLf & ") "
            Cn_Db.Execute(sql)

            ' ultimo is an int here, unlike the bit column of the same name in link_programma.
            sql = "create table link_programmaTerminale "
            sql = sql & vbCrLf & " (idAutonumber int NOT NULL IDENTITY (1, 1),"
            sql = sql & vbCrLf & " Nometerminale nvarchar(255) null,"
            sql = sql & vbCrLf & " ultimo int not null default 0)"
            Cn_Db.Execute(sql)
            ' Leaves the shared connection closed, as the next call to either Sub needs.
            Cn_Db.Close()
            ' trovato is True only when the CREATE TABLE statements succeeded.
            trovato = esito
        Else
            ' Both shared objects are closed on this path, so a later call can reopen them.
            RcdSql.Close()
            Cn_Db.Close()
            trovato = True
        End If

        ' Keeps the normal path out of the error handler.
        Exit Sub
Errore:
        ' Marks the run as failed. This only affects trovato if it happens after the reset just
        ' before the table step.
        esito = False
        ' Continues with the next statement, so one failed command does not stop the ones after
        ' it.
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies each field value of rrcd0 into the field of rrcd1 with the same name, compared
    ''' without regard to case. The id field is left out. For example, with rrcd0 fields id,
    ''' NomeAzienda, dbname and rrcd1 fields ID, nomeazienda, DBNAME, ultimo, only NomeAzienda and
    ''' dbname are copied. ultimo keeps its value and ID is never written.
    ''' </summary>
    Private Sub AggiornaRecordLink()
        ' In Visual Basic .NET the single As clause gives both h and elemento the Integer type.
        Dim h, elemento As Integer

        ' Walks the source fields by index from 0 to Count - 1. An empty Fields collection runs no
        ' iteration.
        For elemento = 0 To rrcd0.Fields.Count - 1
            ' Runs again on each pass and stays active for the rest of the Sub. A failing read or
            ' assignment, such as a read-only or type-mismatched target field, skips only that
            ' statement.
            On Error Resume Next
            ' The id field is excluded, so an identity key in the target is never overwritten.
            If LCase(rrcd0.Fields(elemento).Name) = "id" Then
                Continue For
            Else
                ' A linear search through the target fields for each source field, so the cost is
                ' the product of the two field counts.
                For h = 0 To rrcd1.Fields.Count - 1
                    ' Both sides go through LCase, so "DbName" and "dbname" match. A source field
                    ' with no counterpart in rrcd1 is simply not copied.
                    If LCase(rrcd1.Fields(h).Name) = LCase(rrcd0.Fields(elemento).Name) Then
                        With rrcd1.Fields(h)
                            ' Only the field value of rrcd1 changes here. Nothing in this Sub
                            ' saves the record set.
                            .Value = rrcd0.Fields(elemento).Value
                        End With
                        ' Stops at the first match, so if rrcd1 had two fields whose names differ
                        ' only in case, only the first would be written.
                        Exit For
                    End If
                Next h
            End If
        Next elemento
    End Sub

End Module
