' Each test fills a form's controls inside ModaliChiuse and starts its save the way a user would,
' with a button or with Enter on a field. ChiudiForm then disposes the forms, and Sql reads the
' saved row back. An empty list of captured message texts shows the save raised no warning. All
' three tests share one company database, so a row one of them writes is still there for the
' others.
Imports Xunit

''' <summary>
''' The master-data forms of 002 saving through their own code: a town (frmComuni), a country
''' (stati) and a payment term (CondizioniPagamento), each in a company database of this class.
''' </summary>
<Collection("Programma")>
Public Class AnagraficheTests
    ''' <summary>
    ''' Initialized once, when the class is first used, so every test here writes to the same
    ''' database.
    ''' </summary>
    Private Shared ReadOnly Ditta As String = NuovaAzienda()

    <Fact>
    Public Sub UnComuneSalvatoHaProvinciaCapEStato()
        ' The country must exist before the form loads so its combo can offer 'Italia'; the
        ' identity read back is what IdStato must hold.
        Dim italia = CInt(Sql(Ditta, "INSERT INTO stati (DescStato) VALUES ('Italia'); SELECT @@IDENTITY").Rows(0)(0))
        Dim f As New frmComuni
        Dim messaggi = ModaliChiuse(Sub()
                                        f.Show()
                                        f.DES_COMUNE.Text = "Arezzo"
                                        f.DES_PROVIN.Text = "ARE"
                                        f.COD_CAP.Text = "52100"
                                        f.DataCombo1.SelectedIndex = f.DataCombo1.FindStringExact("Italia")
                                        ' Setting SelectedIndex from code does not raise
                                        ' SelectionChangeCommitted, so the event a user's choice
                                        ' would raise is raised here.
                                        Evento(f.DataCombo1, "OnSelectionChangeCommitted", EventArgs.Empty)
                                        f.cmdSave.PerformClick()
                                    End Sub)
        ' Forms are disposed before the asserts, so a failing check leaves no window behind for
        ' the next test.
        ChiudiForm()
        Assert.Empty(messaggi)
        Dim r = Sql(Ditta, "SELECT DES_PROVIN, COD_CAP, IdStato FROM comuni WHERE DES_COMUNE = 'Arezzo'")
        Assert.Equal(1, r.Rows.Count)
        ' Three letters typed, two expected: the saved province is the first two characters of
        ' 'ARE'.
        Assert.Equal("AR", r.Rows(0)("DES_PROVIN"))
        Assert.Equal(52100, CInt(r.Rows(0)("COD_CAP")))
        Assert.Equal(italia, CInt(r.Rows(0)("IdStato")))
    End Sub

    <Fact>
    Public Sub UnoStatoNuovoPortaConSeLaSuaArea()
        Dim f As New stati
        Dim messaggi = ModaliChiuse(Sub()
                                        f.Show()
                                        f.DescStato.Text = "Kenya"
                                        f.IsoValuta.Text = "KES"
                                        f.DataCombo1.Text = "Africa"
                                        ' Enter in the currency box is the save; no button is
                                        ' pressed. 'Africa' is typed, not picked from the list,
                                        ' and the last check expects it in ZoneGeografiche exactly
                                        ' once.
                                        Tasto(f.IsoValuta, ChrW(13))
                                    End Sub)
        ChiudiForm()
        Assert.Empty(messaggi)
        Dim r = Sql(Ditta, "SELECT IsoValuta, Area FROM stati WHERE DescStato = 'Kenya'")
        Assert.Equal(1, r.Rows.Count)
        ' Trim lets a value padded to the column's width still compare equal.
        Assert.Equal("KES", CStr(r.Rows(0)("IsoValuta")).Trim())
        Assert.Equal("Africa", r.Rows(0)("Area"))
        Assert.Equal(1, Sql(Ditta, "SELECT * FROM ZoneGeografiche WHERE Descrizione = 'Africa'").Rows.Count)
    End Sub

    <Fact>
    Public Sub UnaCondizioneDiPagamentoSalvaRateEScadenze()
        Dim dec = CInt(Sql(Ditta, "INSERT INTO CondizioniPagamentoDecorrenza (Descrizione) VALUES ('Data fattura'); SELECT @@IDENTITY").Rows(0)(0))
        Dim tipo = CInt(Sql(Ditta, "INSERT INTO CondizioniPagamentoTipoIncasso (Descrizione) VALUES ('Bonifico'); SELECT @@IDENTITY").Rows(0)(0))
        Dim f As New CondizioniPagamento
        Dim messaggi = ModaliChiuse(Sub()
                                        f.Show()
                                        f.Scadenza1.Text = "30"
                                        f.Scadenza2.Text = "60"
                                        f.IDDecorrenza.SelectedIndex = f.IDDecorrenza.FindStringExact("Data fattura")
                                        Evento(f.IDDecorrenza, "OnSelectionChangeCommitted", EventArgs.Empty)
                                        f.IdTipoRimessa.SelectedIndex = f.IdTipoRimessa.FindStringExact("Bonifico")
                                        Evento(f.IdTipoRimessa, "OnSelectionChangeCommitted", EventArgs.Empty)
                                        Evento(f.Descrizione, "OnEnter", EventArgs.Empty)
                                        ' The expected description is built from the choices: the
                                        ' type 'Bonifico', then 'a', the due days 30 and 60 joined
                                        ' by '-', then the start 'Data fattura'. Two due days
                                        ' filled give NRrate 2, and the empty third is read back
                                        ' as 0.
                                        Tasto(f.Descrizione, ChrW(13))
                                    End Sub)
        ChiudiForm()
        Assert.Empty(messaggi)
        ' No filter: the table is expected to hold only the row this test saved.
        Dim r = Sql(Ditta, "SELECT Descrizione, NRrate, IDDecorrenza, IdTipoRimessa, Scadenza1, Scadenza2, Scadenza3 FROM CondizioniPagamento")
        Assert.Equal(1, r.Rows.Count)
        Assert.Equal("2", CStr(r.Rows(0)("NRrate")))
        Assert.Equal(dec, CInt(r.Rows(0)("IDDecorrenza")))
        Assert.Equal(tipo, CInt(r.Rows(0)("IdTipoRimessa")))
        Assert.Equal({30, 60, 0}, {CInt(r.Rows(0)("Scadenza1")), CInt(r.Rows(0)("Scadenza2")), CInt(r.Rows(0)("Scadenza3"))})
        Assert.Equal("Bonifico a 30-60 Data fattura", r.Rows(0)("Descrizione"))
    End Sub
End Class
