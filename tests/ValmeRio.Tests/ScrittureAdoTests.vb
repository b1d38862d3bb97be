Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Jobs whose recordsets write back what the user typed: new budget lines of a project (Dettaglio
''' conti) numbered one by one, a budget revision saved line by line, the year-end balance stored
''' in new rows, a staff contract's amounts typed the Italian way.
''' </summary>
Public Class ScrittureAdoTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Private Shared ReadOnly Preparate As New HashSet(Of String)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If Preparate.Add(ditta.Db) Then
            ' Two budget lines of the head office's project (expenses, mastro 4), its budget table
            ' and a revision date.
            Azienda.Sql(ditta.Db, "update progetti set Description = @p0, IdDateStart = @p1 where ID = 10000001", "BudgetProgettoOng", New Date(2024, 1, 1))
            Azienda.Chiama("funzioniSynchroTabelleStandard", "CreaTabellaBudget", "BudgetProgettoOng")
            For Each riga In {New Object() {300, "1.01", "Salari", 10000D}, New Object() {310, "2.01", "Affitti", 5000D}}
                Azienda.Sql(ditta.Db, "insert into conti (IdConto, ContoReport, NumeroConto, NomeConto, IdProgetto, IdMastro, IdSedeLocale) values (@p0, @p1, @p1, @p2, 10000001, 4, 1)", riga(0), riga(1), riga(2))
                Azienda.Sql(ditta.Db, "insert into BudgetProgettoOng (ID, IDConto, IDValuta, NumeroConto, NomeConto, ContoReport, BudgetApproved, BudgetProposal) values (10000001, @p0, 1001, @p1, @p2, @p1, @p3, @p3)", riga(0), riga(1), riga(2), riga(3))
            Next
            Azienda.Sql(ditta.Db, "insert into datereport (id, KindOfReport, IdData) values (10000001, 'Revision', @p0)", New Date(2024, 6, 30))
        End If
    End Sub

    ''' <summary>Picks the project in the budget menu, as the user does before a budget job.</summary>
    Private Shared Sub Progetto(menu As Form, id As Integer)
        Scegli(menu, "DcProg1", id)
        Azienda.Evento(Controllo(menu, "DcProg1"), "OnLeave", EventArgs.Empty)
    End Sub

    ''' <summary>Types the text (when given) into a field and presses Enter there.</summary>
    Private Shared Sub Invio(f As Form, campo As String, Optional testo As String = Nothing)
        If testo IsNot Nothing Then Controllo(f, campo).Text = testo
        Azienda.Evento(Controllo(f, campo), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
    End Sub

    ''' <summary>Budgets > Update Budget Items on the Nairobi project, two new lines under one title, then
    ''' closing the form, which saves them: each line gets an account id of its own.</summary>
    <Fact>
    Public Sub DueNuoveRigheDiBudgetHannoDueId()
        Azienda.Sql(Ditta.Db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, BudgetItem, Dettagli, Number1, IDMacro, category) values (61, 'B.7', @p0, 'B.7', @p0, 1, 4, 'C')", "Stipendi")
        Azienda.Sql(Ditta.Db, "update progetti set IdFinanziatore = 1, Description = @p0 where ID = 10000002", "BudgetPozziKenya")
        Azienda.Chiama("funzioniSynchroTabelleStandard", "CreaTabellaBudget", "BudgetPozziKenya")
        Dim menu = Apri("Avvio_budget")
        ' A title of the project's budget (the menu drops titles that no line uses when it opens).
        Azienda.Sql(Ditta.Db, "insert into contiTitoli (IdProgetto, IdTitolo, T1, DT1, BudgetItem, Titolo) values (10000002, 7, 'A', @p0, 'A', @p0)", "Personale")
        Progetto(menu, 10000002)
        Clic(menu, "Command7")
        Dim f = Azienda.Maschera("Dettaglio_conti")
        For Each riga In {New String() {"1", "Autista"}, New String() {"2", "Cuoco"}}
            Scegli(f, "DCTipoConto", 7)
            Invio(f, "Number", riga(0))
            Controllo(f, "Nomeconto").Text = riga(1)
            Azienda.ModaliChiuse(Sub() Scegli(f, "DCConti", 61))
        Next
        Azienda.ModaliChiuse(Sub() f.Close())
        Dim ids = Azienda.Sql(Ditta.Db, "select IdConto from conti where IdProgetto = 10000002 order by NomeConto").Rows.Cast(Of DataRow).Select(Function(r) r(0)).ToList()
        Assert.Equal(2, ids.Count)
        Assert.NotEqual(ids(0), ids(1))
    End Sub

    ''' <summary>Budgets > 1st Revision: 2.000,00 more on line 1.01, saved; line 2.01 of the project's
    ''' budget table keeps its own amounts.</summary>
    <Fact>
    Public Sub RevisioneCambiaSoloLaSuaRiga()
        Dim menu = Apri("Avvio_budget")
        Progetto(menu, 10000001)
        Clic(menu, "ComBudget3")
        Dim f = Azienda.Maschera("Revisione_budget")
        Dim g = CType(Controllo(f, "DataGrid1"), DataGridView)
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(1).Value) = "1.01").Cells(1)
        Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty)
        Invio(f, "Variazione", "2.000,00")
        Azienda.Evento(Controllo(f, "BudgetRev"), "OnEnter", EventArgs.Empty)
        Invio(f, "BudgetRev")
        Clic(f, "Command1")
        Dim righe = Azienda.Sql(Ditta.Db, "select ContoReport, NomeConto, BudgetApproved, Revision1, BudgetRevised1 from BudgetProgettoOng order by ContoReport")
        Assert.Equal({"1.01 Salari 10000 2000 12000", "2.01 Affitti 5000 0 5000"},
                     righe.Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1) & " " & CDec(r(2)).ToString("0") & " " & CDec(r(3)).ToString("0") & " " & CDec(r(4)).ToString("0")))
    End Sub

    ''' <summary>Year-end closing, "Memorizzo il bilancio": each account's movement of the period goes to
    ''' a new row of the detailed balance, added to the row's amount that nothing has set yet.</summary>
    <Fact>
    Public Sub ChiusuraMemorizzaIlBilancioDelPeriodo()
        For Each conto In {301, 302, 303, 304, 305}
            Azienda.Sql(Ditta.Db, "insert into TabellaContiUtili (ID, IDConto, Description) values (@p0, @p1, @p2)", conto - 300, conto, "Chiusura")
        Next
        For Each riga In {New Object() {400, 300, 0}, New Object() {100, 0, 300}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (900, 1, @p0, @p0, @p1, 52, 10000001, 10000001, 1001, @p2, @p3, @p2, @p3, @p4, 1, 1)", New Date(2024, 5, 10), riga(0), riga(1), riga(2), "Affitto")
        Next
        Dim f = Apri("ChiusuraBilancio")
        Controllo(f, "DataInizioPeriodo").Text = "01/01/2024"
        Invio(f, "DataDefinitiva", "31/12/2024")
        Clic(f, "Button15")
        Assert.Equal("100:-300 400:300", String.Join(" ", Azienda.Sql(Ditta.Db, "select IdConto, ParzialeEuroConto from BilancioRiassuntoDettagliato order by IdConto").Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & CDec(r(1)).ToString("0"))))
    End Sub

    ''' <summary>Staff contracts: a salary typed as 1.500,00 is stored as 1500.</summary>
    <Fact>
    Public Sub ContrattoSalvaIlSalarioScrittoAllItaliana()
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, IdTipoAnagrafica, Chiuso) values (51, @p0, 4, 0)", "Mario Rossi")
        Azienda.Sql(Ditta.Db, "insert into tipocontributo (IdTipoContributo, TipoContributo) values (1, @p0)", "Locale")
        Azienda.Sql(Ditta.Db, "insert into funzione (DescrizioneFunzione) values (@p0)", "Logista")
        Dim f = Apri("Personale")
        Scegli(f, "DcProgetto", 10000001)
        Scegli(f, "ComboSede", 1)
        Scegli(f, "DataCombo3", 51)
        Scegli(f, "DataCombo1", CInt(Azienda.Sql(Ditta.Db, "select IdFunzione from funzione").Rows(0)(0)))
        Scegli(f, "DataCombo2", 1)
        Scegli(f, "DCBItem", 300)
        Scegli(f, "DCValute", 1001)
        Invio(f, "DataStart", "01/01/2024")
        Invio(f, "DataFine", "31/12/2024")
        Invio(f, "salario", "1500")
        Assert.Equal("1.500,00", Controllo(f, "salario").Text)
        Clic(f, "Command2")
        Assert.Equal(1500, CInt(Azienda.Sql(Ditta.Db, "select Salario from personale where idContatto = 51").Rows(0)(0)))
    End Sub
End Class
