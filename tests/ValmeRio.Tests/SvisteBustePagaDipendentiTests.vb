Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' A slip in the payslip form (Gestionebustepagadipendenti_14): its INPS base box threw
''' when entered before the gross pay. The yearly plan's slips are tested in
''' BudgetTests.
''' </summary>
Public Class SvisteBustePagaDipendentiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Gestionebustepagadipendenti_14.eventi: entering the empty INPS base box before the
    ''' gross pay is typed leaves it empty (the conversion of the empty gross pay threw out of the
    ''' handler).</summary>
    <Fact>
    Public Sub LaBaseInpsVuotaSenzaLordoNonFermaLaBusta()
        Dim f = Azienda.Maschera("Gestionebustepagadipendenti_14")
        Controllo(f, "Emolumentolordo").Text = ""
        Controllo(f, "ImponibileInps").Text = ""
        Azienda.Evento(Controllo(f, "ImponibileInps"), "OnEnter", EventArgs.Empty)
        Assert.Equal("", Controllo(f, "ImponibileInps").Text)
    End Sub
End Class
