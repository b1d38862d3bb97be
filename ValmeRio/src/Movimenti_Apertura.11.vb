' Drives a form that deletes the Partitadoppia transactions listed in a per-NomePc work table, and
' filters the grids shown around them. Button1 counts the listed transactions, calls
' SalvaApertureSuperflueCancellate, deletes the matching rows for idsede 1, reloads the grids and
' rebuilds the three R-suffixed lists from partitadoppiaApertureCanc. The filter combo boxes share
' one pattern: committing a selection stores its value in a form-level C_ variable, Enter (and for
' some boxes Tab) refreshes, and Delete without Shift resets the variable to zero. Check1 chooses
' between the balances view (RidimensionaSaldi, DataGridSaldi) and the detail view (Ridimensiona,
' DataGrid1), both for refreshing and for the Excel export. The R-suffixed controls refresh
' through RidimensionaR instead.
Imports adodb
Partial Friend Class Movimenti_Apertura
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Runs the deletion and then rebuilds every view that depends on it, so the order is count,
    ''' save, delete, reload grids, rebuild R lists, restore R texts, refresh.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim ncp As Integer
        Dim S_Euro As Double
        Dim ric As ADODB.Recordset

        ' The text is converted to Double implicitly, so empty or non-numeric text exits first.
        If Not IsNumeric(S_EuroSel.Text) Then Exit Sub
        S_Euro = S_EuroSel.Text
        ' The handler goes on only when IsNothing.IsNt returns True for the converted amount.
        ' Otherwise it ends before anything is counted or deleted.
        If Not IsNothing.IsNt(S_Euro) Then
            Exit Sub
        End If

        ncp = 0

        sql = "Select Count(numeroTransazione) AS C  "
        ' The work table's name carries NomePc as a suffix, so the count reads only the list built
        ' under the current NomePc value.
        sql = sql & vbCrLf & "FROM TABApertureDaCancellare" & NomePc
        ric = rrcd0
        ric.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' A Count query normally yields one row. This guard still closes the recordset and stops
        ' without deleting if none comes back.
        If ric.EOF Then
            ric.Close()
            Exit Sub
        End If
        ncp = ric.Fields(0).Value
        ric.Close()
        ric = Nothing
        ' It is called before the DELETE below, so it runs while Partitadoppia still holds the
        ' transactions that are about to be removed.
        Controlla_primanota.SalvaApertureSuperflueCancellate(Funzioni_datadefinitiva.Id_DataEsercizio)
        ' A row is removed only if its transaction number appears in the per-NomePc list and its
        ' idsede is 1. Rows of the same transaction under any other idsede stay.
        sql = "DELETE FROM    Partitadoppia "
        sql = sql & vbCrLf & "where " &
            "exists (Select NumeroTransazione FROM   TABApertureDaCancellare" & NomePc & " " &
            vbCrLf & "where numeroTransazione = partitadoppia.numeroTransazione ) " &
                "and idsede = 1"

        cn.Execute(sql)
        ' Reloads the data after the delete, then reapplies the current filters and sizes to both
        ' views and refreshes the row counts.
        CaricaTabella()
        CaricaTabellaTotali()
        '----------------------------------------------
        Ridimensiona()
        RidimensionaSaldi()
        ContaRigheDopo()
        ContaRighe()
        '---------------------------
        sql = "SELECT id, titolobreve from progetti as V "
        sql = sql & vbCrLf & " inner join partitadoppiaApertureCanc as P " &
            " ON P.Idprogettorendiconto  = V.Id "
        sql = sql & vbCrLf & " WHERE DataTransazione = " & StringaData(Datac)
        sql = sql & vbCrLf & " AND ( EXISTS"
        sql = sql & vbCrLf & "           " &
            "(SELECT NumeroTransazione FROM  partitadoppiaApertureCanc AS B "

        sql = sql & vbCrLf & "               WHERE"
        sql = sql & vbCrLf & "              (B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "                   and B.idsede = P.idsede)"

        ' The three closing parentheses below close this idconto condition, then the inner SELECT,
        ' then the EXISTS group opened earlier. Changing one side without the other breaks the
        ' SQL.
        sql = sql & vbCrLf & "              and (b.idconto = " &
            Id_contoApertura()
        sql = sql & vbCrLf & "          )))   "
        sql = sql & vbCrLf & " group by id, titolobreve "
        sql = sql & vbCrLf & " order by titolobreve "
        CaricaCB(DCProgettoR, sql, "titolobreve", "id")


        ' Lists each contact that has a partitadoppiaApertureCanc row dated Datac once, ordered by
        ' company name.
        sql = "SELECT  "
        sql = sql & vbCrLf & "C.IdContatto"
        sql = sql & vbCrLf & ", NomeSocietà "
        sql = sql & vbCrLf & " From "
        sql = sql & vbCrLf & "" &
           " contatti AS C " &
           "" &
          vbCrLf & " INNER JOIN partitadoppiaApertureCanc AS P " &
           "ON P.IdContatto = C.IdContatto" &
           ""
        sql = sql & vbCrLf & " WHERE DataTransazione = " & StringaData(Datac)
        sql = sql & vbCrLf & " GROUP BY C.IdContatto , NomeSocietà "
        sql = sql & vbCrLf & " ORDER BY NomeSocietà"
        CaricaCB(DcContattoR, sql, "nomesocietà", "idcontatto")

        '-----------------------------

        sql = "SELECT P.IdConto, (C.NomeConto + ' ' + C.ContoReport) AS NomeConto "

        sql = sql & vbCrLf & " FROM " & vbCrLf &
            " partitadoppiaApertureCanc AS P " & vbCrLf &
             " inner JOIN conti " &
             " C ON P.idconto = C.Idconto"

        sql = sql & vbCrLf & " " &
                " WHERE NOT (P.idconto = " &
                Id_contoApertura() & ")"

        sql = sql & vbCrLf & " group by P.IdConto, (C.NomeConto + ' ' + C.ContoReport)"
        sql = sql & vbCrLf & " order by nomeconto"
        CaricaCB(DcContoR, sql, "nomeconto", "idconto")

        ' After the lists are rebuilt, each box's text is set again from the id still held in
        ' C_progettoR, C_ContoR or C_ContattoR, so a filter chosen before the deletion is still
        ' shown.
        DCProgettoR.Text = CaricaValore("progetti", "titolobreve", "id", C_progettoR)
        ' The display expression matches the NomeConto alias built in the account list query, so
        ' the restored text reads the same as a list item.
        DcContoR.Text = CaricaValore("conti", "Nomeconto + ' ' + contoreport", "idconto", C_ContoR)
        DcContattoR.Text = CaricaValore("Contatti", "NomeSocietà", "idContatto", C_ContattoR)

        RidimensionaR()
        MsgBox("Done")
    End Sub
    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
        Close()
    End Sub
    Private Sub Command2_Click()
    End Sub
    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        ' On Yes, every detail filter variable and its box text are cleared, and only the view
        ' that Check1 selects is refreshed. C_progetto is reset here too, but the R-suffixed
        ' filters are left as they are.
        If MsgBox(S_RemoveFilter(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            C_SedeComp = 0

            C_Valuta = 0
            C_Conto = 0
            C_Contatto = 0
            C_SedeComp = 0
            C_SedeAmm = 0
            C_Badge = ""
            Europrelievi.Text = ""
            Europrelievi.Text = ""

            Text1.Text = ""
            Text1.Text = ""
            DCValute.Text = ""

            DcContatto.Text = ""
            DcProgetto.Text = ""
            C_progetto = 0

            DcConto.Text = ""
            DcSedeAmm.Text = ""
            DcSedeComp.Text = ""


            If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                RidimensionaSaldi()
            Else
                Ridimensiona()

            End If
        End If
    End Sub
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        EsportaInExcel()
    End Sub
    ''' <summary>
    ''' The same pattern is used by every filter box that follows. A commit with no SelectedValue is
    ''' ignored. Otherwise the value becomes the filter and the box text is set from the chosen
    ''' item, so text and filter agree before the refresh.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then Exit Sub
        C_progetto = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            RidimensionaSaldi()
        Else
            Ridimensiona()

        End If
    End Sub
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Keys.Enter is 13, so this box refreshes on Enter only. The sede and account boxes also
        ' accept Tab (9).
        If KeyAscii = Keys.Enter Then

            e.Handled = True

            If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                RidimensionaSaldi()
            Else
                Ridimensiona()

            End If
        End If
    End Sub
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' eventArgs.Shift is a Boolean, so after conversion it is 0 when Shift is up and -1 when
        ' Shift is down. The Delete check below therefore ignores Delete pressed with Shift.
        Dim Shift As Short = eventArgs.Shift

        ' Here Delete clears the project filter and refreshes at once. The sede, account and
        ' contact boxes clear their variable on Delete but leave the grid unchanged until the next
        ' refresh.
        If KeyCode = Keys.Delete And Shift = 0 Then

            C_progetto = 0

            If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                RidimensionaSaldi()
            Else
                Ridimensiona()

            End If

        End If
    End Sub
    Private Sub DcSedeComp_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcSedeComp.SelectionChangeCommitted
        If DcSedeComp.SelectedValue Is Nothing Then Exit Sub
        C_SedeComp = DcSedeComp.SelectedValue
        DcSedeComp.Text = DcSedeComp.GetItemText(DcSedeComp.SelectedItem)

        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            RidimensionaSaldi()
        Else
            Ridimensiona()

        End If
    End Sub
    Private Sub DcSedeComp_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSedeComp.Enter

        ' Both conditions are evaluated, because And does not short-circuit. When a project above
        ' 10000001 is set, its sede is filled in from Sede_progetto and focus jumps on to
        ' DcSedeAmm, skipping manual entry here.
        If Not IsNothing.IsNt(C_progetto) And C_progetto > 10000001 Then
            C_SedeComp = Sede_progetto(C_progetto)
            DcSedeComp.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeComp)
            DcSedeAmm.Focus()
        End If
        With DcSedeComp
            ' Selects the whole text on entry, so typing replaces it. The other boxes' Enter
            ' handlers do the same.
            .Select(0, Len(DcSedeComp.Text))
        End With
    End Sub
    Private Sub DcSedeComp_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSedeComp.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            e.Handled = True

            If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                RidimensionaSaldi()
            Else
                Ridimensiona()

            End If
        End If
    End Sub
    Private Sub DcSedeComp_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcSedeComp.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift

        If KeyCode = Keys.Delete And Shift = 0 Then
            C_SedeComp = 0
        End If
    End Sub
    Private Sub DcSedeAmm_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcSedeAmm.SelectionChangeCommitted
        If DcSedeAmm.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmm = DcSedeAmm.SelectedValue
        DcSedeAmm.Text = DcSedeAmm.GetItemText(DcSedeAmm.SelectedItem)

        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            RidimensionaSaldi()
        Else
            Ridimensiona()

        End If
    End Sub
    Private Sub DcSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSedeAmm.Enter
        With DcSedeAmm
            .Select(0, Len(DcSedeAmm.Text))
        End With
    End Sub
    Private Sub DcSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSedeAmm.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            e.Handled = True

            ' Before the refresh, the box text is replaced by the city for the id held in
            ' C_SedeAmm, so typed text that was never committed is overwritten by the stored
            ' filter's name.
            DcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                RidimensionaSaldi()
            Else
                Ridimensiona()

            End If
        End If
    End Sub
    Private Sub DcSedeAmm_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcSedeAmm.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift

        If KeyCode = Keys.Delete And Shift = 0 Then
            C_SedeAmm = 0
        End If
    End Sub
    Private Sub DcConto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcConto.SelectionChangeCommitted
        If DcConto.SelectedValue Is Nothing Then Exit Sub
        C_Conto = DcConto.SelectedValue
        DcConto.Text = DcConto.GetItemText(DcConto.SelectedItem)
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            RidimensionaSaldi()
        Else
            Ridimensiona()

        End If
    End Sub
    Private Sub DcConto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcConto.Enter
        With DcConto
            .Select(0, Len(DcConto.Text))
        End With
    End Sub
    Private Sub DcConto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcConto.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            e.Handled = True

            If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                RidimensionaSaldi()
            Else
                Ridimensiona()

            End If
        End If
    End Sub
    Private Sub DcConto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcConto.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift

        If KeyCode = Keys.Delete And Shift = 0 Then
            C_Conto = 0
        End If
    End Sub
    Private Sub DcBadge_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcBadge.SelectionChangeCommitted
        If DcBadge.SelectedValue Is Nothing Then Exit Sub
        C_Badge = DcBadge.SelectedValue
        DcBadge.Text = DcBadge.GetItemText(DcBadge.SelectedItem)
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            RidimensionaSaldi()
        Else
            Ridimensiona()

        End If
    End Sub
    ''' <summary>
    ''' Entering the box clears the badge filter. It stays empty until a new selection is committed,
    ''' even if the old text is still shown.
    ''' </summary>
    Private Sub DcBadge_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBadge.Enter
        C_Badge = ""
        With DcBadge
            .Select(0, Len(DcBadge.Text))
        End With
    End Sub

    ''' <summary>
    ''' The currency filter always refreshes through Ridimensiona and never through
    ''' RidimensionaSaldi, whatever the state of Check1.
    ''' </summary>
    Private Sub DCValute_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCValute.SelectionChangeCommitted
        If DCValute.SelectedValue Is Nothing Then Exit Sub
        C_Valuta = DCValute.SelectedValue
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
        Ridimensiona()
    End Sub
    Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
        With DCValute
            .Select(0, Len(DCValute.Text))
        End With
    End Sub
    Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = Keys.Enter Then

            e.Handled = True
            Ridimensiona()
        End If
    End Sub
    Private Sub DCValute_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCValute.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift

        ' Unlike most boxes, Delete here clears the currency filter and refreshes at once.
        If Shift = 0 And KeyCode = Keys.Delete Then

            C_Valuta = 0
            Ridimensiona()
        End If
    End Sub
    Private Sub DcContatto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcContatto.SelectionChangeCommitted
        If DcContatto.SelectedValue Is Nothing Then Exit Sub
        C_Contatto = DcContatto.SelectedValue
        DcContatto.Text = DcContatto.GetItemText(DcContatto.SelectedItem)
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            RidimensionaSaldi()
        Else
            Ridimensiona()

        End If
    End Sub
    Private Sub DcContatto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcContatto.Enter
        ' The outer With DcBadge is not used inside. Only DcContatto's text is selected.
        With DcBadge

            With DcContatto
                .Select(0, Len(DcContatto.Text))
            End With
        End With
    End Sub
    Private Sub DcContatto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcContatto.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift

        If KeyCode = Keys.Delete And Shift = 0 Then
            C_Contatto = 0
        End If
    End Sub


    ''' <summary>
    ''' Opens the ExpForm workbook from the temp folder through GetExcel and shows Excel. It then
    ''' copies the whole grid that Check1 selects to the clipboard, pastes it at A1, fits the column
    ''' widths and saves under "Aperture_" plus the year of Id_DataEsercizio.
    ''' </summary>
    Private Sub EsportaInExcel()
        Dim NF As String
        Dim nomefoglio As String

        nomefoglio = NomeFolderTemp & "\ExpForm.xlsx"
        GetExcel(nomefoglio)
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' SelectAll must come before GetClipboardContent, which copies only the selected
            ' cells.
            DataGridSaldi.SelectAll()
            Clipboard.SetDataObject(DataGridSaldi.GetClipboardContent())
        Else
            DataGrid1.SelectAll()
            Clipboard.SetDataObject(DataGrid1.GetClipboardContent())
        End If
        ' Pasting relies on the clipboard content set just above, so nothing may touch the
        ' clipboard between these steps.
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.EntireColumn.AutoFit()
        NF = "Aperture_" & Year(Id_DataEsercizio)
        SalvaXls(NF)

    End Sub
    Private Sub Text1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Enter
        With Text1
            .Select(0, Len(Text1.Text))
        End With
    End Sub

    Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = Keys.Enter Then

            eventArgs.Handled = True

            If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                RidimensionaSaldi()
            Else
                Ridimensiona()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The R-suffixed filters only ever refresh through RidimensionaR. They are the same filters
    ''' whose lists and texts Button1 rebuilds after a deletion.
    ''' </summary>
    Private Sub DcProgettoR_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCProgettoR.SelectionChangeCommitted
        If DCProgettoR.SelectedValue Is Nothing Then Exit Sub
        C_progettoR = DCProgettoR.SelectedValue
        DCProgettoR.Text = DCProgettoR.GetItemText(DCProgettoR.SelectedItem)

        RidimensionaR()

    End Sub
    Private Sub DcProgettoR_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCProgettoR.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = Keys.Enter Then

            e.Handled = True

            RidimensionaR()

        End If
    End Sub
    Private Sub DcProgettoR_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCProgettoR.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift

        ' Delete clears the R project filter and refreshes. The R account and contact boxes only
        ' clear their variable.
        If KeyCode = Keys.Delete And Shift = 0 Then

            C_progettoR = 0

            RidimensionaR()


        End If
    End Sub

    Private Sub DcContoR_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcContoR.SelectionChangeCommitted
        If DcContoR.SelectedValue Is Nothing Then Exit Sub
        C_ContoR = DcContoR.SelectedValue
        DcContoR.Text = DcContoR.GetItemText(DcContoR.SelectedItem)

        RidimensionaR()
    End Sub
    Private Sub DcContoR_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcContoR.Enter
        With DcContoR
            .Select(0, Len(DcContoR.Text))
        End With
    End Sub
    Private Sub DcContoR_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcContoR.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            e.Handled = True

            RidimensionaR()

        End If
    End Sub
    Private Sub DcContoR_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcContoR.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift

        If KeyCode = Keys.Delete And Shift = 0 Then
            C_ContoR = 0
        End If
    End Sub

    Private Sub DcContattoR_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcContattoR.SelectionChangeCommitted
        If DcContattoR.SelectedValue Is Nothing Then Exit Sub
        C_ContattoR = DcContattoR.SelectedValue
        DcContattoR.Text = DcContattoR.GetItemText(DcContattoR.SelectedItem)

        RidimensionaR()
    End Sub
    Private Sub DcContattoR_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcContattoR.Enter
        With DcBadge

            With DcContattoR
                .Select(0, Len(DcContattoR.Text))
            End With
        End With
    End Sub
    Private Sub DcContattoR_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcContattoR.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift

        If KeyCode = Keys.Delete And Shift = 0 Then
            ' Marking the key as handled stops any further KeyUp processing. The filter is reset
            ' without a refresh.
            eventArgs.Handled = True
            C_ContattoR = 0
        End If
    End Sub

    Private Sub EuroprelieviR_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EuroprelieviR.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim ssnp As String
        If KeyAscii = Keys.Enter Then

            eventArgs.Handled = True
            ' Numeric text goes through ControllaVirgola and is shown with two decimals. Any other
            ' text, including empty text, is replaced by zero with two decimals, so the box always
            ' holds a number before RidimensionaR runs.
            If IsNumeric(EuroprelieviR.Text) Then
                ssnp = EuroprelieviR.Text
                ControllaVirgola(ssnp)

                EuroprelieviR.Text = FormatNumber(ssnp, 2)
            Else
                EuroprelieviR.Text = FormatNumber(0, 2)
            End If

            RidimensionaR()
        End If
    End Sub

    Private Sub Text1R_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1R.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = Keys.Enter Then

            eventArgs.Handled = True
            RidimensionaR()
        End If
    End Sub

End Class
