' Shows the bank list in a read-only grid and passes the chosen bank to the banche form. On load,
' Ridimensiona reads IdBanca and NomeBanca from the banca table into the shared Elenco table,
' binds it, hides the id column and restores a saved scroll position. A double-click or the
' command buttons set the shared Id_banca and open the banche form through LoadForm, hiding this
' form instead of closing it.
Imports System.Data.SqlClient

Friend Class Ric_banca
    Inherits System.Windows.Forms.Form
	
	Dim Posizione As Double
	Dim Command01 As New SqlCommand
	''' <summary>
	''' Index of the current row and of the first visible row, saved by Command2 and used by
	''' Ridimensiona to scroll back and reselect that row.
	''' </summary>
	Dim PosDgv1, PosStart1 As Integer
	''' <summary>
	''' Holds the SQL text that Ridimensiona used to fill the grid.
	''' </summary>
	Dim StringaExportDataGrid1 As String
	Dim C_Stato As Double

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        If IsNt(Id_banca) Then Exit Sub

        Cursor = Cursors.AppStarting
        LoadForm("banche", True)
        Hide()
        Cursor = Cursors.Default

    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

        ' The grid position is saved before Id_banca is cleared, so Ridimensiona can put the grid
        ' back where it was.
        If Not IsNt(DataGrid1.Rows.Count) Then
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = DataGrid1.CurrentRow.Index
        End If
        On Error Resume Next

        ' The banche form is opened with Id_banca at 0, unlike the double-click path, which passes
        ' the row's IdBanca.
        Id_banca = 0

        LoadForm("banche", True)
        Hide()


    End Sub

	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click	
		Close()
	End Sub

    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick

        If DataGrid1.CurrentRow Is Nothing Then Exit Sub
        ' Column 0 is the hidden IdBanca column, so rows with no value there are ignored.
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value) Then Exit Sub
        Cursor = Cursors.AppStarting
        ' The id is stored in the shared Id_banca before LoadForm, so it is already set when the
        ' banche form opens.
        Id_banca = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
        Posizione = DataGrid1.CurrentRow.Index
        LoadForm("banche", True)
        Hide()
        Cursor = Cursors.Default
        
    End Sub

    Private Sub Ric_banca_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        TraduciFormDataGrid_ric_banca()
        ComboLingua.Visible = False
        ' The combo starts hidden and holds the client language code, while TraduciFormRic_banca
        ' relabels from Id_LinguaClient.
        ComboLingua.Text = Id_LinguaClient
        TraduciFormRic_banca()
        On Error Resume Next

        Ridimensiona()


        If IsNt(Posizione) Then Exit Sub

        On Error Resume Next


    End Sub

    Private Sub Ric_banca_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Back_Form()

    End Sub
	Private Sub Ridimensiona()
		On Error Resume Next
        Apri_Cs()
		Elenco = New DataTable
		' The new Elenco table and the command use the connection opened by Apri_Cs, and Load
		' drains the reader before the command is disposed.
		Command01 = cs.CreateCommand
        Command01.CommandText = "SELECT IdBanca, NomeBanca from banca order by nomebanca"

		StringaExportDataGrid1 = Command01.CommandText

		Elenco.Clear()

        Elenco.Load(Command01.ExecuteReader())
		Command01.dispose()
		
		DataGrid1.InitializeLifetimeService()
		
		Dim dataBinder1 As New BindingSource(Elenco, Nothing)
		
		DataGrid1.ReadOnly = False
		DataGrid1.DataSource = dataBinder1
		
		If DataGrid1.DataSource Is Nothing = False Then
			Dim Col As DataGridViewColumn
			
			For Each Col In DataGrid1.Columns
				' Each bound column gets an auto-filter header cell that wraps its old header.
				Col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Col.HeaderCell)
				Col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

			Next Col
		End If

        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command01)
        ' Editing stays open only while binding and building the header cells; after that, the
        ' grid and every column are locked.
        DataGrid1.ReadOnly = True

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        ' IdBanca stays bound for the double-click lookup but is hidden, so only the name shows.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).HeaderText = "Nome "
        DataGrid1.Columns(1).ReadOnly = True

        DataGrid1.Columns(1).Width = 520

        On Error Resume Next
        ' On Error Resume Next lets an empty grid pass. For example, PosStart1 = 10 and PosDgv1 =
        ' 14 scroll row 10 to the top and leave only row 14 selected.
        DataGrid1.Rows(0).Selected = False

        If IsNt(PosDgv1) Then Exit Sub

        DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
        DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid1.Rows(0).Selected = False
        DataGrid1.Rows(PosDgv1).Selected = True


    End Sub

    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
        If ComboLingua.Text = "" Then Exit Sub
        ComboLingua.Visible = False

        TraduciFormRic_banca()

    End Sub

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
            ' The whole text is selected, so a typed code replaces it.
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter (13) or Tab (9) confirms like picking an item: blank text is ignored, otherwise
        ' the combo hides and the title is relabelled.
        If (KeyAscii = 13 Or KeyAscii = 9) Then
            If ComboLingua.Text = "" Then Exit Sub
            ComboLingua.Visible = False
            TraduciFormRic_banca()

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next

        If DataGrid1 Is Nothing Then Exit Sub


        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then

            ' Resets every row, and the template for new rows, to the 19-pixel height set in
            ' Ridimensiona.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.F18 Then
            On Error Resume Next

            ' The grid print form receives the title and the table, as the ledger views hand
            ' their grids to it, and previews the print when it shows.
            PrintDG.Show()
            PrintDG.Titolo.Text = "Anagrafica Sedi Banche"
            PrintDG.DGridPrint.ReadOnly = True
            PrintDG.DGridPrint.DataSource = Elenco


        End If

    End Sub

    Private Sub TraduciFormRic_banca()
        On Error Resume Next

        If Not IsLd("Ric_banca") Then Exit Sub

        ' PO reuses the English title, and any other code, IT included, falls to the Italian
        ' default.
        Select Case Id_LinguaClient

            Case "EN"
                Label21.Text = "Banks"
                Exit Sub
            Case "ES"
                Label21.Text = "Bancos"
                Exit Sub

            Case "PO"
                Label21.Text = "Banks"
                Exit Sub
            Case "FR"
                Label21.Text = "Banques"
                Exit Sub

            Case Else
                Label21.Text = "Banche"

        End Select


    End Sub

    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")


End Class
