Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the account movements (Movimenti_conto_1), the transfers' ledger
''' (Movimenti_mastri_trasf) and the project's first date (F_DataMinProgetto), on the company of
''' Contabilita with its bank accounts 100 and 110 and the transfers account 200.
''' </summary>
Public Class SvisteMovimentiContoEMastriTrasfTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Private Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 1, @p1, @p1, @p2, 31, 10000001, 10000001, 1001, @p3, @p4, @p3, @p4, @p5, 1, 1)"

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    Private Shared Function Righe(f As Form) As List(Of DataGridViewRow)
        Return CType(Controllo(f, "DataGrid1"), DataGridView).Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).ToList()
    End Function

    ''' <summary>The bank's movements searched for "Affitto", then Ctrl+Z (flag all): only the
    ''' rent listed is flagged, not the stationery the search hides (the update left out the search
    ''' text, and a later change of report date moved the hidden rows too).</summary>
    <Fact>
    Public Sub CtrlZSpuntaSoloLeRigheElencate()
        For Each filtro In {"Id_Fornitore", "Id_FiltraP", "Id_FiltraC", "Id_FiltraA", "Id_FiltraI", "Id_Valuta", "Id_Progetto"}
            Azienda.Campo("VariabiliComuni", filtro) = 0.0
        Next
        Azienda.Campo("VariabiliComuni", "Id_conto") = 100.0
        Azienda.Sql(Ditta.Db, Riga, 5601, New Date(2024, 5, 10), 100, 0, 80, "Affitto")
        Azienda.Sql(Ditta.Db, Riga, 5602, New Date(2024, 5, 11), 100, 0, 20, "Cancelleria")
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "movimenti_conto_1", True))
        Dim f = Azienda.Maschera("Movimenti_conto_1_14")
        Controllo(f, "Text1").Text = "Affitto"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "Text1"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "DataGrid1"), "OnKeyUp", New KeyEventArgs(Keys.Control Or Keys.Z)))
        Dim spuntate = Azienda.Sql(Ditta.Db, "select NumeroTransazione from [TempMov" & CStr(Azienda.Campo("ApriDbSede", "NomePc")) & "] where Sel = 1")
        Assert.Equal({5601}, spuntate.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))))
    End Sub

    ''' <summary>The transfers' ledger of a project from 1 March: the carried-forward row sums the
    ''' February transfer, 1000, and not the move of 50 between the banks nor the March transfer
    ''' (its conditions went into another string, and the row summed every line of the books).</summary>
    <Fact>
    Public Sub IlRiportoDeiTrasferimentiSommaITrasferimentiPrecedenti()
        For Each r In {New Object() {5701, 2, 100, 1000, 0}, New Object() {5701, 2, 200, 0, 1000}, New Object() {5702, 2, 100, 50, 0},
                       New Object() {5702, 2, 110, 0, 50}, New Object() {5703, 3, 100, 300, 0}, New Object() {5703, 3, 200, 0, 300}}
            Azienda.Sql(Ditta.Db, Riga, r(0), New Date(2024, CInt(r(1)), 10), r(2), r(3), r(4), "Invio fondi")
        Next
        Azienda.Sql(Ditta.Db, "insert into partitadoppiaCollegate (NumeroTransazione, IDSede, Form) values (5701, 1, 'TransfersInviaPR'), (5703, 1, 'TransfersInviaPR')")
        Dim f = Apri("Movimenti_mastri_trasf")
        Controllo(f, "DataInizio").Text = "01/03/2024"
        Azienda.ModaliChiuse(Sub() Scegli(f, "DataCombo1", 10000001))
        Clic(f, "Command5")
        Dim riporto = Righe(f).Single(Function(r) CInt(r.Cells("NumeroTransazione").Value) = 0)
        Assert.Equal(1000D, CDec(riporto.Cells("EuroDepositi").Value))
    End Sub

    ''' <summary>The first date of a project that started on 1 June and has a line of 1 February
    ''' and a line with no dates: 01/02/2024 (the undated line came first in the ascending order, and
    ''' the start date was returned).</summary>
    <Fact>
    Public Sub LaPrimaDataDelProgettoSaltaLeRigheSenzaData()
        Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport, IdDateStart) values (10000056, @p0, 1, 0, 1001, @p1)", "Scuola", New Date(2024, 6, 1))
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, IdConto, IdProgetto, EuroDepositi, DataReport, DataTransazione) values (5801, 1, 100, 10000056, 10, NULL, NULL), (5802, 1, 100, 10000056, 10, @p0, @p0)", New Date(2024, 2, 1))
        Dim prima = Azienda.Campo("VariabiliComuni", "NomeContabilità")
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "Partitadoppia"
        Try
            Assert.Equal("01/02/2024", CStr(Azienda.Chiama("NomeTabellaBdg", "F_DataMinProgetto", 10000056.0)))
        Finally
            Azienda.Campo("VariabiliComuni", "NomeContabilità") = prima
        End Try
    End Sub
End Class
