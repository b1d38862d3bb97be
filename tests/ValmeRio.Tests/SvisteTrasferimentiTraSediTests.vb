Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the transfers between offices: the ID that a saved transfer takes in
''' Transfershq (office * 10000000 + autonumber), on the company of Contabilita.
''' </summary>
Public Class SvisteTrasferimentiTraSediTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If CInt(Azienda.Sql(ditta.Db, "select count(*) from valuteloco where id = 1002").Rows(0)(0)) = 0 Then
            Azienda.Sql(ditta.Db, "insert into valuteloco (id, idsede) values (1002, 2)")
        End If
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0
    End Sub

    ''' <summary>While Nairobi's session has just saved a transfer that has no ID yet, Roma saves a
    ''' currency change; Nairobi's transfer keeps Nairobi's prefix (it took Roma's, 1 * 10000000 +
    ''' its autonumber).</summary>
    <Fact>
    Public Sub IlTrasferimentoDiUnAltraSedeNonPrendeIlPrefissoDiQuesta()
        Azienda.Sql(Ditta.Db, "insert into Transfershq (IdSede1, Valuta) values (2, 1001)")
        Try
            Dim f = Apri("TransfersHQCambiaValutaIE")
            TrasferimentiTraSediTests.Compila(f, TrasferimentiTraSediTests.Cambio)
            Assert.Equal(2, TrasferimentiTraSediTests.Numeri(Clic(f, "Command1")).Count)
            Dim riga = Azienda.Sql(Ditta.Db, "select ID, IdAutoNumber from Transfershq where IdSede1 = 2").Rows(0)
            Assert.Equal(20000000 + CInt(riga("IdAutoNumber")), CInt(riga("ID")))
        Finally
            Azienda.Sql(Ditta.Db, "delete from Transfershq where IdSede1 = 2")
        End Try
    End Sub
End Class
