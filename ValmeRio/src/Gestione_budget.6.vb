' Shows the budget figures of the account row selected in DataGrid1 in the edit boxes, and tidies
' the first budget box when the user confirms it with a key. Visualizza reads most values straight
' from the current grid row's cells. It goes to the database through connection cn and recordset
' rrcd0 only for the contiforfait share, and calls CaricaValore for the currency description.
' Which column fills BudgetApproved depends on the number in revisione. Whether the twelve Budget_
' boxes come from Expenses_ or Budget_ columns depends on F_ValutaReport for project C_Progetto.
' Both routines run under On Error Resume Next, so a failing statement is skipped and the rest
' still runs.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Friend Class Gestione_budget
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Every cell read here goes through DataGrid1.CurrentRow.Index, so the routine always shows
    ''' the row that has focus. A box is written only when IsNt returns False for its cell;
    ''' otherwise the box keeps the text it already had.
    ''' </summary>
    Private Sub Visualizza()


        'Carico i campi di memorizzazione budget

        On Error Resume Next

        If DataGrid1.Rows.Count = 0 OrElse DataGrid1.CurrentRow Is Nothing Then Exit Sub


        ' This default stays when contiforfait has no row for the account or that row's
        ' quotaForfait fails the IsNt test.
        QuotaForfait.Text = "0,00"

        ' The check above leaves before these lines when the grid has no current row, so the
        ' boxes never show the values of the previously shown account.
        C_Conto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("idconto").Value

        ' The query text is built by joining C_Conto to the SQL string and uses a keyset cursor
        ' with pessimistic locking. The same rrcd0 object is reopened on each call, so the Close
        ' below must run first, because ADO refuses to open a recordset that is already open.
        rrcd0.Open("select * from contiforfait where idconto = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' Only the first matching row is read.
        If rrcd0.EOF = False Then


            ' FormatNumber with 2 decimals follows the regional settings: 1500 becomes "1.500,00"
            ' under Italian settings and "1,500.00" under US settings.
            If IsNt(rrcd0.Fields("quotaForfait").Value) = False Then QuotaForfait.Text = FormatNumber(rrcd0.Fields("quotaForfait").Value, 2)

        End If


        rrcd0.Close()

        ' Id receives the grid row's own id, as distinct from the idconto used for the query
        ' above.
        Id.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("id").Value


        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("IdValuta").Value) = False Then

            ' CaricaValore is given table valute, column descrizione, key column id and the row's
            ' idValuta, and its result is shown in the valute box.
            valute.Text = CaricaValore("valute", "descrizione", "id", DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("idValuta").Value)

        End If

        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("nomeconto").Value) = False Then

            ' Trim removes leading and trailing spaces from the stored name before it is shown.
            Nomeconto.Text = Trim(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("nomeconto").Value)

        End If

        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("ContoReport").Value) = False Then

            Contoreport.Text = Trim(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("ContoReport").Value)

        End If

        ' The column chosen by the revision is the one tested for null here, since it is the
        ' column actually read.
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item(If(revisione.Text = 0, "BudgetApproved", "BudgetRevised" & revisione.Text)).Value) = False Then


            ' With Option Strict Off, revisione.Text is compared as a number, so the text "2"
            ' selects BudgetRevised2. A value outside 0 to 5 matches no branch and leaves
            ' BudgetApproved unchanged.
            If revisione.Text = 0 Then
                BudgetApproved.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("BudgetApproved").Value, 2)
            ElseIf revisione.Text = 1 Then
                BudgetApproved.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("BudgetRevised1").Value, 2)
            ElseIf revisione.Text = 2 Then
                BudgetApproved.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("BudgetRevised2").Value, 2)
            ElseIf revisione.Text = 3 Then
                BudgetApproved.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("BudgetRevised3").Value, 2)
            ElseIf revisione.Text = 4 Then
                BudgetApproved.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("BudgetRevised4").Value, 2)
            ElseIf revisione.Text = 5 Then
                BudgetApproved.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("BudgetRevised5").Value, 2)
            End If


        End If


        '**************memorizzo i dati nei riquadri, utilizzo le budget in centesimi se sono state inseriti valori a centesimi
        If F_ValutaReport(C_Progetto) <> 1001 Then

            ' This branch runs when F_ValutaReport for C_Progetto returns anything other than
            ' 1001. It sets BudgetApproved again without the null test, replacing the value set
            ' above.
            If revisione.Text = 0 Then
                ' In this branch revision 0 shows BudgetProposal instead of BudgetApproved. If a
                ' cell cannot be formatted, the error is skipped and the earlier text remains.
                BudgetApproved.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("BudgetProposal").Value, 2)
            ElseIf revisione.Text = 1 Then
                BudgetApproved.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("BudgetRevised1").Value, 2)
            ElseIf revisione.Text = 2 Then
                BudgetApproved.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("BudgetRevised2").Value, 2)
            ElseIf revisione.Text = 3 Then
                BudgetApproved.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("BudgetRevised3").Value, 2)
            ElseIf revisione.Text = 4 Then
                BudgetApproved.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("BudgetRevised4").Value, 2)
            ElseIf revisione.Text = 5 Then
                BudgetApproved.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("BudgetRevised5").Value, 2)
            End If


            ' Each box Budget_r_c takes the Expenses_r_c column with the same two suffixes, r
            ' being 1 or 2 and c being 1 to 6.
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_1_1").Value) = False Then Budget_1_1.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_1_1").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_2_1").Value) = False Then Budget_2_1.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_2_1").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_1_2").Value) = False Then Budget_1_2.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_1_2").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_2_2").Value) = False Then Budget_2_2.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_2_2").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_1_3").Value) = False Then Budget_1_3.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_1_3").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_2_3").Value) = False Then Budget_2_3.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_2_3").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_1_4").Value) = False Then Budget_1_4.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_1_4").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_2_4").Value) = False Then Budget_2_4.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_2_4").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_1_5").Value) = False Then Budget_1_5.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_1_5").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_2_5").Value) = False Then Budget_2_5.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_2_5").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_1_6").Value) = False Then Budget_1_6.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_1_6").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_2_6").Value) = False Then Budget_2_6.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Expenses_2_6").Value, 2)

        Else

            ' When F_ValutaReport returns 1001, the same twelve boxes take the Budget_r_c columns
            ' with matching suffixes instead.
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_1_1").Value) = False Then Budget_1_1.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_1_1").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_2_1").Value) = False Then Budget_2_1.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_2_1").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_1_2").Value) = False Then Budget_1_2.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_1_2").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_2_2").Value) = False Then Budget_2_2.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_2_2").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_1_3").Value) = False Then Budget_1_3.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_1_3").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_2_3").Value) = False Then Budget_2_3.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_2_3").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_1_4").Value) = False Then Budget_1_4.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_1_4").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_2_4").Value) = False Then Budget_2_4.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_2_4").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_1_5").Value) = False Then Budget_1_5.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_1_5").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_2_5").Value) = False Then Budget_2_5.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_2_5").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_1_6").Value) = False Then Budget_1_6.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_1_6").Value, 2)
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_2_6").Value) = False Then Budget_2_6.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("Budget_2_6").Value, 2)

        End If

        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("QuotaOng").Value) = False Then QuotaOng.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("QuotaOng").Value, 2) Else QuotaOng.Text = FormatNumber(F_QuotaOng(C_Progetto), 2)
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("QuotaTerzi").Value) = False Then QuotaTerzi.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("QuotaTerzi").Value, 2) Else QuotaTerzi.Text = FormatNumber(F_QuotaTerzi(C_Progetto), 2)
        ' QuotaAltri has no fallback, so a null cell leaves the box's previous text.
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("QuotaAltri").Value) = False Then QuotaAltri.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("QuotaAltri").Value, 2)


    End Sub



    ''' <summary>
    ''' This handler acts only on Enter and Tab; any other key reaches the text box unchanged.
    ''' </summary>
    Private Sub Budget_1_1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Budget_1_1.KeyPress
        ' Asc gives the character code, where 13 is Enter and 9 is Tab.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        On Error Resume Next


        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' Marking the key handled stops the text box from processing it further, so Enter does
            ' not get inserted into the box.
            eventArgs.Handled = True


            ' The typed text is passed through ImportoConVirgola and ControllaVirgola before being
            ' written back. FormatNumber then forces two decimals, so "12,5" becomes "12,50" under
            ' Italian settings.
            ImportoConVirgola = Budget_1_1.Text
            ControllaVirgola(ImportoConVirgola)
            Budget_1_1.Text = FormatNumber(ImportoConVirgola, 2)

            ' The cursor moves to Budget_2_1 when that box is editable, and otherwise jumps
            ' straight to QuotaTerzi.
            If Budget_2_1.ReadOnly = False Then
                Budget_2_1.Focus()
            Else
                QuotaTerzi.Focus()
            End If
        End If
    End Sub

End Class
