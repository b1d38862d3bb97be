Imports Xunit

''' <summary>
''' Slips in the transfer forms sent between offices (TransfersInviaPR), on the
''' company of Contabilita.
''' </summary>
Public Class SvisteTransfersInviaPRTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A gross of 1000 typed and left while the net box is still empty: the net box stays
    ''' empty, so entering it still suggests the net, and the rate is 1 (the net box was filled with
    ''' 0,00, which stopped the suggestion).</summary>
    <Fact>
    Public Sub LasciandoIlLordoIlNettoVuotoRestaVuoto()
        Dim f = Apri("TransfersInviaPR")
        Controllo(f, "NetTransferred").Text = ""
        Controllo(f, "grossbirr").Text = "1000"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "grossbirr"), "OnLeave", EventArgs.Empty))
        Assert.Equal("", Controllo(f, "NetTransferred").Text)
        Assert.Equal(FormatNumber(1, 6), Controllo(f, "ExchangeRate").Text)
    End Sub
End Class
