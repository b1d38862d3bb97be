' Drives the movements filter form: an export button and the keyboard, focus and selection events
' of its filter combos and end-date box. The export picks one grid by checkbox priority and stops
' if that grid has no data. It then opens an Excel workbook from the temp folder, pastes the grid
' through the clipboard, formats the sheet, drops column A and saves. The combo handlers write the
' chosen ids into shared filter fields (C_Conto, C_Progetto, C_Fornitore, C_Badge, C_gruppoMastro)
' and then call VisualizzaFiltri. F8 reloads a combo filtered by its typed text, F9 reloads it in
' full, Delete clears its id, and Enter or a selection moves focus from group to project to item.
Partial Friend Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    Private Sub Command8_Click(eventSender As Object, eventArgs As EventArgs) Handles Command8.Click
        If CheckBoxAP.Checked Then
            ' RidimensionaAnalisiPR runs before the grid check, so it runs even when the export is
            ' then refused.
            Call RidimensionaAnalisiPR()
            ' Each branch checks its grid for Nothing or an IsNt row count and leaves before Excel
            ' is touched, so no empty workbook is opened.
            If DataGridAC Is Nothing Or IsNt(DataGridAC.Rows.Count) Then
                MsgBox("Error - Datagrid is Nothing")
                Exit Sub
            End If
        ElseIf CheckAICS.CheckState = CheckState.Checked Then
            If DataGridAICS Is Nothing Or IsNt(DataGridAICS.Rows.Count) Then
                MsgBox("Error - Datagrid is Nothing")
                Exit Sub
            End If
            ' Only the AICS grid has a row cap: a grid of 70,000 rows is refused with a message
            ' before GetExcel is called.
            If DataGridAICS.RowCount > 65000 Then
                MsgBox("Rows exceed max allowed by excel, please apply some filters")
                Exit Sub
            End If
        ElseIf Check13.CheckState = CheckState.Checked Then
            If DataGrid2 Is Nothing Or IsNt(DataGrid2.Rows.Count) Then
                MsgBox("No data to export")
                Exit Sub
            End If
        Else
            If DataGrid1 Is Nothing Or IsNt(DataGrid1.Rows.Count) Then
                MsgBox("Error - Datagrid is Nothing")
                Exit Sub
            End If
        End If
        ' The error handler is armed only after validation, so only the Excel, clipboard and save
        ' steps route to errore.
        On Error GoTo errore
        ' GetExcel opens ExpForm.xlsx from the temp folder, and FocusSheet then selects the
        ' ExpForm sheet that the paste steps below write into through xlSheet.
        Call GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        Call FocusSheet("ExpForm")
        ' Repeats the validation's checkbox order (CheckBoxAP, CheckAICS, Check13, else
        ' DataGrid1), so the grid pasted is always the one just checked.
        If CheckBoxAP.Checked Then
            DataGridAC.SelectAll()
            ' SelectAll followed by GetClipboardContent puts every cell of the grid on the
            ' clipboard, and the paste at A1 drops it onto the sheet as a block.
            Clipboard.SetDataObject(DataGridAC.GetClipboardContent())
            xlSheet.Range("A1").Activate()
            xlSheet.Paste()
            xlSheet.Cells.Select()
            ' All rows get a fixed height first, and then columns and rows are auto-fitted to the
            ' pasted content.
            xlSheet.Cells.RowHeight = 14.4
            xlSheet.Cells.EntireColumn.AutoFit()
            xlSheet.Cells.EntireRow.AutoFit()
            xlSheet.Columns("A:A").Select
            ' Column A is deleted and the remaining columns shift left, so the first grid column
            ' that survives starts at A.
            MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
        ElseIf CheckAICS.CheckState = CheckState.Checked Then
            DataGridAICS.SelectAll()
            Clipboard.SetDataObject(DataGridAICS.GetClipboardContent())
            xlSheet.Range("A1").Activate()
            xlSheet.Paste()
            xlSheet.Cells.Select()
            xlSheet.Cells.RowHeight = 14.4
            xlSheet.Cells.EntireColumn.AutoFit()
            xlSheet.Cells.EntireRow.AutoFit()
            xlSheet.Columns("A:A").Select
            MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
        Else
            If Check13.CheckState = CheckState.Checked Then
                DataGrid2.SelectAll()
                Clipboard.SetDataObject(DataGrid2.GetClipboardContent())
                xlSheet.Range("A1").Activate()
                xlSheet.Paste()
                xlSheet.Cells.Select()
                xlSheet.Cells.RowHeight = 14.4
                xlSheet.Cells.EntireColumn.AutoFit()
                xlSheet.Cells.EntireRow.AutoFit()
                xlSheet.Columns("A:A").Select
                MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
            Else
                DataGrid1.SelectAll()
                Clipboard.SetDataObject(DataGrid1.GetClipboardContent())
                xlSheet.Range("A1").Activate()
                xlSheet.Paste()
                xlSheet.Cells.Select()
                xlSheet.Cells.RowHeight = 14.4
                xlSheet.Cells.EntireColumn.AutoFit()
                xlSheet.Cells.EntireRow.AutoFit()
                xlSheet.Columns("A:A").Select
                MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
            End If
        End If
        ' SalvaXls gets the form's name. The Exit Sub after it keeps the normal path from falling
        ' into errore.
        Call SalvaXls(Me.Name)
        Exit Sub
errore:
        MsgBox(Err.Description)
        ' Resume Next shows the error and continues with the next statement, so one failing Excel
        ' step does not stop the remaining formatting or the save.
        Resume Next
    End Sub

    Private Sub DataBItem_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataBItem.Enter
        ' The item list is reloaded each time the combo gets focus, and all its text is selected
        ' so typing replaces it.
        Call CaricaBItem()
        With DataBItem
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataBItem_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataBItem.SelectionChangeCommitted
        If DataBItem.SelectedValue Is Nothing Then Return
        ' The selected value is converted with CDbl into C_Conto, and the text is reset to the
        ' item's display text before the filters are redrawn.
        C_Conto = CDbl(DataBItem.SelectedValue)
        DataBItem.Text = DataBItem.GetItemText(DataBItem.SelectedItem)
        VisualizzaFiltri()
    End Sub

    Private Sub DataBItem_KeyPress(eventSender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DataBItem.KeyPress
        ' Character code 13 is Enter. It is marked handled and only redraws the filters, keeping
        ' the current C_Conto.
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            VisualizzaFiltri()
        End If
    End Sub


    Private Sub DataBItem_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataBItem.KeyUp
        ' Shift compared with 0 means the key counts only without Shift. Delete resets C_Conto to
        ' 0, and F9 reloads the list before redrawing.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Conto = 0
            VisualizzaFiltri()
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            Call CaricaBItem()
            VisualizzaFiltri()
        End If
    End Sub

    Private Sub DataCombo1_KeyUp(sender As Object, e As KeyEventArgs) Handles DataCombo1.KeyUp
        ' Errors anywhere in this handler are ignored and execution moves to the next statement.
        On Error Resume Next
        If e.KeyCode = System.Windows.Forms.Keys.Delete And e.Shift = 0 Then
            C_Progetto = 0
            VisualizzaFiltri()
        End If
        If e.KeyCode = System.Windows.Forms.Keys.F8 And e.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Id, Titolobreve"
            sql = sql & vbCrLf & " From Progetti "
            sql = sql & vbCrLf & " ORDER BY titolobreve "
            ' F8 searches projects whose TitoloBreve contains the typed text: typing "Rio" gives
            ' like '%Rio%', with the text passed through Controlla_Likestringa first.
            sql = "SELECT  TitoloBreve,ID "
            sql = sql & vbCrLf & " From progetti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " (Titolobreve like '%" & Controlla_Likestringa(DataCombo1.Text) & "%' )"
            sql = sql & vbCrLf & " ORDER BY TitoloBreve"
            Call CaricaCB1(DataCombo1, sql, "TitoloBreve", "ID")
            VisualizzaFiltri()
        End If
        If e.KeyCode = System.Windows.Forms.Keys.F9 And e.Shift = 0 Then
            ' F9 reloads every project ordered by title. CaricaCB1 shows TitoloBreve and uses ID
            ' as the value.
            sql = "SELECT  "
            sql = sql & vbCrLf & " Id, Titolobreve"
            sql = sql & vbCrLf & " From Progetti "
            sql = sql & vbCrLf & " ORDER BY titolobreve "
            Call CaricaCB1(DataCombo1, sql, "TitoloBreve", "ID")
            VisualizzaFiltri()
        End If
    End Sub

    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then Return
        ' Choosing a project stores C_Progetto, reloads the item list and moves focus to the item
        ' combo. VisualizzaFiltri is not called here.
        C_Progetto = CDbl(DataCombo1.SelectedValue)
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        CaricaBItem()
        DataBItem.Focus()
    End Sub


    Private Sub DataCombo1_KeyPress(eventSender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            ' Enter in the project combo only moves focus on to the item combo.
            DataBItem.Focus()
        End If
    End Sub


    Private Sub DataContatti_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataContatti.SelectionChangeCommitted
        If DataContatti.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' C_Badge is cleared and then reloaded from the contact's badge, so it never keeps the
        ' badge of a previously chosen supplier.
        C_Fornitore = CDbl(DataContatti.SelectedValue)
        DataContatti.Text = DataContatti.GetItemText(DataContatti.SelectedItem)
        On Error Resume Next
        C_Badge = ""
        If Not IsNt(C_Fornitore) Then
            C_Badge = CaricaValore("contatti", "badge", "idcontatto", C_Fornitore)
        End If
        ' COALESCE falls back to the company name alone when the name-plus-badge concatenation is
        ' NULL, for example when the badge is NULL.
        DataContatti.Text = CaricaValore("contatti", "coalesce(NomeSocietà + ' ' + Badge, NomeSocietà)", "idcontatto", C_Fornitore)
        ' With no supplier id but a remembered badge, the text is instead looked up by badge.
        If Not IsNt(C_Badge) And IsNt(C_Fornitore) Then
            DataContatti.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", C_Badge)
        End If
        VisualizzaFiltri()
    End Sub

    Private Sub DataContatti_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataContatti.Enter
        ' On entering the combo the supplier list is reloaded and the filters redrawn before the
        ' current supplier's text is shown and selected.
        CaricaIdFornitori()
        VisualizzaFiltri()
        DataContatti.Text = CaricaValore("contatti", "coalesce(NomeSocietà + ' ' + Badge, NomeSocietà)", "idcontatto", C_Fornitore)
        If Not IsNt(C_Badge) And IsNt(C_Fornitore) Then
            DataContatti.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", C_Badge)
        End If
        With DataContatti
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataContatti_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataContatti.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            ' Enter recomputes C_Badge from C_Fornitore. If IsNt holds for C_Fornitore, the badge
            ' stays empty.
            C_Badge = ""
            If Not IsNt(C_Fornitore) Then
                C_Badge = CaricaValore("contatti", "badge", "idcontatto", C_Fornitore)
            End If
            VisualizzaFiltri()
        End If
    End Sub


    Private Sub DataContatti_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataContatti.KeyUp
        On Error Resume Next
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " C.IdContatto, "
            sql = sql & vbCrLf & " case when NomeSocietà + ' ' + C.Badge is null THEN NomeSocietà else NomeSocietà  + ' ' + C.Badge end As nomesocietà "
            sql = sql & vbCrLf & " From contatti C "
            ' The query built so far contains no "where", so this branch always adds WHERE and
            ' jumps past the " and " line.
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo acapo
            End If
            sql = sql & vbCrLf & " and "
acapo:
            ' The typed text is matched against the company, the badge and the two joined, so
            ' typing either part finds the contact.
            sql = sql & vbCrLf & " (nomesocietà like '%" & Controlla_Likestringa(DataContatti.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DataContatti.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataContatti.Text) & "%' )"
            ' When C_tipo is set, the list is further limited to that IdTipoAnagrafica.
            If Not IsNt(C_tipo) Then
                sql = sql & vbCrLf & " and IdTipoAnagrafica =  " & C_tipo
            End If
            sql = sql & vbCrLf & " ORDER BY NomeSocietà "
            Call CaricaCB1(DataContatti, sql, "nomesocietà", "IdContatto")
            VisualizzaFiltri()
            With DataContatti
                .Select(0, Len(.Text))
            End With
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " C.IdContatto, "
            sql = sql & vbCrLf & " case when NomeSocietà + ' ' + C.Badge is null THEN NomeSocietà else NomeSocietà  + ' ' + C.Badge end As nomesocietà "
            sql = sql & vbCrLf & " From contatti C "
            ' F9 lists all contacts, limited only by C_tipo when it is set.
            If Not IsNt(C_tipo) Then
                sql = sql & vbCrLf & " where IdTipoAnagrafica =  " & C_tipo
            End If
            sql = sql & vbCrLf & " ORDER BY NomeSocietà "
            Call CaricaCB1(DataContatti, sql, "nomesocietà", "IdContatto")
            VisualizzaFiltri()
            With DataContatti
                .Select(0, Len(.Text))
            End With
        End If
        ' Back or Delete, with or without Shift, clears both the supplier id and the badge before
        ' redrawing.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Back Or eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            C_Fornitore = 0
            C_Badge = ""
            VisualizzaFiltri()
        End If
    End Sub

    Private Sub DataConti_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataConti.SelectionChangeCommitted
        If DataConti.SelectedValue Is Nothing Then Return
        ' Choosing a group stores C_gruppoMastro, redraws the filters and moves focus to the
        ' project combo.
        C_gruppoMastro = CDbl(DataConti.SelectedValue)
        DataConti.Text = DataConti.GetItemText(DataConti.SelectedItem)
        VisualizzaFiltri()
        DataCombo1.Focus()
    End Sub

    Private Sub DataConti_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataConti.Enter
        VisualizzaFiltri()
        With DataConti
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub DataConti_KeyPress(eventSender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DataConti.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            VisualizzaFiltri()
            ' Enter in the group combo redraws the filters and moves focus on to the project
            ' combo.
            DataCombo1.Focus()
        End If
    End Sub

    Private Sub DataConti_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataConti.KeyUp
        On Error Resume Next
        ' Delete clears the group and reloads the item list without redrawing the filters.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_gruppoMastro = 0
            Call CaricaBItem()
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            ' Only rows with a nonzero number1 are listed. Because this text already contains
            ' "where", the search terms are joined with " and (" and closed by the ")" at the end
            ' of the second LIKE.
            sql = "Select idgruppo, budgetitem +'  '+ Dettagli as nomeconto from gruppicoge where not number1 =0 "
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo acapo
            End If
            sql = sql & vbCrLf & " and ("

acapo:
            sql = sql & vbCrLf & " Dettagli like '%" & Controlla_Likestringa(DataConti.Text) & "%' "
            sql = sql & vbCrLf & " or  budgetitem like '%" & Controlla_Likestringa(DataConti.Text) & "%' )"
            sql = sql & vbCrLf & "  order by budgetitem +'  '+ Dettagli "
            Call CaricaCB1(DataConti, sql, "nomeconto", "idgruppo")
            On Error Resume Next
            ' After the reload, the text is restored from the stored C_gruppoMastro, so the
            ' current selection stays visible.
            DataConti.Text = CaricaValore("gruppicoge", "dettagli + ' ' + budgetitem", "idgruppo", C_gruppoMastro)
            With DataConti
                .Select(0, Len(.Text))
            End With
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select idgruppo, budgetitem +'  '+ Dettagli as nomeconto from gruppicoge where not number1 =0 "
            sql = sql & vbCrLf & "  order by budgetitem +'  '+ Dettagli "
            Call CaricaCB1(DataConti, sql, "nomeconto", "idgruppo")
            On Error Resume Next
            ' F9 lists every group with nonzero number1 and then restores the text the same way as
            ' F8.
            DataConti.Text = CaricaValore("gruppicoge", "dettagli + ' ' + budgetitem", "idgruppo", C_gruppoMastro)
            With DataConti
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    Private Sub DataFine_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataFine.Enter
        With DataFine
            ' Entering the end-date box selects all its text so a new date overwrites it.
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Datafine_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim dataInserita As String
        Dim controllo As Boolean
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' An empty box is left as it is, with no formatting attempted.
            If IsNt(DataFine.Text) Then Exit Sub
            dataInserita = DataFine.Text
            ' Formatta_data sets controllo. If it is False the box is cleared; if True the box
            ' shows dataInserita and focus moves to Command2.
            Call Formatta_data(dataInserita, controllo)
            If Not controllo Then
                DataFine.Text = ""
            Else
                DataFine.Text = dataInserita
                Command2.Focus()
            End If
            On Error Resume Next
        End If
    End Sub

End Class
