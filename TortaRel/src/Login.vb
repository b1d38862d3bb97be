' Maintains the user access table AbilitazioneAccessi: a grid lists every user with their rights,
' and an edit panel with a name box and check boxes writes one user at a time. ridimensiona reads
' rows through the SqlClient connection cs into elenco. Writes go through the ADO connection cn,
' either via the recordset rrcd1 in cmdUpdate and CellEndEdit or via UPDATE and DELETE statements.
' Id_Utente ties the steps together: Azzera sets it to 0 so the next save inserts, and a
' double-click on a row sets it so the save updates that row and Ctrl+D deletes it. cmdUpdate and
' the grid's check-cell click both refuse to leave the table without an administrator.
Imports VB = Microsoft.VisualBasic
Imports adodb

Public Class Login
	''' <summary>
	''' Id of the user loaded in the edit panel. 0 means none, which IsNt treats as not filled in,
	''' so cmdUpdate then inserts a new row instead of updating one.
	''' </summary>
	Dim Id_Utente As Double
    ''' <summary>
    ''' Id of the grid row last clicked or put into edit, taken from its IdAutonumber cell;
    ''' CellMouseClick and CellEndEdit build their WHERE clauses from it.
    ''' </summary>
    Private C_riga As Integer
    Private x As Integer
    Private y As Integer
    ''' <summary>
    ''' Cell value captured by CellBeginEdit before an edit starts; CellEndEdit clears it when the
    ''' edited column is not a text column.
    ''' </summary>
    Dim SalvaValore As String
    ''' <summary>
    ''' Replaced by a command from cs on each reload.
    ''' </summary>
    Dim Command01 As SqlClient.SqlCommand = New SqlClient.SqlCommand()
    ''' <summary>
    ''' Index of the current grid row; CellEndEdit reads the edited cell from this row, so
    ''' CellBeginEdit must have set it first.
    ''' </summary>
    Private PosDgv1 As Integer
    ''' <summary>
    ''' Index of the first row shown in the grid, recorded before and after each reload.
    ''' </summary>
    Private PosStart1 As Integer
    ''' <summary>
    ''' Keeps the text of the last query used to fill the grid.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    Private Sub Login_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If AbilitazioneUtente.Amministratore = False Then

            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Keeps Label21 across the top at full width without changing its height, because Height is
    ''' not among the BoundsSpecified flags. It also stretches the grid to the form: a form 800 wide
    ''' and 600 high, with the grid at top 120, gives a grid 771 wide and 435 high.
    ''' </summary>
    Private Sub Login_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        DataGrid1.Width = Me.Width - 23 - 6
        DataGrid1.Height = Me.Height - DataGrid1.Top - 45
    End Sub
	''' <summary>
	''' Back_Form runs whenever the form closes, whichever way it was closed.
	''' </summary>
	Private Sub Login_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()
    End Sub
    ''' <summary>
    ''' Reloads every row of AbilitazioneAccessi into elenco through cs and rebinds the grid,
    ''' ordered by Administrator then NomeUtente. On Error Resume Next skips any failing step, so a
    ''' missing column or a closed connection leaves the grid partly set up instead of raising.
    ''' Callers run it after each write so the grid shows the stored values.
    ''' </summary>
    Private Sub ridimensiona()
        On Error Resume Next
        Apri_Cs()

        ' A fresh command is taken from cs on each call; it is disposed once the reader has been
        ' loaded.
        Command01 = cs.CreateCommand

        TblInput = "Select "
        TblInput = TblInput & " idautonumber,"
        TblInput = TblInput & " NomeUtente,"
        TblInput = TblInput & " PaswUtente,"
        TblInput = TblInput & " Administrator,"
        TblInput = TblInput & " A_Inserisci,"
        TblInput = TblInput & " A_Cancella,"
        TblInput = TblInput & " A_Iva,"
        TblInput = TblInput & " A_Bilancio,"
        TblInput = TblInput & " A_DataBilancio,"
        TblInput = TblInput & " A_Personale,"
        TblInput = TblInput & " A_ArchivioStoria,"
        TblInput = TblInput & " A_PFinanza,"
        TblInput = TblInput & " A_Synchro,"
        TblInput = TblInput & " A_EmettiPagamenti,"
        TblInput = TblInput & " A_Progetta,"
        TblInput = TblInput & " Disabilita"
        TblInput = TblInput & " from "
        TblInput = TblInput & " AbilitazioneAccessi"
        TblInput = TblInput & " order by"
        TblInput = TblInput & " Administrator,"
        TblInput = TblInput & " NomeUtente"
        Command01.CommandText = TblInput

        StringaExportDataGrid1 = Command01.CommandText

        ' Load adds the reader's rows to what the table already holds, so clearing first keeps
        ' rows from an earlier load from piling up.
        elenco.Clear()
        elenco.Load(Command01.ExecuteReader)
        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()

        ' The grid binds to elenco through a BindingSource, so grid edits change the bound rows;
        ' the database is written separately in CellEndEdit and CellMouseClick.
        Dim tables As New BindingSource(elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = tables
        Dim column As DataGridViewColumn

        Dim enumerator As IEnumerator
        If DataGrid1.DataSource IsNot Nothing Then
            enumerator = DataGrid1.Columns.GetEnumerator
            While enumerator.MoveNext
                column = enumerator.Current
                ' Each header cell is wrapped in an auto-filter header cell built from the old
                ' one, and this runs again on every reload.
                column.HeaderCell = _
                    New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)

                column.DefaultCellStyle.Font = New _
                    Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            End While
            If TypeOf enumerator Is IDisposable Then
                TryCast(enumerator, IDisposable).Dispose()

            End If
        End If
        DataGrid1.AutoResizeColumns()
        DataGrid1.AutoResizeRows()

        DataGrid1.ReadOnly = False
        With DataGrid1
            For i = 0 To .Columns.Count - 1
                DataGrid1.Columns(i).DefaultCellStyle.BackColor = Color.White
                DataGrid1.Columns(i).ReadOnly = False
            Next
            ' Only the password column gets a black background; every other column was set to
            ' white just above.
            DataGrid1.Columns("PaswUtente").DefaultCellStyle.BackColor = Color.Black

        End With
        cs.Close()
        DataGrid1.Refresh()

        ' Headers and widths are set by position, so they rely on the column order of the SELECT
        ' above: 0 is idautonumber, 1 NomeUtente, 2 PaswUtente, 3 Administrator, and so on up to
        ' 15 Disabilita. Adding or moving a column in the query shifts every one of these lines.
        DataGrid1.Columns(1).HeaderText = "Nome Utente"
        DataGrid1.Columns(3).HeaderText = "Amm.tore"
        DataGrid1.Columns(4).HeaderText = "Inserimeno"
        DataGrid1.Columns(5).HeaderText = "Cancellazioni"
        DataGrid1.Columns(6).HeaderText = "Iva"
        DataGrid1.Columns(7).HeaderText = "Bilancio"
        DataGrid1.Columns(8).HeaderText = "Chiusure Bilancio"
        DataGrid1.Columns(9).HeaderText = "Staff"
        DataGrid1.Columns(10).HeaderText = "Archivi"
        DataGrid1.Columns(11).HeaderText = "Finanza"
        DataGrid1.Columns(12).HeaderText = "Synchro"
        DataGrid1.Columns(13).HeaderText = "Pagamenti"
        DataGrid1.Columns(14).HeaderText = "Progettazione"
        ' Columns 0, 11 and 13 (the id, A_PFinanza and A_EmettiPagamenti) are hidden; the click
        ' and edit handlers still read the hidden id column by name.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 80
        DataGrid1.Columns(2).Width = 80
        DataGrid1.Columns(3).Width = 80
        DataGrid1.Columns(4).Width = 80
        DataGrid1.Columns(5).Width = 80
        DataGrid1.Columns(6).Width = 80
        DataGrid1.Columns(7).Width = 80
        DataGrid1.Columns(8).Width = 80
        DataGrid1.Columns(9).Width = 80
        DataGrid1.Columns(10).Width = 80
        DataGrid1.Columns(11).Visible = False
        DataGrid1.Columns(12).Width = 80
        DataGrid1.Columns(13).Visible = False
        DataGrid1.Columns(14).Width = 80
        DataGrid1.Columns(15).Width = 80

        ' This later assignment is the one that stays, so column 1 shows "Utente".
        DataGrid1.Columns(1).HeaderText = "Utente"
        ' Centers every column from the password onward, leaving only the user name left-aligned.
        For i = 2 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).DefaultCellStyle.Alignment =
            DataGridViewContentAlignment.MiddleCenter
        Next

    End Sub
    ''' <summary>
    ''' Clears every right in the panel, but first refuses when that would leave no administrator.
    ''' The check looks for another administrator row and excludes the loaded user when Id_Utente is
    ''' set; if none is found and the Administrator box is not Checked, nothing changes. After the
    ''' reset, nothing is stored until cmdUpdate saves.
    ''' </summary>
    Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
        ' controllo sempre se c'è un amministratore
        TblInput = "select Administrator from "
        TblInput = TblInput & " AbilitazioneAccessi"
        TblInput = TblInput & " where "
        TblInput = TblInput & " administrator  = 1"
        ' With Id_Utente at 0, IsNt returns True and no exclusion is added, so any administrator
        ' row passes the check.
        If Not IsNt(Id_Utente) Then
            TblInput = TblInput & " and not idautonumber = " & Id_Utente
        End If

        rrcd1.Open(TblInput, cn, adodb.CursorTypeEnum.adOpenDynamic, adodb.LockTypeEnum.adLockReadOnly)
        ' se li ho esauriti
        If rrcd1.EOF = True And txtAdministrator.CheckState < CheckState.Checked Then
            MsgBox("Occorre inserire almeno un amministratore di sistema! Operazione annullata")
            Close_rrcd()
            Exit Sub
        End If
        Close_rrcd()

        txtAdministrator.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Inserisci.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Cancella.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Iva.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Bilancio.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_DataBilancio.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Personale.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_ArchivioStoria.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_PFinanza.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Synchro.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_EmettiPagamenti.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Progetta.CheckState = System.Windows.Forms.CheckState.Unchecked
        ' Disabilita is set to Indeterminate rather than Unchecked, the same state Azzera leaves
        ' it in.
        txtDisabilita.CheckState = System.Windows.Forms.CheckState.Indeterminate
        cmdUpdate.Enabled = True
        cmdUpdate.Visible = True
        cmdUpdate.Focus()
    End Sub
	
	''' <summary>
	''' Saves the panel to AbilitazioneAccessi: it inserts a row when Id_Utente is 0 and updates the
	''' row with that id otherwise. Errors raised before the On Error Resume Next further down are
	''' not trapped here.
	''' </summary>
	Private Sub cmdUpdate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdate.Click

        ' devo impostare un nome utente
        If IsNt(txtNomeUtente) = True Then
            Exit Sub
        End If
        ' controllo sempre se c'è un amministratore
        TblInput = "select Administrator from "
        TblInput = TblInput & " AbilitazioneAccessi"
        TblInput = TblInput & " where "
        TblInput = TblInput & " administrator  = 1"
        rrcd1.Open(TblInput, cn, adodb.CursorTypeEnum.adOpenDynamic, adodb.LockTypeEnum.adLockReadOnly)
        ' se li ho esauriti
        If rrcd1.EOF = True And txtAdministrator.CheckState < CheckState.Checked Then
            MsgBox("Occorre inserire almeno un amministratore di sistema! Operazione annullata")
            Close_rrcd()

            Exit Sub
        End If
        Close_rrcd()

        ' Second check repeats the query but leaves out the loaded user, catching the case where
        ' that user is the only administrator and the box has been cleared. For example, when
        ' editing user 7, the sole administrator, with Administrator unchecked, the query finds no
        ' row, the message shows, and Command1_Click resets the boxes.
        TblInput = "select Administrator from "
        TblInput = TblInput & " AbilitazioneAccessi"
        TblInput = TblInput & " where "
        TblInput = TblInput & " administrator  = 1"
        If Not IsNt(Id_Utente) Then
            TblInput = TblInput & " and not idautonumber = " & Id_Utente
        End If

        rrcd1.Open(TblInput, cn, adodb.CursorTypeEnum.adOpenDynamic, adodb.LockTypeEnum.adLockReadOnly)
        ' se li ho esauriti
        If rrcd1.EOF = True And txtAdministrator.CheckState < CheckState.Checked Then

            MsgBox("Occorre inserire almeno un amministratore di sistema! Operazione annullata")
            Command1_Click(Command1, New System.EventArgs())

            Close_rrcd()
            Exit Sub
        End If
        Close_rrcd()

        ' Both branches open a keyset, pessimistic recordset on the same columns, so the field
        ' writes below work for either. The insert branch selects the whole table only to call
        ' AddNew.
        If IsNt(Id_Utente) = True Then
            TblInput = "Select "
            TblInput = TblInput & " idautonumber,"
            TblInput = TblInput & " NomeUtente,"
            TblInput = TblInput & " Administrator,"
            TblInput = TblInput & " A_Inserisci,"
            TblInput = TblInput & " A_Cancella,"
            TblInput = TblInput & " A_Iva,"
            TblInput = TblInput & " A_Bilancio,"
            TblInput = TblInput & " A_DataBilancio,"
            TblInput = TblInput & " A_Personale,"
            TblInput = TblInput & " A_ArchivioStoria,"
            TblInput = TblInput & " A_PFinanza,"
            TblInput = TblInput & " A_Synchro,"
            TblInput = TblInput & " A_EmettiPagamenti,"
            TblInput = TblInput & " A_Progetta,"
            TblInput = TblInput & " Disabilita"
            TblInput = TblInput & " from "
            TblInput = TblInput & " AbilitazioneAccessi"
            rrcd1.Open(TblInput, cn, adodb.CursorTypeEnum.adOpenKeyset, adodb.LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
        Else
            TblInput = "Select "
            TblInput = TblInput & " idautonumber,"
            TblInput = TblInput & " NomeUtente,"
            TblInput = TblInput & " Administrator,"
            TblInput = TblInput & " A_Inserisci,"
            TblInput = TblInput & " A_Cancella,"
            TblInput = TblInput & " A_Iva,"
            TblInput = TblInput & " A_Bilancio,"
            TblInput = TblInput & " A_DataBilancio,"
            TblInput = TblInput & " A_Personale,"
            TblInput = TblInput & " A_ArchivioStoria,"
            TblInput = TblInput & " A_PFinanza,"
            TblInput = TblInput & " A_Synchro,"
            TblInput = TblInput & " A_EmettiPagamenti,"
            TblInput = TblInput & " A_Progetta,"
            TblInput = TblInput & " Disabilita"
            TblInput = TblInput & " from "
            TblInput = TblInput & " AbilitazioneAccessi"
            ' Id_Utente goes straight into the SQL text, so a loaded id of 7 gives "where
            ' idautonumber = 7"; MoveFirst below expects that row to exist.
            TblInput = TblInput & " where idautonumber = " & Id_Utente
            rrcd1.Open(TblInput, cn, adodb.CursorTypeEnum.adOpenKeyset, adodb.LockTypeEnum.adLockPessimistic)
            rrcd1.MoveFirst()
        End If

        ' Each right is stored as the numeric CheckState of its box: 0 for Unchecked, 1 for
        ' Checked and 2 for Indeterminate. PaswUtente is not written here; passwords change
        ' through the grid's CellEndEdit.
        rrcd1.Fields("NomeUtente").Value = txtNomeUtente.Text
        rrcd1.Fields("Administrator").Value = txtAdministrator.CheckState
        rrcd1.Fields("A_Inserisci").Value = txtA_Inserisci.CheckState
        rrcd1.Fields("A_Cancella").Value = txtA_Cancella.CheckState
        rrcd1.Fields("A_Iva").Value = txtA_Iva.CheckState
        rrcd1.Fields("A_Bilancio").Value = txtA_Bilancio.CheckState
        rrcd1.Fields("A_DataBilancio").Value = txtA_DataBilancio.CheckState
        rrcd1.Fields("A_Personale").Value = txtA_Personale.CheckState
        rrcd1.Fields("A_ArchivioStoria").Value = txtA_ArchivioStoria.CheckState
        rrcd1.Fields("A_PFinanza").Value = txtA_PFinanza.CheckState
        rrcd1.Fields("A_Synchro").Value = txtA_Synchro.CheckState
        rrcd1.Fields("A_EmettiPagamenti").Value = txtA_EmettiPagamenti.CheckState
        rrcd1.Fields("A_Progetta").Value = txtA_Progetta.CheckState
        rrcd1.Fields("Disabilita").Value = txtDisabilita.CheckState

        rrcd1.Update()
        Close_rrcd()

        ' From here on errors are skipped, so a failed reload still lets Azzera clear the panel.
        On Error Resume Next

        ridimensiona()

        ' Azzera sets Id_Utente back to 0, so the next save inserts unless a row is double-clicked
        ' first.
        Azzera()
    End Sub
    ''' <summary>
    ''' Returns the panel to its empty state and disables the right boxes and the two reset buttons;
    ''' only pressing Enter in the name box enables them again.
    ''' </summary>
    Private Sub Azzera()
        Id_Utente = 0
        txtNomeUtente.Text = ""
        txtPassword1.Text = ""
        txtAdministrator.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Inserisci.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Cancella.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Iva.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Bilancio.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_DataBilancio.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Personale.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_ArchivioStoria.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_PFinanza.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Synchro.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_EmettiPagamenti.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Progetta.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtDisabilita.CheckState = System.Windows.Forms.CheckState.Indeterminate

        txtAdministrator.Enabled = False
        txtA_Inserisci.Enabled = False
        txtA_Cancella.Enabled = False
        txtA_Iva.Enabled = False
        txtA_Bilancio.Enabled = False
        txtA_DataBilancio.Enabled = False
        txtA_Personale.Enabled = False
        txtA_ArchivioStoria.Enabled = False
        txtA_PFinanza.Enabled = False
        txtA_Synchro.Enabled = False
        txtA_EmettiPagamenti.Enabled = False
        txtA_Progetta.Enabled = False
        txtDisabilita.Enabled = False
        Command1.Enabled = False
        CancelButton_Renamed.Enabled = False

    End Sub
    ''' <summary>
    ''' Sets every right to Indeterminate and Disabilita to Unchecked, then brings the save button
    ''' forward. cmdUpdate calls this when it aborts for lack of an administrator. Indeterminate
    ''' passes that administrator check, and saving in this state stores 2 in each right column.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        txtAdministrator.CheckState = System.Windows.Forms.CheckState.Indeterminate
        txtA_Inserisci.CheckState = System.Windows.Forms.CheckState.Indeterminate
        txtA_Cancella.CheckState = System.Windows.Forms.CheckState.Indeterminate
        txtA_Iva.CheckState = System.Windows.Forms.CheckState.Indeterminate
        txtA_Bilancio.CheckState = System.Windows.Forms.CheckState.Indeterminate
        txtA_DataBilancio.CheckState = System.Windows.Forms.CheckState.Indeterminate
        txtA_Personale.CheckState = System.Windows.Forms.CheckState.Indeterminate
        txtA_ArchivioStoria.CheckState = System.Windows.Forms.CheckState.Indeterminate
        txtA_PFinanza.CheckState = System.Windows.Forms.CheckState.Indeterminate
        txtA_Synchro.CheckState = System.Windows.Forms.CheckState.Indeterminate
        txtA_EmettiPagamenti.CheckState = System.Windows.Forms.CheckState.Indeterminate
        txtA_Progetta.CheckState = System.Windows.Forms.CheckState.Indeterminate
        txtDisabilita.CheckState = System.Windows.Forms.CheckState.Unchecked

        cmdUpdate.Enabled = True
        cmdUpdate.Visible = True

        cmdUpdate.Focus()

    End Sub
	
	''' <summary>
	''' ridimensiona fills the grid before Azzera clears the panel, so the form opens with the list
	''' shown and nothing selected.
	''' </summary>
	Private Sub Login_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TblInput = "Select "
        TblInput = TblInput & " idautonumber,"
        TblInput = TblInput & " NomeUtente,"
        TblInput = TblInput & " PaswUtente,"
        TblInput = TblInput & " Administrator,"
        TblInput = TblInput & " A_Inserisci,"
        TblInput = TblInput & " A_Cancella,"
        TblInput = TblInput & " A_Iva,"
        TblInput = TblInput & " A_Bilancio,"
        TblInput = TblInput & " A_DataBilancio,"
        TblInput = TblInput & " A_Personale,"
        TblInput = TblInput & " A_ArchivioStoria,"
        TblInput = TblInput & " A_PFinanza,"
        TblInput = TblInput & " A_Synchro,"
        TblInput = TblInput & " A_EmettiPagamenti,"
        TblInput = TblInput & " A_Progetta,"
        TblInput = TblInput & " Disabilita"
        TblInput = TblInput & " from "
        TblInput = TblInput & " AbilitazioneAccessi"
        TblInput = TblInput & " order by"
        TblInput = TblInput & " Administrator,"
        TblInput = TblInput & " NomeUtente"

        ridimensiona()

        Azzera()


	End Sub
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub
    ''' <summary>
    ''' Any state above Unchecked, that is Checked or Indeterminate, clears Disabilita and offers
    ''' the save button.
    ''' </summary>
    Private Sub txtA_Inserisci_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtA_Inserisci.CheckStateChanged
        If txtA_Inserisci.CheckState > CheckState.Unchecked Then
            txtDisabilita.CheckState = System.Windows.Forms.CheckState.Unchecked
            cmdUpdate.Enabled = True
            cmdUpdate.Visible = True
            cmdUpdate.Focus()
        End If
    End Sub
    Private Sub txtDisabilita_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDisabilita.CheckStateChanged
        Dim ua, ub, uc As Boolean
    End Sub
	
	''' <summary>
	''' Selects the whole name on entry so typing replaces it.
	''' </summary>
	Private Sub txtNomeUtente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtNomeUtente.Enter
        With txtNomeUtente
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
	
	''' <summary>
	''' Pressing Enter (code 13) normalises the name, trimmed and lowercased after
	''' Controlla_stringa, and unlocks the rights and buttons that Azzera disabled. KeyAscii is
	''' never set to 0 here, so every key passes through and Handled stays false.
	''' </summary>
	Private Sub txtNomeUtente_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtNomeUtente.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            txtNomeUtente.Text = Trim(LCase(Controlla_stringa(txtNomeUtente.Text)))

            txtAdministrator.Enabled = True
            txtA_Inserisci.Enabled = True
            txtA_Cancella.Enabled = True
            txtA_Iva.Enabled = True
            txtA_Bilancio.Enabled = True
            txtA_Bilancio.Enabled = True
            txtA_Personale.Enabled = True
            txtA_ArchivioStoria.Enabled = True
            txtA_PFinanza.Enabled = True
            txtA_Synchro.Enabled = True
            txtA_EmettiPagamenti.Enabled = True
            txtA_Progetta.Enabled = True
            txtDisabilita.Enabled = True
            Command1.Enabled = True
            CancelButton_Renamed.Enabled = True
            cmdUpdate.Visible = True
            cmdUpdate.Enabled = True

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Ctrl+D deletes the user loaded by a double-click, after a Yes/No confirmation. Nothing
    ''' happens while Id_Utente is 0. When AbilitazioneUtente.Amministratore is false, the user gets
    ''' a message and the About form is shown instead.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(sender As Object, e As KeyEventArgs) Handles DataGrid1.KeyUp
        If IsNt(Id_Utente) Then
            Exit Sub
        End If
        If AbilitazioneUtente.Amministratore = False Then
            MsgBox("Non disponi dei diritti di amministratore, operazione non consentita")
            About.Visible = True
            Exit Sub
        End If
        ' "=" binds tighter than "And", so this reads as Control held and KeyCode equal to D.
        If (e.Control And e.KeyCode = Keys.D) Then
            If MsgBox("Vuoi cancellare " & txtNomeUtente.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
            sql = "delete from AbilitazioneAccessi where IdAutonumber=" & Id_Utente
            cn.Execute(sql)
        End If
    End Sub
    ''' <summary>
    ''' Loads the current grid row into the panel and sets Id_Utente, so the next save updates that
    ''' row. An empty grid gives Rows.Count 0, which IsNt treats as not filled in, and the handler
    ''' stops.
    ''' </summary>
    Private Sub DataGrid1_DoubleClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) = True Then

            Exit Sub
        End If

        ' From here, a missing cell or a null CurrentRow skips the failing line rather than
        ' stopping the load.
        On Error Resume Next
        Id_Utente = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
        txtNomeUtente.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("NomeUtente").Value
        txtPassword1.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("PaswUtente").Value

        ' All boxes are cleared first, then each is checked only when IsNt says its cell is filled
        ' in. True or a nonzero number such as 1 or 2 checks the box; False, 0 or DBNull (a type
        ' IsNt does not list) leaves it unchecked.
        txtAdministrator.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Inserisci.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Cancella.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Iva.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Bilancio.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_DataBilancio.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Personale.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_ArchivioStoria.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_PFinanza.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Synchro.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_EmettiPagamenti.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtA_Progetta.CheckState = System.Windows.Forms.CheckState.Unchecked
        txtDisabilita.CheckState = System.Windows.Forms.CheckState.Unchecked

        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Administrator").Value) = False Then
            txtAdministrator.CheckState = System.Windows.Forms.CheckState.Checked
        End If
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("A_Inserisci").Value) = False Then
            txtA_Inserisci.CheckState = System.Windows.Forms.CheckState.Checked
        End If
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("A_Cancella").Value) = False Then
            txtA_Cancella.CheckState = System.Windows.Forms.CheckState.Checked
        End If
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("A_Iva").Value) = False Then
            txtA_Iva.CheckState = System.Windows.Forms.CheckState.Checked
        End If
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("A_Bilancio").Value) = False Then
            txtA_Bilancio.CheckState = System.Windows.Forms.CheckState.Checked
        End If
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("A_DataBilancio").Value) = False Then
            txtA_DataBilancio.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("A_Personale").Value) = False Then
            txtA_Personale.CheckState = System.Windows.Forms.CheckState.Checked
        End If
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("A_ArchivioStoria").Value) = False Then
            txtA_ArchivioStoria.CheckState = System.Windows.Forms.CheckState.Checked
        End If
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("A_PFinanza").Value) = False Then
            txtA_PFinanza.CheckState = System.Windows.Forms.CheckState.Checked
        End If
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("A_Synchro").Value) = False Then
            txtA_Synchro.CheckState = System.Windows.Forms.CheckState.Checked
        End If
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("A_EmettiPagamenti").Value) = False Then
            txtA_EmettiPagamenti.CheckState = System.Windows.Forms.CheckState.Checked
        End If
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("A_Progetta").Value) = False Then
            txtA_Progetta.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Disabilita").Value) = False Then
            txtDisabilita.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        ' The rights stay disabled until Enter is pressed in the name box.
        txtNomeUtente.Enabled = True
        txtNomeUtente.Focus()

    End Sub

    ''' <summary>
    ''' A click on NomeUtente or PaswUtente starts editing that cell; a click on any other column
    ''' toggles it straight in the database and reloads the grid. Errors are skipped throughout, so
    ''' a failing step does not stop the ones after it.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error Resume Next

        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        If IsNt(DataGrid1.Rows.Count) = True Then
            Exit Sub
        End If
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        x = PosDgv1
        y = PosStart1

        ' C_riga comes from the hidden id column and is the only key used by the UPDATE below.
        C_riga = DataGrid1.Rows(PosDgv1).Cells("IdAutonumber").Value

        Dim C_colo = DataGrid1.Columns(e.ColumnIndex).Name

        Select Case C_colo
            Case "NomeUtente", "PaswUtente"
                DataGrid1.BeginEdit(True)
                Exit Sub

        End Select
        ' The value from ControllaCheckCell is negated before it is written, so, for example, -1
        ' is stored as 1.
        Dim Valore = ControllaCheckCell(DataGrid1, e.ColumnIndex)
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        Valore = Valore * (-1)

        ' The column name comes from the grid and the id from C_riga, giving, for example: update
        ' AbilitazioneAccessi set A_Iva = 1 where IdAutonumber = 7.
        sql = "update AbilitazioneAccessi set " & C_colo & " = " & Valore
        sql = sql & vbNewLine & "  where IdAutonumber = " & C_riga
        EseguiSqlComm(sql)

        ' After the write, if no row has Administrator above zero, the clicked column of that row
        ' is set back to 1. For example, clearing Administrator on the only administrator writes
        ' 0, finds no administrator, and restores 1 before the reload.
        sql = "Select Administrator From AbilitazioneAccessi   where Administrator > 0"
        With rrcd1
            OpenRSet(rrcd1, sql, cn, True)
            If .EOF Then
                .Close()
                sql = "update AbilitazioneAccessi set " & C_colo & " = 1"
                sql = sql & vbNewLine & "  where IdAutonumber = " & C_riga
                EseguiSqlComm(sql)
                C_riga = 0
                SalvaValore = ""
                ridimensiona()
            Else
                .Close()
                ridimensiona()
            End If
        End With


    End Sub

    ''' <summary>
    ''' Records the row, its id and the current cell value before editing starts; CellEndEdit later
    ''' relies on the PosDgv1 and C_riga set here.
    ''' </summary>
    Private Sub DataGrid1_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid1.CellBeginEdit

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        x = PosDgv1
        y = PosStart1
        C_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
        Dim C_colo = DataGrid1.Columns(e.ColumnIndex).Name
        ' Only the value capture is guarded: a DBNull value cannot convert to String, so that line
        ' is skipped and SalvaValore keeps its previous content.
        On Error Resume Next
        SalvaValore = DataGrid1.Rows(PosDgv1).Cells(C_colo).Value

    End Sub
    ''' <summary>
    ''' Writes an edited user name or password back to its row, using the PosDgv1 and C_riga
    ''' recorded when the edit began. Edits in other columns are left to CellMouseClick and only
    ''' clear SalvaValore.
    ''' </summary>
    Private Sub DataGrid1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid1.CellEndEdit
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        If IsNt(DataGrid1.Rows.Count) = True Then
            Exit Sub
        End If
        Dim Dato As String

        Dim C_colo = DataGrid1.Columns(e.ColumnIndex).Name

        If IsNt(DataGrid1.Rows(PosDgv1).Cells("IdAutonumber").Value) = True Then
            Exit Sub
        End If
        Dato = ""
        Select Case C_colo
            Case "NomeUtente", "PaswUtente"
                Dato = ""
                ' A DBNull cell is written as an empty string.
                If IsDBNull(DataGrid1.Rows(PosDgv1).Cells(C_colo).Value) = False Then
                    Dato = DataGrid1.Rows(PosDgv1).Cells(C_colo).Value
                End If

            Case Else

                SalvaValore = ""
                Exit Sub

        End Select
        y = DataGrid1.FirstDisplayedScrollingRowIndex
        x = DataGrid1.CurrentRow.Index
        On Error Resume Next
        ' rs2 refers to the same recordset object as rrcd1, so opening it here uses rrcd1; setting
        ' rs2 to Nothing afterwards does not clear rrcd1.
        Dim rs2 As ADODB.Recordset = rrcd1
        ' Selecting only the edited column makes Fields(0) that column, for example: Select
        ' PaswUtente from AbilitazioneAccessi where IdAutonumber=7.
        sql = "Select  " & C_colo & " from AbilitazioneAccessi"
        sql = sql & vbNewLine & " where  IdAutonumber=" & C_riga
        rs2.Open(sql, cn, adodb.CursorTypeEnum.adOpenKeyset, adodb.LockTypeEnum.adLockPessimistic)

        rs2.Fields(0).Value = Dato
        rs2.Update()
        rs2.Close()
        rs2 = Nothing

        ' The grid is rebuilt from the database, then the row positions are read again from the
        ' new binding.
        ridimensiona()

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        Exit Sub
        Resume Next


    End Sub


End Class
