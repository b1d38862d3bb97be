' Handles the date, employee, currency and creditor fields of the pay-slip page. Each handler
' copies the user's choice into shared form fields (PD_Contatto, PD_Val, PD_Conto, BP24_Creditore)
' and, where a row or the whole slip is affected, writes it straight into this PC's TempLggBusta
' table through cn.Execute. Afterwards routines such as BP24Ridimensiona, BP24Calcola_balance,
' BP24BAggiornaBLines or BP24CaricaDcBitem rebuild the grid, totals and account list. Return moves
' focus in a fixed order: document date, then slip date, then employee, then project. In the
' combos, F7, F8 and F9 reload the list with a different filter, and F3 opens the contact registry
' and hides this form.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Windows.Forms

Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes a line from the temporary slip. Only rows whose Ordine cell is 1 pass, and the user
    ''' must confirm. The SQL removes the row whose IdTransazione is held in BP24_Riga, not one read
    ''' from the grid's current row.
    ''' </summary>
    Private Sub BP24Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BP24Command3.Click
        If BP24_DGBustaPaga.CurrentRow Is Nothing Then Exit Sub
        If BP24_DGBustaPaga.Rows(BP24_DGBustaPaga.CurrentRow.Index).Cells("Ordine").Value <> 1 Then
            MsgBox("Si possono modificare solo le Budget Lines dell'emolumento !!!")
            Exit Sub
        End If
        ' The first visible row and the current row index are stored in the shared position fields
        ' before anything is deleted.
        BP24PosStart1 = BP24_DGBustaPaga.FirstDisplayedScrollingRowIndex
        BP24PosDgv1 = 0

        BP24PosDgv1 = BP24_DGBustaPaga.CurrentRow.Index

        If MsgBox(S_SicuroCancella(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub

        If IsNt(BP24_DGBustaPaga.Rows.Count) Then Exit Sub

        'cancellazione della riga del temp selezionata
        On Error Resume Next
        sql = "delete  from TempLggBusta" & NomePc & " where idtransazione=" & BP24_Riga
        cn.Execute(sql)

        On Error Resume Next
        ' Resizing and recalculating after the delete make the grid and balance reflect the
        ' removed line.
        BP24Ridimensiona()
        BP24Calcola_balance()

    End Sub

    Private Sub BP24Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BP24Data.Enter
        ' ViewTabPage13 runs before the text is selected, so a new typed date replaces the whole
        ' old one.
        ViewTabPage13()
        With BP24Data
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub BP24Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BP24Data.KeyPress
        ' Formatta_data rewrites DataFormattata in place and reports success in Esito. On failure
        ' the text is reselected and focus stays here.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Esito As Boolean
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Dim DataFormattata As String = BP24Data.Text
            Formatta_data(DataFormattata, Esito)
            If Esito = False Then
                With BP24Data
                    .Select(0, Len(.Text))
                End With
                Exit Sub
            End If
            BP24Data.Text = DataFormattata
            ' An empty slip date takes the document date as its default.
            If IsNt(BP24DataBusta.Text) Then BP24DataBusta.Text = DataFormattata
            If IsNt(PD_ProgR) = False Then 'se e' stato verificato un progetto deve capire se la data del documento e'
                'congruente col progetto stesso
                If ControllaDate(BP24Data.Text, BP24DataBusta.Text, PD_ProgR, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    BP24Data.Focus()
                    Exit Sub
                End If
            End If
            BP24DataBusta.Focus()
        End If
    End Sub

    Private Sub BP24Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BP24DataBusta.Enter
        On Error Resume Next
        ' Entering the slip date first checks the document date. ControllaDate gets BP24Data.Text
        ' in both positions, so only that date is tested against the project and site.
        If IsDate(BP24Data.Text) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            BP24Data.Focus()
            Exit Sub
        End If

        If ControllaDate(BP24Data.Text, BP24Data.Text, PD_ProgR, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            BP24Data.Focus()
            Exit Sub
        End If
        ' With Option Strict Off the text is compared with Today as a date. An invalid slip date,
        ' or one still equal to today, is replaced by the document date.
        If IsDate(BP24DataBusta.Text) = False Or BP24DataBusta.Text = Today Then
            BP24DataBusta.Text = BP24Data.Text
        End If

        With BP24DataBusta
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub BP24Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BP24DataBusta.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Esito As Boolean

        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Dim DataBustaFormattata As String = BP24DataBusta.Text
            ' Here the slip date is formatted, then both dates are passed to ControllaDate as real
            ' dates.
            Formatta_data(DataBustaFormattata, Esito)
            If Esito = False Then
                BP24DataBusta.Focus()
                Exit Sub
            Else
                BP24DataBusta.Text = DataBustaFormattata
            End If
            If ControllaDate(CDate(BP24Data.Text), CDate(BP24DataBusta.Text), PD_ProgR, Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                BP24Data.Focus()
                Exit Sub
            End If

            'se e' stato verificato un progetto deve capire se la data del documento e'
            'congruente col progetto stesso
            If DataValiditaProgetto(CDate(BP24DataBusta.Text), PD_ProgR) = False Then
                MsgBox(S_NonElDate, MsgBoxStyle.Critical)
            End If
            BP24Frame2.Enabled = True
            BP24_DGBustaPaga.Visible = True
            BP24Dipendente.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub BP24Dipendente_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles BP24Dipendente.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Modifier keys sit in the high word of KeyData. For example, Shift+F8 is 0x10077, and
        ' 0x10077 \ 0x10000 = 1, so only the bare function keys act here.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.F7 And Shift = 0 Then
            ' F7 lists every contact as name plus space plus badge. The text is then restored from
            ' PD_Contatto by looking up the name alone.
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB2(BP24Dipendente, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            BP24Dipendente.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
        End If
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            ' F8 matches the typed text against name, badge or both together.
            ' Controlla_Likestringa processes the text before it is placed inside each LIKE
            ' pattern.
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(BP24Dipendente.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(BP24Dipendente.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(BP24Dipendente.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

            CaricaCB2(BP24Dipendente, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            BP24Dipendente.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
        End If
        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            ' F9 lists only contacts whose IdTipoAnagrafica is 4, 5, 19 or 20.
            sql = sql & vbCrLf & "WHERE IdTipoAnagrafica = 4 OR IdTipoAnagrafica = 5 OR IdTipoAnagrafica = 19 OR IdTipoAnagrafica = 20"
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB2(BP24Dipendente, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            BP24Dipendente.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
        End If
        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
            ' F3 sets BP24_Ripeti and clears Id_Fornitore before the registry form loads and this
            ' form hides.
            BP24_Ripeti = True
            Id_Fornitore = 0
            TreatForms.LoadForm("anagrafica", True)
            Me.Hide()
            Exit Sub
        End If
    End Sub

    Private Sub BP24Dipendente_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles BP24Dipendente.SelectionChangeCommitted
        ' standard con il codice inserito nel temporaneo.
        ' la parte che segue serve per individuare se l'utente ha scelto un contatto o una persona
        If BP24Dipendente.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
        ' The chosen id becomes PD_Contatto, and its registry type is looked up at once for the
        ' checks in BP24Button1_Click.
        PD_Contatto = BP24Dipendente.SelectedValue
        BP24Dipendente.Text = BP24Dipendente.GetItemText(BP24Dipendente.SelectedItem)
        BP24_tipoAnafragifa = F_IdTipoAnagrafica(PD_Contatto)

        'aggiorno il build pages
        cn.Execute("update TempLggBusta" & NomePc & " set IdContatto = " & PD_Contatto & " WHERE IdTipoR =0")

        ' BP24NomeDip is the name passed through Apostrofo, a space, and the slip date, cut to 55
        ' characters. A 50-character name plus a space plus a 10-character date is 61 characters,
        ' so the last 6 characters of the date are dropped.
        BP24NomeDip = CaricaValore("Contatti", "NomeSocietà", "IdContatto", PD_Contatto)
        BP24NomeDip = Apostrofo(BP24NomeDip)
        BP24NomeDip = BP24NomeDip & " " & BP24DataBusta.Text
        BP24NomeDip = Trim(VB.Left(BP24NomeDip, 55))
        ' The account list is reloaded for the new choice before focus moves to the project.
        BP24CaricaDcBitem()
        BP24DcProgetto.Focus()
    End Sub

    Private Sub BP24Dipendente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BP24Dipendente.Enter
        On Error Resume Next
        ' For badge accounts the list already loaded is kept, and only the text is selected.
        If F_UsaBadge(PD_Conto) Then
            BP24Dipendente.SelectionStart = 0
            BP24Dipendente.SelectionLength = Len(BP24Dipendente.Text)
            Exit Sub
        End If
        If Not IsNt(PD_Conto) Then
            'in questo caso entro nel contatto tramite dcprogetto oppure tramite anagrafica scegliendo un conto non contatto

            sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
            ' The F_IdTipo fragment is appended right after "From contatti" with no separator, so
            ' it must carry its own leading space and keywords.
            sql = String.Concat(sql, F_IdTipo(PD_Conto))
            sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
            On Error Resume Next
            CaricaCB2(BP24Dipendente, sql, "nomesocietà", "idcontatto")
            If Not IsNt(PD_Contatto) Then
                'esistono dei contatti
                BP24Dipendente.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_Contatto)
            End If

            ' PD_Conto is copied to Variabile_passaggio, but only when the list was loaded from an
            ' account.
            Variabile_passaggio = PD_Conto
        Else
            'nel caso l'utente prema il bottone right per inserire un nuovo cliente in dcprogetto caso raro
        End If
        With BP24Dipendente
            .SelectionStart = 0
            .SelectionLength = Len(BP24Dipendente.Text)
        End With
    End Sub

    Private Sub BP24Dipendente_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BP24Dipendente.KeyPress
        If Asc(eventArgs.KeyChar) = 13 Then
            eventArgs.Handled = True
            On Error Resume Next
            ' An empty PD_Conto is normalised to 0 before focus moves to the project.
            If IsNt(PD_Conto) Then
                PD_Conto = 0
            End If
            BP24DcProgetto.Focus()
            Exit Sub

        End If

    End Sub

    Private Sub BP24DcValuta_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BP24DcValuta.SelectionChangeCommitted
        'INSERISCE NELLA TABELLA TEMPORANEA IDVALUTA DEL PROGETTO
        If BP24DcValuta.SelectedValue Is Nothing Then Exit Sub
        ' The error label is the very next statement, so an error raised after this point jumps
        ' back to the assignment of PD_Val.
        On Error GoTo Fine
Fine:
        PD_Val = BP24DcValuta.SelectedValue
        BP24DcValuta.Text = BP24DcValuta.GetItemText(BP24DcValuta.SelectedItem)
        ' The update has no WHERE clause, so every row in this PC's temporary table gets the new
        ' currency.
        cn.Execute("update TempLggBusta" & NomePc & " set idValuta = " & PD_Val)
        If Not IsNt(PD_Val) Then
            BP24Button1.Focus()
        End If
    End Sub

    Private Sub BP24DcValuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BP24DcValuta.Enter
        ' Only projects with an id above 10000001 fill these fields. The commercial site comes
        ' from the project, and the administrative site takes the same value only when it is still
        ' empty.
        If Not IsNt(PD_ProgR) And PD_ProgR > 10000001 Then

            Me.Cursor = System.Windows.Forms.Cursors.Default
            On Error Resume Next
            PD_SedeCom = Sede_progetto(PD_ProgR)
            If Not IsNt(PD_SedeCom) Then
                If IsNt(PD_SedeAmm) Then PD_SedeAmm = PD_SedeCom
            End If
            BP24DcValuta.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
            BP24Field.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
            BP24ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
            BP24Dipendente.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_Contatto)
            With BP24DcValuta
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        End If

        ' The cursor is reset whether or not a project was loaded.
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub BP24DcValuta_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BP24DcValuta.KeyPress
        If Asc(e.KeyChar) <> 13 Then Exit Sub
        e.Handled = True
        ' The table is written only when PD_Val is present and numeric. Resizing and the price and
        ' balance recalculation run in every case.
        If IsNt(PD_Val) Or Not IsNumeric(PD_Val) Then
        Else
            cn.Execute("update TempLggBusta" & NomePc & " set idValuta = " & PD_Val)
            If Not IsNt(PD_Val) Then
                BP24Button1.Focus()
            End If
        End If
        BP24Ridimensiona()
        BP24CalcolaPrezzo()
        BP24Calcola_balance()
    End Sub

    Private Sub BP24_DcCreditore_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles BP24_DcCreditore.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' The creditor combo offers only F8, a filtered list, and F9, the full list. Its text is
        ' restored from BP24_Creditore.
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(BP24_DcCreditore.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(BP24_DcCreditore.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(BP24_DcCreditore.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

            CaricaCB2(BP24_DcCreditore, sql, "nomesocietà", "idcontatto")
            On Error Resume Next

            BP24_DcCreditore.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", BP24_Creditore)
        End If
        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB2(BP24_DcCreditore, sql, "nomesocietà", "idcontatto")
            On Error Resume Next

            BP24_DcCreditore.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", BP24_Creditore)

            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        ' F3 opens the registry just as it does from the employee combo.
        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
            BP24_Ripeti = True
            Id_Fornitore = 0
            TreatForms.LoadForm("anagrafica", True)
            Me.Hide()
            Exit Sub
        End If
    End Sub

    Private Sub BP24_DcCreditore_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles BP24_DcCreditore.SelectionChangeCommitted
        If BP24_DcCreditore.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
        ' The creditor is cleared first and is kept only when BP24CheckFC is checked. Otherwise
        ' the selection leaves BP24_Creditore at 0.
        BP24_Creditore = 0
        If BP24CheckFC.CheckState = CheckState.Checked Then
            BP24_Creditore = BP24_DcCreditore.SelectedValue
            BP24_DcCreditore.Text = BP24_DcCreditore.GetItemText(BP24_DcCreditore.SelectedItem)
            ' The creditor's own account replaces PD_Conto and is shown in BP24DCBItem.
            PD_Conto = F_IdContoContatti(BP24_Creditore)
            BP24DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)

            'aggiorno la tabella temporanea
            If Not IsNt(BP24_Riga) Then

                'controllo se con il tipo di conto scelto si puo usare il contatto
                If F_UsaContatto(PD_Conto) Then
                    sql = "UPDATE TempLggBusta" & NomePc & " "
                    sql = sql & vbNewLine & " SET IdConto = " & PD_Conto
                    sql = sql & vbNewLine & " Where IdTransazione =" & BP24_Riga
                    'aggiorna la tabella temporanea
                    cn.Execute(sql)
                    sql = "UPDATE TempLggBusta" & NomePc & " "
                    sql = sql & vbNewLine & " SET IdContatto = " & BP24_Creditore
                    sql = sql & vbNewLine & " Where IdTransazione =" & BP24_Riga
                    'aggiorna la tabella temporanea
                    cn.Execute(sql)
                    BP24BAggiornaBLines()
                    BP24Descrizione.Focus()
                End If
            End If
            BP24Descrizione.Focus()
        End If
    End Sub
End Class
