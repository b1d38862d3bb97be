' Maintains a table of towns, each with a name, a two-letter province, a postal code and a
' country, through a form that lists every row in a read-only grid and edits one row at a time.
' Double-clicking a grid row copies it into the text boxes and sets C_Comune and C_Stato, which
' carry the row being edited and the chosen country between handlers until Azzera resets them.
' Saving writes through an ADO recordset on cn, adding or editing according to C_Comune, then
' clears the fields and reloads the grid with Ridimensiona, which reads through SqlClient on cs.
' Enter or Tab moves focus from town to province, postal code, country and the save button.
Imports System.Data.SqlClient
Friend Class FrmComuni
	Inherits System.Windows.Forms.Form
	Private Command As New SqlCommand
	Dim StringaExportDataGrid1 As String
	''' <summary>
	''' C_Comune holds the idautonumber of the town loaded for editing, and 0 after Azzera. C_Stato
	''' holds the country key that Salvataggio writes to IdStato.
	''' </summary>
	Dim C_Comune, C_Stato As Double

    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")


    ''' <summary>
    ''' Selecting the whole text on entry lets typing replace the old value instead of appending to
    ''' it. The town and postal code boxes do the same.
    ''' </summary>
    Private Sub DES_PROVIN_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DES_PROVIN.Enter
        With DES_PROVIN
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DES_COMUNE_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DES_COMUNE.Enter
        With DES_COMUNE
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub COD_CAP_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles COD_CAP.Enter
        With COD_CAP
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub COD_CAP_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles COD_CAP.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Keys.Enter and Keys.Tab equal the character codes 13 and 9, so this compares typed
        ' characters against them.
        If KeyAscii = CShort(Keys.Enter) Or KeyAscii = CShort(Keys.Tab) Then
            ' An empty postal code becomes "0". That value passes the IsNumeric test in
            ' DataCombo1_Enter, so focus is not sent back here.
            If IsNt(COD_CAP.Text) Then COD_CAP.Text = "0"
            DataCombo1.Focus()
        End If
        ' The character is written back unchanged. Only a code of 0 is marked handled and dropped.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = CShort(0) Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command1.Click
        Azzera()
        DES_COMUNE.Focus()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command4.Click
        Me.Close()
    End Sub
	
	Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
		If DataCombo1.SelectedValue Is Nothing Then
			Exit Sub
		Else
			' The committed value becomes the country that the next save writes.
			C_Stato = DataCombo1.SelectedValue
		End If
		DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        CmdSave.Focus()
	End Sub

    Private Sub DataCombo1_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles DataCombo1.KeyPress
        If Asc(e.KeyChar) = CShort(Keys.Enter) Or Asc(e.KeyChar) = CShort(Keys.Tab) _
        Then CmdSave.Focus()
    End Sub


    Private Sub DataCombo1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataCombo1.KeyUp
        ' F3 without Shift opens the "stati" form and hides this one.
        If eventArgs.KeyCode = CShort(Keys.F3) And eventArgs.Shift = 0 Then
            Me.Cursor = Cursors.AppStarting
            Ripeti = False
            LoadForm("stati", True)
            Me.Hide()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub DataCombo1_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataCombo1.Enter
        ' A postal code that is neither empty nor numeric sends focus back to COD_CAP, so the
        ' country can't be reached past a value like "AB1".
        If Not IsNumeric(COD_CAP.Text) And Not IsNt(COD_CAP.Text) Then COD_CAP.Focus()
        DataCombo1.Select(0, Len(DataCombo1.Text))
    End Sub

    Private Sub DES_COMUNE_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles DES_COMUNE.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = CShort(Keys.Enter) Or KeyAscii = CShort(Keys.Tab) Then DES_PROVIN.Focus()
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = CShort(0) Then
            eventArgs.Handled = True
        End If
    End Sub


    Private Sub DES_PROVIN_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles DES_PROVIN.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = CShort(Keys.Enter) Or KeyAscii = CShort(Keys.Tab) _
        Then
            ' An empty province is filled from the first two letters of the town name, so "Milano"
            ' gives "Mi".
            If IsNt(DES_PROVIN.Text) And Not IsNt(DES_COMUNE.Text) Then DES_PROVIN.Text = Microsoft.VisualBasic.Left(DES_COMUNE.Text, 2)
            COD_CAP.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = CShort(0) Then
            eventArgs.Handled = True
        End If
    End Sub


    Private Sub FrmComuni_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The country list is reloaded only when the shared Ripeti flag is set. Clearing it stops
        ' later activations from querying again.
        If Ripeti Then
            Ripeti = False
            CaricaCB(DataCombo1, "SELECT * FROM stati order by descstato", "descstato", "idStato")
        End If
    End Sub

    Private Sub FrmComuni_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        TraduciFormFrmComuni()
        ' From here on, a failing query or lookup does not stop loading. Control moves on to the
        ' next statement.
        On Error Resume Next
        CaricaCB(DataCombo1, "SELECT * FROM stati order by descstato", "descstato", "idStato")
        C_Stato = Id_StatoGlobale
        DataCombo1.Text = CaricaValore("stati", "Descstato", "idstato", C_Stato)
        On Error Resume Next
        Ridimensiona()
        C_Comune = 0

        Ripeti = False

    End Sub

    ''' <summary>
    ''' Loads every town with its country name into DataGrid1 and keeps the query text in
    ''' StringaExportDataGrid1. Visualizza reads the cells by position, so the column order of this
    ''' SELECT (0 key, 1 town, 2 province, 3 postal code, 4 IdStato, 5 country name) must stay in
    ''' step with it.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        Apri_Cs()
        Dim Rs As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = "SELECT Comuni.idautonumber, Comuni.DES_COMUNE, Comuni.DES_PROVIN, Comuni." & _
        "COD_CAP, Stati.IdStato, Stati.DescStato FROM Comuni LEFT JOIN Stati ON Comuni.I" & _
        "dStato = Stati.IdStato order by descstato,des_comune"
        StringaExportDataGrid1 = Command.CommandText

        Rs.Clear()
        Rs.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim Bs As New BindingSource(Rs, Nothing)
        DataGrid1.ReadOnly = False

        DataGrid1.DataSource = Bs
        If Not DataGrid1.DataSource Is Nothing Then
            Dim column As DataGridViewColumn
            ' Each header cell is wrapped in a DataGridViewAutoFilterColumnHeaderCell built from
            ' the old one, which gives every column a filter header.
            For Each column In DataGrid1.Columns
                column.HeaderCell = _
                    New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = _
                    New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        ' The reader's rows are already copied into Rs, so the grid stays bound after the
        ' connection is closed.
        Cs_close(cs, Command)
        DataGrid1.ReadOnly = True
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns.Item(i).ReadOnly = True
        Next i
        ' Hidden columns 0 and 4 hold the keys that Visualizza needs but the user does not.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 250
        DataGrid1.Columns(2).Width = 70
        DataGrid1.Columns(3).Width = 90
        DataGrid1.Columns(4).Visible = False
        DataGrid1.Columns(5).Width = 120

    End Sub

    ''' <summary>
    ''' Saves the form fields as one Comuni row. Nothing is saved until CmdSave_Click has checked
    ''' that the town name and country are set.
    ''' </summary>
    Private Sub Salvataggio()
        If IsNt(C_Comune) Then
            sql = "select * from comuni"
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' With no town loaded, a new row is appended. Otherwise the row with key C_Comune is
            ' opened and positioned with MoveFirst.
            rrcd1.AddNew()
        Else
            sql = "select * from  comuni where idautonumber=" & C_Comune
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.MoveFirst()
        End If
        ' From here on, an error in field assignment or Update shows its message, cancels the
        ' write and leaves the form as it is.
        On Error GoTo ErroreSalvataggio
        rrcd1.Fields("DES_COMUNE").Value = DES_COMUNE.Text
        ' Only the first two characters of the province are stored, so "Milano" typed here is
        ' saved as "Mi".
        If Not IsNt(Mid(DES_PROVIN.Text, 1, 2)) Then
            rrcd1.Fields("DES_PROVIN").Value = Mid(DES_PROVIN.Text, 1, 2)
        End If
        ' The postal code is cut to five characters; "123456" is saved as "12345". An empty one
        ' is not written, as a town may have none.
        If Not IsNt(Mid(COD_CAP.Text, 1, 5)) Then rrcd1.Fields("COD_CAP").Value = Mid(COD_CAP.Text, 1, 5)
        ' IdStato is always written, from the combo selection or from the row loaded by
        ' Visualizza.
        rrcd1.Fields("IdStato").Value = C_Stato


        rrcd1.Update()
        Close_rrcd()
        On Error Resume Next
        ' After a successful update, the form is reset for a new town and the grid is reloaded so
        ' the saved row appears.
        Azzera()
        Ridimensiona()
        Cursor = Cursors.Default
        Exit Sub
ErroreSalvataggio:
        MsgBox(Err.Description)
        Resume AnnullaSalvataggio
AnnullaSalvataggio:
        On Error Resume Next
        rrcd1.CancelUpdate()
        Close_rrcd()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns the form to new-town state: no key, the default country from Id_StatoGlobale with
    ''' its name, and empty text fields.
    ''' </summary>
    Private Sub Azzera()
        C_Comune = 0
        C_Stato = Id_StatoGlobale
        DataCombo1.Text = CaricaValore("stati", "Descstato", "idstato", C_Stato)
        DES_COMUNE.Text = ""
        DES_PROVIN.Text = ""
        COD_CAP.Text = ""
    End Sub

    ''' <summary>
    ''' Copies the current grid row into the edit fields by column position. Errors are ignored, so
    ''' a missing current row leaves the fields unchanged.
    ''' </summary>
    Private Sub Visualizza()
        On Error Resume Next
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value) Then
            C_Comune = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
            DES_COMUNE.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(1).Value
        End If
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(2).Value) Then
            DES_PROVIN.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(2).Value
        End If
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(3).Value) Then
            COD_CAP.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(3).Value
            ' Postal codes shorter than five characters get zeros on the left. A value of "123"
            ' has length 3, so the "00" step gives "00123" and the last test then fails. A value
            ' of "7" becomes "00007" at the "0000" step.
            If Len(COD_CAP.Text) < 1 Then COD_CAP.Text = "00000"
            If Len(COD_CAP.Text) < 2 Then COD_CAP.Text = "0000" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(3).Value
            If Len(COD_CAP.Text) < 3 Then COD_CAP.Text = "000" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(3).Value
            If Len(COD_CAP.Text) < 4 Then COD_CAP.Text = "00" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(3).Value
            If Len(COD_CAP.Text) < 5 Then COD_CAP.Text = "0" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(3).Value
        End If
        ' The hidden IdStato cell sets C_Stato, and the combo shows its name only when that value
        ' is set.
        C_Stato = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(4).Value
        If Not IsNt(C_Stato) Then
            DataCombo1.Text = CaricaValore("stati", "Descstato", "idstato", C_Stato)
        End If
    End Sub

    Private Sub FrmComuni_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Back_Form()
    End Sub
	
	Private Sub DataGrid1_DoubleClick(sender As Object, e As EventArgs) Handles DataGrid1.DoubleClick
		If Not IsNt(DataGrid1.Rows.Count()) Then
			Visualizza()
		Else
			Exit Sub
		End If
		DES_COMUNE.Focus()
	End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        ' F12 brings every row back to the 19-pixel height that Ridimensiona gives the row
        ' template.
        If eventArgs.KeyCode = CShort(Keys.F12) Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
        End If
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        If IsNt(DES_COMUNE.Text) Then Exit Sub
        If IsNt(C_Stato) Then Exit Sub
        ' With a town loaded, F_DoubleString is asked whether the name is a duplicate before
        ' saving. A true result shows S_DoubledData and stops the save.
        If Not IsNt(C_Comune) And F_DoubleString("comuni", "DES_COMUNE", "idautonumber", DES_COMUNE.Text, C_Comune) Then
            MsgBox(S_DoubledData)
        Else
            Salvataggio()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If IsNt(C_Comune) Then Exit Sub
        sql = "DELETE from  comuni where idautonumber=" & C_Comune
        ' The delete takes effect only when no ElencoSedi row has a città equal to this town's
        ' name. Otherwise the row stays, and the form is still reset.
        sql = sql & vbCrLf & _
            " AND NOT EXISTS (Select Città from ElencoSedi where città = Comuni.DES_COMUNE)"
        cn.Execute(sql)
        Azzera()
        Ridimensiona()
    End Sub

    Private Sub TraduciFormFrmComuni()
        On Error Resume Next
        ' Sets the label texts from the client language code. Any code not listed keeps the
        ' Italian labels.
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Town"
                Label2.Text = "District"

                Label21.Text = "List of Towns"

                Label3.Text = "ZIP Code"
                Label4.Text = "Country"
            Case "ES"
                Label1.Text = "Ciudad"
                Label2.Text = "Provincia"

                Label21.Text = "Lista de los Pueblos"

                Label3.Text = "Código p."
                Label4.Text = "Pays"
            Case "PO"
                Label1.Text = "Cidade"
                Label2.Text = "Prov."

                Label21.Text = "Lista dos concelhos"

                Label3.Text = "CEP"
                Label4.Text = "Paìs"
            Case "FR"
                Label1.Text = "Ville"
                Label2.Text = "Province"

                Label21.Text = "Liste des communes"

                Label3.Text = "CODE P."
                Label4.Text = "Pays"
            Case Else

                Label1.Text = "Comune"
                Label2.Text = "Provincia"
                Label21.Text = "Elenco Comuni"
                Label3.Text = "CAP"
                Label4.Text = "Stato"
        End Select
    End Sub

End Class
