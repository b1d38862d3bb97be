Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the badge reconciliation (M_ConciliaBadgeCosti, the summary of M_ConciliaBadge)
''' and the Extra ledger's posting (M_Partitadoppia_Extra).
''' </summary>
Public Class SvisteConciliaBadgeELibroExtraTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Real costs by badge (M_ConciliaBadgeCosti) with the period set on M_ConciliaBadge:
    ''' the badge's posting of an earlier year is not listed, only the one in the period.</summary>
    <Fact>
    Public Sub IlBadgeElencaSoloICostiDelPeriodo()
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro) values (5201, @p0, 'B.5.2', 'B.5.2', 10000001, 52, 'B.5', 4)", "Trasferte")
        Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdGruppo, IdValuta, idprogettorendiconto, IdSedeCompetenza, EuroDepositi, EuroPrelievi, ImportoDepositi, ImportoPrelievi, Badge, Seleziona) values (@p0, 1, @p1, @p1, 5201, 52, 1001, 10000001, 1, 40, 0, 40, 0, 'BX52', 0)"
        Azienda.Sql(Ditta.Db, Riga, 5210, New Date(2024, 3, 10))
        Azienda.Sql(Ditta.Db, Riga, 5211, New Date(2023, 1, 10))
        Azienda.Campo("VariabiliComuni", "P_Badge") = "BX52"
        Dim badge = Azienda.Maschera("M_ConciliaBadge")
        Controllo(badge, "DataInizio").Text = "01/01/2024"
        Controllo(badge, "DataFine").Text = "31/12/2024"
        Dim costi = Azienda.Maschera("M_ConciliaBadgeCosti")
        Azienda.ModaliChiuse(Sub() costi.Show())
        Dim griglia = CType(Controllo(costi, "DataGrid1"), DataGridView)
        Dim elencate = griglia.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("numerotransazione").Value)).ToList()
        costi.Close()
        Assert.Equal({5210}, elencate)
    End Sub

    ''' <summary>Real costs by badge grouped by account (Check1): ticking the account's row ticks the
    ''' badge's postings of the period only, not another badge's nor an earlier year's.</summary>
    <Fact>
    Public Sub LaSpuntaRaggruppataToccaSoloIlBadgeNelPeriodo()
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro) values (5202, @p0, 'B.5.3', 'B.5.3', 10000001, 52, 'B.5', 4)", "Alloggi")
        Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdGruppo, IdValuta, idprogettorendiconto, IdSedeCompetenza, EuroDepositi, EuroPrelievi, ImportoDepositi, ImportoPrelievi, Badge, Seleziona) values (@p0, 1, @p1, @p1, 5202, 52, 1001, 10000001, 1, 30, 0, 30, 0, @p2, 0)"
        Azienda.Sql(Ditta.Db, Riga, 5220, New Date(2024, 5, 10), "BX53")
        Azienda.Sql(Ditta.Db, Riga, 5221, New Date(2023, 5, 10), "BX53")
        Azienda.Sql(Ditta.Db, Riga, 5222, New Date(2024, 5, 11), "ALTRO")
        Azienda.Campo("VariabiliComuni", "P_Badge") = "BX53"
        Dim badge = Azienda.Maschera("M_ConciliaBadge")
        Controllo(badge, "DataInizio").Text = "01/01/2024"
        Controllo(badge, "DataFine").Text = "31/12/2024"
        Dim costi = Azienda.Maschera("M_ConciliaBadgeCosti")
        Azienda.ModaliChiuse(Sub() costi.Show())
        Azienda.Evento(Controllo(costi, "Check1"), "OnClick", EventArgs.Empty)
        Assert.True(CType(Controllo(costi, "Check1"), CheckBox).Checked)
        Dim griglia = CType(Controllo(costi, "DataGrid1"), DataGridView)
        Dim colonna = griglia.Columns("seleziona").Index
        griglia.CurrentCell = griglia.Rows(0).Cells(colonna)
        Azienda.Evento(griglia, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(colonna, 0, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
        costi.Close()
        Dim spuntate = Azienda.Sql(Ditta.Db, "select NumeroTransazione from partitadoppia where IDConto = 5202 and Seleziona <> 0")
        Assert.Equal({5220}, spuntate.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))))
    End Sub

    ''' <summary>The summary of a split transaction (M_ConciliaBadge, Command13): each row of the
    ''' summary keeps the description of its line (the column was left empty).</summary>
    <Fact>
    Public Sub IlRiepilogoDellaRipartizioneTieneLaDescrizione()
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro) values (9301, @p0, 'B.5.4', 'B.5.4', 10000001, 52, 'B.5', 4)", "Cancelleria")
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdGruppo, IdValuta, idprogettorendiconto, IdSedeCompetenza, EuroDepositi, EuroPrelievi, ImportoDepositi, ImportoPrelievi, Description) values (9302, 1, @p0, @p0, 9301, 52, 1001, 10000001, 1, 25, 0, 25, 0, @p1)", New Date(2024, 6, 3), "Carta e toner")
        Azienda.Sql(Ditta.Db, "insert into PartitaDoppiaRipartizioni (NumeroTransazione, IdSede, NumeroTransazioneOrigine, IdSedeOrigine) values (9302, 1, 9300, 1)")
        Azienda.Campo("Controlla_correzione_Buste", "N_transizioneRipartita") = 9300.0
        Azienda.Campo("Controlla_correzione_Buste", "Sede_PassaggioRipartita") = 1.0
        Dim badge = Azienda.Maschera("M_ConciliaBadge")
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(badge, "Command13"), "OnClick", EventArgs.Empty))
        Dim righe = Azienda.Sql("CoGeDatiTemp", "select Descrizione from RiepilogoRipartizioni where NumeroTransazione = 9302")
        Assert.Equal({"Carta e toner"}, righe.Rows.Cast(Of DataRow).Select(Function(r) Convert.ToString(r(0))))
    End Sub

    ''' <summary>The same summary hands back the shared recordset rrcd1 closed, so the form's next
    ''' save of a line (Salvataggio), which opens it, does not fail (it stayed open on the summary
    ''' table).</summary>
    <Fact>
    Public Sub IlRiepilogoDellaRipartizioneChiudeIlRecordset()
        Azienda.Campo("Controlla_correzione_Buste", "N_transizioneRipartita") = 9310.0
        Azienda.Campo("Controlla_correzione_Buste", "Sede_PassaggioRipartita") = 1.0
        Dim badge = Azienda.Maschera("M_ConciliaBadge")
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(badge, "Command13"), "OnClick", EventArgs.Empty))
        Assert.Equal(0, CInt(CallByName(Azienda.Campo("ModuliUniversali", "rrcd1"), "State", CallType.Get)))
    End Sub

    ''' <summary>Extra ledger's posting (M_Partitadoppia_Extra): a line in euro only, its foreign
    ''' amounts left empty, is saved with the exchange rate 1, not 0.</summary>
    <Fact>
    Public Sub UnaRigaExtraSoloInEuroTieneIlCambioUno()
        Azienda.Sql(Ditta.Db, "insert into partitadoppiaExtra (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdGruppo, IdValuta, idprogettorendiconto, IdSedeCompetenza, EuroDepositi, EuroPrelievi, ImportoDepositi, ImportoPrelievi, TassoCambio, Description) values (952, 1, @p0, @p0, 100, 31, 1001, 10000001, 1, 60, 0, 0, 0, 1, @p1)", New Date(2024, 4, 3), "Rimborso")
        Azienda.Campo("VariabiliComuni", "N_transizione") = 952
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000001.0
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "M_Partitadoppia_Extra", True))
        Dim f = Azienda.Maschera("M_Partitadoppia_Extra")
        Azienda.Evento(Controllo(f, "Description"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Assert.Empty(Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "Eurodepositi"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))))
        Assert.Equal(1D, CDec(Azienda.Sql(Ditta.Db, "select TassoCambio from partitadoppiaExtra where NumeroTransazione = 952").Rows(0)(0)))
    End Sub
End Class
