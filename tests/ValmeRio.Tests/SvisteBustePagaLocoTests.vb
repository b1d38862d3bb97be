Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the local payslips: the correction did not take back a payment whose
''' amount was cleared, an advance without a payment was not posted, and the payment of local
''' charges (GestioneBustePagaLocoPagOneriLocali) asked for a misspelled column, so its list of
''' banks stayed empty; the correction's net pay also left out the IRPEF.
''' </summary>
Public Class SvisteBustePagaLocoTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If Azienda.Sql(ditta.Db, "select * from gruppicoge where IDGruppo = 60").Rows.Count = 0 Then
            Azienda.Sql(ditta.Db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (60, 'B.7', @p0, 'C', 1)", "Servizi")
        End If
        Azienda.Campo("AbilitazioneUtente", "AB_Personale") = True
    End Sub

    ''' <summary>A local payslip of 1000 with IRPEF 100, paid 900 from Nairobi's bank
    ''' (GestioneBustePagaLoco), is opened in its correction; the payment is picked from its grid,
    ''' its amount cleared and the slip saved (Command2): the payment's two rows and its payment
    ''' row are gone (the save left early without an amount, so they stayed).</summary>
    <Fact>
    Public Sub UnPagamentoSvuotatoInCorrezioneVieneTolto()
        BustaLocale(47, "Acconti", "900")
        Dim numero = CInt(Azienda.Sql(Ditta.Db, "select NumeroTransazione from bustetesta where IDContatto = 47").Rows(0)(0))
        Dim pagamento = CInt(Azienda.Sql(Ditta.Db, Pagamenti, 47).Rows(0)(0))
        Assert.Equal("110:0-900 420:900-0", Movimenti(pagamento))
        Azienda.ChiudiForm()
        Correggi(numero)
        Dim correzione = Azienda.Maschera("GestioneBustePagaLocoCorrezione_14")
        Dim g = CType(Controllo(correzione, "DataGrid2"), DataGridView)
        g.CurrentCell = g.Rows(0).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty))
        Assert.Equal(CStr(pagamento), Controllo(correzione, "N_Pagamento").Text)
        Controllo(correzione, "Acconti").Text = ""
        Assert.Empty(Clic(correzione, "Command2"))
        Assert.Equal("", Movimenti(pagamento))
        Assert.Equal(0, Azienda.Sql(Ditta.Db, Pagamenti, 47).Rows.Count)
    End Sub

    ''' <summary>A local payslip of 1000 with IRPEF 100, paid 900 (GestioneBustePagaLoco), opened
    ''' in its correction: the net pay is 900,00 and the balance 0,00 (the net pay left the IRPEF
    ''' out, 1.000,00, which left a balance of 100,00 and was stored on a save).</summary>
    <Fact>
    Public Sub LaCorrezioneToglieLIrpefDalNetto()
        BustaLocale(49, "Acconti", "900")
        Dim numero = CInt(Azienda.Sql(Ditta.Db, "select NumeroTransazione from bustetesta where IDContatto = 49").Rows(0)(0))
        Azienda.ChiudiForm()
        Correggi(numero)
        Dim correzione = Azienda.Maschera("GestioneBustePagaLocoCorrezione_14")
        Assert.Equal("900,00 0,00", Controllo(correzione, "EmolumentoNetto").Text & " " & Controllo(correzione, "Balance").Text)
    End Sub

    ''' <summary>A local payslip of 1000 with IRPEF 100 and an advance of 200 but no payment
    ''' (GestioneBustePagaLoco, Command2): the advance is posted, 200 out of the advances' account
    ''' (TabellaContiUtiliTransfersHq 27) against the employee's 420 (the posting ended without a
    ''' payment, and only the advance's payment row was written).</summary>
    <Fact>
    Public Sub UnAnticipoSenzaPagamentoVieneRegistrato()
        If Azienda.Sql(Ditta.Db, "select * from conti where IdConto = 260").Rows.Count = 0 Then
            Azienda.Sql(Ditta.Db, NuovoConto, 260, "Anticipi espatriati", "B.7.260", 2)
            Azienda.Sql(Ditta.Db, "delete from TabellaContiUtiliTransfersHq where id = 27")
            Azienda.Sql(Ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (27, 260, @p0)", "Anticipi espatriati")
        End If
        BustaLocale(48, "Advance", "200")
        Dim anticipo = Azienda.Sql(Ditta.Db, Pagamenti, 48)
        Assert.Equal(1, anticipo.Rows.Count)
        Assert.Equal("260:0-200 420:200-0", Movimenti(anticipo.Rows(0)(0)))
    End Sub

    ''' <summary>The payment of local charges, opened and given the project ONG: its list of banks
    ''' holds Nairobi's bank, with no message (the query named NomeContom).</summary>
    <Fact>
    Public Sub IlPagamentoDegliOneriLocaliElencaLeBanche()
        OneriLocali()
        Dim f = Apri("GestioneBustePagaLocoPagOneriLocali")
        Dim messaggi = Azienda.ModaliChiuse(Sub() Scegli(f, "DcProgetto", 10000001))
        Assert.Empty(messaggi)
        Dim banche = CType(Controllo(f, "DCBanca"), ComboBox)
        Assert.Contains(110, banche.Items.Cast(Of DataRowView).Select(Function(r) CInt(r("idconto"))))
    End Sub

    Private Const Pagamenti = "select p.NumeroTransazione from bustetestapagamento p join bustetesta t on t.IdBusta = p.IdBusta where t.IDContatto = @p0"

    ''' <summary>Posts with GestioneBustePagaLoco a local payslip for the contact (local staff, type 7,
    ''' on account 420): 1000 on salaries (411) with IRPEF 100, Nairobi's bank, and the amount
    ''' given in the box given (Acconti for a payment, Advance for an advance).</summary>
    Private Sub BustaLocale(contatto As Integer, casella As String, importo As String)
        If Azienda.Sql(Ditta.Db, "select * from conti where IdConto = 411").Rows.Count = 0 Then
            For Each voce In {New Object() {411, "Salari locali", 1}, New Object() {420, "Personale locale", 2}}
                Azienda.Sql(Ditta.Db, NuovoConto, voce(0), voce(1), "B.7." & CStr(voce(0)), voce(2))
            Next
            Azienda.Sql(Ditta.Db, "insert into tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe, IDConto, idconto1) values (7, @p0, 420, 420)", "Personale locale")
            Azienda.Sql(Ditta.Db, "update elencosedi set IdStato = 1 where IdStato is null")
        End If
        OneriLocali()
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, IdTipoAnagrafica, IdSede) values (@p0, @p1, 7, 1)", contatto, "Joseph Otieno " & contatto)
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "GestioneBustePagaLoco", True))
        Dim f = Azienda.Maschera("GestioneBustePagaLoco_14")
        Azienda.ModaliChiuse(
            Sub()
                Scegli(f, "DcContatti", contatto)
                Scegli(f, "DCProgetto", 10000001)
                Scegli(f, "DCSede", 1)
                Scegli(f, "DCBItem", 411)
                Scegli(f, "DcValuta", 1001)
                Controllo(f, "Databusta").Text = "28/06/2024"
                Controllo(f, "DataReport").Text = "28/06/2024"
                Controllo(f, "CampoDes").Text = "Stipendio giugno"
                For Each campo In {New String() {"Eurodepositi", "1000"}, New String() {"IrpefLorda", "100"}}
                    Controllo(f, campo(0)).Text = campo(1)
                    Azienda.Evento(Controllo(f, campo(0)), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
                Next
                Azienda.Evento(Controllo(f, "DcBanca"), "OnEnter", EventArgs.Empty)
                Scegli(f, "DcBanca", 110)
                Controllo(f, casella).Text = importo
            End Sub)
        Clic(f, "Command2")
    End Sub

    Private Const NuovoConto = "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 60, 'B.7', @p3, 1)"

    ''' <summary>The local charges' account 430, row 18 of the payroll's accounts.</summary>
    Private Sub OneriLocali()
        If Azienda.Sql(Ditta.Db, "select IdConto from conti where IdConto = 430").Rows.Count > 0 Then Return
        Azienda.Sql(Ditta.Db, NuovoConto, 430, "Oneri locali", "B.7.430", 2)
        Azienda.Sql(Ditta.Db, "insert into bustetabellacontiutili (ID, IDConto, Description) values (18, 430, @p0)", "Oneri locali")
    End Sub

    Private Shared Function Correggi(numero As Integer) As List(Of String)
        Dim elenco = Apri("correzione_contabilità")
        Controllo(elenco, "Text1").Text = CStr(numero)
        Scegli(elenco, "DataCombo1", 1)
        Dim g = CType(Controllo(elenco, "DataGrid1"), DataGridView)
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("NumeroTransazione").Value) = numero).Cells(0)
        Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty)
        Return Clic(elenco, "Command1")
    End Function
End Class
