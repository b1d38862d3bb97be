Imports System.Data.SqlClient
Imports Xunit

' Names, values and sessions as SQL Server treats them: trailing blanks, bits, views of the catalogue,
' text against numbers, a pooled connection taken again.
Partial Public Class StandInTests
    ''' <summary>A bracketed name's trailing blanks are ignored, as 009's AddKeys writes [Id ] for BilancioRiclETS.</summary>
    <Fact>
    Public Sub ANameIsFoundWhateverItsTrailingBlanks()
        Dim name As String = Nothing
        Using c = NewDb(name)
            Exec(c, "CREATE TABLE BilancioRiclETS (Id int, IdEtsConn int) INSERT INTO BilancioRiclETS VALUES (4, 5)")
            Exec(c, " CREATE NONCLUSTERED INDEX [IdEtsConn ] ON [BilancioRiclETS] (     [IdEtsConn ] Asc ) WITH (PAD_INDEX  = OFF, DROP_EXISTING = OFF) ON [PRIMARY]")
            Exec(c, "CREATE NONCLUSTERED INDEX [IdEtsConn] ON [BilancioRiclETS] ([IdEtsConn] ASC) WITH (DROP_EXISTING = ON)")
            Assert.Equal(5, Scalar(c, "SELECT [IdEtsConn ] FROM [BilancioRiclETS ] WHERE [Id  ] = 4"))
        End Using
    End Sub

    ''' <summary>A bit column keeps any non-zero number as 1, as 007's contacts merge ticks Sel = -1 and reads sel = 1.</summary>
    <Fact>
    Public Sub ABitColumnStoresAnyNonZeroValueAsOne()
        Dim name As String = Nothing
        Using c = NewDb(name)
            Exec(c, "CREATE TABLE contatti (IdContatto int, Sel bit NULL) INSERT INTO contatti VALUES (1, NULL) INSERT INTO contatti VALUES (2, -1)")
            Exec(c, "update contatti Set Sel= -1" & vbCrLf & " where  idcontatto=1")
            Assert.Equal({New Object() {1, True}, New Object() {2, True}}, Rows(c, "select idcontatto, Sel from contatti where sel = 1 ORDER BY 1").ToArray())
        End Using
    End Sub

    ''' <summary>A view over INFORMATION_SCHEMA reads the tables of the database it belongs to, also when
    ''' another database's session reaches it (as the branch import reaches a head office's BudgetMissing).</summary>
    <Fact>
    Public Sub AViewOfTheCatalogueReadsItsOwnDatabaseUnderAnyName()
        Dim name As String = Nothing
        Dim altra As String = Nothing
        Using c = NewDb(name), d = NewDb(altra)
            Exec(c, "CREATE TABLE progetti (id int, Description nvarchar(50)) INSERT INTO progetti VALUES (1, 'progetti') INSERT INTO progetti VALUES (2, 'Budget2024')")
            Exec(c, "create view [BudgetMissing] as ( SELECT Description FROM progetti WHERE (NOT EXISTS (SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES AS TABLES_1 WHERE (TABLE_NAME = progetti.Description))))")
            Exec(d, "CREATE TABLE Budget2024 (x int)")
            Assert.Equal("Budget2024", Scalar(d, "SELECT Description FROM [" & name & "].dbo.BudgetMissing"))
            Assert.Equal(2, Scalar(d, "SELECT count(*) FROM [" & name & "].dbo.progetti"))
        End Using
    End Sub

    ''' <summary>A text column compared with a number is read as a number (data type precedence), as 005's
    ''' electronic invoice import looks a supplier up by PartitaIva = 09876543210.</summary>
    <Fact>
    Public Sub ATextColumnComparedWithANumberIsReadAsANumber()
        Dim name As String = Nothing
        Using c = NewDb(name)
            Exec(c, "CREATE TABLE Contatti (IdContatto int, PartitaIva nvarchar(20)) INSERT INTO Contatti VALUES (7, '09876543210') INSERT INTO Contatti VALUES (8, NULL)")
            Assert.Equal(7, Scalar(c, " select IdContatto from Contatti Where PartitaIva = 09876543210"))
        End Using
    End Sub

    ''' <summary>A pooled connection taken again is back in its login's database (SqlClient asks for the
    ''' reset): 005 reopens cn_temp after a USE of the branch database and drops that database again.</summary>
    <Fact>
    Public Sub APooledConnectionTakenAgainCanDropTheDatabaseItUsedBefore()
        Dim name = "T" & Guid.NewGuid().ToString("N").Substring(0, 12)
        Dim cs = "Server=" & Server & ";User ID=sa;Password=x;Application Name=" & name
        Dim crea = "IF EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'" & name & "') ALTER DATABASE [" & name & "] SET SINGLE_USER WITH ROLLBACK IMMEDIATE" & vbCrLf &
                   "IF EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'" & name & "') DROP DATABASE [" & name & "]" & vbCrLf & "CREATE DATABASE [" & name & "]"
        For volta = 1 To 2
            Using c As New SqlConnection(cs)
                c.Open()
                Exec(c, crea)
                Exec(c, "USE [" & name & "]")
            End Using
        Next
        Using c As New SqlConnection(cs)
            c.Open()
            Assert.Equal("master", Scalar(c, "SELECT DB_NAME()"))
        End Using
        SqlConnection.ClearAllPools()
    End Sub
End Class
