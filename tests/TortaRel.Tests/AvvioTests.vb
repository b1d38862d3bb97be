' The licence tests change ControlloLicenza in the shared CoGeDatiAzienda. Each one copies its
' rows with Licenze first and writes them back with Rimetti in a Finally, so the rows return even
' when an assert fails. The expired-demo test runs the real executable under mono and answers its
' windows through xdotool, so it watches window titles rather than forms. The login tests go
' through Accedi.
Imports Xunit

''' <summary>
''' The start chain: the licence/demo check of DataLicenza (the table lives in the one
''' CoGeDatiAzienda, whose rows each test puts back as it found them) and the login of About.
''' </summary>
<Collection("Programma")>
Public Class AvvioTests
    Private Shared ReadOnly Ditta As String = NuovaAzienda()

    Private Shared Function Licenze() As DataTable
        Return Sql("CoGeDatiAzienda", "SELECT datademo, ChiaveProgramma, ChiaveAccesso, NomeAzienda, NomeDati, NomeServer FROM ControlloLicenza ORDER BY Id")
    End Function

    Private Shared Sub Rimetti(righe As DataTable)
        Sql("CoGeDatiAzienda", "DELETE FROM ControlloLicenza")
        For Each r As DataRow In righe.Rows
            Sql("CoGeDatiAzienda", "INSERT INTO ControlloLicenza (datademo, ChiaveProgramma, ChiaveAccesso, NomeAzienda, NomeDati, NomeServer) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", r.ItemArray)
        Next
    End Sub

    <Fact>
    Public Sub SuUnDatabaseNuovoParteLaDemoDiVentiGiorni()
        ' Called once before the copy, so the copy holds the rows a normal start leaves.
        ModaliChiuse(Sub() DataLicenza.LeggiDataLicenza())
        Dim prima = Licenze()
        Try
            Sql("CoGeDatiAzienda", "DELETE FROM ControlloLicenza")
            ' On an empty table the call returns False, shows no message and writes one row whose
            ' demo ends 20 days from today, with no access key.
            Dim messaggi = ModaliChiuse(Sub() Assert.False(DataLicenza.LeggiDataLicenza()))
            Assert.Empty(messaggi)
            Dim dopo = Licenze()
            Assert.Equal(1, dopo.Rows.Count)
            Assert.Equal(Today.AddDays(20), CDate(dopo.Rows(0)("datademo")))
            Assert.True(IsDBNull(dopo.Rows(0)("ChiaveAccesso")))
            ' A second start keeps the date the first one set.
            ModaliChiuse(Sub() DataLicenza.LeggiDataLicenza())
            Assert.Equal(Today.AddDays(20), CDate(Licenze().Rows(0)("datademo")))
        Finally
            Rimetti(prima)
        End Try
    End Sub

    <Fact>
    Public Sub ADemoScadutaIlProgrammaSiFerma()
        ModaliChiuse(Sub() DataLicenza.LeggiDataLicenza())
        Dim prima = Licenze()
        Dim p As Process = Nothing
        Try
            Sql("CoGeDatiAzienda", "UPDATE ControlloLicenza SET datademo = @p0", Today.AddDays(-1))
            ' The program opens this class's company: its computer's terminal row points at it.
            Dim pc = Environment.MachineName.Split("."c)(0).ToUpperInvariant()
            ' The terminal name is the machine name up to its first dot, upper-cased and cut to 15
            ' characters: 'build-host.local' gives 'BUILD-HOST'.
            If pc.Length > 15 Then pc = pc.Substring(0, 15)
            ' The old row is deleted first so one terminal row exists, its ultimo set to this
            ' class's link_programma id, found by dbname.
            Sql("CoGeDatiAzienda", "DELETE FROM link_programmaTerminale WHERE Nometerminale = @p0; INSERT INTO link_programmaTerminale (Nometerminale, ultimo) SELECT @p0, id FROM link_programma WHERE dbname = @p1", pc, Ditta)
            p = Programma()
            ' Every message the program shows is answered with Enter; after the expiry one it ends,
            ' before the company chooser or the login.
            Dim oltre = False
            ' The loop stops when the program exits or after 90 seconds; once either later window
            ' has shown, oltre stays True.
            Dim fine = Now.AddSeconds(90)
            Do While Not p.HasExited AndAlso Now < fine
                For Each w In Finestre("TortaRel")
                    Premi(w, "Return")
                Next
                oltre = oltre OrElse Finestre("Company Management").Length > 0 OrElse Finestre("Login").Length > 0
                p.WaitForExit(500)
            Loop
            Assert.False(oltre)
            Assert.True(p.HasExited, "the program went on with an expired demo")
            Assert.Equal(Today.AddDays(-1), CDate(Licenze().Rows(0)("datademo")))
        Finally
            ' A program still running after the time limit is killed so its windows do not reach
            ' later tests.
            If p IsNot Nothing AndAlso Not p.HasExited Then p.Kill()
            Rimetti(prima)
        End Try
    End Sub

    ''' <summary>
    ''' Only 'mario' with password 'segreta' remains, holding A_Inserisci and A_Iva alone; the
    ''' messages come back ByRef because the form is the result.
    ''' </summary>
    Private Shared Function Accedi(utente As String, password As String, ByRef messaggi As List(Of String)) As About
        Sql(Ditta, "DELETE FROM AbilitazioneAccessi")
        Sql(Ditta, "INSERT INTO AbilitazioneAccessi (NomeUtente, PaswUtente, Administrator, A_Inserisci, A_Cancella, A_Iva, A_Bilancio, A_DataBilancio, A_Personale, A_ArchivioStoria, A_PFinanza, A_Synchro, A_EmettiPagamenti, A_Progetta, Disabilita) VALUES ('mario', 'segreta', 0, 1, 0, 1, 0, 0, 0, 0, 0, 0, 0, 0, 0)")
        Dim f As New About
        messaggi = ModaliChiuse(Sub()
                                    f.Show()
                                    f.TxtUserName.Text = utente
                                    Tasto(f.TxtUserName, ChrW(13))
                                    f.TxtPassword.Text = password
                                    Tasto(f.TxtPassword, ChrW(13))
                                End Sub)
        Return f
    End Function

    <Fact>
    Public Sub ConLaPasswordGiustaEntraConISuoiPermessi()
        Dim messaggi As List(Of String) = Nothing
        ' Name and password differ in case from the stored row, and the test expects the login to
        ' accept them.
        Dim f = Accedi("Mario", "Segreta", messaggi)
        Assert.Empty(messaggi)
        ' A disposed About is how a successful login shows here.
        Assert.True(f.IsDisposed)
        Assert.True(AbilitazioneUtente.AB_Iva)
        Assert.True(AbilitazioneUtente.AB_Inserisci)
        Assert.False(AbilitazioneUtente.Amministratore)
        Assert.False(AbilitazioneUtente.AB_Cancella)
        ChiudiForm()
    End Sub

    <Fact>
    Public Sub ConLaPasswordSbagliataResta()
        Dim messaggi As List(Of String) = Nothing
        Dim f = Accedi("mario", "sbagliata", messaggi)
        Assert.Equal({"Password errata, Riprova!!!"}, messaggi)
        Assert.False(f.IsDisposed)
        Assert.Equal("", f.TxtPassword.Text)
        ' AbilitazioneUtente is module state that another test's login may have set; a rejected
        ' password is expected to leave AB_Iva False.
        Assert.False(AbilitazioneUtente.AB_Iva)
        ChiudiForm()
    End Sub
End Class
