' Exports to Excel the paired postings of linked transactions where both sides sit on the same
' account but under different projects, and lets a double-click on the grid pass one row to a
' correction routine. The export opens a temporary workbook and builds a two-branch UNION query
' from the form's project, site and date controls. It writes headers and rows cell by cell, adds
' sum subtotals grouped on the first column, and saves under a new name. The double-click handler
' stores the grid's scroll position and current row in fields and stops if certain check boxes are
' ticked. Only when the row's SezIva cell is empty does it call Correggi_Contabilità, hiding the
' form unless Errore ends up set.
Option Strict Off
Option Explicit On

#Disable Warning
Imports Microsoft.Office.Interop
#Enable Warning
Partial Friend Class MovimentiFondi
    Inherits System.Windows.Forms.Form

    Private Sub CommandCBL9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandCBL9.Click

        Dim A As Integer
        Dim B As Integer
        Dim J As Integer
        Dim MemoCella As String
        ' Every later Cells, Range and Selection call goes through MyXl and xlSheet, so the
        ' workbook has to be opened and the sheet focused before any formatting or writing.
        MemoCella = NomeFolderTemp & "\" & "Mastri.xlsx"
        GetExcel(MemoCella)
        MyXl.Application.Visible = True

        MemoCella = "Mastri"
        FocusSheet(MemoCella)

        ' Selecting every cell makes both Selection.Font blocks below apply to the whole sheet.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()

        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        ' This second block also sets the size, so every cell ends up in 8-point Times New Roman.
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With


        ' The first branch reads from the P side: its project is [Pr Credito], the other posting's
        ' project is [Pr Debito], and the amount is P's deposits.
        sql = "SELECT     "
        sql = sql & vbCrLf & " TOP (100) PERCENT "
        sql = sql & vbCrLf & " PR.TitoloBreve AS [Pr Credito], "
        sql = sql & vbCrLf & " P.DataTransazione AS Data, "
        sql = sql & vbCrLf & " elencosedi.Città, "
        sql = sql & vbCrLf & " partitadoppiaCollegate.NumeroTransazione, "
        sql = sql & vbCrLf & " partitadoppiaCollegate.NumeroTransazione2, "
        sql = sql & vbCrLf & " valute.Descrizione As Curr, "
        sql = sql & vbCrLf & " P.ImportoDepositi AS Prestito, "
        sql = sql & vbCrLf & " P.EuroDepositi AS EuroCredito, "
        sql = sql & vbCrLf & " PR1.TitoloBreve AS [Pr Debito],"
        sql = sql & vbCrLf & " ES1.Città AS [Sede Credito], "
        sql = sql & vbCrLf & " ES2.Città AS [Sede Debito]"
        sql = sql & vbCrLf & " FROM         partitadoppiaCollegate INNER JOIN"
        ' P and P1 are joined on the same site and the same account, and the WHERE clause then
        ' keeps only pairs whose projects differ.
        sql = sql & vbCrLf & "                      partitadoppia AS P ON partitadoppiaCollegate.NumeroTransazione = P.NumeroTransazione AND partitadoppiaCollegate.IDSede = P.IdSede INNER JOIN"
        sql = sql & vbCrLf & "                      partitadoppia AS P1 ON partitadoppiaCollegate.IDSede = P1.IdSede AND partitadoppiaCollegate.NumeroTransazione2 = P1.NumeroTransazione AND "
        sql = sql & vbCrLf & "                      P.IDConto = P1.IDConto INNER JOIN"
        sql = sql & vbCrLf & "                      conti AS C1 ON P.IDConto = C1.IdConto INNER JOIN"
        sql = sql & vbCrLf & "                      conti AS C ON P1.IDConto = C.IdConto INNER JOIN"
        sql = sql & vbCrLf & "                      progetti AS PR1 ON P1.idprogettorendiconto = PR1.ID INNER JOIN"
        sql = sql & vbCrLf & "                      progetti AS PR ON P.idprogettorendiconto = PR.ID INNER JOIN"
        sql = sql & vbCrLf & "                      elencosedi ON partitadoppiaCollegate.IDSede = elencosedi.IdSede"
        sql = sql & vbCrLf & "                     INNER JOIN  valute ON P.IdValuta = valute.Id"
        sql = sql & vbCrLf & "                     INNER JOIN     elencosedi AS ES2 ON P1.IdSedeCompetenza = ES2.IdSede INNER JOIN"
        sql = sql & vbCrLf & "                      elencosedi AS ES1 ON P.IdSedeCompetenza = ES1.IdSede"
        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " (partitadoppiaCollegate.Form = N'TransfersHQCambiaValutaIE') "
        sql = sql & vbCrLf & " AND (NOT (P1.idprogettorendiconto = P.idprogettorendiconto)) "
        ' The account ID returned by F_ContoTransfers is concatenated straight into the SQL text.
        sql = sql & vbCrLf & " AND (P.IDConto = " & F_ContoTransfers() & ")"


        ' The optional project and site filters are added only when IsNt does not hold for the
        ' control values. Here they test P, while in the second branch they test P1.
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & "  and ("
            sql = sql & vbCrLf & " P.IDprogettorendiconto = " & C_Progetto
            sql = sql & vbCrLf & ")"

        End If

        If Not IsNt(C_SedeComp) Then
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " P.IDsedecompetenza = " & C_SedeComp
            sql = sql & vbCrLf & ")"

        End If



        ' With both dates the range is BETWEEN, which is inclusive. With only a start date, rows
        ' strictly after it are kept. With only an end date, rows up to it are kept (<=).
        If Not IsNt(DataInizio.Text) Then
            If Not IsNt(DataFine.Text) Then
                Stringa = "  and (p.datatransazione between "
                Stringa = Stringa & StringaData(CDate(DataInizio.Text)) & " and  "
                Stringa = Stringa & StringaData(CDate(DataFine.Text))
                Stringa = Stringa & ") "
            Else
                Stringa = " and (p.datatransazione > "
                ' Only the start-only case formats its date with MaggioreStringaData. The other
                ' two cases use StringaData.
                Stringa = Stringa & MaggioreStringaData(CDate(DataInizio.Text))
                Stringa = Stringa & ") "
            End If
            sql = sql & Stringa
        ElseIf Not IsNt(DataFine.Text) Then
            sql = sql & " and (p.datatransazione <= " & StringaData(CDate(DataFine.Text)) & ") "
        End If


        ' The second branch swaps roles. [Pr Credito] comes from P1's project, the site columns
        ' are swapped, and the amount is P1's net deposits. UNION takes column names from the
        ' first SELECT, so Debito values appear under Prestito. For example, deposits of 0 and
        ' withdrawals of 500 show as -500. UNION also drops rows that are identical across both
        ' branches.
        sql = sql & vbCrLf & " UNION"
        sql = sql & vbCrLf & " SELECT     "
        sql = sql & vbCrLf & " TOP (100) PERCENT"
        sql = sql & vbCrLf & " PR1.TitoloBreve AS [Pr Credito], "
        sql = sql & vbCrLf & " P.DataTransazione, "
        sql = sql & vbCrLf & " elencosedi_1.Città, "
        sql = sql & vbCrLf & " partitadoppiaCollegate.NumeroTransazione, "
        sql = sql & vbCrLf & " partitadoppiaCollegate.NumeroTransazione2, "
        sql = sql & vbCrLf & "  valute.Descrizione, "
        sql = sql & vbCrLf & " P1.ImportoDepositi - P1.ImportoPrelievi AS Debito, "
        sql = sql & vbCrLf & " P1.EuroDepositi - P1.EuroPrelievi AS EuroDebito, "
        sql = sql & vbCrLf & " PR.TitoloBreve AS [Pr Debito],"
        sql = sql & vbCrLf & " ES2.Città AS [Sede Credito], "
        sql = sql & vbCrLf & " ES1.Città AS [Sede Debito]"


        sql = sql & vbCrLf & " FROM         partitadoppiaCollegate  INNER JOIN"
        sql = sql & vbCrLf & "                       partitadoppia AS P ON partitadoppiaCollegate.NumeroTransazione = P.NumeroTransazione AND partitadoppiaCollegate.IDSede = P.IdSede INNER JOIN"
        sql = sql & vbCrLf & "                       partitadoppia AS P1 ON partitadoppiaCollegate.IDSede = P1.IdSede AND partitadoppiaCollegate.NumeroTransazione2 = P1.NumeroTransazione AND "
        sql = sql & vbCrLf & "                       P.IDConto = P1.IDConto INNER JOIN"
        sql = sql & vbCrLf & "                       conti AS C1 ON P.IDConto = C1.IdConto INNER JOIN"
        sql = sql & vbCrLf & "                       conti AS C ON P1.IDConto = C.IdConto INNER JOIN"
        sql = sql & vbCrLf & "                       progetti AS PR1 ON P1.idprogettorendiconto = PR1.ID INNER JOIN"
        sql = sql & vbCrLf & "                       progetti AS PR ON P.idprogettorendiconto = PR.ID INNER JOIN"
        sql = sql & vbCrLf & "                       elencosedi AS elencosedi_1 ON partitadoppiaCollegate.IDSede = elencosedi_1.IdSede"
        ' The currency here comes from P1, whereas the first branch takes it from P.
        sql = sql & vbCrLf & "                      INNER JOIN  valute ON P1.IdValuta = valute.Id"
        sql = sql & vbCrLf & "                      INNER JOIN     elencosedi AS ES2 ON P1.IdSedeCompetenza = ES2.IdSede INNER JOIN"
        sql = sql & vbCrLf & "                       elencosedi AS ES1 ON P.IdSedeCompetenza = ES1.IdSede"

        sql = sql & vbCrLf & "  WHERE     "
        sql = sql & vbCrLf & "  (partitadoppiaCollegate.Form = N'TransfersHQCambiaValutaIE') "
        sql = sql & vbCrLf & "  AND (NOT (P1.idprogettorendiconto = P.idprogettorendiconto)) "
        sql = sql & vbCrLf & "  AND (P.IDConto = " & F_ContoTransfers() & ")"

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & "   and ("
            sql = sql & vbCrLf & "  P1.IDprogettorendiconto = " & C_Progetto
            sql = sql & vbCrLf & " )"
        End If

        If Not IsNt(C_SedeComp) Then
            sql = sql & vbCrLf & "  and"
            sql = sql & vbCrLf & "  ("
            sql = sql & vbCrLf & "  P1.IDsedecompetenza = " & C_SedeComp
            sql = sql & vbCrLf & " )"
        End If


        ' This repeats the date logic of the first branch, but applied to p1.datatransazione.
        If Not IsNt(DataInizio.Text) Then
            If Not IsNt(DataFine.Text) Then
                Stringa = " and (p1.datatransazione between "
                Stringa = Stringa & StringaData(CDate(DataInizio.Text)) & " and  "
                Stringa = Stringa & StringaData(CDate(DataFine.Text))
                Stringa = Stringa & ")"
            Else
                Stringa = " and (p1.datatransazione > "
                Stringa = Stringa & MaggioreStringaData(CDate(DataInizio.Text))
                Stringa = Stringa & ")"
            End If
            sql = sql & Stringa
        ElseIf Not IsNt(DataFine.Text) Then
            sql = sql & " and (p1.datatransazione <= " & StringaData(CDate(DataFine.Text)) & ")"
        End If

        ' The ORDER BY applies to the whole union and uses the first branch's aliases. Sorting on
        ' [Pr Credito] first keeps equal values together, which the grouping in the Subtotal call
        ' below depends on.
        sql = sql & vbCrLf & " ORDER BY [Pr Credito], [Pr Debito], Data"

        ' On Error Resume Next stays in force for the rest of the method, so any failing Excel
        ' call after this point is skipped without notice. If the query fails to open, the method
        ' leaves with the workbook open and nothing written.
        On Error Resume Next
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Err.Number <> 0 Then Exit Sub

        ' Row 1 receives the field names. B starts at 0, so the names fill columns 1 through
        ' Fields.Count, which is columns A to K for the 11 selected fields.
        A = 1
        For J = 0 To rrcd1.Fields.Count - 1
            B = B + 1
            MyXl.Application.Cells(A, B).Value = rrcd1.Fields(J).Name
        Next J

        ' Each record goes on the next row. B is reset so each value lands under its matching
        ' header.
        Do Until rrcd1.EOF
            J = 0
            B = 0
            A = A + 1
            MyXl.Application.Cells(A, 1).Select()
            For J = 0 To rrcd1.Fields.Count - 1
                B = B + 1
                MyXl.Application.Cells(A, B).Value = rrcd1.Fields(J).Value
            Next J
            rrcd1.MoveNext()
        Loop

        rrcd1.Close()

        MyXl.Application.Visible = True
        MyXl.Application.Cells.Select()
        MyXl.Application.Columns("A:K").Activate()
        ' AutoFit is applied to every column after all values are written, so the widths match the
        ' final contents.
        MyXl.Application.Cells.EntireColumn.AutoFit()
        MyXl.Application.Columns("G:K").Select()
        MyXl.Application.Columns("G:K").Activate()


        MyXl.Application.Columns("A:K").Select()
        MyXl.Application.Columns("A:K").Activate()
        ' Rows are grouped on column 1 ([Pr Credito]), and columns 7 and 8 are summed. With the
        ' select list, these are Prestito and EuroCredito. Each group gets a page break and a
        ' total row below it, and Replace overwrites any earlier subtotals.
        MyXl.Application.Selection.Subtotal(GroupBy:=1, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=New Object() {7, 8}, Replace_Renamed:=True, PageBreaks:=True, SummaryBelowData:=True)
        MyXl.Application.Visible = False

        ' The workbook is saved under this name after Excel has been hidden.
        MemoCella = "BLines_Comparison"
        SalvaXls(MemoCella)

    End Sub


    ''' <summary>
    ''' Double-clicking a grid row hands that row's transaction to Correggi_Contabilità, but only
    ''' when no blocking check box is ticked and the row's SezIva cell is empty.
    ''' </summary>
    Private Sub DataGridCBL_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGridCBL.DoubleClick

        If IsNt(DataGridCBL.Rows.Count) Then Exit Sub
        On Error Resume Next
        ' The scroll position and row index are captured before the check-box tests, so they are
        ' recorded even when the handler stops there.
        PosStart1 = DataGridCBL.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGridCBL.CurrentRow.Index


        ' Ticking any one of these boxes, or any of the three tested next, turns off the
        ' double-click action.
        If CheckCBL71.CheckState = System.Windows.Forms.CheckState.Checked Then Exit Sub
        If CheckCBL72.CheckState = System.Windows.Forms.CheckState.Checked Then Exit Sub
        If CheckCBL73.CheckState = System.Windows.Forms.CheckState.Checked Then Exit Sub
        If CheckBL74.CheckState = System.Windows.Forms.CheckState.Checked Then Exit Sub

        If CheckCBL49.CheckState = System.Windows.Forms.CheckState.Checked Or CheckCBL50.CheckState = System.Windows.Forms.CheckState.Checked Or CheckCBL51.CheckState = System.Windows.Forms.CheckState.Checked Then
            Exit Sub
        End If

        If Not IsNt(DataGridCBL.Rows.Count) Then
            On Error Resume Next


            PosStart1 = DataGridCBL.FirstDisplayedScrollingRowIndex
            ' PosDgv1 is reset to 0 so that it stays 0 when there is no current row.
            PosDgv1 = 0
            If DataGridCBL.CurrentRow Is Nothing Then Exit Sub


            PosDgv1 = DataGridCBL.CurrentRow.Index

            ' The row's numerotransazione and idsede values are placed in fields before the
            ' correction routine is called.
            N_transizione = DataGridCBL.Rows(DataGridCBL.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGridCBL.Rows(DataGridCBL.CurrentRow.Index).Cells("idsede").Value
            ' Only rows whose SezIva cell is empty per IsNt go on to the correction.
            If IsNt(DataGridCBL.Rows(DataGridCBL.CurrentRow.Index).Cells("SezIva").Value) Then
                ' Close_rrcd runs before the correction routine is called.
                Close_rrcd()
                Me.Cursor = System.Windows.Forms.Cursors.AppStarting
                ' Errore is cleared first so that a value left over from an earlier run cannot
                ' keep the form open. If the routine sets it, the form stays visible. Otherwise
                ' the form is hidden.
                Errore = False
                Call Correggi_Contabilità()
                Me.Cursor = System.Windows.Forms.Cursors.Default
                If Errore Then Exit Sub
                Me.Hide()
            End If


        End If


    End Sub

End Class
