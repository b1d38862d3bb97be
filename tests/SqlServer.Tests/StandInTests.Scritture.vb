Imports System.Data.SqlClient
Imports Xunit

' What the programs write as their users' servers read it: Italian dates, nested subqueries, names as written, writes through other names.
Partial Public Class StandInTests
    ''' <summary>A date in a string is read day first, as an Italian login reads it (the programs write
    ''' dates through the Italian culture), in an UPDATE's value and in a WHERE; SET DATEFORMAT and SET
    ''' LANGUAGE change the order for the session.</summary>
    <Fact>
    Public Sub DatesInTextAreReadDayFirstUnlessTheSessionSaysOtherwise()
        Dim name As String = Nothing
        Using c = NewDb(name)
            Exec(c, "CREATE TABLE StampaSal (Id int, DataClose datetime) INSERT INTO StampaSal VALUES (1, NULL) INSERT INTO StampaSal VALUES (2, NULL)")
            Assert.Equal(1, Exec(c, "UPDATE StampaSal SET DataClose='31/12/2024' WHERE Id = 1"))
            Assert.Equal(New Date(2024, 12, 31), Scalar(c, "SELECT DataClose FROM StampaSal WHERE Id = 1"))
            Assert.Equal(1, Scalar(c, "SELECT Id FROM StampaSal WHERE DataClose = '31/12/2024'"))
            Assert.Equal(New Date(2024, 2, 1), Scalar(c, "SELECT CONVERT(datetime, '01/02/2024')"))
            Exec(c, "SET DATEFORMAT mdy")
            Assert.Equal(New Date(2024, 1, 2), Scalar(c, "SELECT CONVERT(datetime, '01/02/2024')"))
            Exec(c, "SET LANGUAGE italian")
            Assert.Equal(New Date(2024, 2, 1), Scalar(c, "SELECT CONVERT(datetime, '01/02/2024')"))
        End Using
    End Sub

    ''' <summary>EXISTS over a subquery in double parentheses, as the project views write it.</summary>
    <Fact>
    Public Sub AViewFiltersWithANestedExists()
        Dim name As String = Nothing
        Using c = NewDb(name)
            Exec(c, "CREATE TABLE P (N int, IdGruppo int, Euro money) INSERT INTO P VALUES (1, 10, 5) INSERT INTO P VALUES (1, 20, 7) INSERT INTO P VALUES (2, 20, 9)")
            Exec(c, "CREATE VIEW [Loco] AS ( SELECT N, SUM(Euro) AS Tot FROM P AS VV where EXISTS ( (SELECT L.IdGruppo FROM P AS L where L.IdGruppo = 10 and (VV.N = L.N) ) ) GROUP BY N )")
            Assert.Equal({New Object() {1, 12.0}}, Rows(c, "SELECT N, CAST(Tot AS float) FROM Loco").ToArray())
        End Using
    End Sub

    ''' <summary>A result column is named as the select list writes it, whatever the table's spelling;
    ''' ORDER BY a name that two joined tables have takes the select list's column of that name.</summary>
    <Fact>
    Public Sub ResultColumnsAreNamedAsTheSelectListWritesThem()
        Dim name As String = Nothing
        Using c = NewDb(name)
            Exec(c, "CREATE TABLE PartitaDoppia (Id int, EuroDepositi money) CREATE TABLE Valute (Id int, Descrizione nvarchar(10))")
            Exec(c, "INSERT INTO PartitaDoppia VALUES (2, 1) INSERT INTO PartitaDoppia VALUES (1, 3) INSERT INTO Valute VALUES (1, 'EUR') INSERT INTO Valute VALUES (2, 'USD')")
            Using cmd As New SqlCommand("SELECT F.euroDepositi, F.Id, V.Descrizione FROM PartitaDoppia AS F LEFT JOIN Valute V ON V.Id = F.Id ORDER BY ID", c), rd = cmd.ExecuteReader()
                Assert.Equal({"euroDepositi", "Id", "Descrizione"}, Enumerable.Range(0, rd.FieldCount).Select(Function(i) rd.GetName(i)).ToArray())
                Assert.True(rd.Read())
                Assert.Equal("EUR", rd("Descrizione"))
            End Using
        End Using
    End Sub

    ''' <summary>Rows reach the table a three-part name gives in a batch that turns IDENTITY_INSERT on
    ''' and off around them; an UPDATE of a view changes the rows of its table that the view shows.</summary>
    <Fact>
    Public Sub WritesReachTheTableBehindAThreePartNameOrAView()
        Dim name As String = Nothing
        Dim copia As String = Nothing
        Using c = NewDb(name), d = NewDb(copia)
            Exec(c, "CREATE TABLE Mov (Id int IDENTITY(1,1) PRIMARY KEY, Tipo int, Euro money) INSERT INTO Mov (Tipo, Euro) VALUES (1, 5) INSERT INTO Mov (Tipo, Euro) VALUES (2, 6)")
            Exec(d, "CREATE TABLE Mov (Id int IDENTITY(1,1) PRIMARY KEY, Tipo int, Euro money) CREATE TABLE Tipi (Id int, Stampa int) INSERT INTO Tipi VALUES (1, 1) INSERT INTO Tipi VALUES (2, 0)")
            Assert.Equal(2, Exec(c, "SET IDENTITY_INSERT  [" & copia & "].[dbo].[Mov] ON" & vbCrLf & "INSERT INTO [" & copia & "].[dbo].[Mov] (Id, Tipo, Euro) SELECT Id + 10, Tipo, Euro FROM [" & name & "].[dbo].[Mov]" & vbCrLf &
                                    "SET IDENTITY_INSERT  [" & copia & "].[dbo].[Mov] OFF"))
            Exec(d, "CREATE VIEW [Stampate] AS ( SELECT Mov.* FROM Mov INNER JOIN Tipi ON Tipi.Id = Mov.Tipo WHERE Tipi.Stampa = 1)")
            Assert.Equal(1, Exec(d, "UPDATE Stampate SET Euro = Euro * 2 WHERE Id > 10"))
            Assert.Equal({New Object() {11, 10.0}, New Object() {12, 6.0}}, Rows(d, "SELECT Id, CAST(Euro AS float) FROM Mov ORDER BY Id").ToArray())
        End Using
    End Sub

    ''' <summary>INSERT ... DEFAULT VALUES, as ADODB's AddNew sends it when no field was set, makes a row of defaults.</summary>
    <Fact>
    Public Sub ARowOfDefaultValuesIsInserted()
        Dim name As String = Nothing
        Using c = NewDb(name)
            Exec(c, "CREATE TABLE Buste (Id int IDENTITY(1,1) PRIMARY KEY, Netto money NULL DEFAULT (0), Nota nvarchar(5) NULL)")
            Assert.Equal(1, Exec(c, "INSERT INTO Buste DEFAULT VALUES"))
            Assert.Equal({New Object() {1, 0.0, DBNull.Value}}, Rows(c, "SELECT Id, CAST(Netto AS float), Nota FROM Buste").ToArray())
        End Using
    End Sub
End Class
