' Handles Button15 by opening a workbook from NomeFolderTemp, focusing its ExpForm sheet, querying
' this PC's closing table joined to its projects, sending the rows to the sheet from A5, and
' saving under a name that carries the end date's year.
Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        DataGridChiusuraEvdarex.Visible = True
        If DataGridChiusuraEvdarex Is Nothing Then Exit Sub
        Dim MySheet As String
        Dim NomeDelFile As String

        ' MySheet first holds the workbook path, then is reused for the sheet name.
        MySheet = NomeFolderTemp & "\ChiusuraBilancio.xlsx"
        GetExcel(MySheet)
        MyXl.Application.Visible = True
        MySheet = "ExpForm"
        FocusSheet(MySheet)
        sql = " SELECT"
        sql &= vbCrLf & "   PR.TitoloBreve "
        sql &= vbCrLf & " , Cofin "
        sql &= vbCrLf & " , OneriTotaliRegistrati"
        sql &= vbCrLf & " , OneriTotali "
        sql &= vbCrLf & " , QuotaDonor "
        sql &= vbCrLf & " , PR.QuotaOng  "
        sql &= vbCrLf & " , PR.QuotaTerzi  "
        sql &= vbCrLf & " , DebitoDonor "
        sql &= vbCrLf & " , ProventiDonor "
        sql &= vbCrLf & " , CreditoOng "
        sql &= vbCrLf & " , SCDebitoDonor "
        sql &= vbCrLf & " , SCCreditoDonor "
        sql &= vbCrLf & " , SCCreditoOng "
        sql &= vbCrLf & " , SaldoCEconomico "
        sql &= vbCrLf & " , SCProventiNoDonor "
        sql &= vbCrLf & " , SCProventiOngValorizzati "
        sql &= vbCrLf & " , RecuperoQuoteStruttura "
        sql &= vbCrLf & " , NuoviOneriCofin "
        ' The table name ends with NomePc, so NomePc "PC1" reads ChiusuraFEPC1.
        sql = sql & vbCrLf & " FROM  ChiusuraFE" & NomePc & " CC "
        ' The inner join drops closing rows whose IdProgetto matches no project.
        sql &= vbCrLf & " INNER Join Progetti PR on PR.Id = CC.IdProgetto "

        sql &= vbCrLf & " ORDER BY PR.TitoloBreve "

        ExportRsetInXls("A5", sql)
        ' Year converts the text to a date, so text that is not a date throws here.
        NomeDelFile = "ChiusuraBilancio_" & Year(DataFine.Text)
        SalvaXls(NomeDelFile)

    End Sub


End Class
