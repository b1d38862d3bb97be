' Lists accounting transactions for one branch that are numbered near a chosen transaction number,
' and lets the user pick one to correct, delete, or reopen in another form. The user enters a
' number in Text1 and a branch in DataCombo1, then Ridimensiona loads the transactions within 10
' of that number into DataGrid1. Double-clicking a row stores its transaction number and branch in
' N_transizione and C_Sede, and the command buttons act only on those two values. Command1 sets
' Ripeti, so the Activated handler reloads the grid each time the form is shown again, and the
' saved row and scroll positions are restored after every reload.
Partial Friend Class Correzione_contabilità
    Public WithEvents Elenco As New System.Data.DataTable

    ''' <summary>
    ''' Branch id used as a filter in every query and handed on through Sede_Passaggio. It is set by
    ''' the combo, by a double-clicked row, or by the global branch when the combo is entered empty.
    ''' </summary>
    Private C_Sede As Double
    ''' <summary>
    ''' Shared by both grid-loading routines; each load replaces it with a new command from cs.
    ''' </summary>
    Dim Command01 As New System.Data.SqlClient.SqlCommand
    ''' <summary>
    ''' PosDgv1 is the selected row index and PosStart1 is the first visible row, both captured on
    ''' double-click. Ridimensiona uses them to put the selection and scroll position back after a
    ''' reload.
    ''' </summary>
    Dim PosDgv1, PosStart1 As Integer
    ''' <summary>
    ''' Holds the text of the last query run to fill the grid.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid for branch C_Sede with one row per transaction header, because the GROUP
    ''' BY collapses the many lines of a transaction into one. Only transactions numbered within ten
    ''' of Text1 are loaded: for example 500 gives the range 490 to 510. Text1.Text - 10 relies on
    ''' VB converting the text to a number.
    ''' </summary>
    Private Sub Ridimensiona()
        If IsNt(Text1.Text) Then Exit Sub
        sql = "SELECT  "
        sql = sql & " NumeroTransazione, "
        sql = sql & " DataTransazione, "
        sql = sql & " Datareport, "
        sql = sql & " Description, "
        sql = sql & " IdSede, "
        sql = sql & " idprogettorendiconto,"
        sql = sql & " tipoiva, "
        sql = sql & " seziva "
        ' Utente holds the AccessName from PartitaDoppiaUsers for the same transaction and branch
        ' at its latest DataCorr. The outer Max returns a single name even when several rows share
        ' that latest DataCorr.
        sql = sql & vbCrLf & ", (SELECT        Max(AccessName)"
        sql = sql & vbCrLf & "      FROM  PartitaDoppiaUsers"
        sql = sql & vbCrLf & "          where "
        sql = sql & vbCrLf & "          NumeroTransazione = E.NumeroTransazione "
        sql = sql & vbCrLf & "          and IdSede = E.IdSede "
        sql = sql & vbCrLf & "          and DataCorr = (SELECT    Max(DataCorr)"
        sql = sql & vbCrLf & "              FROM            PartitaDoppiaUsers PU"
        sql = sql & vbCrLf & "              where NumeroTransazione = PartitaDoppiaUsers.NumeroTransazione   "
        sql = sql & vbCrLf & "              and IdSede = PartitaDoppiaUsers.IdSede )) AS Utente "

        sql = sql & " From Partitadoppia E"
        If Not IsNt(Text1.Text) Then
            sql = sql & "  where "
            sql = sql & "  NumeroTransazione between " & Text1.Text - 10 & " and  " & Text1.Text + 10
        End If
        ' Passing the early exit at the top means the identical test above also held, so a where
        ' clause is already open when this "and" is appended.
        sql = sql & "and IdSede  = " & C_Sede & " "
        ' Rows with a nonzero seziva are left out of the list.
        sql = sql & " and ( seziva is null or seziva = 0 ) "
        sql = sql & " GROUP BY NumeroTransazione, "
        sql = sql & " DataTransazione, "
        sql = sql & " Datareport, "
        sql = sql & " Description, "
        sql = sql & " IdSede, idprogettorendiconto,"
        sql = sql & " tipoiva,"
        sql = sql & " seziva "
        sql = sql & " ORDER BY NumeroTransazione, DataTransazione"
        Apri_Cs()
        Dim tabella As New System.Data.DataTable

        ' Apri_Cs opens the shared connection cs. DataTable.Load reads every row before the
        ' command is disposed, so the grid does not depend on the open reader.
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        StringaExportDataGrid1 = Command01.CommandText
        tabella.Clear()
        tabella.Load(Command01.ExecuteReader)
        Command01.Dispose()


        DataGrid1.InitializeLifetimeService()
        ' The grid is bound through a BindingSource, which the auto-filter header cells installed
        ' below work on.
        Dim bs As New BindingSource(tabella, Nothing)

        ' The grid is left editable while it is bound and its columns are set up, then locked
        ' again once loading is done.
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs


        If DataGrid1.DataSource IsNot Nothing Then
            Dim RadCh As DataGridViewColumn
            For Each RadCh In DataGrid1.Columns

                ' Each header cell is wrapped in an auto-filter header cell built from the
                ' existing one, which adds a filter drop-down to every column.
                RadCh.HeaderCell = New  _
                    DataGridViewAutoFilterColumnHeaderCell(RadCh.HeaderCell)
                RadCh.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12.2, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command01)
        DataGrid1.ReadOnly = True
        ' The column setup below expects the eight selected fields plus Utente, at indices 0 to 8.
        ' Any error is skipped so that setup continues.
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next
        DataGrid1.Columns(0).HeaderText = "N.Registrazione"
        DataGrid1.Columns(0).Width = 120
        DataGrid1.Columns(1).HeaderText = "Data Reg."
        DataGrid1.Columns(1).Width = 80
        DataGrid1.Columns(2).HeaderText = "Data Rep."
        DataGrid1.Columns(2).Width = 80
        DataGrid1.Columns(3).HeaderText = "Descrizione movimento"
        DataGrid1.Columns(3).Width = 350
        ' Sede and idprogettorendiconto are hidden but kept, because the button and double-click
        ' handlers read them from the row by column name.
        DataGrid1.Columns(4).Visible = False
        DataGrid1.Columns(4).HeaderText = ("Sede")
        DataGrid1.Columns(5).Visible = False
        DataGrid1.Columns(5).HeaderText = ("Nr.Booking")
        DataGrid1.Columns(6).Width = 50
        DataGrid1.Columns(6).HeaderText = ("Tipo")
        DataGrid1.Columns(7).Width = 50
        DataGrid1.Columns(7).HeaderText = ("S.Iva")
        DataGrid1.Columns(8).Width = 150

        On Error Resume Next
        ' Binding selects the first row by default. When a row was double-clicked earlier, its
        ' scroll position and selection are restored instead, and an index that no longer exists
        ' is skipped by the error handler.
        DataGrid1.Rows(0).Selected = False
        If Not IsNt(PosDgv1) Then

            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

        TraduciFormDataGrid_correzione_contabilità()
    End Sub

    ''' <summary>
    ''' Checks the dates of the current row with ControllaDate, then passes the branch to
    ''' M_Partitadoppia_errori and hides this form instead of closing it.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Dim dataReg As Date
        Dim Report As Date

        ' Nothing happens until a branch and a transaction have been picked.
        If IsNt(C_Sede) Or IsNt(N_transizione) Then
            Exit Sub
        End If


        dataReg = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value
        Report = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataReport").Value
        Dim IdProgettoRendicont As Double = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value
        Dim dateOk As Boolean = ControllaDate(dataReg, Report, IdProgettoRendicont, C_Sede)
        ' The three values are written back into the row after the check, so any value
        ' ControllaDate leaves in them shows in the grid.
        DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value = IdProgettoRendicont
        DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataReport").Value = Report
        DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value = dataReg



        ' N_transizione is reset on failure, so a new row must be double-clicked before retrying.
        If dateOk = False Then
            MsgBox(S_WrongDate)
            N_transizione = 0
            Exit Sub
        End If

        Sede_Passaggio = C_Sede
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        LoadForm("M_Partitadoppia_errori", True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' When no branch is chosen yet, the user's global branch is used and its city name is shown.
    ''' Selecting all the text lets typing replace it.
    ''' </summary>
    Private Sub DataCombo1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.Enter
        If IsNt(C_Sede) Then
            C_Sede = Id_SedeGlobale
            DataCombo1.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        End If
        With DataCombo1
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' A committed choice sets the branch and reloads the grid. N_transizione is reset so that a
    ''' transaction picked under another branch cannot be acted on.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing = True Then Exit Sub
        C_Sede = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)

        If IsNt(C_Sede) Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Ridimensiona()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        N_transizione = 0
        DataGrid1.Enabled = True
        Command1.Enabled = True
        Command1.Focus()
    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) loads a list like Ridimensiona's but without the Utente column.
    ''' Ridimensiona is then called and rebinds the grid with its own query.
    ''' </summary>
    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress

        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNt(C_Sede) Then Exit Sub
            Me.Cursor = Windows.Forms.Cursors.AppStarting

            TblInput = "SELECT "
            TblInput = TblInput & " NumeroTransazione, "
            TblInput = TblInput & " DataTransazione, "
            TblInput = TblInput & " Datareport, "
            TblInput = TblInput & " Description, "
            TblInput = TblInput & " IdSede, "
            TblInput = TblInput & " idprogettorendiconto,"
            TblInput = TblInput & " tipoiva, "
            TblInput = TblInput & " seziva "
            TblInput = TblInput & " From Partitadoppia"
            ' When Text1 is empty, no number range is applied and only the HAVING filter below
            ' limits the rows.
            If Not IsNt(Text1.Text) Then
                TblInput = TblInput & "  where "
                TblInput = TblInput & "  NumeroTransazione between " & Text1.Text - 10 & " and  " & Text1.Text + 10
            End If
            TblInput = TblInput & " GROUP BY NumeroTransazione, "
            TblInput = TblInput & " DataTransazione, "
            TblInput = TblInput & " Datareport, "
            TblInput = TblInput & " Description, "
            TblInput = TblInput & " IdSede, idprogettorendiconto,"
            TblInput = TblInput & " tipoiva,"
            TblInput = TblInput & " seziva "
            ' HAVING tests grouped columns here, so it keeps the same rows a WHERE on IdSede and
            ' seziva would keep.
            TblInput = TblInput & " having (((IdSede) = " & C_Sede & ")"
            TblInput = TblInput & " and  (seziva is null or seziva = 0)) "
            TblInput = TblInput & " ORDER BY NumeroTransazione, DataTransazione"

            Apri_Cs()

            Dim tabella As New System.Data.DataTable

            Command01 = cs.CreateCommand
            Command01.CommandText = TblInput
            StringaExportDataGrid1 = Command01.CommandText
            tabella.Clear()
            tabella.Load(Command01.ExecuteReader)
            Command01.Dispose()


            DataGrid1.InitializeLifetimeService()
            Dim bs As New BindingSource(tabella, Nothing)

            DataGrid1.ReadOnly = False
            DataGrid1.DataSource = bs


            If DataGrid1.DataSource IsNot Nothing Then
                Dim RadCh As DataGridViewColumn
                For Each RadCh In DataGrid1.Columns

                    RadCh.HeaderCell = New  _
                        DataGridViewAutoFilterColumnHeaderCell(RadCh.HeaderCell)
                    RadCh.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
                Next
            End If

            DataGrid1.RowTemplate.Height = 19
            Cs_close(cs, Command01)
            DataGrid1.Refresh()
            DataGrid1.ReadOnly = True
            On Error Resume Next
            Ridimensiona()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            N_transizione = 0
            DataGrid1.Enabled = True
            Command1.Enabled = True
            Command1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Runs the correction for the chosen transaction. Errore is cleared first, so only a failure
    ''' flagged during Correggi_Contabilità keeps the form visible.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        If IsNt(C_Sede) Or IsNt(N_transizione) Then Exit Sub

        Sede_Passaggio = C_Sede
        ' Any recordset still open is closed before the correction starts.
        Close_rrcd()
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Errore = False
        Correggi_Contabilità()
        Me.Cursor = System.Windows.Forms.Cursors.Default

        If Errore = True Then Exit Sub
        ' Ripeti makes the Activated handler reload the grid when this form comes back.
        Ripeti = True
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Deletes the chosen transaction. It needs AB_Cancella, two passing date checks, and no line
    ''' of the transaction marked with spunta.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If IsNt(N_transizione) Or IsNt(C_Sede) Then
            Exit Sub
        End If
        Dim tabloc As Double

        If Not AB_Cancella Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        Else
            Dim dataReg, Report As Date
            dataReg = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value
            Report = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataReport").Value
            ' The first check uses the fixed value 10000001 in place of the row's own
            ' idprogettorendiconto.
            Dim IdProgettoRendicont As Double = 10000001
            Dim dateOk As Boolean

            dateOk = ControllaDate(dataReg, Report, IdProgettoRendicont, C_Sede)
            DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataReport").Value = Report
            DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value = dataReg
            If dateOk = False Then
                MsgBox(S_WrongDate)
                N_transizione = 0
                Exit Sub
            End If

            ' The second check swaps the roles: Report now holds the registration date and dataReg
            ' the report date, and the row's own idprogettorendiconto is used.
            Report = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value
            dataReg = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataReport").Value

            IdProgettoRendicont = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value
            dateOk = ControllaDate(Report, dataReg, IdProgettoRendicont, C_Sede)
            DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value = IdProgettoRendicont
            DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataReport").Value = dataReg
            DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value = Report
            If dateOk = False Then
                MsgBox(S_WrongDate)
                N_transizione = 0
                Exit Sub
            End If
            NomeContabilità = "PartitaDoppia"

            ' Deletion is refused if any line of the transaction has spunta -1 or 1. GROUP BY
            ' yields at most one row per value, so a non-empty result is enough to refuse.
            TblInput = "select spunta from partitadoppia where NumeroTransazione = " & N_transizione
            TblInput = TblInput & " and idsede = " & C_Sede
            TblInput = TblInput & " GROUP BY partitadoppia.Spunta "
            TblInput = TblInput & " having ( spunta = -1 or spunta=1)"

            rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
            If Not rrcd0.EOF Then
                MsgBox(S_WarnRcdSpuntatoNoDel)
                Close_rrcd()
                Exit Sub
            End If
            rrcd0.Close()
            ' Only after the user confirms does CancellaPn remove the transaction. The grid is
            ' then reloaded so the deleted row disappears.
            If MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                On Error GoTo FoutN_O
                On Error Resume Next

                tabloc = N_transizione
                CancellaPn(tabloc, C_Sede)
                Ridimensiona()
                Exit Sub
FoutN_O:
                Resume Next
            End If
        End If
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Records the scroll position and selected row for Ridimensiona, and the transaction number
    ''' and branch that the buttons act on.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
        C_Sede = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
        Command1.Focus()

    End Sub

    ''' <summary>
    ''' Translates the captions, fills the branch combo ordered by city, and prefills Text1 with the
    ''' contatore value from contatorepd. Text1 stays 0 when there is no value.
    ''' </summary>
    Private Sub Correzione_contabilità_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        TraduciFormCorrezione_contabilità()

        CaricaCB(DataCombo1, "SELECT IdSede, Città, IdStato From ElencoSedi ORDER BY Città", "città", "idsede")


        On Error Resume Next
        Text1.Text = 0
        rrcd1.Open("Select contatore from contatorepd", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If Not rrcd1.EOF Then
            rrcd1.MoveFirst()

            If IsNt(rrcd1.Fields("Contatore").Value) = False Then

                ' FormatNumber with 0 decimals shows the counter as a whole number.
                Text1.Text = FormatNumber(rrcd1.Fields("Contatore").Value, 0)

            End If
        End If
        ' Ripeti is cleared so that a fresh form does not reload until Command1 runs.
        Ripeti = False

        Close_rrcd()

        Text1.Focus()

    End Sub

    Private Sub Correzione_contabilità_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Back_Form runs whenever the form closes, including through Command4.
        Back_Form()
    End Sub

    Private Sub Text1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Enter
        ' Selecting all the text lets a new number overwrite the old one.
        With Text1
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter or Tab moves focus to the branch combo, and reloads the grid when a number is
        ' present.
        If KeyAscii = 13 Or KeyAscii = 9 Then

            eventArgs.Handled = True

            DataCombo1.Enabled = True
            DataCombo1.Focus()
            If IsNt(Text1.Text) Then
            Else
                On Error Resume Next
                Ridimensiona()
            End If
            Exit Sub
        End If
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub

        ' F12 restores the row height, on the rows shown and on those created later.
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
        End If
    End Sub

    ''' <summary>
    ''' Ripeti is not cleared here, so once Command1 has set it, every later activation reloads the
    ''' grid.
    ''' </summary>
    Private Sub Correzione_contabilità_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Ripeti = True Then
            Ridimensiona()
        End If

    End Sub
    ''' <summary>
    ''' Sets the button and label captions for Id_LinguaClient. Any code other than EN, ES, PO or FR
    ''' gets the Case Else texts.
    ''' </summary>
    Private Sub TraduciFormCorrezione_contabilità()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Command1.Text = "Edit"
                Command2.Text = "Delete registration"
                Command3.Text = "Edit Currency/Euro"

                Label1.Text = "Record Nr"
                Label2.Text = "Branch"
                Label21.Text = "Edit Accounting"
            Case "ES"

                Command1.Text = "Enmendar"
                Command2.Text = "Cancelación del registro"
                Command3.Text = "Cambiar la moneda/Euro"

                Label1.Text = "Nr. Registro"
                Label2.Text = "Rama"
                Label21.Text = "Enmendar Contabilidad"
            Case "PO"

                Command1.Text = "Fixar"
                Command2.Text = "Limpar registro"
                Command3.Text = "Editar Moeda/Euro"

                Label1.Text = "Nr. Inscrição"
                Label2.Text = "Filial"
                Label21.Text = "Correção Contabilidade"
            Case "FR"
                Command1.Text = "Fixer"
                Command2.Text = "Effacer l'enregistrement"
                Command3.Text = "Correction la devise/Euro"

                Label1.Text = "Nr inscription"
                Label2.Text = "Branche"
                Label21.Text = "Correction de Comptabilité"

            Case Else
                Command1.Text = "Correggi"
                Command2.Text = "Cancella registrazione"
                Command3.Text = "Correggi Valuta/Euro"


                Label1.Text = "Nr.Registrazione"
                Label2.Text = "Sede"
                Label21.Text = "Correzione Contabilità"
        End Select
    End Sub


End Class
