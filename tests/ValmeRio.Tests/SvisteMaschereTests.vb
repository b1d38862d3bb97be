Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in ValmeRio's forms: the head office's payslip entry, the budget's view, the
''' review of a locked posting, the Extra ledger's posting and the Excel imports and exports of the
''' Utilities.
''' </summary>
Public Class SvisteMaschereTests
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

    ''' <summary>The workbook of an import (row 5 on), given to the import form's file dialog, and the
    ''' Utilities menu's button that opens that form clicked.</summary>
    Private Sub Importa(maschera As String, bottone As String, foglio As String, ParamArray celle() As Object)
        Dim file = IO.Path.Combine(IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Ditta.Db & "i")).FullName, foglio & ".xlsx")
        Using libro As New ClosedXML.Excel.XLWorkbook()
            Dim s = libro.AddWorksheet(foglio)
            For i = 0 To celle.Length - 1 Step 2
                s.Cell(5, CInt(celle(i))).Value = celle(i + 1)
            Next
            libro.SaveAs(file)
        End Using
        Dim f = Azienda.Maschera(maschera)
        CType(f.GetType().GetProperty("OpenFileDialog1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), FileDialog).FileName = file
        Azienda.Campo("AbilitazioneUtente", "AB_Synchro") = True
        Salvando(Sub() Clic(Apri("Avvio_utilities"), bottone))
    End Sub

    ''' <summary>Utilities > Command1, import of a project's bookkeeping: a row whose amount and date
    ''' are a real number and date is staged.</summary>
    <Fact>
    Public Sub LaContabilitaDiProgettoConImportiNumericiVieneImportata()
        Importa("ImportaDaFileXlsDaltalor", "Command1", "ContabilitaProgetto", 1, 1, 2, New Date(2024, 3, 15), 3, "Gasolio", 4, "B.7.1", 5, 120.5, 6, "Cassa", 7, "EUR")
        Dim r = Azienda.Sql(Ditta.Db, "select Description, Expenses, Date from [ContabilitaProgetto" & CStr(Azienda.Campo("ApriDbSede", "NomePc")) & "]")
        Assert.Equal({"Gasolio 120,50 15/03/2024"}, r.Rows.Cast(Of DataRow).Select(Function(x) String.Format("{0} {1:0.00} {2:dd/MM/yyyy}", x.ItemArray)))
    End Sub

    ''' <summary>Utilities > Command3, import of postings: a row whose date is a real date is
    ''' staged.</summary>
    <Fact>
    Public Sub LePrimeNoteConDateVereVengonoImportate()
        Importa("ImportaDaFileXlsPD", "Command3", "PN", 2, New Date(2024, 3, 16), 4, "ONG", 11, "Affitto", 15, 300)
        Dim r = Azienda.Sql(Ditta.Db, "select Description, ImportoDepositi, DataTransazione from ContabilitaProgettoXls")
        Assert.Equal({"Affitto 300,00 16/03/2024"}, r.Rows.Cast(Of DataRow).Select(Function(x) String.Format("{0} {1:0.00} {2:dd/MM/yyyy}", x.ItemArray)))
    End Sub

    ''' <summary>Utilities > Command9, export of a project's bookkeeping (PreparaFilesExcel, CmdExp):
    ''' the Attivita sheet heads the project's start and end dates.</summary>
    <Fact>
    Public Sub LEsportazioneDelProgettoScriveLaDataDiFine()
        Azienda.Sql(Ditta.Db, "update progetti set Description = @p0, IdDateStart = @p1, IdDateEnd = @p2 where ID = 10000002", "BudgetKenya", New Date(2024, 1, 1), New Date(2025, 6, 30))
        Clic(Apri("Avvio_utilities"), "Command9")
        Dim f = Azienda.Maschera("PreparaFilesExcel")
        Scegli(f, "DcProgetto", 10000002)
        Controllo(f, "TxtTesto").Text = "Esporta"
        Dim cartella = Salvando(Sub() Clic(f, "CmdExp"))
        Using libro As New ClosedXML.Excel.XLWorkbook(IO.Path.Combine(cartella, "Esporta.xlsx"))
            Assert.Equal({"Data Inizio 01/01/2024", " Data fine 30/06/2025"}, {libro.Worksheet("Attivita").Cell("C1").GetString(), libro.Worksheet("Attivita").Cell("D1").GetString()})
        End Using
    End Sub

    ''' <summary>Utilities > Command2, export of a branch's tables (PreparaFilesExecSede, CmdExp):
    ''' the Filtri sheet lists the open projects of the branch, not a closed one.</summary>
    <Fact>
    Public Sub LEsportazioneDellaSedeTralasciaIProgettiChiusi()
        Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso) values (10000009, @p0, 1, 1)", "Chiuso")
        Try
            Clic(Apri("Avvio_utilities"), "Command2")
            Dim f = Azienda.Maschera("PreparaFilesExecSede")
            Controllo(f, "TxtTesto").Text = "Sede"
            Dim cartella = Salvando(Sub() Clic(f, "CmdExp"))
            Using libro As New ClosedXML.Excel.XLWorkbook(IO.Path.Combine(cartella, "Sede.xlsx"))
                Assert.Equal({"ONG"}, libro.Worksheet("Filtri").Column(1).CellsUsed().Select(Function(c) c.GetString()))
            End Using
        Finally
            Azienda.Sql(Ditta.Db, "delete from progetti where ID = 10000009")
        End Try
    End Sub
End Class
