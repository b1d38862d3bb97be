Imports System.IO
Imports Xunit

''' <summary>
''' Jobs of ValmeRio that stopped on a slip in the program's own code: the main menu's backup and
''' the budget lines that leaving a project's account details writes.
''' </summary>
Public Class SvisteTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>The main menu's Backup button (Avvio_1 Button1) writes the company's .bak, named
    ''' after the day, in C:\Coge\Backup.</summary>
    <Fact>
    Public Sub IlBackupDelMenuScriveIlFileDelGiorno()
        Dim cartella = "C:/coge/Backup"
        For Each vecchio In Directory.GetFiles(cartella, "Bck" & Ditta.Db & "_*.bak")
            File.Delete(vecchio)
        Next
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "avvio_1", True))
        Dim messaggi = Clic(Azienda.Maschera("Avvio_1"), "Button1")
        Assert.Equal({"Done!!"}, messaggi)
        Assert.Single(Directory.GetFiles(cartella, "Bck" & Ditta.Db & "_*.bak"))
    End Sub

    ''' <summary>Budgets > Update Budget Items opens the project's account details; leaving them and
    ''' saving gives the project's budget table a line for its budget account.</summary>
    <Fact>
    Public Sub LasciandoIlDettaglioContiIlBudgetHaLeSueRighe()
        Azienda.Sql(Ditta.Db, "update progetti set Description = @p0, IdFinanziatore = 1 where ID = 10000002", "BudgetKenya")
        Azienda.Sql(Ditta.Db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, Dettagli, BudgetItem, category, Number1, IDMacro) values (41, 'L01', @p0, @p0, 'L01', 'C', 1, 4)", "Personale")
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, IdMastro, IDTipoConto, FirstBudget, Revisions) values (300, @p0, 'L01.1', 'L01.1', 10000002, 41, 4, 1, 500, 0)", "Autista")
        Dim menu = Apri("avvio_budget")
        Scegli(menu, "DcProg1", 10000002)
        Clic(menu, "Command7")
        Dim dettaglio = Azienda.Maschera("Dettaglio_conti")
        Assert.Equal({CStr(Azienda.Chiama("ModuleTraduzioni", "S_Salvo"))}, Azienda.ModaliChiuse(Sub() dettaglio.Close()))
        Assert.Equal({300}, Azienda.Sql(Ditta.Db, "select idconto from BudgetKenya").Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))))
    End Sub
End Class
