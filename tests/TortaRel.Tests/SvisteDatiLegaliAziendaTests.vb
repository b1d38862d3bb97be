Imports Xunit

''' <summary>
''' A slip in 002's company data (FrmDatiAzienda), through the form's own code on a
''' company with the tables of 007's schema builder.
''' </summary>
<Collection("Programma")>
Public Class SvisteDatiLegaliAziendaTests
    Private Shared ReadOnly Ditta As String = NuovaAzienda("AziendaCompleta.sql")

    ''' <summary>FrmDatiAzienda: the legal data typed (governing body, legal representative, capital,
    ''' register, REA number, country) and saved (CmdCancel) show again when the form opens next,
    ''' and a second save is written.</summary>
    <Fact>
    Public Sub IDatiLegaliDellAziendaRestanoEUnNuovoSalvataggioScrive()
        Dim valori = {"Consiglio", "Mario Rossi", "RSSMRA80A01H501U", "1000,00", "Sezione A", "RM-123", "IT"}
        Dim f As New FrmDatiAzienda
        Dim caselle = Function() {f.OrganoGoverno, f.RappresentanteLegale, f.CFRappresentanteLegale, f.CapitaleSociale, f.SezioneRU, f.NumeroREA, f.IdPaese}
        Dim messaggi = ModaliChiuse(Sub()
                                        f.Show()
                                        f.Nomesocietà.Text = "Azienda"
                                        f.DataCombo1.Text = "Roma"
                                        For i = 0 To valori.Length - 1
                                            caselle()(i).Text = valori(i)
                                        Next
                                        f.CmdCancel.PerformClick()
                                        f = New FrmDatiAzienda
                                        f.Show()
                                    End Sub)
        Dim letti = caselle().Select(Function(c) c.Text).ToArray()
        messaggi.AddRange(ModaliChiuse(Sub()
                                           f.Nomesocietà.Text = "Azienda Srl"
                                           f.CmdCancel.PerformClick()
                                       End Sub))
        ChiudiForm()
        Assert.Empty(messaggi)
        Assert.Equal(valori, letti)
        Assert.Equal("Azienda Srl", Sql(Ditta, "SELECT Nome FROM DatiAzienda").Rows(0)(0))
    End Sub
End Class
