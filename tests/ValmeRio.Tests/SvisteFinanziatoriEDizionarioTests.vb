Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the donors' register (E_finanziatori) and the French load of the
''' dictionary (Dialog): a new donor saved after one was picked for deletion took its row, and
''' the French load deleted every copy of a duplicated dictionary entry.
''' </summary>
Public Class SvisteFinanziatoriEDizionarioTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A donor used by a project, picked for deletion (Command3, answered Yes) and so
    ''' kept, then a new donor entered and saved (Button1): both donors are kept (the new one
    ''' overwrote the picked one, whose id the refused deletion left set).</summary>
    <Fact>
    Public Sub IlNuovoFinanziatoreNonSovrascriveQuelloNonCancellato()
        Azienda.Sql(Ditta.Db, "insert into finanziatore (idFinanziatore, Finanziatore, Type) values (7601, @p0, 'UE')", "Unione Europea")
        Azienda.Sql(Ditta.Db, "update progetti set IdFinanziatore = 7601 where ID = 10000002")
        Dim f = Apri("E_finanziatori")
        Dim g = CType(Controllo(f, "DataGrid1"), DataGridView)
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("Type").Value) = "UE").Cells(1)
        Dim si As New Timer With {.Interval = 200}
        AddHandler si.Tick, Sub()
                                For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                    If d.GetType().Name = "MessageBoxForm" Then
                                        d.DialogResult = DialogResult.Yes
                                        d.Close()
                                    End If
                                Next
                            End Sub
        si.Start()
        Try
            CType(Controllo(f, "Command3"), Button).PerformClick()
        Finally
            si.Dispose()
        End Try
        Controllo(f, "Finanziatore").Text = "Fondazione Nord"
        Controllo(f, "Tipo").Text = "FN"
        Clic(f, "Button1")
        Assert.Equal({"FN:Fondazione Nord", "UE:Unione Europea"}, Azienda.Sql(Ditta.Db, "select Type, Finanziatore from finanziatore where Type in ('UE', 'FN') order by Type").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)) & ":" & CStr(r(1))))
    End Sub

    ''' <summary>The French load (Command6) with a group's label entered twice in the dictionary:
    ''' one entry stays (every copy was deleted, for all languages).</summary>
    <Fact>
    Public Sub IlCaricamentoFranceseTieneUnaCopiaDelleVociDoppie()
        For i = 1 To 2
            Azienda.Sql(Ditta.Db, "insert into dizionario (NomeTabella, budgetitem, Italiano, Francese) values ('GruppiCoge', 'X.76', @p0, @p1)", "Spese viaggio", "Frais de voyage")
        Next
        Dim f = Apri("Dialog")
        Clic(f, "Command6")
        Assert.Equal({"Frais de voyage"}, Azienda.Sql(Ditta.Db, "select Francese from dizionario where budgetitem = 'X.76'").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
    End Sub
End Class
