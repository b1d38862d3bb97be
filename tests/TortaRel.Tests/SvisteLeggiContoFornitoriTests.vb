Imports Xunit

''' <summary>
''' Slips in the shared readers of 002 (funzioni_leggi_conto_fornitori), through the module's own
''' code on a company opened as the splash opens it: a state's description (F_DescStato).
''' </summary>
<Collection("Programma")>
Public Class SvisteLeggiContoFornitoriTests
    Private Shared ReadOnly Ditta As String = NuovaAzienda()

    ''' <summary>F_DescStato: a state's id gives back its description.</summary>
    <Fact>
    Public Sub LaDescrizioneDiUnoStatoVieneLetta()
        Dim id = CInt(Sql(Ditta, "INSERT INTO stati (DescStato) VALUES ('Kenya'); SELECT @@IDENTITY").Rows(0)(0))
        Assert.Equal("Kenya", funzioni_leggi_conto_fornitori.F_DescStato(id))
    End Sub
End Class
