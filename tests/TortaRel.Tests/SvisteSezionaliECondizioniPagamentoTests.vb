Imports Xunit

''' <summary>
''' Slips in 002's admin forms, through the forms' own code on a company with the
''' tables of 007's schema builder: a VAT register edited, and an amount typed with a leading
''' thousands separator.
''' </summary>
<Collection("Programma")>
Public Class SvisteSezionaliECondizioniPagamentoTests
    Private Shared ReadOnly Ditta As String = NuovaAzienda("AziendaCompleta.sql")

    ''' <summary>I_Iva_sezionali: the register picked in the grid, its description changed and
    ''' saved (Command5) keeps its invoice numbers, pages and dates.</summary>
    <Fact>
    Public Sub UnSezionaleModificatoTieneISuoiContatori()
        Sql(Ditta, "DELETE FROM IvaSezionale")
        Sql(Ditta, "INSERT INTO IvaSezionale (id, idSede, descrizione, UltimaDataAcquisti, UltimaDataVendite, UltimaDataAcquistiR, UltimaDataVenditeR, UltimaFatturaAcquisti, UltimaFatturavendite, UltimaPaginaVendite, Liquidazione) VALUES (1, 1, 'Vendite', @p0, @p0, @p0, @p0, 5, 12, 3, 1)", New Date(2024, 5, 31))
        Dim f As New I_Iva_sezionali
        Dim messaggi = ModaliChiuse(Sub()
                                        f.Show()
                                        f.DataGrid1.CurrentCell = f.DataGrid1.Rows(0).Cells("descrizione")
                                        Evento(f.DataGrid1, "OnClick", EventArgs.Empty)
                                        f.Descrizione.Text = "Vendite al dettaglio"
                                        f.Command5.PerformClick()
                                    End Sub)
        ChiudiForm()
        ' Only the confirmation may show (when the screen lets it be read), no error.
        Assert.Empty(messaggi.Where(Function(m) m <> "Sei sicuro?"))
        Dim r = Sql(Ditta, "SELECT descrizione, UltimaFatturaAcquisti, UltimaFatturavendite, UltimaPaginaVendite, UltimaDataVendite FROM IvaSezionale")
        Assert.Equal(1, r.Rows.Count)
        Assert.Equal("Vendite al dettaglio", r.Rows(0)("descrizione"))
        Assert.Equal({5, 12, 3}, {CInt(r.Rows(0)("UltimaFatturaAcquisti")), CInt(r.Rows(0)("UltimaFatturavendite")), CInt(r.Rows(0)("UltimaPaginaVendite"))})
        Assert.Equal(New Date(2024, 5, 31), CDate(r.Rows(0)("UltimaDataVendite")))
    End Sub

    ''' <summary>CondizioniPagamento: an advance typed as ".50" and confirmed with Enter
    ''' (ControllaVirgola) shows as 0,50.</summary>
    <Fact>
    Public Sub UnAnticipoScrittoConIlPuntoDavantiDiventaCinquantaCentesimi()
        Dim f As New CondizioniPagamento
        Dim messaggi = ModaliChiuse(Sub()
                                        f.Show()
                                        f.RataAnticipo.Text = ".50"
                                        Tasto(f.RataAnticipo, ChrW(13))
                                    End Sub)
        Dim testo = f.RataAnticipo.Text
        ChiudiForm()
        Assert.Empty(messaggi)
        Assert.Equal("0,50", testo)
    End Sub
End Class
