Imports System.Windows.Forms
Imports Xunit

' Payroll, payments, schedules and assets: the forms of the "paghe" area, opened the program's way.
Public Class PagheTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    <Fact>
    Public Sub ScadenziarioApreLaRegistrazioneDeiPagamenti()
        Dim menu = Apri("Avvio_Scadenziario")
        Clic(menu, "Command10")
        Assert.True(Azienda.Visibile("ScadenziariRegistrazionePagamenti"))
        Assert.False(menu.Visible)
    End Sub

    <Fact>
    Public Sub EmissionePagamentiSoloConIlPermesso()
        Dim menu = Apri("Avvio_Scadenziario")
        Azienda.Campo("AbilitazioneUtente", "AB_EmettiPagamenti") = False
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_NonAutorizzato")), Clic(menu, "Command4"))
        Assert.False(Azienda.Visibile("PagamentiEmissione"))
        Azienda.Campo("AbilitazioneUtente", "AB_EmettiPagamenti") = True
        Clic(menu, "Command4")
        Assert.True(Azienda.Visibile("PagamentiEmissione"))
    End Sub

    <Fact>
    Public Sub CespiteDataTransazioneDopoLaChiusura()
        Dim f = Apri("CespitiInserimento")
        Dim data = CType(Controllo(f, "DataTransazione"), TextBox)
        data.Text = "15032024"
        Azienda.Evento(data, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Assert.Equal("15/03/2024", data.Text)
        data.Text = "15032023"
        Azienda.Evento(data, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Assert.Equal("", data.Text)
    End Sub
    <Fact>
    Public Sub BustaLocaleCorrezioneDataSenzaDipendente()
        Azienda.Campo("VariabiliComuni", "Id_Busta") = 1
        Dim f = Apri("GestioneBustePagaLocoCorrezione_14")
        Dim data = CType(Controllo(f, "databusta"), TextBox)
        data.Text = "15032024"
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Evento(data, "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_NonCompleto")), messaggi)
        Assert.True(f.Visible)
        Assert.Equal("15032024", data.Text)
    End Sub
End Class
