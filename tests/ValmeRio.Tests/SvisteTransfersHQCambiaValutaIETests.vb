Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the currency change from head office to a project
''' (TransfersHQCambiaValutaIE), on the company of Contabilita: Roma's bank gives euro, Nairobi's
''' bank takes shillings.
''' </summary>
Public Class SvisteTransfersHQCambiaValutaIETests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If CInt(Azienda.Sql(ditta.Db, "select count(*) from valuteloco where id = 1002").Rows(0)(0)) = 0 Then
            Azienda.Sql(ditta.Db, "insert into valuteloco (id, idsede) values (1002, 2)")
        End If
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0
    End Sub

    ''' <summary>A change of 100 euro into 13000 shillings with the charges left empty, the case the
    ''' form treats as no charges, posts Nairobi's side too (the empty charges failed a conversion
    ''' and the incoming entries were never written, with no message).</summary>
    <Fact>
    Public Sub UnCambioSenzaSpeseEntraNelProgetto()
        Dim f = Apri("TransfersHQCambiaValutaIE")
        TrasferimentiTraSediTests.Compila(f, "Iddate=20/03/2024", "DcProgetto=10000001", "DcProgetto1=10000002", "DcProgetto1!", "DCBanca1=100", "DcBanca2=110", "DataCombo1=1001", "DataCombo2=1002", "Descrizione=Cambio", "AmountInCurrency=100", "NetTransferred=100", "grossbirr=13000", "received=13000", "Bankcharges=", "CambiatiInforEuro=100", "DiffCambioCambiati=0", "ExchangeRate=1", "ExchangeRate_C=130")
        Dim n = TrasferimentiTraSediTests.Numeri(Clic(f, "Command1"))
        Assert.Equal(2, n.Count)
        Assert.Equal("110:100-0 200:0-100", Movimenti(n(1)))
    End Sub

    ''' <summary>Leaving the charges with the euro amount typed as 0,0 gives the rate 1 (the
    ''' division by zero overflowed the rate and the handler crashed).</summary>
    <Fact>
    Public Sub LeSpeseConGliEuroAZeroNonFermanoLaMaschera()
        Dim f = Apri("TransfersHQCambiaValutaIE")
        TrasferimentiTraSediTests.Compila(f, "grossbirr=13000", "CambiatiInforEuro=0,0", "Bankcharges=0", "Bankcharges!")
        Assert.Equal(FormatNumber(1, 6), Controllo(f, "ExchangeRate_C").Text)
    End Sub
End Class
