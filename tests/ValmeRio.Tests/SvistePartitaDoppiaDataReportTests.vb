Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the journal-entry forms (S_Partita_doppia_Avere/Dare, their counterpart
''' forms S_Partitadoppia_A/D and the ledger's S_Partita_doppia_aa/dd), each opened as its caller
''' opens it (TreatForms.LoadForm by name).
''' </summary>
Public Class SvistePartitaDoppiaDataReportTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A report date set apart from the entry date stays when the user comes back to its
    ''' box (entering the box wrote the entry date over it).</summary>
    <Theory>
    <InlineData("S_Partita_doppia_Avere")>
    <InlineData("S_Partita_doppia_Dare")>
    <InlineData("S_Partitadoppia_A")>
    <InlineData("S_Partitadoppia_D")>
    <InlineData("S_Partita_doppia_aa")>
    <InlineData("S_Partita_doppia_dd")>
    Public Sub LaDataDiReportScelta(maschera As String)
        Azienda.Campo("Variabili", "C_progetto_2") = 10000001
        Azienda.Campo("VariabiliComuni", "C_fornitore_2") = 0
        Azienda.Campo("VariabiliComuni", "C_SedeCompetenza") = 1
        Dim f = Apri(maschera)
        Dim report = New Date(2024, 3, 20).ToShortDateString()
        Controllo(f, "Data").Text = New Date(2024, 3, 15).ToShortDateString()
        Controllo(f, "Data_report").Text = report
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "Data_report"), "OnEnter", EventArgs.Empty))
        Assert.Equal(report, Controllo(f, "Data_report").Text)
    End Sub
End Class
