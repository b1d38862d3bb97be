' Form that lets the user pick an account, with an optional site and project, choose an origin and
' a destination currency, get or type the exchange rate between them, write that rate into the
' grid table, and export the grid to Excel. The handlers share module-level ids (C_Conto, C_Sede,
' C_Progetto, C_ValutaOr, C_ValutaDest): SelectionChangeCommitted handlers set them, the Delete
' key resets them to 0, and Enter handlers read them to build lists and texts. The Enter key moves
' focus from account to project, and from origin to destination, rate and Button1GV. Confirming
' the rate runs two UPDATEs on the table named by NomeTabellaGv, then RidimensionaGV.
Partial Friend Class ChiusuraC_PAtrimonialiACurr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter (13) on the origin currency moves on to the destination list; Handled stops the combo
    ''' from processing the key itself.
    ''' </summary>
    Private Sub DcOr_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCOr.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            e.Handled = True
            DcDest.Focus()
        End If
    End Sub
    Private Sub DcOr_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCOr.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' Rebuilds the destination list each time it gets focus, so it follows the current account,
    ''' site, project and origin. It does nothing without an account, and DBNull currency ids become
    ''' 0 so the SQL concatenation still yields a number.
    ''' </summary>
    Private Sub DcDest_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcDest.Enter
        If IsNt(C_Conto) Then Exit Sub
        If IsDBNull(C_ValutaOr) Then C_ValutaOr = 0
        If IsDBNull(C_ValutaDest) Then C_ValutaDest = 0
        sql = "SELECT  "
        sql = sql & vbCrLf & " V.id "
        sql = sql & vbCrLf & ", V.descrizione "
        sql = sql & vbCrLf & " From valute V"
        sql = sql & vbCrLf & " INNER JOIN Partitadoppia P on P.idValuta = V.id"
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " (( P.idconto = " & C_Conto
        ' A posting matches the site when it is either its competence site or its administrative
        ' site.
        If Not IsNt(C_Sede) Then
            'Sedi Di competenza Estere
            sql = sql & vbCrLf & " AND (P.idSedecompetenza =" & C_Sede
            sql = sql & vbCrLf & " OR P.idSedeAmm =" & C_Sede & ")"
        End If
        ' The inner P shadows the outer alias, so this keeps a currency when any posting for the
        ' project uses it, whatever its account.
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " AND exists (Select idValuta from Partitadoppia P"
            sql = sql & vbCrLf & " Where idValuta= V.id and  P.idProgettorendiconto =" & C_Progetto
            sql = sql & vbCrLf & ")"
        End If
        ' Currency id 1001 is always offered, outside the account, site and project filters, but
        ' the origin currency is still removed by the next condition.
        sql = sql & vbCrLf & ") OR  V.id = 1001) "
        sql = sql & vbCrLf & " And not V.id = " & C_ValutaOr
        ' The join gives one row per posting; grouping reduces it to one row per currency.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " V.id "
        sql = sql & vbCrLf & ", V.descrizione "
        sql = sql & vbCrLf & " ORDER BY V.descrizione"
        CaricaCB(DcDest, sql, "descrizione", "id")
        ' Restores the description of the stored destination after the reload and selects it, so
        ' typing replaces it.
        DcDest.Text = CaricaValore("valute", "descrizione", "id", C_ValutaDest)
        With DcDest
            .Select(0, Len(DcDest.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter is swallowed in every case, but focus moves to the rate only once an origin currency
    ''' is set.
    ''' </summary>
    Private Sub DcDest_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcDest.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            e.Handled = True
            If IsNt(C_ValutaOr) Then Exit Sub

            TassoCambio.Focus()
        End If


    End Sub
    ''' <summary>
    ''' Proposes a rate only when both currencies are set and the box is empty; a rate already typed
    ''' is kept. The date comes from converting the DataFine text.
    ''' </summary>
    Private Sub TassoCambio_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TassoCambio.Enter
        Dim dataritorno As Date
        If IsNt(C_ValutaOr) Then Exit Sub
        If IsNt(C_ValutaDest) Then Exit Sub
        C_ValutaReport = F_ValutaReport(C_Progetto)
        dataritorno = DataFine.Text
        If IsNt(TassoCambio.Text) Then
            ' When the report currency is 1001 or V_vellalor is False, rates come from the month
            ' and year of the end date. Otherwise they come from TassoUn for the exact date.
            If C_ValutaReport = 1001 Or V_vellalor = False Then
                C_tassoOrGV = 0
                ' The rate functions receive the currency description shown in the combo, not its
                ' id.
                C_tassoOrGV = F_TassoInforEuroP(DCOr.Text, Month(dataritorno), Year(dataritorno))
                C_tassoDes = 0
                C_tassoDes = F_TassoInforEuroP(DcDest.Text, Month(dataritorno), Year(dataritorno))
                ' A missing rate counts as 1. The proposed rate is origin over destination, for
                ' example 1.2 / 0.8 = 1.5, shown with six decimals.
                If IsNt(C_tassoOrGV) Then C_tassoOrGV = 1
                If IsNt(C_tassoDes) Then C_tassoDes = 1
                TassoCambio.Text = FormatNumber(C_tassoOrGV / C_tassoDes, 6)
            Else
                C_tassoOrGV = 0
                C_tassoOrGV = TassoUn(DCOr.Text, dataritorno)
                C_tassoDes = 0
                C_tassoDes = TassoUn(DcDest.Text, dataritorno)
                If IsNt(C_tassoOrGV) Then C_tassoOrGV = 1
                If IsNt(C_tassoDes) Then C_tassoDes = 1
                TassoCambio.Text = FormatNumber(C_tassoOrGV / C_tassoDes, 6)
            End If
            TassoCambio.Text = FormatNumber(C_tassoOrGV / C_tassoDes, 6)
        End If
        ' Selects the whole rate so the user can overwrite it directly.
        With TassoCambio
            .Select(0, Len(TassoCambio.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter normalises the rate to six decimals, turns non-numeric text into 0, and stores it.
    ''' </summary>
    Private Sub TassoCambio_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TassoCambio.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            e.Handled = True
            If IsNumeric(TassoCambio.Text) Then
                Dim num2 As String
                num2 = TassoCambio.Text
                TassoCambio.Text = FormatNumber(num2, 6)
            Else
                TassoCambio.Text = FormatNumber(0, 6)
            End If

            Dim newname As String
            newname = TassoCambio.Text
            ' Makes a SQL numeric literal from text formatted with dot grouping and a decimal
            ' comma: "1.234,567890" becomes "1234.567890".
            newname = Replace(newname, ".", "")
            newname = Replace(newname, ",", ".")

            ' aggiorno riga xche vengono divise in due
            ' dal conto marcato al ''
            sql = "UPDATE  " & NomeTabellaGv & "  SET"
            ' First resets TassoReport to 1 on every row with this destination, whatever its
            ' origin, then sets the rate only on the origin/destination pair. The order matters:
            ' run the other way round, the reset would overwrite the new rate.
            sql = sql & vbCrLf & " TassoReport =  1"
            sql = sql & vbCrLf & "WHERE"
            sql = sql & vbCrLf & " IdValutaDest = " & C_ValutaDest
            cn.Execute(sql)

            sql = "UPDATE  " & NomeTabellaGv & "  SET"
            sql = sql & vbCrLf & " TassoReport =  " & newname
            sql = sql & vbCrLf & "WHERE"
            sql = sql & vbCrLf & " IdValuta = " & C_ValutaOr
            sql = sql & vbCrLf & "AND IdValutaDest = " & C_ValutaDest
            cn.Execute(sql)
            ' Refreshes the grid layout after the update, then moves focus to the reload button.
            RidimensionaGV()
            Button1GV.Focus()

        End If


    End Sub
    ''' <summary>
    ''' Re-displays both currency descriptions from the stored ids before reloading the grid through
    ''' CaricaChiusureNEWGV; nothing happens without an account.
    ''' </summary>
    Private Sub Button1GV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1GV.Click
        If IsNt(C_Conto) Then Exit Sub
        DCOr.Text = CaricaValore("valute", "descrizione", "id", C_ValutaOr)
        DcDest.Text = CaricaValore("valute", "descrizione", "id", C_ValutaDest)
        CaricaChiusureNEWGV()
    End Sub
    Private Sub DCOr_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCOr.KeyUp
        ' Delete (46) clears both the stored origin id and its text.
        If e.KeyValue = 46 Then 'canc
            '    key sur Canc
            C_ValutaOr = 0
            DCOr.Text = ""
        Else

        End If
    End Sub
    Private Sub DcDest_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DcDest.KeyUp
        If e.KeyValue = 46 Then 'canc
            '    key sur Canc
            C_ValutaDest = 0
            DcDest.Text = ""
        Else

        End If
    End Sub
    Private Sub DcProgettoL_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DcProgettoL.KeyUp
        If e.KeyValue = 46 Then 'canc
            '    key sur Canc
            C_Progetto = 0
            DcProgettoL.Text = ""
        Else

        End If
    End Sub

    Private Sub DcDest_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcDest.SelectionChangeCommitted
        ' Stores the chosen destination id. DBNull or Nothing selections are ignored, and an error
        ' in the assignment ends the handler without a message.
        If DcDest.SelectedValue Is System.DBNull.Value Then Exit Sub
        If DcDest.SelectedValue Is Nothing Then Exit Sub
        On Error GoTo Err_Renamed
        C_ValutaDest = DcDest.SelectedValue
        DcDest.Text = DcDest.GetItemText(DcDest.SelectedItem)

        If IsNt(C_ValutaOr) Then Exit Sub

        Exit Sub
Err_Renamed:
    End Sub
    Private Sub DCOr_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCOr.SelectionChangeCommitted
        ' Same pattern for the origin currency: stores the id and shows the item text.
        If DCOr.SelectedValue Is System.DBNull.Value Then Exit Sub
        If DCOr.SelectedValue Is Nothing Then Exit Sub
        On Error GoTo Err_Renamed

        C_ValutaOr = DCOr.SelectedValue
        DCOr.Text = DCOr.GetItemText(DCOr.SelectedItem)
        If IsNt(C_ValutaOr) Then Exit Sub

        Exit Sub
Err_Renamed:
    End Sub
    ''' <summary>
    ''' Pastes every grid cell through the clipboard into sheet ExpForm of a workbook in the temp
    ''' folder, autofits rows and columns, deletes the first pasted column, then saves under the
    ''' given name.
    ''' </summary>
    Private Sub Button8GV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8GV.Click
        Dim NomeFile As String
        If DataGridGV Is Nothing Then Exit Sub
        NomeFile = NomeFolderTemp & "\ExpForm.xlsx"
        GetExcel(NomeFile)
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
        'Applico il Formato ai dati
        DataGridGV.SelectAll()
        ' Overwrites whatever the user had on the clipboard.
        Clipboard.SetDataObject(DataGridGV.GetClipboardContent)
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.[Select]()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
        SalvaXls("GiroContiChiusureValuta")
    End Sub
    ''' <summary>
    ''' Resets the shared transaction, site and grid-row counters to 0 before closing, so the next
    ''' opening starts clean.
    ''' </summary>
    Private Sub Button4GV_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button4GV.Click
        N_transizione = 0
        Sede_Passaggio = 0
        N_RigaGV = 0
        Me.Close()
    End Sub
    Private Sub DCBItem_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCBItem.KeyUp
        If e.KeyValue = 46 Then 'canc
            '    key sur Canc
            C_Conto = 0
            DCBItem.Text = ""
        ElseIf e.KeyValue = 120 Then 'F9
            If Not IsNt(DCBItem.Text) Then
                ' Lists accounts with idmastro 2 or 3 whose code or name contains the text (quotes
                ' doubled), leaving out the special accounts returned by these functions and
                ' keeping only accounts with postings after the balance date.
                sql = "SELECT     P.IdConto, P.ContoReport + ' ' + P.NomeConto AS nomeconto"
                sql = sql & vbCrLf & " FROM        conti AS P "
                sql = sql & vbCrLf & " where idmastro between 2 and 3"
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " ContoReport like '%" & Replace(DCBItem.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " OR NomeConto like '%" & Replace(DCBItem.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " and NOT ("
                sql = sql & vbCrLf & " P.IDConto =  " & F_ContoInvii()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfers()
                sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoCreditiDonor()
                sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoCreditiDonorLoco()
                sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoProventiDonor()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoPrestitiAProgetti()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiDaloco()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiTraloco()
                sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoIntroiti()
                sql = sql & vbCrLf & " ) "
                sql = sql & vbCrLf & " AND Exists (select idconto from Partitadoppia pp where idconto = p.idconto"
                sql = sql & vbCrLf & "              and PP.Datatransazione > " & StringaData(Id_DataBilancio) & ")"
                sql = sql & vbCrLf & " order by  P.ContoReport + ' ' + P.NomeConto"
                CaricaCB(DCBItem, sql, "nomeconto", "IdConto")
            End If
            ' After loading the list, the id and text are cleared so the user must pick an entry;
            ' this also runs when the text was empty.
            C_Conto = 0
            DCBItem.Text = ""
        Else

        End If
    End Sub
    Private Sub DCBitem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is System.DBNull.Value Then Exit Sub
        If DCBItem.SelectedValue Is Nothing Then Exit Sub
        ' On error the message is shown and execution resumes at the next statement, so focus can
        ' still move to the project.
        On Error GoTo Err_Renamed
        C_Conto = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        If IsNt(C_Conto) Then Exit Sub
        DcProgettoL.Focus()
        Exit Sub
Err_Renamed:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Private Sub DCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        ' Errors are ignored; the box shows the stored account as name plus code, or the prompt
        ' "Seleziona" when none is set.
        On Error Resume Next

        If Not IsNt(C_Conto) Then
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        Else
            DCBItem.Text = "Seleziona"
        End If
        DCBItem.Select(0, Len(DCBItem.Text))
    End Sub
    Private Sub DCBitem_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        ' Enter or Tab without an account is swallowed and focus stays; with an account, focus
        ' moves to the project.
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            If IsNt(C_Conto) Then
                eventArgs.Handled = True
                Exit Sub
            End If
            If Not IsNt(C_Conto) Then

                DcProgettoL.Focus()
            End If
        End If
    End Sub
    Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
        ' Enter re-displays the stored site's city, then jumps to the end date.
        If Asc(eventArgs.KeyChar) = 13 Then
            If Not IsNt(C_Sede) Then
                DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
            End If
            DataFine.Focus()
        End If
    End Sub
    Private Sub DCSede_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCSede.KeyUp
        If e.KeyValue = 46 Then 'canc
            '    key sur Canc
            C_Sede = 0
            DCSede.Text = ""
        Else

        End If
    End Sub
    Private Sub DCSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted
        ' Only Nothing is filtered out here; the id is stored, its city is shown, and focus goes
        ' to the start date.
        If DCSede.SelectedValue Is Nothing Then Exit Sub

        C_Sede = DCSede.SelectedValue
        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)

        If Not IsNt(C_Sede) Then
            DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)

            DataInizio.Focus()
        End If


    End Sub
    Private Sub DCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter
        ' Selects the current text on entry so typing replaces it.
        With DCSede
            .Select(0, Len(DCSede.Text))
        End With
    End Sub
End Class
