Imports System.IO
Imports Xunit

''' <summary>
''' The company chooser Avvio_Azienda: confirming a company relinks the print database
''' C:\Coge\Files\npw_locale_sql.mdb (which run.sh lays out) to it, with no message box.
''' </summary>
<Collection("Programma")>
Public Class SceltaAziendaTests
    <Fact>
    Public Sub ConfermareLAziendaRicollegaIlDatabaseDiStampa()
        Dim ditta = NuovaAzienda()
        Dim f As New Avvio_Azienda
        Dim messaggi = ModaliChiuse(Sub()
                                        f.Show()
                                        f.DataAzienda.SelectedValue = CInt(ApriDbSede.Id_Azienda)
                                        Evento(f.DataAzienda, "OnSelectionChangeCommitted", EventArgs.Empty)
                                        f.CmdClose.PerformClick()
                                    End Sub)
        ChiudiForm()
        Assert.Empty(messaggi)
        Assert.All(File.ReadAllLines("C:/coge/Files/npw_locale_sql.mdb").Where(Function(r) Not r.StartsWith("#")),
                   Sub(r) Assert.Contains("DATABASE=" & ditta & ";", r))
    End Sub
End Class
