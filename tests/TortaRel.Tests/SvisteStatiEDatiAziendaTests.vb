Imports Xunit

''' <summary>
''' Slips in 002's admin forms, through the forms' own code on a company with the
''' tables of 007's schema builder: a state's currency (stati) and the company's payment terms
''' (FrmDatiAzienda).
''' </summary>
<Collection("Programma")>
Public Class SvisteStatiEDatiAziendaTests
    Private Shared ReadOnly Ditta As String = NuovaAzienda("AziendaCompleta.sql")

    ''' <summary>stati: a state's currency, edited on a company with no currency yet, is its first
    ''' currency (valute, id 1) and reaches its office's currencies (valuteloco).</summary>
    <Fact>
    Public Sub LaValutaDiUnoStatoArrivaAlleSueSedi()
        Sql(Ditta, "INSERT INTO stati (DescStato) VALUES ('Italia'); INSERT INTO stati (DescStato) VALUES ('Kenya')")
        Sql(Ditta, "INSERT INTO elencosedi (Città, IdStato) SELECT 'Nairobi', IdStato FROM stati WHERE DescStato = 'Kenya'")
        Dim f As New stati
        Dim messaggi = ModaliChiuse(Sub()
                                        f.Show()
                                        f.DataGrid1.CurrentCell = f.DataGrid1.Rows.Cast(Of DataGridViewRow).Single(Function(g) CStr(g.Cells("DescStato").Value) = "Kenya").Cells("DescStato")
                                        Evento(f.DataGrid1, "OnDoubleClick", EventArgs.Empty)
                                        f.IsoValuta.Text = "KES"
                                        Tasto(f.IsoValuta, ChrW(13))
                                    End Sub)
        ChiudiForm()
        Assert.Empty(messaggi)
        Assert.Equal(1, CInt(Sql(Ditta, "SELECT Id FROM valute WHERE Descrizione = 'KES'").Rows(0)(0)))
        Dim r = Sql(Ditta, "SELECT l.Id, l.Descrizione FROM valuteloco l JOIN elencosedi s ON s.IdSede = l.IdSede WHERE s.Città = 'Nairobi'")
        Assert.Equal(1, r.Rows.Count)
        Assert.Equal("KES", r.Rows(0)("Descrizione"))
        Assert.Equal(1, CInt(r.Rows(0)("Id")))
    End Sub

    ''' <summary>FrmDatiAzienda: the company's payment and collection terms show by name, picked
    ''' from the lists of the payment terms.</summary>
    <Fact>
    Public Sub IDatiAziendaMostranoLeCondizioniDiPagamento()
        Sql(Ditta, "INSERT INTO CondizioniPagamento (Descrizione) VALUES ('Bonifico a 30'); INSERT INTO CondizioniPagamento (Descrizione) VALUES ('Rimessa diretta')")
        Sql(Ditta, "INSERT INTO DatiAzienda (Nome, IdPagamento, IdIncasso) VALUES ('Azienda', 1, 2)")
        Dim f As New FrmDatiAzienda
        Dim messaggi = ModaliChiuse(Sub() f.Show())
        Dim voci = {f.DCPagamento2.Items.Count, f.DCPagamento1.Items.Count}
        Dim testi = {f.DCPagamento2.Text, f.DCPagamento1.Text}
        ChiudiForm()
        Assert.Empty(messaggi)
        Assert.Equal({2, 2}, voci)
        Assert.Equal({"Bonifico a 30", "Rimessa diretta"}, testi)
    End Sub
End Class
