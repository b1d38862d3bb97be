''' <summary>
''' Creates and configures CoGeDatiTemp and CoGeDatiAzienda on the local server (CreaDBTemp) or the
''' remote one (CreaDBTempServer), and reads data-file paths from master.dbo.sysdatabases.
''' </summary>
Module CreaDataBaseTemp
    ''' <summary>
    ''' Holds the last path found by F_NomeIndirizzoMdf. It is written only when a row is found, so
    ''' a failed lookup leaves the earlier value in place.
    ''' </summary>
    Public NomeIndirizzoMdf As String

    ''' <summary>
    ''' Returns the full path of the primary data file of Nome_Db, as stored in
    ''' sysdatabases.filename. It returns "" when IsNt(Nome_Db) holds or when no database has that
    ''' name.
    ''' </summary>
    Public Function F_NomeIndirizzoMdf() As String
        ' The recordset is only ever used through the APPO variable below, so it is opened, read
        ' and closed once for each call, and nothing from it outlives the call.
        Dim rs As New ADODB.Recordset
        ' A new connection is made on each call and closed before the function returns, so calls
        ' do not share or reuse a session.
        Dim myconnection As New ADODB.Connection

        ' Set before any early exit, so every path out of the function returns a string, never
        ' Nothing.
        F_NomeIndirizzoMdf = ""

        ' This check runs before any connection is opened, so leaving here has nothing to close
        ' and the caller gets the "" set just above.
        If IsNt(Nome_Db) Then Exit Function
        Dim Stringa_connessione As String
        Dim APPO As ADODB.Recordset
        ' APPO and rs are the same Recordset object, so opening or closing one affects the other.
        APPO = rs

        ' The string is built from the shared Nome_Server, Nome_UID and Nome_PWD fields as they
        ' are at call time, so changing them between calls changes which server is asked. Each
        ' pair ends with ";" so the next pair can be appended directly.
        Stringa_connessione = "Driver=SQL Server;Server=" & Nome_Server & ";"
        Stringa_connessione = Stringa_connessione & "ID utente=" & Nome_UID & ";"
        Stringa_connessione = Stringa_connessione & "Password=" & Nome_PWD & ";"

        ' sql is not declared in this function, so it is shared state. After this call it holds
        ' the lookup query, and any code that reads sql later sees that text.
        sql = "SELECT * FROM master.dbo.sysdatabases "
        ' The trailing space of the line above and the leading space here keep the words apart.
        ' Example: with Nome_Db "Ditta" the final text is "SELECT * FROM master.dbo.sysdatabases
        ' where name = 'Ditta'".
        sql = sql & " where"
        ' Doubling single quotes keeps a name such as O'Brien inside the SQL literal.
        sql += " name = '" & Replace(Nome_Db, "'", "''") & "'"

        ' No error handler is set in this function, so a failed open or query raises straight to
        ' the caller instead of returning "".
        myconnection.Open(Stringa_connessione, "", "")
        ' Database names are unique on a server, so the query returns at most one row and only
        ' that row is read.
        APPO.Open(sql, myconnection, ADODB.CursorTypeEnum.adOpenKeyset,
        ADODB.LockTypeEnum.adLockPessimistic)

        ' An empty recordset means the database does not exist on Nome_Server; the result then
        ' stays "".
        If Not APPO.EOF Then
            ' Filename holds the full path of the primary data file. Example: a database "Ditta"
            ' stored under C:\SQL\DATA gives "C:\SQL\DATA\Ditta.mdf".
            F_NomeIndirizzoMdf = APPO("Filename").Value
            ' The module field is updated only on this path, which is why a later failed lookup
            ' leaves the earlier path in it.
            NomeIndirizzoMdf = F_NomeIndirizzoMdf
        End If
        ' The recordset is closed before its connection, so the query's resources are released
        ' while the session still exists.
        APPO.Close()
        myconnection.Close()
        ' This clears only the APPO reference. rs still refers to the same object until the
        ' function ends.
        APPO = Nothing

    End Function

    ''' <summary>
    ''' Returns the folder of the data file of the database with the highest dbid on the local
    ''' server, with its trailing backslash. Example: "C:\SQL\DATA\Ditta.mdf" gives "C:\SQL\DATA\".
    ''' </summary>
    Public Function IndirizzoDbSqlLocale() As String
        ' The empty default makes sure that when Resume Next skips the assignments below, the
        ' caller still gets "" and not Nothing.
        IndirizzoDbSqlLocale = ""
        ' Under this handler every failing statement is skipped and the next one runs, so the
        ' function can still return a value after an error.
        On Error GoTo errori
        Dim rs As New ADODB.Recordset
        Dim myconnection As New ADODB.Connection
        ' kk holds the position of the last backslash found, and i is the loop counter. Both are
        ' Double, and that is enough for positions in a file path.
        Dim kk As Double
        Dim i As Double

        ' Stringa is module-level and shared with the other functions here. Clearing it means an
        ' earlier call's value cannot pass for this call's result, and after a successful call it
        ' holds the full data-file path.
        Stringa = ""
        ' The value returned by Leggi_ServerLocal is used as the connection string. If Open fails,
        ' Resume Next moves on, the query then fails too, Stringa stays "" and the message box
        ' below is shown.
        myconnection.Open(Leggi_ServerLocal)
        ' Ordering by dbid desc makes the first row the most recently created database. Its folder
        ' is taken as the default place for new files.
        rs.Open("SELECT * FROM master.dbo.sysdatabases order by dbid desc", myconnection, ADODB.CursorTypeEnum.adOpenKeyset,
    ADODB.LockTypeEnum.adLockPessimistic)

        ' Without this check, reading Filename on an empty recordset would raise, and Resume Next
        ' would leave Stringa empty anyway.
        If Not rs.EOF Then
            ' With "order by dbid desc", this is the path of the database with the highest dbid.
            ' Example: "C:\SQL\DATA\Ditta.mdf".
            Stringa = rs("Filename").Value
        End If

        ' The recordset is closed right after the single read. The connection stays open until the
        ' path has been cut.
        rs.Close()

        ' When no row is read, the message box is shown and the function returns "".
        If Len(Stringa) < 1 Then
            ' On this early exit the caller gets "", which cannot be told apart from a folder-less
            ' path, because in both cases the text is empty.
            MsgBox("Errore sql")
            IndirizzoDbSqlLocale = ""
            Exit Function
        End If

        ' The loop keeps the position of the last backslash. It stays 0 when there is none, and
        ' Mid(Stringa, 1, 0) then returns "".
        For i = 1 To Len(Stringa)
            ' Mid is 1-based. For "C:\SQL\DATA\Ditta.mdf" the backslashes are at 3, 7 and 12, so
            ' kk ends at 12.
            If Mid(Stringa, i, 1) = "\" Then
                kk = i
            End If
        Next i

        ' Taking kk characters keeps the backslash. With kk = 12, "C:\SQL\DATA\Ditta.mdf" gives
        ' "C:\SQL\DATA\", which callers can join directly to a file name.
        IndirizzoDbSqlLocale = Mid(Stringa, 1, kk)
        myconnection.Close()
        rs = Nothing
        myconnection = Nothing

        ' Without this exit, control would fall into the handler label and run Resume Next with no
        ' error pending, which itself raises.
        Exit Function

errori:
        ' Resume Next carries on from the statement after the one that failed, so a failure
        ' anywhere above still reaches a return with whatever IndirizzoDbSqlLocale holds at that
        ' point.
        Resume Next

    End Function

    ''' <summary>
    ''' Returns the bare file name of a database's data file: no folder, and the last four
    ''' characters removed. Example: "D:\SQL\DATA\Ditta01.mdf" gives "Ditta01". The function does
    ''' not change nome.
    ''' </summary>
    Public Function F_NomeFisicoDb(ByRef nome As String) As String
        ' The recordset and connection are local and made anew on each call, so concurrent uses of
        ' Stringa, not of these objects, are what calls share.
        Dim rs As New ADODB.Recordset
        Dim myconnection As New ADODB.Connection
        Dim kk As Double
        Dim i As Double

        ' Errors are skipped by Resume Next. Left with a negative length raises, so a file name
        ' shorter than four characters comes back unstripped.
        On Error GoTo errorgestioneversione
        ' Any path that leaves before the string work returns this "".
        F_NomeFisicoDb = ""

        ' Cleared first so that a missing row is seen as empty rather than as a value left by an
        ' earlier call.
        Stringa = ""
        ' This reads the server given by Leggi_Server, while IndirizzoDbSqlLocale uses
        ' Leggi_ServerLocal, so the two functions can look at different servers.
        myconnection.Open(Leggi_Server)
        ' LIKE treats % and _ in nome as wildcards. When several databases match, only the first
        ' row is used.
        rs.Open("SELECT * FROM master.dbo.sysdatabases where name like '" & Replace(nome, "'", "''") & "'", myconnection, ADODB.CursorTypeEnum.adOpenKeyset,
    ADODB.LockTypeEnum.adLockPessimistic)

        ' An empty result leaves Stringa at "" and leads to the message box below.
        If Not rs.EOF Then
            Stringa = rs("Filename").Value
        End If
        rs.Close()

        ' A found row with an empty Filename is treated the same as no row at all.
        If Len(Stringa) < 1 Then
            MsgBox("Errore sql")
            ' The connection is closed before this early exit, so the caller gets "" and no open
            ' session.
            myconnection.Close()
            Exit Function
        End If

        ' kk ends at the last backslash. With none, kk is 0 and Right returns the whole path.
        For i = 1 To Len(Stringa)
            ' The same last-backslash scan as in IndirizzoDbSqlLocale. For
            ' "D:\SQL\DATA\Ditta01.mdf" kk ends at 12.
            If Mid(Stringa, i, 1) = "\" Then
                kk = i
            End If
        Next i

        ' With Len = 23 and kk = 12, Right takes 11 characters and gives "Ditta01.mdf".
        F_NomeFisicoDb = Right(Stringa, Len(Stringa) - kk)
        ' Dropping four characters assumes a three-letter extension such as ".mdf".
        F_NomeFisicoDb = Left(F_NomeFisicoDb, Len(F_NomeFisicoDb) - 4)
        ' The recordset was already closed after the read, so only the connection is left to close
        ' here.
        myconnection.Close()

        ' This keeps normal flow out of the handler label below.
        Exit Function

errorgestioneversione:
        ' After a skipped statement the function goes on, so the result is whatever F_NomeFisicoDb
        ' held at the failure.
        Resume Next

    End Function
    ''' <summary>
    ''' Creates CoGeDatiTemp and CoGeDatiAzienda on the local server, then adds the server-address
    ''' and program-link tables. Everything runs under Resume Next, so a failing step is skipped
    ''' silently and the steps after it still run.
    ''' </summary>
    Public Sub CreaDBTemp()
        ' Leggi_ServerLocal is called before the guard, so whatever it does happens even when the
        ' sub leaves at the next line.
        Stringa = Leggi_ServerLocal()
        ' The guard runs before any handler is set and before cn_temp is touched. A missing local
        ' connection string therefore leaves cn_temp in whatever state it was in.
        If IsNt(ConnServerLocale) Then Exit Sub
        ' From here to the end, a failing Open leaves cn_temp closed. Each later Execute then
        ' fails and is skipped as well, so the sub can finish having changed nothing, with no
        ' message shown.
        On Error Resume Next
        ' ADO will not open a connection that is already open, so any earlier use of cn_temp is
        ' closed first.
        If Not cn_temp Is Nothing Then cn_temp.Close()

        ' cn_temp is a shared connection, not declared here. It opens on the server's default
        ' database, so the statements up to the first USE are not tied to any one user database.
        cn_temp.Open(ConnServerLocale)
        ' DBTEST is used only in the existence check. The CREATE DATABASE text below spells the
        ' name literally, so renaming the database means changing both places.
        Dim DBTEST = "CoGeDatiTemp"
        Dim cb As New ADODB.Recordset

        ' Both databases are created and configured only when CoGeDatiTemp is missing. If it
        ' already exists, CoGeDatiAzienda is not checked or configured here.
        cb.Open("SELECT * FROM master.dbo.sysdatabases" + " WHERE name = N'" & DBTEST & "' ", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset,
    ADODB.LockTypeEnum.adLockPessimistic)

        ' IndirizzoDbSql is called again for every file name in the CREATE statements below, so it
        ' runs several times on one pass.
        Stringa = IndirizzoDbSql()

        ' EOF with no rows means no database named CoGeDatiTemp exists yet, and that is the only
        ' case in which the creation branch runs.
        If cb.EOF Then

            ' This runs only on the first-time path, just before the databases are created.
            cn_temp.Execute("sp_configure 'query timeout',0 RECONFIGURE")

            ' The folder from IndirizzoDbSql() is joined to the file name with no separator, so it
            ' must end in a backslash.
            cn_temp.Execute("CREATE DATABASE [CoGeDatiTemp]  ON (NAME = N'CoGeDatiTemp_dat', FILENAME = N'" & IndirizzoDbSql() &
                                         "CoGeDatiTemp.mdf' ,  FILEGROWTH = 10%)" & " LOG ON (NAME = N'CoGeDatiTemp_log', FILENAME = N'" & IndirizzoDbSql() & "CoGeDatiTemp.ldf' , SIZE = 2, FILEGROWTH = 10%) COLLATE Latin1_General_CI_AS")
            ' Resume Next is already active from the top of the sub, so this line leaves error
            ' handling as it was.
            On Error Resume Next

            ' VerSql picks the option set. A value other than "2008", "2016", "2019" or "2022"
            ' leaves the new database with server defaults.
            If VerSql = "2008" Then

                ' sp_dboption exists only up to SQL Server 2008 R2. Under Resume Next, any call
                ' the server rejects is skipped without notice.
                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'autoclose', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'bulkcopy', N'true'")

                ' The 2008 branch turns autoclose and autoshrink on, while the 2016 and 2019/2022
                ' branches set AUTO_CLOSE and AUTO_SHRINK OFF. The same database therefore behaves
                ' differently depending on VerSql.
                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'trunc. log', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'torn page detection', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'read only', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'dbo use', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'single', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'autoshrink', N'true'")

                ' The four ANSI-related options and quoted identifier are set to false here,
                ' matching the OFF values that the newer branches set with ALTER DATABASE.
                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'ANSI null default', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'recursive triggers', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'ANSI nulls', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'concat null yields null', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'cursor close on commit', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'default to local cursor', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'quoted identifier', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'ANSI warnings', N'false'")

                ' Automatic creation and update of statistics are switched on in every branch, so
                ' query plans get statistics whatever the version.
                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'auto create statistics', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'auto update statistics', N'true'")

                ' The leading line break inside the string is harmless to SQL Server.
                sql = "
ALTER DATABASE [CogeDatiTemp] SET MULTI_USER"
                ' This is the only ALTER DATABASE in the 2008 branch. Every other option there
                ' goes through sp_dboption.
                cn_temp.Execute(sql)
            Else
                ' The 2016 and 2019/2022 branches set the same options except for the
                ' compatibility level. Also, only the 2016 branch sets RECOVERY FULL.
                If VerSql = "2016" Then
                    ' Level 130 is the native level of SQL Server 2016.
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET COMPATIBILITY_LEVEL = 130")
                    ' The ALTER DATABASE SET statements below run in sequence on the same
                    ' connection. Each one fails or succeeds on its own, and any failure is
                    ' skipped.
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_NULL_DEFAULT OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_NULLS OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_PADDING OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_WARNINGS OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ARITHABORT OFF ")
                    ' Closing the database when its last user leaves is turned off here, unlike
                    ' the autoclose true of the 2008 branch.
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_CLOSE OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_SHRINK OFF ")

                    ' The INCREMENTAL clause is not accepted by older servers, so this list would
                    ' fail on a 2008 instance and has to stay behind the version check.
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_UPDATE_STATISTICS ON ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                    ' GLOBAL cursors here match the 2008 branch, where 'default to local cursor'
                    ' is set false.
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CURSOR_DEFAULT  GLOBAL ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CONCAT_NULL_YIELDS_NULL OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET NUMERIC_ROUNDABORT OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET QUOTED_IDENTIFIER OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET RECURSIVE_TRIGGERS OFF ")
                    ' DISABLE_BROKER turns off Service Broker message delivery for this database.
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  DISABLE_BROKER ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET PARAMETERIZATION SIMPLE ")
                    ' With READ_COMMITTED_SNAPSHOT OFF, readers under read committed take shared
                    ' locks and do not read row versions.
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET READ_COMMITTED_SNAPSHOT OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  READ_WRITE ")
                    ' Under FULL recovery the log is kept until it is backed up. Together with the
                    ' 10% growth on the log file, the .ldf keeps growing where no log backups are
                    ' taken.
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET RECOVERY FULL ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  MULTI_USER ")
                    ' CHECKSUM page verification matches the 2008 branch, where the older 'torn
                    ' page detection' option is used instead.
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET PAGE_VERIFY CHECKSUM  ")
                    ' A target recovery time of 60 seconds makes the server use indirect
                    ' checkpoints for this database.
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET DELAYED_DURABILITY = DISABLED ")
                    ' ALTER DATABASE SCOPED CONFIGURATION acts on the current database, so the
                    ' connection must be switched with USE first. It stays there for the
                    ' statements that follow.
                    cn_temp.Execute("USE [CogeDatiTemp]")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                    ' FOR SECONDARY ... = PRIMARY makes readable secondaries inherit the primary's
                    ' value.
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                    ' A database-scoped MAXDOP of 0 lets the server-wide max degree of parallelism
                    ' setting decide.
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                    ' The connection is already in CogeDatiTemp after the earlier USE. The
                    ' filegroup check still depends on it, because sys.filegroups is read from the
                    ' current database.
                    cn_temp.Execute("USE [CogeDatiTemp]")
                    ' The guard makes this a no-op when PRIMARY is already the default filegroup.
                    cn_temp.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CogeDatiTemp] MODIFY FILEGROUP [PRIMARY] DEFAULT")
                Else
                    ' VerSql is compared as an exact string, so a value such as "2017" or one with
                    ' extra spaces matches no branch, and the database keeps server defaults.
                    If VerSql = "2019" Or VerSql = "2022" Then
                        ' Level 150 is the native level of SQL Server 2019. 2022 servers get it
                        ' too, not their own 160.
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET COMPATIBILITY_LEVEL = 150")
                        ' This list follows the 2016 list in the same order but with no RECOVERY
                        ' line, so the database keeps the recovery model it got at creation.
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_NULL_DEFAULT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_NULLS OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_PADDING OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_WARNINGS OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ARITHABORT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_CLOSE OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_SHRINK OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_UPDATE_STATISTICS ON ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CURSOR_DEFAULT  GLOBAL ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CONCAT_NULL_YIELDS_NULL OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET NUMERIC_ROUNDABORT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET QUOTED_IDENTIFIER OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET RECURSIVE_TRIGGERS OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  DISABLE_BROKER ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET PARAMETERIZATION SIMPLE ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET READ_COMMITTED_SNAPSHOT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  READ_WRITE ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET PARAMETERIZATION SIMPLE ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  MULTI_USER ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET PAGE_VERIFY CHECKSUM  ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET DELAYED_DURABILITY = DISABLED ")
                        ' This USE moves the connection into CogeDatiTemp so the scoped
                        ' configuration lines below apply to it.
                        cn_temp.Execute("USE [CogeDatiTemp]")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                        cn_temp.Execute("USE [CogeDatiTemp]")
                        ' The PRIMARY filegroup is the only one created by the CREATE DATABASE
                        ' above, so the guard finds it already the default and nothing changes.
                        cn_temp.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CogeDatiTemp] MODIFY FILEGROUP [PRIMARY] DEFAULT")
                    End If
                End If
            End If
            ' The check reads master.dbo.sysdatabases by full name, so it works even though the
            ' earlier USE left the connection in CogeDatiTemp. A run where this database already
            ' exists does not fail.
            cn_temp.Execute("IF not EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'CoGeDatiAzienda') " &
                                         " CREATE DATABASE [CoGeDatiAzienda]  ON (NAME = N'CoGeDatiAzienda_dat', FILENAME = N'" & IndirizzoDbSql() & "CoGeDatiAzienda.mdf' ,  FILEGROWTH = 10%)" &
                                         " LOG ON (NAME = N'CoGeDatiAzienda_log', FILENAME = N'" & IndirizzoDbSql() & "CoGeDatiAzienda.ldf' , SIZE = 2, FILEGROWTH = 10%) COLLATE Latin1_General_CI_AS")
            ' The creation of CoGeDatiAzienda above ran under the Resume Next already active, so
            ' if it failed, the option lines below fail in turn and are skipped.
            On Error Resume Next
            ' These branches repeat the CogeDatiTemp option sets for CogeDatiAzienda. A change to
            ' one list should be carried over to the other, and to CreaDBTempServer.
            If VerSql = "2008" Then

                ' sp_dboption takes the database name as a string argument, so these calls work
                ' whatever database the connection is currently in.
                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'autoclose', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'bulkcopy', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'trunc. log', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'torn page detection', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'read only', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'dbo use', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'single', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'autoshrink', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'ANSI null default', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'recursive triggers', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'ANSI nulls', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'concat null yields null', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'cursor close on commit', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'default to local cursor', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'quoted identifier', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'ANSI warnings', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'auto create statistics', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'auto update statistics', N'true'")

                sql = "
ALTER DATABASE [CogeDatiAzienda] SET MULTI_USER"
                ' As for CogeDatiTemp, the MULTI_USER line is the only ALTER DATABASE of the 2008
                ' branch.
                cn_temp.Execute(sql)
            Else
                If VerSql = "2016" Then
                    ' ALTER DATABASE names its target explicitly, so these lines act on
                    ' CogeDatiAzienda even though the connection may still be in CogeDatiTemp from
                    ' the earlier USE.
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET COMPATIBILITY_LEVEL = 130")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULL_DEFAULT OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULLS OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_PADDING OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_WARNINGS OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ARITHABORT OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CLOSE OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_SHRINK OFF ")

                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS ON ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_DEFAULT  GLOBAL ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CONCAT_NULL_YIELDS_NULL OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET NUMERIC_ROUNDABORT OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET QUOTED_IDENTIFIER OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECURSIVE_TRIGGERS OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  DISABLE_BROKER ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET READ_COMMITTED_SNAPSHOT OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  READ_WRITE ")
                    ' CogeDatiAzienda also gets FULL recovery only on 2016, the same as
                    ' CogeDatiTemp.
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECOVERY FULL ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  MULTI_USER ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET PAGE_VERIFY CHECKSUM  ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET DELAYED_DURABILITY = DISABLED ")
                    ' This first USE is the one that moves the connection off CogeDatiTemp. The
                    ' scoped settings that follow therefore apply to CogeDatiAzienda.
                    cn_temp.Execute("USE [CogeDatiAzienda]")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                    ' The USE here matters: without it, the scoped settings above would still
                    ' apply to CogeDatiTemp.
                    cn_temp.Execute("USE [CogeDatiAzienda]")
                    ' sys.filegroups is read from CogeDatiAzienda here, since the connection was
                    ' switched there above.
                    cn_temp.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CogeDatiAzienda] MODIFY FILEGROUP [PRIMARY] DEFAULT")
                Else
                    If VerSql = "2019" Or VerSql = "2022" Then
                        ' As for CogeDatiTemp, 2019 and 2022 both get level 150.
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET COMPATIBILITY_LEVEL = 150")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULL_DEFAULT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULLS OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_PADDING OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_WARNINGS OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ARITHABORT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CLOSE OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_SHRINK OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS ON ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_DEFAULT  GLOBAL ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CONCAT_NULL_YIELDS_NULL OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET NUMERIC_ROUNDABORT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET QUOTED_IDENTIFIER OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECURSIVE_TRIGGERS OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  DISABLE_BROKER ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET READ_COMMITTED_SNAPSHOT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  READ_WRITE ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  MULTI_USER ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET PAGE_VERIFY CHECKSUM  ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET DELAYED_DURABILITY = DISABLED ")
                        ' The scoped configuration below applies to CogeDatiAzienda only because
                        ' of this switch, since the connection was last in CogeDatiTemp.
                        cn_temp.Execute("USE [CogeDatiAzienda]")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                        cn_temp.Execute("USE [CogeDatiAzienda]")
                        cn_temp.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CogeDatiAzienda] MODIFY FILEGROUP [PRIMARY] DEFAULT")
                    End If
                End If
            End If
            ' Closed only on the creation path. If the database already existed, cn_temp may still
            ' be open when Apri_SCTemp runs.
            cn_temp.Close()
        End If
        ' This line is reached on both paths, whether or not CoGeDatiTemp already existed, so the
        ' table setup below always runs.
        On Error Resume Next
        ' cb is closed on both paths here. Any error from closing it is skipped.
        cb.Close()
        ' Stringa is reassigned before Apri_SCTemp, so code that reads it there sees the local
        ' server string and not the folder stored earlier.
        Stringa = Leggi_ServerLocal()
        ' The two tables below are created on cn_temp in whatever state Apri_SCTemp leaves it.
        Apri_SCTemp()
        ' Resume Next is set again, so failures in the table setup stay silent, like everything
        ' before them.
        On Error Resume Next

        ' The sys.objects guard makes the create a no-op on a rerun. IndirizziServers has no key,
        ' so duplicate Id values are not rejected.
        sql = "IF  not EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[IndirizziServers]') AND type in (N'U'))"
        sql = sql & " create table IndirizziServers  ("
        ' Id is a plain int with no IDENTITY, so whatever inserts rows must supply it.
        sql = sql & " Id int not null ,"
        sql = sql & " Indirizzo nvarchar(50) not null,"
        sql = sql & " NomeServer nvarchar(500) not null,"
        sql = sql & " LeggiServer nvarchar(500) not null,"
        sql = sql & " NomeServerLocal nvarchar(500) not null,"
        sql = sql & " LeggiServerLocal nvarchar(500) not null"
        sql = sql & ")"
        ' Both guarded CREATE TABLE statements below use OBJECT_ID on [dbo], so they look in the
        ' database cn_temp is currently in.
        On Error Resume Next
        cn_temp.Execute(sql)
        ' UltimoServerAperto is created in the same database and with the same guard as
        ' IndirizziServers.
        sql = "IF  not EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[UltimoServerAperto]') AND type in (N'U'))"
        sql = sql & " create table UltimoServerAperto  ("
        sql = sql & " Id int not null ,"
        sql = sql & " Indirizzo nvarchar(50) not null,"
        sql = sql & " NomeServer nvarchar(500) not null,"
        sql = sql & " NomeDB nvarchar(500) not null"
        sql = sql & ")"
        cn_temp.Execute(sql)
        ' Closing here is needed because the next step reopens cn_temp with a different connection
        ' string, and ADO refuses to open an open connection.
        cn_temp.Close()


        Stringa = Leggi_ServerLocal()
        ' The reopen below is also covered by Resume Next. If it fails, both CREATE TABLE
        ' statements fail silently and no link tables exist.
        On Error Resume Next
        ' The suffix is appended as-is, so ConnServerLocale must end with ";" for DATABase to be
        ' parsed as its own keyword.
        cn_temp.Open(ConnServerLocale & "DATABase=cogedatiazienda")

        'link programma
        sql = "CREATE TABLE [link_programma] ("
        ' IDENTITY(1,1) numbers rows 1, 2, 3 and so on as they are inserted, so inserts must leave
        ' id out.
        sql += "  [id] [int] IDENTITY (1, 1) NOT NULL ,"
        ' NomeAzienda is varchar, not nvarchar, so it holds only characters in the code page of
        ' the Latin1_General_CI_AS collation the database was created with.
        sql += "  [NomeAzienda] [varchar] (255)   NULL ,"
        sql += "  [Stringa_connessione_sql] [nvarchar] (255)   NULL ,"
        sql += "  [npw_access] [nvarchar] (255)   NULL ,"
        sql += "  [npw_sql] [nvarchar] (255)   NULL ,"
        sql += "  [wzzip] [nvarchar] (255)   NULL ,"
        sql += "  [wzunzip] [nvarchar] (50)   NULL ,"
        ' This version of the table has the Nserver column. The copy built by CreaDBTempServer
        ' does not.
        sql += "  [Nserver] [nvarchar] (250)   NULL ,"
        sql += "  [dbname] [nvarchar] (50)   NULL ,"
        sql += "  [nRoot] [nvarchar] (50)   NULL ,"
        sql += "  [Npassw] [nvarchar] (50)   NULL,"
        ' ultimo is NOT NULL with default 0, so rows inserted without it are never NULL.
        sql += "  [ultimo] bit not null default '0' , [nometerminale] [nvarchar] (255)  NULL,"
        ' Paths longer than 250 characters make an insert into IndirizzoMdf or IndirizzoLdf fail
        ' with a truncation error.
        sql += "  [IndirizzoMdf] nvarchar(250) Null,"
        sql += "  [IndirizzoLdf] nvarchar(250) Null"
        sql += ") "
        ' There is no existence check, so on a rerun the create fails because the table exists,
        ' and Resume Next skips it.
        cn_temp.Execute(sql)

        'creazione link programmaterminale terminale
        sql = "create table link_programmaTerminale "
        ' idAutonumber is filled by the server, starting at 1.
        sql += " (idAutonumber int NOT NULL IDENTITY (1, 1),"
        sql += " Nometerminale nvarchar(255) null,"
        ' Here ultimo is an int with default 0, while in link_programma it is a bit, so the two
        ' columns do not accept the same range of values.
        sql += " ultimo int not null default 0,"
        sql += " Version int not null default 0)"

        On Error Resume Next
        ' This is also unguarded. An existing link_programmaTerminale makes the statement fail,
        ' and the error is ignored.
        cn_temp.Execute(sql)
        ' The connection is left closed at the end, so the next user of cn_temp can open it
        ' without closing it first.
        cn_temp.Close()

        ' Exit Sub keeps normal flow out of the label below.
        Exit Sub
Errori:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' The remote counterpart of CreaDBTemp, using ConnTempServerRemoto. There is no handler until
    ''' the first Resume Next below, so an error while opening or reading sysdatabases goes back to
    ''' the caller.
    ''' </summary>
    Public Sub CreaDBTempServer()
        ' Leggi_Server is called before the guard, so its effects happen even when the sub leaves
        ' at the next line.
        Stringa = Leggi_Server()
        ' Only ConnTempServerRemoto is checked. The local string used later for the link tables is
        ' not checked here.
        If IsNt(ConnTempServerRemoto) Then Exit Sub

        ' cn_temp is not closed first. If it is already open, Open raises to the caller.
        cn_temp.Open(ConnTempServerRemoto)
        Dim DBTEST = "CoGeDatiTemp"
        Dim cb As New ADODB.Recordset

        ' DBTEST is a literal with no quotes in it, so it goes into the N'' string without
        ' escaping.
        cb.Open("SELECT * FROM master.dbo.sysdatabases" & " WHERE name = N'" & DBTEST & "' ", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset,
    ADODB.LockTypeEnum.adLockPessimistic)

        ' Stringa gets the folder here, but the CREATE statements below call IndirizzoDbSql again
        ' for each file path.
        Stringa = IndirizzoDbSql()

        ' As in CreaDBTemp, all creation, configuration and table setup happens only when
        ' CoGeDatiTemp is missing. When it exists, the sub only closes cn_temp.
        If cb.EOF Then

            cn_temp.Execute("sp_configure 'query timeout',0 RECONFIGURE")

            ' IndirizzoDbSql() gives the folder here as well. On a remote server, that folder is
            ' the one the server itself writes to.
            cn_temp.Execute("CREATE DATABASE [CoGeDatiTemp]  ON (NAME = N'CoGeDatiTemp_dat', FILENAME = N'" & IndirizzoDbSql() &
                                         "CoGeDatiTemp.mdf' ,  FILEGROWTH = 10%)" & " LOG ON (NAME = N'CoGeDatiTemp_log', FILENAME = N'" & IndirizzoDbSql() & "CoGeDatiTemp.ldf' , SIZE = 2, FILEGROWTH = 10%) COLLATE Latin1_General_CI_AS")
            ' From here errors are skipped silently. Before this line, only the query-timeout and
            ' CREATE DATABASE statements run with no handler, so a failure there goes back to the
            ' caller.
            On Error Resume Next

            ' The option branches from here down repeat the ones in CreaDBTemp line for line, with
            ' the same VerSql values.
            If VerSql = "2008" Then

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'autoclose', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'bulkcopy', N'true'")

                ' As in CreaDBTemp, the 2008 branch relies on sp_dboption, which servers from 2012
                ' onward do not have, so on such a server every line of this branch is skipped.
                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'trunc. log', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'torn page detection', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'read only', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'dbo use', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'single', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'autoshrink', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'ANSI null default', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'recursive triggers', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'ANSI nulls', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'concat null yields null', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'cursor close on commit', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'default to local cursor', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'quoted identifier', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'ANSI warnings', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'auto create statistics', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'auto update statistics', N'true'")

                sql = "
ALTER DATABASE [CogeDatiTemp] SET MULTI_USER"
                cn_temp.Execute(sql)
            Else
                If VerSql = "2016" Then
                    ' Level 130 is set on CogeDatiTemp on the remote server, exactly as in the
                    ' local sub.
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET COMPATIBILITY_LEVEL = 130")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_NULL_DEFAULT OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_NULLS OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_PADDING OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_WARNINGS OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ARITHABORT OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_CLOSE OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_SHRINK OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_UPDATE_STATISTICS ON ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CURSOR_DEFAULT  GLOBAL ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CONCAT_NULL_YIELDS_NULL OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET NUMERIC_ROUNDABORT OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET QUOTED_IDENTIFIER OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET RECURSIVE_TRIGGERS OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  DISABLE_BROKER ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET PARAMETERIZATION SIMPLE ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET READ_COMMITTED_SNAPSHOT OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  READ_WRITE ")
                    ' FULL recovery is set on the remote copy only in the 2016 branch, as in the
                    ' local sub.
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET RECOVERY FULL ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  MULTI_USER ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET PAGE_VERIFY CHECKSUM  ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET DELAYED_DURABILITY = DISABLED ")
                    ' The connection leaves the master context here and stays in CogeDatiTemp
                    ' until the next USE.
                    cn_temp.Execute("USE [CogeDatiTemp]")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                    cn_temp.Execute("USE [CogeDatiTemp]")
                    cn_temp.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CogeDatiTemp] MODIFY FILEGROUP [PRIMARY] DEFAULT")
                Else
                    ' A VerSql outside the four values skips every option line, and the database
                    ' keeps the remote server's defaults.
                    If VerSql = "2019" Or VerSql = "2022" Then
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET COMPATIBILITY_LEVEL = 150")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_NULL_DEFAULT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_NULLS OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_PADDING OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_WARNINGS OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ARITHABORT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_CLOSE OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_SHRINK OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_UPDATE_STATISTICS ON ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CURSOR_DEFAULT  GLOBAL ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CONCAT_NULL_YIELDS_NULL OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET NUMERIC_ROUNDABORT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET QUOTED_IDENTIFIER OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET RECURSIVE_TRIGGERS OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  DISABLE_BROKER ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET PARAMETERIZATION SIMPLE ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET READ_COMMITTED_SNAPSHOT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  READ_WRITE ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET PARAMETERIZATION SIMPLE ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  MULTI_USER ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET PAGE_VERIFY CHECKSUM  ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET DELAYED_DURABILITY = DISABLED ")
                        ' The scoped configuration lines need the connection to be in
                        ' CogeDatiTemp, and this USE is what puts it there.
                        cn_temp.Execute("USE [CogeDatiTemp]")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                        cn_temp.Execute("USE [CogeDatiTemp]")
                        cn_temp.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CogeDatiTemp] MODIFY FILEGROUP [PRIMARY] DEFAULT")
                    End If
                End If
            End If

            ' Guarded like the local version, so an existing CoGeDatiAzienda is kept and only its
            ' options are reapplied.
            cn_temp.Execute("IF not EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'CoGeDatiAzienda') " &
                                         " CREATE DATABASE [CoGeDatiAzienda]  ON (NAME = N'CoGeDatiAzienda_dat', FILENAME = N'" & IndirizzoDbSql() & "CoGeDatiAzienda.mdf' ,  FILEGROWTH = 10%)" &
                                         " LOG ON (NAME = N'CoGeDatiAzienda_log', FILENAME = N'" & IndirizzoDbSql() & "CoGeDatiAzienda.ldf' , SIZE = 2, FILEGROWTH = 10%) COLLATE Latin1_General_CI_AS")
            ' Resume Next is already in force here, so this line does not change how errors are
            ' handled.
            On Error Resume Next
            If VerSql = "2008" Then

                ' sp_dboption names CogeDatiAzienda as an argument, so the current database of
                ' cn_temp does not matter for these calls.
                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'autoclose', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'bulkcopy', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'trunc. log', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'torn page detection', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'read only', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'dbo use', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'single', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'autoshrink', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'ANSI null default', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'recursive triggers', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'ANSI nulls', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'concat null yields null', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'cursor close on commit', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'default to local cursor', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'quoted identifier', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'ANSI warnings', N'false'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'auto create statistics', N'true'")

                cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'auto update statistics', N'true'")

                sql = "
ALTER DATABASE [CogeDatiAzienda] SET MULTI_USER"
                cn_temp.Execute(sql)
            Else
                If VerSql = "2016" Then
                    ' These ALTER DATABASE lines name CogeDatiAzienda explicitly, so they work
                    ' even while the connection is still in CogeDatiTemp.
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET COMPATIBILITY_LEVEL = 130")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULL_DEFAULT OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULLS OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_PADDING OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_WARNINGS OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ARITHABORT OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CLOSE OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_SHRINK OFF ")

                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS ON ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_DEFAULT  GLOBAL ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CONCAT_NULL_YIELDS_NULL OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET NUMERIC_ROUNDABORT OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET QUOTED_IDENTIFIER OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECURSIVE_TRIGGERS OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  DISABLE_BROKER ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET READ_COMMITTED_SNAPSHOT OFF ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  READ_WRITE ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECOVERY FULL ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  MULTI_USER ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET PAGE_VERIFY CHECKSUM  ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                    cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET DELAYED_DURABILITY = DISABLED ")
                    ' Only from here do the scoped configuration lines apply to CogeDatiAzienda
                    ' and not to CogeDatiTemp.
                    cn_temp.Execute("USE [CogeDatiAzienda]")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                    cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                    cn_temp.Execute("USE [CogeDatiAzienda]")
                    cn_temp.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CogeDatiAzienda] MODIFY FILEGROUP [PRIMARY] DEFAULT")
                Else
                    If VerSql = "2019" Or VerSql = "2022" Then
                        ' Level 150 is set on CogeDatiAzienda for both 2019 and 2022, as for
                        ' CogeDatiTemp.
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET COMPATIBILITY_LEVEL = 150")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULL_DEFAULT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULLS OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_PADDING OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_WARNINGS OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ARITHABORT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CLOSE OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_SHRINK OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS ON ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_DEFAULT  GLOBAL ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CONCAT_NULL_YIELDS_NULL OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET NUMERIC_ROUNDABORT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET QUOTED_IDENTIFIER OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECURSIVE_TRIGGERS OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  DISABLE_BROKER ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET READ_COMMITTED_SNAPSHOT OFF ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  READ_WRITE ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  MULTI_USER ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET PAGE_VERIFY CHECKSUM  ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                        cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET DELAYED_DURABILITY = DISABLED ")
                        cn_temp.Execute("USE [CogeDatiAzienda]")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                        cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                        ' The connection is already in CogeDatiAzienda. The filegroup check below
                        ' reads that database's sys.filegroups.
                        cn_temp.Execute("USE [CogeDatiAzienda]")
                        cn_temp.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CogeDatiAzienda] MODIFY FILEGROUP [PRIMARY] DEFAULT")
                    End If
                End If
            End If
            ' The remote session is closed so that cn_temp can be reopened on another connection
            ' string. Opening an ADO connection that is already open raises.
            cn_temp.Close()
            ' The link tables go into cogedatiazienda through the connection string from
            ' Leggi_ServerLocal(), not ConnTempServerRemoto. That string must end with ";" for the
            ' suffix to parse.
            cn_temp.Open(Leggi_ServerLocal() & "DATABase=cogedatiazienda")

            'link programma
            sql = "CREATE TABLE [link_programma] ("
            ' id counts up from 1 on its own, so inserts must not supply it.
            sql += "  [id] [int] IDENTITY (1, 1) NOT NULL ,"
            sql += "  [NomeAzienda] [varchar] (255)   NULL ,"
            sql += "  [Stringa_connessione_sql] [nvarchar] (255)   NULL ,"
            sql += "  [npw_access] [nvarchar] (255)   NULL ,"
            sql += "  [npw_sql] [nvarchar] (255)   NULL ,"
            sql += "  [wzzip] [nvarchar] (255)   NULL ,"
            sql += "  [wzunzip] [nvarchar] (50)   NULL ,"
            ' dbname follows wzunzip directly here, where the CreaDBTemp layout has Nserver in
            ' between.
            sql += "  [dbname] [nvarchar] (50)   NULL ,"
            sql += "  [nRoot] [nvarchar] (50)   NULL ,"
            sql += "  [Npassw] [nvarchar] (50)   NULL,"
            sql += "  [ultimo] bit not null default '0' , [nometerminale] [nvarchar] (255)  NULL,"
            sql += "  [IndirizzoMdf] nvarchar(250) Null,"
            sql += "  [IndirizzoLdf] nvarchar(250) Null"
            sql += ") "
            ' This layout has no Nserver column, unlike the link_programma built in CreaDBTemp.
            ' Code that reads Nserver gets a different shape depending on which sub created the
            ' table.
            cn_temp.Execute(sql)

            'creazione link programmaterminale terminale
            sql = "create table link_programmaTerminale "
            ' The link_programmaTerminale layout is the same as in CreaDBTemp.
            sql += " (idAutonumber int NOT NULL IDENTITY (1, 1),"
            sql += " Nometerminale nvarchar(255) null,"
            sql += " ultimo int not null default 0,"
            sql += " Version int not null default 0)"
            ' Unguarded. On a rerun the "already exists" error is skipped by the Resume Next still
            ' in force.
            cn_temp.Execute(sql)
            ' cb was opened on the remote session, which is already closed at this point. Any
            ' error from this close is skipped by Resume Next.
            cb.Close()

            ' These two tables are created in cogedatiazienda first, then again below on the
            ' connection left by Apri_ServerTemp. Each guard keeps its own copy from being created
            ' twice.
            sql = "IF  not EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[IndirizziServers]') AND type in (N'U'))"
            ' This copy is created in cogedatiazienda on the connection opened just above.
            sql = sql & " create table IndirizziServers  ("
            sql = sql & " Id int not null ,"
            sql = sql & " Indirizzo nvarchar(50) not null,"
            sql = sql & " NomeServer nvarchar(500) not null,"
            sql = sql & " LeggiServer nvarchar(500) not null,"
            sql = sql & " NomeServerLocal nvarchar(500) not null,"
            sql = sql & " LeggiServerLocal nvarchar(500) not null"
            sql = sql & ")"
            ' From here on, errors show Err.Description in a message box and then continue with
            ' the next statement, instead of being skipped silently.
            On Error GoTo errori
            ' If this create fails, the message box shows the error and the next statement still
            ' runs.
            cn_temp.Execute(sql)
            sql = "IF  not EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[UltimoServerAperto]') AND type in (N'U'))"
            sql = sql & " create table UltimoServerAperto  ("
            sql = sql & " Id int not null ,"
            sql = sql & " Indirizzo nvarchar(50) not null,"
            sql = sql & " NomeServer nvarchar(500) not null,"
            sql = sql & " NomeDB nvarchar(500) not null"
            sql = sql & ")"
            ' UltimoServerAperto lands in cogedatiazienda too, with the same guard.
            cn_temp.Execute(sql)


            ' Stringa is reassigned before Apri_ServerTemp, so code that reads it there sees the
            ' string from Leggi_Server.
            Stringa = Leggi_Server()
            ' The statements below run on cn_temp as left by Apri_ServerTemp, on the shared server.
            Apri_ServerTemp(ConnTempServerRemoto)

            ' This guarded create runs on the connection Apri_ServerTemp leaves, so it creates a
            ' second IndirizziServers table in whatever database that connection is in.
            sql = "IF  not EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[IndirizziServers]') AND type in (N'U'))"
            sql = sql & " create table IndirizziServers  ("
            sql = sql & " Id int not null ,"
            sql = sql & " Indirizzo nvarchar(50) not null,"
            sql = sql & " NomeServer nvarchar(500) not null,"
            sql = sql & " LeggiServer nvarchar(500) not null,"
            sql = sql & " NomeServerLocal nvarchar(500) not null,"
            sql = sql & " LeggiServerLocal nvarchar(500) not null"
            sql = sql & ")"
            ' The handler is already set to errori, so this line changes nothing about how errors
            ' are handled.
            On Error GoTo errori
            cn_temp.Execute(sql)
            sql = "IF  not EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[UltimoServerAperto]') AND type in (N'U'))"
            sql = sql & " create table UltimoServerAperto  ("
            sql = sql & " Id int not null ,"
            sql = sql & " Indirizzo nvarchar(50) not null,"
            sql = sql & " NomeServer nvarchar(500) not null,"
            sql = sql & " NomeDB nvarchar(500) not null"
            sql = sql & ")"

            ' Any error from this last create shows its message, and then the flow goes on to the
            ' state check below.
            cn_temp.Execute(sql)
        End If

        ' On the path where CoGeDatiTemp already exists, cn_temp is still open from the first
        ' Open, and this closes it. On the creation path it closes the connection left by
        ' Apri_ServerTemp.
        If cn_temp.State <> ADODB.ObjectStateEnum.adStateClosed Then cn_temp.Close()

        ' This keeps normal flow out of the handler below.
        Exit Sub
' Reached only after the handler is set above. Each error shows its message and execution
' continues after the failing line, so several boxes can appear in one run.
errori:
        MsgBox(Err.Description)
        ' Resume Next continues after the failing statement, so on the creation path a failed
        ' create still lets the remaining statements and the final close run.
        Resume Next
    End Sub
End Module
