Imports Xunit

Public Class SvisteIssue66fTests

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
End Class
