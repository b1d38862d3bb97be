Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The ledger and filter forms of ValmeRio on the company of Contabilita: each is opened as its hub
''' opens it (TreatForms.LoadForm) and its lists and views are read as a user sees them.
''' </summary>
Public Class MastriTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    <Fact>
    Public Sub EsportaInExcelApreConIContiEIFornitoriDaFiltrare()
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge) values (77, @p0, @p1)", "Fornitore Acqua", "B77")
        Dim f = Apri("EsportaInExcel")
        Dim fornitori = CType(Controllo(f, "DataContatti"), ComboBox)
        Assert.Contains(fornitori.Items.Cast(Of Object), Function(r) fornitori.GetItemText(r) = "Fornitore Acqua B77")
        Dim conti = CType(Controllo(f, "DataBItem"), ComboBox)
        CType(Controllo(f, "Option10"), RadioButton).Checked = True
        Assert.Contains(conti.Items.Cast(Of Object), Function(r) conti.GetItemText(r) = "Banca Roma C.IV.1.1")
        ' Choosing a supplier keeps it as the filter the form shows.
        Scegli(f, "DataContatti", 77)
        Assert.Equal("Fornitore Acqua B77", fornitori.Text)
    End Sub
End Class
