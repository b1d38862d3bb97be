Imports Xunit

Public Class SvisteAggiornamentoAziendeTests

    ''' <summary>The first upgrade of a company that has no AbilitaTabs table yet builds it with
    ''' its 27 tab rows; the step's flag is set before it runs, so a failure is never retried.</summary>
    <Fact>
    Public Sub Il_primo_aggiornamento_crea_la_tabella_delle_schede()
        Dim a = NuovaAzienda()
        Try
            ApriAzienda(a)
            UpdateTables()
            cn.Close()
            Assert.Equal({"27"}, Righe(a, "select count(*) from AbilitaTabs"))
        Finally
            Elimina(a)
        End Try
    End Sub

    ''' <summary>When the company list cannot be read (here the server in IndirizzoServer.txt does
    ''' not answer) the unattended run still ends by itself instead of looping.</summary>
    <Fact>
    Public Sub Senza_elenco_delle_aziende_il_programma_finisce()
        Dim f = "C:/coge/IndirizzoServer.txt"
        Dim prima = System.IO.File.ReadAllText(f)
        Try
            System.IO.File.WriteAllText(f, "Driver=SQL Server;Server=127.0.0.1,1;UID=;PWD=;" & vbCrLf)
            AddKeysTests.Avvia()
        Finally
            System.IO.File.WriteAllText(f, prima)
        End Try
    End Sub
End Class
