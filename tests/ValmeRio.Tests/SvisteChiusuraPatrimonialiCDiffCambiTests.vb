Imports System.Data
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the closings of balances: the closing of a contact's balances between
''' projects (ChiusuraPatrimonialiC), whose grid hid the project's title and whose check of the
''' registration date took a project left over from elsewhere instead of each ticked balance's
''' own project, and the closing of the exchange differences (ChiusuraDiffCambi), whose load
''' took the postings without a contact of any date and account.
''' </summary>
Public Class SvisteChiusuraPatrimonialiCDiffCambiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        ContiTransitori()
        ' A suppliers' ledger.
        If Azienda.Sql(Ditta.Db, "select IdConto from conti where IdConto = 7470").Rows.Count = 0 Then
            Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (7470, @p0, 'D.7.4', 'D.7.4', 10000001, 52, 'D.07', 2, 1)", "Fornitori")
        End If
    End Sub

    Private Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdGruppo, IDContatto, IdProgetto, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi) values (@p0, 1, @p1, @p1, @p2, 52, @p3, 10000001, @p4, 1, 1, @p5, @p6, @p7, @p8, @p9)"

    ''' <summary>A supplier owed 300 on the NGO and owing 300 on Pozzi Kenya, whose books are locked
    ''' up to 31/12/2024: his balances are listed with their project's title (its column was
    ''' hidden with the ids), closing them without a registration date asks for it (the date's
    ''' conversion failed out of the button's handler), and closing them on that date is refused,
    ''' naming the project, and posts nothing (the check took the project in Id_Progetto, so the
    ''' balance of the locked project was closed).</summary>
    <Fact>
    Public Sub LaChiusuraDiUnContattoControllaIlProgettoDiOgniSaldo()
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà) values (7400, @p0)", "Fornitore 74")
        Azienda.Sql(Ditta.Db, Riga, 7401, New Date(2024, 2, 10), 7470, 7400, 10000001, 1001, 0, 300, 0, 300)
        Azienda.Sql(Ditta.Db, Riga, 7401, New Date(2024, 2, 10), 7470, 7400, 10000002, 1001, 300, 0, 300, 0)
        Azienda.Sql(Ditta.Db, "update progetti set IdDate = @p0 where ID = 10000002", New Date(2024, 12, 31))
        Dim righe = Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0)
        Dim f = Apri("ChiusuraPatrimonialiC")
        Scegli(f, "DCSede", 1)
        Scegli(f, "DataCombo2", 7400)
        Assert.True(CType(Controllo(f, "DataGrid1"), DataGridView).Columns("titolobreve").Visible)
        Controllo(f, "Descrizione").Text = "Compensazione Fornitore 74"
        ' Without a registration date the closing asks for it.
        Controllo(f, "DataReg").Text = ""
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WrongDate")), Clic(f, "Command1"))
        Controllo(f, "DataReg").Text = "31/12/2024"
        Dim messaggi = Clic(f, "Command1")
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WrongDate")) & " Pozzi Kenya", messaggi)
        Assert.Equal(righe, Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0))
    End Sub

    ''' <summary>A bank in KES, without contact, whose 100 KES came in at 90 € and went out at 95 €
    ''' in 2024 and that received 50 KES more in 2025: the exchange differences up to 31/12/2024
    ''' list its 5 € (the 2025 posting, let in past the date by the test on the contact, made its
    ''' currency balance nonzero, so the bank was left out).</summary>
    <Fact>
    Public Sub LeDifferenzeCambioPrendonoSoloIMovimentiDelPeriodo()
        For Each m In {New Object() {7411, New Date(2024, 3, 1), 100, 0, 90, 0}, New Object() {7412, New Date(2024, 4, 1), 0, 100, 0, 95}, New Object() {7413, New Date(2025, 2, 1), 50, 0, 45, 0}}
            Azienda.Sql(Ditta.Db, Riga, m(0), m(1), 110, DBNull.Value, 10000001, 1002, m(2), m(3), m(4), m(5))
        Next
        Dim f = Apri("ChiusuraDiffCambi")
        Controllo(f, "Data").Text = "31/12/2024"
        ' The balances without contact are those of the unticked Check3, which reloads them.
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "Check3"), "OnClick", EventArgs.Empty))
        Dim r = Azienda.Sql(Ditta.Db, "select eurodepositi, europrelievi from [ChiusuraAutoOng" & CStr(Azienda.Campo("ApriDbSede", "NomePc")) & "] where idconto = 110")
        Assert.Equal({"0-5"}, r.Rows.Cast(Of DataRow).Select(Function(x) CDec(x(0)).ToString("0") & "-" & CDec(x(1)).ToString("0")))
    End Sub
End Class
