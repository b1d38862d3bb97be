' Lists payslips together with their payments so that they can be checked and corrected, and hands
' off to other forms for correction or payment entry. Loading the form fills the contact combo and
' the grid. Ridimensiona_riepilogo rebuilds the grid query whenever the contact, the not-paid
' check box or the Enter key changes the filter. A double-click on a row opens that payslip for
' correction. Command60 fills a per-workstation temporary table with payslips that still have a
' balance, then opens the payment registration form. Both hand-offs hide this form rather than
' close it.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Data
Partial Friend Class CorrezioneBustePagaPagamenti_14
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Reused for each grid load: Ridimensiona_riepilogo creates it from the connection opened by
    ''' Apri_Cs and disposes it once the rows are read.
    ''' </summary>
    Dim Command02 As New SqlClient.SqlCommand
    ''' <summary>
    ''' Index of the grid row that was double-clicked, recorded before the form hides.
    ''' </summary>
    Dim PosDgv2 As Integer
    ''' <summary>
    ''' First visible scrolled row of the grid at the time of the double-click.
    ''' </summary>
    Dim PosStart2 As Integer
    ''' <summary>
    ''' Holds the exact SQL text of the last grid load.
    ''' </summary>
    Dim StringaExportDataGrid2 As String

    ''' <summary>
    ''' Contact chosen in DataCombo1. It starts at 0 and is used as the optional contact filter in
    ''' Ridimensiona_riepilogo.
    ''' </summary>
    Dim C_Contatto As Integer
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Toggling the not-paid check box re-runs the grid query, which adds or drops the HAVING
    ''' filter.
    ''' </summary>
    Private Sub Check1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Check1.Click
        Ridimensiona_riepilogo()
    End Sub
    Private Sub Command60_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command60.Click
        ' Three gates apply in order: the user needs staff rights, then design rights, then at
        ' least one of insert or issue-payment rights. Each failure shows a message and stops
        ' before any table is touched.
        If AbilitazioneUtente.AB_Personale = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        If AbilitazioneUtente.AB_Progetta = False Then
            MsgBox("Utente non abilitato!")
            Exit Sub
        End If
        If AbilitazioneUtente.AB_Inserisci = False And AbilitazioneUtente.AB_EmettiPagamenti = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        ' The temporary table name carries NomePc, so each workstation empties and refills its own
        ' copy without disturbing others.
        EseguiSqlComm("delete from tmpStampaBuste" & NomePc)
        sql = "INSERT INTO "
        sql = sql & vbCrLf & " tmpStampaBuste" & NomePc
        sql = sql & vbCrLf & " ( "
        sql = sql & vbCrLf & " IDContatto, "
        sql = sql & vbCrLf & " Debito_Credito, "
        sql = sql & vbCrLf & " Debito_CreditoConguaglio, "
        sql = sql & vbCrLf & " DataBusta, "
        sql = sql & vbCrLf & " DataReport, "
        sql = sql & vbCrLf & " DataPagamento, "
        sql = sql & vbCrLf & " IdValuta, "
        sql = sql & vbCrLf & " NumeroTransazione, "
        sql = sql & vbCrLf & " SaldoBusta, "
        sql = sql & vbCrLf & " BusteTesta_IdBusta, "
        sql = sql & vbCrLf & " IdBusta, "
        sql = sql & vbCrLf & " ImportoLordo, "
        sql = sql & vbCrLf & " IdProgetto "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " BusteTesta.IDContatto, "
        sql = sql & vbCrLf & " BusteTesta.Debito_Credito, "
        sql = sql & vbCrLf & " Debito_CreditoConguaglio,"
        sql = sql & vbCrLf & " BusteTesta.DataBusta, "
        sql = sql & vbCrLf & " BusteTesta.DataReport, "
        sql = sql & vbCrLf & " BusteTesta.DataPagamento, "
        sql = sql & vbCrLf & " BusteTesta.IdValuta, "
        sql = sql & vbCrLf & " BusteTesta.NumeroTransazione, "
        ' The outstanding balance is the net pay minus the advances already paid. For example, net
        ' 1,000.00 with advances 400.00 gives 600.00.
        sql = sql & vbCrLf & " (BusteTesta.nettoinbusta-BusteTesta.AccontiPagamenti) AS SaldoBusta,"
        sql = sql & vbCrLf & " BusteTesta.IdBusta AS BusteTesta_IdBusta, "
        sql = sql & vbCrLf & " importolordobustedettaglio.IdBusta, "
        sql = sql & vbCrLf & " importolordobustedettaglio.ImportoLordo, "
        sql = sql & vbCrLf & " BusteTesta.IdProgetto"
        sql = sql & vbCrLf & " FROM BusteTesta "
        ' A left join keeps payslips that have no gross-amount detail; for those, the detail
        ' IdBusta and ImportoLordo come through as Null.
        sql = sql & vbCrLf & " left JOIN importolordobustedettaglio "
        sql = sql & vbCrLf & " ON  BusteTesta.IdBusta = importolordobustedettaglio.IdBusta"
        ' Only payslips whose contact has idtipoanagrafica 7 are copied.
        sql = sql & vbCrLf & " where exists (select idcontatto from contatti  C where C.idcontatto = bustetesta.idcontatto and c.idtipoanagrafica = 7)"
        ' Grouping on every selected column collapses identical joined rows into one.
        sql = sql & vbCrLf & " GROUP BY  "
        sql = sql & vbCrLf & " BusteTesta.IDContatto, "
        sql = sql & vbCrLf & " BusteTesta.Debito_Credito, "
        sql = sql & vbCrLf & " Debito_CreditoConguaglio,"
        sql = sql & vbCrLf & " BusteTesta.DataBusta, "
        sql = sql & vbCrLf & " BusteTesta.DataPagamento, "
        sql = sql & vbCrLf & " BusteTesta.DataReport, "
        sql = sql & vbCrLf & " BusteTesta.IdValuta, "
        sql = sql & vbCrLf & " BusteTesta.NumeroTransazione, "
        sql = sql & vbCrLf & " (BusteTesta.nettoinbusta-BusteTesta.AccontiPagamenti) ,"
        sql = sql & vbCrLf & " BusteTesta.IdBusta , "
        sql = sql & vbCrLf & " importolordobustedettaglio.IdBusta, "
        sql = sql & vbCrLf & " importolordobustedettaglio.ImportoLordo, "
        sql = sql & vbCrLf & " BusteTesta.IdProgetto"
        ' Only payslips with a positive balance are kept. Net 1,000.00 with advances 1,000.00
        ' gives 0 and is left out.
        sql = sql & vbCrLf & " having "
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & " BusteTesta.nettoinbusta-"
        sql = sql & vbCrLf & " BusteTesta.Accontipagamenti)"
        sql = sql & vbCrLf & " >0  "
        EseguiSqlComm(sql)


        ' Opened keyset with pessimistic locking so that rows can be edited in place.
        sql = "select * from tmpStampaBuste" & NomePc & " where Debito_Credito = 'Credito'"
        Dim cn_rc As New ADODB.Recordset
        cn_rc.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If cn_rc.EOF Then
            ' With no credit rows, the loop is skipped, but the recordset is still closed and the
            ' payment form still opens.
            GoTo Prosegui
        End If
        cn_rc.MoveFirst()

        Do While Not cn_rc.EOF
            ' Credit rows get their gross amount negated, so 250.00 is stored as -250.00 in the
            ' temporary table.
            cn_rc("ImportoLordo").Value = cn_rc("ImportoLordo").Value * -1
            ' Each changed row is passed to Cn_rcd1Update before moving on.
            Call Cn_rcd1Update(cn_rc)
            cn_rc.MoveNext()
        Loop
Prosegui:
        cn_rc.Close()
        ' The registration form is opened only after the temporary table is fully built and the
        ' sign changes are written.
        Call TreatForms.LoadForm("BusteRegistrazionePagamenti", True)
        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Command7_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command7.Click
        Me.Close()
    End Sub
    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
        ' An empty or DBNull selection leaves C_Contatto and the grid as they were.
        If DataCombo1.SelectedValue Is System.DBNull.Value Then Exit Sub
        If DataCombo1.SelectedValue Is Nothing Then Exit Sub
        ' If SelectedValue does not convert to Integer, the assignment is skipped and the previous
        ' contact stays in use.
        On Error Resume Next
        C_Contatto = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)

        Ridimensiona_riepilogo()
    End Sub
    Private Sub DataCombo1_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataCombo1.Enter
        ' Selecting all the text on entry lets typing replace the current contact name.
        DataCombo1.SelectionStart = 0
        DataCombo1.SelectionLength = Len(DataCombo1.Text)

    End Sub
    Private Sub DataCombo1_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter (key code 13) re-runs the grid query with the current filter.
        If KeyAscii = 13 Then
            Call Ridimensiona_riepilogo()
        End If
    End Sub
    Private Sub DataGrid2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.DoubleClick
        ' From here on, On Error Resume Next lets a missing current row skip steps instead of
        ' raising.
        If IsNt(DataGrid2.Rows.Count) = False Then
            On Error Resume Next
            PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
            PosDgv2 = 0
            PosDgv2 = DataGrid2.CurrentRow.Index

            ' The id comes from the hidden IDbusta column of the clicked row.
            Id_Busta = DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells("IdBusta").Value

            ' Id_Busta is concatenated directly into the SQL text.
            sql = "select * from bustetesta where idbusta = " & Id_Busta
            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' The transaction number and local site are copied from the payslip header into
            ' N_transizione and Sede_Passaggio, alongside Id_Busta, before the correction form
            ' opens. If no header row exists, the recordset is closed and nothing opens.
            If rrcd0.EOF = False Then
                N_transizione = rrcd0("NumeroTransazione").Value
                Sede_Passaggio = rrcd0("idsedelocale").Value

            Else
                rrcd0.Close()
                Exit Sub
            End If
            Call Close_rrcd()

            Me.Cursor = Cursors.AppStarting
            Errore = False

            Me.Cursor = Cursors.Default

            If Errore = True Then
            End If

            ' The correction form is loaded before this form hides.
            Call TreatForms.LoadForm("GestioneBustePagaLocoCorrezione", True)
            Me.Hide()
        End If
    End Sub
    Private Sub CorrezioneBustePagaPagamenti_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        Call TraduciFormCorrezioneBustePagaPagamenti()
        sql = "SELECT  A.IdContatto,"
        sql = sql & vbCrLf & " D.NomeSocietà"
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " bustetesta as A "
        sql = sql & vbCrLf & " inner join contatti as D "
        sql = sql & vbCrLf & " on A.IdContatto = D.IdContatto "
        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " A.IdContatto , D.NomeSocietà"
        ' Each contact that has at least one payslip appears once because of the GROUP BY. The
        ' combo shows nomesocietà and returns idcontatto, sorted by company name.
        Call CaricaCB(DataCombo1, sql & " ORDER BY D.NomeSocietà", "nomesocietà", "idcontatto")
        On Error Resume Next
        Call Ridimensiona_riepilogo()

    End Sub

    ''' <summary>
    ''' Builds the summary query from the current contact and check-box state, loads it into a
    ''' DataTable, binds it to DataGrid2 and formats the columns. It runs on load, on a combo
    ''' commit, on Enter and on a check-box click, and errors inside are ignored.
    ''' </summary>
    Sub Ridimensiona_riepilogo()
        On Error Resume Next
        sql = "SELECT "
        sql = sql & vbCrLf & " D.NomeSocietà,"
        sql = sql & vbCrLf & " B.DataBusta,"
        sql = sql & vbCrLf & " T.Datapagamento, "
        sql = sql & vbCrLf & " sum(B.NettoInBusta),"
        sql = sql & vbCrLf & " sum(B.IrpefNetta),"
        sql = sql & vbCrLf & " sum(T.ImportoPrelievi),"
        sql = sql & vbCrLf & " sum(T.EuroPrelievi),"
        sql = sql & vbCrLf & " T.Description,"
        sql = sql & vbCrLf & " C.NomeConto, "
        sql = sql & vbCrLf & " T.Ref_Nr,"
        sql = sql & vbCrLf & " T.IDConto,"
        sql = sql & vbCrLf & " B.IDbusta,"
        sql = sql & vbCrLf & " D.IDcontatto,"
        sql = sql & vbCrLf & " T.id "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " busteTesta AS B "
        sql = sql & vbCrLf & " left join contatti AS D"
        sql = sql & vbCrLf & " ON B.IDcontatto = D.IDcontatto"
        sql = sql & vbCrLf & " left join busteTestaPagamento AS T "
        sql = sql & vbCrLf & "  ON T.IDbusta = B.IDbusta"
        sql = sql & vbCrLf & " LEFT JOIN "
        sql = sql & vbCrLf & " Conti AS C ON T.IDConto = C.IdConto"
        sql = sql & vbCrLf & " Where "
        ' Payslips with local site 1 are excluded. A site of 2 or more, 0, or Null is shown.
        sql = sql & vbCrLf & " (B.idsedelocale>1 or B.idsedelocale is null or B.idsedelocale=0)"
        ' The contact condition is appended only when IsNt(C_Contatto) is False. C_Contatto is an
        ' Integer, so only digits reach the SQL.
        If IsNt(C_Contatto) = False Then
            sql = sql & vbCrLf & "  and d.idcontatto=" & C_Contatto
        End If
        sql = sql & vbCrLf & " group by"
        sql = sql & vbCrLf & " D.Nomesocietà,"
        sql = sql & vbCrLf & " B.DataBusta,"
        sql = sql & vbCrLf & " T.Datapagamento, "
        sql = sql & vbCrLf & " T.Description,"
        sql = sql & vbCrLf & " C.NomeConto, "
        sql = sql & vbCrLf & " T.Ref_Nr,"
        sql = sql & vbCrLf & " T.IDConto,"
        sql = sql & vbCrLf & " B.IDbusta,"
        sql = sql & vbCrLf & " D.IDcontatto,"
        ' Grouping includes B.IDbusta and T.id, so each group is one payslip-payment pair. A
        ' payslip with two payments therefore shows as two rows, each repeating the full net of
        ' the payslip.
        sql = sql & vbCrLf & " T.id "

        ' NOT binds tighter than OR, so a row shows when net and withdrawals differ or when there
        ' are no payments at all (sum is Null). The net is compared with the total of all payments
        ' on the payslip: a 1,000.00 payslip settled by two 500.00 payments is not shown.
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " having "
            sql = sql & vbCrLf & " not"
            sql = sql & vbCrLf & " sum(B.NettoInBusta)"
            sql = sql & vbCrLf & " = (select sum(P.ImportoPrelievi) from busteTestaPagamento AS P where P.IDbusta = B.IDbusta)  "
            sql = sql & vbCrLf & " or sum(T.ImportoPrelievi) is null"
        End If
        ' The ORDER BY repeats the aggregate expressions, so rows with the same company, date and
        ' payment date are ordered by their amounts.
        sql = sql & vbCrLf & " order by"
        sql = sql & vbCrLf & " D.NomeSocietà,"
        sql = sql & vbCrLf & " B.DataBusta,"
        sql = sql & vbCrLf & " T.Datapagamento, "
        sql = sql & vbCrLf & " sum(B.NettoInBusta),"
        sql = sql & vbCrLf & " sum(B.IrpefNetta),"
        sql = sql & vbCrLf & " sum(T.ImportoPrelievi),"
        sql = sql & vbCrLf & " sum(T.EuroPrelievi),"
        sql = sql & vbCrLf & " T.Description,"
        sql = sql & vbCrLf & " C.NomeConto "


        Call Apri_Cs()
        Dim dt As New System.Data.DataTable

        Command02 = cs.CreateCommand
        Command02.CommandText = sql
        ' Keeps the exact SQL the grid was loaded from.
        StringaExportDataGrid2 = Command02.CommandText
        dt.Clear()
        ' Load reads every row into the DataTable, so the command can be disposed and the
        ' connection closed afterwards.
        dt.Load(Command02.ExecuteReader)
        Command02.Dispose()

        Me.DataGrid2.InitializeLifetimeService()

        ' The grid is bound through a BindingSource rather than directly to the DataTable, which
        ' the auto-filter header cells rely on.
        Dim src As New BindingSource(dt, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = src

        Dim column As DataGridViewColumn
        If DataGrid2.DataSource IsNot Nothing = True Then
            For Each column In DataGrid2.Columns
                ' Each header is wrapped in an auto-filter header cell, which adds a filter
                ' drop-down to every column.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                ' The font size is given in pixels, so it does not scale with the points setting.
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid2.RowTemplate.Height = 19



        ' This closes the connection opened by Apri_Cs at the start of the load.
        Call Cs_close(cs, Command02)
        ' Editing is allowed only while binding and restyling the headers; afterwards the grid and
        ' every column are read-only.
        DataGrid2.ReadOnly = True

        'con grid.datasource + bindingsource
        'su tutto il datagrid è possibile inserire un filtro

        On Error Resume Next
        ' Column indexes follow the SELECT order: 0 company, 1 payslip date, 2 payment date, 3 to
        ' 6 the four sums, 7 description, 8 account name. Columns 9 to 13 are Ref_Nr, IDConto,
        ' IDbusta, IDcontatto and the payment id, and they are hidden.
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next
        With DataGrid2
            .Columns(0).Width = 180
            .Columns(1).Width = 100
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(3).Width = 120
            .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' The SQL gives the sum columns no aliases, so readable headers are set here.
            .Columns(3).HeaderText = "Em.Netto"
            .Columns(3).DefaultCellStyle.Format = "#,##0.00"
            .Columns(4).Width = 120
            .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(4).HeaderText = "Oneri"
            .Columns(4).DefaultCellStyle.Format = "#,##0.00"
            .Columns(5).Width = 120
            .Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(5).HeaderText = "Acc. Val"
            .Columns(5).DefaultCellStyle.Format = "#,##0.00"
            .Columns(6).Width = 120
            .Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(6).HeaderText = "Acc. €"
            .Columns(6).DefaultCellStyle.Format = "#,##0.00"
            .Columns(7).Width = 180
            .Columns(8).Width = 180
            .Columns(9).Visible = False
            .Columns(10).Visible = False
            .Columns(11).Visible = False
            .Columns(12).Visible = False
            .Columns(13).Visible = False
        End With

    End Sub

    ''' <summary>
    ''' Closing the form calls Back_Form.
    ''' </summary>
    Private Sub CorrezioneBustePagaPagamenti_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        Call Back_Form()
    End Sub
    Private Sub TraduciFormCorrezioneBustePagaPagamenti()
        On Error Resume Next

        ' Any language code other than EN, ES, PO or FR falls to the Case Else texts. Controls not
        ' named here keep their designer text.
        Select Case Id_LinguaClient
            Case "EN"
                Me.Command60.Text = "Enter Staff Payment"
                Me.Label1.Text = "Local Staff"
                Me.Label36.Text = "Local Staff and Payment"
                Me.Label7.Text = "Not Paid"
            Case "ES"
                Me.Command60.Text = "Reg. Pago Personal"
                Me.Label1.Text = "Personal Local"
                Me.Label36.Text = "Personal local y pago"
                Me.Label7.Text = "No pagado"
            Case "PO"
                Me.Command60.Text = "Reg. pago Pay Roll"
                Me.Label1.Text = "Staff local"
                Me.Label36.Text = "Staff local e pagamento"
                Me.Label7.Text = "Não pago"
            Case "FR"
                Me.Command60.Text = "Reg. paiement de salaire"
                Me.Label1.Text = "Personnel local"
                Me.Label36.Text = "Personnel local et paiement"
                Me.Label7.Text = "Impayé"
            Case Else
                Me.Command60.Text = "Reg. Pagamento  Buste"
                Me.Label1.Text = "Local Staff"
                Me.Label36.Text = "Local Staff e Pagamenti"
                Me.Label7.Text = "Non Pagati"
        End Select
    End Sub
End Class
