Imports Xunit

Partial Public Class ModuliUniversaliTests
    ''' <summary>A keyset recordset over GROUP BY is read-only, as ADO on SQL Server opens it: a field
    ''' given back its own value in another type (a ByRef copy-back, as PreparaFilesExcel's spending pass
    ''' makes) is no edit, another value raises, and MoveNext moves on.</summary>
    <Fact>
    Public Sub A_grouped_recordset_is_read_only_and_takes_back_its_own_values()
        Dim db = ApriDitta()
        Sql(db, "CREATE TABLE Mov (IdConto int, Euro decimal(18,2))")
        Sql(db, "INSERT INTO Mov VALUES (410, 100), (410, 200), (420, 5)")
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT IdConto, SUM(Euro) AS Euro FROM Mov GROUP BY IdConto ORDER BY IdConto", Campo("ModuliUniversali", "cn"), ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rs.Fields("IdConto").Value = "410"
        rs.Fields("Euro").Value = 300.0
        Assert.Throws(Of Runtime.InteropServices.COMException)(Sub() rs.Fields("IdConto").Value = 411)
        rs.MoveNext()

        Assert.Equal(420, CInt(rs.Fields("IdConto").Value))
        rs.Close()
    End Sub
End Class
