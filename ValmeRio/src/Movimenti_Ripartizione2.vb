' Shows a movement allocation form in three views, each in its own grid: check, summary and
' detail, chosen by Check1, Check2 and Check3. Load clears orphan allocation rows, fills the
' project, site and currency lists, reads the two group accounts and the transit account, hides
' all grids, then calls RidimensionaControllo. Export, delete, refresh and the Activated handler
' all branch on the same three check boxes, so exactly one of them should be checked. A double
' click on a check-view row moves to the detail view of that row's origin transaction by setting
' the site, the transaction number and the options, then calling Button1_Click.
Partial Friend Class Movimenti_Ripartizione2
    Inherits System.Windows.Forms.Form

    Public WithEvents DataGridDett As System.Windows.Forms.DataGridView
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents Check3 As System.Windows.Forms.CheckBox
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents DataGridRiassunto As System.Windows.Forms.DataGridView
    Public WithEvents Button2 As System.Windows.Forms.Button
    Public WithEvents Button3 As System.Windows.Forms.Button

    Private Sub Movimenti_Ripartizione2_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        ' Ripeti is a shared flag raised outside this form. The grid is reloaded only on the first
        ' activation after the flag is set, and the flag is cleared first so later activations do
        ' nothing.
        If Ripeti = True Then
            Ripeti = False
            If Check1.CheckState = CheckState.Checked Then
                RidimensionaControllo()
            ElseIf Check2.CheckState = CheckState.Checked Then
                RidimensionaRiassunto()
            ElseIf Check3.CheckState = CheckState.Checked Then
                RidimensionaDett()
            End If
        End If
    End Sub

    Private Sub Movimenti_Ripartizione2_Resize(eventSender As Object,
                                               eventArgs As EventArgs) Handles Me.Resize
        ' Errors are ignored so that a missing or not yet created control does not stop the other
        ' grids from being sized.
        On Error Resume Next

        ' All three grids get the same size because only one of them is shown at a time. The
        ' height leaves room for Frame1, Label21 and a fixed margin of 69 pixels.
        DataGridContollo.Width = Me.Width - 25
        DataGridContollo.Height = Me.Height - Frame1.Height - Label21.Height - 69

        DataGridDett.Width = Me.Width - 25
        DataGridDett.Height = Me.Height - Frame1.Height - Label21.Height - 69

        DataGridRiassunto.Width = Me.Width - 25
        DataGridRiassunto.Height = Me.Height - Frame1.Height - Label21.Height - 69

        '8/9/2001
        Label21.Width = Me.Width
        ' The flags leave out Height, so the zero passed for the height is ignored. Label21 is
        ' pinned to the top-left corner and stretched across the form.
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

    End Sub
    Private Sub Movimenti_Ripartizione2_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        TraduciFormMovimenti_Ripartizione2()
        On Error Resume Next
        ' The currency filter starts at zero before the currency list is loaded.
        C_Valuta = 0
        DataInizio.Text = F_DataEsercizio()
        CaricaCB(DataCombo1, "SELECT TitoloBreve,ID, idsede  From progetti ORDER BY TitoloBreve", "Titolobreve", "id")
        'carico le sedi
        On Error Resume Next
        sql = "select idsede,città from elencosedi order by città"
        CaricaCB(DataCombo2, sql, "città", "idsede")
        'cancello eventuali Ripartizioni che non hanno un movimento
        On Error Resume Next
        ' Deletes allocation rows whose origin transaction, matched on number and site, no longer
        ' exists in partitadoppia.
        sql = "delete from partitadoppiaripartizioni where not exists( select numerotransazione from partitadoppia P"
        sql = sql & vbCrLf & " where P.numerotransazione = partitadoppiaripartizioni.NumeroTransazioneOrigine"
        sql = sql & vbCrLf & " and P.idsede = partitadoppiaripartizioni.idsedeorigine)"
        EseguiSqlComm(sql)
        ' The second pass does the same for the allocation's own transaction number and site, so a
        ' row survives only if both movements still exist.
        sql = "delete from partitadoppiaripartizioni where not exists( select numerotransazione from partitadoppia P"
        sql = sql & vbCrLf & " where P.numerotransazione = partitadoppiaripartizioni.NumeroTransazione"
        sql = sql & vbCrLf & " and P.idsede = partitadoppiaripartizioni.idsede)"
        EseguiSqlComm(sql)


        ' Only the first two rows with id under 3 are read. Their idconto1 values become mastro1
        ' and Mastro2, in the table's returned order.
        TblInput = "Select * from TabellaContiUtiliTransfersHq where id <3"
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not rrcd0.EOF Then
            mastro1 = rrcd0.Fields("idconto1").Value
            rrcd0.MoveNext()
            Mastro2 = rrcd0.Fields("idconto1").Value
        Else
            ' Without those account rows the form cannot work, so it closes before any list or
            ' grid is filled.
            Me.Close()
            rrcd0.Close()
            Exit Sub
        End If
        rrcd0.Close()
        C_Valuta = 0
        ' Builds the currency list from the distinct currencies actually used on movements of
        ' either group. The left join keeps currencies that have no description row.
        TblInput = " SELECT  partitadoppia.IdValuta, "
        TblInput = TblInput & " valute.Descrizione"
        TblInput = TblInput & " FROM partitadoppia left JOIN"
        TblInput = TblInput & " valute ON valute.Id = partitadoppia.IdValuta"
        TblInput = TblInput & " where partitadoppia.idgruppo=" & mastro1
        TblInput = TblInput & " or idgruppo = " & Mastro2
        TblInput = TblInput & " GROUP BY partitadoppia.IdValuta, "
        TblInput = TblInput & " valute.Descrizione"
        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " valute.Descrizione"
        CaricaCB(DCValute, TblInput, "Descrizione", "IDValuta")
        On Error Resume Next
        Spuntati = False
        Scegli_date.Datainizio.Text = DataInizio.Text
        Scegli_date.Datafine.Text = DataFine.Text
        ' The transit account comes from the economic variant when F_UsaCaEconomico is true, and
        ' from the plain one otherwise.
        If F_UsaCaEconomico() Then
            C_F_IdContoTransitorio = F_IdContoTransitorioE()
        Else
            C_F_IdContoTransitorio = F_IdContoTransitorio()
        End If
        ' Every grid and its related button start hidden. RidimensionaControllo is then called
        ' with the check view as the starting view.
        DataGridContollo.Visible = False
        Command1.Visible = False
        DataGridDett.Visible = False
        Button2.Visible = False
        DataGridRiassunto.Visible = False
        Button3.Visible = False
        RidimensionaControllo()

    End Sub
    Private Sub EsportaInExcel()
        Dim NomeForm As String

        ' The grid to export is picked by the same check box that chose the view.
        If Check1.CheckState = CheckState.Checked Then

            ' If the chosen grid does not exist, the method jumps to the exit label and skips the
            ' workbook entirely.
            If DataGridContollo Is Nothing Then GoTo ControllaExport
            ' Opens the workbook in the temp folder and makes Excel visible. The grid content is
            ' then sent to the clipboard so it can be pasted into the sheet.
            GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
            MyXl.Application.Visible = True
            FocusSheet("ExpForm")
            DataGridContollo.SelectAll()
            Clipboard.SetDataObject(DataGridContollo.GetClipboardContent())
        ElseIf Check2.CheckState = CheckState.Checked Then
            'ass. di costi

            If DataGridRiassunto Is Nothing Then GoTo ControllaExport
            GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
            MyXl.Application.Visible = True
            FocusSheet("ExpForm")
            DataGridRiassunto.SelectAll()
            Clipboard.SetDataObject(DataGridRiassunto.GetClipboardContent())

        ElseIf Check3.CheckState = CheckState.Checked Then
            If DataGridDett Is Nothing Then GoTo ControllaExport
            GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
            MyXl.Application.Visible = True
            FocusSheet("ExpForm")
            DataGridDett.SelectAll()
            Clipboard.SetDataObject(DataGridDett.GetClipboardContent())
        End If
        ' Pastes at A1, sets a uniform row height and fits all rows and columns to their contents.
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        ' The first pasted column is removed by shifting the cells left, and the workbook is saved
        ' under the form's name.
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
        NomeForm = Me.Name
        SalvaXls(NomeForm)
ControllaExport:
        Exit Sub
    End Sub
    Private Sub Command1_Click(eventSender As Object, eventArgs As EventArgs)

        ' Opens Sm_Conti for the current row, taking the transaction number from cell 2 and the
        ' site from cell 14. This form is hidden, not closed, so it can be shown again.
        If IsNt(DataGridContollo.Rows.Count) Then Exit Sub
        Cursor = System.Windows.Forms.Cursors.AppStarting
        N_transizione = DataGridContollo.Rows(DataGridContollo.CurrentRow.Index).Cells(2).Value
        Sede_Passaggio = DataGridContollo.Rows(DataGridContollo.CurrentRow.Index).Cells(14).Value

        LoadForm("Sm_Conti", True)
        Me.Hide()

        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Command18_Click(eventSender As Object, eventArgs As EventArgs) Handles Command18.Click
        ' Id_conto is reset to zero before closing, so no account choice is passed back.
        Id_conto = 0
        Close()
    End Sub
    Private Sub Command2_Click(eventSender As Object, eventArgs As EventArgs)
        If MsgBox(S_SicuroCancella, MsgBoxStyle.Question + MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
        On Error Resume Next
        If Check1.CheckState = CheckState.Checked Then
            If IsNt(DataGridContollo.Rows.Count) Then Exit Sub
            ' The scroll position and current row are saved in shared fields before the reload, so
            ' that position is kept when the grid is rebuilt.
            PosStart1 = DataGridContollo.FirstDisplayedScrollingRowIndex
            PosDgv1 = DataGridContollo.CurrentRow.Index
            ' The delete runs only when both the transaction number and the site are present on
            ' the row.
            If IsNt(DataGridContollo.Rows(DataGridContollo.CurrentRow.Index).Cells("numerotransazione").Value) Then Exit Sub
            If IsNt(DataGridContollo.Rows(DataGridContollo.CurrentRow.Index).Cells("idsede").Value) Then Exit Sub
            ' Deletes every PartitaDoppia line with that transaction number and site. CLng makes
            ' sure only a number is put into the SQL text.
            tblinput1 = "delete  FROM PartitaDoppia WHERE NumeroTransazione = "
            tblinput1 = tblinput1 & CLng(DataGridContollo.Rows(DataGridContollo.CurrentRow.Index).Cells("numerotransazione").Value)
            tblinput1 = tblinput1 & " And idsede = "
            tblinput1 = tblinput1 & CLng(DataGridContollo.Rows(DataGridContollo.CurrentRow.Index).Cells("idsede").Value)
            EseguiSqlComm(tblinput1)
            'rinfresco
            On Error Resume Next
            ' The check grid is reloaded so that the deleted movement disappears.
            RidimensionaControllo()
        ElseIf Check2.CheckState = CheckState.Checked Then


            RidimensionaRiassunto()

        ElseIf Check3.CheckState = CheckState.Checked Then
            If IsNt(DataGridDett.Rows.Count) Then Exit Sub
            On Error Resume Next
            ' The detail view saves its own scroll and row fields, separate from those of the
            ' check view.
            PosStart1Dett = DataGridDett.FirstDisplayedScrollingRowIndex
            PosDgv1Dett = DataGridDett.CurrentRow.Index
            If MsgBox(S_SicuroCancella, MsgBoxStyle.Question + MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
            On Error Resume Next
            If IsNt(DataGridDett.Rows(DataGridDett.CurrentRow.Index).Cells("numerotransazione").Value) Then Exit Sub
            If IsNt(DataGridDett.Rows(DataGridDett.CurrentRow.Index).Cells("idsede").Value) Then Exit Sub
            ' Same delete as in the check view, using the detail grid's current row.
            tblinput1 = "delete  FROM PartitaDoppia WHERE NumeroTransazione = "
            tblinput1 = tblinput1 & CLng(DataGridDett.Rows(DataGridDett.CurrentRow.Index).Cells("numerotransazione").Value)
            tblinput1 = tblinput1 & " And idsede = "
            tblinput1 = tblinput1 & CLng(DataGridDett.Rows(DataGridDett.CurrentRow.Index).Cells("idsede").Value)
            EseguiSqlComm(tblinput1)
            'rinfresco
            On Error Resume Next
            RidimensionaDett()
        End If
    End Sub

    Private Sub Command8_Click(eventSender As Object, eventArgs As EventArgs) Handles Command8.Click
        EsportaInExcel()
    End Sub
    Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub
        C_Sede = 0
        ' C_Sede is set to zero first, so it stays at zero if the selected value cannot be
        ' converted. The combo text is then set to the display text of the chosen item.
        C_Sede = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)

    End Sub
    Private Sub DataCombo2_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataCombo2.Enter
        With DataCombo2
            ' Selects the whole text on entry so that typing replaces it.
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then Exit Sub
        ' C_Progetto is set to the selected project id. Entering the combo, handled below, resets
        ' it to zero, so the filter is cleared until a new choice is committed.
        C_Progetto = 0
        C_Progetto = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)

    End Sub
    Private Sub DataCombo1_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataCombo1.Enter
        C_Progetto = 0
        With DataCombo1
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataFine_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataFine.Enter
        On Error Resume Next
        If IsNt(DataFine.Text) Then
            ' An empty end date defaults to 31 December of the start date's year. For example, a
            ' start date in year Y gives 31 December of Y.
            DataFine.Text = DateSerial(Year(CDate(DataInizio.Text)), 12, 31)
        End If
        With DataFine
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Datafine_KeyPress(eventSender As Object,
                                  eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Cancel As Boolean
        ' Only the Enter key (13) triggers validation. Any other key passes through unchanged.
        If KeyAscii = 13 Then
            If IsNt(DataFine.Text) Then
                GoTo a
            End If
            Val_Data = DataFine.Text
            ' Formatta_data works on Val_Data and reports through Cancel. When Cancel comes back
            ' true, the value it produced is written back into DataFine.
            Formatta_data(Val_Data, Cancel)
            If Cancel = True Then
                ' An empty start date takes the end date, so the comparison below has two dates to
                ' check.
                If IsNt(DataInizio.Text) Then DataInizio.Text = DataFine.Text
                DataFine.Text = Val_Data
                ' When the end date comes before the start date, focus moves to the start field so
                ' the user can correct it.
                If CDate(DataFine.Text) < CDate(DataInizio.Text) Then
                    DataInizio.Focus()
                Else
                End If

            Else

            End If
        Else

        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        ' The key is marked as handled only when its code is zero, which suppresses the character.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
a:
        Exit Sub
    End Sub

    Private Sub DataGridContollo_DoubleClick(eventSender As Object, eventArgs As EventArgs) _
        Handles DataGridContollo.DoubleClick
        If IsNt(DataGridContollo.Rows.Count) Then Exit Sub
        On Error Resume Next
        PosStart1 = DataGridContollo.FirstDisplayedScrollingRowIndex
        ' The scroll and row position are kept before the view changes to the detail grid.
        PosDgv1 = DataGridContollo.CurrentRow.Index
        If Not IsNt(DataGridContollo.Rows.Count) Then
            ' The drill-down runs only when the row has both an origin transaction number and an
            ' origin site.
            If Not IsNt(DataGridContollo.Rows(DataGridContollo.CurrentRow.Index).Cells(
                           "Numerotransazioneorigine").Value) And Not IsNt(DataGridContollo.Rows(
                           DataGridContollo.CurrentRow.Index).Cells("idsedeorigine").Value) Then
                N_transizione = DataGridContollo.Rows(DataGridContollo.CurrentRow.Index).Cells(
                                "Numerotransazioneorigine").Value
                Sede_Passaggio = DataGridContollo.Rows(DataGridContollo.CurrentRow.Index).Cells(
                                 "idsedeorigine").Value
                ' The origin site becomes the current site, and the site combo shows its city read
                ' from elencosedi.
                C_Sede = Sede_Passaggio
                DataCombo2.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
                Check3.CheckState = CheckState.Checked

                ' The detail option is checked and the other two are cleared. Button1_Click then
                ' loads the detail for that transaction number.
                Numerotransazione.Text = N_transizione
                Check3.CheckState = CheckState.Checked
                Check1.CheckState = CheckState.Unchecked
                Check2.CheckState = CheckState.Unchecked
                Button1_Click(Me, eventArgs)

            End If
        End If


    End Sub
End Class
