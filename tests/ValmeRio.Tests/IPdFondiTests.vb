' Tests drive I_PD_Fondi's project subscription tab end to end: the constructor opens the
' fixture's company and seeds it, Registra fills and saves the tab, and Righe reads back the
' journal lines written. Each test takes the newest transaction as max(numerotransazione), so the
' tests rely on the save adding a transaction with the highest number. Dispose closes the forms
' after every test, so each Registra reopens I_PD_Fondi through TreatForms.LoadForm.
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' I_PD_Fondi, the funds entry form that I_PD.Button1 opens with LoadForm("I_Pd_Fondi"): its
''' "Project Subscription" tab books a donor contract on a project (FPAggiorna_Lgg), on a company
''' made on the stand-in.
''' </summary>
Public Class IPdFondiTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda
    Private Const Progetto As Integer = 10000002

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        Azienda.Campo("ApriDbSede", "NomeUserNpw") = ""
        Azienda.Campo("ApriDbSede", "NomePc") = Environment.MachineName.Split("."c)(0)
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ApriDbSede", "Apri_Sede", ditta.Id))
        ' The constructor runs before every test but xUnit shares one Azienda per class, so the
        ' seed rows are inserted only while progetti is still empty.
        If Azienda.Sql(ditta.Db, "select * from progetti").Rows.Count = 0 Then
            Azienda.Sql(ditta.Db, "insert into progetti (ID, TitoloBreve, Chiuso, IdSede) values (@p0, @p1, 0, 1)", Progetto, "Pozzi")
            Azienda.Sql(ditta.Db, "insert into elencosedi (Città) values (@p0)", "Roma")
            Azienda.Sql(ditta.Db, "insert into valute (Id, Descrizione, IdSede) values (1001, @p0, 1)", "EUR")
            Azienda.Sql(ditta.Db, "insert into valute (Id, Descrizione, IdSede) values (2, @p0, 1)", "USD")
            ' This USD rate covers March 2024, the month of the date Registra types, so 1500 USD
            ' at 1.25 gives the 1200 euro checked in the currency test.
            Azienda.Sql(ditta.Db, "insert into CambiInfoEuro (IsoValuta, Inizio, Fine, Tasso) values (@p0, @p1, @p2, 1.25)", "USD", New Date(2024, 3, 1), New Date(2024, 3, 31))
            Azienda.Sql(ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdProgetto) values (101, @p0, @p1, @p2)", "Crediti v/Donor", "01.01", Progetto)
            Azienda.Sql(ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdProgetto) values (102, @p0, @p1, @p2)", "Contributi Donor", "02.01", Progetto)
            ' Type 3 has no tipoanagrafica row here; UnContoDiAnagraficaSiRegistraSulDonorScelto
            ' adds one only for its own run.
            Azienda.Sql(ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge, IdTipoAnagrafica) values (7, @p0, @p1, 3)", "Fondazione Acqua", "")
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    ''' <summary>
    ''' Setting SelectedValue from code does not raise SelectionChangeCommitted in WinForms, so the
    ''' handler is invoked explicitly to run the form's own reaction to a pick.
    ''' </summary>
    Private Shared Sub Scegli(f As Form, nome As String, valore As Object)
        Dim combo = CType(f.Controls.Find(nome, True)(0), ComboBox)
        combo.SelectedValue = valore
        Azienda.Evento(combo, "OnSelectionChangeCommitted", EventArgs.Empty)
    End Sub

    ''' <summary>Opens the form as I_PD's button does, fills the tab and presses its save button;
    ''' returns the messages shown.</summary>
    Private Function Registra(importo As String, Optional valuta As Integer = 1001) As List(Of String)
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "I_Pd_Fondi", True))
        Dim f = Azienda.Maschera("I_PD_Fondi")
        Assert.True(Azienda.Visibile("I_PD_Fondi"))
        ' The funds controls live on TabPage14, which is selected first.
        CType(f.Controls.Find("TabControl2", True)(0), TabControl).SelectedTab = CType(f.Controls.Find("TabPage14", True)(0), TabPage)
        Scegli(f, "FPDcProgetto", Progetto)
        Scegli(f, "FPDCData1", 101)
        Scegli(f, "FPDCData2", 7)
        Scegli(f, "FPDcData3", 102)
        Scegli(f, "FPDcValuta", valuta)
        ' Date and amounts are typed in day/month/year form with a decimal comma, e.g. "1500,00".
        f.Controls.Find("FPData", True)(0).Text = "15/03/2024"
        f.Controls.Find("FPContratto", True)(0).Text = importo
        f.Controls.Find("FPDescription", True)(0).Text = "Contratto Acqua"
        ' Modal message boxes raised by the save are closed and their texts returned.
        Return Azienda.ModaliChiuse(Sub() CType(f.Controls.Find("FPCommand1", True)(0), Button).PerformClick())
    End Function

    Private Function Righe(numero As Object) As DataTable
        ' Sorting by eurodepositi descending puts the debit line first and the credit line
        ' (eurodepositi 0) second, which the tests index as Rows(0) and Rows(1).
        Return Azienda.Sql(Ditta.Db, "select idconto, idcontatto, eurodepositi, europrelievi, importodepositi, importoprelievi, description, idprogettorendiconto, idvaluta from partitadoppia where numerotransazione = @p0 order by eurodepositi desc", numero)
    End Function

    <Fact>
    Public Sub IlContrattoDelDonorSiRegistraInDareEAvereSulProgetto()
        Dim prima = Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0)
        Dim messaggi = Registra("1500,00")
        Dim numero = Azienda.Sql(Ditta.Db, "select max(numerotransazione) from partitadoppia").Rows(0)(0)
        ' The confirmation message ends with the number of the transaction just written.
        Assert.Contains(messaggi, Function(m) m.EndsWith(CStr(numero)))
        Dim r = Righe(numero)
        Assert.Equal(2, r.Rows.Count)
        ' The save adds exactly two lines, one debit and one credit.
        Assert.Equal(CInt(prima) + 2, CInt(Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0)))
        Assert.Equal({101, 1500D, 0D}, {CInt(r.Rows(0)("idconto")), CDec(r.Rows(0)("eurodepositi")), CDec(r.Rows(0)("europrelievi"))})
        Assert.Equal({102, 0D, 1500D}, {CInt(r.Rows(1)("idconto")), CDec(r.Rows(1)("eurodepositi")), CDec(r.Rows(1)("europrelievi"))})
        For Each riga As DataRow In r.Rows
            Assert.Equal("Contratto Acqua", riga("description"))
            Assert.Equal(Progetto, CInt(riga("idprogettorendiconto")))
            Assert.Equal(1001, CInt(riga("idvaluta")))
        Next
        ' The tab is cleared for the next contract.
        Assert.Equal("0,00", Azienda.Maschera("I_PD_Fondi").Controls.Find("FPContratto", True)(0).Text)
    End Sub

    <Fact>
    Public Sub UnContrattoNegativoScambiaDareEAvere()
        Registra("-500,00")
        Dim numero = Azienda.Sql(Ditta.Db, "select max(numerotransazione) from partitadoppia").Rows(0)(0)
        Dim r = Righe(numero)
        ' For -500,00 the accounts swap: 102 takes the 500 deposit and 101 the 500 withdrawal,
        ' both stored as positive amounts in euro and in currency.
        Assert.Equal({102, 500D, 0D, 500D}, {CInt(r.Rows(0)("idconto")), CDec(r.Rows(0)("eurodepositi")), CDec(r.Rows(0)("europrelievi")), CDec(r.Rows(0)("importodepositi"))})
        Assert.Equal({101, 0D, 500D, 500D}, {CInt(r.Rows(1)("idconto")), CDec(r.Rows(1)("eurodepositi")), CDec(r.Rows(1)("europrelievi")), CDec(r.Rows(1)("importoprelievi"))})
    End Sub

    <Fact>
    Public Sub UnContrattoInValutaVaInEuroAlCambioInforEuroDelMese()
        Registra("1500,00", 2)
        Dim numero = Azienda.Sql(Ditta.Db, "select max(numerotransazione) from partitadoppia").Rows(0)(0)
        Dim r = Righe(numero)
        ' The currency lines keep idvaluta 2 while the euro columns hold 1500 / 1.25 = 1200.
        Assert.Equal({101, 1200D, 2}, {CInt(r.Rows(0)("idconto")), CDec(r.Rows(0)("eurodepositi")), CInt(r.Rows(0)("idvaluta"))})
        Assert.Equal({102, 1200D, 2}, {CInt(r.Rows(1)("idconto")), CDec(r.Rows(1)("europrelievi")), CInt(r.Rows(1)("idvaluta"))})
    End Sub

    <Fact>
    Public Sub UnContoDiAnagraficaSiRegistraSulDonorScelto()
        ' Mapping type 3 to account 101 makes the line on 101 carry the chosen donor, contact 7.
        Azienda.Sql(Ditta.Db, "insert into tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe, IDConto) values (3, @p0, 101)", "Donor")
        Try
            Registra("200,00")
            Dim numero = Azienda.Sql(Ditta.Db, "select max(numerotransazione) from partitadoppia").Rows(0)(0)
            Dim r = Righe(numero)
            Assert.Equal({101, 7}, {CInt(r.Rows(0)("idconto")), CInt(r.Rows(0)("idcontatto"))})
        Finally
            ' The mapping is removed even on failure, since the shared database would otherwise
            ' carry it into the other tests.
            Azienda.Sql(Ditta.Db, "delete from tipoanagrafica where IdTipoAnagrafica = 3")
        End Try
    End Sub
End Class
