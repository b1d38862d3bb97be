' Keeps a group of mutually exclusive error-filter check boxes (CheckErr1 to CheckErr11 plus
' CheckErrT) and a partners check box consistent on this form, then triggers a refresh. Each error
' box's GotFocus handler clears its siblings before WinForms raises Click. Each Click handler that
' sees its box newly checked locks the form, calls AzzeraCheckErr to normalise every box and reset
' the grids, then calls RidimensionaErr. CheckPartners_Click follows the same lock and refresh
' pattern, but clears every error box and calls ModUpdateDb.SostituisciPL before RidimensionaErr.
' AzzeraCheckErr and CheckPartners_Click each uncheck the other's boxes, so the two modes exclude
' each other.
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Friend Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Normalises the check boxes before RidimensionaErr runs. It resets the date field and grid
    ''' visibility, then picks one case from an ordered ElseIf chain. Setting CheckState in code
    ''' raises CheckStateChanged, not Click, so none of the assignments below re-enter the Click
    ''' handlers in this class.
    ''' </summary>
    Private Sub AzzeraCheckErr()
        ' DataInizio is put back to Id_DataEsercizio on every call, so a date typed by the user is
        ' lost whenever any error box is checked.
        DataInizio.Text = Id_DataEsercizio

        ' Only DataGrid1 is left visible. Each error-box refresh therefore starts from the same
        ' grid layout, whatever DataGrid2, DataGrid3, DataGridAICS or DataGridAC showed before.
        DataGrid1.Visible = True
        DataGrid2.Visible = False
        DataGrid3.Visible = False
        DataGridAICS.Visible = False
        DataGridAC.Visible = False
        ' Unchecking CheckPartners here matches CheckPartners_Click clearing every error box, so
        ' the partners mode and an error filter are never both checked after either path runs.
        CheckPartners.CheckState = System.Windows.Forms.CheckState.Unchecked

        ' Tests run in the order 1, 2, 3, 4, 5, 6, 8, 9, 10, 11, 7, T, and the first checked box
        ' wins. Only value 1 (Checked) counts, so an Indeterminate box (2) is treated as
        ' unchecked. Example: CheckErr2_GotFocus leaves CheckErrT alone, so with T checked,
        ' clicking CheckErr2 reaches this chain with both checked. The CheckErr2 branch runs and
        ' clears T. If two numbered boxes were checked together, such as 3 and 8, the CheckErr3
        ' branch clears 8.
        If CheckErr1.CheckState = 1 Then
            CheckErrT.CheckState = 0
            CheckErr2.CheckState = 0
            CheckErr3.CheckState = 0
            CheckErr4.CheckState = 0
            CheckErr5.CheckState = 0
            CheckErr6.CheckState = 0
            CheckErr7.CheckState = 0
            CheckErr8.CheckState = 0
            CheckErr9.CheckState = 0
            CheckErr11.CheckState = 0
            CheckErr10.CheckState = 0
        ElseIf CheckErr2.CheckState = 1 Then
            CheckErrT.CheckState = 0
            CheckErr1.CheckState = 0
            CheckErr3.CheckState = 0
            CheckErr4.CheckState = 0
            CheckErr5.CheckState = 0
            CheckErr6.CheckState = 0
            CheckErr7.CheckState = 0
            CheckErr8.CheckState = 0
            CheckErr9.CheckState = 0
            CheckErr10.CheckState = 0
            CheckErr11.CheckState = 0
        ElseIf CheckErr3.CheckState = 1 Then
            CheckErrT.CheckState = 0
            CheckErr1.CheckState = 0
            CheckErr2.CheckState = 0
            CheckErr4.CheckState = 0
            CheckErr5.CheckState = 0
            CheckErr6.CheckState = 0
            CheckErr7.CheckState = 0
            CheckErr8.CheckState = 0
            CheckErr9.CheckState = 0
            CheckErr10.CheckState = 0
            CheckErr11.CheckState = 0
        ElseIf CheckErr4.CheckState = 1 Then
            CheckErrT.CheckState = 0
            CheckErr1.CheckState = 0
            CheckErr3.CheckState = 0
            CheckErr2.CheckState = 0
            CheckErr5.CheckState = 0
            CheckErr6.CheckState = 0
            CheckErr7.CheckState = 0
            CheckErr8.CheckState = 0
            CheckErr9.CheckState = 0
            CheckErr10.CheckState = 0
            CheckErr11.CheckState = 0
        ElseIf CheckErr5.CheckState = 1 Then
            CheckErrT.CheckState = 0
            CheckErr1.CheckState = 0
            CheckErr3.CheckState = 0
            CheckErr4.CheckState = 0
            CheckErr2.CheckState = 0
            CheckErr6.CheckState = 0
            CheckErr7.CheckState = 0
            CheckErr8.CheckState = 0
            CheckErr9.CheckState = 0
            CheckErr10.CheckState = 0
            CheckErr11.CheckState = 0
        ElseIf CheckErr6.CheckState = 1 Then
            CheckErrT.CheckState = 0
            CheckErr1.CheckState = 0
            CheckErr3.CheckState = 0
            CheckErr4.CheckState = 0
            CheckErr5.CheckState = 0
            CheckErr2.CheckState = 0
            CheckErr7.CheckState = 0
            CheckErr8.CheckState = 0
            CheckErr9.CheckState = 0
            CheckErr10.CheckState = 0
            CheckErr11.CheckState = 0
        ElseIf CheckErr8.CheckState = 1 Then
            CheckErrT.CheckState = 0
            CheckErr1.CheckState = 0
            CheckErr3.CheckState = 0
            CheckErr4.CheckState = 0
            CheckErr5.CheckState = 0
            CheckErr6.CheckState = 0
            CheckErr7.CheckState = 0
            CheckErr2.CheckState = 0
            CheckErr9.CheckState = 0
            CheckErr10.CheckState = 0
            CheckErr11.CheckState = 0
        ElseIf CheckErr9.CheckState = 1 Then
            CheckErrT.CheckState = 0
            CheckErr1.CheckState = 0
            CheckErr3.CheckState = 0
            CheckErr4.CheckState = 0
            CheckErr5.CheckState = 0
            CheckErr6.CheckState = 0
            CheckErr7.CheckState = 0
            CheckErr8.CheckState = 0
            CheckErr2.CheckState = 0
            CheckErr10.CheckState = 0
            CheckErr11.CheckState = 0
        ElseIf CheckErr10.CheckState = 1 Then
            CheckErrT.CheckState = 0
            CheckErr1.CheckState = 0
            CheckErr3.CheckState = 0
            CheckErr4.CheckState = 0
            CheckErr5.CheckState = 0
            CheckErr6.CheckState = 0
            CheckErr7.CheckState = 0
            CheckErr8.CheckState = 0
            CheckErr9.CheckState = 0
            CheckErr2.CheckState = 0
            CheckErr11.CheckState = 0
        ElseIf CheckErr11.CheckState = 1 Then
            CheckErrT.CheckState = 0
            CheckErr1.CheckState = 0
            CheckErr3.CheckState = 0
            CheckErr4.CheckState = 0
            CheckErr5.CheckState = 0
            CheckErr6.CheckState = 0
            CheckErr7.CheckState = 0
            CheckErr8.CheckState = 0
            CheckErr9.CheckState = 0
            CheckErr10.CheckState = 0
            CheckErr2.CheckState = 0
        ElseIf CheckErr7.CheckState = 1 Then
            ' This branch does not make CheckErr7 exclusive. It checks 1, 2, 4, 5, 6 and 8 to 11,
            ' leaves CheckErr7 checked and clears only CheckErr3 and CheckErrT. Trace: clicking
            ' CheckErr7 clears the others through GotFocus and checks 7, so every earlier test
            ' fails and this branch runs. RidimensionaErr then sees ten boxes checked and
            ' CheckErr3 unchecked.
            CheckErrT.CheckState = 0
            CheckErr1.CheckState = 1
            CheckErr2.CheckState = 1
            CheckErr3.CheckState = 0
            CheckErr4.CheckState = 1
            CheckErr5.CheckState = 1
            CheckErr6.CheckState = 1
            CheckErr8.CheckState = 1
            CheckErr9.CheckState = 1
            CheckErr10.CheckState = 1
            CheckErr11.CheckState = 1
        ElseIf CheckErrT.CheckState = 1 Then
            ' Reached only when none of CheckErr1 to CheckErr11 is checked but CheckErrT is. The
            ' result is 1 to 6 and 8 to 11 checked, CheckErr7 unchecked and CheckErrT left
            ' checked. This is the only branch that keeps CheckErrT on.
            CheckErr1.CheckState = 1
            CheckErr2.CheckState = 1
            CheckErr3.CheckState = 1
            CheckErr4.CheckState = 1
            CheckErr5.CheckState = 1
            CheckErr6.CheckState = 1
            CheckErr7.CheckState = 0
            CheckErr8.CheckState = 1
            CheckErr9.CheckState = 1
            CheckErr10.CheckState = 1
            CheckErr11.CheckState = 1
        Else
            ' Reached when no box in the group is checked, including an Indeterminate one. Every
            ' box is forced to Unchecked, so RidimensionaErr sees an empty filter.
            CheckErrT.CheckState = 0
            CheckErr1.CheckState = 0
            CheckErr2.CheckState = 0
            CheckErr3.CheckState = 0
            CheckErr4.CheckState = 0
            CheckErr5.CheckState = 0
            CheckErr6.CheckState = 0
            CheckErr7.CheckState = 0
            CheckErr8.CheckState = 0
            CheckErr9.CheckState = 0
            CheckErr10.CheckState = 0
            CheckErr11.CheckState = 0
        End If

    End Sub

    ''' <summary>
    ''' A mouse press gives the box focus before WinForms toggles it and raises Click. This handler
    ''' therefore clears the other numbered boxes first, and the Click handler sees at most this box
    ''' plus CheckErrT checked. Tabbing onto the box clears the others too, even if the user never
    ''' clicks it.
    ''' </summary>
    Private Sub CheckErr1_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr1.GotFocus
        CheckErr2.CheckState = 0
        CheckErr3.CheckState = 0
        CheckErr4.CheckState = 0
        CheckErr5.CheckState = 0
        CheckErr6.CheckState = 0
        CheckErr7.CheckState = 0
        CheckErr8.CheckState = 0
        CheckErr9.CheckState = 0
        CheckErr10.CheckState = 0
        CheckErr11.CheckState = 0
    End Sub
    Private Sub CheckErr2_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr2.GotFocus
        CheckErr1.CheckState = 0
        CheckErr3.CheckState = 0
        CheckErr4.CheckState = 0
        CheckErr5.CheckState = 0
        CheckErr6.CheckState = 0
        CheckErr7.CheckState = 0
        CheckErr8.CheckState = 0
        CheckErr9.CheckState = 0
        CheckErr10.CheckState = 0
        CheckErr11.CheckState = 0
    End Sub
    Private Sub CheckErr3_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr3.GotFocus
        CheckErr1.CheckState = 0
        CheckErr2.CheckState = 0
        CheckErr4.CheckState = 0
        CheckErr5.CheckState = 0
        CheckErr6.CheckState = 0
        CheckErr7.CheckState = 0
        CheckErr8.CheckState = 0
        CheckErr9.CheckState = 0
        CheckErr10.CheckState = 0
        CheckErr11.CheckState = 0
    End Sub
    Private Sub CheckErr4_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr4.GotFocus
        CheckErr1.CheckState = 0
        CheckErr2.CheckState = 0
        CheckErr3.CheckState = 0
        CheckErr5.CheckState = 0
        CheckErr6.CheckState = 0
        CheckErr7.CheckState = 0
        CheckErr8.CheckState = 0
        CheckErr9.CheckState = 0
        CheckErr10.CheckState = 0
        CheckErr11.CheckState = 0
    End Sub
    Private Sub CheckErr5_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr5.GotFocus
        CheckErr1.CheckState = 0
        CheckErr2.CheckState = 0
        CheckErr3.CheckState = 0
        CheckErr4.CheckState = 0
        CheckErr6.CheckState = 0
        CheckErr7.CheckState = 0
        CheckErr8.CheckState = 0
        CheckErr9.CheckState = 0
        CheckErr10.CheckState = 0
        CheckErr11.CheckState = 0
    End Sub
    Private Sub CheckErr6_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr6.GotFocus
        CheckErr1.CheckState = 0
        CheckErr2.CheckState = 0
        CheckErr3.CheckState = 0
        CheckErr4.CheckState = 0
        CheckErr5.CheckState = 0
        CheckErr7.CheckState = 0
        CheckErr8.CheckState = 0
        CheckErr9.CheckState = 0
        CheckErr10.CheckState = 0
        CheckErr11.CheckState = 0

    End Sub
    ''' <summary>
    ''' Clearing every other numbered box here leaves the Click-time chain in AzzeraCheckErr with
    ''' only CheckErr7 checked. That is what routes it into the CheckErr7 branch, which re-checks
    ''' most of the others.
    ''' </summary>
    Private Sub CheckErr7_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr7.GotFocus
        CheckErr1.CheckState = 0
        CheckErr2.CheckState = 0
        CheckErr3.CheckState = 0
        CheckErr4.CheckState = 0
        CheckErr5.CheckState = 0
        CheckErr6.CheckState = 0
        CheckErr8.CheckState = 0
        CheckErr9.CheckState = 0
        CheckErr10.CheckState = 0
        CheckErr11.CheckState = 0
    End Sub
    ''' <summary>
    ''' As with the other numbered boxes, CheckErrT is not cleared on focus, so a checked CheckErrT
    ''' survives until AzzeraCheckErr runs.
    ''' </summary>
    Private Sub CheckErr8_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr8.GotFocus
        CheckErr1.CheckState = 0
        CheckErr2.CheckState = 0
        CheckErr3.CheckState = 0
        CheckErr4.CheckState = 0
        CheckErr5.CheckState = 0
        CheckErr6.CheckState = 0
        CheckErr7.CheckState = 0
        CheckErr9.CheckState = 0
        CheckErr10.CheckState = 0
        CheckErr11.CheckState = 0
    End Sub
    Private Sub CheckErr9_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr9.GotFocus
        CheckErr1.CheckState = 0
        CheckErr2.CheckState = 0
        CheckErr3.CheckState = 0
        CheckErr4.CheckState = 0
        CheckErr5.CheckState = 0
        CheckErr6.CheckState = 0
        CheckErr7.CheckState = 0
        CheckErr8.CheckState = 0
        CheckErr10.CheckState = 0
        CheckErr11.CheckState = 0
    End Sub
    Private Sub CheckErr10_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr10.GotFocus
        CheckErr1.CheckState = 0
        CheckErr2.CheckState = 0
        CheckErr3.CheckState = 0
        CheckErr4.CheckState = 0
        CheckErr5.CheckState = 0
        CheckErr6.CheckState = 0
        CheckErr7.CheckState = 0
        CheckErr8.CheckState = 0
        CheckErr9.CheckState = 0
        CheckErr11.CheckState = 0
    End Sub

    Private Sub CheckErr11_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr11.GotFocus
        CheckErr1.CheckState = 0
        CheckErr2.CheckState = 0
        CheckErr3.CheckState = 0
        CheckErr4.CheckState = 0
        CheckErr5.CheckState = 0
        CheckErr6.CheckState = 0
        CheckErr7.CheckState = 0
        CheckErr8.CheckState = 0
        CheckErr9.CheckState = 0
        CheckErr10.CheckState = 0
    End Sub
    ''' <summary>
    ''' Clears CheckErr1 to CheckErr11 but not CheckErrT itself. The CheckErrT branch of
    ''' AzzeraCheckErr is therefore the only one left matching whenever that method is next called.
    ''' </summary>
    Private Sub CheckErrT_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErrT.GotFocus
        CheckErr1.CheckState = 0
        CheckErr2.CheckState = 0
        CheckErr3.CheckState = 0
        CheckErr4.CheckState = 0
        CheckErr5.CheckState = 0
        CheckErr6.CheckState = 0
        CheckErr7.CheckState = 0
        CheckErr8.CheckState = 0
        CheckErr9.CheckState = 0
        CheckErr10.CheckState = 0
        CheckErr11.CheckState = 0
    End Sub

    ''' <summary>
    ''' CheckBox toggles its state before raising Click, so the test reads the new state. Unchecking
    ''' a box does nothing here, leaving the grids and the other boxes as they were.
    ''' </summary>
    Private Sub CheckErr1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr1.Click
        If CheckErr1.CheckState = 1 Then
            ' Disabling the form blocks clicks and focus changes on every child control while the
            ' refresh runs. Without it, a GotFocus handler could fire mid-refresh and alter the
            ' check boxes that AzzeraCheckErr has just set.
            Me.Cursor = Cursors.Hand
            Me.Enabled = False
            ' AzzeraCheckErr must come before RidimensionaErr, because RidimensionaErr should see
            ' the normalised check boxes and the reset date and grids.
            AzzeraCheckErr()
            RidimensionaErr()
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Acts only when the click leaves CheckPartners checked. Unchecking it triggers no refresh and
    ''' does not restore any error box.
    ''' </summary>
    Private Sub CheckPartners_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckPartners.Click
        If CheckPartners.CheckState = 1 Then
            Me.Cursor = Cursors.Hand
            Me.Enabled = False
            ' Every error box, CheckErrT included, is cleared before SostituisciPL and
            ' RidimensionaErr run. Unlike AzzeraCheckErr, this path does not reset DataInizio.
            CheckErrT.CheckState = 0
            CheckErr1.CheckState = 0
            CheckErr2.CheckState = 0
            CheckErr3.CheckState = 0
            CheckErr4.CheckState = 0
            CheckErr5.CheckState = 0
            CheckErr6.CheckState = 0
            CheckErr7.CheckState = 0
            CheckErr8.CheckState = 0
            CheckErr9.CheckState = 0
            CheckErr10.CheckState = 0
            CheckErr11.CheckState = 0
            ' The same grid layout as AzzeraCheckErr is applied, so both refresh paths start with
            ' only DataGrid1 visible.
            DataGrid1.Visible = True
            DataGrid2.Visible = False
            DataGridAICS.Visible = False
            DataGrid3.Visible = False
            DataGridAC.Visible = False

            ' Runs while the form is still disabled and after all error boxes are cleared, so
            ' nothing the user does can change the check boxes during the call.
            ModUpdateDb.SostituisciPL()

            ' RidimensionaErr runs here with CheckPartners checked and every error box unchecked.
            ' That is the combination AzzeraCheckErr never produces.
            RidimensionaErr()
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Trace: a click on an unchecked CheckErr2 gives it focus, which clears 1 and 3 to 11, and
    ''' then checks it. The CheckErr2 branch of AzzeraCheckErr clears CheckErrT, leaving only
    ''' CheckErr2 checked when RidimensionaErr runs.
    ''' </summary>
    Private Sub CheckErr2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr2.Click
        If CheckErr2.CheckState = 1 Then
            Me.Cursor = Cursors.Hand
            Me.Enabled = False
            AzzeraCheckErr()
            RidimensionaErr()
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End If
    End Sub
    Private Sub CheckErr3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr3.Click
        If CheckErr3.CheckState = 1 Then
            Me.Cursor = Cursors.Hand
            Me.Enabled = False
            AzzeraCheckErr()
            RidimensionaErr()
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End If
    End Sub
    Private Sub CheckErr4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr4.Click
        If CheckErr4.CheckState = 1 Then
            Me.Cursor = Cursors.Hand
            Me.Enabled = False
            AzzeraCheckErr()
            RidimensionaErr()
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End If
    End Sub
    Private Sub CheckErr5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr5.Click
        If CheckErr5.CheckState = 1 Then
            Me.Cursor = Cursors.Hand
            Me.Enabled = False
            AzzeraCheckErr()
            RidimensionaErr()
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End If
    End Sub
    Private Sub CheckErr6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr6.Click
        If CheckErr6.CheckState = 1 Then
            Me.Cursor = Cursors.Hand
            Me.Enabled = False
            AzzeraCheckErr()
            RidimensionaErr()
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' The focus and click sequence is the same as for CheckErr2. CheckErr8 is matched once the
    ''' tests for 1 to 6 have failed, and it ends as the only checked box.
    ''' </summary>
    Private Sub CheckErr8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr8.Click
        If CheckErr8.CheckState = 1 Then
            Me.Cursor = Cursors.Hand
            Me.Enabled = False
            AzzeraCheckErr()
            RidimensionaErr()
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End If
    End Sub
    Private Sub CheckErr9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr9.Click
        If CheckErr9.CheckState = 1 Then
            Me.Cursor = Cursors.Hand
            Me.Enabled = False
            AzzeraCheckErr()
            RidimensionaErr()
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End If
    End Sub
    Private Sub CheckErr10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr10.Click
        If CheckErr10.CheckState = 1 Then
            Me.Cursor = Cursors.Hand
            Me.Enabled = False
            AzzeraCheckErr()
            RidimensionaErr()
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' CheckErr11 is the last numbered box tested before CheckErr7. It still ends exclusive,
    ''' because its GotFocus handler has already cleared boxes 1 to 10.
    ''' </summary>
    Private Sub CheckErr11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr11.Click
        If CheckErr11.CheckState = 1 Then
            Me.Cursor = Cursors.Hand
            Me.Enabled = False
            AzzeraCheckErr()
            RidimensionaErr()
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Unlike the other numbered boxes, checking CheckErr7 does not leave it alone.
    ''' AzzeraCheckErr's CheckErr7 branch checks every numbered box except CheckErr3, so
    ''' RidimensionaErr sees ten checked boxes.
    ''' </summary>
    Private Sub CheckErr7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckErr7.Click
        If CheckErr7.CheckState = 1 Then
            Me.Cursor = Cursors.Hand
            Me.Enabled = False
            AzzeraCheckErr()
            RidimensionaErr()
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End If
    End Sub
End Class
