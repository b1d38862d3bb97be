Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the transfer forms TransferhqToHq (funds back to head office) and
''' Transferhq_IE (funds back from the field): amounts typed out of the expected order.
''' </summary>
Public Class SvisteTransferhqImportiVuotiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>TransferhqToHq: with the net amount typed and the gross one still empty, leaving the
    ''' bank charges gives the fallback rate 1 (the empty gross was divided and the form failed).</summary>
    <Fact>
    Public Sub LasciandoLeSpeseSenzaLordoIlCambioResta1()
        Dim f = Apri("TransferhqToHq")
        Controllo(f, "NetTransferred").Text = "100"
        Controllo(f, "grossbirr").Text = ""
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "Bankcharges"), "OnLeave", EventArgs.Empty))
        Assert.Equal(FormatNumber(1, 6), Controllo(f, "ExchangeRate").Text)
    End Sub

    ''' <summary>Transferhq_IE: entering the converted amount before the net one copies the empty net
    ''' amount and leaves the difference alone (the empty text was converted and the form failed).</summary>
    <Fact>
    Public Sub EntrandoNelConvertitoSenzaNettoNonSiFerma()
        Dim f = Apri("Transferhq_IE")
        Scegli(f, "DataCombo3", 1001)
        Controllo(f, "grossbirr").Text = "300"
        Controllo(f, "NetTransferred").Text = ""
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "CambiatiInforEuro"), "OnEnter", EventArgs.Empty))
        Assert.Equal("", Controllo(f, "CambiatiInforEuro").Text)
    End Sub
End Class
