Imports System.IO
Imports Xunit

Partial Public Class RegistraAziendeNeiDnsTests
    ''' <summary>
    ''' Registering a company ends with CollegaTabelleLinked.RefreshLinks: every linked table of the
    ''' print database C:\Coge\Files\npw_locale_sql.mdb (the file that run.sh lays out) then points at
    ''' the company's database through the DSN Npw_server, and the progress window is closed.
    ''' </summary>
    <Fact>
    Public Sub RegistrareUnAziendaRicollegaLeTabelleDelDatabaseDiStampa()
        Apri().Close()
        Dim db = Azienda("Delta")
        Dim f = Apri()
        f.Controls.Find("txtDatabase", True)(0).Text = db
        f.Controls.Find("Nome_Az", True)(0).Text = "Delta Srl"
        Evento(f, "cmdCancel_Click", "cmdCancel", EventArgs.Empty)
        CallByName(Forma.Assembly.GetType("SYVABEXAdjustDsn.ModuliUniversali").GetField("cn").GetValue(Nothing), "Close", CallType.Method)
        Dim tabelle = File.ReadAllLines("C:/coge/Files/npw_locale_sql.mdb").Where(Function(r) Not r.StartsWith("#")).ToList()
        Assert.NotEmpty(tabelle)
        Assert.All(tabelle, Sub(r) Assert.Contains("DSN=Npw_server", r))
        Assert.All(tabelle, Sub(r) Assert.Contains("DATABASE=" & db & ";", r))
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(m) m.Name = "FormRefreshLinks" AndAlso m.Visible)
    End Sub
End Class
