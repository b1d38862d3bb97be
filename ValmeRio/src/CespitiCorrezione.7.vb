' Formats one worksheet row through the shared Excel objects MyXl and xlSheet, saves the workbook
' under a name built from Titolo, and handles two form inputs. Double-clicking a grid row stores
' its transaction number, site and scroll position in shared fields, and VisualizzaAmm runs only
' after they are set. The date box checks its text on Return or Tab through Formatta_data. It
' moves focus to DcProgettoL0 only when Cancel comes back True and the date is not earlier than
' LaDataDef.
Option Strict Off
Option Explicit On
Partial Friend Class CespitiCorrezione
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every formatting statement acts on Excel's current Selection, so each block depends on the
    ''' Select just before it, and reordering the Select calls changes which cells are formatted.
    ''' </summary>
    Private Sub FormattaCelleCespite(ByRef Rig As Integer)
        xlSheet.Range("A" & Rig & ":B" & Rig).Select()

        With MyXl.Application.Selection
            .HorizontalAlignment = Excel.Constants.xlCenter
            .VerticalAlignment = Excel.Constants.xlBottom
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Excel.Constants.xlContext
            .MergeCells = False
        End With

        ' Alignment and MergeCells are set on A:B first, then the two cells are merged into one
        ' labelled block.
        MyXl.Application.Selection.Merge()

        'Colore
        With MyXl.Application.Selection.Interior
            .Pattern = Excel.Constants.xlSolid
            .PatternColorIndex = Excel.Constants.xlAutomatic
            .TintAndShade = 0.799981688894314
            .PatternTintAndShade = 0
        End With
        'Colore
        xlSheet.Range("A" & Rig & ":B" & Rig).Select()
        ' After selecting A:B, the active cell is column A of row Rig, so the label lands in the
        ' merged block.
        MyXl.Application.ActiveCell.FormulaR1C1 = "Quota ammortamento su"


        xlSheet.Range("C" & Rig & ":E" & Rig).Select()
        With MyXl.Application.Selection
            .HorizontalAlignment = Excel.Constants.xlCenter
            .VerticalAlignment = Excel.Constants.xlBottom
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Excel.Constants.xlContext
            .MergeCells = False
        End With

        MyXl.Application.Selection.Merge() 'colore
        ' Only the single cell F gets the fill and the label; C:E is merged but left without
        ' colour or text.
        xlSheet.Range("F" & Rig & "").Select()
        With MyXl.Application.Selection.Interior
            .Pattern = Excel.Constants.xlSolid
            .PatternColorIndex = Excel.Constants.xlAutomatic
            .TintAndShade = 0.799981688894314
            .PatternTintAndShade = 0
        End With

        MyXl.Application.ActiveCell.FormulaR1C1 = "Fondo su"
        xlSheet.Range("G" & Rig & ":I" & Rig).Select()
        With MyXl.Application.Selection
            .HorizontalAlignment = Excel.Constants.xlCenter
            .VerticalAlignment = Excel.Constants.xlBottom
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Excel.Constants.xlContext
            .MergeCells = False
        End With

        MyXl.Application.Selection.Merge()

        xlSheet.Range("A16" & ":I" & Rig).Select() : xlSheet.Range("G" & Rig & "").Activate()
        ' bordi
        MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Excel.Constants.xlNone
        MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Excel.Constants.xlNone
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeLeft)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With

        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeTop)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeBottom)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeRight)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideVertical)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With

    End Sub

    Private Sub Salva()
        Dim NomeFile As String

        ' Excel is hidden before saving, and the file name is "Cespite" followed by the title
        ' text, e.g. "A1" gives "CespiteA1".
        MyXl.Application.Visible = False
        NomeFile = "Cespite" & Titolo.Text

        SalvaXls(NomeFile)

        Me.Cursor = Cursors.Default
        ' Close_rrcd runs only after SalvaXls returns, and the cursor is reset both before and
        ' after it.
        Close_rrcd()

        Me.Cursor = Cursors.Default

    End Sub

	Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick

		' If there is no current row, the handler stops before N_transizione and Sede_Passaggio
		' are read and before VisualizzaAmm runs.
		On Error Resume Next
        ' Under On Error Resume Next, a failing statement is skipped and execution continues with
        ' the next one.
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        If DataGrid1.CurrentRow Is Nothing Then Exit Sub

        On Error Resume Next
        ' The first visible row and the current row index are kept in shared fields before the row
        ' values are read.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
        Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value

        VisualizzaAmm()

		DcProgettoL1.Focus()
	End Sub

	Private Sub Datatransazione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataTransazione.KeyPress
        Dim Cancel As Boolean
        ' The typed character is turned into its code and compared with Keys.Return (13) and
        ' Keys.Tab (9).
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim appoggio As String

		If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = System.Windows.Forms.Keys.Tab Then
			appoggio = DataTransazione.Text
			Call Formatta_data(appoggio, Cancel)
			' Formatta_data receives the text copy and Cancel, and the branches depend on what it
			' leaves in them.
			If Cancel = False And IsNt(appoggio) = False Then
				With DataTransazione
					.Select(0, Len(.Text))
				End With
				DataTransazione.Focus()
			ElseIf Cancel = True Then
				DataTransazione.Text = appoggio
				' The date is compared with LaDataDef; an earlier date empties the box instead of
				' moving focus.
				If CDate(DataTransazione.Text) < LaDataDef Then
					DataTransazione.Text = ""
				Else
                    DcProgettoL0.Focus()
                End If
			End If

		End If

		' The character is written back unchanged, and the key is marked handled only when its
		' code is 0.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	''' <summary>
	''' Selecting all text on entry means that typing replaces the whole date.
	''' </summary>
	Private Sub Datatransazione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataTransazione.Enter
		With DataTransazione
			.Select(0, Len(.Text))
		End With
	End Sub

End Class
