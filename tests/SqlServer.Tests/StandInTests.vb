' Each test runs plain SqlClient commands on a new database of the server named in the working
' folder's settings, then checks the values, row counts, result sets and error numbers that come
' back. NewDb creates the database through master and returns an open connection on it. Exec,
' Scalar and Rows then run one batch each on whatever connection they are given. The server name
' is read once, when the class is first used, so every test in both parts of the class talks to
' the same server.
Imports System.Data.SqlClient
Imports System.IO
Imports Xunit

' Each group of what the SQL Server stand-in must do, through SqlClient as the parts' ADODB reaches it.
Public Class StandInTests
    ' The stand-in the working folder's settings name, as the programs read it.
    Private Shared ReadOnly Server As String = File.ReadAllText("C:/coge/NomeServer.txt").Trim()

    ''' <summary>
    ''' Uses the SQL login by default, or Windows integrated security when integrated is True.
    ''' Pooling=false makes each Open a new login rather than a reused session.
    ''' </summary>
    Private Shared Function Cs(db As String, Optional integrated As Boolean = False) As String
        Return "Server=" & Server & ";" & If(integrated, "Trusted_Connection=yes;", "User ID=sa;Password=x;") & "Database=" & db & ";Pooling=false"
    End Function

    ''' A new database with a unique name, and a connection open on it.
    Private Shared Function NewDb(ByRef name As String) As SqlConnection
        ' "T" plus the first 12 hex digits of a hyphen-free GUID gives a 13-character name that
        ' starts with a letter, so runs don't collide.
        name = "T" & Guid.NewGuid().ToString("N").Substring(0, 12)
        ' The database has to be created from master, because a login can't name it until it
        ' exists. The master connection closes before the new one opens.
        Using m As New SqlConnection(Cs("master"))
            m.Open()
            Exec(m, "CREATE DATABASE [" & name & "]")
        End Using
        ' The caller owns and disposes this open connection. name comes back ByRef so tests can
        ' build three-part names or log in again another way.
        Dim c As New SqlConnection(Cs(name))
        c.Open()
        Return c
    End Function

    ''' <summary>
    ''' For a multi-statement batch this is the sum of the rows each statement touched: two
    ''' single-row INSERTs give 2.
    ''' </summary>
    Private Shared Function Exec(c As SqlConnection, sql As String) As Integer
        Using cmd As New SqlCommand(sql, c)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>
    ''' Gives the first column of the first row: Nothing when there is no row, DBNull.Value when
    ''' that value is NULL.
    ''' </summary>
    Private Shared Function Scalar(c As SqlConnection, sql As String) As Object
        Using cmd As New SqlCommand(sql, c)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Only the first result set is read. Each row gets a fresh array sized by FieldCount, and
    ''' GetValues fills NULLs as DBNull.Value.
    ''' </summary>
    Private Shared Function Rows(c As SqlConnection, sql As String) As List(Of Object())
        Dim r As New List(Of Object())
        Using cmd As New SqlCommand(sql, c), rd = cmd.ExecuteReader()
            While rd.Read()
                Dim v(rd.FieldCount - 1) As Object
                rd.GetValues(v)
                r.Add(v)
            End While
        End Using
        Return r
    End Function

    ''' <summary>
    ''' Writes through the SQL login and closes, then reads through integrated security on a new
    ''' connection. The row must outlive the first session.
    ''' </summary>
    <Fact>
    Public Sub SqlAndIntegratedLoginsReadWhatABatchWrote()
        Dim name As String = Nothing
        Using c = NewDb(name)
            Exec(c, "CREATE TABLE Conti (IdConto int, NomeConto nvarchar(50)) INSERT INTO Conti VALUES (1, N'Cassa')")
        End Using
        Using c As New SqlConnection(Cs(name, True))
            c.Open()
            Assert.Equal(name, c.Database)
            Assert.Equal("Cassa", Scalar(c, "SELECT NomeConto FROM Conti WHERE IdConto = 1"))
        End Using
        ' A database that does not exist fails the login, as the parts' probes expect.
        Dim ex = Assert.Throws(Of SqlException)(Sub() Call New SqlConnection(Cs("NoSuchDb" & name)).Open())
        Assert.Equal(4060, ex.Number)
    End Sub

    <Fact>
    Public Sub BatchesReturnTypedColumnsSeveralResultSetsAndCounts()
        Dim name As String = Nothing
        Using c = NewDb(name)
            Exec(c, "CREATE TABLE Mov (Id int IDENTITY(1,1) PRIMARY KEY, Data datetime, Importo money, Chiuso bit, Nota nvarchar(20), Quota decimal(18,2))")
            ' The two INSERTs write dates in two forms, CONVERT with style 102 and a bare string,
            ' to the same column; their counts sum to 2.
            Assert.Equal(2, Exec(c, "INSERT INTO Mov (Data, Importo, Chiuso, Nota, Quota) VALUES (CONVERT(DATETIME, '2024-3-5', 102), 10.25, 1, 'a', 1.5)" & vbCrLf &
                                    "INSERT INTO Mov (Data, Importo, Chiuso, Nota, Quota) VALUES ('2024-03-06', 2, 0, NULL, 2)"))
            ' The reader walks both Mov rows, then NextResult moves to the aggregate row, where
            ' 10.25 + 2 gives tot 12.25.
            Using cmd As New SqlCommand("SELECT * FROM Mov ORDER BY Id; SELECT count(*) AS n, SUM(Importo) AS tot FROM Mov", c), rd = cmd.ExecuteReader()
                Assert.True(rd.Read())
                Assert.Equal(1, rd("Id"))
                Assert.Equal(New Date(2024, 3, 5), rd("Data"))
                ' CDec unboxes the money value so Assert.Equal compares Decimal with Decimal
                ' rather than with Object.
                Assert.Equal(10.25D, CDec(rd("Importo")))
                Assert.Equal(True, rd("Chiuso"))
                Assert.Equal(1.5D, CDec(rd("Quota")))
                Assert.True(rd.Read())
                Assert.Equal(DBNull.Value, rd("Nota"))
                Assert.True(rd.NextResult())
                Assert.True(rd.Read())
                Assert.Equal(2, rd("n"))
                Assert.Equal(12.25, CDbl(rd("tot")))
            End Using
            ' The UPDATE has no WHERE, so both rows count, including the one already at 1.
            Assert.Equal(2, Exec(c, "UPDATE Mov SET Chiuso = 1"))
        End Using
    End Sub

    <Fact>
    Public Sub RpcCallsBindParametersAndRunProcedures()
        Dim name As String = Nothing
        Using c = NewDb(name)
            Exec(c, "CREATE TABLE Contatti (IdContatto int IDENTITY(1,1) PRIMARY KEY, Nome nvarchar(50), Nato datetime, Credito money)")
            ' ADODB's AddNew: a parameterised INSERT followed by SCOPE_IDENTITY().
            Using cmd As New SqlCommand("INSERT INTO Contatti (Nome, Nato, Credito) VALUES (@p0, @p1, @p2); SELECT SCOPE_IDENTITY()", c)
                ' The apostrophe travels as a parameter value, not in the SQL text, so nothing
                ' needs quoting.
                cmd.Parameters.AddWithValue("@p0", "O'Neil")
                cmd.Parameters.AddWithValue("@p1", New Date(1970, 5, 6, 7, 8, 9))
                cmd.Parameters.AddWithValue("@p2", 3.5D)
                ' The table is new and its identity starts at 1. SCOPE_IDENTITY comes back as a
                ' decimal, hence CInt.
                Assert.Equal(1, CInt(cmd.ExecuteScalar()))
            End Using
            Using cmd As New SqlCommand("UPDATE Contatti SET Credito = Credito + @d WHERE Nome = @n AND Nato = @t", c)
                cmd.Parameters.AddWithValue("@d", 1)
                ' "o'neil" must match the stored "O'Neil", so the comparison has to ignore case.
                ' The datetime must match to the second. Credito goes from 3.5 to 4.5.
                cmd.Parameters.AddWithValue("@n", "o'neil")
                cmd.Parameters.AddWithValue("@t", New Date(1970, 5, 6, 7, 8, 9))
                Assert.Equal(1, cmd.ExecuteNonQuery())
            End Using
            ' @extra defaults to 0, so the RPC call that omits it reads 4.5, and the EXEC passing
            ' 10 reads 14.5. RETURN 7 reaches the client only through a ReturnValue parameter.
            Exec(c, "CREATE PROCEDURE Sp_Credito @nome nvarchar(50), @extra money = 0 AS BEGIN SELECT Credito + @extra AS c FROM Contatti WHERE Nome = @nome RETURN 7 END")
            Using cmd As New SqlCommand("Sp_Credito", c)
                cmd.CommandType = CommandType.StoredProcedure
                cmd.Parameters.AddWithValue("@nome", "O'Neil")
                ' rv.Value is filled once ExecuteScalar has consumed and closed the results.
                Dim rv = cmd.Parameters.Add("@rv", SqlDbType.Int)
                rv.Direction = ParameterDirection.ReturnValue
                Assert.Equal(4.5, CDbl(cmd.ExecuteScalar()))
                Assert.Equal(7, rv.Value)
            End Using
            ' The apostrophe is doubled inside the literal, and 10 binds to @extra by position.
            Assert.Equal(14.5, CDbl(Scalar(c, "EXEC Sp_Credito 'O''Neil', 10")))
        End Using
    End Sub

    <Fact>
    Public Sub SchemaStatementsKeepRowsAndAnswerLookups()
        Dim name As String = Nothing
        Using c = NewDb(name)
            ' IDENTITY (100, 1) makes the first Id 100. The key is Codice, so inserting 'a1' after
            ' 'A1' must collide, with error number 2627 expected.
            Exec(c, "CREATE TABLE [dbo].[Mastri] ([Id] [int] IDENTITY (100, 1) NOT NULL, [Codice] [nvarchar] (10) NOT NULL, [Tipo] [int] NULL DEFAULT ((3)), " &
                    "CONSTRAINT [PK_Mastri] PRIMARY KEY CLUSTERED ([Codice] ASC) WITH (PAD_INDEX = OFF) ON [PRIMARY]) ON [PRIMARY]")
            Exec(c, "INSERT INTO Mastri (Codice) VALUES ('A1')")
            Dim dup = Assert.Throws(Of SqlException)(Sub() Exec(c, "INSERT INTO Mastri (Codice) VALUES ('a1')"))
            Assert.Equal(2627, dup.Number)
            ' NOT NULL with a default on a table that already holds A1 needs the default to fill
            ' that row.
            Exec(c, "ALTER TABLE Mastri ADD Saldo money NOT NULL DEFAULT (0), Nota nvarchar(5) NULL")
            Exec(c, "ALTER TABLE Mastri ALTER COLUMN Nota nvarchar(100) NULL")
            Exec(c, "ALTER TABLE Mastri ADD CONSTRAINT DF_Mastri_Tipo DEFAULT 9 FOR Tipo")
            Exec(c, "ALTER TABLE Mastri DROP COLUMN Saldo")
            Exec(c, "INSERT INTO Mastri (Codice) VALUES ('B2')")
            ' A1 was inserted under default 3 and B2 after the constraint for 9, so their Tipo
            ' values are 3 and 9. Saldo is gone, and Nota is NULL in both rows.
            Assert.Equal({New Object() {100, "A1", 3, DBNull.Value}, New Object() {101, "B2", 9, DBNull.Value}}, Rows(c, "SELECT Id, Codice, Tipo, Nota FROM Mastri ORDER BY Id").ToArray())
            Exec(c, "CREATE VIEW VMastri AS (SELECT TOP 100 PERCENT Codice FROM Mastri ORDER BY Codice DESC)")
            ' Tipo holds 3 and 9, which are distinct, so the unique index can be built.
            Exec(c, "CREATE UNIQUE NONCLUSTERED INDEX IX_Tipo ON Mastri (Tipo) WITH (IGNORE_DUP_KEY = OFF) ON [PRIMARY]")
            ' VMastri exists and is a view, so the guard skips CREATE TABLE Never. The OBJECT_ID
            ' check below then gets NULL.
            Exec(c, "IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[VMastri]') AND type in (N'V')) CREATE TABLE Never (x int)")
            Exec(c, "IF NOT EXISTS (SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'Altra') CREATE TABLE Altra (x int)")
            ' Altra was missing and got created. The lowercase lookup must still find it as a user
            ' table.
            Assert.Equal(1, Scalar(c, "SELECT count(*) FROM sysobjects WHERE name LIKE 'altra' AND xtype = 'U'"))
            Assert.Equal(DBNull.Value, Scalar(c, "SELECT OBJECT_ID('Never')"))
            Assert.Equal("B2", Scalar(c, "SELECT TOP 1 Codice FROM VMastri"))
            ' DATA_TYPE gives the type name without its length, so widening Nota to 100 still
            ' reads "nvarchar".
            Assert.Equal("nvarchar", Scalar(c, "SELECT DATA_TYPE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = 'Mastri' AND COLUMN_NAME = 'Nota'"))
        End Using
    End Sub

    <Fact>
    Public Sub TsqlIsRunWithItsOwnMeaning()
        Dim name As String = Nothing
        Using c = NewDb(name)
            Exec(c, "CREATE TABLE P (Id int, Nome varchar(20), Data datetime, Dare money, Avere money)")
            ' Row 3's date is one month after 31 January 2024, which clamps to 29 February in that
            ' leap year; this is checked below.
            Exec(c, "INSERT INTO P VALUES (1, 'Rossi', '2024-01-31 10:00', 100, 0) INSERT INTO P VALUES (2, 'bianchi', '20240229', 0, 40.5) INSERT INTO P SELECT 3, NULL, DATEADD(month, 1, '2024-01-31'), 1, 1")
            ' 'ROSSI' must match 'Rossi'. '02/01/2024' is read day first as 2 January, so all
            ' three rows qualify, and TOP 2 with ORDER BY Id keeps 1 and 2.
            Dim r = Rows(c, "SELECT TOP 2 Nome + ' ' + CONVERT(varchar(10), Data, 103), ISNULL(Nome, '?'), LEN('ab  '), LEFT(Nome, 2) + RIGHT(Nome, 1), " &
                            "SUBSTRING(Nome, 2, 3), CHARINDEX('s', Nome), REPLACE(Nome, 'o', '0'), ROUND(Dare - Avere + 0.125, 2), DATEDIFF(day, Data, '2024-03-01'), " &
                            "DATEPART(dw, Data), YEAR(Data) * 100 + MONTH(Data), Data + 1, CAST(Id AS varchar(5)) + '/' + STR(Id, 3) " &
                            "FROM P WHERE Nome = 'ROSSI' OR Data BETWEEN '02/01/2024' AND '2024-02-29' ORDER BY Id")
            ' LEN drops trailing spaces, so 'ab  ' gives 2. ROUND(100.125, 2) gives 100.13. From
            ' 31 January to 1 March is 30 days. That Wednesday is weekday 4. STR(1, 3)
            ' right-aligns to "  1".
            Assert.Equal(New Object() {"Rossi 31/01/2024", "Rossi", 2, "Roi", "oss", 3, "R0ssi", 100.13, 30, 4, 202401, New Date(2024, 2, 1, 10, 0, 0), "1/  1"}, r(0))
            Assert.Equal("bianchi 29/02/2024", r(1)(0))
            Assert.Equal(New Date(2024, 2, 29), Scalar(c, "SELECT Data FROM P WHERE Id = 3"))
            ' UPDATE and DELETE with FROM and joins, SELECT INTO, INSERT SELECT, FOR XML PATH.
            Exec(c, "SELECT Id, Dare AS Tot INTO #Somme FROM P")
            ' AND binds tighter than OR, so the WHERE reads (Tot > 0 AND Id < 3) OR Id = 2. Rows 1
            ' and 2 match, row 3 doesn't, and row 1's Avere becomes 100.
            Assert.Equal(2, Exec(c, "UPDATE P SET Avere = S.Tot FROM P INNER JOIN #Somme S ON S.Id = P.Id WHERE S.Tot > 0 AND P.Id < 3 OR P.Id = 2"))
            ' Only row 3 has Tot 1. Deleting it leaves Ids 1 and 2 for the "1,2," concatenation.
            Assert.Equal(1, Exec(c, "DELETE P FROM P JOIN #Somme AS S ON S.Id = P.Id WHERE S.Tot = 1"))
            ' FOR XML PATH('') over an unnamed column joins the rows into one string, which the
            ' outer CAST makes nvarchar.
            Assert.Equal("1,2,", Scalar(c, "SELECT CAST((SELECT CAST(Id AS varchar) + ',' FROM P ORDER BY 1 FOR XML PATH('')) AS nvarchar(max))"))
            Assert.Equal(100, CInt(Scalar(c, "SELECT Avere FROM P WHERE Id = 1")))
        End Using
    End Sub

    <Fact>
    Public Sub BackupInAProcedureRestoresUnderAnotherName()
        Dim name As String = Nothing
        Using c = NewDb(name)
            Exec(c, "CREATE TABLE Dati (x int) INSERT INTO Dati VALUES (42)")
        End Using
        ' The same path goes to the server in BACKUP and RESTORE, so the server must reach this
        ' machine's temp folder.
        Dim bak = Path.Combine(Path.GetTempPath(), name & ".bak")
        ' 001: a procedure in master holding BACKUP DATABASE statements, then run by name.
        Using m As New SqlConnection(Cs("master"))
            m.Open()
            ' The body spans lines joined by vbCrLf and closes with a mixed-case "End". The
            ' bracketed name carries the database name to stay unique.
            Exec(m, "CREATE PROCEDURE [Sp_Bck" & name & "]" & vbCrLf & "AS " & vbCrLf & "BEGIN " & vbCrLf & "BACKUP DATABASE [" & name & "] TO  DISK = N'" & bak & "' " & vbCrLf &
                    "WITH NOFORMAT,  INIT,  NAME = N'" & name & "-Completo Database Backup', SKIP, NOREWIND, NOUNLOAD,  STATS = 10" & vbCrLf & "End ")
            ' The procedure runs by its bare name. File.Exists checks the result after m closes.
            Exec(m, "[Sp_Bck" & name & "]")
            ' An empty body does not make a procedure (001 relies on it to report nothing to back up).
            Assert.Throws(Of SqlException)(Sub() Exec(m, "CREATE PROCEDURE [Sp_Empty" & name & "] AS BEGIN " & vbCrLf & " End "))
        End Using
        Assert.True(File.Exists(bak))
        ' 008: HEADERONLY and FILELISTONLY captured with INSERT ... EXEC, then RESTORE WITH MOVE.
        Dim copy = name & "R"
        Using m As New SqlConnection(Cs("master"))
            m.Open()
            ' #h and #f are temporary tables of this connection and disappear when m closes.
            Exec(m, "CREATE TABLE #h (BackupName nvarchar(128), x1 nvarchar(255), BackupType smallint, x2 datetime, x3 bit, x4 smallint, x5 tinyint, x6 nvarchar(128), x7 nvarchar(128), DatabaseName nvarchar(128))")
            Assert.Throws(Of SqlException)(Sub() Exec(m, "INSERT #h EXEC ('RESTORE HEADERONLY FROM DISK = ''" & bak & "''')"))
            ' FILELISTONLY is wrapped in a procedure so INSERT ... EXEC can capture its rows into
            ' #f, whose columns must match them in number and order.
            Exec(m, "CREATE PROCEDURE up_files" & name & " AS BEGIN RESTORE FILELISTONLY FROM DISK = '" & bak & "' End")
            Exec(m, "CREATE TABLE #f (LogicalName nvarchar(128), PhysicalName nvarchar(260), [Type] char(1), g nvarchar(128), s numeric(20,0), ms numeric(20,0), f bigint, c numeric(25,0), d numeric(25,0), u uniqueidentifier, " &
                    "r numeric(25,0), w numeric(25,0), b bigint, sb int, fg int, lg uniqueidentifier, dl numeric(25,0), dg uniqueidentifier, ro bit, ip bit, tde varbinary(32), snap nvarchar(360))")
            Exec(m, "INSERT #f EXEC up_files" & name)
            ' Type 'D' marks the data file and 'L' the log. Their logical names feed the MOVE
            ' clauses.
            Dim dataName = CStr(Scalar(m, "SELECT LogicalName FROM #f WHERE Type LIKE 'D'"))
            Dim logName = CStr(Scalar(m, "SELECT LogicalName FROM #f WHERE Type LIKE 'L'"))
            ' CREATE DATABASE without a file list names the data file after the database.
            Assert.Equal(name, dataName)
            ' MOVE of a logical name the backup lacks must fail with 3234 and create nothing,
            ' leaving copy free for the real RESTORE.
            Dim bad = Assert.Throws(Of SqlException)(Sub() Exec(m, "RESTORE DATABASE [" & copy & "] FROM DISK = N'" & bak & "' WITH MOVE N'nope' TO N'C:\x.mdf'"))
            Assert.Equal(3234, bad.Number)
            Exec(m, "RESTORE DATABASE [" & copy & "] FROM DISK = N'" & bak & "' WITH FILE = 1, MOVE N'" & dataName & "' TO N'C:\Coge\Sedi2019\" & copy & ".mdf', " &
                    "MOVE N'" & logName & "' TO N'C:\Coge\Sedi2019\" & copy & ".ldf', NOUNLOAD, REPLACE, STATS = 10")
            Assert.Equal(copy, Scalar(m, "SELECT name FROM master.dbo.sysdatabases WHERE name = N'" & copy & "'"))
            Assert.Equal(42, Scalar(m, "SELECT x FROM [" & copy & "].[dbo].[Dati]"))
            Exec(m, "DROP DATABASE [" & copy & "]")
            ' After the drop no row is found and Scalar returns Nothing. If maps that to
            ' DBNull.Value so the assertion has one value to expect.
            Assert.Equal(DBNull.Value, If(Scalar(m, "SELECT name FROM master..sysdatabases WHERE name = '" & copy & "'"), DBNull.Value))
        End Using
        File.Delete(bak)
    End Sub

    <Fact>
    Public Sub ErrorsComeBackAsSqlExceptionsAndTheBatchGoesOn()
        Dim name As String = Nothing
        Using c = NewDb(name)
            ' The first statement fails, yet the batch goes on and creates Nessuna, which the
            ' count below relies on. The error still surfaces from ExecuteNonQuery.
            Dim ex = Assert.Throws(Of SqlException)(Sub() Exec(c, "DROP TABLE Nessuna" & vbCrLf & "CREATE TABLE Nessuna (x int)"))
            Assert.Equal(3701, ex.Number)
            Assert.Contains("Nessuna", ex.Message)
            Assert.Equal(0, Scalar(c, "SELECT count(*) FROM Nessuna"))
            ' Each expected number belongs to its query: a missing table, a missing column, an
            ' unconvertible date, a missing procedure.
            Assert.Equal(208, Assert.Throws(Of SqlException)(Function() Scalar(c, "SELECT * FROM Manca")).Number)
            Assert.Equal(207, Assert.Throws(Of SqlException)(Function() Scalar(c, "SELECT Manca FROM Nessuna")).Number)
            Assert.Equal(241, Assert.Throws(Of SqlException)(Function() Scalar(c, "SELECT CONVERT(datetime, 'x')")).Number)
            Assert.Equal(2812, Assert.Throws(Of SqlException)(Sub() Exec(c, "EXEC Sp_Manca")).Number)
            ' RAISERROR at severity 16 reaches the client as a SqlException carrying the text.
            Assert.Contains("Fermo", Assert.Throws(Of SqlException)(Sub() Exec(c, "RAISERROR('Fermo qui', 16, 1)")).Message)
            ' The connection is still usable after each error.
            Assert.Equal(1, Scalar(c, "SELECT 1"))
        End Using
    End Sub
End Class
