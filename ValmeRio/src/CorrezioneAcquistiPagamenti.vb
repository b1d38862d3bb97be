' Shows purchases with their payments in a grid, optionally filtered by the supplier chosen in
' DataCombo1, and starts an accounting correction for the purchase the user double-clicks. On load
' the form translates its labels, fills the combo with the contacts that have purchases, and then
' builds the grid through Ridimensiona_riepilogo, which the combo handlers call again. A
' double-click reads the purchase's transaction number and local site into the shared
' N_transizione and Sede_Passaggio before calling Correggi_Contabilità. The form-level SQL text,
' recordset and connection variables come from outside this class and are overwritten on each
' step.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Data.SqlClient
Imports System.Windows.Forms

Friend Class CorrezioneAcquistiPagamenti

#Disable Warning IDE1006 ' Stili di denominazione
    ''' <summary>
    ''' Replaced on every refresh by cs.CreateCommand, so the instance created here is never the one
    ''' that runs a query.
    ''' </summary>
    Private Command02 As New SqlCommand
#Enable Warning IDE1006 ' Stili di denominazione
    ''' <summary>
    ''' PosDgv2 receives the index of the row last double-clicked.
    ''' </summary>
    Dim PosDgv2, PosStart2 As Integer
    ''' <summary>
    ''' Keeps the exact query text that last filled DataGrid2.
    ''' </summary>
    Private StringaExportDataGrid2 As String
    ''' <summary>
    ''' Supplier filter read by Ridimensiona_riepilogo; the Backspace key sets it to 0.
    ''' </summary>
    Dim C_Contatto As Integer
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' With On Error Resume Next a failing CInt leaves the previous C_Contatto in place, and the
    ''' grid is refreshed with that value.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
        ' Leaves before touching the filter when nothing is selected.
        If DataCombo1.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
        C_Contatto = CInt(DataCombo1.SelectedValue)
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        If Not IsNt(C_Contatto) Then
            Ridimensiona_riepilogo()
        End If
    End Sub


    ''' <summary>
    ''' Enter refreshes with the current filter; Backspace sets the filter to 0 and refreshes
    ''' unconditionally.
    ''' </summary>
    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Then
            If Not IsNt(C_Contatto) Then
                On Error Resume Next
                Ridimensiona_riepilogo()
            End If
        End If
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Back Then
            C_Contatto = 0
            Call Ridimensiona_riepilogo()
        End If
    End Sub

    Private Sub DataGrid2_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid2.DoubleClick
        On Error Resume Next
        PosDgv2 = 0
        ' No rows means there is no purchase to correct.
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        PosDgv2 = DataGrid2.CurrentRow.Index
        Cursor = Cursors.AppStarting
        ' The id comes from the hidden IdAcquisto column and is joined into the SQL as a bare
        ' number.
        Id_Acquisto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdAcquisto").Value
        sql = "select * from acquisti where idacquisto = " & Id_Acquisto
        Err.Clear()
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' If the keyset or pessimistic-lock open fails, the cursor is restored and nothing else
        ' runs.
        If Err.Number <> 0 Then
            Cursor = Cursors.Default
            Exit Sub
        End If
        If Not rrcd0.EOF Then
            ' Both values are zeroed first, so a failed field read under Resume Next cannot leave
            ' numbers from a previous purchase.
            N_transizione = 0
            Sede_Passaggio = 0
            N_transizione = rrcd0.Fields("NumeroTransazione").Value
            Sede_Passaggio = rrcd0.Fields("idsedelocale").Value
        Else
            rrcd0.Close()
            Exit Sub
        End If
        Call Close_rrcd()
        ' The correction needs both the transaction number and the site; it stops if either fails
        ' the IsNt test.
        If IsNt(Sede_Passaggio) Or IsNt(N_transizione) Then Exit Sub
        Cursor = Cursors.AppStarting
        ' Errore is reset here so that only a failure flagged during this call stops the flow.
        Errore = False
        Call Correggi_Contabilità()
        Cursor = Cursors.Default
        If Errore Then Exit Sub
        If IsNt(Sede_Passaggio) Or IsNt(N_transizione) Then Exit Sub
        ' With Correzione_Guidata set the form only hides; otherwise the double-entry error form
        ' is loaded before hiding.
        If Correzione_Guidata Then
            Me.Hide()
            Exit Sub
        End If
        Call LoadForm("M_Partitadoppia_errori", True)
        Me.Hide()

    End Sub

    ''' <summary>
    ''' The combo query groups on contact id and company name, so each supplier with purchases
    ''' appears once, sorted by name.
    ''' </summary>
    Private Sub CorrezioneAcquistiPagamenti_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        TraduciFormCorrezioneAcquistiPagamenti()
        sql = "SELECT  A.IdContatto,"
        sql = sql & vbCrLf & " D.NomeSocietà"
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " acquisti as A "
        sql = sql & vbCrLf & " inner join contatti as D "
        sql = sql & vbCrLf & " on A.IdContatto = D.IdContatto "
        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " A.IdContatto , D.NomeSocietà"

        CaricaCB(DataCombo1, sql & " ORDER BY D.NomeSocietà", "nomesocietà", "idcontatto")
        On Error Resume Next
        On Error Resume Next
        Ridimensiona_riepilogo()

    End Sub

    ''' <summary>
    ''' Left joins keep purchases that have no payment; their payment and account columns come back
    ''' null. Because the grouping includes B.IdAcquisto and T.IdAutonumber, each row is one
    ''' purchase–payment pair, as long as IdAutonumber differs per payment. The purchase amount
    ''' repeats on each of its payment rows: for example, a 1000 purchase paid as 400 and 600 gives
    ''' two rows showing Importo 1000, with Acc. Val 400 and 600.
    ''' </summary>
    Public Sub Ridimensiona_riepilogo()
        On Error Resume Next

        sql = "SELECT "
        sql = sql & vbCrLf & " D.NomeSocietà,"
        sql = sql & vbCrLf & " B.datatransazione,"
        sql = sql & vbCrLf & " T.Datapagamento, "
        sql = sql & vbCrLf & " sum(B.ImportoAcquisto),"
        sql = sql & vbCrLf & " sum(T.ImportoPrelievi),"
        sql = sql & vbCrLf & " sum(T.EuroPrelievi),"
        sql = sql & vbCrLf & " T.Description,"
        sql = sql & vbCrLf & " C.NomeConto, "
        sql = sql & vbCrLf & " T.Ref_Nr,"
        sql = sql & vbCrLf & " T.IDConto,"
        sql = sql & vbCrLf & " B.IdAcquisto,"
        sql = sql & vbCrLf & " D.IDcontatto,"
        sql = sql & vbCrLf & " T.IdAutonumber"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " acquisti AS B "
        sql = sql & vbCrLf & " left join contatti AS D"
        sql = sql & vbCrLf & " ON B.IDcontatto = D.IDcontatto"
        sql = sql & vbCrLf & " left join acquistiPagamenti AS T "
        sql = sql & vbCrLf & "  ON T.IdAcquisto = B.IdAcquisto"
        sql = sql & vbCrLf & " LEFT JOIN "
        sql = sql & vbCrLf & " Conti AS C ON T.IDConto = C.IdConto"
        ' Adds the supplier filter only when IsNt(C_Contatto) is false; otherwise all suppliers
        ' are listed.
        If Not IsNt(C_Contatto) Then
            sql = sql & vbCrLf & " where D.idcontatto=" & C_Contatto
        End If
        sql = sql & vbCrLf & " group by"
        sql = sql & vbCrLf & " D.Nomesocietà,"
        sql = sql & vbCrLf & " B.datatransazione,"
        sql = sql & vbCrLf & " T.Datapagamento, "
        sql = sql & vbCrLf & " T.Description,"
        sql = sql & vbCrLf & " C.NomeConto, "
        sql = sql & vbCrLf & " T.Ref_Nr,"
        sql = sql & vbCrLf & " T.IDConto,"
        sql = sql & vbCrLf & " B.IdAcquisto,"
        sql = sql & vbCrLf & " D.IDcontatto,"
        sql = sql & vbCrLf & " T.IdAutonumber"


        sql = sql & vbCrLf & " order by"
        sql = sql & vbCrLf & " D.NomeSocietà,"
        sql = sql & vbCrLf & " B.datatransazione,"
        sql = sql & vbCrLf & " T.Datapagamento, "
        sql = sql & vbCrLf & " sum(B.ImportoAcquisto),"
        sql = sql & vbCrLf & " sum(T.ImportoPrelievi),"
        sql = sql & vbCrLf & " sum(T.EuroPrelievi),"
        sql = sql & vbCrLf & " T.Description,"
        sql = sql & vbCrLf & " C.NomeConto "

        Apri_Cs()
        Dim dddw As New System.Data.DataTable
        Command02 = cs.CreateCommand
        Command02.CommandText = sql
        StringaExportDataGrid2 = Command02.CommandText
        dddw.Clear()
        ' DataTable.Load reads the whole result before the command is disposed and the grid is
        ' bound.
        dddw.Load(Command02.ExecuteReader)
        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()
        Dim source As New BindingSource(dddw, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = source
        If DataGrid2.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid2.Columns
                ' Wraps the existing header cell, so each column keeps its header while gaining
                ' the auto-filter drop-down.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

            Next

        End If
        ' Applies to rows added later; F12 in DataGrid2_KeyUp also resizes the existing rows to
        ' 19.
        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, Command02)
        DataGrid2.ReadOnly = True
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next
        ' Indexes follow the SELECT order: 0 company, 1 purchase date, 2 payment date, 3–5 the
        ' three unnamed sums, 6 description, 7 account, and 8–12 the ids. Changing the SELECT
        ' order breaks these settings and the hidden IdAcquisto lookup.
        With DataGrid2
            .Columns(0).Width = 180
            .Columns(1).Width = 100
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(3).Width = 120
            .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            .Columns(3).HeaderText = "Importo"
            .Columns(3).DefaultCellStyle.Format = "#,##0.00"
            .Columns(4).Width = 120
            .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            .Columns(4).HeaderText = "Acc. Val"
            .Columns(4).DefaultCellStyle.Format = "#,##0.00"
            .Columns(5).Width = 120
            .Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(5).HeaderText = "Acc. €"
            .Columns(5).DefaultCellStyle.Format = "#,##0.00"
            .Columns(6).Width = 180
            .Columns(7).Width = 180
            .Columns(8).Visible = False
            .Columns(9).Visible = False
            .Columns(10).Visible = False
            .Columns(11).Visible = False
            .Columns(12).Visible = False

        End With

    End Sub


    ''' <summary>
    ''' Runs Back_Form however the form is closed, including through Command7.
    ''' </summary>
    Private Sub CorrezioneAcquistiPagamenti_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call Back_Form()
    End Sub


    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub

        ' F12 resets every row to the standard height; all other keys do nothing.
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        Else

        End If

    End Sub

    ''' <summary>
    ''' Picks label texts from Id_LinguaClient; any code not listed, Italian included, gets the
    ''' Italian texts in Case Else.
    ''' </summary>
    Private Sub TraduciFormCorrezioneAcquistiPagamenti()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Deb/Creditor"
                Label36.Text = "Purchases and payments"
                'Acquisti e Pagamenti
            Case "ES"
                Label1.Text = "Deb/Acreedor"
                Label36.Text = "Compras y pagos"
                'Acquisti e Pagamenti
            Case "PO"
                Label1.Text = "Cre/Devedores"
                Label36.Text = "Compras e pagamentos"
                'Acquisti e Pagamenti
            Case "FR"
                Label1.Text = "Déb/Créancier"
                Label36.Text = "Les achats et les paiements"
                'Acquisti e Pagamenti
            Case Else
                Label1.Text = "Fornitore"
                Label36.Text = "Acquisti e pagamenti"
                'Acquisti e Pagamenti

        End Select
    End Sub

End Class
