Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' On a new company made by the schema builder and Files\Azienda.sql's settings rows (AziendaNuova),
''' with the offices, projects and accounts of Contabilita and a cost account: the journal entry and
''' the offices' balances that the account classes and the balance order give.
''' </summary>
Public Class PrimaNotaNuovaAziendaTests
    Inherits Contabilita
    Implements IClassFixture(Of AziendaNuova)

    Public Sub New(ditta As AziendaNuova)
        MyBase.New(ditta)
        If Azienda.Sql(ditta.Db, "select * from conti where IdConto = 400").Rows.Count = 0 Then
            Azienda.Sql(ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (400, @p0, 'B.7.1', 'B.7.1', 10000001, 52, 'B.7', 4, 1)", "Affitti")
        End If
    End Sub

    ''' <summary>Book-Keeping > journal entry (I_partita_doppia_ConValuta): a rent paid from the bank,
    ''' one line each confirmed with Enter, saved with Command1.</summary>
    <Fact>
    Public Sub LaPrimaNotaRegistraLeRighe()
        Dim f = Apri("I_partita_doppia_ConValuta")
        Controllo(f, "Data").Text = "15/03/2024"
        Scegli(f, "DcProgetto", 10000001)
        Controllo(f, "Data_report").Text = "15/03/2024"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "Data_report"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Scegli(f, "DataCombo3", 1001)
        For Each riga In {New String() {"400", "Eurodepositi"}, New String() {"100", "Europrelievi"}}
            Azienda.ModaliChiuse(Sub()
                                     Scegli(f, "DCBItem", CInt(riga(0)))
                                     Controllo(f, "Description").Text = "Affitto marzo"
                                     Controllo(f, riga(1)).Text = "250"
                                     Azienda.Evento(Controllo(f, riga(1)), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
                                 End Sub)
        Next
        Clic(f, "Command1")
        Assert.Equal("100:0-250 400:250-0", Movimenti(Ultima()))
    End Sub

    ''' <summary>Book-Keeping (Avvio_contabilita) lists the offices' balances of the year after the
    ''' books' closing (VisualizzaSedi, over ControllaSedi's join of the accounts' class to
    ''' OrdineBilancio): Nairobi's rent paid from its bank shows.</summary>
    <Fact>
    Public Sub LeSediMostranoIlSaldoDellAnno()
        For Each riga In {New Object() {400, 100, 0}, New Object() {110, 0, 100}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (970, 1, @p0, @p0, @p1, 52, 10000002, 10000002, 1001, @p2, @p3, @p2, @p3, @p4, 2, 2)", New Date(2024, 4, 5), riga(0), riga(1), riga(2), "Affitto Nairobi")
        Next
        Dim griglia = CType(Controllo(Apri("Avvio_contabilita"), "DataGrid1"), DataGridView)
        Assert.Contains("Nairobi:100", griglia.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(0).Value) & ":" & CDec(r.Cells(1).Value).ToString("0")))
    End Sub
End Class
