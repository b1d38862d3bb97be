Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the budget report exports of Per_ExcelBudget and Per_ExcelBudget_Selezione4, on the
''' company of Contabilita with project 10000001 numbered 9601.
''' </summary>
Public Class SvisteExcelBudgetReportTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        Azienda.Sql(ditta.Db, "update progetti set Number = '9601' where ID = 10000001")
    End Sub

    ''' <summary>Crea_Excel_BudgetReport on one TmpReport row: XRate, field 16 of the query, has its
    ''' title in column 17, Budget_1_1 is titled "Budget 1" in column 18 and the last field,
    ''' O_Contribution, "Contributo ONG" in column 54 (the titles sat one column left from column 17
    ''' and the last column had none).</summary>
    <Fact>
    Public Sub IlReportBudgetTitolaOgniColonnaSulSuoCampo()
        Dim importi = {"XRate"}.Concat(Enumerable.Range(0, 12).SelectMany(Function(k) {"Budget_", "Expenses_", "euroexpenses_"}.Select(Function(c) c & (k Mod 2 + 1) & "_" & (k \ 2 + 1)))).Concat({"O_Contribution"})
        Azienda.Sql(Ditta.Db, "CREATE TABLE TmpReport (ContoReport nvarchar(50) NULL, NomeConto nvarchar(50) NULL, IDValuta int NULL, PContribution float NULL, BudgetProposal float NULL, BudgetApproved float NULL, Revision1 float NULL, BudgetRevised1 float NULL, Revision2 float NULL, BudgetRevised2 float NULL, Revision3 float NULL, BudgetRevised3 float NULL, Revision4 float NULL, BudgetRevised4 float NULL, Revision5 float NULL, BudgetRevised5 float NULL, " & String.Join(", ", importi.Select(Function(c) c & " float NULL")) & ")")
        Azienda.Sql(Ditta.Db, "insert into TmpReport (ContoReport, NomeConto, IDValuta, XRate, Budget_1_1, O_Contribution) values ('A.1', @p0, 1001, 1, 100, 5)", "Pozzo")
        Azienda.Sql(Ditta.Db, "CREATE TABLE DateStampaBudget (" & String.Join(", ", "Number Location Kind Sedici Diciassette IdDateStart IdDateEnd Revision Rate Currency PContribution zero Undici dodici tredici quattordici quindici Uno Due Tre Quattro Cinque Sei Sette Otto Nove Dieci".Split(" "c).Select(Function(c) c & " nvarchar(50) NULL")) & ")")
        Azienda.Sql(Ditta.Db, "insert into DateStampaBudget (Number) values ('9601')")
        ' The job reads these tables through cnn, on the company's database.
        Dim cnn = Azienda.Campo("ModuliUniversali", "cnn")
        CallByName(cnn, "Open", CallType.Method, Azienda.Campo("ApriDbSede", "ConnServer") & "database=" & Ditta.Db)
        Azienda.Campo("ApriDbSede", "Stringa") = "Foglio1"
        ' The Save dialog opens on a folder of the test's own and is pressed as the user presses it.
        Dim cartella = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Ditta.Db & "9601")).FullName
        CType(Azienda.Campo("GestisciExcel", "CommonDialog1"), FileDialog).InitialDirectory = cartella
        Dim salva As New Timer With {.Interval = 1000}
        AddHandler salva.Tick, Sub()
                                   For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If d.Modal AndAlso d.AcceptButton IsNot Nothing AndAlso d.GetType().Name <> "MessageBoxForm" Then d.AcceptButton.PerformClick()
                                   Next
                               End Sub
        salva.Start()
        Try
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("Per_ExcelBudget", "Crea_Excel_BudgetReport"))
        Finally
            salva.Dispose()
            CallByName(cnn, "Close", CallType.Method)
        End Try
        Using libro As New ClosedXML.Excel.XLWorkbook(IO.Directory.GetFiles(cartella, "*.xlsx").Single())
            Dim foglio = libro.Worksheet("Foglio1")
            Assert.Equal("XRate|Budget 1|Contributo ONG", String.Join("|", {17, 18, 54}.Select(Function(c) foglio.Cell(6, c).GetString().Trim())))
        End Using
    End Sub

    ''' <summary>Crea_Excel_ReportUe with one currency and one level-A group of one account: the
    ''' group's total row fills the same columns as the grand total, Balance (9) and Budget Current
    ''' Period (11) among them, and leaves Amount per Unit (13) empty (from column 9 on its totals sat
    ''' one column left, under the ratios and the empty columns).</summary>
    <Fact>
    Public Sub IlTotaleDelGruppoAStaNelleColonneDelTotaleGenerale()
        Azienda.Sql(Ditta.Db, "CREATE TABLE UeReport9601 (category nvarchar(50) NULL, ContoReport nvarchar(50) NULL, nomeconto nvarchar(50) NULL, BudgetApproved float NULL, Revision float NULL, budgetrevised float NULL, BudgetP float NULL, SpesoPrima float NULL, Budget float NULL, Conteggio float NULL, Spesa float NULL, SpesaEuro float NULL, NonEleggibile float NULL)")
        Azienda.Sql(Ditta.Db, "insert into UeReport9601 values ('A', 'A.1', @p0, 100, 0, 100, 40, 10, 60, 2, 30, 30, 0)", "Pozzo")
        Dim prima = Azienda.Campo("VariabiliComuni", "Id_Progetto")
        ' As from the project's budget report form, open on the project.
        Azienda.Sql(Ditta.Db, "update progetti set IdDateStart = @p0, IdDateEnd = @p1, IdDateProroga = @p1 where ID = 10000001", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000001.0
        Apri("Gestione_BudgetReportAndSALExtra")
        Azienda.Chiama("GestisciExcel", "CreateExcel", "")
        Dim xl As Object = Azienda.Campo("GestisciExcel", "MyXl")
        Try
            Azienda.Campo("ModuliUniversali", "TblInput") = "select * from UeReport9601"
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("Per_ExcelBudget_Selezione4", "Crea_Excel_ReportUe", CStr(xl.Application.Worksheets(1).Name), 0, 2, Enumerable.Repeat(New Date(2024, 1, 1), 20).ToArray(), 1, New Double() {1001}))
            Dim totali = Enumerable.Range(1, 40).Where(Function(r) CStr(xl.Application.Cells.Item(r, 3).Value) Like "Grand Total*").ToList()
            Dim piene = Function(r As Integer) String.Join(" ", Enumerable.Range(1, 26).Where(Function(c) CStr(xl.Application.Cells.Item(r, c).Formula) <> ""))
            Assert.Equal(piene(totali.Last()), piene(totali.First()))
        Finally
            Azienda.Campo("VariabiliComuni", "Id_Progetto") = prima
            xl.Application.DisplayAlerts = False
            xl.Quit()
        End Try
    End Sub
End Class
