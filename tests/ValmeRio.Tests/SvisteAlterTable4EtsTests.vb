Imports Xunit

''' <summary>
''' A slip in 007's copy of the start-up updates: the trimming of duplicate project
''' areas that the import (Avvio_importa) runs through AlterTable4Ets.
''' </summary>
Public Class SvisteAlterTable4EtsTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>ImportaInHq1.AlterTable4Ets on projects with three, one and two area rows keeps
    ''' each project's lowest area only, so the balance reports that join AreaBilProgetti count each
    ''' project once, and the step ends without an error (the loop no longer reads past the last
    ''' row, which left the columns' ALTERs raising out of the step).</summary>
    <Fact>
    Public Sub OgniProgettoTieneUnaSolaArea()
        Azienda.Sql(Ditta.Db, "delete from AreaBilProgetti")
        Azienda.Sql(Ditta.Db, "insert into AreaBilProgetti (Idprogetto, IdAreaBil) values (501, 1), (501, 2), (501, 3), (502, 1), (503, 1), (503, 2)")
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ImportaInHq1", "AlterTable4Ets"))
        Dim r = Azienda.Sql(Ditta.Db, "select Idprogetto, IdAreaBil from AreaBilProgetti order by Idprogetto, IdAreaBil")
        Assert.Equal({"501.1", "502.1", "503.1"}, r.Rows.Cast(Of DataRow).Select(Function(x) x(0) & "." & x(1)))
    End Sub
End Class
