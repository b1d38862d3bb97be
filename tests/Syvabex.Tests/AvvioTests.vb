' Drives the program's start-up forms through WinForms as a user would, on one company that the
' Azienda fixture builds once for the whole class. Each test opens the company with Apri, then
' shows forms and presses buttons inside ModaliChiuse, which answers any message box and collects
' its text. Each test then checks which forms are visible. Dispose closes every form after each
' test, so no test inherits another's windows.
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Syvabex as a user starts it on a company made on the stand-in: 002's splash Avvio (licence/demo
''' check in force), the company chooser, then 005's own main menu Avvio_1, whose buttons open 005's
''' menus when the user holds the right.
''' </summary>
Public Class AvvioTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    <Fact>
    Public Sub DallaSplashAlMenuPrincipaleDiSyvabex()
        Azienda.Sql(Ditta.Db, "DELETE FROM AbilitazioneAccessi")
        Ditta.Apri()
        ' The collected message texts become the assertion's message, so a failure shows what the
        ' splash said.
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Maschera("Avvio").Show())
        Assert.True(Azienda.Visibile("Avvio_Azienda"), String.Join("|", messaggi))
        Dim scelta = Azienda.Maschera("Avvio_Azienda")
        Dim combo = Azienda.Controllo(Of ComboBox)(scelta, "DataAzienda")
        combo.SelectedValue = Ditta.Id
        ' Setting SelectedValue in code doesn't raise SelectionChangeCommitted, so its handler is
        ' reached through OnSelectionChangeCommitted directly.
        Azienda.Evento(combo, "OnSelectionChangeCommitted", EventArgs.Empty)
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(scelta, "CmdClose").PerformClick())
        Assert.Equal(Ditta.Db, CStr(Azienda.Campo("ApriDbSede", "Nome_Db")))
        Assert.True(Azienda.Visibile("Avvio_1"))
        ' 005's menu: its VAT button stands there.
        Assert.True(Azienda.Controllo(Of Button)(Azienda.Maschera("Avvio_1"), "Command14").Visible)
    End Sub

    <Fact>
    Public Sub IPulsantiDiAvvio_1ApronoIMenuIvaESynchroEIlRitornoRiportaAlMenu()
        Ditta.Apri()
        ' The rights are set in the module's fields before avvio_1 loads, so its buttons read them
        ' when pressed.
        Azienda.Campo("AbilitazioneUtente", "AB_Iva") = True
        Azienda.Campo("AbilitazioneUtente", "AB_Synchro") = True
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "avvio_1", True))
        Dim menu = Azienda.Maschera("Avvio_1")
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(menu, "Command14").PerformClick())
        Assert.True(Azienda.Visibile("Avvio_Iva"))
        ' The menu hides while Avvio_Iva shows, and must come back once that form closes.
        Assert.False(menu.Visible)
        Azienda.ModaliChiuse(Sub() Azienda.Maschera("Avvio_Iva").Close())
        Assert.True(Azienda.Visibile("Avvio_1"))
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(menu, "Button1").PerformClick())
        Assert.True(Azienda.Visibile("Avvio_Synchro"))
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(Azienda.Maschera("Avvio_Synchro"), "Command6").PerformClick())
        Assert.True(Azienda.Visibile("Avvio_esporta"))
    End Sub

    <Fact>
    Public Sub SenzaIlPermessoIvaIlMenuIvaNonSiApre()
        Ditta.Apri()
        Azienda.Campo("AbilitazioneUtente", "AB_Iva") = False
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "avvio_1", True))
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(Azienda.Maschera("Avvio_1"), "Command14").PerformClick())
        ' Exactly one message box is expected. Its text comes from the program's own translation
        ' function, so the check holds whatever the language.
        Assert.Equal({CStr(Azienda.Chiama("ModuleTraduzioni", "S_NonAutorizzato"))}, messaggi)
        Assert.False(Azienda.Visibile("Avvio_Iva"))
        Assert.True(Azienda.Visibile("Avvio_1"))
    End Sub
End Class
