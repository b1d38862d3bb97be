' Option flags on this form are written straight to database rows as soon as they change. Each
' check box handler hands a table, a row filter, a column and a number to SalvaOpzione, which
' updates that row through the shared ADODB connection cn. The VAT section works in two steps: a
' commit in DCBitem5 sets C_TraIva and fills the rate, deduction and code boxes from
' IvaTrattamento, then Command1 writes those boxes to IvaAliquotaStandard. The account and
' registry-type combo boxes keep their pick in form fields and move focus to the buttons that save
' it.
Option Strict Off
Option Explicit On

Partial Public Class Avvio_Sitgen
    Inherits System.Windows.Forms.Form

    ' Each option is stored in the row that Load reads it from, the same way back: a check box
    ' is saved as CheckState * -1 (0 or -1). A row that does not exist is left as it is.
    Private Sub SalvaOpzione(ByVal Tabella As String, ByVal Dove As String, ByVal Campo As String, ByVal Valore As Integer)
        Dim rs As New ADODB.Recordset
        ' Any error, from a missing table or field to a lost connection, is skipped without a
        ' message. A failed save therefore leaves the stored option unchanged while the check box
        ' shows the new state.
        On Error Resume Next
        ' Dove is pasted into the SQL as it stands. The keyset cursor with pessimistic lock is
        ' what lets Update write the row.
        rs.Open("select * from " & Tabella & " where " & Dove, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            ' Only the first row matching Dove is written; any further matches keep their old
            ' value.
            rs.Fields(Campo).Value = Valore
            rs.Update()
        End If
        rs.Close()
    End Sub

    Private Sub Check1_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check1.CheckStateChanged
        ' Checked (1) stores -1 and Unchecked (0) stores 0; an indeterminate box (2) would store
        ' -2.
        SalvaOpzione("datiGenerali", "id = 8", "Contatore", Check1.CheckState * -1)
    End Sub

    Private Sub Check2_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check2.CheckStateChanged
        SalvaOpzione("datiGenerali", "id = 6", "Contatore", Check2.CheckState * -1)
    End Sub

    Private Sub Check3_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check3.CheckStateChanged
        SalvaOpzione("datiGenerali", "id = 7", "Contatore", Check3.CheckState * -1)
    End Sub

    Private Sub Check4_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check4.CheckStateChanged
        SalvaOpzione("datiGenerali", "id = 9", "Contatore", Check4.CheckState * -1)
    End Sub

    Private Sub Check5_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check5.CheckStateChanged
        SalvaOpzione("datiGenerali", "id = 10", "Contatore", Check5.CheckState * -1)
    End Sub

    Private Sub Check6_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check6.CheckStateChanged
        ' This row is found by its description rather than its id, so renaming that row in
        ' datiGenerali stops the save from finding it.
        SalvaOpzione("datiGenerali", "descrizione ='Sede Amministrativa'", "Contatore", Check6.CheckState * -1)
    End Sub

    Private Sub Check7_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check7.CheckStateChanged
        SalvaOpzione("TabellaUilityConti", "id = 5", "Lunghezza", Check7.CheckState * -1)
    End Sub

    Private Sub Check9_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check9.CheckStateChanged
        SalvaOpzione("TabellaUilityConti", "id = 7", "Lunghezza", Check9.CheckState * -1)
    End Sub

    ' Row 8 holds one choice of two: -1 for Check10, -2 for Check11, 0 for none.
    Private Sub Check10_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check10.CheckStateChanged, Check11.CheckStateChanged
        ' Clearing the other box fires this same handler again, and that inner call saves first;
        ' the outer call then saves the same final state. For example, ticking Check11 while
        ' Check10 is on clears Check10, and both saves write -2.
        If sender Is Check10 And Check10.Checked Then Check11.Checked = False
        If sender Is Check11 And Check11.Checked Then Check10.Checked = False
        SalvaOpzione("TabellaUilityConti", "id = 8", "Lunghezza", IIf(Check10.Checked, -1, IIf(Check11.Checked, -2, 0)))
    End Sub

    ' F_UsaBadge reads Lunghezza = 1 as on.
    Private Sub Check12_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check12.CheckStateChanged
        ' Unlike the other boxes, this one stores 1 for checked rather than -1.
        SalvaOpzione("TabellaUilityConti", "id = 9", "Lunghezza", IIf(Check12.Checked, 1, 0))
    End Sub

    Private Sub Check13_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check13.CheckStateChanged
        SalvaOpzione("datiGenerali", "id = 15", "Contatore", Check13.CheckState * -1)
    End Sub

    ' The standard VAT treatment with the rate, deduction and code the form shows for it, read
    ' back by Id_TraIvaStandard and Id_AliquotaStandard.
    Private Sub Command1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command1.Click
        ' Nothing is saved until a treatment has been committed in DCBitem5.
        If IsNt(C_TraIva) Then Exit Sub
        Dim rs As New ADODB.Recordset
        ' The whole table is opened and only its first row is overwritten; an empty table gets one
        ' new row.
        rs.Open("IvaAliquotaStandard", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF Then rs.AddNew()
        rs.Fields("IdTipo").Value = C_TraIva
        ' There is no error handler here, so text that CDbl cannot convert raises an exception at
        ' this point and nothing is written.
        rs.Fields("aliquota").Value = CDbl(Aliquota.Text)
        rs.Fields("detrazione").Value = CDbl(Detrazione.Text)
        rs.Fields("Sigla").Value = Sigla.Text
        rs.Update()
        rs.Close()
    End Sub

    Private Sub DCBitem5_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBitem5.SelectionChangeCommitted
        If DCBitem5.SelectedValue Is Nothing Then Exit Sub
        C_TraIva = DCBitem5.SelectedValue
        ' The three boxes are filled from the IvaTrattamento row whose idautonumber equals the
        ' chosen value; FormatNumber shows the numbers with the regional default of decimals.
        Aliquota.Text = FormatNumber(CaricaValore("IvaTrattamento", "Aliquota", "idautonumber", C_TraIva))
        Detrazione.Text = FormatNumber(CaricaValore("IvaTrattamento", "quotadetrazione", "idautonumber", C_TraIva))
        Sigla.Text = CaricaValore("IvaTrattamento", "Sigla", "idautonumber", C_TraIva)
    End Sub

    Private Sub DCB_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem1.Enter, DCBitem2.Enter, DCBItems3.Enter, DCBitems4.Enter
        ' sender is late bound, so this one handler serves all four combo boxes; selecting the
        ' whole text lets typing replace it.
        sender.Select(0, Len(sender.Text))
    End Sub

    ' The account chosen for the row double-clicked in DataGrid2, saved by Command8.
    Private Sub DCBItem1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem1.SelectionChangeCommitted
        If DCBItem1.SelectedValue Is Nothing Then Exit Sub
        C_tabellacontiutili = DCBItem1.SelectedValue
        Command8.Focus()
    End Sub

    Private Sub DCBItem1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem1.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            ' Enter or Tab moves on to Command8 only once an account has been chosen.
            If Not IsNt(C_tabellacontiutili) Then Command8.Focus()
        End If
    End Sub

    Private Sub DCBItem1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCBItem1.KeyUp
        ' Shift+Delete is ignored; plain Delete resets the choice to 0 and empties the box.
        If e.KeyCode = System.Windows.Forms.Keys.Delete And e.Shift = False Then
            C_tabellacontiutili = 0
            DCBItem1.Text = ""
        End If
    End Sub

    ' The account chosen for the row double-clicked in DataGrid4, saved by Command14.
    Private Sub DCBitem2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBitem2.SelectionChangeCommitted
        If DCBitem2.SelectedValue Is Nothing Then Exit Sub
        C_tipoanagrafica = DCBitem2.SelectedValue
        ' Command14 is enabled only once a type has been chosen, either here or by Enter/Tab in
        ' DCBitem2_KeyPress.
        Command14.Enabled = True
        Command14.Focus()
    End Sub

    Private Sub DCBitem2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBitem2.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(C_tipoanagrafica) Then
                Command14.Enabled = True
                Command14.Focus()
            End If
        End If
    End Sub

    Private Sub DCBItems3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItems3.KeyPress
        ' Enter or Tab reruns the commit handler, so a keyboard confirmation takes the same path
        ' as a pick from the list.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then DCBItems3_SelectionChangeCommitted(sender, e)
    End Sub
End Class
