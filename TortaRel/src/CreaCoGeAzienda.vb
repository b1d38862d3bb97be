' Ensures that a SQL Server database named CoGeDatiAzienda exists, creating it with
' version-specific options when the server does not list it, and creates the tables link_programma
' and link_programmaTerminale in it. CreaDBAzienda works against the server in
' ApriDbSede.ConnServer and the folder in VerDb.IndirizzoDbSql. CreaDBAziendaTemp works against
' ApriDbSede.ConnServerLocale and a fixed folder under C:\Coge chosen from ApriDbSede.VerSqlTmp,
' and adds tables only to a database it has just created. Both subs share one module-level
' connection and recordset, closing them if open on entry, and both use ApriDbSede.Stringa as
' scratch text. Each reports through its ByRef trovato argument.
Imports ADODB

Module CreaCoGeAzienda

    ''' <summary>
    ''' Shared by both subs: each closes it if open, opens it on the server, later reopens it on the
    ''' new database, and closes it before returning on each path that completes.
    ''' </summary>
    Dim Cn_Db As New ADODB.Connection
    ''' <summary>
    ''' Holds only the sysdatabases lookup whose EOF decides whether the database must be created;
    ''' the state check at the start of each sub closes it before it is reopened.
    ''' </summary>
    Dim RcdSql As New ADODB.Recordset

    ''' <summary>
    ''' Sets trovato to True when the database already existed or has just been created, after
    ''' trying to create both tables. Sets it to False when the server does not list the database
    ''' but CoGeDatiAzienda.mdf is already in VerDb.IndirizzoDbSql; in that case nothing is created.
    ''' Errors raised before the table step, such as a failed connection or CREATE DATABASE, are not
    ''' handled here and reach the caller.
    ''' </summary>
    Sub CreaDBAzienda(ByRef trovato As Boolean)
        Dim nomeDb As String

        ' Only the sysdatabases lookup uses this variable; the CREATE and ALTER statements and the
        ' file names below spell the name out, so a rename must change all of them.
        nomeDb = "CoGeDatiAzienda"

        ' ApriDbSede.Stringa is shared scratch text. Here it holds the server connection string,
        ' which names no database; later in this sub it holds a folder or file path and then the
        ' connection string for the new database.
        ApriDbSede.Stringa = ApriDbSede.ConnServer
        ' Both objects are module-level and may still be open from an earlier call, including one
        ' that stopped on an error; ADO refuses to open an object that is already open, so they
        ' are closed first.
        If RcdSql.State <> ObjectStateEnum.adStateClosed Then RcdSql.Close()
        If Cn_Db.State <> ObjectStateEnum.adStateClosed Then Cn_Db.Close()
        Cn_Db.Open(ApriDbSede.Stringa)
        ' sysdatabases has one row per database on the server, so EOF after this query means no
        ' database named CoGeDatiAzienda exists there. The result is only tested for EOF; no field
        ' is read.
        RcdSql.Open("SELECT * FROM master.dbo.sysdatabases WHERE name = N'" & nomeDb & "' ", Cn_Db, CursorTypeEnum.adOpenKeyset, _
        LockTypeEnum.adLockPessimistic)
        ' From here Stringa holds the data folder, and this is the value the caller finds in it if
        ' the sub leaves through the early exit below. The folder is concatenated directly with
        ' file names, so it must end with a path separator: for example C:\Coge\Sedi\ gives
        ' C:\Coge\Sedi\CoGeDatiAzienda.mdf.
        ApriDbSede.Stringa = VerDb.IndirizzoDbSql
        ' controlla se il db è già presente nel server
        '
        If RcdSql.EOF Then

            ' verifica se i db sono presenti nella cartella
            ' file dati
            trovato = False
            ' Dir looks at the file system of the machine running this code, while the FILENAME in
            ' CREATE DATABASE is resolved by the SQL Server service. The check and the files the
            ' server creates therefore match only when the folder path means the same place on
            ' both. A data file that exists but is not listed by the server is left alone: the sub
            ' returns with trovato False and creates nothing.
            If Dir(VerDb.IndirizzoDbSql & "CoGeDatiAzienda.mdf", FileAttribute.Normal) <> "" Then
                ' Closing the ADO connection also closes the recordset opened on it, so both
                ' shared objects are released on this early return.
                Cn_Db.Close()
                Exit Sub
            Else
                ' file di log
                ApriDbSede.Stringa = VerDb.IndirizzoDbSql & "CoGeDatiAzienda.ldf"
                ' A log file without its data file is deleted so that CREATE DATABASE can write a
                ' new CoGeDatiAzienda.ldf; SQL Server will not create a database file over one
                ' that already exists.
                If Dir(ApriDbSede.Stringa, FileAttribute.Normal) <> "" Then
                    Kill(VerDb.IndirizzoDbSql & "CoGeDatiAzienda.ldf")
                End If
            End If
            ' crea il db
            Cn_Db.Execute("CREATE DATABASE [CoGeDatiAzienda]  ON " & _
            "(NAME = N'CoGeDatiAzienda_dat', FILENAME = N'" & VerDb.IndirizzoDbSql & "CoGeDatiAzienda.mdf'" & _
            " ,  FILEGROWTH = 10%) LOG ON " & _
            "(NAME = N'CoGeDatiAzienda_log', FILENAME = N'" & VerDb.IndirizzoDbSql & "CoGeDatiAzienda.ldf'" & _
            " , SIZE = 2, FILEGROWTH = 10%) COLLATE Latin1_General_CI_AS")

            ' The CREATE DATABASE above runs before any error handler, so if it fails the error
            ' goes to the caller and no options or tables are set up. The options then depend on
            ' ApriDbSede.VerSql: "2008", "2016", "2019" and "2022" each have a block, and any
            ' other value leaves the server's defaults on the new database.
            If ApriDbSede.VerSql = "2008" Then

                ' sp_dboption is the older procedure for database options and is absent from newer
                ' SQL Server releases, so only the 2008 block uses it; each call sets one option
                ' by its descriptive name to true or false.
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'autoclose', N'true'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'bulkcopy', N'true'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'trunc. log', N'true'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'torn page detection', N'true'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'read only', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'dbo use', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'single', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'autoshrink', N'true'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'ANSI null default', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'recursive triggers', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'ANSI nulls', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'concat null yields null', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'cursor close on commit', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'default to local cursor', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'quoted identifier', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'ANSI warnings', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'auto create statistics', N'true'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'auto update statistics', N'true'")

                ' The leading line break is ignored by SQL Server; MULTI_USER allows any number of
                ' connections to the database.
                sql = vbCrLf & "ALTER DATABASE [CogeDatiAzienda] SET MULTI_USER"
                Cn_Db.Execute(sql)
            Else
                ' The 2016 block sets compatibility level 130. It differs from the 2019 and 2022
                ' blocks only in that level and in using RECOVERY FULL instead of SIMPLE.
                If ApriDbSede.VerSql = "2016" Then
                    ' Compatibility level 130 makes the database follow the behaviour of that
                    ' level rather than the server's newest one, provided the server supports it.
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET COMPATIBILITY_LEVEL = 130")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULL_DEFAULT OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULLS OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_PADDING OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_WARNINGS OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ARITHABORT OFF ")
                    ' AUTO_CLOSE and AUTO_SHRINK, which the 2008 block turns on, are turned off in
                    ' this and the later blocks; the ANSI, quoted identifier and concat-null
                    ' switches are OFF, as the 2008 block sets them to false.
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CLOSE OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_SHRINK OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS ON ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_DEFAULT  GLOBAL ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET CONCAT_NULL_YIELDS_NULL OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET NUMERIC_ROUNDABORT OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET QUOTED_IDENTIFIER OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECURSIVE_TRIGGERS OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET  DISABLE_BROKER ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET READ_COMMITTED_SNAPSHOT OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET  READ_WRITE ")
                    ' With the FULL recovery model the log keeps its records until a log backup is
                    ' taken, so the .ldf can grow well past its 2 MB start in 10% steps.
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECOVERY FULL ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET  MULTI_USER ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET PAGE_VERIFY CHECKSUM  ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET DELAYED_DURABILITY = DISABLED ")
                    ' ALTER DATABASE SCOPED CONFIGURATION acts on the connection's current
                    ' database, so USE must switch to CoGeDatiAzienda first; the connection stays
                    ' there until it is closed below.
                    Cn_Db.Execute("USE [CogeDatiAzienda]")
                    ' Each scoped setting is paired with a FOR SECONDARY line that makes secondary
                    ' replicas take the primary's value.
                    Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                    Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                    Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                    Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                    Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                    Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                    Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                    Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                Else
                    ' The 2019 block sets compatibility level 150 and uses SIMPLE recovery; every
                    ' other statement matches the 2016 block.
                    If ApriDbSede.VerSql = "2019" Then
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET COMPATIBILITY_LEVEL = 150")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULL_DEFAULT OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULLS OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_PADDING OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_WARNINGS OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ARITHABORT OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CLOSE OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_SHRINK OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS ON ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_DEFAULT  GLOBAL ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET CONCAT_NULL_YIELDS_NULL OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET NUMERIC_ROUNDABORT OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET QUOTED_IDENTIFIER OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECURSIVE_TRIGGERS OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET  DISABLE_BROKER ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET READ_COMMITTED_SNAPSHOT OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET  READ_WRITE ")
                        ' With SIMPLE recovery, log space is reused after checkpoints without log
                        ' backups, which keeps the .ldf small.
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECOVERY SIMPLE ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET  MULTI_USER ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET PAGE_VERIFY CHECKSUM  ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET DELAYED_DURABILITY = DISABLED ")
                        Cn_Db.Execute("USE [CogeDatiAzienda]")
                        Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                        Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                        Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                        Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                        Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                        Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                        Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                        Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                    Else
                        ' The 2022 block repeats the 2019 statements with compatibility level 160.
                        If ApriDbSede.VerSql = "2022" Then
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET COMPATIBILITY_LEVEL = 160")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULL_DEFAULT OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULLS OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_PADDING OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_WARNINGS OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ARITHABORT OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CLOSE OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_SHRINK OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS ON ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_DEFAULT  GLOBAL ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET CONCAT_NULL_YIELDS_NULL OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET NUMERIC_ROUNDABORT OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET QUOTED_IDENTIFIER OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECURSIVE_TRIGGERS OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET  DISABLE_BROKER ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET READ_COMMITTED_SNAPSHOT OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET  READ_WRITE ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECOVERY SIMPLE ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET  MULTI_USER ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET PAGE_VERIFY CHECKSUM  ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET DELAYED_DURABILITY = DISABLED ")
                            Cn_Db.Execute("USE [CogeDatiAzienda]")
                            Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                            Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                            Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                            Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                            Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                            Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                            Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                            Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                        End If
                    End If
                End If
            End If
            trovato = False

            ' Reopening with the database named in the connection string makes the tables below
            ' land in CoGeDatiAzienda for every branch, including "2008" and unmatched versions
            ' where no USE was run.
            Cn_Db.Close()
            nomeDb = "CoGeDatiAzienda"

            ApriDbSede.Stringa = ApriDbSede.ConnServer
            ' The keyword is appended with no separator, so ApriDbSede.ConnServer must end where a
            ' new keyword can start, for example after a semicolon; keyword case does not matter
            ' in the connection string.
            ApriDbSede.Stringa = ApriDbSede.Stringa & "DATABase=cogedatiazienda"

            Cn_Db.Open(ApriDbSede.Stringa)
            ' From here to the end of the sub errors are skipped, so running CREATE TABLE against
            ' a database that already has the table does not stop the sub; the Open just above
            ' still raises to the caller if it fails.
            On Error Resume Next

            ' id is an identity counter starting at 1 with step 1. No key or index is declared,
            ' and every text column uses the collation Latin1_General_CI_AS and allows NULL.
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
            ' ultimo is a non-null bit whose default is written as the string '0', which SQL
            ' Server converts to 0, so inserts that omit it store 0.
            sql = sql & "  ,[ultimo] bit not null default '0' "
            sql = sql & "  ,[IndirizzoMdf] [nvarchar] (255) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[IndirizzoLdf] [nvarchar] (255) COLLATE Latin1_General_CI_AS NULL "
            sql = sql & "  ,[nometerminale] [nvarchar] (255) COLLATE Latin1_General_CI_AS NULL"
            sql = sql & vbCrLf & ") "
            ' If link_programma already exists this statement fails and the error is skipped,
            ' leaving the existing table and its rows unchanged.
            Cn_Db.Execute(sql)
            ' link_programmaTerminale has its own identity counter idAutonumber, a nullable
            ' terminal name and an ultimo column.
            sql = "create table link_programmaTerminale "
            sql = sql & vbCrLf & " (idAutonumber int NOT NULL IDENTITY (1, 1),"
            sql = sql & vbCrLf & " Nometerminale nvarchar(255) null,"
            ' Here ultimo is an int defaulting to 0, not a bit as in link_programma, so it can
            ' hold values other than 0 and 1.
            sql = sql & vbCrLf & " ultimo int not null default 0)"
            Cn_Db.Execute(sql)
            ' Closed so the shared connection does not stay open on CoGeDatiAzienda after the sub
            ' returns.
            Cn_Db.Close()

            ' True only reports that this point was reached; with errors skipped, it does not
            ' confirm that either table was created.
            trovato = True
        Else
            ' The database already exists: no files are touched and no options are changed, but
            ' both CREATE TABLE statements are still tried so that a database without the tables
            ' receives them.
            RcdSql.Close()
            ' Same pattern as the create path: the database keyword is appended directly onto
            ' ConnServer, so the same ending rule applies.
            ApriDbSede.Stringa = ApriDbSede.ConnServer & "database=cogedatiazienda"
            Cn_Db.Close()
            ' This Open comes before On Error Resume Next, so a failure to connect to the existing
            ' database reaches the caller.
            Cn_Db.Open(ApriDbSede.Stringa)
            On Error Resume Next
            ' The table definitions repeat those of the create path and of CreaDBAziendaTemp
            ' exactly; a change to one must be made to all of them.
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
            sql = "create table link_programmaTerminale "
            sql = sql & vbCrLf & " (idAutonumber int NOT NULL IDENTITY (1, 1),"
            sql = sql & vbCrLf & " Nometerminale nvarchar(255) null,"
            sql = sql & vbCrLf & " ultimo int not null default 0)"
            Cn_Db.Execute(sql)
            Cn_Db.Close()
            ' trovato is True whenever this branch completes, as on the create path.
            trovato = True
        End If
        ' The early exit above is the only path that completes with trovato False.
        Exit Sub
    End Sub


    ''' <summary>
    ''' Creates CoGeDatiAzienda on the server given by ApriDbSede.ConnServerLocale, with files in a
    ''' fixed folder under C:\Coge chosen from ApriDbSede.VerSqlTmp. trovato becomes True when the
    ''' database existed or was created. When the server lacks it but the data file is present, the
    ''' sub returns without assigning trovato, so the caller's value stays as it was. An existing
    ''' database gets no table creation attempt.
    ''' </summary>
    Sub CreaDBAziendaTemp(ByRef trovato As Boolean)
        Dim nomeDb As String
        ' Errors are skipped for the whole sub, so nothing here raises to the caller: a failed
        ' connection, lookup or CREATE DATABASE lets execution continue with the next statement.
        On Error Resume Next
        nomeDb = "CoGeDatiAzienda"

        ' Leggi_ServerLocal runs before ConnServerLocale and VerSqlTmp are read below; its return
        ' value is stored in the sql variable.
        sql = ApriDbSede.Leggi_ServerLocal()
        ApriDbSede.Stringa = ApriDbSede.ConnServerLocale
        Dim indirizzoDb As String
        ' The shared objects may still be open from an earlier call to either sub, so they are
        ' closed before being reopened on the local server.
        If RcdSql.State <> ObjectStateEnum.adStateClosed Then RcdSql.Close()
        If Cn_Db.State <> ObjectStateEnum.adStateClosed Then Cn_Db.Close()
        Cn_Db.Open(ApriDbSede.Stringa)
        ' Same existence test as in CreaDBAzienda, but with a read-only lock, since the result is
        ' only checked for EOF.
        RcdSql.Open("SELECT * FROM master.dbo.sysdatabases WHERE name = N'" & nomeDb & "' ", Cn_Db, CursorTypeEnum.adOpenKeyset, _
        LockTypeEnum.adLockReadOnly)
        ' The folder defaults to C:\Coge\Sedi\ and is replaced according to VerSqlTmp, which may
        ' hold either a year or a compatibility level. For example, "150" and "2019" both give
        ' C:\Coge\Sedi2019\, while "2008" or any unmatched value keeps C:\Coge\Sedi\.
        indirizzoDb = "C:\Coge\Sedi\"
        If ApriDbSede.VerSqlTmp = "2016" Or ApriDbSede.VerSqlTmp = "130" Then
            indirizzoDb = "C:\Coge\Sedi2016\"
        Else
            If ApriDbSede.VerSqlTmp = "2019" Or ApriDbSede.VerSqlTmp = "150" Then
                indirizzoDb = "C:\Coge\Sedi2019\"
            Else
                If ApriDbSede.VerSqlTmp = "2022" Or ApriDbSede.VerSqlTmp = "160" Then
                    indirizzoDb = "C:\Coge\Sedi2022\"
                End If
            End If
        End If
        ' Stringa now holds the folder. The log-file check below appends the file name to it, and
        ' the full .ldf path stays there until the connection string replaces it.
        ApriDbSede.Stringa = indirizzoDb
        ' EOF means the server does not list CoGeDatiAzienda. The Dir checks use this machine's
        ' file system while CREATE DATABASE uses the server's, so the fixed C:\Coge paths line up
        ' only when both see the same drive.
        If RcdSql.EOF Then

            ' verifica se i db sono presenti nella cartella
            ' file dati
            If Dir(ApriDbSede.Stringa & "CoGeDatiAzienda.mdf", FileAttribute.Normal) <> "" Then
                ' Returning here leaves trovato exactly as the caller passed it, since this sub
                ' does not assign it before this point.
                Cn_Db.Close()
                Exit Sub
            Else
                ' file di log
                ApriDbSede.Stringa = ApriDbSede.Stringa & "CoGeDatiAzienda.ldf"
                ' A lone log file is removed so CREATE DATABASE can create a new one at the same
                ' path; Kill builds the path from indirizzoDb, which gives the same file as
                ' Stringa here.
                If Dir(ApriDbSede.Stringa, FileAttribute.Normal) <> "" Then
                    Kill(indirizzoDb & "CoGeDatiAzienda.ldf")
                End If
            End If
            ' crea il db
            Cn_Db.Execute("CREATE DATABASE [CoGeDatiAzienda]  ON " & _
            "(NAME = N'CoGeDatiAzienda_dat', FILENAME = N'" & indirizzoDb & "CoGeDatiAzienda.mdf'" & _
            " ,  FILEGROWTH = 10%) LOG ON " & _
            "(NAME = N'CoGeDatiAzienda_log', FILENAME = N'" & indirizzoDb & "CoGeDatiAzienda.ldf'" & _
            " , SIZE = 2, FILEGROWTH = 10%) COLLATE Latin1_General_CI_AS")

            ' Only the year strings select an option block here. A VerSqlTmp of "130", "150" or
            ' "160" therefore picks the versioned folder above but leaves the server's default
            ' options on the new database.
            If ApriDbSede.VerSqlTmp = "2008" Then

                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'autoclose', N'true'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'bulkcopy', N'true'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'trunc. log', N'true'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'torn page detection', N'true'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'read only', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'dbo use', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'single', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'autoshrink', N'true'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'ANSI null default', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'recursive triggers', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'ANSI nulls', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'concat null yields null', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'cursor close on commit', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'default to local cursor', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'quoted identifier', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'ANSI warnings', N'false'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'auto create statistics', N'true'")
                Cn_Db.Execute(" sp_dboption N'CogeDatiAzienda', N'auto update statistics', N'true'")

                sql = vbCrLf & "ALTER DATABASE [CogeDatiAzienda] SET MULTI_USER"
                Cn_Db.Execute(sql)
            Else
                ' Same statements as the matching block of CreaDBAzienda, including RECOVERY FULL,
                ' followed by a step that makes PRIMARY the default filegroup.
                If ApriDbSede.VerSqlTmp = "2016" Then
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET COMPATIBILITY_LEVEL = 130")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULL_DEFAULT OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULLS OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_PADDING OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_WARNINGS OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ARITHABORT OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CLOSE OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_SHRINK OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS ON ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_DEFAULT  GLOBAL ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET CONCAT_NULL_YIELDS_NULL OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET NUMERIC_ROUNDABORT OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET QUOTED_IDENTIFIER OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECURSIVE_TRIGGERS OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET  DISABLE_BROKER ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET READ_COMMITTED_SNAPSHOT OFF ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET  READ_WRITE ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECOVERY FULL ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET  MULTI_USER ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET PAGE_VERIFY CHECKSUM  ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                    Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET DELAYED_DURABILITY = DISABLED ")
                    Cn_Db.Execute("USE [CogeDatiAzienda]")
                    Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                    Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                    Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                    Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                    Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                    Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                    Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                    Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                    ' USE is repeated before the filegroup step. The IF NOT EXISTS test reads
                    ' sys.filegroups of the current database, so MODIFY FILEGROUP runs only when
                    ' some filegroup other than PRIMARY is the default.
                    Cn_Db.Execute("USE [CogeDatiAzienda]")
                    Cn_Db.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CogeDatiAzienda] MODIFY FILEGROUP [PRIMARY] DEFAULT")
                Else
                    ' The 2019 block uses level 150 and SIMPLE recovery, and ends with the same
                    ' filegroup step.
                    If ApriDbSede.VerSqlTmp = "2019" Then
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET COMPATIBILITY_LEVEL = 150")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULL_DEFAULT OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULLS OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_PADDING OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_WARNINGS OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ARITHABORT OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CLOSE OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_SHRINK OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS ON ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_DEFAULT  GLOBAL ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET CONCAT_NULL_YIELDS_NULL OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET NUMERIC_ROUNDABORT OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET QUOTED_IDENTIFIER OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECURSIVE_TRIGGERS OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET  DISABLE_BROKER ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET READ_COMMITTED_SNAPSHOT OFF ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET  READ_WRITE ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECOVERY SIMPLE ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET  MULTI_USER ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET PAGE_VERIFY CHECKSUM  ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                        Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET DELAYED_DURABILITY = DISABLED ")
                        Cn_Db.Execute("USE [CogeDatiAzienda]")
                        Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                        Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                        Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                        Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                        Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                        Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                        Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                        Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                        Cn_Db.Execute("USE [CogeDatiAzienda]")
                        Cn_Db.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CogeDatiAzienda] MODIFY FILEGROUP [PRIMARY] DEFAULT")
                    Else
                        ' The 2022 block uses level 160; its other statements match the 2019
                        ' block.
                        If ApriDbSede.VerSqlTmp = "2022" Then
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET COMPATIBILITY_LEVEL = 160")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULL_DEFAULT OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULLS OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_PADDING OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_WARNINGS OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET ARITHABORT OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CLOSE OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_SHRINK OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS ON ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_DEFAULT  GLOBAL ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET CONCAT_NULL_YIELDS_NULL OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET NUMERIC_ROUNDABORT OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET QUOTED_IDENTIFIER OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECURSIVE_TRIGGERS OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET  DISABLE_BROKER ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET READ_COMMITTED_SNAPSHOT OFF ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET  READ_WRITE ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECOVERY SIMPLE ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET  MULTI_USER ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET PAGE_VERIFY CHECKSUM  ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                            Cn_Db.Execute("ALTER DATABASE [CogeDatiAzienda] SET DELAYED_DURABILITY = DISABLED ")
                            Cn_Db.Execute("USE [CogeDatiAzienda]")
                            Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                            Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                            Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                            Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                            Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                            Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                            Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                            Cn_Db.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                            Cn_Db.Execute("USE [CogeDatiAzienda]")
                            Cn_Db.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CogeDatiAzienda] MODIFY FILEGROUP [PRIMARY] DEFAULT")
                        End If
                    End If
                End If
            End If
            ' trovato is reset here and set True at the end; with errors skipped, True does not
            ' confirm that the database or its tables were created.
            trovato = False

            Cn_Db.Close()
            nomeDb = "CoGeDatiAzienda"

            ' The connection is reopened on the new database with the keyword appended directly,
            ' as in CreaDBAzienda, so ConnServerLocale must end where a new keyword can start.
            ApriDbSede.Stringa = ApriDbSede.ConnServerLocale
            ApriDbSede.Stringa = ApriDbSede.Stringa & "DATABase=cogedatiazienda"

            Cn_Db.Open(ApriDbSede.Stringa)
            ' The handler is already active from the start of the sub; table-creation errors, such
            ' as an existing table, are skipped as before.
            On Error Resume Next

            ' Same two table definitions as in CreaDBAzienda.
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
            sql = "create table link_programmaTerminale "
            sql = sql & vbCrLf & " (idAutonumber int NOT NULL IDENTITY (1, 1),"
            sql = sql & vbCrLf & " Nometerminale nvarchar(255) null,"
            sql = sql & vbCrLf & " ultimo int not null default 0)"
            Cn_Db.Execute(sql)
            Cn_Db.Close()

            ' Reached on the create path whether or not the statements above succeeded.
            trovato = True
        Else
            ' For an existing database the sub only releases the shared objects and reports True.
            RcdSql.Close()
            Cn_Db.Close()
            trovato = True
        End If
        Exit Sub
    End Sub

End Module
