Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' Drives ADODB through TortaRel's own helpers (ModuliUniversali's EseguiSqlComm and OpenRSet,
''' ErrorHandling's counters, ModUpdateDb's duplicate trimming) on the connection cn, opened with
''' the string the program builds from C:\Coge\IndirizzoServer.txt, against the SQL Server
''' stand-in named in C:\coge\NomeServer.txt, each test on a database of its own.
''' </summary>
Public Class ModuliUniversaliTests
    Private Shared ReadOnly Parte As Assembly = Assembly.Load("TortaRel")

    Private Shared Function Modulo(nome As String) As Type
        Return Parte.GetType("TortaRel." & nome)
    End Function

    Private Shared Function Chiama(modulo As String, metodo As String, ParamArray args() As Object) As Object
        Return ModuliUniversaliTests.Modulo(modulo).GetMethod(metodo, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, args)
    End Function

    Private Shared Function Campo(modulo As String, nome As String) As Object
        Return ModuliUniversaliTests.Modulo(modulo).GetField(nome).GetValue(Nothing)
    End Function

    Private Shared Function Sql(db As String, testo As String) As DataTable
        Using c As New SqlConnection("Server=" & File.ReadAllText(Path.Combine("C:", "coge", "NomeServer.txt")).Trim() & ";Database=" & db & ";User Id=test;Password=test")
            c.Open()
            Using cm As New SqlCommand(testo, c)
                Dim t As New DataTable
                t.Load(cm.ExecuteReader())
                Return t
            End Using
        End Using
    End Function

    ''' <summary>A new database, with the module's cn opened on it as the program opens it
    ''' (Leggi_Server() &amp; "DATABase=" &amp; Nome_Db).</summary>
    Private Shared Function ApriDitta() As String
        Dim db = "Ado" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Sql("master", "CREATE DATABASE [" & db & "]")
        Dim cn = DirectCast(Campo("ModuliUniversali", "cn"), ADODB.Connection)
        If cn.State = 1 Then cn.Close()
        cn.Open(CStr(Chiama("ApriDbSede", "Leggi_Server")) & "DATABase=" & db)
        Return db
    End Function

    <Fact>
    Public Sub EseguiSqlComm_runs_each_statement_on_the_company_database()
        Dim db = ApriDitta()
        Chiama("ModuliUniversali", "EseguiSqlComm", "CREATE TABLE Valute (Id int IDENTITY(1,1) PRIMARY KEY, Sigla nvarchar(3), Cambio float)")
        Chiama("ModuliUniversali", "EseguiSqlComm", "INSERT INTO Valute (Sigla, Cambio) VALUES ('USD', 1.1)")
        Chiama("ModuliUniversali", "EseguiSqlComm", "INSERT INTO Valute (Sigla, Cambio) VALUES ('CHF', 0.95)")

        Dim t = Sql(db, "SELECT Sigla, Cambio FROM Valute ORDER BY Id")
        Assert.Equal(2, t.Rows.Count)
        Assert.Equal("CHF", t.Rows(1)("Sigla"))
        Assert.Equal(0.95, CDbl(t.Rows(1)("Cambio")))
    End Sub

    <Fact>
    Public Sub A_missing_table_is_logged_by_EseguiSqlComm_and_fails_OpenRSet()
        Dim db = ApriDitta()
        Dim query = Path.Combine("C:", "Coge", "query.txt")
        If File.Exists(query) Then File.Delete(query)

        Chiama("ModuliUniversali", "EseguiSqlComm", "UPDATE Mancante SET x = 1")
        Dim rs = DirectCast(Campo("ModuliUniversali", "rrcd5"), ADODB.Recordset)
        Dim aperto = CBool(Chiama("ModuliUniversali", "OpenRSet", rs, "SELECT * FROM Mancante", Campo("ModuliUniversali", "cn"), True))

        Assert.Equal("UPDATE Mancante SET x = 1", File.ReadAllText(query).Trim())
        Assert.False(aperto)
        Assert.Equal(0, rs.State)
    End Sub

    <Fact>
    Public Sub ContatoreImpegnoF_adds_the_year_row_then_updates_it()
        Dim db = ApriDitta()
        Sql(db, "CREATE TABLE FornitoriImpegniContatore (Id int IDENTITY(1,1) PRIMARY KEY, Anno int, Contatore int)")
        Sql(db, "INSERT INTO FornitoriImpegniContatore (Anno, Contatore) VALUES (2023, 7)")

        Dim primo = Chiama("ErrorHandling", "ContatoreImpegnoF", #3/15/2024#)
        Dim secondo = Chiama("ErrorHandling", "ContatoreImpegnoF", #6/1/2024#)

        Assert.Equal(1, primo)
        Assert.Equal(2, secondo)
        Dim t = Sql(db, "SELECT Anno, Contatore FROM FornitoriImpegniContatore ORDER BY Anno")
        Assert.Equal(2, t.Rows.Count)
        Assert.Equal(7, CInt(t.Rows(0)("Contatore")))
        Assert.Equal(2, CInt(t.Rows(1)("Contatore")))
    End Sub

    <Fact>
    Public Sub AlterTable4Ets_deletes_as_it_moves_over_the_duplicate_rows()
        Dim db = ApriDitta()
        Sql(db, "CREATE TABLE AreaBilProgetti (Idprogetto int, IdAreaBil int)")
        Sql(db, "INSERT INTO AreaBilProgetti VALUES (1, 1), (1, 2), (1, 3), (2, 1), (3, 1), (3, 2), (3, 3)")

        Chiama("ModUpdateDb", "AlterTable4Ets")

        ' After each Delete the MoveNext lands on the row that followed the deleted one, which is
        ' compared in turn, so each project keeps only its lowest area; the project with one row
        ' is not read.
        Dim t = Sql(db, "SELECT Idprogetto, IdAreaBil FROM AreaBilProgetti ORDER BY Idprogetto, IdAreaBil")
        Dim resto = t.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "." & r(1)).ToArray()
        Assert.Equal({"1.1", "2.1", "3.1"}, resto)
    End Sub
End Class
