Imports System.Windows.Forms
Imports Xunit

''' <summary>The VAT settlement form (I_IvaPreparaStampe) on a company whose journal counter row the
''' first posting made, as every posting numbers itself (AggiornaProgressivoPrimaNota): the row has
''' no settlement period until one is chosen for the registers.</summary>
Public Class LiquidazioneTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    ''' <summary>Entering the period box suggests the month after the last final one (the new row's
    ''' 31 December two years back), as a monthly settlement.</summary>
    <Fact>
    Public Sub IlMesePropostoEQuelloDopoLUltimoDefinitivo()
        Azienda.Sql(Ditta.Db, "DELETE FROM contatorepd")
        Azienda.Chiama("ErrorHandling", "AggiornaProgressivoPrimaNota", 0.0)
        Dim f = Azienda.Maschera("I_IvaPreparaStampe")
        Azienda.ModaliChiuse(Sub() f.Show())
        Azienda.Evento(Azienda.Controllo(Of TextBox)(f, "Mese"), "OnEnter", EventArgs.Empty)
        Assert.Equal("1", Azienda.Controllo(Of TextBox)(f, "Mese").Text)
        Assert.Equal(CStr(Today.Year - 1), Azienda.Controllo(Of TextBox)(f, "Anno").Text)
    End Sub
End Class
