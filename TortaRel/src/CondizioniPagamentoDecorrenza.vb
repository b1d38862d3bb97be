' Shows the rows of table CondizioniPagamentoDecorrenza in a read-only grid and edits them through
' one description box, four day boxes and three excluded-month boxes. Double-clicking a row copies
' it into the boxes, and its key goes into C_Id. The Enter or Tab key moves through the boxes.
' Entering an empty description box builds the text from the days and months. Enter or Tab in the
' description saves through an ADODB recordset, then clears the boxes and reloads the grid. The
' month names must be filled before the description is built, so Load fills them before loading
' the grid.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports ADODB

Friend Class CondizioniPagamentoDecorrenza
    Inherits System.Windows.Forms.Form
    Dim da As SqlDataAdapter = New SqlDataAdapter
    Dim ds As DataSet = New DataSet
	Dim StringaCs As String
    Dim Command01 As SqlCommand = New SqlCommand
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Key of the row loaded by Visualizza. Salvataggio puts it in its WHERE clause, and both
    ''' Salvataggio and Azzera reset it to 0.
    ''' </summary>
    Dim C_Id As Double
    ''' <summary>
    ''' Only indices 1 to 12 are filled, by Array_mese. A month number typed in a box is used
    ''' directly as the index, so 8 gives "Agosto".
    ''' </summary>
    Dim ArrMese1(13) As String
    Dim statusStrip1 As New StatusStrip
    Dim filterStatusLabel As New ToolStripStatusLabel
    Dim WithEvents showAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Must run before Descrizione_Enter looks up a name, which is why Load calls it before
    ''' anything else.
    ''' </summary>
    Private Sub Array_mese()

        ArrMese1(1) = "Gennaio"
        ArrMese1(2) = "Febbraio"
        ArrMese1(3) = "Marzo"
        ArrMese1(4) = "Aprile"
        ArrMese1(5) = "Maggio"
        ArrMese1(6) = "Giugno"
        ArrMese1(7) = "Luglio"
        ArrMese1(8) = "Agosto"
        ArrMese1(9) = "Settembre"
        ArrMese1(10) = "Ottobre"
        ArrMese1(11) = "Novembre"
        ArrMese1(12) = "Dicembre"

    End Sub

    ''' <summary>
    ''' Copies the current grid row into the boxes. With On Error Resume Next, any assignment that
    ''' fails, for example when there is no current row, is skipped and that box keeps its old text.
    ''' </summary>
    Private Sub Visualizza()
        On Error Resume Next

        C_Id = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IDDecorrenza").Value
        Descrizione.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Descrizione").Value
        GiornoScadenza.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("GiornoScadenza").Value
        GiornoScadenza1.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("GiornoScadenza1").Value
        GiornoScadenza2.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("GiornoScadenza2").Value
        GiornoScadenza3.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("GiornoScadenza3").Value
        Mese1.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese1").Value
        Mese2.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese2").Value
        Mese3.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese3").Value
        ' A stored 0 marks an unused slot, and a zero day blanks its own box and every later day
        ' box. Stored days 10, 0, 5, 0 therefore show only "10", so a gap hides the days after it.
        If GiornoScadenza.Text = "0" Then
            GiornoScadenza.Text = ""
            GiornoScadenza1.Text = ""
            GiornoScadenza2.Text = ""
            GiornoScadenza3.Text = ""
        End If
        If GiornoScadenza1.Text = "0" Then
            GiornoScadenza1.Text = ""
            GiornoScadenza2.Text = ""
            GiornoScadenza3.Text = ""
        End If
        If GiornoScadenza2.Text = "0" Then
            GiornoScadenza2.Text = ""
            GiornoScadenza3.Text = ""
        End If
        If GiornoScadenza3.Text = "0" Then
            GiornoScadenza3.Text = ""
        End If
        ' The same cascade applies to the excluded months: a zero in Mese1 blanks all three month
        ' boxes.
        If Mese1.Text = "0" Then
            Mese1.Text = ""
            Mese2.Text = ""
            Mese3.Text = ""
        End If
        If Mese2.Text = "0" Then
            Mese2.Text = ""
            Mese3.Text = ""
        End If
        If Mese3.Text = "0" Then
            Mese3.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Reloads the grid from the table, sorted by description. It opens the shared connection cs
    ''' through Apri_Cs and closes it again once the DataTable is loaded, since the grid binds to
    ''' the table and not to the reader.
    ''' </summary>
    Private Sub ridimensiona()
        On Error Resume Next

        Sql = " select"
        Sql = Sql + vbCrLf + " IDDecorrenza,"
        Sql = Sql + vbCrLf + " Descrizione,"
        Sql = Sql + vbCrLf + " GiornoScadenza,"
        Sql = Sql + vbCrLf + " GiornoScadenza1,"
        Sql = Sql + vbCrLf + " GiornoScadenza2,"
        Sql = Sql + vbCrLf + " GiornoScadenza3,"
        Sql = Sql + vbCrLf + " Mese1,"
        Sql = Sql + vbCrLf + " Mese2,"
        Sql = Sql + vbCrLf + " Mese3 from  CondizioniPagamentoDecorrenza order by descrizione"


        Apri_Cs()
        Dim dt As New DataTable()
        Command01 = cs.CreateCommand()
        Command01.CommandText = Sql
        ' Keeps the text of the query that filled the grid.
        StringaExportDataGrid1 = Command01.CommandText
        dt.Clear()
        dt.Load(Command01.ExecuteReader())

        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim Bs As New BindingSource(dt, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = Bs
        If Not DataGrid1.DataSource Is Nothing Then
            For Each c As DataGridViewColumn In DataGrid1.Columns
                ' Wraps each header in an auto-filter header cell, so the grid can be filtered by
                ' column from the header.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        cs.Close()
        DataGrid1.Refresh()
        ' The grid is made read-only, then each column too, so rows change only through the boxes
        ' and Salvataggio.
        DataGrid1.ReadOnly = True
        On Error Resume Next
        For variabili.i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns.Item(variabili.i).ReadOnly = True
        Next

        ' These indices follow the order of the select list: 0 is the hidden key, 1 the
        ' description, 2 to 5 the four days and 6 to 8 the three excluded months. Reordering the
        ' query shifts these settings onto other columns.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 480
        DataGrid1.Columns(1).HeaderText = "Scadenze  "
        For variabili.i = 2 To 5

            DataGrid1.Columns(variabili.i).HeaderText = "GG"
            DataGrid1.Columns(variabili.i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            DataGrid1.Columns(variabili.i).Width = 100
        Next
        DataGrid1.Columns(6).HeaderText = "Escluso"
        DataGrid1.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        DataGrid1.Columns(6).Width = 58
        DataGrid1.Columns(7).HeaderText = "Escluso"
        DataGrid1.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        DataGrid1.Columns(7).Width = 58
        DataGrid1.Columns(8).HeaderText = "Escluso"
        DataGrid1.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        DataGrid1.Columns(8).Width = 58

    End Sub

    Private Sub Chiudi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Chiudi.Click

        Me.Close()

    End Sub
    ''' <summary>
    ''' Loads the clicked row and starts the Enter/Tab chain at the first day box.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick

        Visualizza()
        GiornoScadenza.Focus()

    End Sub
    ''' <summary>
    ''' Builds the description when the box is entered empty. For example, days 10 and 20 with
    ''' excluded month 8 give "Sc.il 10 - 20 del mese escluso Agosto".
    ''' </summary>
    Private Sub Descrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Enter

        ' Builds text only when the box is empty, so a typed or loaded description is never
        ' overwritten.
        If IsNt(Descrizione.Text) = True Then

            If IsNt(GiornoScadenza.Text) = False Then
                Descrizione.Text = "Sc.il " + GiornoScadenza.Text
            End If

            If IsNt(GiornoScadenza1.Text) = False Then

                Descrizione.Text = Descrizione.Text + " - " + GiornoScadenza1.Text

            End If

            If IsNt(GiornoScadenza2.Text) = False Then

                Descrizione.Text = Descrizione.Text + " - " + GiornoScadenza2.Text

            End If

            If IsNt(GiornoScadenza3.Text) = False Then

                Descrizione.Text = Descrizione.Text + " - " + GiornoScadenza3.Text

            End If

            ' " del mese" is appended even when every day box is empty.
            Descrizione.Text = Descrizione.Text + " del mese"

        If IsNt(Mese1.Text) = False Then

            ' CInt turns the month text into an index of ArrMese1. Text that is not a number makes
            ' CInt throw, and this handler does not catch it.
            Descrizione.Text = Descrizione.Text + " escluso " + ArrMese1(CInt(Mese1.Text))

        End If

        If IsNt(Mese2.Text) = False Then

            Descrizione.Text = Descrizione.Text + "  " + ArrMese1(CInt(Mese2.Text))

        End If

        If IsNt(Mese3.Text) = False Then

            Descrizione.Text = Descrizione.Text + "  " + ArrMese1(CInt(Mese3.Text))

        End If

        End If

        ' Selects the whole text, so typing replaces the proposed description instead of appending
        ' to it.
        Descrizione.SelectionStart = 0
        Descrizione.SelectionLength = Len(Descrizione.Text)

    End Sub

    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter (13) or Tab (9) saves and returns to the first day box, ready for the next row.
        If KeyAscii = 13 Or KeyAscii = 9 Then

            Salvataggio()
            GiornoScadenza.Focus()

        End If
        ' KeyAscii is never changed here, so the key passes through as typed; Handled is set only
        ' for a null character.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub CondizioniPagamentoDecorrenza_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error Resume Next

          Array_mese()
          ridimensiona()

	End Sub
	''' <summary>
	''' Saves the boxes into the table. An empty description returns at once and writes nothing.
	''' </summary>
	Private Sub Salvataggio()

		If IsNt(Descrizione.Text) Then
			Exit Sub
		End If

		On Error GoTo ErrSalvataggio

		' C_Id chooses the path. A loaded key opens that row, and if the row is gone, EOF leads to
		' AddNew, so the edit becomes a new row. Otherwise the whole table is opened only to
		' append.
		If IsNt(C_Id) = False Then
			TblInput = " SELECT * from CondizioniPagamentoDecorrenza"
			TblInput = TblInput & " WHERE  iddecorrenza = " & C_Id
			' Uses the shared recordset rrcd1 and connection cn with a keyset cursor and
			' pessimistic locking, so the row stays locked until Update or CancelUpdate.
			rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			If rrcd1.EOF Then
				rrcd1.AddNew()
			End If
		Else

			TblInput = " SELECT * from CondizioniPagamentoDecorrenza"
			rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			rrcd1.AddNew()

		End If

		rrcd1.Fields("Descrizione").Value = Descrizione.Text

		' An empty box is stored as 0, which Visualizza turns back into a blank. Saving and
		' reloading therefore keep empty slots empty.
		If IsNt(GiornoScadenza.Text) = False Then
			rrcd1.Fields("GiornoScadenza").Value = GiornoScadenza.Text
		Else
			rrcd1.Fields("GiornoScadenza").Value = 0
		End If

		If IsNt(GiornoScadenza1.Text) = False Then
			rrcd1.Fields("GiornoScadenza1").Value = GiornoScadenza1.Text
		Else
			rrcd1.Fields("GiornoScadenza1").Value = 0
		End If

		If IsNt(GiornoScadenza2.Text) = False Then
			rrcd1.Fields("GiornoScadenza2").Value = GiornoScadenza2.Text
		Else
			rrcd1.Fields("GiornoScadenza2").Value = 0
		End If

		If IsNt(GiornoScadenza3.Text) = False Then
			rrcd1.Fields("GiornoScadenza3").Value = GiornoScadenza3.Text
		Else
			rrcd1.Fields("GiornoScadenza3").Value = 0
		End If

		If IsNt(Mese1.Text) = False Then
			rrcd1.Fields("Mese1").Value = Mese1.Text
		Else
			rrcd1.Fields("Mese1").Value = 0
		End If

		If IsNt(Mese2.Text) = False Then
			rrcd1.Fields("Mese2").Value = Mese2.Text
		Else
			rrcd1.Fields("Mese2").Value = 0
		End If

		If IsNt(Mese3.Text) = False Then
			rrcd1.Fields("Mese3").Value = Mese3.Text
		Else
			rrcd1.Fields("Mese3").Value = 0
		End If

		rrcd1.Update()

		' After the update the recordset is closed and the form reset, and the grid reload shows
		' the saved row at its sorted place.
		Close_rrcd()
		C_Id = 0
		Azzera()
		' Errors in the grid reload are ignored, because the row is already written.
		On Error Resume Next
         
        ridimensiona()
        Exit Sub
' Cancels any pending edit and closes rrcd1, so the next save can open it again. It then rethrows
' the original error to the caller.
ErrSalvataggio:
		Dim ErrSalvataggio1 As Exception = Err.GetException()
		If rrcd1.State <> ObjectStateEnum.adStateClosed Then
			If rrcd1.EditMode <> EditModeEnum.adEditNone Then
				rrcd1.CancelUpdate()
			End If
			Close_rrcd()
		End If
		Throw ErrSalvataggio1
    End Sub
	''' <summary>
	''' Clears every box and resets C_Id to 0 together with them.
	''' </summary>
	Private Sub Azzera()

		Descrizione.Text = ""
		C_Id = 0
		GiornoScadenza.Text = ""
		GiornoScadenza1.Text = ""
		GiornoScadenza2.Text = ""
		GiornoScadenza3.Text = ""
		Mese1.Text = ""
		Mese2.Text = ""
		Mese3.Text = ""

	End Sub

	''' <summary>
	''' Hands control back through Back_Form when the form closes.
	''' </summary>
	Private Sub CondizioniPagamentoDecorrenza_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

		Back_Form()

	End Sub

	''' <summary>
	''' Enter or Tab moves focus along the chain: GiornoScadenza, GiornoScadenza1, GiornoScadenza2,
	''' GiornoScadenza3, Mese1, Mese2, Mese3 and then Descrizione. Entering Descrizione builds the
	''' text, and its Enter key saves.
	''' </summary>
	Private Sub GiornoScadenza_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles GiornoScadenza.KeyPress

		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		If KeyAscii = 13 Or KeyAscii = 9 Then

			GiornoScadenza1.Focus()

		End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

	Private Sub GiornoScadenza1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles GiornoScadenza1.KeyPress


		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		If KeyAscii = 13 Or KeyAscii = 9 Then

			GiornoScadenza2.Focus()

		End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

	Private Sub GiornoScadenza2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles GiornoScadenza2.KeyPress

		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		If KeyAscii = 13 Or KeyAscii = 9 Then

			GiornoScadenza3.Focus()

		End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub GiornoScadenza3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles GiornoScadenza3.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            ' The last day box hands on to the first excluded-month box.
            Mese1.Focus()

        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Mese1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese1.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            Mese2.Focus()

        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Mese2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese2.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            Mese3.Focus()

        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

	Private Sub Mese3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese3.KeyPress

		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		If KeyAscii = 13 Or KeyAscii = 9 Then

			' Closes the chain on Descrizione, whose Enter event may fill in the description.
			Descrizione.Focus()

		End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next

        If DataGrid1 Is Nothing Then
            Exit Sub
        End If

        ' F12 resets the template and every existing row to 19 pixels, the same height
        ' ridimensiona sets when loading.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
        End If

	End Sub

End Class
