Imports Xunit

''' <summary>
''' The settings form Avvio_Sitgen on a new company as run.sh makes "Azienda Demo" (every batch of
''' 007's Files\Azienda.sql, its head office), opened through Apri_Sede.
''' </summary>
<Collection("Programma")>
Public Class SitgenTests
    Private Shared ReadOnly Ditta As String = AziendaDemo()

    Private Shared Function AziendaDemo() As String
        Dim nome = NuovaAzienda("AziendaCompleta.sql")
        Sql(nome, "INSERT INTO sede (IdSede, Città, IdStato) VALUES (1, @p0, 1)", "Roma")
        Return nome
    End Function

    ''' <summary>A tick on an option (Check4, the budgets' forecasts: DatiGenerali row 9, which
    ''' F_UsaPrevisionali reads) is stored; the head office row that Load makes takes an id after
    ''' the fixed ones.</summary>
    <Fact>
    Public Sub LaSpuntaDiUnOpzioneVieneSalvata()
        Dim f As New Avvio_Sitgen
        ModaliChiuse(Sub()
                         f.Show()
                         Evento(f.Check4, "OnClick", EventArgs.Empty)
                     End Sub)
        ChiudiForm()
        Assert.Equal(-1, CInt(Sql(Ditta, "SELECT Contatore FROM datiGenerali WHERE ID = 9").Rows(0)(0)))
        Assert.True(CInt(Sql(Ditta, "SELECT ID FROM datiGenerali WHERE Descrizione = 'Sede Amministrativa'").Rows(0)(0)) > 15)
    End Sub
End Class
