' Lets a user assign an account to a row of BusteTabellaContiUtili. Double-clicking a staff grid
' row stores that row's id in id_tabella, preloads C_Conto and enables the DCBitems4 selector.
' Pressing Enter or Tab in the selector then writes C_Conto and its linked account to that row and
' disables the selector again. Delete without Shift clears C_Conto or C_tipoanagrafica.
Imports ADODB

Partial Public Class Avvio_Sitgen
    Inherits System.Windows.Forms.Form

    Private Sub DCBitems4__KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBitems4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        ' Key codes 13 and 9 are Enter and Tab.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNt(C_Conto) = False Then
                ' id_tabella is only set by the grid double-click, so a save needs that step
                ' first.
                If IsNt(Me.id_tabella) = True Then Exit Sub

                If IsNt(C_Conto) = True Then
                    Exit Sub
                End If

                ' If the row is missing or cannot be saved, the error is shown, the recordset is
                ' closed and the selector is left as it is.
                On Error GoTo errori
                ' Cursor type 2 and lock type 3 give a dynamic, optimistically locked recordset,
                ' so the row can be edited and updated.
                rrcd1.Open("Select * from BusteTabellaContiUtili  where id = " & (Me.id_tabella), cn, 2, 3)
                rrcd1.MoveFirst()

                rrcd1.Fields("idconto").Value = C_Conto
                ' The linked account is derived from the value just written to idconto.
                rrcd1.Fields("idconto1").Value = Conto_Collegato((rrcd1.Fields("idconto").Value))

                rrcd1.Update()
                Close_rrcd()
                ' Resetting and disabling the selector means the next change needs another
                ' double-click.
                DCBitems4.Text = "Seleziona"
                DCBitems4.Enabled = False
                Enabled = True
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End If
        End If

        Exit Sub
errori:
        MsgBox(Err.Description)
        ' Resume clears the error state before jumping to the cleanup, which discards the pending
        ' field edits.
        Resume chiudi
chiudi:
        On Error Resume Next
        rrcd1.CancelUpdate()
        Close_rrcd()
    End Sub

    Private Sub DataGridPersonale_dblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGridPersonale.DoubleClick

        If AB_Personale = False Then
            MsgBox("Utente non abilitato!" & vbNewLine & "Contattare l'amministratore di sistema")
            Exit Sub

        End If

        If IsNt(DataGridPersonale.Rows(DataGridPersonale.CurrentRow.Index).Cells(0).Value) = True Then Exit Sub


        Me.Absolute_Position = DataGridPersonale.CurrentRow.Index
        DCBitems4.Text = "Seleziona"
        Me.DCBitems4.Enabled = True
        Me.id_tabella = DataGridPersonale.Rows(DataGridPersonale.CurrentRow.Index).Cells(0).Value
        ' Appending "" lets an empty cell compare as an empty string; only then are the shown text
        ' and the account id in cell 4 copied.
        If DataGridPersonale.Rows(DataGridPersonale.CurrentRow.Index).Cells(2).Value & "" > "" Then
            DCBitems4.Text = DataGridPersonale.Rows(DataGridPersonale.CurrentRow.Index).Cells(2).Value
            C_Conto = DataGridPersonale.Rows(DataGridPersonale.CurrentRow.Index).Cells(4).Value

        End If
        DCBitems4.Focus()

    End Sub

    Private Sub DCBitems4_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCBitems4.KeyUp
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.Shift


        ' e.Shift is a Boolean, which converts to 0 when Shift is not held.
        If KeyCode = System.Windows.Forms.Keys.Delete And Shift = 0 Then
            'cancella

            C_Conto = 0
            DCBitems4.Text = ""

        End If
    End Sub

    Private Sub DCBitem2_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCBitem2.KeyUp
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.Shift


        If KeyCode = System.Windows.Forms.Keys.Delete And Shift = 0 Then
            'cancella

            C_tipoanagrafica = 0
            DCBitem2.Text = ""

        End If
    End Sub

End Class
