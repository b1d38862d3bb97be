Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The payment schedules of Avvio_Scadenziario (main menu Command16) on a company made on the
''' stand-in, through the forms' own code.
''' </summary>
Public Class IntraScadenziarioTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
        Azienda.Campo("AbilitazioneUtente", "AB_EmettiPagamenti") = True
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "avvio_1", True))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    ''' <summary>The foreign payments (Avvio_Scadenziario's Button6, PagamentiEmissione4) open with
    ''' no message, showing the company's SIA code; the CBI code typed in its box (Enter) is kept in
    ''' the company's data.</summary>
    <Fact>
    Public Sub IPagamentiEsteriSiApronoColCodiceSiaEMemorizzanoIlCodiceCbi()
        Azienda.Sql(Ditta.Db, "DELETE FROM datiazienda")
        Azienda.Sql(Ditta.Db, "INSERT INTO datiazienda (Nome, CodiceSia) VALUES (@p0, 'A1B2C')", "Ditta Prova")
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(Azienda.Maschera("Avvio_1"), "Command16").PerformClick())
        Dim messaggi = Azienda.ModaliChiuse(
            Sub()
                Azienda.Evento(Azienda.Controllo(Of Button)(Azienda.Maschera("Avvio_Scadenziario"), "Button6"), "OnClick", EventArgs.Empty)
                ' The codes are read in Shown, which comes after the click.
                For i = 1 To 50
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                Next
            End Sub)
        Dim f = Azienda.Maschera("PagamentiEmissione4")
        Assert.Empty(messaggi)
        Assert.Equal("A1B2C", Azienda.Controllo(Of TextBox)(f, "C_SIA").Text)
        Dim cbi = Azienda.Controllo(Of TextBox)(f, "C_CBI")
        cbi.Text = "CBI0001"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(cbi, "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Assert.Equal("CBI0001", CStr(Azienda.Sql(Ditta.Db, "SELECT IdentificativoCBI FROM datiazienda").Rows(0)(0)))
    End Sub
End Class
