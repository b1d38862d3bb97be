' Lets the user correct an asset record by filling combo boxes and fields whose choices are kept
' in shared variables such as C_Conto, C_ContoQuota, C_ContoQuotaAmm, C_Progetto, C_ProgettoAmm,
' C_Conservazione and C_Procedura. Each combo follows the same pattern: Enter turns an empty id
' into 0, shows that id's text and selects it all. SelectionChangeCommitted copies SelectedValue
' into the shared id, reshows its text and moves focus to the next field. Pressing Enter moves
' focus on only if the id is already set. Leaving Euro picks the acquisition procedure from the
' amount, a date and the project's financier. Closing the form zeroes the passing-state ids before
' Back_Form runs.
Partial Friend Class CespitiCorrezione
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Works out C_Procedura from the typed amount as soon as the user leaves the Euro box, and
    ''' shows its description in DcProcAcq.
    ''' </summary>
    Private Sub Euro_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Euro.Leave
        Dim Appoggio As Date

        ' An empty amount leaves C_Procedura and DcProcAcq untouched.
        If IsNt(Euro.Text) = True Then Exit Sub

        ' The dates are tried in a fixed order: procedure date, transaction date, installation
        ' date, purchase date. The first one filled wins, and DateSerial rebuilds it from its
        ' year, month and day parts.
        If IsNt(DataInProcedura.Text) = False Then
            Appoggio = DateSerial(Year(DataInProcedura.Text), Month(DataInProcedura.Text), Microsoft.VisualBasic.DateAndTime.Day(DataInProcedura.Text))
        ElseIf IsNt(DataTransazione.Text) = False Then
            Appoggio = DateSerial(Year(DataTransazione.Text), Month(DataTransazione.Text), Microsoft.VisualBasic.DateAndTime.Day(DataTransazione.Text))
        ElseIf IsNt(DataInstallazione.Text) = False Then
            Appoggio = DateSerial(Year(DataInstallazione.Text), Month(DataInstallazione.Text), Microsoft.VisualBasic.DateAndTime.Day(DataInstallazione.Text))
        ElseIf IsNt(DataAcquisto.Text) = False Then
            Appoggio = DateSerial(Year(DataAcquisto.Text), Month(DataAcquisto.Text), Microsoft.VisualBasic.DateAndTime.Day(DataAcquisto.Text))
        End If
        ' If no date box had text, Appoggio keeps its default Date value, and this IsNt test
        ' decides whether Today is used instead.
        If IsNt(Appoggio) = False Then
            ' F_Procedura takes the amount text, the currency label "Euro", the chosen date, 1 and
            ' the financier reached from C_Progetto through F_IdFinanziatore and then
            ' F_Finanziatore.
            C_Procedura = F_Procedura(Euro.Text, "Euro", Appoggio, 1, F_Finanziatore(F_IdFinanziatore(C_Progetto)))
        Else
            C_Procedura = F_Procedura(Euro.Text, "Euro", Today, 1, F_Finanziatore(F_IdFinanziatore(C_Progetto)))
        End If
        ' When no procedure comes back, a fixed error text is put in DcProcAcq instead of a
        ' description.
        If IsNt(C_Procedura) = False Then
            DcProcAcq.Text = CaricaValore("CespitiProceduraAcquisti", "Descrizione", "ID", C_Procedura)
        Else
            DcProcAcq.Text = "Parametri valore, Valuta o data errati"
        End If

    End Sub

    ''' <summary>
    ''' Cancel is read and written back unchanged, so closing is never stopped here; the handler
    ''' only clears the shared ids.
    ''' </summary>
    Private Sub CespitiCorrezione_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim CloseReason As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        Id_Cespite = 0
        Sede_Passaggio = 0
        N_transizione = 0
        eventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Clears the same ids again, plus Id_Transferhq, before Back_Form runs. The repeated
    ''' assignments have no further effect.
    ''' </summary>
    Private Sub CespitiCorrezione_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Id_Cespite = 0
        N_transizione = 0
        Sede_Passaggio = 0
        N_transizione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0
        Back_Form()
    End Sub

    ''' <summary>
    ''' Options 10, 11 and 12 act as one exclusive group. Unchecking the other two fires their
    ''' handlers, but with Checked false they do nothing. The late-bound eventSender.Checked needs
    ''' Option Strict Off.
    ''' </summary>
    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False

            ' Reloads the account list for the option now chosen.
            CaricaDcBItem()
        End If
    End Sub

    Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option12.Checked = False

            CaricaDcBItem()
        End If
    End Sub

    Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option11.Checked = False

            CaricaDcBItem()
        End If
    End Sub

    ''' <summary>
    ''' Options 13, 14 and 15 form a second exclusive group that drives the depreciation account
    ''' list through CaricaDcBItemAmm.
    ''' </summary>
    Private Sub Option13_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option13.CheckedChanged
        If eventSender.Checked Then
            Option14.Checked = False
            Option15.Checked = False

            CaricaDcBItemAmm()
        End If
    End Sub

    Private Sub Option14_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option14.CheckedChanged
        If eventSender.Checked Then
            Option13.Checked = False
            Option15.Checked = False

            CaricaDcBItemAmm()
        End If
    End Sub

    Private Sub Option15_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option15.CheckedChanged
        If eventSender.Checked Then
            Option13.Checked = False
            Option14.Checked = False


            CaricaDcBItemAmm()
        End If
    End Sub

    ''' <summary>
    ''' Stores the picked account in C_Conto and, for qualifying projects, fills the fund and quota
    ''' accounts as well.
    ''' </summary>
    Private Sub DCBItem_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then Exit Sub

        C_Conto = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)


        If IsNt(C_Conto) = False Then
            If IsNt(C_Progetto) = False Then
                ' Only project ids above 10000001 get this automatic pairing. For example,
                ' 10000002 takes the fund account from Id_ContoRecupero and the quota account from
                ' C_Conto, while 10000001 leaves both as they were.
                If C_Progetto > 10000001 Then
                    C_ContoFondo = Id_ContoRecupero()
                    C_ContoQuota = C_Conto
                    DcBItemFondo0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoFondo)

                    DcBItemQuota0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoQuota)
                End If
            End If


            ' Focus moves to the fund account whether or not the pairing ran.
            DcBItemFondo0.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the account list each time the box is entered, so it always matches the option
    ''' checked in group 10–12.
    ''' </summary>
    Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter

        If IsNt(C_Conto) = True Then
            C_Conto = 0
        End If
        CaricaDcBItem()
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

        With DCBItem
            ' Selecting the whole text lets typing replace the shown account at once.
            .Select(0, Len(.Text))
        End With
    End Sub


    ''' <summary>
    ''' Repeats the pairing from SelectionChangeCommitted, but uses the C_Conto already stored, not
    ''' the combo's current item. A change to one path must be copied to the other.
    ''' </summary>
    Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        If (e.KeyChar = ChrW(System.Windows.Forms.Keys.Enter)) Then
            If IsNt(C_Conto) = False Then
                If IsNt(C_Progetto) = False Then
                    If C_Progetto > 10000001 Then
                        C_ContoFondo = Id_ContoRecupero()
                        C_ContoQuota = C_Conto
                        DcBItemFondo0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoFondo)

                        DcBItemQuota0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoQuota)
                    End If
                End If


                DcBItemFondo0.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Stores the quota account in C_ContoQuota and sends focus to the currency box.
    ''' </summary>
    Private Sub DcBItemQuota0_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcBItemQuota0.SelectionChangeCommitted

        If DcBItemQuota0.SelectedValue Is Nothing Then Exit Sub

        C_ContoQuota = DcBItemQuota0.SelectedValue
        DcBItemQuota0.Text = DcBItemQuota0.GetItemText(DcBItemQuota0.SelectedItem)

        If IsNt(C_ContoQuota) = False Then
            DcBItemQuota0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoQuota)

            DCValute.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Unlike DCBItem, the list is not reloaded here; only the text for the current id is shown.
    ''' </summary>
    Private Sub DcBItemQuota0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBItemQuota0.Enter
        If IsNt(C_ContoQuota) = True Then
            C_ContoQuota = 0
        End If
        DcBItemQuota0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoQuota)

        With DcBItemQuota0
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub DcBItemQuota0_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBItemQuota0.KeyPress
        If (e.KeyChar = ChrW(System.Windows.Forms.Keys.Enter)) Then
            If IsNt(C_ContoQuota) = False Then


                DCValute.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the depreciation quota account in C_ContoQuotaAmm and then moves focus on to DataAmm.
    ''' </summary>
    Private Sub DcBItemQuota1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcBItemQuota1.SelectionChangeCommitted

        If DcBItemQuota1.SelectedValue Is Nothing Then Exit Sub

        C_ContoQuotaAmm = DcBItemQuota1.SelectedValue
        DcBItemQuota1.Text = DcBItemQuota1.GetItemText(DcBItemQuota1.SelectedItem)

        If IsNt(C_ContoQuotaAmm) = False Then
            DcBItemQuota1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoQuotaAmm)

            DataAmm.Focus()
        End If


    End Sub

    Private Sub DcBItemQuota1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBItemQuota1.Enter
        If IsNt(C_ContoQuotaAmm) = True Then
            C_ContoQuotaAmm = 0
        End If
        DcBItemQuota1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoQuotaAmm)

        With DcBItemQuota1
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' On Enter the text is refreshed from C_ContoQuotaAmm before focus moves, which
    ''' DcBItemQuota0_KeyPress does not do.
    ''' </summary>
    Private Sub DcBItemQuota1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBItemQuota1.KeyPress
        If (e.KeyChar = ChrW(System.Windows.Forms.Keys.Enter)) Then

            If IsNt(C_ContoQuotaAmm) = False Then


                DcBItemQuota1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoQuotaAmm)

                DataAmm.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the condition id in C_Conservazione and shows its Descrizione from
    ''' CespitiConservazione.
    ''' </summary>
    Private Sub DcConservazione_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCConservazione.SelectionChangeCommitted
        If DCConservazione.SelectedValue Is Nothing Then Exit Sub
        C_Conservazione = DCConservazione.SelectedValue
        DCConservazione.Text = DCConservazione.GetItemText(DCConservazione.SelectedItem)

        If IsNt(C_Conservazione) = False Then
            DCConservazione.Text = CaricaValore("CespitiConservazione", "Descrizione", "ID", C_Conservazione)

            DataInstallazione.Focus()
        End If
    End Sub

    ''' <summary>
    ''' No id reset or list reload happens here; only the current text is selected.
    ''' </summary>
    Private Sub DcConservazione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCConservazione.Enter

        With DCConservazione
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DcConservazione_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCConservazione.KeyPress
        If (e.KeyChar = ChrW(System.Windows.Forms.Keys.Enter)) Then


            If IsNt(C_Conservazione) = False Then


                DCConservazione.Text = CaricaValore("CespitiConservazione", "Descrizione", "ID", C_Conservazione)

                DataInstallazione.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills both project combos with the same list of open projects (chiuso 0 or null), then shows
    ''' the titles for C_Progetto and C_ProgettoAmm.
    ''' </summary>
    Private Sub CaricaDcProgettiL()
        ' Empty project ids become 0 before they are used as lookup keys.
        If IsNt(C_Progetto) = True Then C_Progetto = 0
        If IsNt(C_ProgettoAmm) = True Then C_ProgettoAmm = 0
        sql = "Select id,titolobreve from progetti  where (chiuso=0 or chiuso is null ) order by titolobreve"

        CaricaCB(DcProgettoL1, sql, "TitoloBreve", "id")
        CaricaCB(DcProgettoL0, sql, "TitoloBreve", "id")
        ' From here on, a runtime error in either title lookup is skipped, so that combo simply
        ' keeps the text it had.
        On Error Resume Next
        On Error Resume Next
        DcProgettoL0.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)

        DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoAmm)

    End Sub

    ''' <summary>
    ''' Stores the main project in C_Progetto. That value also decides account pairing in DCBItem
    ''' and the financier used when Euro is left.
    ''' </summary>
    Private Sub DcProgettoL0_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcProgettoL0.SelectionChangeCommitted
        If DcProgettoL0.SelectedValue Is Nothing Then Exit Sub
        C_Progetto = DcProgettoL0.SelectedValue
        DcProgettoL0.Text = DcProgettoL0.GetItemText(DcProgettoL0.SelectedItem)

        If IsNt(C_Progetto) = False Then
            DcProgettoL0.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)

            DCSede.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Shows the title for C_Progetto, with 0 standing for no project.
    ''' </summary>
    Private Sub DcProgettoL0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL0.Enter
        If IsNt(C_Progetto) = True Then
            C_Progetto = 0
        End If
        DcProgettoL0.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)

        With DcProgettoL0
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub DcProgettoL0_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL0.KeyPress
        If (e.KeyChar = ChrW(System.Windows.Forms.Keys.Enter)) Then
            If IsNt(C_Progetto) = False Then

                DCSede.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' F8 narrows both project lists to open projects whose short title contains the typed text. F9
    ''' reloads every project, closed ones included.
    ''' </summary>
    Private Sub DcProgettoL0_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgettoL0.KeyUp

        ' eventArgs.Shift = 0 holds only when Shift is not pressed, so Shift+F8 and Shift+F9 are
        ' ignored.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then

            sql = "Select id,titolobreve from progetti"

            ' The base query has no where clause, so this test always appends " where " before the
            ' title filter.
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If

            ' Typing "Rio" gives titolobreve like '%Rio%'. The typed text goes through
            ' Controlla_Likestringa before being put in the pattern.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgettoL0.Text) & "%' "
            sql = sql & vbCrLf & "  and (chiuso=0 or chiuso is null )  order by titolobreve"

            CaricaCB(DcProgettoL1, sql, "TitoloBreve", "id")
            CaricaCB(DcProgettoL0, sql, "TitoloBreve", "id")

            ' The lists were reloaded, so the title for the stored C_Progetto is shown again and
            ' the typed filter text is replaced.
            DcProgettoL0.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
            With DcProgettoL0
                .Select(0, Len(.Text))
            End With
        End If

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then


            sql = "Select id,titolobreve from progetti"

            ' No chiuso filter here, so closed projects can be picked after F9.
            sql = sql & vbCrLf & "    order by titolobreve"

            CaricaCB(DcProgettoL1, sql, "TitoloBreve", "id")
            CaricaCB(DcProgettoL0, sql, "TitoloBreve", "id")
            On Error Resume Next
            On Error Resume Next
            DcProgettoL0.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)


        End If

    End Sub

    ''' <summary>
    ''' Stores the depreciation project in C_ProgettoAmm and moves focus to Inizio.
    ''' </summary>
    Private Sub DcProgettoL1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcProgettoL1.SelectionChangeCommitted

        If DcProgettoL1.SelectedValue Is Nothing Then Exit Sub

        C_ProgettoAmm = DcProgettoL1.SelectedValue
        DcProgettoL1.Text = DcProgettoL1.GetItemText(DcProgettoL1.SelectedItem)

        If IsNt(C_ProgettoAmm) = False Then
            DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoAmm)

            Inizio.Focus()
        End If
    End Sub

    ''' <summary>
    ''' An empty depreciation project defaults to the main project, C_Progetto, the first time the
    ''' box is entered.
    ''' </summary>
    Private Sub DcProgettoL1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL1.Enter
        If IsNt(C_ProgettoAmm) = True Then
            C_ProgettoAmm = C_Progetto
            DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoAmm)
        End If
        With DcProgettoL1
            .Select(0, Len(.Text))
        End With


    End Sub

    Private Sub DcProgettoL1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL1.KeyPress
        If (e.KeyChar = ChrW(System.Windows.Forms.Keys.Enter)) Then


            If IsNt(C_ProgettoAmm) = False Then


                Inizio.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' F8 here only selects the text and filters nothing; F9 reloads the full project list into
    ''' both combos, as in DcProgettoL0.
    ''' </summary>
    Private Sub DcProgettoL1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgettoL1.KeyUp

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            With DcProgettoL1
                .Select(0, Len(.Text))
            End With

        End If

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then


            sql = "Select id,titolobreve from progetti"

            sql = sql & vbCrLf & "    order by titolobreve"

            CaricaCB(DcProgettoL1, sql, "TitoloBreve", "id")
            CaricaCB(DcProgettoL0, sql, "TitoloBreve", "id")
            On Error Resume Next
            On Error Resume Next
            ' Shows the title for C_ProgettoAmm, since the reload may have replaced the combo
            ' text.
            DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoAmm)
        End If
    End Sub


    ''' <summary>
    ''' Loads every site from elencosedi, sorted by city, into DCSede and shows the city for
    ''' C_SedeAmm, using 0 when it is empty.
    ''' </summary>
    Private Sub CaricaDcSedi()
        If IsNt(C_SedeAmm) = True Then
            C_SedeAmm = 0
        End If

        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "

        sql = sql & vbCrLf & " ORDER BY città"

        CaricaCB(DCSede, sql, "Città", "idsede")
        ' An error in the city lookup is skipped, leaving DCSede's text as CaricaCB left it.
        On Error Resume Next
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
    End Sub


End Class
