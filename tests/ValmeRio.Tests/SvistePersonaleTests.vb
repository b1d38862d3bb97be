Imports Xunit

''' <summary>
''' Slips in the staff contracts (Personale), opened as its menu opens it.
''' </summary>
Public Class SvistePersonaleTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Allowance 40 and salary 1000 typed before the contract's dates: entering the net
    ''' amount shows 26 × 40 + 1000 (the empty dates raised, with no handler, out of the box's
    ''' Enter).</summary>
    <Fact>
    Public Sub IlNettoSiCalcolaAncheSenzaDate()
        Dim f = Apri("Personale")
        Controllo(f, "DataStart").Text = ""
        Controllo(f, "DataFine").Text = ""
        Controllo(f, "Diaria").Text = "40"
        Controllo(f, "salario").Text = "1000"
        Azienda.Evento(Controllo(f, "ImportoNetto"), "OnEnter", EventArgs.Empty)
        Assert.Equal("2.040,00", Controllo(f, "ImportoNetto").Text)
    End Sub
End Class
