' A search form that lists administrative info records filtered by project, branch and a date
' range, and can send the results to Excel or to a print form. On Enter or Tab, each date box is
' checked by Formatta_data, and focus then moves from start date to end date, project combo,
' branch combo and the search button. Combo selections store their keys in C_Progetto and C_Sede,
' and pressing Delete sets them back to zero. Command2 builds the query from those keys and the
' date texts, fills DataGrid1 and keeps the query text, which the export checks before it runs.
Imports System.Data.SqlClient
Imports Excel = Microsoft.Office.Interop.Excel
Public Class Info_amm_Look
    ''' <summary>
    ''' Selecting the whole text on entry means typing replaces the old date instead of adding to
    ''' it.
    ''' </summary>
    Private Sub IdDateStart_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IdDateStart.Enter
        With IdDateStart
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub IdDateStart_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IdDateStart.KeyPress
        ' Only Enter (13) and Tab (9) trigger validation; other keys pass through to the box
        ' unchanged.
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        Dim InvioDato As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Dim res As String = IdDateStart.Text
            ' Formatta_data sets InvioDato, and the value left in res after the call is what gets
            ' written back into the box.
            Formatta_data(res, InvioDato)
            ' On a failed check the text is reselected and focus stays here, so the user cannot
            ' move on with that value.
            If InvioDato = False Then
                With IdDateStart
                    .Select(0, Len(.Text))
                End With
                IdDateStart.Focus()
            ElseIf InvioDato = True Then
                IdDateStart.Text = res
                IdDateEnd.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub IdDateEnd_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IdDateEnd.Enter
        With IdDateEnd
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Iddateend_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IdDateEnd.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        Dim InvioDato As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Dim res As String = IdDateEnd.Text
            Formatta_data(res, InvioDato)

            ' Focus is held only when formatting fails and IsNt(res) is False; when IsNt(res) is
            ' True nothing happens here, so the end date can be left as it is.
            If InvioDato = False And IsNt(res) = False Then
                With IdDateEnd
                    .Select(0, Len(.Text))
                End With
                IdDateEnd.Focus()
            ElseIf InvioDato = True Then
                IdDateEnd.Text = res
                ' AndAlso keeps CDate from running on the start text when IsNt reports it. If the
                ' start date is later than the end date, focus goes back to the start box for
                ' correction; otherwise it moves on to the project combo.
                If IsNt(IdDateStart.Text) = False AndAlso (CDate(IdDateStart.Text) > CDate(IdDateEnd.Text)) Then
                    IdDateStart.Focus()
                Else
                    DCProgetto.Focus()
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Info_amm_Look_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Errors raised inside Back_Form are ignored, so closing the form is never stopped by
        ' them.
        On Error Resume Next
        Back_Form()
        Exit Sub
    End Sub
    Private Sub Info_amm_Look_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Labels are translated first, then the project and branch combos are filled.
        TraduciFormInfo_amm_Look()
        CaricaCBProject(DCProgetto, True)
        CaricaCBSedi(DCSede)
    End Sub
    ''' <summary>
    ''' This command object is passed to CaricaDGridView on every search.
    ''' </summary>
    Private Command As New SqlCommand
    ''' <summary>
    ''' Holds the text of the last query run; Command8 checks it with IsNt before exporting.
    ''' </summary>
    Private StringaExportDataGrid1 As String
    Private PosStart1 As Double
    Private PosDgv1 As Double
    ''' <summary>
    ''' C_Sede and C_Progetto are the keys taken from the combos' SelectedValue; the Delete key
    ''' resets each one to 0.
    ''' </summary>
    Private C_Sede As Double
    Private C_Progetto As Double
    Private ElencoInfo As New DataTable
    Private Sub DCProgetto_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCProgetto.Enter
        With DCProgetto
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DcProgetto_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles DCProgetto.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            DCSede.Focus()
        End If
    End Sub
    Private Sub DCProgetto_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DCProgetto.KeyUp
        ' Delete without Shift sets the key to 0; whether the next search then drops this filter
        ' depends on IsNt(0) in Command2.
        If e.Shift = False And e.KeyCode = Keys.Delete Then
            C_Progetto = 0
        End If
    End Sub
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCProgetto.SelectionChangeCommitted
        ' With no selected value the previous key is kept as it was.
        If DCProgetto.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' The selected value is converted with CDbl, so the combo's value member must be numeric.
        C_Progetto = CDbl(DCProgetto.SelectedValue)
        DCProgetto.Text = DCProgetto.GetItemText(DCProgetto.SelectedItem)
        DCSede.Focus()
    End Sub
    Private Sub DCSede_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCSede.Enter
        With DCSede
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DcSede_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles DCSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            Command2.Focus()
        End If
    End Sub
    Private Sub DCSede_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DCSede.KeyUp
        If e.Shift = False And e.KeyCode = Keys.Delete Then
            C_Sede = 0
        End If
    End Sub
    Private Sub DcSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCSede.SelectionChangeCommitted
        If DCSede.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Sede = CDbl(DCSede.SelectedValue)
        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
        Command2.Focus()
    End Sub
    Private Sub Command2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command2.Click
        ' sql is not declared in this class; it is rebuilt here from the SELECT keyword on each
        ' search.
        sql = "SELECT "
        sql += ControlChars.CrLf & " Città"
        sql += ControlChars.CrLf & " , TitoloBreve as Project"
        sql += ControlChars.CrLf & " , I.Data"
        sql += ControlChars.CrLf & " , T.Descrizione"
        sql += ControlChars.CrLf & " , I.note "
        sql += ControlChars.CrLf & " FROM "
        sql += ControlChars.CrLf & " PROGETTI"
        ' The inner joins keep only projects that have a branch and at least one info row; the
        ' left join keeps info rows that have no matching type, in which case Descrizione is null.
        sql += ControlChars.CrLf & " INNER JOIN elencosedi ON progetti.IdSede = elencosedi.IdSede "
        sql += ControlChars.CrLf & " INNER JOIN Info_Amministrative AS I ON dbo.progetti.ID = I.IdProgetto"
        sql += ControlChars.CrLf & " left join Tipo_InfoAmministrative AS T on I.IdInfo = T.IdTipoInfoAmm "
        If IsNt(C_Progetto) = False Then
            sql += ControlChars.CrLf & " where "
            ' id here is the progetti key, and the numeric key is placed straight into the SQL
            ' text.
            sql += ControlChars.CrLf & " (id = " & C_Progetto & ")"
        End If
        If IsNt(C_Sede) = False Then
            ' The binary InStr looks for the lowercase "where" added above, to choose between
            ' starting the clause and adding "and". Example: project 12 and branch 3 give "where
            ' (id = 12) and (elencosedi.idsede = 3)".
            If InStr(1, sql, "where", CompareMethod.Binary) Then
                sql += ControlChars.CrLf & " and "
            Else
                sql += ControlChars.CrLf & " where "
            End If
            sql += ControlChars.CrLf & " (elencosedi.idsede = " & C_Sede & ")"
        End If
        If IsNt(IdDateStart.Text) = False Then
            If InStr(1, sql, "where", CompareMethod.Binary) Then
                sql += ControlChars.CrLf & " and "
            Else
                sql += ControlChars.CrLf & " where "
            End If
            sql += ControlChars.CrLf & " (Data "
            If IsNt(IdDateEnd.Text) = False Then
                ' With both dates set, the filter is an inclusive BETWEEN on the date literals
                ' built by StringaData.
                sql += ControlChars.CrLf & " between " & StringaData(IdDateStart.Text) & "AND " & StringaData(IdDateEnd.Text)
            Else
                ' With only a start date, the filter is a strict greater-than on the value
                ' returned by MaggioreStringaData.
                sql += ControlChars.CrLf & " > " & MaggioreStringaData(IdDateStart.Text)
            End If
            sql += ControlChars.CrLf & ")"
        ElseIf IsNt(IdDateEnd.Text) = False Then
        End If
        sql += ControlChars.CrLf & "  order by "
        sql += ControlChars.CrLf & " Città"
        sql += ControlChars.CrLf & " , TitoloBreve"
        sql += ControlChars.CrLf & " , I.Data"
        ' The query is stored before the grid is loaded, so an export later sees the query of the
        ' last search.
        StringaExportDataGrid1 = sql
        CaricaDGridView(DataGrid1, sql, Command)

        ' These widths assume the five columns come back in SELECT order: city, project, date,
        ' description and note.
        DataGrid1.Columns(0).Width = 100
        DataGrid1.Columns(1).Width = 170
        DataGrid1.Columns(2).Width = 75
        DataGrid1.Columns(3).Width = 220
        DataGrid1.Columns(4).Width = 520
    End Sub
    Private Sub Command18_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command18.Click
        Me.Close()
    End Sub
    Private Sub Command8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command8.Click
        Dim NomeForm As String
        On Error GoTo Subtotali1IV
        If IsNt(StringaExportDataGrid1) = True Then
            Exit Sub
        End If
        ' Exports of more than 65000 rows are refused, and the user is asked to narrow the
        ' filters.
        If DataGrid1.RowCount > 65000 Then
            MsgBox("Rows exceed max allowed by excel, please apply some filters")
            Exit Sub
        End If
        ' GetExcel and FocusSheet run before xlSheet is used, and the workbook path is built from
        ' NomeFolderTemp.
        Dim FormDaStampare As String = NomeFolderTemp & "\" & "ExpForm.xlsx"
        GetExcel(FormDaStampare)
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
        With DataGrid1
            ' The grid is copied to Excel through the clipboard, selecting every row and pasting
            ' it at A1, so this replaces whatever is on the clipboard.
            .SelectAll()
            Clipboard.SetDataObject(.GetClipboardContent())
        End With
        With xlSheet
            .Range("A1").Activate()
            .Paste()
        End With
        With xlSheet.Cells
            .Select()
            .RowHeight = 14.4
            .EntireColumn.AutoFit()
            .EntireRow.AutoFit()
        End With
        ' The first pasted column is deleted and the remaining columns shift left.
        xlSheet.Columns("A:A").Select
        MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
        NomeForm = Me.Name
        SalvaXls(NomeForm)

        Exit Sub
' Any error shows its message and then resumes at the next statement, so the export goes on after
' a failed step.
Subtotali1IV:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Private Sub PrintDgBotton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintDgBotton.Click
        ' The print grid shares DataGrid1's DataSource, so it shows the rows of the last search;
        ' the title combines the combo texts with today's date.
        PrintDG.Show()
        PrintDG.Titolo.Text = "Info Admin - " & DCSede.Text & " " & DCProgetto.Text & " " & Microsoft.VisualBasic.Today
        PrintDG.DGridPrint.InitializeLifetimeService()
        PrintDG.DGridPrint.ReadOnly = False
        PrintDG.DGridPrint.DataSource = DataGrid1.DataSource
        ' Fonts are set only when there is a data source, because without one there may be no
        ' columns to style.
        If PrintDG.DGridPrint.DataSource Is Nothing = False Then
            For Each c As DataGridViewColumn In PrintDG.DGridPrint.Columns()
                c.DefaultCellStyle.Font() = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        PrintDG.DGridPrint.AutoResizeColumns()
        PrintDG.DGridPrint.AutoResizeRows()

    End Sub
    ''' <summary>
    ''' Label texts are chosen by Id_LinguaClient, any other code falls to the Case Else texts, and
    ''' errors while setting them are ignored.
    ''' </summary>
    Private Sub TraduciFormInfo_amm_Look()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Label15.Text = "Project"
                Label21.Text = "Admin Info"
                Label22.Text = "Branch"
                Label4.Text = "From"
                Label5.Text = "To"

            Case "ES"
                Label15.Text = "Proyecto"
                Label21.Text = "Admin Información"
                Label22.Text = "Rama"
                Label4.Text = "Del"
                Label5.Text = "A"


            Case "PO"
                Label15.Text = "Projeto"
                Label21.Text = "Admin Informações"
                Label22.Text = "Filial"
                Label4.Text = "De"
                Label5.Text = "A"
            Case "FR"
                Label15.Text = "Projet"
                Label21.Text = "Admin Informations"
                Label22.Text = "Branche"
                Label4.Text = "De"
                Label5.Text = "Un"

            Case Else
                Label15.Text = "Progetto"
                Label21.Text = "Info Amm"
                Label22.Text = "Sede"
                Label4.Text = "Da"
                Label5.Text = "To"
        End Select
    End Sub
End Class
