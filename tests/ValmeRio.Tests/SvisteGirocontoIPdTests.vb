Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the journal-entry form I_PD: the account diversion's euro box (tab 9)
''' converted a currency amount that is no number when it got the focus, and the report date of a
''' simple payment was set back to the movement date each time its box was entered.
''' </summary>
Public Class SvisteGirocontoIPdTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Account diversion with a slip in the currency amount ("10o" for 100), the euro not
    ''' typed by hand: entering the euro box leaves it as it is (the guard read the box, not its
    ''' text, and the conversion of the text stopped the handler).</summary>
    <Fact>
    Public Sub LEuroDelGirocontoConImportoInValutaNonNumericoNonSiFerma()
        Dim f = Azienda.Maschera("I_PD")
        f.Controls.Find("IGCddate", True)(0).Text = "15/01/2024"
        f.Controls.Find("GCDC_Valuta", True)(0).Text = "Euro"
        f.Controls.Find("GCV_Valuta", True)(0).Text = "10o"
        CType(f.Controls.Find("GCCheck3", True)(0), CheckBox).CheckState = CheckState.Unchecked
        Dim euro = f.Controls.Find("GCV_Euro", True)(0)
        euro.Text = "100,00"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(euro, "OnEnter", EventArgs.Empty))
        Assert.Equal("100,00", euro.Text)
    End Sub

    ''' <summary>Payment - Simple to Simple with movement date 15/01/2024 and report date
    ''' 20/01/2024 typed: entering the report date box again keeps 20/01/2024 (it was overwritten
    ''' with the movement date on every entry).</summary>
    <Fact>
    Public Sub LaDataReportDelPagamentoSempliceRestaAlRientro()
        Dim f = Azienda.Maschera("I_PD")
        Controllo(f, "SAData").Text = "15/01/2024"
        Dim report = Controllo(f, "SAData_report")
        report.Text = "20/01/2024"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(report, "OnEnter", EventArgs.Empty))
        Assert.Equal("20/01/2024", report.Text)
    End Sub
End Class
