Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The forms that ValmeRio's code opens and fills but that no file held, each from the
''' menu that opens it, with the module code that writes on it; the forms joined to a twin
''' (ElaboraForfaitProgetto, NoteDebitoProgettoInser); the rate conversion of CambiUtilizza, which
''' came back with them.
''' </summary>
Public Class FormeDeiChiamantiTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        Azienda.Campo("ApriDbSede", "NomeUserNpw") = ""
        Azienda.Campo("ApriDbSede", "NomePc") = Environment.MachineName.Split("."c)(0)
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ApriDbSede", "Apri_Sede", ditta.Id))
        Azienda.Campo("AbilitazioneUtente", "AB_Inserisci") = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    Private Shared Function Controllo(maschera As Form, nome As String) As Control
        Return maschera.Controls.Find(nome, True)(0)
    End Function

    ''' <summary>A click on a menu button, through its Click handler (some are hidden).</summary>
    Private Shared Function Clic(maschera As String, bottone As String) As List(Of String)
        Return Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(Azienda.Maschera(maschera), bottone), "OnClick", EventArgs.Empty))
    End Function

    Private Shared Sub Apri(menu As String)
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "avvio_1", True))
        If menu <> "Avvio_1" Then Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", menu, True))
    End Sub

    <Fact>
    Public Sub PianoFinanziarioSiApreDalMenuPrincipaleMostraIlProgressoDegliAggiornamentiEChiusoTornaAlMenu()
        Apri("Avvio_1")
        Clic("Avvio_1", "Command9")
        Assert.True(Azienda.Visibile("Avvio_Previsionali"))
        Assert.False(Azienda.Visibile("Avvio_1"))
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("UpdatePrevisionali", "UpdateCash", 0.0))
        Assert.Equal("Update Dec ", Controllo(Azienda.Maschera("Avvio_Previsionali"), "Label6").Text)
        Azienda.ModaliChiuse(Sub() Azienda.Maschera("Avvio_Previsionali").Close())
        Assert.True(Azienda.Visibile("Avvio_1"))
    End Sub

    <Fact>
    Public Sub CambioMedioPonderatoSiApreDalMenuValuteSoloACuiPuoInserire()
        Apri("Avvio_Cambi")
        Azienda.Campo("AbilitazioneUtente", "AB_Inserisci") = False
        Dim messaggi = Clic("Avvio_Cambi", "ACommand1")
        Assert.Equal({CStr(Azienda.Chiama("ModuleTraduzioni", "S_NonAutorizzato"))}, messaggi)
        Assert.False(Azienda.Visibile("Cambi"))
        Azienda.Campo("AbilitazioneUtente", "AB_Inserisci") = True
        Clic("Avvio_Cambi", "ACommand1")
        Assert.True(Azienda.Visibile("Cambi"))
        Assert.False(Azienda.Visibile("Avvio_Cambi"))
        Azienda.ModaliChiuse(Sub() Azienda.Maschera("Cambi").Close())
        Assert.True(Azienda.Visibile("Avvio_Cambi"))
    End Sub

    <Fact>
    Public Sub ForfaitDelProgettoENotaDiDebitoDelProgettoSiAprononelleMaschereGemelle()
        Apri("Avvio_NoteDebito")
        Clic("Avvio_NoteDebito", "Command3")
        Assert.True(Azienda.Visibile("ElaboraForfait"))
        Azienda.ModaliChiuse(Sub() Azienda.Maschera("ElaboraForfait").Close())
        Assert.True(Azienda.Visibile("Avvio_NoteDebito"))

        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0.0
        Dim messaggi = Clic("Avvio_NoteDebito", "Command8")
        Assert.Equal({CStr(Azienda.Chiama("ModuleTraduzioni", "S_SelProj"))}, messaggi)
        Assert.False(Azienda.Visibile("NoteDebitoProgetto"))
        ' With a project, NoteDebitoProgetto's own Load runs: on a company with no pending note
        ' it says so (S_NoRcd), where a name that is no form would have shown Avvio_Azienda.
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000001.0
        messaggi = Clic("Avvio_NoteDebito", "Command8")
        Assert.Equal(CStr(Azienda.Chiama("ModuleTraduzioni", "S_NoRcd")), messaggi(0))
        Assert.False(Azienda.Visibile("Avvio_Azienda"))
    End Sub

    <Fact>
    Public Sub RicercaErroriSiApreDallaContabilitaEIlSuoElencoSiTraduce()
        Apri("Avvio_contabilita")
        Clic("Avvio_contabilita", "Command9")
        Assert.True(Azienda.Visibile("Find_error"))
        Dim griglia = CType(Controllo(Azienda.Maschera("Find_error"), "DataGrid1"), DataGridView)
        For i = 0 To 8
            griglia.Columns.Add("c" & i, "c" & i)
        Next
        Azienda.Campo("ModuleTraduzioni", "Id_LinguaClient") = "EN"
        Azienda.Chiama("TraduciPFormsCondDG_14", "TraduciFormDataGrid_Find_error")
        Assert.Equal("Error", griglia.Columns(5).HeaderText)
        Assert.Equal("Project", griglia.Columns(4).HeaderText)
    End Sub

    ''' <summary>Cambio turns an amount into euro with the month's InforEuro rate; with
    ''' S_EsegueCinque set it goes through the UN rates of the currency and of the euro.</summary>
    <Fact>
    Public Sub CambioUsaInforEuroOppureITassiUnQuandoLoSiChiede()
        Azienda.Sql(Ditta.Db, "DELETE FROM CambiInfoEuro; DELETE FROM CambiUn")
        Azienda.Sql(Ditta.Db, "INSERT INTO CambiInfoEuro (IsoValuta, Inizio, Fine, Tasso) VALUES ('XOF', @p0, @p1, 650)", #3/1/2023#, #3/31/2023#)
        Azienda.Sql(Ditta.Db, "INSERT INTO CambiUn (IsoValuta, Inizio, Tasso) VALUES ('XOF', @p0, 600), ('EUR', @p0, 0.9)", #3/1/2023#)
        Try
            Assert.Equal(2D, CDec(Azienda.Chiama("CambiUtilizza", "Cambio", "XOF", 1300.0, #3/15/2023#)))
            Azienda.Campo("CambiUtilizza", "S_EsegueCinque") = True
            Assert.Equal(1.8D, CDec(Azienda.Chiama("CambiUtilizza", "Cambio", "XOF", 1200.0, #3/15/2023#)))
            Assert.Equal(1200D, CDec(Azienda.Chiama("CambiUtilizza", "Cambio", "euro", 1200.0, #3/15/2023#)))
        Finally
            Azienda.Campo("CambiUtilizza", "S_EsegueCinque") = False
        End Try
    End Sub
End Class
