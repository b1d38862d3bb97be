Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the movements' filter (MovimentiFiltri_Pd) and in the review of the opening
''' entries (Movimenti_Apertura), on the company of Contabilita.
''' </summary>
Public Class SvisteIntroitiEMovimentiAperturaTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Private Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, @p1, @p2, @p2, @p3, @p4, 10000001, 10000001, 1001, @p5, @p6, @p5, @p6, @p7, @p1, @p1)"

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Movements (MovimentiFiltri_Pd) of the income accounts, as the year-end closing's
    ''' list of projects' receivables opens it (F_FiltraInroiti), where only the income account
    ''' (TabellaContiUtiliTransfersHq 21) is set: the journal lists the lines of that account (the
    ''' condition began with OR when the donors' account was missing).</summary>
    <Fact>
    Public Sub GliIntroitiSiElencanoSenzaIlContoDeiDonatori()
        For Each r In {New Object() {100, 31, 700, 0}, New Object() {250, 52, 0, 700}}
            Azienda.Sql(Ditta.Db, Riga, 965, 1, New Date(2024, 6, 3), r(0), r(1), r(2), r(3), "Contributo")
        Next
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "Partitadoppia"
        Azienda.Campo("VariabiliComuni", "F_FiltraInroiti") = True
        Azienda.Campo("VariabiliComuni", "Id_conto") = 0.0
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0.0
        Try
            Dim f = Apri("MovimentiFiltri_Pd")
            Controllo(f, "DataInizio").Text = "01/06/2024"
            Controllo(f, "DataFine").Text = "30/06/2024"
            CType(Controllo(f, "Check15"), CheckBox).CheckState = CheckState.Checked
            Assert.Empty(Clic(f, "Command2"))
            Dim griglia = CType(Controllo(f, "DataGrid1"), DataGridView)
            Assert.Equal({250}, griglia.Rows.Cast(Of DataGridViewRow).Where(Function(x) Not x.IsNewRow AndAlso CInt(x.Cells("NumeroTransazione").Value) = 965).Select(Function(x) CInt(x.Cells("IdConto").Value)))
        Finally
            Azienda.Campo("VariabiliComuni", "F_FiltraInroiti") = False
        End Try
    End Sub

    ''' <summary>Opening entries removed (Movimenti_Apertura, list R): a tick on a line of
    ''' transaction 970 of Roma marks that transaction only, not transaction 970 of Nairobi (the
    ''' flag was set by number alone).</summary>
    <Fact>
    Public Sub LaSpuntaDiUnaRimossaNonMarcaLaStessaNumerazioneDiUnAltraSede()
        Dim db = Ditta.Db
        Azienda.Sql(db, "select * into partitadoppiaApertureCanc from partitadoppia where 1 = 0")
        For Each sede In {1, 2}
            For Each r In {New Object() {100, 31, 300, 0}, New Object() {200, 52, 0, 300}}
                Azienda.Sql(db, Riga.Replace("into partitadoppia", "into partitadoppiaApertureCanc"), 970, sede, New Date(2024, 1, 1), r(0), r(1), r(2), r(3), "Apertura")
            Next
        Next
        Dim f = Apri("Movimenti_Apertura")
        Dim griglia = CType(Controllo(f, "DataGridR"), DataGridView)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "DcContoR"), "OnKeyUp", New KeyEventArgs(Keys.Delete)))
        Dim roma = griglia.Rows.Cast(Of DataGridViewRow).First(Function(x) Not x.IsNewRow AndAlso CInt(x.Cells("IdSede").Value) = 1)
        griglia.CurrentCell = roma.Cells("Seleziona")
        Azienda.ModaliChiuse(Sub() Azienda.Evento(griglia, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(griglia.CurrentCell.ColumnIndex, roma.Index, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))))
        Dim segnate = Azienda.Sql(db, "select IdSede, count(*) from partitadoppiaApertureCanc where Seleziona = 1 group by IdSede")
        Assert.Equal({"1:2"}, segnate.Rows.Cast(Of DataRow).Select(Function(x) CInt(x(0)) & ":" & CInt(x(1))))
    End Sub
End Class
