' Builds the balances view on DataGrid2: it picks a query by the start date, runs it on the shared
' connection, binds the result, and then lays out the columns by position according to the check
' boxes and the client language. The layout relies on fixed column positions 0 to 21 coming back
' from the query, so the query text, the index-based widths and formats, and the header lists must
' change together. Errors while loading the data jump to the L1 handler. The layout phase runs
' under Resume Next, so a column that does not exist skips its setting instead of stopping the
' method.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Globalization.CultureInfo
Imports VB = Microsoft.VisualBasic
Imports System.Security.Principal
Imports System.Runtime.InteropServices

Partial Class MovimentiFiltri_PdExtra
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' These check boxes, together with Check15 and CheckBox9, decide which column groups
    ''' RidimensionaSaldi shows. They are read only after the data has been loaded and bound.
    ''' </summary>
    Public WithEvents Check17 As CheckBox
    Public WithEvents Check14 As CheckBox
    Public WithEvents Check12 As CheckBox
    Public WithEvents Check11 As CheckBox
    Public WithEvents Check10 As CheckBox
    Public WithEvents Check8 As CheckBox


    ''' <summary>
    ''' Fills DataGrid2 with balances and configures it. Visibility, widths, formats and headers are
    ''' all set by column index.
    ''' </summary>
    Private Sub RidimensionaSaldi()
        On Error Resume Next
        ' DataGrid2 is shown and the other two grids are hidden before loading, so only the
        ' balances grid stays on screen.
        DataGrid2.Visible = True
        DataGrid1.Visible = False
        DataGrid3.Visible = False


        ElencoS = New DataTable

        ' Picks the query. A start date equal to C_DataEsercizio, or an empty one, uses
        ' StringaSaldi. Any other date uses RidimensionaSaldiParziali.
        If CDate(DataInizio.Text) = C_DataEsercizio Or IsNothing.IsNt(DataInizio.Text) Then
            sql = StringaSaldi()
        Else
            sql = RidimensionaSaldiParziali()
        End If

        ' From here on, any error jumps to L1, which reports it and resumes after the failing
        ' statement.
        On Error GoTo L1
        ' SalvaInTxtComando receives the query text before it runs, and again from the handler if
        ' it fails.
        SalvaInTxtComando(sql)
        Apri_Cs()
        ' A new table for each call means rows from a previous run are never mixed with the new
        ' result.
        ElencoS = New DataTable
        Command02 = cs.CreateCommand
        Command02.CommandText = sql
        ' The exact SQL text behind DataGrid2 is kept in StringaExportDataGrid2.
        StringaExportDataGrid2 = Command02.CommandText
        ElencoS.Clear()
        ElencoS.Load(Command02.ExecuteReader)
        Command02.Dispose()

        DataGrid2.InitializeLifetimeService()
        DataGrid2.ReadOnly = False
        ' The grid is bound through a BindingSource over ElencoS rather than directly to the
        ' table.
        Dim BS As New BindingSource(ElencoS, Nothing)
        DataGrid2.DataSource = BS

        If (Not DataGrid2.DataSource Is Nothing) Then

            For Each dgc As DataGridViewColumn In DataGrid2.Columns
                ' Each header cell is wrapped in an auto-filter header cell built from the
                ' original one.
                dgc.HeaderCell = _
            New DataGridViewAutoFilterColumnHeaderCell(dgc.HeaderCell)
                dgc.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif",
                                                                    10.2, System.Drawing.GraphicsUnit.Pixel)
                dgc.DefaultCellStyle.BackColor = Color.LightGray
            Next
        End If
        DataGrid2.RowTemplate.Height = 19
        DataGrid2.ReadOnly = True

        ' The connection is closed once the rows are in ElencoS, and the grid keeps working from
        ' the in-memory table.
        Cs_close(cs, Command02)
        ' Layout errors, such as a query that returns fewer columns, only skip the affected
        ' setting.
        On Error Resume Next
        ' Every column is made visible first, so columns hidden by an earlier call start from a
        ' known state.
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Visible = True
        Next i

        DataGrid2.Visible = True
        DataGrid3.Visible = False
        DataGrid1.Visible = False

        ' Columns 0 and 1 (Ordine, IDMacro) are never shown.
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).Visible = False

        ' Check17 shows or hides columns 2 to 7 as a single group.
        If Check17.CheckState = CheckState.Checked Then
            DataGrid2.Columns(2).Width = 130
            DataGrid2.Columns(3).Width = 60
            DataGrid2.Columns(4).Width = 90
            DataGrid2.Columns(5).Width = 200
            DataGrid2.Columns(6).Width = 280
            DataGrid2.Columns(7).Width = 280
        Else
            DataGrid2.Columns(2).Visible = False
            DataGrid2.Columns(3).Visible = False
            DataGrid2.Columns(4).Visible = False
            DataGrid2.Columns(5).Visible = False
            DataGrid2.Columns(6).Visible = False
            DataGrid2.Columns(7).Visible = False
        End If


        If Check15.CheckState = CheckState.Checked Then
            DataGrid2.Columns(8).Width = 130
            DataGrid2.Columns(9).Width = 250
        Else
            DataGrid2.Columns(8).Visible = False
            DataGrid2.Columns(9).Visible = False
        End If

        ' This check is inverted: when CheckBox9 is checked, column 10 (Badge) is hidden.
        If CheckBox9.CheckState = CheckState.Checked Then
            DataGrid2.Columns(10).Visible = False

        Else
            DataGrid2.Columns(10).Width = 90
        End If
        If Check14.CheckState = CheckState.Checked Then
            DataGrid2.Columns(11).Width = 350
        Else
            DataGrid2.Columns(11).Visible = False
        End If

        ' The width of 70 set here is overwritten to 50 in the visibility block further down.
        If Check8.CheckState = CheckState.Checked Then
            DataGrid2.Columns(12).Width = 70 'Valuta
        Else
        End If

        ' These are default widths for columns 13 to 19. Most are overwritten below.
        DataGrid2.Columns(13).Width = 120

        DataGrid2.Columns(14).Width = 200
        DataGrid2.Columns(15).Width = 200
        DataGrid2.Columns(16).Width = 200
        DataGrid2.Columns(17).Width = 200
        DataGrid2.Columns(18).Width = 200
        DataGrid2.Columns(19).Width = 200

        If Check10.CheckState = CheckState.Checked Then
            DataGrid2.Columns(18).Width = 300
        Else
            DataGrid2.Columns(18).Visible = False
        End If

        ' Column 19 is shown when Check11 is checked or C_SedeCompetenza is not empty. The loop
        ' further down still hides it, and only Check10 brings it back.
        If Check11.CheckState = CheckState.Checked Or Not IsNothing.IsNt(VariabiliComuni.C_SedeCompetenza) Then
            DataGrid2.Columns(19).Width = 150 ' Origine 
        Else
            DataGrid2.Columns(19).Visible = False
        End If

        ' Columns 13 and 14 (Saldo, Saldo in €) are right-aligned with thousands grouping and two
        ' decimals. For example, 1234.5 displays as 1,234.50 under a culture that uses a comma for
        ' grouping.
        For i = 13 To 14

            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next i

        ' Column 15 holds the ISO currency code, so it stays narrow and unformatted.
        DataGrid2.Columns(15).Width = 50


        For i = 16 To 16
            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next i

        ' Column 17 (Cambio M.) is shown with four decimals, so 1.08 displays as 1.0800.
        For i = 17 To 17
            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
        Next i
        ' This hides every column from 18 onward, so only the block below decides their final
        ' visibility. For example, with Check10 unchecked and Check11 checked, column 19 ends up
        ' hidden and column 20 is shown at width 120.
        For i = 18 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Visible = False
        Next i

        ' CONTROL CHECK VISIBILITA' 
        '----------------------------------------------------------------------
        DataGrid2.Columns(12).Visible = False
        If Check8.CheckState = CheckState.Checked Then
            DataGrid2.Columns(12).Visible = True
            DataGrid2.Columns(12).Width = 50
        End If

        ' Check10 shows both 18 and 19 at width 180, replacing the earlier widths of 300 and 150.
        If Check10.CheckState = CheckState.Checked Then
            DataGrid2.Columns(18).Visible = True
            DataGrid2.Columns(18).Width = 180
            DataGrid2.Columns(19).Visible = True
            DataGrid2.Columns(19).Width = 180
        End If

        ' Check11 reveals column 20 here, while the earlier test on Check11 referred to column 19.
        If Check11.CheckState = CheckState.Checked Then
            DataGrid2.Columns(20).Visible = True
            DataGrid2.Columns(20).Width = 120
        End If

        If Check12.CheckState = CheckState.Checked Then
            DataGrid2.Columns(21).Visible = True
            DataGrid2.Columns(21).Width = 120
        End If
        '----------------------------------------------------------------------
        Calcola_totali()
        ' col walks the columns from 0 to 21, one header per step, in the same order for both
        ' languages.
        Dim col As Integer
        col = 0
        ' Client language EN gets English headers. Every other value gets Italian ones. If the
        ' query adds or reorders columns, both lists must be shifted.
        Select Case Id_LinguaClient
            Case "EN"
                DataGrid2.Columns(col).HeaderText = "Order By"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "IDMacro"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Kind"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Key"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "B. Line"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Master"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Account"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Sub Account"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "B. Line"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "B. Line"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Badge"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Deb_Creditor"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Curr"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Balance"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Balance in €"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Iso Valuta"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Bal. Report"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Avg. Rate"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Project"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Project"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Comp"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Field"
            Case Else
                DataGrid2.Columns(col).HeaderText = "Ordine"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "IDMacro"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Natura"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "IdGruppi"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "B. Line"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Conto"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Sottoconto"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Sotto Conto"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "B. Line"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "B. Line"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Badge"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Deb_Creditore"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Val"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Saldo"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Saldo in €"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Iso Valuta"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "S. Report"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Cambio M."
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Progetto"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Origine"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Comp"
                col = col + 1
                DataGrid2.Columns(col).HeaderText = "Field"
        End Select

        ' Every column, including the ones shown again above, is locked against editing.
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next i

        ' Restores the previous view when PosDgv2 is set. It scrolls to PosStart2, clears the
        ' selection on the top visible row and on row 0, then selects row PosDgv2.
        If Not IsNothing.IsNt(PosDgv2) Then
            DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(0).Selected = False
            DataGrid2.Rows(PosDgv2).Selected = True

        End If

        ' Exit Sub keeps the normal path from falling into the error handler.
        Exit Sub
L1:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        ' Resume Next continues after the failing statement. For example, if ExecuteReader fails,
        ' ElencoS stays empty and the layout steps still run on the grid.
        Resume Next

    End Sub


End Class
