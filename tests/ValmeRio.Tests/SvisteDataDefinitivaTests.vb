Imports Xunit

''' <summary>
''' Slips in the checks of the closing dates: for a user without the right to post in a
''' closed fiscal year, DataDefinitivaProgetto set False for a date inside the project's closed year
''' and then overwrote it with True, so the locked period took new entries.
''' </summary>
Public Class SvisteDataDefinitivaTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Project 10000002 has no locked report date and its books close with the company's,
    ''' on 31/12/2023: for a user without AB_DataBilancio, 15/06/2023 is refused and 15/01/2024 is
    ''' taken (both were taken).</summary>
    <Fact>
    Public Sub UnaDataDellEsercizioChiusoERifiutata()
        Azienda.Campo("AbilitazioneUtente", "AB_DataBilancio") = False
        Dim esiti = {New Date(2023, 6, 15), New Date(2024, 1, 15)}.Select(Function(d) CBool(Azienda.Chiama("Funzioni_datadefinitiva", "DataDefinitivaProgetto", d, 10000002.0))).ToArray()
        Assert.Equal({False, True}, esiti)
    End Sub
End Class
