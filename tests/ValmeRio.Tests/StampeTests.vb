Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' A report of the print menu as the user prints it from the main menu: Stampe, F 24, the period in
''' Scegli_date, OK. The print builds its view, relinks the print database
''' C:\Coge\Files\npw_locale_sql.mdb (which run.sh lays out) to the company and opens the report in
''' Access, with no message box naming the database's path.
''' </summary>
Public Class StampeTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    <Fact>
    Public Sub LaStampaF24RicollegaIlDatabaseDiStampaEApreIlReport()
        File.Delete("C:/coge/Reports/F24.txt")
        Clic(Apri("Avvio_1"), "Command5")
        Clic(Azienda.Maschera("Avvio_stampe"), "Command58")
        Dim periodo = Azienda.Maschera("Scegli_date")
        Controllo(periodo, "Datainizio").Text = "01/01/2024"
        Controllo(periodo, "Datafine").Text = "31/12/2024"
        Dim messaggi = Clic(periodo, "Command1")
        Assert.DoesNotContain(messaggi, Function(m) m.Contains("npw_locale_sql.mdb"))
        Assert.Contains("Database: C:\Coge\Files\npw_locale_sql.mdb", File.ReadAllText("C:/coge/Reports/F24.txt"))
        Dim link = File.ReadAllLines("C:/coge/Files/npw_locale_sql.mdb").Single(Function(r) r.StartsWith("dbo_EstrazioneF24" & vbTab))
        Assert.Contains("DATABASE=" & Ditta.Db & ";", link)
        Assert.False(Azienda.Visibile("FormRefreshLinks"))
    End Sub
End Class
