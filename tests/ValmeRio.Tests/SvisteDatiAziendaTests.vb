Imports Xunit

''' <summary>
''' Slips in the company data (FrmDatiAzienda): a save refused for a missing town
''' closed the form all the same.
''' </summary>
Public Class SvisteDatiAziendaTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Payments menu > company data (FrmDatiAzienda, Avvio_Scadenziario Button5): saved
    ''' (CmdCancel) with a name and no town, the message comes and the form stays open with the
    ''' name typed (it closed after the message, and what was typed was lost).</summary>
    <Fact>
    Public Sub SenzaCittaIlSalvataggioLasciaApertaLaMaschera()
        Clic(Apri("Avvio_Scadenziario"), "Button5")
        Dim f = Azienda.Maschera("FrmDatiAzienda")
        Controllo(f, "NomeSocietà").Text = "Azienda Nuova"
        Controllo(f, "DataCombo1").Text = ""
        Assert.NotEmpty(Clic(f, "CmdCancel"))
        Assert.True(Azienda.Visibile("FrmDatiAzienda"))
        Assert.Equal("Azienda Nuova", Controllo(f, "NomeSocietà").Text)
        Clic(f, "Command4")
    End Sub
End Class
