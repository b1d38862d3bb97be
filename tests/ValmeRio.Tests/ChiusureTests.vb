Imports System.Windows.Forms
Imports Xunit

''' <summary>The closing forms of the area "chiusure": the interim closing of a project's
''' receivable (ChiusuraProgettiUltima), the opening entries' review (Movimenti_Apertura) and the
''' closing of a contact's balances between projects (ChiusuraPatrimonialiC) and of a badge account's
''' balances (ChiusuraPatrimonialiBadge), opened from Avvio_contabilita; the projects' last report
''' (ProgettiRendiconto, opened by Avvio_budget).</summary>
Public Class ChiusureMaschereTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Private Shared ReadOnly Fatte As New HashSet(Of String)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If Fatte.Add(ditta.Db) Then
            Dim db = ditta.Db
            ' The co-financed project of Nairobi, its report dates, the receivable account (row 7 of
            ' TabellaContiUtili) and the donor's and other funds' accounts.
            Azienda.Sql(db, "update progetti set IdDateStart = @p0, IdDateEnd = @p1, IdDateProroga = @p1 where ID = 10000002", New Date(2024, 1, 1), New Date(2024, 12, 31))
            Azienda.Sql(db, "insert into AreaBilProgetti (Idprogetto, CoFin) values (10000002, 1)")
            Azienda.Sql(db, "insert into DateReport (ID, IdData, Periodo, KindOfReport) values (10000002, @p0, 1, 'Report')", New Date(2024, 6, 30))
            For Each conto In {New Object() {300, "Crediti progetti realizzati", "B.III.1"}, New Object() {320, "Apporto donor", "P.1"}, New Object() {330, "Altri fondi", "P.2"}}
                Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, 'D.07', 2, 1)", conto(0), conto(1), conto(2))
            Next
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (340, @p0, 'Z.340', 'Z.340', 10000001, 52, 'D.07', 5, 1)", "Apertura")
            Azienda.Sql(db, "delete from TabellaContiUtili where id in (1, 7)")
            ' A supplier owed 300 on the NGO project and owing 300 on Nairobi's, and the transit accounts of
            ' the closings (row 16 of TabellaContiUtili, row 10 of TabellaContiUtiliTransfersHq).
            Azienda.Sql(db, "insert into contatti (IdContatto, NomeSocietà) values (5000, @p0)", "Fornitore Uno")
            For Each conto In {New Object() {350, "Transitorio patrimoniale", "Z.350", 2}, New Object() {360, "Transitorio economico", "Z.360", 1}, New Object() {370, "Fornitori", "D.7.1", 2}}
                Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, 'D.07', @p3, 1)", conto(0), conto(1), conto(2), conto(3))
            Next
            Azienda.Sql(db, "delete from TabellaContiUtili where id = 16")
            Azienda.Sql(db, "insert into TabellaContiUtili (id, IDConto, Description) values (16, 350, @p0)", "Transitorio")
            Azienda.Sql(db, "delete from TabellaContiUtiliTransfersHq where id = 10")
            Azienda.Sql(db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (10, 360, @p0)", "Transitorio")
            For Each riga In {New Object() {10000001, 1, 0, 300}, New Object() {10000002, 2, 300, 0}}
                Azienda.Sql(db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdGruppo, IDContatto, IdProgetto, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi) values (700, 1, @p0, @p0, 370, 52, 5000, 10000001, @p1, @p2, @p2, 1001, @p3, @p4, @p3, @p4)", New Date(2024, 2, 10), riga(0), riga(1), riga(2), riga(3))
            Next
            ' Badges in use (row 9 of TabellaUilityConti), a badge account (ContiBadge) with 200 advanced to
            ' the badge B001, and the badge B002 of a second contact.
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (380, @p0, 'C.II.5', 'C.II.5', 10000001, 52, 'D.07', 2, 1)", "Anticipi al personale")
            Azienda.Sql(db, "insert into ContiBadge (idConto) values (380)")
            Azienda.Sql(db, "delete from TabellaUilityConti where id = 9")
            Azienda.Sql(db, "insert into TabellaUilityConti (id, Lunghezza, descrizione) values (9, 1, @p0)", "Usa Badge")
            Azienda.Sql(db, "insert into contatti (IdContatto, NomeSocietà, Badge) values (5001, @p0, 'B001')", "Mario Rossi")
            Azienda.Sql(db, "insert into contatti (IdContatto, NomeSocietà, Badge) values (5002, @p0, 'B002')", "Anna Bianchi")
            Azienda.Sql(db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdGruppo, IDContatto, Badge, IdProgetto, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DValuta, AValuta) values (600, 1, @p0, @p0, 380, 52, 0, 'B001', 10000001, 10000001, 1, 1, 1001, 200, 0, 200, 0, 0, 0)", New Date(2024, 3, 1))
            ' The project's receivable of the first half of 2024.
            Azienda.Sql(db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdProgetto, idprogettorendiconto, IdValuta, EuroDepositi, EuroPrelievi) values (800, 1, @p0, @p0, 300, 10000001, 10000002, 1001, 1000, 0)", New Date(2024, 3, 15))
            Azienda.Sql(db, "insert into TabellaContiUtili (id, IDConto, Description) values (1, 340, @p0)", "Apertura")
            Azienda.Sql(db, "insert into TabellaContiUtili (id, IDConto, Description) values (7, 300, @p0)", "Crediti progetti realizzati")
        End If
    End Sub

    ''' <summary>Fills the form as a user closing the project's first half does: project, closing date
    ''' (Enter loads the grid and the receivable from the books), registration date, receivable split between the
    ''' donor and the other funds.</summary>
    Private Function Chiusura(registrazione As String) As Form
        Dim f = Apri("ChiusuraProgettiUltima")
        Scegli(f, "DCProgettoL", 10000002)
        Assert.Equal("Pozzi Kenya", Controllo(f, "DCProgettoL").Text)
        Dim interim = CType(Controllo(f, "DCInterim"), ComboBox)
        Assert.Contains(interim.Items.Cast(Of Object), Function(i) interim.GetItemText(i).StartsWith("30/06/2024"))
        Controllo(f, "DataChiusura").Text = "30/06/2024"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "DataChiusura"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Controllo(f, "DataRegistrazione").Text = registrazione
        Scegli(f, "DCBItemD", 320)
        Controllo(f, "QuotaDonor").Text = "600"
        Scegli(f, "DcBitemAF", 330)
        Controllo(f, "QuotaAltriF").Text = "400"
        ' Enter on the last share totals them and enables the registration.
        Azienda.Evento(Controllo(f, "QuotaAltriF"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Assert.Equal("1.000,00", Controllo(f, "TotaledaReg").Text)
        Return f
    End Function

    <Fact>
    Public Sub LaChiusuraInterimRegistraCreditoEQuote()
        Dim f = Chiusura("30/06/2024")
        Assert.Equal("1.000,00", Controllo(f, "CreditoTotale").Text)
        Assert.Equal(1, CType(Controllo(f, "DataGrid5"), DataGridView).Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
        ' The partner's share box emptied posts no partner row (the donor's 600 was posted again).
        Controllo(f, "QuotaPl").Text = ""
        Clic(f, "Command1")
        Dim numero = Azienda.Sql(Ditta.Db, "select max(numerotransazione) from partitadoppia where idprogettorendiconto = 10000002 and DataTransazione = @p0", New Date(2024, 6, 30)).Rows(0)(0)
        ' The receivable leaves on credit; the donor's and the other funds' shares enter on debit.
        Assert.Equal("300:0-1000 320:600-0 330:400-0", Movimenti(numero))
    End Sub

    <Fact>
    Public Sub UnaRegistrazioneNelPeriodoChiusoNonRegistraLaChiusura()
        Dim righe = Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0)
        Dim f = Chiusura("15/06/2023")
        Dim messaggi = Clic(f, "Command1")
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WrongDate")), messaggi)
        Assert.Equal(righe, Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0))
    End Sub
    <Fact>
    Public Sub IlMenuMostraLeAperturedellEsercizio()
        ' The opening of the year 2024 (the books are closed on 31/12/2023): the bank against the
        ' opening account.
        For Each riga In {New Object() {100, 500, 0}, New Object() {340, 0, 500}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdProgetto, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IDContatto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description) values (900, 1, @p0, @p0, @p1, 10000001, 10000001, 1, 1, 0, 1001, @p2, @p3, @p2, @p3, @p4)", New Date(2024, 1, 1), riga(0), riga(1), riga(2), "Apertura")
        Next
        Clic(Apri("Avvio_contabilita"), "Button19")
        Assert.True(Azienda.Visibile("Movimenti_Apertura"))
        ' The balances to carry over, the opening account itself left out.
        Dim griglia = CType(Controllo(Azienda.Maschera("Movimenti_Apertura"), "DataGridSaldi"), DataGridView)
        Dim saldi = griglia.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells("ContoReport").Value & ":" & CDec(r.Cells("SaldoTot").Value).ToString("0"))
        Assert.Equal({"C.IV.1.1:500"}, saldi.ToArray())
    End Sub

    ''' <summary>ChiusuraPatrimonialiC as Avvio_contabilita's Command32 opens it (LoadForm; the designer
    ''' keeps that button hidden), the supplier's balances of the year loaded.</summary>
    Private Function Compensazione() As Form
        Dim f = Apri("ChiusuraPatrimonialiC")
        Scegli(f, "DCSede", 1)
        Scegli(f, "DataCombo2", 5000)
        Assert.Equal("Fornitore Uno", Controllo(f, "DataCombo2").Text)
        Assert.Equal(2, CType(Controllo(f, "DataGrid1"), DataGridView).Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
        Controllo(f, "Descrizione").Text = "Compensazione Fornitore Uno"
        Return f
    End Function

    <Fact>
    Public Sub LaChiusuraDiUnContattoEstingueISaldiSulTransitorio()
        Dim f = Compensazione()
        Controllo(f, "DataReg").Text = "31/12/2024"
        Dim messaggi = Clic(f, "Command1")
        Assert.Contains(messaggi, Function(m) m.StartsWith(CStr(Azienda.Chiama("ModuleTraduzioni", "S_InfoRegTra"))))
        ' Each balance is reversed on its project against the transit account, which nets to zero.
        Dim t = Azienda.Sql(Ditta.Db, "select idconto, idprogettorendiconto, sum(eurodepositi - europrelievi) from partitadoppia where Description = @p0 group by idconto, idprogettorendiconto order by idconto, idprogettorendiconto", "Compensazione Fornitore Uno")
        Assert.Equal("350:10000001:-300 350:10000002:300 370:10000001:300 370:10000002:-300", String.Join(" ", t.Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & r(1) & ":" & CDec(r(2)).ToString("0"))))
    End Sub

    <Fact>
    Public Sub LaChiusuraDiUnContattoNelPeriodoChiusoNonRegistra()
        Dim righe = Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0)
        Dim f = Compensazione()
        Controllo(f, "DataReg").Text = "15/06/2023"
        Dim messaggi = Clic(f, "Command1")
        Assert.Contains(messaggi, Function(m) m.StartsWith(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WrongDate"))))
        Assert.Equal(righe, Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub LaChiusuraBadgePassaIlSaldoAlNuovoBadge()
        Clic(Apri("Avvio_contabilita"), "Button11")
        Dim f = Azienda.Maschera("ChiusuraPatrimonialiBadge")
        Assert.True(Azienda.Visibile("ChiusuraPatrimonialiBadge"))
        Scegli(f, "DataCombo2", 380)
        Assert.Equal("C.II.5 Anticipi al personale", Controllo(f, "DataCombo2").Text)
        Assert.Equal(1, CType(Controllo(f, "DataGrid1"), DataGridView).Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
        Controllo(f, "Descrizione").Text = "Badge "
        Scegli(f, "DataCombo3", 5002)
        Controllo(f, "DataReg").Text = "31/12/2024"
        ' Ctrl+Z on the grid ticks every balance.
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "DataGrid1"), "OnKeyUp", New KeyEventArgs(Keys.Control Or Keys.Z)))
        Clic(f, "Command1")
        Dim t = Azienda.Sql(Ditta.Db, "select idconto, badge, sum(eurodepositi - europrelievi) from partitadoppia where idconto = 380 group by idconto, badge order by badge")
        Assert.Equal("380:B001:0 380:B002:200", String.Join(" ", t.Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & r(1) & ":" & CDec(r(2)).ToString("0"))))
    End Sub

    <Fact>
    Public Sub LUltimoRendicontoDiUnProgettoSiRegistraDallaSuaRiga()
        Dim f = Apri("ProgettiRendiconto")
        Dim griglia = CType(Controllo(f, "DataGrid1"), DataGridView)
        Dim riga = griglia.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("titolobreve").Value) = "Pozzi Kenya")
        griglia.CurrentCell = riga.Cells("titolobreve")
        Azienda.Evento(griglia, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal("Pozzi Kenya", Controllo(f, "progetto").Text)
        Controllo(f, "Data").Text = "30/06/2024"
        Controllo(f, "Number").Text = "1500"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "Number"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Dim t = Azienda.Sql(Ditta.Db, "select UltimoReport, dataRendiconto from progettitermine where ID = 10000002")
        Assert.Equal(1500D, CDec(Assert.Single(t.Rows)(0)))
        Assert.Equal(New Date(2024, 6, 30), CDate(t.Rows(0)(1)))
    End Sub
End Class
