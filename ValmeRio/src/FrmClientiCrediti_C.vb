' Shows, for each contact with rows in ClientiCrediti, the accounting balance from PartitaDoppia
' beside the scheduled collections in ClientiIncassi and the instalments paid in
' ClientiRateIncassi, and exports the listing to Excel. Ridimensiona is the single place that
' builds and runs the listing query; the filter controls (type combo, contact combo, until-date
' box, the three state checkboxes) update a field or a control and then call it again. The contact
' filter lives in the shared Id_Cliente, which grid clicks and the contact combo set and which the
' navigation buttons copy into Id_Fornitore before loading other forms. The last query text is
' kept in StringaExportDataGrid3 so the Excel export re-runs the SQL behind the grid, and the load
' event also fills a grand total of credits minus collections.
Imports System.Data.SqlClient
Imports ADODB
Imports System.ComponentModel
Imports excel = Microsoft.Office.Interop.Excel

Friend Class FrmClientiCrediti_C
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Grand total shown in saldoTotale: all ImportoDebito in ClientiCrediti less all ImportoPagato
	''' in ClientiRateIncassi, computed once in the load event.
	''' </summary>
	Dim C_Saldo As Decimal
    ''' <summary>
    ''' Type filter read by Ridimensiona, set from DataCombo1 and put back to 0 by the Delete key on
    ''' that combo.
    ''' </summary>
    Dim C_TipoAnagrafica As Double
    Dim Command03 As New SqlClient.SqlCommand
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    ''' <summary>
    ''' PosDgv3 and PosStart3 hold the selected row and the first visible row captured on a grid
    ''' click, so Ridimensiona can restore them after rebinding.
    ''' </summary>
    Dim PosDgv3 As Integer
    Dim PosStart3 As Integer
    ''' <summary>
    ''' Text of the last query Ridimensiona ran; Command8 opens it again through ADODB so the
    ''' spreadsheet gets the rows of the grid's SQL.
    ''' </summary>
    Dim StringaExportDataGrid3 As String

    Private P, C_fornitore, Id_Pagamento, Id_Debito, C_Pagamento As Double
    Private PP As Double
    ''' <summary>
    ''' Receives the validity flag from Formatta_data in the until-date key handler.
    ''' </summary>
    Dim valida As Boolean
    ''' <summary>
    ''' Check10, Check11 and Check12 act as a group: ticking one clears the other two. This keeps at
    ''' most one of them checked, which matters because Ridimensiona appends its own HAVING clause
    ''' for Check10 and for Check11, and two HAVING clauses in one statement would not be valid SQL.
    ''' </summary>
    Private Sub Check10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check10.Click

        Select Case Check10.CheckState
            Case System.Windows.Forms.CheckState.Checked
                Check12.CheckState = System.Windows.Forms.CheckState.Unchecked
                Check11.CheckState = System.Windows.Forms.CheckState.Unchecked
        End Select
        ' The refresh runs on untick as well, so clearing the box drops its HAVING filter.
        Ridimensiona()
    End Sub
    Private Sub Check11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check11.Click

        Select Case Check11.CheckState
            Case System.Windows.Forms.CheckState.Checked
                Check12.CheckState = System.Windows.Forms.CheckState.Unchecked
                Check10.CheckState = System.Windows.Forms.CheckState.Unchecked
        End Select
        Ridimensiona()
    End Sub
    Private Sub Check12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check12.Click

        Select Case Check12.CheckState
            Case System.Windows.Forms.CheckState.Checked
                Check11.CheckState = System.Windows.Forms.CheckState.Unchecked
                Check10.CheckState = System.Windows.Forms.CheckState.Unchecked
        End Select
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' Copies the selected contact into Id_Fornitore, then loads Partitario and frmClientiCrediti
    ''' (with False and True as second argument); this form hides instead of closing. Nothing
    ''' happens while IsNt rejects Id_Cliente.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If IsNt(Id_Cliente) Then Exit Sub
        Id_Fornitore = Id_Cliente
        LoadForm("Partitario", False)
        LoadForm("frmClientiCrediti", True)
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Same handoff as Command1, loading ClientiScadenziarioVisualizza alone.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If IsNt(Id_Cliente) Then Exit Sub
        Id_Fornitore = Id_Cliente
        LoadForm("ClientiScadenziarioVisualizza", True)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Same handoff, with frmClientiCreditiRate loaded after Partitario.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        If IsNt(Id_Cliente) Then Exit Sub
        Id_Fornitore = Id_Cliente
        LoadForm("Partitario", False)
        LoadForm("frmClientiCreditiRate", True)
        Me.Hide()

    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the schedule of the selected contact from scratch: after confirmation, all rows
    ''' with that idfornitore are deleted from the six tables below, then F_TipoAnagraficaDebito
    ''' decides whether the debit or the credit schedule is regenerated, and the grid is refreshed.
    ''' </summary>
    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
        Dim T_Mess As String
        Dim Answer As Short
        If IsNt(Id_Cliente) Then Exit Sub
        T_Mess = S_Sicuro() & vbCrLf & S_Distrugge()
        Answer = MsgBox(T_Mess, CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, MsgBoxStyle))
        ' DefaultButton2 makes No the default, so pressing Enter on the prompt cancels.
        If Answer = MsgBoxResult.No Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' The deletes come first so the regeneration starts from an empty schedule for this
        ' contact.
        EseguiSqlComm("delete from fornitoripagamenti where idfornitore= " & Id_Cliente)
        EseguiSqlComm("delete from fornitoridebiti  where idfornitore= " & Id_Cliente)
        EseguiSqlComm("delete from Clienticrediti where idfornitore= " & Id_Cliente)
        EseguiSqlComm("delete from clientiincassi where idfornitore= " & Id_Cliente)
        EseguiSqlComm("delete from FornitoriRatePagamenti where idfornitore= " & Id_Cliente)
        EseguiSqlComm("delete from ClientiRateIncassi where  idfornitore= " & Id_Cliente)
        Dim f_fornitore, Err As Boolean
        f_fornitore = F_TipoAnagraficaDebito(Id_Cliente)
        If Err Then
            MsgBox("Scadenziario non gestito per questo tipo di anagrafica!!!!")
        Else
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' True selects the debit rebuild, False the credit rebuild.
            If f_fornitore Then
                CaricaDebitiScad(Id_Cliente)
            Else
                CaricaCreditiScad(Id_Cliente)
            End If
            Ridimensiona()
            ProgressBar1.Visible = False
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub


    ''' <summary>
    ''' Selects the whole date text on entry so typing replaces it.
    ''' </summary>
    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        Dim ctlName As System.Windows.Forms.TextBox = DataFine
        ctlName.Select(0, Len(ctlName.Text))
        ctlName = Nothing
    End Sub

    ''' <summary>
    ''' Enter (13) applies the until-date: the text goes through Formatta_data via Val_Data, and
    ''' only when valida comes back True is the result written back and Ridimensiona run; other keys
    ''' pass through unchanged.
    ''' </summary>
    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If IsNt(DataFine.Text) Then GoTo EventExitSub
            Val_Data = DataFine.Text

            Formatta_data(Val_Data, valida)
            If valida = False Then GoTo EventExitSub
            DataFine.Text = Val_Data
            Ridimensiona()
        End If
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub


    ''' <summary>
    ''' Remembers the current row and scroll position for the next Ridimensiona and makes the
    ''' clicked contact the active Id_Cliente, showing its NomeSocietà in DataCombo2. The grid is
    ''' not reloaded here, but the next refresh filters on that contact.
    ''' </summary>
    Private Sub DataGrid3_Click(sender As Object, e As EventArgs) Handles DataGrid3.Click
        If IsNt(DataGrid3.Rows.Count) Then Exit Sub

        ' Errors are ignored from here, for example a click when there is no CurrentRow.
        On Error Resume Next
        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex


        ' Reset first so a failed read below leaves row 0 rather than the previous index.
        PosDgv3 = 0
        PosDgv3 = DataGrid3.CurrentRow.Index
        Id_Cliente = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("idContatto").Value
        DataCombo2.Text = CaricaValore("Contatti", "Nomesocietà", "idcontatto", Id_Cliente)

    End Sub

    ''' <summary>
    ''' Load order: translate captions, fill both filter combos, clear the contact selection,
    ''' compute the grand total, then build the grid.
    ''' </summary>
    Private Sub FrmClientiCrediti_C_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.TraduciFormFrmClientiCrediti_C()


        ' Contact list: contacts whose tipoanagrafica points to a conto with IdMastro 3; GROUP BY
        ' collapses duplicates of id and name.
        sql = "SELECT C.IdContatto, NomeSocietà "
        sql += vbCrLf & "From "
        sql += vbCrLf & "contatti C "
        sql += vbCrLf & " where   "
        sql += vbCrLf & " Exists ( SELECT  C2.IdContatto FROM    contatti C2 "
        sql += vbCrLf & "       INNER JOIN tipoanagrafica T ON C2.IdTipoAnagrafica = T.IdTipoAnagrafica "
        sql += vbCrLf & "       INNER JOIN conti CO ON T.IDConto = CO.IdConto"
        sql += vbCrLf & "       WHERE (CO.IdMastro = 3)"
        sql += vbCrLf & "       AND (C2.IdContatto = C.IdContatto))"
        sql += vbCrLf & "Group By C.IdContatto, NomeSocietà "
        sql += vbCrLf & "ORDER BY NomeSocietà"

        CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")

        On Error Resume Next
        ' The type list is restricted to the nine IdTipoAnagrafica values below, sorted by name.
        sql = "SELECT TipoAnagrafica.IdTipoAnagrafica, TipoAnagrafica.TipoAnagrafe From TipoAnagrafica "
        sql += vbCrLf & " where   "
        sql += vbCrLf & " ("
        sql += vbCrLf & "   (IdTipoAnagrafica = 1) OR"
        sql += vbCrLf & "                       (IdTipoAnagrafica = 6) OR"
        sql += vbCrLf & "                       (IdTipoAnagrafica = 8) OR"
        sql += vbCrLf & "                       (IdTipoAnagrafica = 11) OR"
        sql += vbCrLf & "                       (IdTipoAnagrafica = 12) OR"
        sql += vbCrLf & "                       (IdTipoAnagrafica = 17) OR"
        sql += vbCrLf & "                       (IdTipoAnagrafica = 18) OR"
        sql += vbCrLf & "                       (IdTipoAnagrafica = 20) OR"
        sql += vbCrLf & "                       (IdTipoAnagrafica = 21))"
        sql += vbCrLf & " ORDER BY TipoAnagrafica.TipoAnagrafe"


        CaricaCB(DataCombo1, sql, "TipoAnagrafe", "idTipoAnagrafica")
        On Error Resume Next


        '*********************************************************SALDO


        On Error Resume Next
        ' Both shared ids start at 0 on every load, the same value the Delete-key handlers use to
        ' drop the contact filter, so a selection left by another form does not narrow the first
        ' listing.
        Id_Fornitore = 0.0#
        Id_Cliente = 0.0#

        ' The total starts from all credits; if the SUM comes back NULL the assignment fails under
        ' On Error Resume Next and C_Saldo keeps its earlier value.
        TblInput2 = "SELECT SUM(ImportoDebito) AS sommafatture FROM ClientiCrediti "
        rrcd0.Open(TblInput2, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error Resume Next
        If rrcd0.EOF = False Then
            rrcd0.MoveFirst()
            C_Saldo = rrcd0.Fields("sommafatture").Value
        Else
            C_Saldo = 0
        End If
        rrcd0.Close()

        ' Collections are subtracted: credits of 5000 and collections of 3200 give 1800, shown
        ' with two decimals. With no collections the NULL subtraction fails silently and the
        ' credit sum stays.
        TblInput2 = "SELECT sum( ImportoPagato) AS sommafatture FROM ClientiRateIncassi"
        rrcd0.Open(TblInput2, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd0.EOF = False Then
            rrcd0.MoveFirst()
            C_Saldo -= rrcd0.Fields("sommafatture").Value
        End If

        saldoTotale.Text = FormatNumber(C_Saldo, 2)
        rrcd0.Close()

        Ridimensiona()

    End Sub

    ''' <summary>
    ''' Builds the listing query from the current filters, loads it into SaldiFornitori through a
    ''' SqlCommand on cs, binds the grid and restores the saved selection. The column order is fixed
    ''' and the index-based formatting below depends on it: 0 idcontatto, 1 NomeSocietà, 2
    ''' SaldoContabile, 3 Saldo, 4 Scadenze, 5 Pagamenti, 6 IdTipoAnagrafica.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        '*********************************************************DEBIT
        sql = "SELECT  "
        sql += vbCrLf & " C.idcontatto, "
        sql += vbCrLf & " C.NomeSocietà, "
        ' SaldoContabile is deposits minus withdrawals in PartitaDoppia for the contact.
        sql += vbCrLf & " (SELECT     SUM(EURODEPOSITI-EUROPRELIEVI) AS Expr1"
        sql += vbCrLf & "               FROM   PartitaDoppia As PD"
        sql += vbCrLf & "               Where (idcontatto = C.idcontatto) "
        ' The same date guard is repeated in every subquery so each sum is cut at the same date,
        ' using the text MinoreStringaData returns for it.
        If IsNt(DataFine.Text) = False And IsDate(DataFine.Text) Then
            sql += vbCrLf & "               and datatransazione < " & MinoreStringaData(CDate(DataFine.Text))
        End If
        sql += vbCrLf & "               ) as SaldoContabile,"
        ' SUM over no matching instalments yields NULL, so the CASE keeps Saldo equal to Scadenze:
        ' 1000 scheduled and nothing paid gives Saldo 1000, while payments of 400 give 600.
        sql += vbCrLf & " CASE WHEN "
        sql += vbCrLf & " (SELECT     SUM(ImportoPagato) AS Expr1"
        sql += vbCrLf & "               FROM   ClientiRateIncassi AS P"
        sql += vbCrLf & "               Where (IdFornitore = C.idcontatto) "
        If IsNt(DataFine.Text) = False And IsDate(DataFine.Text) Then
            sql += vbCrLf & "               and P.datapagato < " & MinoreStringaData(CDate(DataFine.Text))
        End If
        sql += vbCrLf & " ) "
        sql += vbCrLf & " IS NULL THEN "
        sql += vbCrLf & "  SUM(D.ImportoPagamento)"
        sql += vbCrLf & " ELSE (SUM(D.ImportoPagamento)-"
        sql += vbCrLf & " (SELECT     SUM(ImportoPagato) AS Expr1"
        sql += vbCrLf & "               FROM   ClientiRateIncassi AS P"
        sql += vbCrLf & "               Where (IdFornitore = C.idcontatto) "
        If IsNt(DataFine.Text) = False And IsDate(DataFine.Text) Then
            sql += vbCrLf & "               and P.datapagato < " & MinoreStringaData(CDate(DataFine.Text))
        End If
        sql += vbCrLf & "  )) END as Saldo,"
        sql += vbCrLf & " SUM(D.ImportoPagamento) AS Scadenze,"

        ' Pagamenti repeats the same subquery and shows 0 instead of NULL when nothing was paid.
        sql += vbCrLf & " CASE WHEN "
        sql += vbCrLf & " (SELECT     SUM(ImportoPagato) AS Expr1"
        sql += vbCrLf & "               FROM   ClientiRateIncassi AS P"
        sql += vbCrLf & "               Where (IdFornitore = C.idcontatto) "
        If IsNt(DataFine.Text) = False And IsDate(DataFine.Text) Then
            sql += vbCrLf & "               and P.datapagato < " & MinoreStringaData(CDate(DataFine.Text))
        End If
        sql += vbCrLf & "   ) "
        sql += vbCrLf & " IS NULL THEN 0 "
        sql += vbCrLf & " ELSE (SELECT     SUM(ImportoPagato) AS Expr1"
        sql += vbCrLf & "               FROM   ClientiRateIncassi AS P"
        sql += vbCrLf & "               Where (IdFornitore = C.idcontatto) "

        If IsNt(DataFine.Text) = False And IsDate(DataFine.Text) Then
            sql += vbCrLf & "               and P.datapagato < " & MinoreStringaData(CDate(DataFine.Text))
        End If
        sql += vbCrLf & "      ) "
        sql += vbCrLf & "   END  as Pagamenti,"
        sql += vbCrLf & " C.IdTipoAnagrafica "
        sql += vbCrLf & " FROM contatti C "
        ' The LEFT JOIN brings in the scheduled collections; Scadenze is their sum per contact
        ' after GROUP BY.
        sql += vbCrLf & " LEFT join ClientiIncassi D"
        sql += vbCrLf & " ON C.IdContatto = D.IDFornitore"
        sql += vbCrLf & " where "
        ' Only contacts with at least one ClientiCrediti row are listed.
        sql += vbCrLf & "  ( EXISTS"
        sql += vbCrLf & "              (SELECT     idfornitore AS Expr1"
        sql += vbCrLf & "              FROM  ClientiCrediti  AS P"
        sql += vbCrLf & "              Where  (IdFornitore = C.idcontatto)"
        sql += vbCrLf & "              ))"
        ' Type and contact filters are added only when IsNt does not reject the stored value.
        If IsNt(C_TipoAnagrafica) = False Then sql += vbCrLf & " and  IdTipoAnagrafica=" & C_TipoAnagrafica
        If IsNt(Id_Cliente) = False Then sql += vbCrLf & " and C.idcontatto =" & Id_Cliente
        If IsNt(DataFine.Text) = False And IsDate(DataFine.Text) Then
            sql += vbCrLf & " and D.datapagamento < " & MinoreStringaData(CDate(DataFine.Text))
        End If
        sql += vbCrLf & " GROUP BY "
        sql += vbCrLf & " C.idcontatto, "
        sql += vbCrLf & " C.NomeSocietà"
        sql += vbCrLf & ", C.IdTipoAnagrafica "
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
        End If
        ' Check11 keeps contacts whose scheduled amount equals the paid amount, such as 1000
        ' scheduled and 1000 paid. With no payment the subquery is NULL, the difference is NULL,
        ' and the contact is not kept.
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & " having "
            sql += vbCrLf & " (SUM(D.ImportoPagamento)-"
            sql += vbCrLf & " (SELECT     SUM(ImportoPagato) AS Expr1"
            sql += vbCrLf & "               FROM   ClientiRateIncassi AS P"
            sql += vbCrLf & "               Where (IdFornitore = C.idcontatto) "
            If IsNt(DataFine.Text) = False And IsDate(DataFine.Text) Then
                sql += vbCrLf & "               and P.datapagato < " & MinoreStringaData(CDate(DataFine.Text))
            End If
            sql += vbCrLf & "               )) = 0"
        End If
        ' Check10 keeps contacts whose accounting balance differs from Saldo: SaldoContabile 650
        ' against Saldo 600 leaves 50 and is kept. There is no CASE here, so a contact with no
        ' payments gives NULL and is not kept.
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & " having "
            sql += vbCrLf & " (SELECT     SUM(EURODEPOSITI-EUROPRELIEVI) AS Expr1"
            sql += vbCrLf & "               FROM   PartitaDoppia As PD"
            sql += vbCrLf & "               Where (idcontatto = C.idcontatto) "
            If IsNt(DataFine.Text) = False And IsDate(DataFine.Text) Then
                sql += vbCrLf & "               and PD.datatransazione < " & MinoreStringaData(CDate(DataFine.Text))
            End If
            sql += vbCrLf & "               ) -"
            sql += vbCrLf & " (SUM(D.ImportoPagamento)-"
            sql += vbCrLf & " (SELECT     SUM(ImportoPagato) AS Expr1"
            sql += vbCrLf & "               FROM   ClientiRateIncassi AS P"
            sql += vbCrLf & "               Where (IdFornitore = C.idcontatto) "
            If IsNt(DataFine.Text) = False And IsDate(DataFine.Text) Then
                sql += vbCrLf & "               and P.datapagato < " & MinoreStringaData(CDate(DataFine.Text))
            End If
            sql += vbCrLf & "               )) <>0"

        End If

        sql += vbCrLf & " ORDER BY "
        sql += vbCrLf & " C.NomeSocietà"
        sql += vbCrLf & ", C.IdTipoAnagrafica "

        ' Apri_Cs prepares cs before CreateCommand; Cs_close later receives both cs and Command03.
        Apri_Cs()
        ' A new DataTable on each refresh, so columns from a previous result cannot mix with the
        ' new one.
        SaldiFornitori = New System.Data.DataTable
        Command03 = cs.CreateCommand
        Command03.CommandText = sql
        ' Stored before execution so Command8 exports the exact text just run.
        StringaExportDataGrid3 = Command03.CommandText
        SaldiFornitori.Clear()
        SaldiFornitori.Load(Command03.ExecuteReader())
        Command03.Dispose()

        DataGrid3.InitializeLifetimeService()

        ' Binding through a BindingSource and wrapping each header cell in
        ' DataGridViewAutoFilterColumnHeaderCell gives the headers their filter drop-downs.
        Dim src As New BindingSource(SaldiFornitori, Nothing)
        ' The grid stays writable while binding and header setup run, and is made read-only
        ' afterwards.
        DataGrid3.ReadOnly = False

        DataGrid3.DataSource = src
        If Not (DataGrid3.DataSource Is Nothing) Then
            For Each c As DataGridViewColumn In DataGrid3.Columns
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid3.RowTemplate.Height = 19


        Cs_close(cs, Command03)

        DataGrid3.ReadOnly = True
        ' Errors from here on are ignored, for example a column index the result lacks.
        On Error Resume Next
        On Error Resume Next
        With DataGrid3
            ' Starts at 1; column 0 is hidden below.
            For i = 1 To .Columns.Count - 1
                .Columns(i).ReadOnly = True
            Next i

            .Columns(0).HeaderText = "idCreditore"
            .Columns(1).HeaderText = "Creditore"
            .Columns(2).HeaderText = "Saldo PN"

            ' Column 3 keeps its SQL alias Saldo as header.
            .Columns(4).HeaderText = "Scadenze"
            .Columns(5).HeaderText = "Pagamenti"
            .Columns(0).Visible = False

            .Columns(1).Width = 230
            .Columns(2).Width = 120
            .Columns(3).Width = 120
            .Columns(4).Width = 120
            .Columns(5).Width = 120
            .Columns(6).Visible = False

            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        End With

        ' Columns 2 to 5 are the four amounts and get thousands separators with two decimals.
        For i = 2 To 5
            DataGrid3.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next i

        On Error Resume Next


        ' Restores what DataGrid3_Click saved; when the new result has fewer rows than PosStart3
        ' or PosDgv3 the failing lines are skipped.
        DataGrid3.FirstDisplayedScrollingRowIndex = PosStart3
        DataGrid3.Rows(DataGrid3.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid3.Rows(0).Selected = False
        DataGrid3.Rows(PosDgv3).Selected = True


    End Sub

    ''' <summary>
    ''' Back_Form runs whenever the form closes, including through Command4.
    ''' </summary>
    Private Sub FrmClientiCrediti_C_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()
    End Sub

    Private Sub Nome_KeyPress(ByRef KeyAscii As Short)
        If KeyAscii = 13 Then
            Ridimensiona()
        End If

    End Sub

    ''' <summary>
    ''' F12 resets the row template and every existing row to the 19-pixel height Ridimensiona sets.
    ''' </summary>
    Private Sub DataGrid3_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid3.KeyUp

        On Error Resume Next

        If (DataGrid3 Is Nothing) = True Then Exit Sub
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid3.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid3.Rows
                r.Height = 19
            Next
        Else
        End If
    End Sub

    ''' <summary>
    ''' Exports the listing: the stored query is re-run through ADODB into ExpForm.xlsx with field
    ''' names in row 1 and data from A2, then the grid contents are pasted at A1 of xlSheet, rows
    ''' and columns are autofitted, column A is deleted and SalvaXls saves under the name below.
    ''' </summary>
    Private Sub Command8_Click(sender As Object, e As EventArgs) Handles Command8.Click
        If DataGrid3 Is Nothing = True Then Exit Sub
        ' Above 80000 rows the export stops and asks for filters.
        If DataGrid3.RowCount > 80000 Then
            MsgBox("Rows exceed max allowed by excel, please apply some filters")
            Exit Sub
        End If

        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
        Dim rsExcel As New ADODB.Recordset
        ' The re-run SQL carries the type, contact, date and checkbox filters; filtering chosen
        ' through the grid header cells is not part of it.
        sql = StringaExportDataGrid3
        rsExcel.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rsExcel.EOF = False Then
            With rsExcel
                For i = 0 To .Fields.Count - 1
                    MyXl.Application.Cells(1, i + 1).Value = .Fields.Item(i).Name
                Next i
            End With 'rsExcel

            N_RigheRset = rsExcel.RecordCount
            N_ColRset = rsExcel.Fields.Count
            MyXl.Application.Range("A2").CopyFromRecordset(rsExcel)
            MyXl.Cells.Select()
            MyXl.Cells.EntireColumn.AutoFit()
            MyXl.Cells.EntireRow.AutoFit()
        End If
        rsExcel.Close()
        ' SelectAll then GetClipboardContent moves the whole grid through the clipboard to A1 of
        ' xlSheet.
        DataGrid3.SelectAll()
        Clipboard.SetDataObject(DataGrid3.GetClipboardContent())
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()

        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()


        ' Column A is removed and the remaining columns shift left.
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=excel.XlDirection.xlToLeft)
        ' Salvataggio file:  *****************************************
        Dim nomefile As String
        nomefile = "RiepilogoScadenzeIncassi"
        '*************************************************************
        SalvaXls(nomefile)
    End Sub

    ''' <summary>
    ''' Detailed export: one row per instalment from EstrattoContoScadenzeClienti with company name
    ''' and city, written from A2 of the Scadenze sheet in Scadenziari.xlsx, grouped with Excel
    ''' subtotals per company and saved with today's date in the file name.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        sql = " SELECT "
        sql += vbCrLf & " contatti.NomeSocietà"
        sql += vbCrLf & " , contatti.Città"
        sql += vbCrLf & " , EstrattoContoScadenzeClienti.IdData"
        sql += vbCrLf & " , EstrattoContoScadenzeClienti.DataEmissione"
        ' NULL invoice numbers become empty strings.
        sql += vbCrLf & " , CASE WHEN EstrattoContoScadenzeClienti.numerofattura IS NULL THEN '' ELSE EstrattoContoScadenzeClienti.numerofattura END as NumeroFattura"
        sql += vbCrLf & " , EstrattoContoScadenzeClienti.Descrizione"
        sql += vbCrLf & " , EstrattoContoScadenzeClienti.NRrate"
        sql += vbCrLf & " , EstrattoContoScadenzeClienti.DataPagamento"
        sql += vbCrLf & " , EstrattoContoScadenzeClienti.ImportoPagamento"
        sql += vbCrLf & " , EstrattoContoScadenzeClienti.DataPagato "
        sql += vbCrLf & " , EstrattoContoScadenzeClienti.RataNr"
        sql += vbCrLf & " , EstrattoContoScadenzeClienti.ImportoPagato"
        ' The last column is the unpaid remainder of each instalment: 300 due and 120 paid give
        ' 180.
        sql += vbCrLf & " , EstrattoContoScadenzeClienti.ImportoPagamento-EstrattoContoScadenzeClienti.ImportoPagato"
        sql += vbCrLf & " FROM  EstrattoContoScadenzeClienti "
        sql += vbCrLf & " INNER JOIN contatti ON EstrattoContoScadenzeClienti.IdFornitore = contatti.IdContatto"
        ' With P_Estero False only contacts with IdStato 1 are included.
        If P_Estero = False Then
            sql += vbCrLf & " WHERE "
            sql += vbCrLf & "  (contatti.IdStato = 1) "
        End If
        ' The date condition here uses <=. InStr checks whether the state filter already opened a
        ' WHERE, so the condition joins with and instead of a second WHERE.
        If IsNt(DataFine.Text) = False Then
            If InStr(1, sql, "WHERE") <> 0 Then
                sql += vbCrLf & " and "
            Else
                sql += vbCrLf & " WHERE "
            End If
            sql += vbCrLf & "  (EstrattoContoScadenzeClienti.DataPagamento <= " & StringaData(DataFine.Text) & ")"
        End If
        sql += vbCrLf & " ORDER BY "
        sql += vbCrLf & " contatti.NomeSocietà "
        sql += vbCrLf & " , EstrattoContoScadenzeClienti.DataEmissione"
        sql += vbCrLf & " , EstrattoContoScadenzeClienti.DataPagamento"
        GetExcel(NomeFolderTemp & "\Scadenziari.xlsx")
        FocusSheet("Scadenze")

        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        MyXl.Application.Visible = True
        MyXl.Application.Cells.Select()
        xlSheet.Range("A2").Activate()
        ExportRsetInXls("A2", sql)
        ' The subtotal range spans A to M, the 13 query fields, from row 1 to three rows past the
        ' last data row: 10 data rows sit in rows 2 to 11 and give A1:M14.
        Stringa = "A1:M" & N_RigheRset + 4
        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select
        '**************************************************************
        If IsNt(N_RigheRset) Then GoTo salva
            MyXl.Application.Range(Stringa).Select()
            ' Sums go on columns 9, 12 and 13 (ImportoPagamento, ImportoPagato and the remainder),
            ' grouped on column 1, the company name.
            Dim SubtColum() As Integer
            ReDim SubtColum(2)
            SubtColum(0) = 9
            SubtColum(1) = 12
            SubtColum(2) = 13
            '***** Parte scritta con il Macro registratore "subtotal"
        On Error GoTo eroreexport
            ' The error handler is armed only for this call; on failure it shows the message and
            ' passes the SQL to SalvaInTxtComando.
            MyXl.Application.Selection.Subtotal(GroupBy:=1, [Function]:=excel.XlConsolidationFunction.xlSum, TotalList:=SubtColum, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)

salva:
        xlBook.Application.Visible = False
        ' Today's date as text with slashes replaced by underscores, since Windows file names
        ' cannot contain slashes.
        Stringa = Today
        Stringa = Replace(Stringa, "/", "_")

        Dim nomefile As String
        nomefile = "Scadenziario_" & Stringa
        '*************************************************************
        SalvaXls(nomefile)
        '*********************
        Exit Sub
' Reached only through the On Error GoTo above; the normal path leaves at the Exit Sub before it.
eroreexport:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)

    End Sub


    ''' <summary>
    ''' Delete (key code 46) without Shift clears the contact filter and reloads the grid.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(sender As Object, e As KeyEventArgs) Handles DataCombo2.KeyUp
        If e.KeyCode = 46 And e.Shift = 0 Then
            Id_Cliente = 0
            On Error Resume Next
            Ridimensiona()
        End If
    End Sub

    ''' <summary>
    ''' Choosing a type stores its id in C_TipoAnagrafica, refreshes the grid under a busy cursor
    ''' and moves focus to the contact combo.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing = True Then Exit Sub
        Cursor = System.Windows.Forms.Cursors.AppStarting
        C_TipoAnagrafica = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        Ridimensiona()
        DataCombo2.Focus()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Delete without Shift sets the type filter back to 0 and reloads the grid.
    ''' </summary>
    Private Sub DataCombo1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp
        If eventArgs.KeyCode = 46 And eventArgs.Shift = 0 Then
            C_TipoAnagrafica = 0
            On Error Resume Next
            Ridimensiona()
        End If
    End Sub

    ''' <summary>
    ''' Choosing a contact makes it the Id_Cliente filter and reloads the grid for that contact.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing = True Then Exit Sub
        Id_Cliente = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        Ridimensiona()
    End Sub


    ''' <summary>
    ''' On entry the combo text is reloaded from contatti for the current Id_Cliente and selected
    ''' whole.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        On Error Resume Next
        DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Cliente)
        With DataCombo2
            .Select(0, Len(DataCombo2.Text))
        End With
    End Sub
    ''' <summary>
    ''' Typing a period (character code 46) resets Id_Cliente to 0 and reloads the text for that id;
    ''' the grid is not refreshed here.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = 46 Then
            Id_Cliente = 0
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Cliente)
        End If
    End Sub


    '''''''''''''''''''''Traduzioni Msgbox  e altro
    Private Sub TraduciFormFrmClientiCrediti_C()
        ' Captions follow Id_LinguaClient: EN, ES, PO and FR have their own texts, and any other
        ' value falls back to Italian.
        On Error Resume Next
        Select Case Id_LinguaClient

            Case "EN"
                Button1.Text = "Detailles"
                Command1.Text = "Edit"
                Command3.Text = "Payments"
                Command9.Text = "Rebuild Single Statement"

                Label1.Text = "Company Name"

                Label16.Text = "Until date"

                Label2.Text = "Contract Kind"
                Label21.Text = "Timetable Deb/Credits"

                Label3.Text = "Pending Deb/Credits"
                Label4.Text = "Closed Deb/Credits"
                Label5.Text = "Wrong Dead-dates"

                Label9.Text = "Balance deadlines"


            Case "ES"

                Button1.Text = "Detalles"
                Command1.Text = "Enmendar"
                Command3.Text = "Pagos"
                Command9.Text = "Reconstruir 1 F."

                Label1.Text = "Nombre de la empresa"

                Label16.Text = "Hasta la fecha"

                Label2.Text = "Tipo contrato"
                Label21.Text = "Programación"

                Label3.Text = "Pendiente Deb/Créditos"
                Label4.Text = "Cerrado Debi/Créditos"
                Label5.Text = "Cal. erróneos"

                Label9.Text = "Plazos de Balance"

            Case "PO"


                Button1.Text = "Detalhes"
                Command1.Text = "Correção"
                Command3.Text = "Pagamentos"
                Command9.Text = "Reconstruir um F."


                Label1.Text = "Nome da empresa"

                Label16.Text = "Até à data"

                Label2.Text = "Tipo contrato"
                Label21.Text = "Calendario"

                Label3.Text = "Pendente Deb/Créditos"
                Label4.Text = "Fechado Deb/Créditos"
                Label5.Text = "Cal. errados"

                Label9.Text = "Balanza Programação"


            Case "FR"


                Button1.Text = "Détails"
                Command1.Text = "Correction"
                Command3.Text = "Paiements"
                Command9.Text = "Reconstruire 1 F."

                Label1.Text = "Nom de l'entreprise"

                Label16.Text = "Jusqu'à la date"

                Label2.Text = "Type de contrat"
                Label21.Text = "Calendrier"
                Label3.Text = "Attendant Deb/Credìts"
                Label4.Text = "Clos Deb/Crédits"
                Label5.Text = "Cal.erronées"

                Label9.Text = "Solde d'équilibre"
            Case Else
                Button1.Text = "Dettagli"
                Command1.Text = "Correzione"
                Command3.Text = "Pagamenti"
                Command9.Text = "Ricostruisci 1 F."


                Label1.Text = "Nome azienda"


                Label16.Text = "Sino alla data"
                Label2.Text = "Tipo contratto"
                Label21.Text = "Scadenziari"
                Label3.Text = "Scad.Aperti"
                Label4.Text = "Scad.Chiusi"
                Label5.Text = "Scad.Errati"
                Label9.Text = "Saldo Scadenze"

        End Select


    End Sub

End Class
