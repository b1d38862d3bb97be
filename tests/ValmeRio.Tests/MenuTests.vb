Imports Xunit

''' <summary>
''' The sub-menus of Avvio_1 open their forms on the stand-in's company: each button as the user
''' clicks it, then the form it names shows (rather than the company chooser that TreatForms shows
''' for a form the program doesn't hold).
''' </summary>
Public Class MenuTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000001.0
    End Sub

    ''' <summary>For each button and form given in pairs: the menu opened afresh, the button clicked, the form shown.</summary>
    Private Sub Apre(menu As String, ParamArray bottoniEMaschere() As String)
        For i = 0 To bottoniEMaschere.Length - 1 Step 2
            Azienda.ChiudiForm()
            ApriAzienda()
            Clic(Apri(menu), bottoniEMaschere(i))
            Assert.True(Azienda.Visibile(bottoniEMaschere(i + 1)), menu & "." & bottoniEMaschere(i) & " doesn't open " & bottoniEMaschere(i + 1))
        Next
    End Sub

    <Fact>
    Public Sub LaContabilitaApreChiusureEFattureElettroniche()
        Apre("Avvio_contabilita", "Button7", "ChiusurPerFineEs", "Button8", "ChiusuraCCG", "Button20", "ImportaFE", "Command67", "ChiusuraProgettiUltima",
             "Command63", "ChiusuraBilancio", "Command68", "ChiusuraProgettiiBilancio", "Command80", "I_DiffCambi", "Button10", "ChiusuraPatrimonialiArrotondamento")
    End Sub

    <Fact>
    Public Sub LeValuteApronoTabelleEApplicazioniDeiCambi()
        Apre("Avvio_Cambi", "ACommand1", "Cambi", "Button5", "CambiDiretti", "Command1", "CambiTabella", "Command26", "CambInfoEuro",
             "Command31", "CambiUic", "ACommand16", "CambiApplicaInforEuroStati", "Button3", "Cambi_ApplicaUICFree")
    End Sub

    <Fact>
    Public Sub LeVisualizzazioniApronoMovimentiESaldi()
        Apre("Avvio_contabilita_visualizzazioni", "Command14", "MovimentiFiltri_Pd", "Command29", "VisualizzaSaldiOneriNR", "Command11", "Movimenti_Ripartizione2", "Command26", "MovimentiFondi")
    End Sub

    <Fact>
    Public Sub BudgetEUtilitiesApronoLeLoroMaschere()
        Apre("avvio_budget", "Button2", "CambiReportApplica", "Command2", "Classificazione_coge")
        Apre("avvio_utilities", "Button1", "Backup_datiSql", "Command9", "PreparaFilesExcel")
    End Sub
End Class
