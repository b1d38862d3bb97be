Imports Xunit

Partial Public Class ModuliUniversaliTests
    ''' <summary>Delete drops the current row's pending edit, as ADO does: a loop that edits each row (as a
    ''' field passed ByRef as a Double gives its value back), deletes it and moves on ends with the table
    ''' empty, as ChiusuraPatrimonialiSedeAuto's loop over its work table.</summary>
    <Fact>
    Public Sub Delete_drops_the_pending_edit_of_the_row_it_deletes()
        Dim db = ApriDitta()
        Sql(db, "CREATE TABLE SaldiSede (Id int IDENTITY(1,1) PRIMARY KEY, IdConto int)")
        Sql(db, "INSERT INTO SaldiSede (IdConto) VALUES (100), (110)")
        Dim rs As New ADODB.Recordset
        Assert.True(CBool(Chiama("ModuliUniversali", "OpenRSet", rs, "select * from SaldiSede", Campo("ModuliUniversali", "cn"), True)))

        While Not rs.EOF
            rs.Fields("IdConto").Value = CDbl(rs.Fields("IdConto").Value)
            rs.Delete()
            rs.MoveNext()
        End While

        rs.Close()
        Assert.Equal(0, Sql(db, "SELECT * FROM SaldiSede").Rows.Count)
    End Sub
End Class
