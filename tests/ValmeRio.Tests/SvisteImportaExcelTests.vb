Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the Excel imports (Per_excel), on the company of Contabilita.
''' </summary>
Public Class SvisteImportaExcelTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Utilities > Command3, import of postings (ImportaDaFileXlsPD, Importa_ExcelPD): a
    ''' row whose date is mistyped is left out, and the rows below it are still staged (they were
    ''' all lost).</summary>
    <Fact>
    Public Sub UnaDataErrataSaltaSoloLaSuaRiga()
        Dim file = IO.Path.Combine(IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Ditta.Db & "g")).FullName, "PN.xlsx")
        Using libro As New ClosedXML.Excel.XLWorkbook()
            Dim s = libro.AddWorksheet("PN")
            For Each r In {New Object() {5, New Date(2024, 3, 16), "Affitto"}, New Object() {6, "31/02/2024", "Luce"}, New Object() {7, New Date(2024, 3, 18), "Acqua"}}
                s.Cell(r(0), 2).Value = r(1)
                s.Cell(r(0), 4).Value = "ONG"
                s.Cell(r(0), 11).Value = r(2)
                s.Cell(r(0), 15).Value = 100
            Next
            libro.SaveAs(file)
        End Using
        Dim f = Azienda.Maschera("ImportaDaFileXlsPD")
        CType(f.GetType().GetProperty("OpenFileDialog1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), FileDialog).FileName = file
        Azienda.Campo("AbilitazioneUtente", "AB_Synchro") = True
        Salvando(Sub() Clic(Apri("Avvio_utilities"), "Command3"))
        Dim righe = Azienda.Sql(Ditta.Db, "select Description from ContabilitaProgettoXls order by ID").Rows
        Assert.Equal({"Affitto", "Acqua"}, righe.Cast(Of DataRow).Select(Function(x) CStr(x(0))))
    End Sub
End Class
