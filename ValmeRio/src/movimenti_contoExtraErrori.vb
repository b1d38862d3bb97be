''' <summary>
''' Shows, for the account in Id_ContoImport, the partitadoppia postings joined to their
''' partitadoppiaExtra rows, keeping only those whose extra row for the current project is missing
''' or carries a different eurodepositi, together with their balances. Load reads the account header
''' and fills the currency list, then calls Ridimensiona, the single reload path. Ridimensiona
''' rebuilds the grid SQL from the filter controls and the shared Id_ContoImport, Id_Progetto and
''' C_Valuta, binds the result, then calls Calcola_totali for the three balances and restores the
''' row saved in PosStart1 and PosDgv1. The filter controls, the clear button and the Ctrl+D delete
''' reload through Ridimensiona on click, commit or Enter. The grid can be exported to an Excel
''' sheet, and the captions are translated from Id_LinguaClient.
''' </summary>
Friend Class Movimenti_contoExtraErrori
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Euro totals filled by Calcola_totali: receipts are the summed EuroDepositi, payments the
    ''' summed Europrelievi, and Saldo_euro is their difference, shown in s_euro.
    ''' </summary>
    Dim Pagato_euro As Double
    Dim Ricevuto_euro As Double
    Dim Saldo_euro As Double

    ''' <summary>
    ''' Command used by Ridimensiona for the grid load; it is recreated from cs on each reload and
    ''' disposed once its reader has been consumed.
    ''' </summary>
    Dim Command01 As New SqlClient.SqlCommand
    ''' <summary>
    ''' Grid row index and first scrolled-in row index, captured on double click and key release, so
    ''' Ridimensiona can reselect the same row and scroll position after a reload.
    ''' </summary>
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    ''' <summary>
    ''' Keeps the SQL text of the last grid load.
    ''' </summary>
    Dim StringaExportDataGrid1 As String

    ''' <summary>
    ''' Local-currency totals from ImportoDepositi and ImportoPrelievi; Saldo_locale is receipts
    ''' minus payments and is shown in s_locale.
    ''' </summary>
    Dim Saldo_locale As Double
    Dim Ricevuto_locale As Double
    Dim Pagato_locale As Double

    ''' <summary>
    ''' Column counter for the width and read-only loops in Ridimensiona.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Totals of DareRendiconto and AvereRendiconto; Saldo_Report is their difference, shown in
    ''' S_report.
    ''' </summary>
    Dim DReport As Double
    Dim Saldo_Report As Double
    Dim AReport As Double
    ''' <summary>
    ''' Currency filter taken from DCValute; zero means no currency was chosen, and the clear button
    ''' and Delete in the currency box set it back to zero.
    ''' </summary>
    Dim C_Valuta As Double
    ''' <summary>
    ''' Start-date bounds worked out in the date filters; periodo is the day before the start, so a
    ''' strict greater-than comparison still includes the start day.
    ''' </summary>
    Dim InizioPeriodo As Date
    Dim periodo As Date

    Dim eurodare As Double
    Dim euroavere As Double
    ''' <summary>
    ''' Check1 adds its closing-transaction exclusion only to the totals query in Calcola_totali;
    ''' the grid is reloaded as well because Ridimensiona is the path that reaches the totals.
    ''' </summary>
    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
        Ridimensiona()

    End Sub

    ''' <summary>
    ''' Check2 switches the date conditions, in both the grid query and the totals query, from
    ''' DataReport to DataTransazione.
    ''' </summary>
    Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click
        Ridimensiona()
    End Sub

    ''' <summary>
    ''' Id_ContoImport is zeroed before closing, so the shared account id does not carry over to the
    ''' next reader.
    ''' </summary>
    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
        Id_ContoImport = 0
        Me.Close()
    End Sub


    ''' <summary>
    ''' After confirmation, clears the currency, amount and text filters and reloads; the date boxes
    ''' and the two check boxes keep their values. The project filter is dropped only when none of
    ''' the three budget forms is loaded, so a project set by one of them stays in force.
    ''' </summary>
    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        If MsgBox(S_RemoveFilter, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If Not IsLd("Gestione_BudgetTabUn") And Not IsLd("Gestione_BudgetReportAndSAL") And Not IsLd("Gestione_BudgetTabExtra") Then Id_Progetto = 0
            C_Valuta = 0
            DCValute.Text = ""
            Europrelievi.Text = ""
            Text1.Text = ""
            Europrelievi.Text = ""
            Text1.Text = ""
            Ridimensiona()

        End If

    End Sub
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        EsportaInExcel()
    End Sub

    ''' <summary>
    ''' A commit with no selected value is ignored, so C_Valuta keeps the previous currency.
    ''' </summary>
    Private Sub DCValute_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCValute.SelectionChangeCommitted
        If DCValute.SelectedValue Is Nothing Then Exit Sub
        C_Valuta = DCValute.SelectedValue
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
        Ridimensiona()
    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry lets a new value be typed straight over the old one; the
    ''' other Enter handlers do the same.
    ''' </summary>
    Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
        With DCValute
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter reloads with the currency already held in C_Valuta; typing in the box on its own does
    ''' not change C_Valuta.
    ''' </summary>
    Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
        If Asc(e.KeyChar) = 13 Then
            Ridimensiona()
        End If
    End Sub

    ''' <summary>
    ''' Delete without Shift drops the currency filter by zeroing C_Valuta, while the text shown in
    ''' the box is left as it is.
    ''' </summary>
    Private Sub DCValute_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCValute.KeyUp
        If eventArgs.Shift = 0 And eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            C_Valuta = 0
            Ridimensiona()
        End If
    End Sub

    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
        With DataInizio
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim OutDate As Boolean
        ' On Enter an empty start date reloads at once. A non-empty one is normalised by
        ' Formatta_data through the shared Val_Data, which reports success in OutDate. A valid
        ' date is written back and focus moves to DataFine without reloading, so the new start
        ' date takes effect at the next reload, such as Enter in DataFine. An invalid date leaves
        ' both the text and the view unchanged.
        If KeyAscii = 13 Then
            If IsNt(DataInizio.Text) Then
                Ridimensiona()
            Else
                Val_Data = DataInizio.Text
                Formatta_data(Val_Data, OutDate)
                If OutDate Then
                    DataInizio.Text = Val_Data
                    DataFine.Focus()
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        With DataFine
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim OutDate As Boolean

        ' Enter reloads when the end date is empty or parsed.
        If KeyAscii = 13 Then
            Dim SDataFine As String
            ' An empty end date goes straight to the reload; a date that Formatta_data rejects
            ' exits before it, so the grid keeps its previous filter.
            If IsNt(DataFine.Text) Then
            Else
                SDataFine = DataFine.Text
                Formatta_data(SDataFine, OutDate)
                If Not OutDate Then
                    Exit Sub
                Else
                    DataFine.Text = SDataFine
                    SDataFine = DateSerial(
                            Year(CDate(DataFine.Text)),
                            Month(CDate(DataFine.Text)),
                            Day(CDate(DataFine.Text)) + 1)
                End If
            End If

            Ridimensiona()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Sums the six amount columns over NomeContabilità for the account, using the grid's filters,
    ''' and derives each balance as debit total minus credit total. Errors while the SQL is built
    ''' are passed over. From the query onwards an error shows its message and execution resumes on
    ''' the next line, so the totals, zeroed beforehand, stay at zero.
    ''' </summary>
    Private Sub Calcola_totali()
        On Error Resume Next

        ' The labels are zeroed first, so the balances of an earlier filter are not left on
        ' screen.
        s_euro.Text = FormatNumber(0, 2)
        s_locale.Text = FormatNumber(0, 2)
        ' Close_rrcd is called before rrcd0 is opened again, because an ADO recordset cannot be
        ' opened while it is still open.
        Close_rrcd()
        sql = "Select sum(ImportoDepositi) as LocaleDare, "
        sql = sql & vbCrLf & " sum(ImportoPrelievi) as LocaleAvere,"
        sql = sql & vbCrLf & "  sum(EuroDepositi)  as EuroDare, "
        sql = sql & vbCrLf & "  sum(Europrelievi) as EuroAvere,"
        sql = sql & vbCrLf & "  sum(DareRendiconto)  as RDare, "
        sql = sql & vbCrLf & "  sum(AvereRendiconto) as RAvere"
        sql = sql & vbCrLf & "  from " & NomeContabilità & " P "
        sql = sql & vbCrLf & " where "
        ' With Check1 ticked, a row is left out when any row of the same transaction (same
        ' numerotransazione and idsede) posts to either account returned by Id_contoChiusuraP or
        ' Id_contoChiusuraE, so the whole transaction drops out, not just one of its lines.
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " ( NOT EXISTS"
            sql = sql & vbCrLf & "   (SELECT idconto FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "       WHERE"
            sql = sql & vbCrLf & "       B.numerotransazione = P.numerotransazione"
            sql = sql & vbCrLf & "       and B.idsede = P.idsede"
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " ))) and "
        End If
        sql = sql & vbCrLf & " P.idconto = " & Id_ContoImport
        ' The totals use NomeContabilità rather than the joined grid query. An end date given
        ' on its own is applied as in the grid query.
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then

            If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & "  and  P.DataTransazione between "
            Else
                sql = sql & vbCrLf & " and DataReport between "
            End If
            sql = sql & StringaData(CDate(DataInizio.Text))
            sql = sql & vbCrLf & " and "
            sql = sql & StringaData(CDate(DataFine.Text))
        Else
            If Not IsNt(DataFine.Text) Then
                If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
                    sql = sql & vbCrLf & "  and  P.DataTransazione < "
                Else
                    sql = sql & vbCrLf & " and DataReport < "
                End If
                sql = sql & MinoreStringaData(CDate(DataFine.Text))
            End If
            If Not IsNt(DataInizio.Text) Then
                ' With only a start date, the bound is a strict greater-than against the day
                ' before it. DateSerial rolls day zero back, so a start of 1 March gives periodo
                ' as the last day of February, and rows dated 1 March are kept.
                InizioPeriodo = DateSerial(Year(CDate(DataInizio.Text)), Month(CDate(DataInizio.Text)), Day(CDate(DataInizio.Text)))
                periodo = DateSerial(Year(CDate(DataInizio.Text)), Month(CDate(DataInizio.Text)), Day(CDate(DataInizio.Text)) - 1)
                If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then

                    sql = sql & vbCrLf & "  and  P.DataTransazione > "
                Else
                    sql = sql & vbCrLf & " and DataReport > "
                End If
                sql = sql & StringaData(periodo)
            End If
        End If
        ' The project condition on idprogettorendiconto is added only when IsNt does not flag
        ' Id_Progetto.
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = "
            sql = sql & Id_Progetto
        End If
        ' A C_Valuta that IsNt flags is forced to zero before the test, so whether the currency
        ' condition is added depends only on how IsNt treats that value.
        If IsNt(C_Valuta) Then C_Valuta = 0
        If Not IsNt(C_Valuta) Then
            sql = sql & vbCrLf & "  and (P.idValuta = " & C_Valuta & ")"
        End If
        ' Amounts are matched to the cent by scaling both sides by 100. An entry of 12.5 gives
        ' SVal 1250 and matches a row in which any of the four euro or local amount columns equals
        ' 12.5. CDbl reads the box in the current culture.
        If Not IsNt(Europrelievi.Text) Then
            SVal = (CDbl(Europrelievi.Text) + 0) * 100
            sql = sql & vbCrLf & "  and (P.eurodepositi *100 = " & SVal & " or P.europrelievi  *100 = " & SVal & ""
            sql = sql & vbCrLf & "  or P.importodepositi  *100 = " & SVal & " or P.importoprelievi  *100 = " & SVal & ")"
        End If
        ' The search text is matched anywhere in description, Ref_Nr or badge; single quotes are
        ' doubled so the SQL literal stays intact, so l'anno becomes l''anno.
        If Not IsNt(Text1.Text) Then
            sql = sql & vbCrLf & "  and (P.description like '%" & Replace(Text1.Text, "'", "''") & "%' or P.Ref_Nr like '%" & Replace(Text1.Text, "'", "''") & "%' or P.badge like '%" & Replace(Text1.Text, "'", "''") & "%')"
        End If
        On Error GoTo errori
        Ricevuto_euro = 0
        Pagato_euro = 0
        Ricevuto_locale = 0
        Pagato_locale = 0
        Saldo_euro = 0
        Saldo_locale = 0
        DReport = 0
        AReport = 0
        ' The sums come back as a single row; a column is NULL when no row matches, and a NULL
        ' leaves its total at the zero set above.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then

            ' Each value goes through FormatNumber with two decimals and is converted back to
            ' Double, which rounds it: 10.456 becomes 10.46.
            If Not IsDBNull(rrcd0.Fields("LocaleDare").Value) Then Ricevuto_locale = FormatNumber(rrcd0.Fields("LocaleDare").Value, 2, False)
            If Not IsDBNull(rrcd0.Fields("LocaleAvere").Value) Then Pagato_locale = FormatNumber(rrcd0.Fields("LocaleAvere").Value, 2, False)
            If Not IsDBNull(rrcd0.Fields("eurodare").Value) Then Ricevuto_euro = FormatNumber(rrcd0.Fields("eurodare").Value, 2, False)
            If Not IsDBNull(rrcd0.Fields("euroavere").Value) Then Pagato_euro = FormatNumber(rrcd0.Fields("euroavere").Value, 2, False)
            If Not IsDBNull(rrcd0.Fields("RDare").Value) Then DReport = FormatNumber(rrcd0.Fields("RDare").Value, 2, False)
            If Not IsDBNull(rrcd0.Fields("RAvere").Value) Then AReport = FormatNumber(rrcd0.Fields("RAvere").Value, 2, False)
        End If
        rrcd0.Close()
        ' Each balance is debit minus credit: 500 deposited and 120 withdrawn give 380.
        Saldo_euro = Ricevuto_euro - Pagato_euro
        Saldo_locale = Ricevuto_locale - Pagato_locale
        Saldo_Report = DReport - AReport
        s_euro.Text = FormatNumber(Saldo_euro, 2)
        s_locale.Text = FormatNumber(Saldo_locale, 2)
        S_report.Text = FormatNumber(Saldo_Report, 2)

        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Records the current row and scroll position in PosDgv1 and PosStart1 for the next reload;
    ''' errors, such as there being no current row, are passed over.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        Exit Sub

    End Sub
    ''' <summary>
    ''' Each key release first records the position. F12 resets the row heights, Ctrl+[ or F3 shows
    ''' help, and Ctrl+D deletes the extra rows of the current transaction.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Key code 123 is F12. It sets the rows shown, and rows created later, to height 19.
        If KeyCode = 123 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
            If IsNt(KeyCode) Then Exit Sub

            ' And binds tighter than Or, so the help appears for Ctrl+[, and for F3 with or
            ' without Ctrl.
            If eventArgs.Control And KeyCode = System.Windows.Forms.Keys.OemOpenBrackets Or KeyCode = System.Windows.Forms.Keys.F3 Then
                MsgBox(S_Info_DblClick() & vbCrLf & S_InfoCtrlD_Delete() & vbCrLf, MsgBoxStyle.OkOnly)
            Else
                On Error Resume Next
                If IsNt(DataGrid1.Rows.Count) Then Exit Sub
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = 0
                PosDgv1 = DataGrid1.CurrentRow.Index
                ' Past this point only Ctrl combinations act, and only on rows whose
                ' numerotransazione is set and not negative.
                If Not eventArgs.Control Then Exit Sub
                If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) Then Exit Sub
                If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value < 0 Then Exit Sub
                On Error Resume Next
                If eventArgs.Control And KeyCode = System.Windows.Forms.Keys.D Then
                    ' Deleting needs the AB_Cancella permission; without it the user gets a
                    ' message and nothing is removed.
                    If Not AB_Cancella Then
                        MsgBox(S_NonAutorizzato())
                        Exit Sub
                    End If
                    If Not IsNt(DataGrid1.Rows.Count) Then
                        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) And Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value) Then

                            ' Removes from partitadoppiaExtra the rows matching the current
                            ' transaction number, site and report date, limited to the current
                            ' project when one is set; the partitadoppia rows themselves are not
                            ' touched. The reload that follows drops or refreshes the line and
                            ' recomputes the totals.
                            sql = "delete from partitadoppiaextra"
                            sql = sql & vbCrLf & " where numerotransazione = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
                            sql = sql & vbCrLf & " and idsede = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
                            sql = sql & vbCrLf & " and DataReport = " & StringaData(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataReport").Value)
                            If Not IsNt(Id_Progetto) Then
                                sql = sql & vbCrLf & " and IdProgettorendiconto = " & Id_Progetto
                            End If
                            EseguiSqlComm(sql)
                            Ridimensiona()

                        End If
                    End If

                End If
                Exit Sub
                Resume Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Enter normalises the amount to two decimals through ControllaVirgola and FormatNumber, or
    ''' writes zero when the text is not numeric. It then reloads, so the amount filter in both
    ''' queries uses the new value.
    ''' </summary>
    Private Sub Europrelievi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Europrelievi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If IsNumeric(Europrelievi.Text) Then
                Dim ValoreImporto As String = Europrelievi.Text
                ControllaVirgola(ValoreImporto)
                Europrelievi.Text = FormatNumber(ValoreImporto, 2)
            Else
                Europrelievi.Text = FormatNumber(0, 2)
            End If
            Ridimensiona()
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Writes the grid into the Mastri sheet of a workbook in the temporary folder and saves it
    ''' through Salva. Headers go in row 2 and data starts at row 3. A column is written when it is
    ''' visible or named DataTransazione, and the header loop and the data loop use the same test,
    ''' so the values stay under their headers.
    ''' </summary>
    Private Sub EsportaInExcel()
        Dim i, j As Integer
        Dim RSGed As Integer
        Dim Colonne As Integer
        Dim PathFile As String
        PathFile = NomeFolderTemp & "\Mastri.xlsx"
        GetExcel(PathFile)
        MyXl.Application.Visible = True
        FocusSheet("Mastri")
        ' All cells are selected, so the font settings below, Times New Roman at size 8, apply to
        ' the whole sheet.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' The first row is selected when the grid has one.
        If DataGrid1.Rows.Count > 0 Then DataGrid1.Rows(0).Selected = True
        RSGed = 2
        For i = 0 To DataGrid1.Columns.Count - 1
            ' Like without wildcards compares the whole lowercased name, so only a column called
            ' exactly DataTransazione, in any letter case, is forced in.
            If DataGrid1.Columns.Item(i).Visible Or LCase(DataGrid1.Columns.Item(i).Name) Like "datatransazione" Then
                Colonne = Colonne + 1
                MyXl.Application.Cells(RSGed, Colonne).Value = DataGrid1.Columns.Item(i).Name
            End If
        Next i
        On Error Resume Next
        ' C_rig counts grid rows from 1, and each pass writes grid row C_rig - 1 to the next sheet
        ' row. With two grid rows, rows 0 and 1 land in sheet rows 3 and 4.
        C_rig = 0
        Reof = 0
        Reof = DataGrid1.Rows.Count
        Do
            'ciclo
            If C_rig > Reof Then Exit Do
            C_rig = C_rig + 1

            j = 0
            Colonne = 0
            RSGed = RSGed + 1
            For j = 0 To DataGrid1.Columns.Count - 1
                If DataGrid1.Columns.Item(j).Visible Or LCase(DataGrid1.Columns.Item(j).Name) Like "datatransazione" Then
                    Colonne = Colonne + 1
                    MyXl.Application.Cells(RSGed, Colonne).Value = DataGrid1.Rows(C_rig - 1).Cells(j).Value
                End If
            Next j
        Loop
        ' Excel is hidden again before Salva saves the workbook.
        MyXl.Application.Visible = False
        Salva()
    End Sub
    ''' <summary>
    ''' Saves the open workbook through SalvaXls, passing this form's Name.
    ''' </summary>
    Private Sub Salva()
        Dim NomeDlg As String
        MyXl.Application.Visible = False
        NomeDlg = Name
        SalvaXls(NomeDlg)
    End Sub
    ''' <summary>
    ''' Load closes the form and stops when Id_ContoImport matches no row in conti, before any
    ''' filter or grid work.
    ''' </summary>
    Private Sub Movimenti_contoExtraErrori_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        C_Valuta = 0
        Dim RsComun As New ADODB.Recordset
        RsComun.Open("select * from conti where idconto=" & Id_ContoImport, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        C_Valuta = 0
        If RsComun.EOF Then
            RsComun.Close()
            Me.Close()
            Exit Sub
        End If

        ' From here errors are passed over, so a NULL account field leaves its box as it was.
        On Error Resume Next

        Idconto.Text = RsComun.Fields("idconto").Value
        Descrizione.Text = RsComun.Fields("nomeconto").Value
        Numero.Text = RsComun.Fields("numeroconto").Value
        figlio.Text = RsComun.Fields("ContoReport").Value
        RsComun.Close()
        ' The currency list holds only currencies that occur in this account's postings, limited
        ' to the current project when one is set; the left join keeps a currency id that has no
        ' description in valute.
        sql = " SELECT  P.IdValuta as idValuta ,"
        sql = sql & vbCrLf & " valute.Descrizione as descrizione"
        sql = sql & vbCrLf & " FROM  " & NomeContabilità & " as p  left JOIN"
        sql = sql & vbCrLf & " valute ON valute.Id = P.IdValuta"
        sql = sql & vbCrLf & " where P.idconto=" & Id_ContoImport
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = "
            sql = sql & Id_Progetto
        End If
        sql = sql & vbCrLf & " GROUP BY P.IdValuta, "
        sql = sql & vbCrLf & " valute.Descrizione"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " P.IdValuta, "
        sql = sql & vbCrLf & " valute.Descrizione"
        CaricaCB(DCValute, sql, "Descrizione", "idValuta")


        On Error Resume Next
        On Error Resume Next
        ' The language box stays hidden and only carries the client language; the captions are
        ' translated before the first reload.
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient

        TraduciFormMovimenti_contoExtraErrori()
        Ridimensiona()
        DataGrid1.Focus()
    End Sub

    ''' <summary>
    ''' Rebuilds and reloads the grid, then the totals and the saved row position; the form reloads
    ''' through this method. Errors are passed over throughout under On Error Resume Next.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        sql = " SELECT "
        sql = sql & vbCrLf & " P.IDConto, "
        sql = sql & vbCrLf & " conti.NomeConto, "
        sql = sql & vbCrLf & " conti.ContoReport,"
        sql = sql & vbCrLf & " P.IDTransazione, "
        sql = sql & vbCrLf & " P.DataTransazione, "
        sql = sql & vbCrLf & " P.NumeroTransazione,"
        sql = sql & vbCrLf & " PE.IDOrigine, "
        sql = sql & vbCrLf & " PE.Datareport, "
        sql = sql & vbCrLf & " PE.Description,"
        sql = sql & vbCrLf & " PE.Ref_Nr, "
        sql = sql & vbCrLf & " P.IdValuta, "
        sql = sql & vbCrLf & " V.Descrizione, "
        sql = sql & vbCrLf & " P.ImportoDepositi, "
        sql = sql & vbCrLf & " P.ImportoPrelievi,"
        sql = sql & vbCrLf & "  P.EuroDepositi,"
        sql = sql & vbCrLf & "  P.EuroPrelievi, "
        ' OrigineValuta is the account's whole partitadoppia balance, deposits minus withdrawals,
        ' leaving out each transaction that touches any of the five accounts returned by the
        ' functions below. It does not depend on the filters, so it is the same on every row of
        ' the account.
        sql = sql & vbCrLf & "  (SELECT     Sum(PD.Importodepositi - PD.importoprelievi) AS Valuta"
        sql = sql & vbCrLf & "      FROM          partitadoppia PD "
        sql = sql & vbCrLf & "      WHERE      PD.IDCONTO = P.idConto  "
        sql = sql & vbCrLf & " and not exists (select numerotransazione from partitadoppia b"
        sql = sql & vbCrLf & " where b.numerotransazione = PD.numerotransazione "
        sql = sql & vbCrLf & " and b.idsede = PD.idsede "
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or b.idconto = " & F_ContoAvanzoEsercizioE()
        sql = sql & vbCrLf & " or b.idconto = " & F_ContoAvanzoEsercizioP()
        sql = sql & vbCrLf & "))"
        sql = sql & vbCrLf & "  ) AS OrigineValuta,"
        ' RendValuta sums, for the same account, the deposits minus withdrawals of the
        ' partitadoppiaExtra rows for project Id_Progetto, so each row shows the project's balance
        ' beside the original one.
        sql = sql & vbCrLf & "  (SELECT     Sum(PDE.Importodepositi - PDE.importoprelievi) AS Valuta"
        sql = sql & vbCrLf & "      FROM          partitadoppia PD INNER JOIN"
        sql = sql & vbCrLf & "                             partitadoppiaExtra PDE ON PD.IDTransazione = PDE.IdOrigine"
        sql = sql & vbCrLf & "      WHERE      PD.IDCONTO = P.idConto AND PDE.idprogettorendiconto = " & Id_Progetto
        sql = sql & vbCrLf & "  ) AS RendValuta,"
        sql = sql & vbCrLf & " conti.IdProgetto,"
        sql = sql & vbCrLf & " Progetti.TitoloBreve as Progetto"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " partitadoppia P"
        ' The inner join keeps only postings that have at least one partitadoppiaExtra row; a
        ' posting with several such rows appears once per row.
        sql = sql & vbCrLf & " INNER JOIN partitadoppiaExtra AS PE ON P.IDTransazione = PE.IdOrigine "
        sql = sql & vbCrLf & " INNER JOIN conti  ON P.IDConto = conti.IdConto "
        sql = sql & vbCrLf & " LEFT OUTER JOIN progetti ON conti.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & " LEFT OUTER JOIN Valute V ON V.Id = P.idValuta"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & "  P.idconto = " & Id_ContoImport
        ' With both dates the filter is an inclusive between, an end date alone gives a less-than
        ' against MinoreStringaData of it, and a start date alone gives a greater-than against the
        ' day before. Check2 picks DataTransazione instead of DataReport.
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then

            If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & "  and  P.DataTransazione between "
            Else
                sql = sql & vbCrLf & " and P.DataReport between "
            End If
            sql = sql & StringaData(CDate(DataInizio.Text))
            sql = sql & vbCrLf & " and "
            sql = sql & StringaData(CDate(DataFine.Text))
        Else
            If Not IsNt(DataFine.Text) Then
                sql = sql & vbCrLf & " and "
                If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
                    sql = sql & vbCrLf & " P.DataTransazione < "
                Else
                    sql = sql & vbCrLf & " p.DataReport < "
                End If
                sql = sql & MinoreStringaData(CDate(DataFine.Text))
            Else
                If Not IsNt(DataInizio.Text) Then
                    InizioPeriodo = DateSerial(Year(CDate(DataInizio.Text)), Month(CDate(DataInizio.Text)), Day(CDate(DataInizio.Text)))
                    periodo = DateSerial(Year(CDate(DataInizio.Text)), Month(CDate(DataInizio.Text)), Day(CDate(DataInizio.Text)) - 1)
                    If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then

                        sql = sql & vbCrLf & "  and  P.DataTransazione > "
                    Else
                        sql = sql & vbCrLf & " and p.DataReport > "
                    End If
                    sql = sql & StringaData(periodo)
                End If
            End If
        End If

        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " PE.idprogettorendiconto = "
            sql = sql & Id_Progetto
        End If
        If IsNt(C_Valuta) Then C_Valuta = 0
        If Not IsNt(C_Valuta) Then
            sql = sql & vbCrLf & "  and (P.idValuta = " & C_Valuta & ")"
        End If
        If Not IsNt(Europrelievi.Text) Then
            SVal = (CDbl(Europrelievi.Text) + 0) * 100

            sql = sql & vbCrLf & "  and (P.eurodepositi *100 = " & SVal & " or P.europrelievi  *100 = " & SVal & ""
            sql = sql & vbCrLf & "  or P.importodepositi  *100 = " & SVal & " or P.importoprelievi  *100 = " & SVal & ")"
        End If
        If Not IsNt(Text1.Text) Then
            sql = sql & vbCrLf & "  and (P.description like '%" & Replace(Text1.Text, "'", "''") & "%' or P.Ref_Nr like '%" & Replace(Text1.Text, "'", "''") & "%' or P.badge like '%" & Replace(Text1.Text, "'", "''") & "%')"
        End If

        ' Keeps a posting when it has no partitadoppiaExtra row for Id_Progetto, or when one of
        ' those rows has a different eurodepositi. With a project set, the PE condition above
        ' already requires such a row, so only mismatches remain: 100 posted with 90 in the extra
        ' row is shown, while 100 with 100 is not, unless another extra row of that project
        ' differs. A NULL on either side does not count as a mismatch.
        sql = sql & vbCrLf & " and (not exists (select idorigine from partitadoppiaExtra E"
        sql = sql & vbCrLf & " where idorigine = P.idtransazione"
        sql = sql & vbCrLf & " and idprogettorendiconto =" & Id_Progetto
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " OR exists (select idorigine from partitadoppiaExtra E"
        sql = sql & vbCrLf & " where E.idorigine = P.idtransazione"
        sql = sql & vbCrLf & " and E.idprogettorendiconto =" & Id_Progetto
        sql = sql & vbCrLf & " and not  E.eurodepositi = P.eurodepositi "
        sql = sql & vbCrLf & "))"

        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then

            If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & "  and  P.DataTransazione between "
            Else
                sql = sql & vbCrLf & " and DataReport between "
            End If
            sql = sql & StringaData(CDate(DataInizio.Text))
            sql = sql & vbCrLf & " and "
            sql = sql & StringaData(CDate(DataFine.Text))
        Else
            If Not IsNt(DataFine.Text) Then
                sql = sql & vbCrLf & " and "
                If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
                    sql = sql & vbCrLf & " P.DataTransazione < "
                Else
                    sql = sql & vbCrLf & " DataReport < "
                End If
                sql = sql & MinoreStringaData(CDate(DataFine.Text))
            Else
                If Not IsNt(DataInizio.Text) Then
                    InizioPeriodo = DateSerial(Year(CDate(DataInizio.Text)), Month(CDate(DataInizio.Text)), Day(CDate(DataInizio.Text)))
                    periodo = DateSerial(Year(CDate(DataInizio.Text)), Month(CDate(DataInizio.Text)), Day(CDate(DataInizio.Text)) - 1)
                    If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then

                        sql = sql & vbCrLf & "  and  P.DataTransazione > "
                    Else
                        sql = sql & vbCrLf & " and DataReport > "
                    End If
                    sql = sql & StringaData(periodo)
                End If
            End If
        End If
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " PE.idprogettorendiconto = "
            sql = sql & Id_Progetto
        End If
        If IsNt(C_Valuta) Then C_Valuta = 0
        If Not IsNt(C_Valuta) Then
            sql = sql & vbCrLf & "  and (P.idValuta = " & C_Valuta & ")"
        End If
        If Not IsNt(Europrelievi.Text) Then
            SVal = (CDbl(Europrelievi.Text) + 0) * 100

            sql = sql & vbCrLf & "  and (P.eurodepositi *100 = " & SVal & " or P.europrelievi  *100 = " & SVal & ""
            sql = sql & vbCrLf & "  or P.importodepositi  *100 = " & SVal & " or P.importoprelievi  *100 = " & SVal & ")"
        End If
        If Not IsNt(Text1.Text) Then
            sql = sql & vbCrLf & "  and (P.description like '%" & Replace(Text1.Text, "'", "''") & "%' or P.Ref_Nr like '%" & Replace(Text1.Text, "'", "''") & "%' or P.badge like '%" & Replace(Text1.Text, "'", "''") & "%')"
        End If
        ' The grid query runs on the SqlClient connection cs, opened by Apri_Cs and closed by
        ' Cs_close, while the totals use the ADO connection cn.
        Apri_Cs()
        Dim RsExportDataGrid1 As DataTable = New DataTable
        Command01 = cs.CreateCommand()
        Command01.CommandText = sql
        StringaExportDataGrid1 = Command01.CommandText
        RsExportDataGrid1.Clear()
        ' The reader is loaded completely into a DataTable, so the grid binding does not need the
        ' connection once it is closed below.
        RsExportDataGrid1.Load(Command01.ExecuteReader)
        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim bs1 As New BindingSource(RsExportDataGrid1, Nothing)
        DataGrid1.ReadOnly = False

        ' Each header cell is wrapped in a DataGridViewAutoFilterColumnHeaderCell, giving a filter
        ' drop-down per column; the wrapping has to come after the binding, because setting
        ' DataSource is what creates the columns.
        DataGrid1.DataSource = bs1
        If DataGrid1.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid1.Columns
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Drawing.Font("Microsoft Sans Serif", 10.2F, Drawing.GraphicsUnit.Pixel)
            Next
        End If
        ' Rows created later get height 19, the same height F12 restores.
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command01)
        DataGrid1.ReadOnly = True

        On Error Resume Next
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next
        ' Column settings go by position and follow the SELECT order: 0 IDConto, 3 IDTransazione,
        ' 10 IdValuta and 18 IdProgetto are hidden; 1 is NomeConto, 8 Description, 12 to 15 the
        ' four amounts, 16 OrigineValuta, 17 RendValuta and 19 the project title. Adding or moving
        ' a selected column shifts all of these.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 300
        DataGrid1.Columns(2).Width = 100
        DataGrid1.Columns(3).Visible = False
        DataGrid1.Columns(4).Width = 90
        DataGrid1.Columns(5).Width = 90
        DataGrid1.Columns(6).Width = 90
        DataGrid1.Columns(7).Width = 90
        DataGrid1.Columns(8).Width = 250
        DataGrid1.Columns(9).Width = 90
        DataGrid1.Columns(10).Visible = False
        DataGrid1.Columns(11).Width = 70
        DataGrid1.Columns(12).Width = 120
        DataGrid1.Columns(13).Width = 120
        DataGrid1.Columns(14).Width = 120
        DataGrid1.Columns(15).Width = 120
        DataGrid1.Columns(16).Width = 120
        DataGrid1.Columns(17).Width = 120
        DataGrid1.Columns(18).Visible = False
        DataGrid1.Columns(19).Width = 220
        DataGrid1.Columns(20).Visible = False
        ' The six money columns, 12 to 17, show two decimals with group separators and are
        ' right-aligned.
        For i = 12 To 17
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 120
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight

        Next

        ' The totals are recomputed after each grid reload.
        Calcola_totali()
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' Restores the scroll position and reselects the row saved before the reload; if the grid
        ' is now shorter, the out-of-range index is passed over.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True

        End If

    End Sub

    ''' <summary>
    ''' Keeps the grid filling the form, 25 pixels narrower than the form and ending 59 pixels above
    ''' its bottom edge, and stretches Label21 across the top.
    ''' </summary>
    Private Sub Movimenti_contoExtraErrori_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        DataGrid1.Width = Me.Width - 25
        DataGrid1.Height = Me.Height - DataGrid1.Top - 59
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
        On Error Resume Next


    End Sub
    ''' <summary>
    ''' Id_Scelta is reset on close, and Back_Form runs unless IsLd reports ChiusuraPatrimoniali as
    ''' loaded.
    ''' </summary>
    Private Sub Movimenti_contoExtraErrori_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next

        Id_Scelta = 0

        If IsLd("ChiusuraPatrimoniali") Then Exit Sub
        Back_Form()


    End Sub

    Private Sub Text1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Enter
        With Text1
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter reloads with the search text as typed.
    ''' </summary>
    Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            Ridimensiona()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Choosing a language hides the box and retranslates; the captions follow Id_LinguaClient, not
    ''' the text chosen here.
    ''' </summary>
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
        If ComboLingua.Text <> "" Then
            ComboLingua.Visible = False
            TraduciFormMovimenti_contoExtraErrori()
        End If
    End Sub

    ''' <summary>
    ''' The list is rebuilt on each entry with EN, ES and IT, and the box shows the value F_Lingua
    ''' returns.
    ''' </summary>
    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
        On Error Resume Next
        With ComboLingua
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
        End With
        ComboLingua.Text = F_Lingua("")
        With ComboLingua
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter or Tab with a non-empty choice hides the box and retranslates, just as a selection
    ''' does.
    ''' </summary>
    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If ComboLingua.Text <> "" Then
                ComboLingua.Visible = False
                TraduciFormMovimenti_contoExtraErrori()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Sets the tab and label captions from Id_LinguaClient: EN, ES, PO and FR have their own
    ''' texts, and any other code, IT included, gets the Italian ones.
    ''' </summary>
    Private Sub TraduciFormMovimenti_contoExtraErrori()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                _SSTab1_TabPage0.Text = "Values"
                _SSTab1_TabPage1.Text = "Filters"
                Label1.Text = "Find Amount"
                Label11.Text = "String"
                Label13.Text = "Report"
                Label14.Text = "Euro"
                Label2.Text = "Name"
                Label21.Text = "Records by Account"
                Label3.Text = "Currency"
                Label4.Text = "Account"
                Label5.Text = "Balances"
                Label6.Text = "Date"
                Label7.Text = "Use Summary Date"
                Label9.Text = "Exclude Closures"
            Case "ES"
                _SSTab1_TabPage0.Text = "Valores"
                _SSTab1_TabPage1.Text = "Filtros"
                Label1.Text = "Buscar Monto"
                Label11.Text = "Cadena"
                Label13.Text = "Informe"
                Label14.Text = "Euro"
                Label2.Text = "Nombre"
                Label21.Text = "Registros de Cuenta"
                Label3.Text = "Moneda"
                Label4.Text = "Cuenta"
                Label5.Text = "Saldos"
                Label6.Text = "Fecha"
                Label7.Text = "Use Fecha Balance"
                Label9.Text = "Excluir Cierres"

            Case "PO"
                _SSTab1_TabPage0.Text = "Valores"
                _SSTab1_TabPage1.Text = "Filtros"
                Label1.Text = "Pesquisa Montante"
                Label11.Text = "Corda"
                Label13.Text = "Relatório"
                Label14.Text = "Euro"
                Label2.Text = "Nome"
                Label21.Text = "Movimentos de conta"
                Label3.Text = "Moeda"
                Label4.Text = "Conta"
                Label5.Text = "Saldos"
                Label6.Text = "Data"
                Label7.Text = "Selecione com Data Balanço"
                Label9.Text = "Excluir Escrituras fechamento"
            Case "FR"
                _SSTab1_TabPage0.Text = "Titres"
                _SSTab1_TabPage1.Text = "Filtres"
                Label1.Text = "Recherche Montant"
                Label11.Text = "Chaîne"
                Label13.Text = "Rapport"
                Label14.Text = "Euro"
                Label2.Text = "Nom"
                Label21.Text = "Mouvements de compte"
                Label3.Text = "Devise"
                Label4.Text = "Compte"
                Label5.Text = "Soldes"
                Label6.Text = "Date"
                Label7.Text = "Sélectionnez avec date Bilan"
                Label9.Text = "Exclure fermeture Écritures"
            Case Else
                _SSTab1_TabPage0.Text = "Valori"
                _SSTab1_TabPage1.Text = "Filtri"
                Label1.Text = "Cerca Importo"
                Label11.Text = "Stringa"
                Label13.Text = "Report"
                Label14.Text = "Euro"
                Label2.Text = "Nome"
                Label21.Text = "Movimenti del conto"
                Label3.Text = "Valuta"
                Label4.Text = "Conto"
                Label5.Text = "Saldi"
                Label6.Text = "Data"
                Label7.Text = "Seleziona con Data Bilancio"
                Label9.Text = "Escludi Scritture di chiusura"

        End Select

    End Sub
End Class
