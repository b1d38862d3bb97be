' Lists each customer whose accounting balance differs from their scheduled amount still unpaid,
' and lets the user open other forms for the selected one. Ridimensiona runs the query, binds the
' result to DataGrid3 and puts back the scroll and selection saved in PosStart3 and PosDgv3. A
' grid click saves that position and sets Id_Cliente, which Command1 and Command2 copy into
' Id_Fornitore before loading the next form and hiding this one. Load translates the captions,
' runs ControllaScadenziari with errors suppressed, then fills the grid; each key released in Nome
' fills it again.
Imports System.Data.SqlClient

Friend Class FrmCercaErroriClienti
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Replaced with a new table on every refresh, so bindings made earlier point at stale data.
    ''' </summary>
    Public WithEvents SaldiFornitori As DataTable = New DataTable
    Dim C_Saldo As Decimal
    Dim Command03 As SqlCommand = New SqlCommand
   
    ''' <summary>
    ''' Row index and first visible row saved by a grid click, used by Ridimensiona to restore the
    ''' view after reloading.
    ''' </summary>
    Dim PosDgv3 As Integer
    Dim PosStart3 As Integer

    ''' <summary>
    ''' Keeps the last SQL text that was run; within this form it is only written.
    ''' </summary>
    Dim StringaExportDataGrid3 As String
    Dim C_fornitore As Double
    Dim valida As Boolean
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If IsNothing.IsNt(Id_Cliente) Then Exit Sub
        ' The selected id is passed on through Id_Fornitore, and the form is hidden rather than
        ' closed.
        Id_Fornitore = Id_Cliente
        TreatForms.LoadForm("frmClientiCrediti", True)
        Me.Hide()
    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If IsNothing.IsNt(Id_Cliente) Then Exit Sub
        Id_Fornitore = Id_Cliente
        TreatForms.LoadForm("ClientiScadenziarioVisualizza", True)
        Me.Hide()
    End Sub
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub
    Private Sub DataGrid3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DataGrid3.Click

        If Not IsNothing.IsNt(Me.DataGrid3.Rows.Count) Then
            On Error Resume Next
            PosStart3 = Me.DataGrid3.FirstDisplayedScrollingRowIndex
            ' Reset before reading CurrentRow, so an empty grid, where the next line fails
            ' silently, leaves the position at zero.
            PosDgv3 = 0
            PosDgv3 = DataGrid3.CurrentRow.Index
            Id_Cliente = Me.DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells.Item("idFornitore").Value
        End If

    End Sub
    Private Sub FrmCercaErroriClienti_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        System.Windows.Forms.Application.DoEvents()
        TraduciFormFrmCercaErroriClienti()
        ' Errors from ControllaScadenziari are ignored, so the grid still loads.
        On Error Resume Next
        ControllaScadenziari()

        Ridimensiona()
    End Sub
    Private Sub Ridimensiona()
        On Error GoTo ErrRidimensiona


        TblInput3 = "SELECT  "
        TblInput3 += " EstrazioneEstrattiContiClienti.idcontatto as idFornitore, "
        TblInput3 += " contatti.nomesocietà, "
        TblInput3 += " Contabilità,"
        ' Unnamed column holding the scheduled amount still open: scheduled minus paid.
        TblInput3 += " Scadenziario-ScadPagato,"
        ' Example: Contabilità 1000, Scadenziario 1200, ScadPagato 300 gives 900 open and
        ' Differenza 100.
        TblInput3 += " (Contabilità- (Scadenziario-ScadPagato)) As Differenza"
        TblInput3 += " FROM  EstrazioneEstrattiContiClienti   "
        TblInput3 += " inner join contatti"
        TblInput3 += " ON contatti.IdContatto = EstrazioneEstrattiContiClienti.IDcontatto"

        ' Keeps only mismatched customers; with the example above 1000 differs from 900, so the
        ' row shows. A NULL on either side makes the test unknown in SQL, so such rows are
        ' dropped.
        TblInput3 += " where not Contabilità=(Scadenziario-ScadPagato)"
        If Not Me.Nome.Text = "" Then
            TblInput3 += " and contatti.nomesocietà like @Nome"
        End If
        TblInput3 += " ORDER BY contatti.nomesocietà"

        Apri_Cs()
        SaldiFornitori = New DataTable

        Command03.Connection = cs
        Command03 = cs.CreateCommand()

        Command03.CommandText = TblInput3
        If Not Me.Nome.Text = "" Then
            ' Wrapped in % so a typed "ros" matches any company name containing it. Passed as a
            ' parameter, not pasted into the SQL.
            Command03.Parameters.AddWithValue("@Nome", "%" & Me.Nome.Text & "%")
        End If
        StringaExportDataGrid3 = Command03.CommandText
        SaldiFornitori.Clear()
        SaldiFornitori.Load(Command03.ExecuteReader)
        Command03.Dispose()

        DataGrid3.InitializeLifetimeService()
        Dim M_Binding3 As New BindingSource(SaldiFornitori, Nothing)
        DataGrid3.ReadOnly = False
        DataGrid3.DataSource = M_Binding3
        If Not DataGrid3.DataSource Is Nothing Then

            For Each c As DataGridViewColumn In DataGrid3.Columns

                ' Swaps each header for an auto-filter header cell, wrapping the existing one.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid3.RowTemplate.Height = 19
        Cs_close(cs, Command03)

        ' Editing is allowed only while the source is bound and the columns set up, then turned
        ' off.
        DataGrid3.ReadOnly = True
        On Error Resume Next

        With DataGrid3

            On Error Resume Next
            ' Captions follow the SELECT order: id, name, Contabilità, open scheduled amount,
            ' Differenza.
            .Columns(0).HeaderText = "idCreditore"
            .Columns(1).HeaderText = "Creditore"
            .Columns(2).HeaderText = "  Debiti"
            .Columns(3).HeaderText = "   Scad." & vbCrLf & "Inserite"
            .Columns(4).HeaderText = "   Saldo"
            .Columns(0).Visible = False


            .Columns(1).Width = 280
            .Columns(2).Width = 120
            .Columns(3).Width = 120

            .Columns(4).Width = 120
            .Columns(5).Visible = False

            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        End With
        On Error Resume Next

        ' Restores the saved view. If the new result is shorter, e.g. PosDgv3 is 10 but only 3
        ' rows remain, these steps fail silently and the selection is not restored.
        DataGrid3.FirstDisplayedScrollingRowIndex = PosStart3
        DataGrid3.Rows(DataGrid3.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid3.Rows(0).Selected = False
        DataGrid3.Rows(PosDgv3).Selected = True
        Exit Sub
ErrRidimensiona:
        ' Read before On Error GoTo -1 clears the current error, so the message survives into
        ' MsgBox.
        Dim MsgErrore As String = Err.Description
        On Error GoTo -1
        On Error Resume Next
        ' Closes the connection and command even when the query failed partway.
        Cs_close(cs, Command03)
        MsgBox(MsgErrore, MsgBoxStyle.Exclamation)
    End Sub
    Private Sub FrmCercaErroriClienti_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()

    End Sub
    ''' <summary>
    ''' Every key release queries again, including keys that do not change the text.
    ''' </summary>
    Private Sub Nome_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Nome.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Ridimensiona()
    End Sub
    Private Sub DataGrid3_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid3.KeyUp
        On Error Resume Next

        If DataGrid3 Is Nothing Then Exit Sub
        ' F12 resets the template and every existing row to the 19-pixel height Ridimensiona uses.
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid3.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid3.Rows
                r.Height = 19
            Next

        Else
        End If

    End Sub
    Private Sub TraduciFormFrmCercaErroriClienti()
        On Error Resume Next
        'Select Case
        Select Case Id_LinguaClient
            Case "EN" 'Inglese
                Me.Command1.Text = "Edit"
                Me.Label21.Text = "Errors in Outstanding Balances"
                Me.Label9.Text = "Balance deadlines"
                Me.Label1.Text = "Company Name"
            Case "ES" 'Spagnolo
                Me.Command1.Text = "Enmendar"
                Me.Label21.Text = "Errores en Sobresaliente B"
                Me.Label9.Text = "Plazos de Balance"
                Me.Label1.Text = "Nombre de la empresa"
            Case "PO" 'Portoghese
                Me.Command1.Text = "Correção"
                Me.Label21.Text = "Erros horários"
                Me.Label9.Text = "Balanza Programação"
                Me.Label1.Text = "Nome da empresa"
            Case "FR" 'Francese
                Me.Command1.Text = "Correction"
                Me.Label21.Text = "Erreurs horaires"
                Me.Label9.Text = "Solde d'équilibre"
                Me.Label1.Text = "Nom de l'entreprise"

            Case Else 'Italiano
                Me.Command1.Text = "Correzione"
                Me.Label21.Text = "Errori Scadenziari"
                Me.Label9.Text = "Saldo Scadenze"
                Me.Label1.Text = "Nome azienda"
        End Select

    End Sub

End Class
