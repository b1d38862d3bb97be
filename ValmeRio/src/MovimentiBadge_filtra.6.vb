' Drives a search form over badge account movements: handlers on the combos and text boxes store
' the filter choices in shared fields such as C_Valuta and C_tipo, and the search button shows one
' of five grids and fills it. For the detailed grid, F_Filtra turns the current filters into a
' WHERE clause. Ridimensiona appends that clause to a join over the ledger table named by
' NomeContabilità, loads the result into Elenco and formats DataGrid1 by column position.
' EsportaInExcel copies that grid to a worksheet through the clipboard. Load runs first: it calls
' the lookup loaders, sets the default dates and sets the ledger table name.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Partial Friend Class MovimentiBadge_filtra
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Keeps the chosen currency key in C_Valuta, which F_Filtra later turns into a P.idValuta
    ''' condition; the display text is reset to the item's own text and focus moves on to
    ''' DataCombo2.
    ''' </summary>
    Private Sub DCValute_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCValute.SelectionChangeCommitted
        ' A commit with no selected value leaves C_Valuta unchanged.
        If DCValute.SelectedValue Is Nothing Then Exit Sub

        C_Valuta = DCValute.SelectedValue
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)

        DataCombo2.Focus()
    End Sub

    Private Sub DCValute_Enter(eventSender As Object, eventArgs As EventArgs) Handles DCValute.Enter
        With DCValute
            ' Selects the whole text on entry so typing replaces the current currency instead of
            ' appending to it.
            .Select(0, Len(DCValute.Text))
        End With
    End Sub

    Private Sub DCValute_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DCValute.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter (13) only moves focus; the value itself is taken in SelectionChangeCommitted.
        If KeyAscii = 13 Then DataCombo2.Focus()

    End Sub


    Private Sub DCValute_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DCValute.KeyUp
        ' Delete without Shift clears the currency choice by setting C_Valuta to 0, the same value
        ' Load starts with.
        If eventArgs.Shift = False And eventArgs.KeyCode = Keys.Delete Then
            C_Valuta = 0
            DataCombo2.Focus()
        End If
    End Sub


    Private Sub Europrelievi_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Europrelievi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' On Enter the amount is normalised before the search reads it: numeric text passes
        ' through ControllaVirgola and is shown with two decimals, so 12.5 becomes 12.50, while
        ' anything non-numeric is replaced by zero with two decimals.
        If KeyAscii = 13 Then
            If IsNumeric(Europrelievi.Text) Then
                Dim appp As String = Europrelievi.Text
                ControllaVirgola(appp)
                Europrelievi.Text = FormatNumber(appp, 2)
            Else
                Europrelievi.Text = FormatNumber(0, 2)
            End If

            ' Focus then moves to the free-text box, whose own Enter handler moves on to Command2.
            Text1.Focus()
        End If
        ' KeyChar is written back from KeyAscii, and a zero code marks the key as handled so it is
        ' not typed.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True

    End Sub

    Private Sub Movimenti_contoBadge_Resize(eventSender As Object, eventArgs As EventArgs) Handles Me.Resize
        ' Any failing size assignment is skipped rather than raised.
        On Error Resume Next
        ' All five grids follow the form height, staying 305 units shorter; only DataGrid1 and
        ' DataGridSaldi also follow the width.
        DataGrid1.Height = Me.Height - 305
        DataGridSaldi.Height = Me.Height - 305
        DataGridSaldiBiB.Height = Me.Height - 305
        DataGridSaldiBiB1.Height = Me.Height - 305
        DataGridSaldiCB.Height = Me.Height - 305
        DataGridSaldi.Width = Me.Width - 23
        DataGrid1.Width = Me.Width - 23
        Label21.Width = Me.Width
        ' Label21 is pinned at the top-left and stretched to the form width; its height is
        ' untouched because only X, Y and Width are specified.
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
    End Sub
    Private Sub EsportaInExcel()
        If DataGrid1 Is Nothing = True Then
            Exit Sub
        End If
        Dim NomeF = ""
        ' The paste below writes into xlSheet, so the workbook is opened and the ExpForm sheet
        ' made current before anything is copied.
        Dim FileEsportato As String = NomeFolderTemp & "\ExpForm.xlsx"
        GetExcel(FileEsportato)
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
        ' The whole grid is put on the clipboard, so the export holds what DataGrid1 currently
        ' shows rather than the result of a fresh query.
        DataGrid1.SelectAll()
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent)

        xlSheet("A1").Activate
        xlSheet.Paste

        xlSheet.Cells.Select
        ' Rows get one fixed height first, then autofit adjusts rows and columns to the pasted
        ' content.
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit
        xlSheet.Cells.EntireRow.AutoFit

        ' Column A, the first pasted column, is deleted and the rest shift left.
        xlSheet.Columns("A:A").Select
        MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

        ' The workbook is saved under the form's name.
        NomeF = Me.Name

        SalvaXls(NomeF)
    End Sub
    Private Sub Movimenti_contoBadge_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        TraduciFormMovimentiBadge_filtra()
        ' Every grid stays hidden until the search button shows the one matching the chosen view.
        DataGrid1.Visible = False
        DataGridSaldi.Visible = False
        DataGridSaldiBiB.Visible = False
        DataGridSaldiBiB1.Visible = False
        DataGridSaldiCB.Visible = False
        ' The default period runs from F_DataEsercizio to today, so the first search gets a
        ' between condition on dates.
        DataInizio.Text = F_DataEsercizio()
        DataFine.Text = Today

        CaricaTipoAnagrafica()
        CaricaContoBadge()
        CaricaBadge()
        CaricaSedi()
        CaricaValute()
        CaricaProgetti()

        ' No currency is chosen at start; DCValute's Delete key returns to this same 0.
        C_Valuta = 0

        Ricalcolo = False
        ' An empty ledger name falls back to Partitadoppia, which Ridimensiona and F_Filtra use as
        ' the table in FROM and in the closing-entry subquery.
        If IsNt(NomeContabilità) = True Then
            NomeContabilità = "Partitadoppia"
        End If
        On Error Resume Next


		DataCombo2.Enabled = True
        DataCombo2.Enabled = True

    End Sub
    Private Sub Movimenti_contoBadge_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        ' Back_Form runs on close with errors suppressed, so a failure there does not stop the
        ' form from closing.
        On Error Resume Next

        Back_Form()

    End Sub

    Private Sub Ridimensiona()
        On Error Resume Next
        ' Null Spunta values are first written as 0, limited to the chosen project when C_Progetto
        ' is set; this update always names partitadoppia, whatever NomeContabilità holds.
        sql = "update partitadoppia set spunta = 0 where spunta is null "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbNewLine & "  and  "
            sql = sql & vbNewLine & "  idprogettorendiconto = " & C_Progetto
        End If

        cn.Execute(sql)
        ' The select list order fixes the grid indexes used below: 0 IDTransazione, 1
        ' DataTransazione, 2 Datareport, 3 Spunta, 4 NumeroTransazione, 5 registration office, 6
        ' Description, 7 badge, 8 IdValuta, 9 currency name, 10-13 the four amounts, 14 Tasso, 15
        ' project id, 16 project title, 17 IdSede, 18 competence office, 19 administrative office,
        ' 20 seziva, 21 invoice number, 22 DataFattura, 23 Ref_Nr; adding or moving a field shifts
        ' every later index.
        sql = SElab & " SELECT P.IDTransazione, "

        sql = sql & vbNewLine & "  P.DataTransazione, "
        sql = sql & vbNewLine & "  P.Datareport, "
        ' Spunta is shown as a checkbox: 1 or -1 become true, anything else, including 0, becomes
        ' false.
        sql = sql & vbNewLine & "  CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta, "
        sql = sql & vbNewLine & "  P.NumeroTransazione,"
        sql = sql & vbNewLine & "  E.Città,"

        sql = sql & vbNewLine & "  P.Description,"
        sql = sql & vbNewLine & "  P.badge, "
        sql = sql & vbNewLine & "  P.IdValuta, "

        sql = sql & vbNewLine & "  V.Descrizione, "
        sql = sql & vbNewLine & "  P.ImportoDepositi, "
        sql = sql & vbNewLine & "  P.ImportoPrelievi,"
        sql = sql & vbNewLine & "   P.EuroDepositi,"
        sql = sql & vbNewLine & "   P.EuroPrelievi, "
        ' Tasso is the row's currency-to-euro ratio, so 110 in currency against 100 in euro gives
        ' 1.1; a zero euro total yields 1 instead of dividing by zero.
        sql = sql & vbNewLine & "  case when (P.EuroDepositi+P.EuroPrelievi) =0 then 1 else (P.ImportoDepositi+ P.ImportoPrelievi)/ (P.EuroDepositi+P.EuroPrelievi) end as Tasso, "
        sql = sql & vbNewLine & "  P.idprogettorendiconto,"
        sql = sql & vbNewLine & "   Progetti.TitoloBreve as Progetto, "
        sql = sql & vbNewLine & "  P.IdSede, "
        sql = sql & vbNewLine & "  EE.Città,"
        sql = sql & vbNewLine & "  EEE.Città,"
        sql = sql & vbNewLine & "  P.seziva,  "
        sql = sql & vbNewLine & " P.NumeroFatturaAcquisto , "

        sql = sql & vbNewLine & " P.DataFattura,  "
        sql = sql & vbNewLine & "  P.Ref_Nr"

        sql = sql & vbNewLine & "  FROM "
        ' contibadge is an inner join, so only rows whose account exists there appear, while the
        ' lookups are left joins, so a missing currency, project or office still keeps the row.
        sql = sql & vbNewLine & "  " + NomeContabilità + " AS P "

        sql = sql & vbNewLine & "  INNER JOIN contibadge ON contibadge.IDConto = p.IdConto "

        sql = sql & vbNewLine & "  LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
        sql = sql & vbNewLine & "  LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID"
        sql = sql & vbNewLine & "  LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql = sql & vbNewLine & "  LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        sql = sql & vbNewLine & "  LEFT JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "


        ' F_Filtra supplies the whole WHERE clause, or an empty string when no filter is set.
        sql = sql & vbNewLine & F_Filtra()

        sql = sql & vbNewLine & "  ORDER BY "
        ' Check2 switches both this ordering and the date column filtered in F_Filtra between
        ' transaction date and report date.
        If Check2.CheckState = CheckState.Checked Then
            sql = sql & vbNewLine & "  dataTransazione, DataReport,NumeroTransazione"

        Else
            sql = sql & vbNewLine & "  DataReport, NumeroTransazione"
        End If


        ' From here a runtime error shows its message and resumes at the next statement, so a
        ' failed query leaves the grid bound to an empty table.
        On Error GoTo errEle_R

        Apri_Cs()
        Elenco = New DataTable

        CommandR = cs.CreateCommand

        CommandR.CommandText = sql
        StringaExportDataGridR = CommandR.CommandText
        Elenco.Clear()

        ' The reader is read completely into Elenco before the connection is closed, so the grid
        ' keeps its rows afterwards.
        Elenco.Load(CommandR.ExecuteReader)
        CommandR.Dispose()

        DataGrid1.InitializeLifetimeService()

        Dim DatasourceR As BindingSource = New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = DatasourceR

        DataGrid1.RowTemplate.Height = 22

        Cs_close(cs, CommandR)

        DataGrid1.Refresh()
        DataGrid1.ReadOnly = True
        ' Formatting by index runs with errors suppressed, so an index that does not exist is
        ' skipped rather than stopping the method.
        On Error Resume Next

        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1

            DataGrid1.Columns(i).ReadOnly = True

        Next i
        ' DataTransazione (column 1) is visible only when Check2 makes it the filtered and ordered
        ' date.
        If Check2.CheckState = CheckState.Checked Then
            DataGrid1.Columns(1).Visible = True
            DataGrid1.Columns(1).Width = 100
            DataGrid1.Columns(2).Width = 100
        Else
            DataGrid1.Columns(1).Visible = False
            DataGrid1.Columns(2).Width = 100
        End If

        ' IDTransazione, IdValuta, the project id and IdSede are hidden; the text columns beside
        ' them show the readable values.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(3).Width = 70
        DataGrid1.Columns(5).HeaderText = "Sede Reg."
        DataGrid1.Columns(4).Width = 70

        DataGrid1.Columns(6).Width = 300

        DataGrid1.Columns(7).Width = 130
        DataGrid1.Columns(8).Visible = False
        DataGrid1.Columns(9).Width = 70
        DataGrid1.Columns(10).Width = 120
        DataGrid1.Columns(11).Width = 120
        DataGrid1.Columns(12).Width = 120
        DataGrid1.Columns(13).Width = 120
        DataGrid1.Columns(10).HeaderText = "Dare in Valuta"
        DataGrid1.Columns(11).HeaderText = "Avere in Valuta"
        DataGrid1.Columns(12).HeaderText = "Dare in €"
        DataGrid1.Columns(13).HeaderText = "Avere in €"

        DataGrid1.Columns(15).Visible = False
        DataGrid1.Columns(16).Width = 220

        ' This width of 100 replaces the 220 set just above.
        DataGrid1.Columns(16).HeaderText = "Progetto Competenza"
        DataGrid1.Columns(16).Width = 100

        DataGrid1.Columns(17).Visible = False

        DataGrid1.Columns(18).HeaderText = "Sede Comp."
        DataGrid1.Columns(19).HeaderText = "Sede Amm."
        DataGrid1.Columns(22).Width = 70

        ' Amounts get thousands separators, two decimals and right alignment; this loop also sets
        ' their final width to 100, overriding the 120 set above.
        For i = 10 To 13
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next i

        ' Tasso gets four decimals so small rate differences stay visible.
        For i = 14 To 14
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            DataGrid1.Columns(i).Width = 80
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next i


        On Error Resume Next
        ' When a previous position is stored in PosDgvR, the grid scrolls back to PosStartR, the
        ' default selection on the first rows is cleared, and the stored row becomes the selected
        ' one.
        If IsNt(PosDgvR) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStartR
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgvR).Selected = True
        End If

        ' Exit Sub keeps normal flow out of the error handler below.
        Exit Sub
errEle_R:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Builds the WHERE clause from the filter controls and shared fields; each condition looks for
    ''' "where" in the text so far and either adds it, jumping past the "and" with GoTo, or prefixes
    ''' "and". For example, C_Conto = 5 with Check1 ticked yields where P.idconto = 5 and p.badge is
    ''' null. Numeric keys are concatenated as they are, and text values have their single quotes
    ''' doubled.
    ''' </summary>
    Private Function F_Filtra() As String
        Dim appoggio = ""
        Dim sr = ""

        appoggio = sr
        If IsNt(C_Conto) = False Then
            If InStr(1, sr, "where") <> 0 Then
                Dim appp = 1
            Else
                sr = sr & vbNewLine & "  where "
                GoTo contin
            End If
            sr = sr & vbNewLine & "  and "
contin:
            sr = sr & vbNewLine & "  P.idconto = " & C_Conto
        End If
        ' Excludes every row whose transaction, identified by the same numerotransazione and
        ' idsede, has any line on either closing account given by Id_contoChiusuraE or
        ' Id_contoChiusuraP.
        If CheckBox4.CheckState = CheckState.Checked Then
            If InStr(1, sr, "where") <> 0 Then
                Dim appp = 1
            Else
                sr = sr & vbNewLine & "  where "
                GoTo contin10
            End If
            sr = sr & vbNewLine & "  and "
contin10:
            sr = sr & vbNewLine & "  (NOT EXISTS"
            sr = sr & vbNewLine & "  (SELECT  * FROM  " & NomeContabilità & " AS B "
            sr = sr & vbNewLine & "   WHERE"
            sr = sr & vbNewLine & "  (B.numerotransazione = P.numerotransazione"
            sr = sr & vbNewLine & "  and B.idsede = P.idsede)"
            sr = sr & vbNewLine & "  and ("

            sr = sr & vbNewLine & "  b.idconto = " & Id_contoChiusuraE()
            sr = sr & vbNewLine & "  or"
            sr = sr & vbNewLine & "  b.idconto = " & Id_contoChiusuraP()
            sr = sr & vbNewLine & " ))) "

        End If
        ' Check1 takes precedence over the badge choice: it keeps only rows without a badge and
        ' ignores P_Badge.
        If Check1.CheckState = CheckState.Checked Then
            If InStr(1, sr, "where") <> 0 Then
                Dim appp = 1
            Else
                sr = sr & vbNewLine & "  where "
                GoTo contin16
            End If
            sr = sr & vbNewLine & "  and "
contin16:
            sr = sr & vbNewLine & "   p.badge is null   "
        Else
            If IsNt(P_Badge) = False Then
                If InStr(1, sr, "where") <> 0 Then
                    Dim appp = 1
                Else
                    sr = sr & vbNewLine & "  where "
                    GoTo contin21
                End If
                sr = sr & vbNewLine & "  and "
contin21:
                sr = sr & vbNewLine & "  ( p.badge = '"
                ' Quotes in the badge are doubled so the value stays inside the SQL literal.
                sr = sr & Replace(P_Badge, "'", "''")
                sr = sr & "' "
                sr = sr & vbNewLine & " ) "
            End If
        End If
        ' Both dates give an inclusive between; only the end date gives a strictly-before
        ' comparison through MinoreStringaData; only the start date compares against the day
        ' before it.
        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            If InStr(1, sr, "where") <> 0 Then
                Dim appp = 1
            Else
                sr = sr & vbNewLine & "  where "
                GoTo contin1
            End If
            sr = sr & vbNewLine & "  and "
contin1:
            If Check2.CheckState = CheckState.Checked Then
                sr = sr & vbNewLine & "  P.DataTransazione between "
            Else
                sr = sr & vbNewLine & "  P.DataReport between "
            End If

            sr = sr & StringaData(CDate(DataInizio.Text))
            sr = sr & vbNewLine & "  and "
            sr = sr & StringaData(CDate(DataFine.Text))
        Else
            If IsNt(DataFine.Text) = False Then
                If InStr(1, sr, "where") <> 0 Then
                    Dim appp = 1
                Else
                    sr = sr & vbNewLine & "  where "
                    GoTo contin2
                End If
                sr = sr & vbNewLine & "  and "
contin2:
                If Check2.CheckState = CheckState.Checked Then
                    sr = sr & vbNewLine & "  P.DataTransazione < "
                Else
                    sr = sr & vbNewLine & "  P.DataReport < "
                End If

                sr = sr & MinoreStringaData(CDate(DataFine.Text))

            Else
                If IsNt(DataInizio.Text) = False Then

                    ' InizioPeriodo and periodo are shared fields set here as a side effect;
                    ' DateSerial rolls day 0 back, so a start of 1 March makes periodo the last
                    ' day of February, and for date-only values the condition keeps rows from 1
                    ' March on.
                    InizioPeriodo = DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), Day(DataInizio.Text))
                    periodo = DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), Day(DataInizio.Text) - 1)

                    If InStr(1, sr, "where") <> 0 Then
                        Dim appp = 1
                    Else
                        sr = sr & vbNewLine & "  where "
                        GoTo contin3
                    End If
                    sr = sr & vbNewLine & "  and "
contin3:
                    If Check2.CheckState = CheckState.Checked Then
                        sr = sr & vbNewLine & "  P.DataTransazione > "
                    Else
                        sr = sr & vbNewLine & "  P.DataReport > "
                    End If

                    sr = sr & StringaData(periodo)
                End If
            End If
        End If

        If IsNt(C_Progetto) = False Then

            If InStr(1, sr, "where") <> 0 Then
                Dim appp = 1
            Else
                sr = sr & vbNewLine & "  where "
                GoTo contin7
            End If
            sr = sr & vbNewLine & "  and "
contin7:
            sr = sr & vbNewLine & "  idprogettorendiconto = "
            sr = sr & C_Progetto
        End If
        If IsNt(C_Sede) = False Then
            If InStr(1, sr, "where") <> 0 Then
                Dim appp = 1
            Else
                sr = sr & vbNewLine & "  where "
                GoTo contin4
            End If
            sr = sr & vbNewLine & "  and "
contin4:
            ' C_Sede filters on the competence office, not on P.IdSede.
            sr = sr & vbNewLine & "  ( idsedecompetenza = "
            sr = sr & C_Sede
            sr = sr & vbNewLine & "  )"
        End If
        If IsNt(C_SedeAmm) = False Then
            If InStr(1, sr, "where") <> 0 Then
                Dim appp = 1
            Else
                sr = sr & vbNewLine & "  where "
                GoTo contin20
            End If
            sr = sr & vbNewLine & "  and "
contin20:
            sr = sr & vbNewLine & "  (P.idsedeamm = "
            sr = sr & C_SedeAmm
            sr = sr & vbNewLine & " ) "
        End If
        If IsNt(C_Valuta) = False Then
            If InStr(1, sr, "where") <> 0 Then
                Dim appp = 1
            Else
                sr = sr & vbNewLine & "  where "
                GoTo contin5
            End If
            sr = sr & vbNewLine & "  and "
contin5:
            sr = sr & vbNewLine & "  ( P.idValuta = " & C_Valuta
            sr = sr & vbNewLine & "  )"
        End If

        If IsNt(Europrelievi.Text) = False Then
            ' The amount is compared in hundredths: 12.34 becomes 1234 and matches a row when any
            ' of the four amount columns times 100 equals it; Int drops digits past the second
            ' decimal, so 12.349 also becomes 1234.
            SVal = Int((CDec(Europrelievi.Text) + 0) * 100)
            If InStr(1, sr, "where") <> 0 Then
                Dim appp = 1
            Else
                sr = sr & vbNewLine & "  where "
                GoTo contin6
            End If
            sr = sr & vbNewLine & "  and "
contin6:
            sr = sr & vbNewLine & "    (P.eurodepositi*100 = " & SVal & " or P.europrelievi*100 = " & SVal
            sr = sr & vbNewLine & "   or P.importodepositi*100 = " & SVal & " or P.importoprelievi*100 = " & SVal & ")"

        End If

        If IsNt(Text1.Text) = False Then

            If InStr(1, sr, "where") <> 0 Then
                Dim appp = 1
            Else
                sr = sr & vbNewLine & "  where "
                GoTo contin8
            End If
            sr = sr & vbNewLine & "  and "
contin8:

            ' The free text is matched as a substring of description, Ref_Nr or badge, with single
            ' quotes doubled.
            Dim testoCercato As String = Replace(Text1.Text, "'", "''")
            sr = sr & vbNewLine & "    (P.description like '%" + testoCercato + "%' or P.Ref_Nr like '%" + testoCercato + "%' or P.badge like '%" + testoCercato + "%')"

        End If

        appoggio = sr
        Return appoggio
    End Function

    Private Sub Text1_Enter(eventSender As Object, eventArgs As EventArgs) Handles Text1.Enter
        With Text1
            ' Selecting all on entry lets a new search text replace the old one.
            Text1.Select(0, Len(Text1.Text))
        End With
    End Sub


    Private Sub Text1_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Text1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            ' Enter only moves focus to the search button; the search itself runs when Command2 is
            ' clicked.
            Command2.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True

    End Sub
    Private Sub Command2_Click(sender As Object, e As EventArgs) Handles Command2.Click
        ' Shows one grid and fills it, taking the first ticked option in the order Check3,
        ' CheckBox1, CheckBiB, CheckBox2, CheckBox3; with none ticked the current view stays as it
        ' is. Each branch loads its grid before computing its totals.
        If Check3.CheckState = CheckState.Checked Then
            DataGrid1.Visible = True
            DataGridSaldi.Visible = False
            DataGridSaldiBiB.Visible = False
            DataGridSaldiBiB1.Visible = False
            DataGridSaldiCB.Visible = False
            Ridimensiona()
            Calcola_totali()
        Else
            If CheckBox1.CheckState = CheckState.Checked Then
                DataGrid1.Visible = False
                DataGridSaldi.Visible = False
                DataGridSaldiBiB.Visible = True
                DataGridSaldiBiB1.Visible = False
                DataGridSaldiCB.Visible = False
                RidimensionaBiB()
                Calcola_totaliBiB1()
            Else
                If CheckBiB.CheckState = CheckState.Checked Then
                    DataGrid1.Visible = False
                    DataGridSaldi.Visible = False
                    DataGridSaldiBiB.Visible = False
                    DataGridSaldiBiB1.Visible = True
                    DataGridSaldiCB.Visible = False
                    RidimensionaBiB1()
                    Calcola_totaliBiB1()
                Else
                    If CheckBox2.CheckState = CheckState.Checked Then
                        DataGrid1.Visible = False
                        DataGridSaldi.Visible = False
                        DataGridSaldiBiB.Visible = False
                        DataGridSaldiBiB1.Visible = False
                        DataGridSaldiCB.Visible = True
                        RidimensionaCB()
                        Calcola_totaliCB()

                    Else
                        If CheckBox3.CheckState = CheckState.Checked Then
                            DataGrid1.Visible = False
                            DataGridSaldi.Visible = True
                            DataGridSaldiBiB.Visible = False
                            DataGridSaldiBiB1.Visible = False
                            DataGridSaldiCB.Visible = False
                            RidimensionaBadgeSaldi()
                            Calcola_totaliSaldi()
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub DCTipoAnagrafica_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCTipoAnagrafica.SelectionChangeCommitted
        ' Stores the chosen registry type in C_tipo and moves focus to DataCombo3; a commit with
        ' no value changes nothing.
        If DCTipoAnagrafica.SelectedValue Is Nothing Then Exit Sub

        C_tipo = DCTipoAnagrafica.SelectedValue
        DCTipoAnagrafica.Text = DCTipoAnagrafica.GetItemText(DCTipoAnagrafica.SelectedItem)

        DataCombo3.Focus()
    End Sub
End Class
