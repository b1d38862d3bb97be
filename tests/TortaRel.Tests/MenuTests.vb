' Every test but the login one opens Avvio_1 and presses the button for the form under test
' through DalMenu, then works that form. All of it runs inside ModaliChiuse, so any message box is
' captured and closed. ChiudiForm then disposes every form, and the saved rows are read back with
' Sql. The company is built from AziendaCompleta.sql and shared by all tests of the class, so each
' test first empties or rewrites the tables its checks count on. Tests that need a user call
' Amministratore before starting.
Imports Xunit

''' <summary>
''' The main menu Avvio_1 that the login opens, and the admin forms it opens by name through
''' TreatForms, on a company with the tables of 007's schema builder.
''' </summary>
<Collection("Programma")>
Public Class MenuTests
    ''' <summary>
    ''' In Visual Basic a shared field's initializer runs before the Shared Sub New body, so the
    ''' database exists when the office row is inserted.
    ''' </summary>
    Private Shared ReadOnly Ditta As String = NuovaAzienda("AziendaCompleta.sql")

    Shared Sub New()
        ' Runs once for the class: every test sees this one office with IdSede 1.
        Sql(Ditta, "INSERT INTO sede (IdSede, Città) VALUES (1, 'Sede')")
    End Sub

    Private Shared Sub Amministratore()
        Sql(Ditta, "DELETE FROM AbilitazioneAccessi")
        ' Every right is granted, Administrator included, and the user is not disabled.
        Sql(Ditta, "INSERT INTO AbilitazioneAccessi (NomeUtente, PaswUtente, Administrator, A_Inserisci, A_Cancella, A_Iva, A_Bilancio, A_DataBilancio, A_Personale, A_ArchivioStoria, A_PFinanza, A_Synchro, A_EmettiPagamenti, A_Progetta, Disabilita) VALUES ('anna', 'chiave', 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 0)")
    End Sub

    ''' <summary>Shows the menu, presses the button that opens the form of type T and returns that
    ''' form, as the menu's LoadForm showed it.</summary>
    Private Shared Function DalMenu(Of T As Form)(bottone As Func(Of Avvio_1, Button)) As T
        Dim menu As New Avvio_1
        menu.Show()
        bottone(menu).PerformClick()
        ' Opening a form from its button hides the menu.
        Assert.False(menu.Visible)
        ' Single throws when none or several forms of type T are open, which is why every test
        ' disposes its forms.
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    ''' <summary>A right password on About shows the menu (About's LoadForm("avvio_1")).</summary>
    <Fact>
    Public Sub IlLoginApreIlMenu()
        Amministratore()
        Dim f As New About
        Dim menu As Avvio_1 = Nothing
        Dim messaggi = ModaliChiuse(Sub()
                                        f.Show()
                                        f.TxtUserName.Text = "anna"
                                        Tasto(f.TxtUserName, ChrW(13))
                                        f.TxtPassword.Text = "chiave"
                                        Tasto(f.TxtPassword, ChrW(13))
                                        ' Looked up inside the job, and its visibility is read
                                        ' before ChiudiForm disposes it.
                                        menu = Application.OpenForms.OfType(Of Avvio_1)().SingleOrDefault()
                                    End Sub)
        Dim visibile = menu IsNot Nothing AndAlso menu.Visible
        ChiudiForm()
        Assert.Empty(messaggi)
        Assert.True(f.IsDisposed)
        Assert.True(visibile, "the login did not show the menu")
    End Sub

    ''' <summary>The users' form (Login): a new user saved with the rights ticked.</summary>
    <Fact>
    Public Sub GliUtentiSalvanoUnUtenteConISuoiPermessi()
        Amministratore()
        Dim messaggi = ModaliChiuse(Sub()
                                        Dim f = DalMenu(Of Login)(Function(m) m.Button7)
                                        f.txtNomeUtente.Text = "Luigi"
                                        Tasto(f.txtNomeUtente, ChrW(13))
                                        ' The rights are set by raising clicks on their boxes, the
                                        ' way a user ticks them.
                                        Evento(f.txtA_Iva, "OnClick", EventArgs.Empty)
                                        Evento(f.txtA_Inserisci, "OnClick", EventArgs.Empty)
                                        f.cmdUpdate.PerformClick()
                                    End Sub)
        ChiudiForm()
        Assert.Empty(messaggi)
        Dim r = Sql(Ditta, "SELECT Administrator, A_Iva, A_Inserisci, A_Cancella, Disabilita FROM AbilitazioneAccessi WHERE NomeUtente = 'luigi'")
        Assert.Equal(1, r.Rows.Count)
        ' The expected flags follow the SELECT's column order: Administrator, A_Iva, A_Inserisci,
        ' A_Cancella, Disabilita; only the two boxes clicked are set.
        Assert.Equal({False, True, True, False, False}, r.Rows(0).ItemArray.Select(Function(v) CBool(v)).ToArray())
    End Sub

    ''' <summary>I_Iva_sezionali: a new VAT register saved by Enter on its number.</summary>
    <Fact>
    Public Sub ISezionaliIvaSalvanoUnRegistro()
        Dim messaggi = ModaliChiuse(Sub()
                                        Dim f = DalMenu(Of I_Iva_sezionali)(Function(m) m.Button6)
                                        f.Descrizione.Text = "Vendite al dettaglio"
                                        f.AreaAttività.Text = "Negozio"
                                        ' The register number typed becomes the row's id, hence
                                        ' the query on id = 3.
                                        f.NSezionale.Text = "3"
                                        ' Enter on the number is the save; no button is pressed.
                                        Tasto(f.NSezionale, ChrW(13))
                                    End Sub)
        ChiudiForm()
        Assert.Empty(messaggi)
        Dim r = Sql(Ditta, "SELECT descrizione, AreaAttivita FROM IvaSezionale WHERE id = 3")
        Assert.Equal(1, r.Rows.Count)
        Assert.Equal({"Vendite al dettaglio", "Negozio"}, r.Rows(0).ItemArray.Select(Function(v) CStr(v)).ToArray())
    End Sub

    ''' <summary>Avvio_Sitgen's VAT page: the standard treatment chosen is stored with the rate,
    ''' deduction and code it shows.</summary>
    <Fact>
    Public Sub LeTabelleSitgenSalvanoLAliquotaIvaStandard()
        ' Emptied so the combo offers only the two treatments inserted here and the check can
        ' count one standard row.
        Sql(Ditta, "DELETE FROM IvaTrattamento; DELETE FROM IvaAliquotaStandard")
        Sql(Ditta, "INSERT INTO IvaTrattamento (Sigla, Aliquota, Descrizione, QuotaDetrazione) VALUES ('ES', 0, 'Esente', 0)")
        Dim id = CInt(Sql(Ditta, "INSERT INTO IvaTrattamento (Sigla, Aliquota, Descrizione, QuotaDetrazione) VALUES ('A22', 22, 'Ordinaria 22%', 100); SELECT @@IDENTITY").Rows(0)(0))
        Dim messaggi = ModaliChiuse(Sub()
                         Dim f = DalMenu(Of Avvio_Sitgen)(Function(m) m.Button8)
                         f.SSTab1.SelectedTab = f._SSTab1_TabPage4
                         f.DCBitem5.SelectedIndex = f.DCBitem5.FindStringExact("Ordinaria 22%")
                         Evento(f.DCBitem5, "OnSelectionChangeCommitted", EventArgs.Empty)
                         f.Command1.PerformClick()
                     End Sub)
        ChiudiForm()
        Assert.Empty(messaggi)
        Dim r = Sql(Ditta, "SELECT idtipo, aliquota, detrazione, Sigla FROM IvaAliquotaStandard")
        Assert.Equal(1, r.Rows.Count)
        ' Each stored value comes from the A22 treatment: its identity, rate 22 and deduction 100,
        ' plus its Sigla.
        Assert.Equal({id, 22, 100}, {CInt(r.Rows(0)("idtipo")), CInt(r.Rows(0)("aliquota")), CInt(r.Rows(0)("detrazione"))})
        Assert.Equal("A22", r.Rows(0)("Sigla"))
    End Sub

    ''' <summary>The payroll accounts' table of Avvio_Sitgen's contact accounts page: a row's account
    ''' chosen and saved (Command14), and the grid reloaded with the account's name.</summary>
    <Fact>
    Public Sub LeTabelleSitgenSalvanoIlContoDiUnaVoceBustePaga()
        Sql(Ditta, "DELETE FROM bustetabellacontiutili; DELETE FROM conti")
        Sql(Ditta, "INSERT INTO bustetabellacontiutili (ID, Description) VALUES (1, 'Irpef')")
        ' The account's IdGruppoCoge 7 is what the save is expected to put in IDConto1, beside its
        ' IdConto 501.
        Sql(Ditta, "INSERT INTO conti (IdConto, NomeConto, ContoReport, IdProgetto, IdGruppoCoge) VALUES (501, 'Erario c/ritenute', '25.01', 10000001, 7)")
        Dim grigliaDopo As String = Nothing
        Dim messaggi = ModaliChiuse(Sub()
                                        Dim f = DalMenu(Of Avvio_Sitgen)(Function(m) m.Button8)
                                        f.SSTab1.SelectedTab = f._SSTab1_TabPage2
                                        ' Row 0 is 'Irpef', the only voice left in the table; the
                                        ' double-click picks it as a user would.
                                        f.DataGrid4.CurrentCell = f.DataGrid4.Rows(0).Cells(1)
                                        Evento(f.DataGrid4, "OnDoubleClick", EventArgs.Empty)
                                        ' FindString matches by prefix, so the entry is found even
                                        ' when its text goes on past the account's name.
                                        f.DCBitem2.SelectedIndex = f.DCBitem2.FindString("Erario c/ritenute")
                                        Evento(f.DCBitem2, "OnSelectionChangeCommitted", EventArgs.Empty)
                                        f.Command14.PerformClick()
                                        ' Read inside the job, after the save reloads the grid and
                                        ' before ChiudiForm disposes the form.
                                        grigliaDopo = CStr(f.DataGrid4.Rows(0).Cells("NomeConto").Value)
                                    End Sub)
        ChiudiForm()
        Assert.Empty(messaggi)
        Dim r = Sql(Ditta, "SELECT IDConto, IDConto1 FROM bustetabellacontiutili WHERE ID = 1")
        Assert.Equal({501, 7}, {CInt(r.Rows(0)(0)), CInt(r.Rows(0)(1))})
        Assert.Equal("Erario c/ritenute", grigliaDopo)
    End Sub

    ''' <summary>The head office (CaricaSedeCentrale): the offices' grid lists the company's offices,
    ''' and the one double-clicked is saved as sedecentrale; the shared recordset rrcd1, which the
    ''' other forms open next, is left for them.</summary>
    <Fact>
    Public Sub LaSedeCentraleSalvaLUfficioScelto()
        ' Emptied so the grid can only list the office inserted here, which the count of one
        ' checks.
        Sql(Ditta, "DELETE FROM elencosedi; DELETE FROM sedecentrale; DELETE FROM stati")
        Dim stato = CInt(Sql(Ditta, "INSERT INTO stati (DescStato) VALUES ('Italia'); SELECT @@IDENTITY").Rows(0)(0))
        Sql(Ditta, "INSERT INTO elencosedi (Città, Indirizzo, StatoOProvincia, CAP, IdStato, TelefonoUfficio, NumeroFax, IndirizzoPostaElettronica, Note) VALUES ('Firenze', 'Via Roma 1', 'FI', '50100', @p0, '055 1', '055 2', 'sede@esempio.it', '')", stato)
        Dim righe As Integer
        Dim messaggi = ModaliChiuse(Sub()
                                        Dim f = DalMenu(Of CaricaSedeCentrale)(Function(m) m.Button1)
                                        ' Counted as soon as the form opens, before the
                                        ' double-click.
                                        righe = f.DataGrid1.Rows.Count
                                        f.DataGrid1.CurrentCell = f.DataGrid1.Rows(0).Cells(1)
                                        Evento(f.DataGrid1, "OnDoubleClick", EventArgs.Empty)
                                        f.Command1.PerformClick()
                                    End Sub)
        ChiudiForm()
        Assert.Empty(messaggi)
        Assert.Equal(1, righe)
        Dim r = Sql(Ditta, "SELECT Città, CAP, IdStato FROM sedecentrale")
        Assert.Equal(1, r.Rows.Count)
        ' Every value is compared as text, so the state id is matched through CStr whatever its
        ' column type.
        Assert.Equal({"Firenze", "50100", CStr(stato)}, r.Rows(0).ItemArray.Select(Function(v) CStr(v)).ToArray())
        ' ChiudiForm has disposed the form by now, and the shared recordset is still expected to
        ' be set.
        Assert.NotNull(ModuliUniversali.rrcd1)
    End Sub

    ''' <summary>The contact type double-clicked on Avvio_Sitgen's contact accounts page (after
    ''' Command18 has cycled the grid to tipoanagrafica) is the one whose fiscal accounts
    ''' TabelleBustePaga (Command5) saves.</summary>
    <Fact>
    Public Sub ITrattamentiFiscaliSalvanoIContiDelTipoScelto()
        ' Emptied so 20 is the only contact type and the one row saved is this test's.
        Sql(Ditta, "DELETE FROM tipoanagrafica; DELETE FROM TipoAnagraficaCPartite; DELETE FROM conti")
        Sql(Ditta, "INSERT INTO tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe) VALUES (20, 'Collaboratori')")
        Sql(Ditta, "INSERT INTO conti (IdConto, NomeConto, ContoReport, IdMastro) VALUES (601, 'Erario c/Irpef', '30.01', 2)")
        Dim messaggi = ModaliChiuse(Sub()
                                        Dim f = DalMenu(Of Avvio_Sitgen)(Function(m) m.Button8)
                                        f.SSTab1.SelectedTab = f._SSTab1_TabPage2
                                        ' Three presses of Command18 step DataGrid4 round to the
                                        ' contact types' table.
                                        For i = 1 To 3
                                            f.Command18.PerformClick()
                                        Next
                                        f.DataGrid4.CurrentCell = f.DataGrid4.Rows(0).Cells(1)
                                        Evento(f.DataGrid4, "OnDoubleClick", EventArgs.Empty)
                                        f.Command5.PerformClick()
                                        ' TabelleBustePaga is the form Command5 opened; Single
                                        ' requires exactly one of them open.
                                        Dim t = Application.OpenForms.OfType(Of TabelleBustePaga)().Single()
                                        ' The entry text is the account's ContoReport, a space,
                                        ' then its NomeConto: '30.01' and 'Erario c/Irpef'.
                                        t.DcCombo0.SelectedIndex = t.DcCombo0.FindStringExact("30.01 Erario c/Irpef")
                                        Evento(t.DcCombo0, "OnSelectionChangeCommitted", EventArgs.Empty)
                                        t.Command9.PerformClick()
                                    End Sub)
        ChiudiForm()
        Assert.Empty(messaggi)
        Dim r = Sql(Ditta, "SELECT id, IdIrpef FROM TipoAnagraficaCPartite")
        Assert.Equal(1, r.Rows.Count)
        ' id is the chosen contact type 20, and IdIrpef is the account 601 picked in
        ' TabelleBustePaga.
        Assert.Equal({20, 601}, {CInt(r.Rows(0)(0)), CInt(r.Rows(0)(1))})
    End Sub
End Class
