Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The corrections of the currency transfers, reached as the ledgers reach them (Correggi_Contabilità
''' on a transaction number and office), on the company of the closing and transfer forms.
''' </summary>
Public Class TrasferimentiValuteTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    <Fact>
    Public Sub LaCorrezioneDiUnAcquistoDiValutaSalvaSenzaMessaggiDiErrore()
        ' Euro from Roma's bank buy shillings on Nairobi's bank.
        Dim acquisto = Apri("TransfersAcquistoValuta")
        Controllo(acquisto, "Iddate").Text = "21/03/2024"
        Scegli(acquisto, "DcProgetto", 10000001)
        Scegli(acquisto, "DCBanca1", 100)
        Scegli(acquisto, "DcBanca2", 110)
        Scegli(acquisto, "DataCombo2", 1002)
        For Each campo In {New String() {"grossbirr", "26000"}, New String() {"AmountInEuro", "200"}, New String() {"NettoCambiato", "200"}}
            Controllo(acquisto, campo(0)).Text = campo(1)
        Next
        Clic(acquisto, "Command1")
        Azienda.ChiudiForm()
        Dim numero = Ultima()
        Azienda.Campo("VariabiliComuni", "N_transizione") = numero
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ChiamaCorrezioneContabilità", "Correggi_Contabilità"))
        Dim f = Azienda.Maschera("TransfersAcquistoValutaCorr")
        For Each campo In {"AmountInEuro", "NettoCambiato"}
            Controllo(f, campo).Text = "180"
        Next
        Azienda.Evento(Controllo(f, "DcBanca2"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        ' The euro half is written again, then the currency half: no box stops the user between them.
        Dim messaggi = Clic(f, "Command1")
        Assert.Empty(messaggi)
        Assert.Equal("100:0-180 210:180-0", Movimenti(numero - 1))
        Assert.Equal("110:180-0 200:0-180", Movimenti(numero))
    End Sub
End Class
