' Stand-in for Microsoft SQL Server: the databases (one SQLite file each in the data folder, listed in master's
' sysdatabases), and BACKUP/RESTORE as copies of those files.
Imports System.IO
Imports Mono.Data.Sqlite

''' <summary>
''' Keeps the list of databases in a master SQLite file, in its sysdatabases and master_files
''' tables, with one SQLite file per database in DataDir, and carries out CREATE, DROP, BACKUP and
''' RESTORE DATABASE on those files. Each public operation that changes the catalog holds the shared
''' Lock. Each create, drop or restore raises a per-name generation counter, and sessions compare it
''' to find that their open file is stale. A backup is a VACUUM INTO copy with an added __backup
''' table holding the header, and RESTORE, HEADERONLY and FILELISTONLY read that header back.
''' </summary>
Public Module Catalog
    Public DataDir As String
    Public ReadOnly Lock As New Object
    Private ReadOnly generations As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
    Public Const Version As String = "Microsoft SQL Server 2019 (RTM) - 15.0.2000.5 (X64) " & vbLf & vbTab & "Sep 24 2019 13:48:23 " & vbLf & vbTab & "Copyright (C) 2019 Microsoft Corporation" & vbLf & vbTab & "Developer Edition (64-bit) on Linux <X64>"

    Public Sub Init(dir As String)
        DataDir = dir
        Directory.CreateDirectory(dir)
        Using cn = OpenFile(FilePath("master"))
            Exec(cn, "CREATE TABLE IF NOT EXISTS sysdatabases (name nvarchar(128) COLLATE NOCASE, dbid smallint, sid varbinary(85), mode smallint, status int, status2 int, crdate datetime, reserved datetime, category int, cmptlevel tinyint, filename nvarchar(260), version smallint)")
            Exec(cn, "CREATE TABLE IF NOT EXISTS master_files (database_id int, file_id int, name nvarchar(128) COLLATE NOCASE, physical_name nvarchar(260), type tinyint, type_desc nvarchar(60))")
            For Each n In {"master", "tempdb", "model", "msdb"}
                If Scalar(cn, "SELECT count(*) FROM sysdatabases WHERE name = @n", n) = 0 Then Register(cn, n, If(n = "master", "master", n & "dev"), If(n = "master", "mastlog", n & "log"), Nothing, Nothing)
            Next
        End Using
        ' tempdb starts empty, as SQL Server's does.
        If File.Exists(FilePath("tempdb")) Then File.Delete(FilePath("tempdb"))
    End Sub

    ''' Database names ignore case, as in SQL Server: an existing file of another case is the one.
    Public Function FilePath(name As String) As String
        Dim p = Path.Combine(DataDir, name & ".mdf")
        If File.Exists(p) Then Return p
        Return If(Directory.EnumerateFiles(DataDir, "*.mdf").FirstOrDefault(Function(f) String.Equals(Path.GetFileName(f), name & ".mdf", StringComparison.OrdinalIgnoreCase)), p)
    End Function

    Public Function OpenFile(file As String) As SqliteConnection
        Dim cn As New SqliteConnection("Data Source=" & file & ";Version=3;Pooling=False")
        cn.Open()
        Exec(cn, "PRAGMA busy_timeout = 30000; PRAGMA synchronous = OFF")
        Return cn
    End Function

    Public Sub Exec(cn As SqliteConnection, sql As String, ParamArray args() As Object)
        Using cmd = Command(cn, sql, args)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Scalar(cn As SqliteConnection, sql As String, ParamArray args() As Object) As Long
        Using cmd = Command(cn, sql, args)
            Dim v = cmd.ExecuteScalar()
            Return If(Funcs.IsNull(v), 0L, Convert.ToInt64(v))
        End Using
    End Function

    ''' A command whose @a, @b ... (in order of appearance) take args.
    Private Function Command(cn As SqliteConnection, sql As String, args() As Object) As SqliteCommand
        Dim cmd = cn.CreateCommand()
        cmd.CommandText = sql
        Dim names = Text.RegularExpressions.Regex.Matches(sql, "@\w+").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Value).Distinct().ToList()
        For i = 0 To Math.Min(names.Count, args.Length) - 1
            cmd.Parameters.AddWithValue(names(i), args(i))
        Next
        Return cmd
    End Function

    Private Function Master() As SqliteConnection
        Return OpenFile(FilePath("master"))
    End Function

    ''' The database's name as the catalog spells it; Nothing if there is none.
    Public Function Find(name As String) As String
        SyncLock Lock
            Using cn = Master(), cmd = Command(cn, "SELECT name FROM sysdatabases WHERE name = @n", {name})
                Dim v = cmd.ExecuteScalar()
                Return If(Funcs.IsNull(v), Nothing, CStr(v))
            End Using
        End SyncLock
    End Function

    Public Function Generation(name As String) As Integer
        SyncLock Lock
            Dim g As Integer
            generations.TryGetValue(name, g)
            Return g
        End SyncLock
    End Function

    Private Sub Changed(name As String)
        generations(name) = Generation(name) + 1
    End Sub

    ''' Where SQL Server would keep a database's files; the stand-in shows these names (the clients read
    ''' folders and names out of them) and keeps the data itself in its data folder.
    Public Const DefaultFolder As String = "C:\Program Files\Microsoft SQL Server\MSSQL15.MSSQLSERVER\MSSQL\DATA\"

    ''' Lists a database in sysdatabases, with the physical file names the client gave (or the default ones).
    Private Sub Register(cn As SqliteConnection, name As String, dataName As String, logName As String, dataFile As String, logFile As String)
        Dim id = Scalar(cn, "SELECT ifnull(max(dbid), 0) + 1 FROM sysdatabases")
        dataFile = If(dataFile, DefaultFolder & name & ".mdf")
        logFile = If(logFile, DefaultFolder & name & "_log.ldf")
        Exec(cn, "INSERT INTO sysdatabases (name, dbid, sid, mode, status, status2, crdate, reserved, category, cmptlevel, filename, version) VALUES (@n, @id, X'01', 0, 65536, 1090519040, @d, '1900-01-01 00:00:00.000', 0, 150, @f, 904)",
             name, id, Funcs.Canon(Date.Now), dataFile)
        Exec(cn, "INSERT INTO master_files VALUES (@id, 1, @n, @f, 0, 'ROWS')", id, dataName, dataFile)
        Exec(cn, "INSERT INTO master_files VALUES (@id, 2, @n, @f, 1, 'LOG')", id, logName, logFile)
    End Sub

    Public Sub Create(name As String, dataName As String, logName As String, dataFile As String, logFile As String)
        SyncLock Lock
            If Find(name) IsNot Nothing Then Throw New SqlError(1801, "Database '" & name & "' already exists. Choose a different database name.")
            If File.Exists(FilePath(name)) Then File.Delete(FilePath(name))
            ' The physical file names the client gives are only recorded in master_files, and the
            ' data always goes to DataDir; SQL Server instead creates the files at those paths and
            ' fails when their folder is missing.
            OpenFile(FilePath(name)).Dispose()
            Using cn = Master()
                Register(cn, name, If(dataName, name), If(logName, name & "_log"), dataFile, logFile)
            End Using
            Changed(name)
        End SyncLock
    End Sub

    Public Sub Drop(name As String)
        SyncLock Lock
            Dim n = Find(name)
            If n Is Nothing Then Throw New SqlError(3701, "Cannot drop the database '" & name & "', because it does not exist or you do not have permission.")
            If {"master", "tempdb", "model", "msdb"}.Contains(n.ToLowerInvariant()) Then Throw New SqlError(3708, "Cannot drop the database '" & n & "' because it is a system database.")
            Using cn = Master()
                Exec(cn, "DELETE FROM master_files WHERE database_id = (SELECT dbid FROM sysdatabases WHERE name = @n)", n)
                Exec(cn, "DELETE FROM sysdatabases WHERE name = @n", n)
            End Using
            SqliteConnection.ClearAllPools()
            ' No check is made for sessions that have this database open, so the drop goes ahead
            ' and those sessions reopen on their next batch; SQL Server refuses with error 3702
            ' while the database is in use.
            If File.Exists(FilePath(n)) Then File.Delete(FilePath(n))
            Changed(n)
        End SyncLock
    End Sub

    ''' Logical and physical names of the database's files: data, log, data file, log file.
    Private Function LogicalNames(cn As SqliteConnection, name As String) As String()
        Dim r = {name, name & "_log", DefaultFolder & name & ".mdf", DefaultFolder & name & "_log.ldf"}
        Using cmd = Command(cn, "SELECT f.name, f.type, f.physical_name FROM master_files f JOIN sysdatabases d ON d.dbid = f.database_id WHERE d.name = @n", {name})
            Using rd = cmd.ExecuteReader()
                While rd.Read()
                    r(CInt(rd.GetInt64(1))) = rd.GetString(0)
                    r(2 + CInt(rd.GetInt64(1))) = rd.GetString(2)
                End While
            End Using
        End Using
        Return r
    End Function

    ''' A path as the server's clients write it (C:\Coge\Backup\x.bak) under this machine's working folder.
    Public Function LocalPath(p As String) As String
        If p.Length >= 2 AndAlso p(1) = ":"c Then p = Path.Combine(Environment.CurrentDirectory, p.Replace("\"c, "/"c))
        p = p.Replace("\"c, "/"c)
        If File.Exists(p) OrElse Directory.Exists(p) Then Return p
        ' Find each part ignoring case, as Windows would.
        Dim parts = p.Split("/"c)
        Dim cur = If(p.StartsWith("/"), "/", Environment.CurrentDirectory)
        For Each part In parts
            If part = "" Then Continue For
            Dim nextPath = Path.Combine(cur, part)
            If Not File.Exists(nextPath) AndAlso Not Directory.Exists(nextPath) AndAlso Directory.Exists(cur) Then
                Dim match = Directory.EnumerateFileSystemEntries(cur).FirstOrDefault(Function(e) String.Equals(Path.GetFileName(e), part, StringComparison.OrdinalIgnoreCase))
                If match IsNot Nothing Then nextPath = match
            End If
            cur = nextPath
        Next
        Return cur
    End Function

    Public Sub Backup(name As String, disk As String, backupName As String)
        SyncLock Lock
            Dim n = Find(name)
            If n Is Nothing Then Throw New SqlError(911, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
            Dim target = LocalPath(disk)
            If Not Directory.Exists(Path.GetDirectoryName(target)) Then Throw New SqlError(3201, "Cannot open backup device '" & disk & "'. Operating system error 3(The system cannot find the path specified.).")
            ' An existing file at the target is replaced by a single backup set, whereas SQL
            ' Server by default (NOINIT) appends a new backup set to the existing media.
            If File.Exists(target) Then File.Delete(target)
            Dim names As String(), crdate As String
            Using cn = Master()
                names = LogicalNames(cn, n)
                Using cmd = Command(cn, "SELECT crdate FROM sysdatabases WHERE name = @n", {n})
                    crdate = CStr(cmd.ExecuteScalar())
                End Using
            End Using
            Dim started = Date.Now
            Using cn = OpenFile(FilePath(n))
                Exec(cn, "VACUUM INTO @f", target)
            End Using
            Using cn = OpenFile(target)
                Exec(cn, "CREATE TABLE __backup (database_name, backup_name, crdate, started, finished, data_name, log_name, data_file, log_file, size)")
                Exec(cn, "INSERT INTO __backup VALUES (@a, @b, @c, @d, @e, @f, @g, @h, @i, @j)", n, If(backupName, ""), crdate, Funcs.Canon(started), Funcs.Canon(Date.Now),
                     names(0), names(1), names(2), names(3), New FileInfo(target).Length)
            End Using
        End SyncLock
    End Sub

    ''' The header a backup file holds: database name, logical and physical names, dates, size.
    Private Function ReadHeader(disk As String) As Dictionary(Of String, Object)
        Dim file = LocalPath(disk)
        If Not IO.File.Exists(file) Then Throw New SqlError(3201, "Cannot open backup device '" & disk & "'. Operating system error 2(The system cannot find the file specified.).")
        Try
            Using cn = OpenFile(file), cmd = Command(cn, "SELECT * FROM __backup", {})
                Using rd = cmd.ExecuteReader()
                    rd.Read()
                    Dim h As New Dictionary(Of String, Object)
                    For i = 0 To rd.FieldCount - 1
                        h(rd.GetName(i)) = rd.GetValue(i)
                    Next
                    Return h
                End Using
            End Using
        Catch ex As SqliteException
            Throw New SqlError(3241, "The media family on device '" & disk & "' is incorrectly formed. SQL Server cannot process this media family.")
        End Try
    End Function

    ''' RESTORE DATABASE name FROM DISK = disk WITH MOVE logical TO physical ..., REPLACE.
    Public Sub Restore(name As String, disk As String, moves As Dictionary(Of String, String), replace As Boolean)
        SyncLock Lock
            Dim h = ReadHeader(disk)
            Dim source = CStr(h("database_name"))
            For Each m In moves.Keys
                If Not String.Equals(m, CStr(h("data_name")), StringComparison.OrdinalIgnoreCase) AndAlso Not String.Equals(m, CStr(h("log_name")), StringComparison.OrdinalIgnoreCase) Then
                    Throw New SqlError(3234, "Logical file '" & m & "' is not part of database '" & name & "'. Use RESTORE FILELISTONLY to list the logical file names.")
                End If
            Next
            Dim existing = Find(name)
            If existing IsNot Nothing AndAlso Not replace AndAlso Not String.Equals(existing, source, StringComparison.OrdinalIgnoreCase) Then
                Throw New SqlError(3154, "The backup set holds a backup of a database other than the existing '" & existing & "' database.")
            End If
            If existing IsNot Nothing Then name = existing
            Dim tmp = FilePath(name) & ".restoring"
            IO.File.Copy(LocalPath(disk), tmp, True)
            Using cn = OpenFile(tmp)
                Exec(cn, "DROP TABLE __backup")
            End Using
            SqliteConnection.ClearAllPools()
            If IO.File.Exists(FilePath(name)) Then IO.File.Delete(FilePath(name))
            IO.File.Move(tmp, FilePath(name))
            Using cn = Master()
                If existing IsNot Nothing Then
                    Exec(cn, "DELETE FROM master_files WHERE database_id = (SELECT dbid FROM sysdatabases WHERE name = @n)", name)
                    Exec(cn, "DELETE FROM sysdatabases WHERE name = @n", name)
                End If
                Dim moved = Function(logical As String) moves.FirstOrDefault(Function(m) String.Equals(m.Key, logical, StringComparison.OrdinalIgnoreCase)).Value
                Register(cn, name, CStr(h("data_name")), CStr(h("log_name")), If(moved(CStr(h("data_name"))), CStr(h("data_file"))), If(moved(CStr(h("log_name"))), CStr(h("log_file"))))
            End Using
            Changed(name)
        End SyncLock
    End Sub

    Private Function Col(name As String, decl As String) As Column
        Return Column.FromDecl(name, decl)
    End Function

    ''' RESTORE HEADERONLY as SQL Server 2019 answers it.
    Public Function HeaderOnly(disk As String) As ResultSet
        Dim h = ReadHeader(disk)
        Dim rs As New ResultSet
        Dim cols = {"BackupName nvarchar(128)", "BackupDescription nvarchar(255)", "BackupType smallint", "ExpirationDate datetime", "Compressed bit", "Position smallint",
            "DeviceType tinyint", "UserName nvarchar(128)", "ServerName nvarchar(128)", "DatabaseName nvarchar(128)", "DatabaseVersion int", "DatabaseCreationDate datetime",
            "BackupSize numeric(20,0)", "FirstLSN numeric(25,0)", "LastLSN numeric(25,0)", "CheckpointLSN numeric(25,0)", "DatabaseBackupLSN numeric(25,0)",
            "BackupStartDate datetime", "BackupFinishDate datetime", "SortOrder smallint", "CodePage smallint", "UnicodeLocaleId int", "UnicodeComparisonStyle int",
            "CompatibilityLevel tinyint", "SoftwareVendorId int", "SoftwareVersionMajor int", "SoftwareVersionMinor int", "SoftwareVersionBuild int", "MachineName nvarchar(128)",
            "Flags int", "BindingID uniqueidentifier", "RecoveryForkID uniqueidentifier", "Collation nvarchar(128)", "FamilyGUID uniqueidentifier", "HasBulkLoggedData bit",
            "IsSnapshot bit", "IsReadOnly bit", "IsSingleUser bit", "HasBackupChecksums bit", "IsDamaged bit", "BeginsLogChain bit", "HasIncompleteMetaData bit",
            "IsForceOffline bit", "IsCopyOnly bit", "FirstRecoveryForkID uniqueidentifier", "ForkPointLSN numeric(25,0)", "RecoveryModel nvarchar(60)",
            "DifferentialBaseLSN numeric(25,0)", "DifferentialBaseGUID uniqueidentifier", "BackupTypeDescription nvarchar(60)", "BackupSetGUID uniqueidentifier",
            "CompressedBackupSize bigint", "containment tinyint", "KeyAlgorithm nvarchar(32)", "EncryptorThumbprint varbinary(20)", "EncryptorType nvarchar(32)"}
        For Each c In cols
            Dim sp = c.IndexOf(" "c)
            rs.Columns.Add(Col(c.Substring(0, sp), c.Substring(sp + 1)))
        Next
        Dim g = Guid.NewGuid().ToString()
        ' There is always exactly one row, and the LSNs, server name, user, collation and recovery
        ' model are fixed values; SQL Server returns one row for each backup set on the media,
        ' with the values the backup really had.
        rs.Rows.Add(New Object() {h("backup_name"), DBNull.Value, 1L, DBNull.Value, 0L, 1L, 2L, "sa", "SQLSTANDIN", h("database_name"), 904L, h("crdate"),
            h("size"), 1L, 2L, 1L, 0L, h("started"), h("finished"), 52L, 0L, 1033L, 196609L, 150L, 4608L, 15L, 0L, 2000L, Environment.MachineName,
            512L, g, g, "Latin1_General_CI_AS", g, 0L, 0L, 0L, 0L, 0L, 0L, 0L, 0L, 0L, 0L, g, DBNull.Value, "SIMPLE", DBNull.Value, DBNull.Value, "Database", g,
            h("size"), 0L, DBNull.Value, DBNull.Value, DBNull.Value})
        Return rs
    End Function

    ''' RESTORE FILELISTONLY as SQL Server 2019 answers it: the data file, then the log.
    Public Function FileListOnly(disk As String) As ResultSet
        Dim h = ReadHeader(disk)
        Dim rs As New ResultSet
        Dim cols = {"LogicalName nvarchar(128)", "PhysicalName nvarchar(260)", "Type char(1)", "FileGroupName nvarchar(128)", "Size numeric(20,0)", "MaxSize numeric(20,0)",
            "FileID bigint", "CreateLSN numeric(25,0)", "DropLSN numeric(25,0)", "UniqueID uniqueidentifier", "ReadOnlyLSN numeric(25,0)", "ReadWriteLSN numeric(25,0)",
            "BackupSizeInBytes bigint", "SourceBlockSize int", "FileGroupID int", "LogGroupGUID uniqueidentifier", "DifferentialBaseLSN numeric(25,0)",
            "DifferentialBaseGUID uniqueidentifier", "IsReadOnly bit", "IsPresent bit", "TDEThumbprint varbinary(32)", "SnapshotURL nvarchar(360)"}
        For Each c In cols
            Dim sp = c.IndexOf(" "c)
            rs.Columns.Add(Col(c.Substring(0, sp), c.Substring(sp + 1)))
        Next
        ' The data file's Size is the length of the whole backup file and the log's Size is 0,
        ' where SQL Server reports each file's real size.
        rs.Rows.Add(New Object() {h("data_name"), h("data_file"), "D", "PRIMARY", h("size"), 35184372080640L, 1L, 0L, 0L, Guid.NewGuid().ToString(), 0L, 0L,
            h("size"), 4096L, 1L, DBNull.Value, 0L, Guid.Empty.ToString(), 0L, 1L, DBNull.Value, DBNull.Value})
        rs.Rows.Add(New Object() {h("log_name"), h("log_file"), "L", DBNull.Value, 0L, 2199023255552L, 2L, 0L, 0L, Guid.NewGuid().ToString(), 0L, 0L,
            0L, 4096L, 0L, DBNull.Value, 0L, Guid.Empty.ToString(), 0L, 1L, DBNull.Value, DBNull.Value})
        Return rs
    End Function
End Module
