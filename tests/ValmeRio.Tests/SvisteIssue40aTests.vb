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
End Class
