Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the account movement lists (Movimenti_conto_1, Movimenti_contoExtra,
''' Movimenti_Mae, Movimenti_DifferenzaCambi), on the company of Contabilita with its bank account
''' 100.
''' </summary>
Public Class SvisteMovimentiContoTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        For Each filtro In {"Id_Fornitore", "Id_FiltraP", "Id_FiltraC", "Id_FiltraA", "Id_FiltraI", "Id_Valuta", "Id_Progetto"}
            Azienda.Campo("VariabiliComuni", filtro) = 0.0
        Next
        Azienda.Campo("VariabiliComuni", "Id_conto") = 100.0
    End Sub

    ''' <summary>A line of the bank account 100 (table partitadoppia or partitadoppiaExtra).</summary>
    Private Sub Riga(tabella As String, numero As Integer, data As Date, euro As Decimal)
        Azienda.Sql(Ditta.Db, "insert into " & tabella & " (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdGruppo, IdValuta, IdProgetto, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, EuroDepositi, EuroPrelievi, ImportoDepositi, ImportoPrelievi, Description, Spunta) values (@p0, 1, @p1, @p1, 100, 31, 1001, 10000001, 10000001, 1, 1, @p2, 0, @p2, 0, @p3, 0)", numero, data, euro, "Versamento")
    End Sub

    Private Shared Function Righe(f As Form) As List(Of DataGridViewRow)
        Return CType(Controllo(f, "DataGrid1"), DataGridView).Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).ToList()
    End Function

    ''' <summary>The account's movements (Movimenti_conto_1, as MovimentiFiltri_Pd opens it) on a
    ''' computer whose name holds a hyphen list the account's lines (the copy into the computer's
    ''' TempMov named the table without brackets, failed, and the list stayed empty).</summary>
    <Fact>
    Public Sub IMovimentiDelContoSuUnPcColTrattinoSonoElencati()
        Riga("partitadoppia", 5401, New Date(2024, 5, 10), 70)
        Azienda.Campo("ApriDbSede", "NomePc") = "pc-uno"
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "movimenti_conto_1", True))
        Dim f = Azienda.Maschera("Movimenti_conto_1_14")
        Assert.Empty(messaggi)
        Assert.Contains(Righe(f), Function(r) CInt(r.Cells("NumeroTransazione").Value) = 5401)
    End Sub

    ''' <summary>The Extra ledger's movements from a start date after the balance date, the
    ''' previous balances asked for: the carry-forward row sums the earlier lines, before the
    ''' period's own (its query text was dropped).</summary>
    <Fact>
    Public Sub IlRiportoDelPeriodoPrecedenteApreLElencoExtra()
        Riga("partitadoppiaExtra", 5411, New Date(2024, 2, 10), 40)
        Riga("partitadoppiaExtra", 5412, New Date(2024, 3, 10), 25)
        Dim f = Apri("Movimenti_contoExtra")
        Controllo(f, "DataInizio").Text = "01/03/2024"
        Controllo(f, "DataFine").Text = ""
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "DataFine"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Assert.Equal({"0 40", "5412 25"}, Righe(f).Select(Function(r) CInt(r.Cells("NumeroTransazione").Value) & " " & CDec(r.Cells("EuroDepositi").Value).ToString("0")))
    End Sub

    ''' <summary>Movimenti_Mae on a project: it lists the project's lines of the account, and a
    ''' double-click on one opens its review M_MovimentiMae (text plus a number raised, and the
    ''' list stayed empty and the review shut).</summary>
    <Fact>
    Public Sub MovimentiMaeDiUnProgettoApreLaRegistrazione()
        Riga("partitadoppia", 5421, New Date(2024, 4, 12), 90)
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000001.0
        Dim f = Apri("Movimenti_Mae")
        Dim g = CType(Controllo(f, "DataGrid1"), DataGridView)
        Dim linea = Righe(f).Single(Function(r) CInt(r.Cells("NumeroTransazione").Value) = 5421)
        g.CurrentCell = linea.Cells("NumeroTransazione")
        Azienda.ModaliChiuse(Sub() Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty))
        Assert.True(Azienda.Visibile("M_MovimentiMae"))
    End Sub

    ''' <summary>The account's movements opened on a supplier: a click on the tabs keeps the
    ''' supplier's name as the new contact (it was looked up for id 0 and blanked).</summary>
    <Fact>
    Public Sub IlClicSulleSchedeTieneIlContatto()
        Azienda.Sql(Ditta.Db, "insert into tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe, IDConto, idconto1) values (9411, @p0, 100, 31)", "Fornitori")
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, IdTipoAnagrafica) values (9410, @p0, 9411)", "Cartoleria Verdi")
        Azienda.Campo("VariabiliComuni", "Id_Fornitore") = 9410.0
        Try
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "movimenti_conto_1", True))
            Dim f = Azienda.Maschera("Movimenti_conto_1_14")
            Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "SSTab1"), "OnClick", EventArgs.Empty))
            Assert.Equal("Cartoleria Verdi", Controllo(f, "DataCombo5").Text)
        Finally
            Azienda.Campo("VariabiliComuni", "Id_Fornitore") = 0.0
        End Try
    End Sub

    ''' <summary>The exchange differences' list with only the two dates filled keeps the lines
    ''' of the period (the date condition began with "and" after no where, the query failed and
    ''' the list kept every line).</summary>
    <Fact>
    Public Sub LeDifferenzeCambiSoloConLeDateFiltranoIlPeriodo()
        Riga("partitadoppia", 9401, New Date(2024, 5, 10), 30)
        Riga("partitadoppia", 9402, New Date(2024, 8, 10), 40)
        Dim prima = Azienda.Campo("VariabiliComuni", "NomeContabilità")
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "Partitadoppia"
        Try
            Dim f = Apri("Movimenti_DifferenzaCambi")
            Controllo(f, "DataInizio").Text = "01/05/2024"
            Controllo(f, "DataFine").Text = "31/05/2024"
            Clic(f, "Command6")
            Assert.Equal({9401}, Righe(f).Select(Function(r) CInt(r.Cells("NumeroTransazione").Value)).Where(Function(n) n = 9401 Or n = 9402))
        Finally
            Azienda.Campo("VariabiliComuni", "NomeContabilità") = prima
        End Try
    End Sub
End Class
