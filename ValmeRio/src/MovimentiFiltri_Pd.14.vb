' Loads a balance listing into DataGrid2 and lays it out according to the form's filter
' checkboxes. The start date and CheckTp choose which SQL builder supplies the query. The result
' is loaded into the shared ElencoS table and bound through a BindingSource. Column visibility,
' widths and number formats are then set by fixed position, followed by localized headers and a
' restored scroll and selection position. Errors while opening, running or binding go to a handler
' that shows the message and saves the SQL text through SalvaInTxtComando.
Imports System.Data.SqlClient

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Drawing.Color

Partial Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Column indices 0 to 20 are fixed positions, so the query from StringaSaldi or
    ''' RidimensionaSaldiParziali must return its columns in the order the header lists at the end
    ''' expect.
    ''' </summary>
    Private Sub RidimensionaSaldi()
        On Error Resume Next

        ' Only DataGrid2 is left visible; the same visibility set is applied again after binding.
        DataGrid2.Visible = True
        DataGrid1.Visible = False
        DataGrid3.Visible = False
        DataGridAICS.Visible = False
        DataGridAC.Visible = False

        ElencoS = New DataTable()
        ' Or does not short-circuit, so all three tests run. StringaSaldi is used when the start
        ' date equals C_DataEsercizio, when IsNt holds for it, or when CheckTp is ticked; any
        ' other date goes to RidimensionaSaldiParziali.
        If DataInizio.Text = C_DataEsercizio Or IsNt(DataInizio.Text) Or CheckTp.CheckState = CheckState.Checked Then
            sql = StringaSaldi()
        Else
            sql = RidimensionaSaldiParziali()
        End If

        ' From here until the next On Error Resume Next, a failure jumps to ErrManager. Resume
        ' Next there then continues with the statement after the one that failed.
        On Error GoTo ErrManager
        Apri_Cs1()
        ElencoS = New DataTable()

        Command02 = cs1.CreateCommand()
        Command02.CommandText = sql
        ' Keeps the executed SQL text in StringaExportDataGrid2, a member shared with the rest of
        ' the form.
        StringaExportDataGrid2 = Command02.CommandText
        ElencoS.Clear()
        ElencoS.Load(Command02.ExecuteReader())
        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()

        ' The grid stays writable while it is bound and its header cells are replaced. It is set
        ' read-only again once the binding is done.
        DataGrid2.ReadOnly = False
        Dim bs2 As New BindingSource(ElencoS, Nothing)
        DataGrid2.DataSource = bs2
        If DataGrid2.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid2.Columns
                ' Each header is replaced by an auto-filter header cell built from the existing
                ' one, which gives every column its filter dropdown.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
                col.DefaultCellStyle.BackColor = LightGray
            Next
        End If


        DataGrid2.RowTemplate.Height = 19
        DataGrid2.ReadOnly = True
        Cs_close(cs1, Command02)

        ' The rest of the method runs under Resume Next. Any statement that fails, such as a
        ' column index the query did not return, is skipped silently.
        On Error Resume Next

        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Visible = True
            DataGrid2.Columns(i).DefaultCellStyle.BackColor = LightGray
        Next
        DataGrid2.Visible = True
        DataGrid3.Visible = False
        DataGrid1.Visible = False
        DataGridAICS.Visible = False
        DataGridAC.Visible = False

        ' Columns 0 and 1 are never shown. Columns 2 to 7 depend on Check17 and columns 8 and 9 on
        ' Check15.
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).Visible = False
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

        ' Only the width is set here; the visibility of column 12 is decided further down from
        ' Check8.
        If Check8.CheckState = CheckState.Checked Then
            DataGrid2.Columns(12).Width = 70
        Else
        End If

        DataGrid2.Columns(13).Width = 120
        DataGrid2.Columns(14).Width = 200
        DataGrid2.Columns(15).Width = 200
        DataGrid2.Columns(16).Width = 200
        DataGrid2.Columns(17).Width = 200
        DataGrid2.Columns(18).Width = 200
        DataGrid2.Columns(19).Width = 200

        ' A later loop hides every column from 18 onward, so the width of 300 set here does not
        ' survive. Column 18 is shown again below with width 180.
        If Check10.CheckState = CheckState.Checked Then
            DataGrid2.Columns(18).Width = 300
        Else
            DataGrid2.Columns(18).Visible = False
        End If

        ' Column 19 is shown when Check11 is ticked or when IsNt returns False for C_SedeComp.
        If Check11.CheckState = CheckState.Checked Or IsNt(C_SedeComp) = False Then
            DataGrid2.Columns(19).Width = 150
        Else
            DataGrid2.Columns(19).Visible = False
        End If

        ' Columns 13 and 14 hold amounts shown with two decimals; for example, 1234567.891 appears
        ' as 1,234,567.89 under a culture that uses those separators.
        For i = 13 To 14
            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        If CheckBox2.CheckState = CheckState.Checked Then
            DataGrid2.Columns(15).Width = 50

            For i = 16 To 16
                DataGrid2.Columns(i).Width = 90
                DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            Next

            For i = 17 To 17
                DataGrid2.Columns(i).Width = 90
                DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                ' Column 17 keeps four decimals, so 1.23456 appears as 1.2346.
                DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            Next
        Else
            For i = 15 To 17
                DataGrid2.Columns(i).Visible = False
            Next
        End If

        If Check10.CheckState = CheckState.Checked And Check15.CheckState = CheckState.Checked Then
            DataGrid2.Columns("Budget").Visible = True
            DataGrid2.Columns("Budget").Width = 90
            DataGrid2.Columns("Budget").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid2.Columns("Budget").DefaultCellStyle.Format = "#,##0.00"
        End If
        ' Hides every column from index 18 to the end, including Budget if it sits there. The
        ' blocks that follow switch back on only the columns whose checkbox asks for them.
        For i = 18 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Visible = False
        Next
        ' The Budget setup repeats after the hiding loop because that loop can undo the first one.
        If Check10.CheckState = CheckState.Checked And Check15.CheckState = CheckState.Checked Then
            DataGrid2.Columns("Budget").Visible = True
            DataGrid2.Columns("Budget").Width = 90
            DataGrid2.Columns("Budget").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid2.Columns("Budget").DefaultCellStyle.Format = "#,##0.00"
        End If
        DataGrid2.Columns(12).Visible = False
        If Check8.CheckState = CheckState.Checked Then
            DataGrid2.Columns(12).Visible = True
            DataGrid2.Columns(12).Width = 50
        End If

        If Check10.CheckState = CheckState.Checked Then
            DataGrid2.Columns(18).Visible = True
            DataGrid2.Columns(18).Width = 180
        End If

        If Check11.CheckState = CheckState.Checked Or IsNt(C_SedeComp) = False Then
            DataGrid2.Columns(19).Visible = True
            DataGrid2.Columns(19).Width = 120
        End If
        ' Column 20 is shown only when Check12 is ticked; otherwise the loop above keeps it
        ' hidden.
        If Check12.CheckState = CheckState.Checked Then
            DataGrid2.Columns(20).Visible = True
            DataGrid2.Columns(20).Width = 120
        End If

        ' Calcola_totali runs only after the data is bound and the columns are laid out.
        Calcola_totali()
        Dim iCol As Integer
        iCol = 0

        ' Headers are assigned by position: iCol goes from 0 to 20, setting 21 headers. Both
        ' language lists must stay in step with the query's column order.
        Select Case Id_LinguaClient
            Case "EN"
                DataGrid2.Columns(iCol).HeaderText = "Order By" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "IDMacro" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Kind" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Key" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "B. Line" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Master" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Account" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Sub Account" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "B. Line" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "B. Line" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Badge" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Deb_Creditor" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Curr" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Balance" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Balance in €" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Iso Valuta" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Bal. Report" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Avg. Rate" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Project" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Comp" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Field"

            Case Else
                DataGrid2.Columns(iCol).HeaderText = "Ordine" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "IDMacro" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Natura" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "IdGruppi" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "B. Line" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Conto" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Sottoconto" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Sotto Conto" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "B. Line" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "B. Line" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Badge" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Deb_Creditore" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Val" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Saldo" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Saldo in €" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Iso Valuta" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "S. Report" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Cambio M." : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Progetto" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Comp" : iCol = iCol + 1
                DataGrid2.Columns(iCol).HeaderText = "Field"

        End Select

        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next

        ' PosDgv2 and PosStart2 are state kept elsewhere in the form. The grid scrolls back to row
        ' PosStart2 and clears the selection on that row and on row 0. Row PosDgv2 is then
        ' selected; an index beyond the rows just fails silently under Resume Next.
        If IsNt(PosDgv2) = False Then
            DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(0).Selected = False
            DataGrid2.Rows(PosDgv2).Selected = True
        End If

        ' Stops the normal path before it reaches the handler.
        Exit Sub
ErrManager:
        ' Shows the error and saves the SQL text that was being run, then continues with the
        ' statement after the failing one.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub
End Class
