Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips of issue 40 in ValmeRio's forms: the head office's payslip entry, the budget's view, the
''' review of a locked posting, the Extra ledger's posting and the Excel imports and exports of the
''' Utilities.
''' </summary>
Public Class SvisteIssue40aTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Payslip entry at the head office (gestionebustepagadipendentiinserimento, the
    ''' journal menu's Command59): on opening it lists the employees and the projects.</summary>
    <Fact>
    Public Sub LaBustaPagaInSedeElencaDipendentiEProgetti()
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, IdTipoAnagrafica) values (4001, @p0, 3)", "Rossi Mario")
        Assert.Empty(Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "gestionebustepagadipendentiinserimento", True)))
        Dim f = Azienda.Maschera("Gestionebustepagadipendentiinserimento_14")
        Dim dipendenti = CType(Controllo(f, "DataCombo1"), ComboBox)
        Assert.Equal({"Rossi Mario"}, dipendenti.Items.Cast(Of Object).Select(Function(i) dipendenti.GetItemText(i)))
        Assert.Equal(2, CType(Controllo(f, "DcProgetto"), ComboBox).Items.Count)
    End Sub

    ''' <summary>Budget view (gestione_budgetVisualizza, the budget menu's ComBudget14) opened first in a
    ''' session: its grid shows the project's budget, approved and revised.</summary>
    <Fact>
    Public Sub LaVistaDelBudgetMostraIlBudgetDelProgetto()
        Azienda.Sql(Ditta.Db, "update progetti set Description = @p0 where ID = 10000001", "BudgetVista")
        Azienda.Chiama("funzioniSynchroTabelleStandard", "CreaTabellaBudget", "BudgetVista")
        Azienda.Sql(Ditta.Db, "insert into BudgetVista (IdConto, BudgetApproved, Revision1) values (100, 1000, 200)")
        Azienda.Campo("NomeTabellaBdg", "NomeTabellaBudget") = ""
        Dim menu = Apri("Avvio_budget")
        Scegli(menu, "DcProg1", 10000001)
        Clic(menu, "ComBudget14")
        Dim riga = CType(Controllo(Azienda.Maschera("Gestione_budgetVisualizza"), "DataGrid1"), DataGridView).Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("ContoReport").Value) = "C.IV.1.1")
        Assert.Equal("1000 200", CDec(riga.Cells("FirstBudget").Value).ToString("0") & " " & CDec(riga.Cells("Revisions").Value).ToString("0"))
    End Sub

    ''' <summary>Review of a posting (M_MovimentiMae, opened by Movimenti_Mae's double-click): a
    ''' posting whose Correzione is NULL, as the debit notes post it, opens unlocked.</summary>
    <Fact>
    Public Sub UnaRegistrazioneSenzaCorrezioneNonEBloccata()
        Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdValuta, idprogettorendiconto, IdSedeCompetenza, EuroDepositi, EuroPrelievi, ImportoDepositi, ImportoPrelievi, Correzione) values (940, 1, @p0, @p0, @p1, 1001, 10000001, 1, @p2, @p3, @p2, @p3, NULL)"
        Azienda.Sql(Ditta.Db, Riga, New Date(2024, 4, 2), 100, 0, 80)
        Azienda.Sql(Ditta.Db, Riga, New Date(2024, 4, 2), 250, 80, 0)
        Azienda.Campo("VariabiliComuni", "N_transizione") = 940
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "M_MovimentiMae", True))
        Assert.DoesNotContain(CStr(Azienda.Chiama("ModuleTraduzioni", "S_RcdLocked")), messaggi)
        Assert.True(Azienda.Visibile("M_MovimentiMae"))
    End Sub

    ''' <summary>Extra ledger's posting (M_Partitadoppia_Extra, opened by Movimenti_ContoExtra's
    ''' double-click): the line it opens on, its description retyped (Enter) and its amount
    ''' confirmed (Enter), is saved with the new description.</summary>
    <Fact>
    Public Sub LaDescrizioneDiUnaRigaExtraVieneSalvata()
        Azienda.Sql(Ditta.Db, "insert into partitadoppiaExtra (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdGruppo, IdValuta, idprogettorendiconto, IdSedeCompetenza, EuroDepositi, EuroPrelievi, ImportoDepositi, ImportoPrelievi, Description) values (950, 1, @p0, @p0, 100, 31, 1001, 10000001, 1, 60, 0, 60, 0, @p1)", New Date(2024, 4, 3), "Anticipo")
        Azienda.Campo("VariabiliComuni", "N_transizione") = 950
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000001.0
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "M_Partitadoppia_Extra", True))
        Dim f = Azienda.Maschera("M_Partitadoppia_Extra")
        Assert.Equal("Anticipo", Controllo(f, "Description").Text)
        Controllo(f, "Description").Text = "Anticipo a Rossi"
        Azienda.Evento(Controllo(f, "Description"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Assert.Empty(Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "Eurodepositi"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))))
        Assert.Equal("Anticipo a Rossi", CStr(Azienda.Sql(Ditta.Db, "select Description from partitadoppiaExtra where NumeroTransazione = 950").Rows(0)(0)))
    End Sub
End Class
