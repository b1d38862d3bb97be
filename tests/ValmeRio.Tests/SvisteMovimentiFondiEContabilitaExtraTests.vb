Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the funds' movements (MovimentiFondi) and in the extra ledger's movements
''' (MovimentiFiltri_PdExtra): a start date given without an end date, the project charges added
''' with no project chosen, the partial balances by project and the account reconciliation.
''' </summary>
Public Class SvisteMovimentiFondiEContabilitaExtraTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        For Each id In {"Id_Progetto", "Id_Valuta", "Id_SedeCompetenza", "Id_SedeAmm", "Id_Fornitore", "Id_gruppoMastro", "Id_conto"}
            Azienda.Campo("VariabiliComuni", id) = 0.0
        Next
        Azienda.Campo("VariabiliComuni", "N_Badge") = ""
    End Sub

    Private Const Riga = "insert into {0} (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 1, @p1, @p1, @p2, @p3, 10000001, 10000001, 1001, @p4, @p5, @p4, @p5, @p6, 1, 1)"

    ''' <summary>The funds' movements (MovimentiFondi) on the local bank, from 01/06/2024 with no end
    ''' date: the deposit of March is left out, the one of September is listed (both were).</summary>
    <Fact>
    Public Sub SoloLaDataDiInizioLimitaIMovimentiDeiFondi()
        Banca(5401, New Date(2024, 3, 10), 100)
        Banca(5402, New Date(2024, 9, 10), 200)
        Dim f = Fondi("CheckCBL75")
        Controllo(f, "DataInizio").Text = "01/06/2024"
        Clic(f, "CommandCBL2")
        Dim g = CType(Controllo(f, "DataGridCBL"), DataGridView)
        Assert.Equal({5402}, g.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow AndAlso {5401, 5402}.Contains(CInt(r.Cells("numerotransazione").Value))).Select(Function(r) CInt(r.Cells("numerotransazione").Value)).Distinct())
    End Sub

    ''' <summary>The funds' movements grouped by account (CheckCBL72) with the project charges
    ''' (CheckCBL68), no project chosen and only a start date, after a charge of 40 paid from the
    ''' bank: the charges' row gives 40 (the charges' half read the empty end date, and its
    ''' "and idmastro = 4" with no WHERE joined the last LEFT JOIN instead of filtering).</summary>
    <Fact>
    Public Sub GliOneriDiProgettoSenzaProgettoNeFineSiCaricano()
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (310, @p0, 'B.310', 'B.310', 10000001, 52, 'D.07', 4, 1)", "Spese progetto")
        Azienda.Sql(Ditta.Db, String.Format(Riga, "partitadoppia"), 5403, New Date(2024, 9, 12), 310, 52, 40, 0, "Spesa")
        Azienda.Sql(Ditta.Db, String.Format(Riga, "partitadoppia"), 5403, New Date(2024, 9, 12), 100, 31, 0, 40, "Spesa")
        Dim f = Fondi("CheckCBL75", "CheckCBL72", "CheckCBL68")
        Controllo(f, "DataInizio").Text = "01/06/2024"
        Clic(f, "CommandCBL2")
        Dim g = CType(Controllo(f, "DataGridCBL3"), DataGridView)
        Assert.Equal({"40"}, g.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow AndAlso CStr(r.Cells("Nomeconto").Value) = "Oneri Progetto").Select(Function(r) CDec(r.Cells("Euro").Value).ToString("0")))
    End Sub

    ''' <summary>The extra ledger's partial balances (Check13 from 01/03/2025) by project (Check10):
    ''' the grid is loaded, with no message (the query was sorted on a column the UNION does not
    ''' give).</summary>
    <Fact>
    Public Sub ISaldiParzialiPerProgettoSiCaricano()
        Azienda.Sql(Ditta.Db, String.Format(Riga, "partitadoppiaextra"), 5404, New Date(2025, 3, 5), 100, 31, 70, 0, "Versamento")
        Azienda.Sql(Ditta.Db, String.Format(Riga, "partitadoppiaextra"), 5404, New Date(2025, 3, 5), 110, 31, 0, 70, "Versamento")
        ' The balances list the groups by the class order that a new company's settings hold.
        Azienda.Sql(Ditta.Db, "insert into OrdineBilancio (Natura, IDMacroContiCoge, Ordine) select @p0, 3, 1 where not exists (select 1 from OrdineBilancio where IDMacroContiCoge = 3)", "Patrimonio Attivo")
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "PartitaDoppiaExtra"
        Dim f = Apri("MovimentiFiltri_PdExtra")
        Controllo(f, "DataInizio").Text = "01/03/2025"
        Controllo(f, "DataFine").Text = "31/03/2025"
        CType(Controllo(f, "Check10"), CheckBox).Checked = True
        CType(Controllo(f, "Check13"), CheckBox).Checked = True
        Clic(f, "Command2")
        Dim g = CType(Controllo(f, "DataGrid2"), DataGridView)
        Assert.Contains(g.Rows.Cast(Of DataGridViewRow), Function(r) Not r.IsNewRow AndAlso CStr(r.Cells("Progetto").Value) = "ONG")
    End Sub

    ''' <summary>The extra ledger's account reconciliation (Button3) of the banks' group, where one
    ''' transaction holds two equal deposits of 50: the Movimenti sheet lists both (one was
    ''' dropped as a duplicate).</summary>
    <Fact>
    Public Sub LaRiconciliazioneTieneDueRigheUguali()
        For Each r In {New Object() {100, 50, 0}, New Object() {100, 50, 0}, New Object() {110, 0, 100}}
            Azienda.Sql(Ditta.Db, String.Format(Riga, "partitadoppiaextra"), 5405, New Date(2025, 4, 8), r(0), 31, r(1), r(2), "Deposito doppio")
        Next
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "PartitaDoppiaExtra"
        Azienda.Campo("VariabiliComuni", "Id_gruppoMastro") = 31.0
        Dim f = Apri("MovimentiFiltri_PdExtra")
        Azienda.Campo("VariabiliComuni", "Id_gruppoMastro") = 0.0
        Controllo(f, "DataInizio").Text = "01/04/2025"
        Controllo(f, "DataFine").Text = "30/04/2025"
        Controllo(f, "DataConti").Text = "Banche"
        Dim cartella = Salvando(Sub() Clic(f, "Button3"))
        Dim file = IO.Directory.GetFiles(cartella, "Reconciliation_*.xlsx").Single()
        Using libro As New ClosedXML.Excel.XLWorkbook(file)
            Dim foglio = libro.Worksheet("Movimenti")
            Assert.Equal(2, foglio.RowsUsed().Count(Function(r) r.Cell(3).GetString() = "Deposito doppio" AndAlso r.Cell(7).GetString() = "50"))
        End Using
    End Sub

    ''' <summary>Transaction n of day: a deposit of importo on Roma's bank (100) and its counter-line.</summary>
    Private Sub Banca(n As Integer, giorno As Date, importo As Decimal)
        Azienda.Sql(Ditta.Db, String.Format(Riga, "partitadoppia"), n, giorno, 100, 31, importo, 0, "Deposito")
        Azienda.Sql(Ditta.Db, String.Format(Riga, "partitadoppia"), n, giorno, 210, 52, 0, importo, "Deposito")
    End Sub

    ''' <summary>Opens the funds' movements as Avvio_contabilita_Visualizzazioni does, on the books,
    ''' with only the named boxes ticked.</summary>
    Private Function Fondi(ParamArray spunte() As String) As Form
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "Partitadoppia"
        Dim f = Apri("MovimentiFondi")
        For Each c In f.Controls.Find("CheckCBL73", True).Concat(f.Controls.Find("CheckCBL71", True)).Concat(f.Controls.Find("CheckBL74", True))
            CType(c, CheckBox).Checked = False
        Next
        For Each c In spunte
            CType(Controllo(f, c), CheckBox).Checked = True
        Next
        Return f
    End Function
End Class
