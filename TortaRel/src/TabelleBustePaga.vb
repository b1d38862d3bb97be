' Edits the account ids stored in the TipoAnagraficaCPartite row whose id equals the shared
' Id_Tipo, one id per column from IdIrpef to IdAltriFondiP. On load the nine combos are filled
' from conti. Visualizza then reads the existing row into the Id fields and shows each account's
' text. A committed combo choice overwrites its matching field, and Salvataggio writes every field
' back, adding the row when none exists. Salvataggio runs from FormClosing, so every way of
' closing the form saves; FormClosed then resets Id_Tipo and calls Back_Form.
Option Strict Off
Option Explicit On

Imports ADODB

Friend Class TabelleBustePaga
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Account ids (conti.idconto) for the TipoAnagraficaCPartite columns of the same name.
    ''' Visualizza and the combo handlers set them, and Salvataggio reads them. They start at 0.
    ''' Salvataggio fills the IdG columns through Conto_Collegato rather than from the IdG fields.
    ''' </summary>
    Dim IdIrpef As Double
    Dim IdIrpefReg As Double
    Dim IdIrpefCom As Double
    Dim IdInpsP As Double
    Dim IdInailP As Double
    Dim IdCInpsE As Double
    Dim IdCInailE As Double
    Dim IdGInpsE As Double
    Dim IdGInailE As Double
    Dim IdCAltriFondiE As Double
    Dim IdGAltriFondiE As Double
    Dim IdAltriFondiP As Double
    Dim pos As Integer
    Dim i As Integer
    ''' <summary>
    ''' Upserts the row keyed by Id_Tipo. It opens it with an editable keyset cursor, adds it when
    ''' the query returns nothing, copies the fields in, and reports only a failure of Update.
    ''' </summary>
    Private Sub Salvataggio()
        ' Nothing is written when IsNt returns true for Id_Tipo.
        If IsNt(Id_Tipo) Then Exit Sub
        With rrcd1
            sql = "select * from TipoAnagraficaCPartite where id =" & Id_Tipo
            ' Open runs before On Error Resume Next, so an error from Open is not swallowed by
            ' that handler.
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' From here on, a failing field assignment is skipped silently, and that column keeps
            ' its previous value in the pending edit.
            On Error Resume Next
            ' When no row exists, AddNew starts one, and the next line gives it the key Id_Tipo.
            If .EOF Then .AddNew()
            .Fields("id").Value = Id_Tipo
            .Fields("IdIrpef").Value = IdIrpef
            .Fields("IdIrpefReg").Value = IdIrpefReg
            .Fields("IdIrpefCom").Value = IdIrpefCom
            .Fields("IdInpsP").Value = IdInpsP
            .Fields("IdInailP").Value = IdInailP
            .Fields("IdCInpsE").Value = IdCInpsE
            .Fields("IdCInailE").Value = IdCInailE
            ' Each IdG column is derived from the IdC column just written, so these lines must
            ' follow the IdC assignments. For example, IdCInpsE = 57 stores Conto_Collegato(57) in
            ' IdGInpsE.
            .Fields("IdGInpsE").Value = Conto_Collegato(.Fields("IdCInpsE").Value)
            .Fields("IdGInailE").Value = Conto_Collegato(.Fields("IdCInailE").Value)
            .Fields("IdCAltriFondiE").Value = IdCAltriFondiE
            .Fields("IdGAltriFondiE").Value = Conto_Collegato(.Fields("IdCAltriFondiE").Value)
            .Fields("IdAltriFondiP").Value = IdAltriFondiP
            ' The three Irap columns are set to 0 on every save, overwriting whatever they held.
            .Fields("IdCIrapE").Value = 0
            .Fields("IdGIrapE").Value = 0
            .Fields("IdIrapP").Value = 0
            ' Clears errors left by the field assignments above, so the check after Update reacts
            ' only to Update itself.
            Err.Clear()
            .Update()
            If Err.Number <> 0 Then
                MsgBox(Err.Description, MsgBoxStyle.Critical)
                ' CancelUpdate drops the failed pending changes before the recordset is closed.
                .CancelUpdate()
            End If
            .Close()
        End With
    End Sub

    ''' <summary>
    ''' Each committed selection copies the chosen idconto into its field, converted implicitly
    ''' under Option Strict Off. It then shows the item text and moves focus along the chain
    ''' DcCombo0 to DcCombo8 to Command9. Text typed without committing a selection never changes
    ''' the field.
    ''' </summary>
    Private Sub DcCombo0_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo0.SelectionChangeCommitted
        If DcCombo0.SelectedValue Is Nothing Then Exit Sub
        IdIrpef = (DcCombo0.SelectedValue)
        DcCombo0.Text = DcCombo0.GetItemText(DcCombo0.SelectedItem)
        DcCombo1.Focus()
    End Sub
    Private Sub DcCombo1_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo1.SelectionChangeCommitted
        If DcCombo1.SelectedValue Is Nothing Then Exit Sub
        IdIrpefReg = (DcCombo1.SelectedValue)
        DcCombo1.Text = DcCombo1.GetItemText(DcCombo1.SelectedItem)
        DcCombo2.Focus()
    End Sub
    Private Sub DcCombo2_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo2.SelectionChangeCommitted
        If DcCombo2.SelectedValue Is Nothing Then Exit Sub
        IdIrpefCom = (DcCombo2.SelectedValue)
        DcCombo2.Text = DcCombo2.GetItemText(DcCombo2.SelectedItem)
        DcCombo3.Focus()
    End Sub
    Private Sub DcCombo3_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo3.SelectionChangeCommitted
        If DcCombo3.SelectedValue Is Nothing Then Exit Sub
        IdInpsP = (DcCombo3.SelectedValue)
        DcCombo3.Text = DcCombo3.GetItemText(DcCombo3.SelectedItem)
        DcCombo4.Focus()
    End Sub
    Private Sub DcCombo4_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo4.SelectionChangeCommitted
        If DcCombo4.SelectedValue Is Nothing Then Exit Sub
        IdInailP = (DcCombo4.SelectedValue)
        DcCombo4.Text = DcCombo4.GetItemText(DcCombo4.SelectedItem)
        DcCombo5.Focus()
    End Sub
    Private Sub DcCombo5_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo5.SelectionChangeCommitted
        If DcCombo5.SelectedValue Is Nothing Then Exit Sub
        IdCInpsE = (DcCombo5.SelectedValue)
        DcCombo5.Text = DcCombo5.GetItemText(DcCombo5.SelectedItem)
        DcCombo6.Focus()
    End Sub
    Private Sub DcCombo6_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo6.SelectionChangeCommitted
        If DcCombo6.SelectedValue Is Nothing Then Exit Sub
        IdCInailE = (DcCombo6.SelectedValue)
        DcCombo6.Text = DcCombo6.GetItemText(DcCombo6.SelectedItem)
        DcCombo7.Focus()
    End Sub
    Private Sub DcCombo7_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo7.SelectionChangeCommitted
        If DcCombo7.SelectedValue Is Nothing Then Exit Sub
        IdCAltriFondiE = (DcCombo7.SelectedValue)
        DcCombo7.Text = DcCombo7.GetItemText(DcCombo7.SelectedItem)
        DcCombo8.Focus()
    End Sub
    Private Sub DcCombo8_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo8.SelectionChangeCommitted
        If DcCombo8.SelectedValue Is Nothing Then Exit Sub
        IdAltriFondiP = (DcCombo8.SelectedValue)
        DcCombo8.Text = DcCombo8.GetItemText(DcCombo8.SelectedItem)
        ' The last combo in the chain hands focus to Command9, the save-and-close button.
        Command9.Focus()
    End Sub
    ''' <summary>
    ''' Selecting all of the text on entry lets typing replace the current account name instead of
    ''' appending to it.
    ''' </summary>
    Private Sub DcCombo0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo0.Enter
        With DcCombo0
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DcCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo1.Enter
        With DcCombo1
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DcCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo2.Enter
        With DcCombo2
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DcCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo3.Enter
        With DcCombo3
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DcCombo4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo4.Enter
        With DcCombo4
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DcCombo5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo5.Enter
        With DcCombo5
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DcCombo6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo6.Enter
        With DcCombo6
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DcCombo7_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo7.Enter
        With DcCombo7
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DcCombo8_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo8.Enter
        With DcCombo8
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter (13) and Tab (9) follow the same focus chain as a committed selection, but they leave
    ''' the field unchanged.
    ''' </summary>
    Private Sub DcCombo0_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcCombo0.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            DcCombo1.Focus()
        End If
    End Sub
    Private Sub DcCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcCombo1.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            DcCombo2.Focus()
        End If
    End Sub
    Private Sub DcCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcCombo2.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            DcCombo3.Focus()
        End If
    End Sub
    Private Sub DcCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcCombo3.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            DcCombo4.Focus()
        End If
    End Sub
    Private Sub DcCombo4_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcCombo4.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            DcCombo5.Focus()
        End If
    End Sub
    Private Sub DcCombo5_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcCombo5.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            DcCombo6.Focus()
        End If
    End Sub
    Private Sub DcCombo6_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcCombo6.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            DcCombo7.Focus()
        End If
    End Sub
    Private Sub DcCombo7_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcCombo7.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            DcCombo8.Focus()
        End If
    End Sub
    Private Sub DcCombo8_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcCombo8.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            Command9.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Closes without an explicit save, but FormClosing still calls Salvataggio, so the current
    ''' fields are written anyway.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Salvataggio runs here and again from FormClosing during Me.Close, so the same values are
    ''' written twice.
    ''' </summary>
    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
        Salvataggio()
        Me.Close()
    End Sub
    Private Sub TabelleBustePaga_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' A failing CaricaCB or query does not stop the remaining combos from loading or
        ' Visualizza from running.
        On Error Resume Next
        ' Combos 0 to 4 and 8 share this list of idmastro = 2 accounts, displayed and sorted as
        ' contoreport followed by Nomeconto.
        sql = "SELECT idconto, contoreport + ' ' + Nomeconto as nomeconto from conti"
        sql = sql & vbCrLf & " where idmastro = 2    "
        sql = sql & vbCrLf & " order by contoreport + ' ' + Nomeconto"
        CaricaCB(DcCombo0, sql, "Nomeconto", "idconto")
        CaricaCB(DcCombo1, sql, "Nomeconto", "idconto")
        CaricaCB(DcCombo2, sql, "Nomeconto", "idconto")
        CaricaCB(DcCombo3, sql, "Nomeconto", "idconto")
        CaricaCB(DcCombo4, sql, "Nomeconto", "idconto")
        CaricaCB(DcCombo8, sql, "Nomeconto", "idconto")
        ' Combos 5, 6 and 7 list idmastro = 4 accounts with this idprogetto, skip keys ending in
        ' ".0", and exclude accounts already used as a tipoanagrafica's own account.
        sql = "SELECT idconto, contoreport + ' ' + Nomeconto as nomeconto from conti"
        sql = sql & vbCrLf & " where idmastro = 4    "
        sql = sql & vbCrLf & " and idprogetto = 10000001 and not idchiave like '%.0'"
        sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica where tipoanagrafica.idconto = conti.idconto)"
        sql = sql & vbCrLf & " order by contoreport + ' ' + Nomeconto"
        CaricaCB(DcCombo5, sql, "Nomeconto", "idconto")
        CaricaCB(DcCombo6, sql, "Nomeconto", "idconto")
        CaricaCB(DcCombo7, sql, "Nomeconto", "idconto")
        ' Visualizza runs only after every combo is filled, so the texts it sets are shown over
        ' fully loaded lists.
        Visualizza()

    End Sub

    ''' <summary>
    ''' Loads the tipoanagrafica named by Id_Tipo together with its TipoAnagraficaCPartite row. It
    ''' fills the Id fields from that row and sets each combo's text by looking the id up through
    ''' CaricaValore. The left joins keep the tipoanagrafica row, and so its title, even when no
    ''' TipoAnagraficaCPartite row exists yet. The join to conti uses IdIrpef only, and its unnamed
    ''' column is not read.
    ''' </summary>
    Private Sub Visualizza()
        sql = " SELECT  "
        sql = sql & vbCrLf & " tipoanagrafica.IdTipoAnagrafica,"
        sql = sql & vbCrLf & " tipoanagrafica.TipoAnagrafe, "
        sql = sql & vbCrLf & " contoreport + ' ' + nomeconto, "
        sql = sql & vbCrLf & " TipoAnagraficaCPartite.IdIrpef,"
        sql = sql & vbCrLf & " TipoAnagraficaCPartite.IdIrpefReg, "
        sql = sql & vbCrLf & " TipoAnagraficaCPartite.IdIrpefCom,"
        sql = sql & vbCrLf & " TipoAnagraficaCPartite.IdInpsP, "
        sql = sql & vbCrLf & " TipoAnagraficaCPartite.IdInailP,"
        sql = sql & vbCrLf & " TipoAnagraficaCPartite.IdCInpsE,"
        sql = sql & vbCrLf & " TipoAnagraficaCPartite.IdCInailE,"
        sql = sql & vbCrLf & " TipoAnagraficaCPartite.IdCAltriFondiE,"
        sql = sql & vbCrLf & " TipoAnagraficaCPartite.IdGAltriFondiE ,"
        sql = sql & vbCrLf & " TipoAnagraficaCPartite.IdGInpsE,"
        sql = sql & vbCrLf & " TipoAnagraficaCPartite.IdGInailE,"
        sql = sql & vbCrLf & " TipoAnagraficaCPartite.IdAltriFondiP"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " tipoanagrafica left JOIN"
        sql = sql & vbCrLf & " TipoAnagraficaCPartite ON tipoanagrafica.IdTipoAnagrafica = TipoAnagraficaCPartite.id "
        sql = sql & vbCrLf & " left JOIN"
        sql = sql & vbCrLf & " conti ON TipoAnagraficaCPartite.IdIrpef = conti.IdConto"
        sql = sql & vbCrLf & " where tipoanagrafica.IdTipoAnagrafica =" & Id_Tipo
        ' With no TipoAnagraficaCPartite row, the columns come back Null. Assigning Null to a
        ' Double raises an error, which is skipped here, so that field keeps its current value (0
        ' on first load). CaricaValore is then called with that value.
        On Error Resume Next
        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' If no tipoanagrafica matches Id_Tipo, the title, fields and combos are left as they
            ' were.
            If Not .EOF Then
                Titolo.Text = .Fields("tipoanagrafe").Value
                IdIrpef = .Fields("IdIrpef").Value
                IdIrpefReg = .Fields("IdIrpefReg").Value
                IdIrpefCom = .Fields("IdIrpefCom").Value
                IdInpsP = .Fields("IdInpsP").Value
                IdInailP = .Fields("IdInailP").Value
                IdCInpsE = .Fields("IdCInpsE").Value
                IdCInailE = .Fields("IdCInailE").Value
                IdCAltriFondiE = .Fields("IdCAltriFondiE").Value
                IdAltriFondiP = .Fields("IdAltriFondiP").Value
                DcCombo0.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", IdIrpef)
                DcCombo1.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", IdIrpefReg)
                DcCombo2.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", IdIrpefCom)
                DcCombo3.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", IdInpsP)
                DcCombo4.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", IdInailP)
                DcCombo5.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", IdCInpsE)
                DcCombo6.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", IdCInailE)
                DcCombo7.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", IdCAltriFondiE)
                DcCombo8.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", IdAltriFondiP)
            End If
            .Close()
        End With

    End Sub

    Private Sub TabelleBustePaga_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancel is read and written back unchanged, so closing is never vetoed, even when
        ' Salvataggio shows an error.
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As CloseReason = eventArgs.CloseReason
        ' Every close path passes through here, including Command4 and the window's own close box.
        Salvataggio()
        eventArgs.Cancel = Cancel
    End Sub
    ''' <summary>
    ''' FormClosed fires after FormClosing, so Id_Tipo is reset only after Salvataggio has used it.
    ''' On Error Resume Next keeps a failure in Back_Form from surfacing.
    ''' </summary>
    Private Sub TabelleBustePaga_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Id_Tipo = 0
        Back_Form()
    End Sub
End Class
