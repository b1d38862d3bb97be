Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Jobs of ValmeRio that stopped or came out wrong on a slip of the program's own code: the first
''' geographic area of a company, a second contract of the session, the automatic closing of the
''' fields' balance-sheet accounts, the exchange-difference funds' and deferred amounts' pages of
''' the year-end closing and the change of administrative office of postings that include a payslip.
''' </summary>
Public Class SvisteVarieTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    Private Const Conto = "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, @p3, @p4, @p5, 1)"

    ''' <summary>Geographic areas (AreeGeografiche): the first area of a company, its name typed and
    ''' its two offices picked (the second pick saves), is stored with id 1.</summary>
    <Fact>
    Public Sub LaPrimaAreaGeograficaSiSalvaColNumeroUno()
        Azienda.Sql(Ditta.Db, "insert into stati (DescStato) values (@p0)", "Kenya")
        Azienda.Sql(Ditta.Db, "update elencosedi set IdStato = (select max(IdStato) from stati)")
        Dim f = Apri("AreeGeografiche")
        Controllo(f, "DataArea").Text = "Africa Est"
        Dim messaggi = Azienda.ModaliChiuse(Sub()
                                                Scegli(f, "DataSede2", 1)
                                                Scegli(f, "DataSede3", 2)
                                            End Sub)
        Assert.Empty(messaggi)
        Dim r = Azienda.Sql(Ditta.Db, "select IdAreaGeo, IdSedePrincipale, IdSede from AreeGeografiche where Descrizione = @p0 and IdSede = 2", "Africa Est")
        Assert.Equal(1, r.Rows.Count)
        Assert.Equal({1, 1, 2}, r.Rows(0).ItemArray.Select(Function(v) CInt(v)))
    End Sub

    ''' <summary>Contracts (I_Contratto): two contracts entered one after the other in a session are
    ''' both posted, each under its own transaction.</summary>
    <Fact>
    Public Sub DueContrattiDiSeguitoSonoRegistratiEntrambi()
        Azienda.Sql(Ditta.Db, Conto, 600, "Crediti per contratti", "C.II.1.1", 52, "C.II.1", 3)
        Azienda.Sql(Ditta.Db, Conto, 610, "Contributi da enti", "A.1.1.1", 52, "A.1.1", 1)
        Azienda.Sql(Ditta.Db, "update progetti set IdDateStart = @p0, IdDateEnd = @p1 where ID = 10000002", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Dim f = Apri("I_Contratto")
        For Each n In {1, 2}
            Scegli(f, "DcProgetto", 10000002)
            Scegli(f, "ComboSedeAmm", 2)
            Controllo(f, "Data").Text = "15/03/2024"
            Controllo(f, "Description").Text = "Contratto " & n
            Azienda.Evento(Controllo(f, "Description"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
            Scegli(f, "DataCombo3", 1001)
            Controllo(f, "Contratto").Text = "1000"
            Controllo(f, "ContributoEf").Text = "1000"
            Scegli(f, "Data1", 600)
            Scegli(f, "Data3", 610)
            Clic(f, "Command1")
        Next
        Dim r = Azienda.Sql(Ditta.Db, "select Description, count(distinct numerotransazione), sum(eurodepositi), sum(europrelievi) from partitadoppia where Description like 'Contratto %' group by Description order by Description")
        Assert.Equal({"Contratto 1 1 1000 1000", "Contratto 2 1 1000 1000"}, r.Rows.Cast(Of DataRow).Select(Function(x) x(0) & " " & x(1) & " " & CDec(x(2)).ToString("0") & " " & CDec(x(3)).ToString("0")))
    End Sub

    ''' <summary>Automatic closing of the fields (ChiusuraPatrimonialiCAuto): Command9 loads the
    ''' closing table with the balances of a cash account that holds money on two projects; the
    ''' project's balance ticked in the grid, Command3 closes it to the NGO.</summary>
    <Fact>
    Public Sub LaChiusuraAutomaticaDeiCampiCaricaISaldiDaChiudere()
        Dim db = Ditta.Db
        Azienda.Sql(db, Conto, 350, "Transitorio patrimoniale", "Z.350", 52, "D.07", 2)
        Azienda.Sql(db, Conto, 360, "Transitorio economico", "Z.360", 52, "D.07", 1)
        Azienda.Sql(db, "insert into TabellaContiUtili (id, IDConto, Description) values (16, 350, @p0)", "Transitorio")
        Azienda.Sql(db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (10, 360, @p0)", "Transitorio")
        Azienda.Sql(db, Conto, 440, "Cassa campo", "C.IV.2.440", 31, "C.IV.1", 3)
        Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdGruppo, IDContatto, IdProgetto, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DValuta, AValuta) values (@p0, 1, @p1, @p1, @p2, 31, 0, 10000001, @p3, @p4, @p4, 1001, @p5, @p6, @p5, @p6, 0, 0)"
        For Each m In {New Object() {4401, 10000002, 2, 500}, New Object() {4402, 10000001, 1, 200}}
            Azienda.Sql(db, Riga, m(0), New Date(2024, 5, 10), 440, m(1), m(2), m(3), 0)
            Azienda.Sql(db, Riga, m(0), New Date(2024, 5, 10), 250, m(1), m(2), 0, m(3))
        Next
        Dim f = Apri("ChiusuraPatrimonialiCAuto")
        Assert.Equal("31/12/2024", Controllo(f, "Data").Text)
        Clic(f, "Command9")
        Dim r = Azienda.Sql(db, "select idprogettorendiconto, eurodepositi from [ChiusuraAutoOng" & CStr(Azienda.Campo("ApriDbSede", "NomePc")) & "] where idconto = 440 order by idprogettorendiconto")
        Assert.Equal({"10000001:200", "10000002:500"}, r.Rows.Cast(Of DataRow).Select(Function(x) x(0) & ":" & CDec(x(1)).ToString("0")))
        ' The grid shows them.
        Dim griglia = CType(Controllo(f, "DataGrid1"), DataGridView)
        Assert.Equal(2, griglia.Rows.Cast(Of DataGridViewRow).Count(Function(x) CStr(x.Cells("contoreport").Value) = "C.IV.2.440"))
        ' The project's row ticked in the grid is what Command3 closes to the NGO.
        griglia.CurrentCell = griglia.Rows.Cast(Of DataGridViewRow).First(Function(x) CInt(x.Cells("idprogettorendiconto").Value) = 10000002).Cells("Spunta")
        Azienda.Evento(griglia, "OnCellClick", New DataGridViewCellEventArgs(griglia.CurrentCell.ColumnIndex, griglia.CurrentCell.RowIndex))
        Controllo(f, "Descrizione").Text = "Chiusura automatica"
        Controllo(f, "DataReg").Text = "31/12/2024"
        Clic(f, "Command3")
        r = Azienda.Sql(db, "select idprogettorendiconto, sum(eurodepositi - europrelievi) from partitadoppia where idconto = 440 group by idprogettorendiconto order by 1")
        Assert.Equal({"10000001:700", "10000002:0"}, r.Rows.Cast(Of DataRow).Select(Function(x) x(0) & ":" & CDec(x(1)).ToString("0")))
    End Sub

    ''' <summary>Year-end closing (ChiusurPerFineEs), exchange-difference funds' page: Button22 clears the
    ''' page and its grid shows its columns, the debts and credits among them.</summary>
    <Fact>
    Public Sub IlFondoCambiAzzeratoMostraLeColonneDiDebitiECrediti()
        Dim f = Apri("ChiusurPerFineEs")
        Dim messaggi = Clic(f, "Button22")
        Dim griglia = CType(Controllo(f, "DataGridDiffC"), DataGridView)
        Assert.Empty(messaggi)
        Assert.Equal({"Crediti", "Crediti Euro", "Debiti", "Debiti Euro"}, griglia.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Name).Where(Function(n) n.StartsWith("Crediti") OrElse n.StartsWith("Debiti")))
    End Sub

    ''' <summary>Year-end closing (ChiusurPerFineEs), deferred amounts' page: once built (Button9),
    ''' Button8 clears it and lists the accounts to defer, a debt account and a credit account outside
    ''' the banks.</summary>
    <Fact>
    Public Sub IRateiERiscontiElencanoIContiDaRinviare()
        Azienda.Sql(Ditta.Db, Conto, 620, "Debiti diversi", "D.14.1", 52, "D.07", 2)
        Azienda.Sql(Ditta.Db, Conto, 630, "Crediti diversi", "C.II.5.1", 52, "C.II.5", 3)
        Dim f = Apri("ChiusurPerFineEs")
        Clic(f, "Button9")
        Assert.Empty(Clic(f, "Button8"))
        Dim conti = CType(Controllo(f, "CBRiscP"), ComboBox)
        Assert.Equal({"C.II.5.1 Crediti diversi", "D.14.1 Debiti diversi"}, conti.Items.Cast(Of Object).Select(Function(i) conti.GetItemText(i)).Where(Function(t) t.Contains("diversi")).OrderBy(Function(t) t))
    End Sub

    ''' <summary>Journal entry in currency (I_partita_doppia_ConValuta, opened from the accounting
    ''' menu): entering the contact box of a bank line, which no contact type uses, lists the
    ''' contacts.</summary>
    <Fact>
    Public Sub IlContattoDiUnaRigaDiBancaElencaIContatti()
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge) values (5100, @p0, '')", "Fornitore Bianchi")
        Dim f = Apri("I_partita_doppia_ConValuta")
        Controllo(f, "Data").Text = "15/03/2024"
        Controllo(f, "Data_report").Text = "15/03/2024"
        Dim contatti = CType(Controllo(f, "DataCombo2"), ComboBox)
        Dim messaggi = Azienda.ModaliChiuse(Sub()
                                                Scegli(f, "DCBItem", 100)
                                                Azienda.Evento(contatti, "OnEnter", EventArgs.Empty)
                                            End Sub)
        Assert.Empty(messaggi)
        Assert.Contains("Fornitore Bianchi ", contatti.Items.Cast(Of Object).Select(Function(i) contatti.GetItemText(i)))
    End Sub

    ''' <summary>Postings' review (MovimentiContoDR, opened by the postings' filter with Ctrl+O): the
    ''' ticked transaction moved to another administrative office takes its payslip rows along.</summary>
    <Fact>
    Public Sub IlCambioDiSedeAmministrativaValeAnchePerLaBustaPaga()
        Dim db = Ditta.Db
        Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdGruppo, IDContatto, IdProgetto, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DValuta, AValuta) values (930, 1, @p0, @p0, @p1, 31, 0, 10000001, 10000001, 1, 1, 1001, @p2, @p3, @p2, @p3, 0, 0)"
        Azienda.Sql(db, Riga, New Date(2024, 4, 27), 100, 0, 800)
        Azienda.Sql(db, Riga, New Date(2024, 4, 27), 250, 800, 0)
        Azienda.Sql(db, "insert into BustePaga2024 (NumeroTransazione, IdSede, IdSedeAmm, Ordine, Description) values (930, 1, 1, 0, @p0)", "Stipendio aprile")
        Azienda.Campo("VariabiliComuni", "Str_Filtri") = vbCrLf & " where P.NumeroTransazione = 930"
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "MovimentiContoDR", True))
        Dim f = Azienda.Maschera("MovimentiContoDR_14")
        Dim griglia = CType(Controllo(f, "DataGrid1"), DataGridView)
        Assert.Equal(2, griglia.Rows.Count)
        griglia.CurrentCell = griglia.Rows(0).Cells(griglia.Columns("Sel").Index)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(griglia, "OnKeyUp", New KeyEventArgs(Keys.Z Or Keys.Control)))
        Scegli(f, "DataCombo4", 2)
        Dim messaggi = Clic(f, "Command1")
        Assert.Empty(messaggi)
        Assert.Equal({2, 2}, Azienda.Sql(db, "select IdSedeAmm from partitadoppia where NumeroTransazione = 930").Rows.Cast(Of DataRow).Select(Function(x) CInt(x(0))))
        Assert.Equal(2, CInt(Azienda.Sql(db, "select IdSedeAmm from BustePaga2024 where NumeroTransazione = 930").Rows(0)(0)))
    End Sub
End Class
