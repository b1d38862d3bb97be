Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the closing of the balance-sheet accounts (ChiusuraPatrimoniali): the
''' totals of an account with nothing on the NGO and a closing (Command10) run with no
''' registration date; and in the closing of the balances by office (ChiusuraPatrimonialiSedeAuto).
''' The account, a cash account, holds 500 on the Nairobi project and 300 on a second project of
''' Nairobi, and nothing on the NGO.
''' </summary>
Public Class SvisteChiusuraPatrimonialiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If Azienda.Sql(Ditta.Db, "select IdConto from conti where IdConto = 740").Rows.Count = 0 Then
            Const Conti = "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, @p3, @p4, @p5, 1)"
            ' The transit accounts the form asks for.
            Azienda.Sql(Ditta.Db, Conti, 350, "Transitorio patrimoniale", "Z.350", 52, "D.07", 2)
            Azienda.Sql(Ditta.Db, Conti, 360, "Transitorio economico", "Z.360", 52, "D.07", 1)
            Azienda.Sql(Ditta.Db, "insert into TabellaContiUtili (id, IDConto, Description) values (16, 350, @p0)", "Transitorio")
            Azienda.Sql(Ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (10, 360, @p0)", "Transitorio")
            Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport) values (10000003, @p0, 2, 0, 1001)", "Scuole Kenya")
            Azienda.Sql(Ditta.Db, Conti, 740, "Cassa 740", "C.IV.2.740", 31, "C.IV.1", 3)
            Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdGruppo, IDContatto, IdProgetto, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DValuta, AValuta) values (@p0, 1, @p1, @p1, @p2, @p3, 0, 10000001, @p4, 2, 2, 1001, @p5, @p6, @p5, @p6, 0, 0)"
            For Each r In {New Object() {7402, 10000002, 500}, New Object() {7403, 10000003, 300}}
                Azienda.Sql(Ditta.Db, Riga, r(0), New Date(2024, 5, 10), 740, 31, r(1), r(2), 0)
                Azienda.Sql(Ditta.Db, Riga, r(0), New Date(2024, 5, 10), 250, 52, r(1), 0, r(2))
            Next
        End If
    End Sub

    ''' <summary>Opens the form from the menu and chooses the account, whose balance loads ticked.</summary>
    Private Function Scelto() As Form
        Clic(Apri("Avvio_contabilita"), "Button17")
        Dim f = Azienda.Maschera("ChiusuraPatrimoniali")
        Scegli(f, "DataCombo2", 740)
        Return f
    End Function

    ''' <summary>The totals show 0.00 on the NGO and 800.00 on the projects, and the balance's project is
    ''' shown (the NGO's null sum threw, so neither total was set; the project column was hidden).</summary>
    <Fact>
    Public Sub UnContoSenzaMovimentiDellOngHaITotali()
        Dim f = Scelto()
        Assert.Equal(FormatNumber(0, 2, TriState.False), Controllo(f, "SaldoOng").Text)
        Assert.Equal(FormatNumber(800, 2, TriState.False), Controllo(f, "saldoProgetti").Text)
        Dim g = CType(Controllo(f, "DataGrid1"), DataGridView)
        Assert.True(g.Columns(18).Visible)
        Assert.False(g.Columns(21).Visible)
    End Sub

    ''' <summary>Command10 with no registration date says the date is wrong (the date was converted for
    ''' every balance before any check, and the click threw).</summary>
    <Fact>
    Public Sub SenzaDataDiRegistrazioneLaChiusuraLoDice()
        Dim f = Scelto()
        Controllo(f, "Descrizione").Text = "Chiusura 740"
        Controllo(f, "DataReg").Text = ""
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WrongDate")), Clic(f, "Command10"))
    End Sub

    ''' <summary>Closing by office (ChiusuraPatrimonialiSedeAuto), work table rebuilt (Command9) for
    ''' 2024: the Roma-Nairobi row of an account whose balance nets to zero comes ticked, that of an
    ''' account still holding 100 does not (the tick looked for a saldo column the table lacks, and
    ''' nothing was ticked).</summary>
    <Fact>
    Public Sub IlContoConSaldoZeroSiSpuntaDaSolo()
        Const Conti = "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 31, 'C.IV.1', 3, 1)"
        Azienda.Sql(Ditta.Db, Conti, 750, "Cassa 750", "C.IV.2.750")
        Azienda.Sql(Ditta.Db, Conti, 760, "Cassa 760", "C.IV.2.760")
        Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdGruppo, IDContatto, IdProgetto, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DValuta, AValuta) values (@p0, 1, @p1, @p1, @p2, 31, 0, 10000001, 10000001, @p3, 1, 1001, @p4, @p5, @p4, @p5, 0, 0)"
        Azienda.Sql(Ditta.Db, Riga, 7501, New Date(2024, 5, 10), 750, 2, 200, 0)
        Azienda.Sql(Ditta.Db, Riga, 7502, New Date(2024, 5, 11), 750, 1, 0, 200)
        Azienda.Sql(Ditta.Db, Riga, 7503, New Date(2024, 5, 10), 760, 2, 100, 0)
        Dim esercizio = Azienda.Campo("Funzioni_datadefinitiva", "Id_DataEsercizio")
        Azienda.Campo("Funzioni_datadefinitiva", "Id_DataEsercizio") = New Date(2024, 1, 1)
        Try
            Dim f = Apri("ChiusuraPatrimonialiSedeAuto")
            Controllo(f, "Data").Text = "31/12/2024"
            Clic(f, "Command9")
        Finally
            Azienda.Campo("Funzioni_datadefinitiva", "Id_DataEsercizio") = esercizio
        End Try
        Dim tabella = "[ChiusuraAutoOng" & Environment.MachineName.Split("."c)(0) & "]"
        Assert.Equal({"750:True", "760:False"}, Azienda.Sql(Ditta.Db, "select IDConto, Spunta from " & tabella & " where IDConto in (750, 760) order by IDConto").Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & CStr(r(1))))
    End Sub
End Class
