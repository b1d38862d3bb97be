' Handles the input and saving for a Windows form that records an operation touching two projects
' and two bank accounts. The site combos keep C_SedeC, C_SedeAmm and C_SedeAmm1 in step. C_SedeAmm
' copies C_SedeC only while it is empty, and each combo's text is rebuilt from the stored id
' through the 'elencosedi' lookup. Focus then moves ahead and Visualizza refreshes the view.
' Command1_Click checks every required field, deletes the earlier partitadoppia rows for the three
' transaction numbers, and runs the save routines in a fixed order with the amounts negated for
' the first leg. It then links the numbers in partitadoppiaCollegate and closes the form.
Option Strict Off
Option Explicit On
Partial Class TransfersProjToOngCor
	 Inherits System.Windows.Forms.Form

	''' <summary>
	''' Runs when focus enters the combo. A project id above 10000000 takes its site from
	''' Funzioni.Sede_progetto: 10000001 does, while 5000 falls to the Else branch, which uses
	''' Sede_Passaggio only if C_SedeC is still empty. In the project branch focus moves on at once,
	''' so the user does not stay in this combo.
	''' </summary>
	Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000000 Then
            C_SedeC = Funzioni.Sede_progetto(C_ProgettoRendiconto)
            ' C_SedeAmm inherits C_SedeC only while it is empty, so a value chosen earlier is kept
            ' when the site changes.
            If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then C_SedeAmm = C_SedeC
            ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ' UsaSedeAmm decides whether focus goes to ComboSedeAmm or skips straight to
            ' DataCombo1.
            If Funzioni.UsaSedeAmm = True Then
                ComboSedeAmm.Focus()
            Else
                DataCombo1.Focus()
            End If
        Else
            If IsNt(C_SedeC) Then
                C_SedeC = Sede_Passaggio
                If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then C_SedeAmm = C_SedeC
            End If
            ' The text is rebuilt from the stored id, so whatever was typed is replaced by the
            ' lookup value for that site.
            ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
    End Sub

    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        ' A committed selection without a value is ignored and leaves C_SedeC unchanged.
        If ComboSede.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_SedeC = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)

        If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then C_SedeAmm = C_SedeC
        ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)


        ' Focus moves on only when a site is known, but Visualizza runs either way.
        If Not IsNt(C_SedeC) Then
            If Funzioni.UsaSedeAmm = True Then ComboSedeAmm.Focus() Else DataCombo1.Focus()
        End If
        Visualizza()
    End Sub

	''' <summary>
	''' Character 13 is Enter and 9 is Tab. The typed text is never read here; only the ids already
	''' stored are used, so nothing happens unless C_SedeC was set earlier.
	''' </summary>
	Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then C_SedeAmm = C_SedeC

            If Not IsNt(C_SedeC) Then
                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If Funzioni.UsaSedeAmm = True Then ComboSedeAmm.Focus() Else DataCombo1.Focus()
                Visualizza()
            End If
        End If
    End Sub

    Private Sub ComboSede_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboSede.KeyUp
        ' KeyEventArgs.Shift is a Boolean, and under Option Strict Off True becomes -1 in a Short.
        ' Zero therefore means Shift is not held. Ctrl and Alt are not tested.
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift
        If KeyCode = System.Windows.Forms.Keys.F4 And Shift = 0 Then
            VisualizzaFiltra()
        End If
    End Sub

    ''' <summary>
    ''' Visualizza also runs on every exit from the combo. After a committed selection or an Enter
    ''' key, it therefore runs a second time when focus moves away.
    ''' </summary>
    Private Sub ComboSede_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Leave
        Visualizza()
    End Sub

	Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' Unlike ComboSede, this handler sets C_SedeAmm directly and overrides the value copied
        ' from C_SedeC.
        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        Visualizza()
        DataCombo1.Focus()
    End Sub

    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        ' Selecting the whole text lets typing replace the current site name.
        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
    End Sub

    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            ' Enter or Tab reloads the text from C_SedeAmm and discards unmatched typing. If
            ' C_SedeAmm is empty, the typed text stays.
            If Not IsNt(C_SedeAmm) Then ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            Visualizza()
            DataCombo1.Focus()
        End If
    End Sub

    Private Sub ComboSedeAmm_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboSedeAmm.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift
        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
            VisualizzaFiltraAmm()
        End If
    End Sub

	''' <summary>
	''' Stores the second-side site and moves focus to DataCombo2. Unlike the first-side combos, no
	''' view refresh follows.
	''' </summary>
	Private Sub ComboSedeAmm1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm1.SelectionChangeCommitted
        If ComboSedeAmm1.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_SedeAmm1 = ComboSedeAmm1.SelectedValue
        ComboSedeAmm1.Text = ComboSedeAmm1.GetItemText(ComboSedeAmm1.SelectedItem)
        DataCombo2.Focus()
    End Sub

    Private Sub ComboSedeAmm1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm1.Enter
        ' On entry an empty C_SedeAmm1 defaults to C_SedeDestino.
        If IsNt(C_SedeAmm1) Then C_SedeAmm1 = C_SedeDestino
        ComboSedeAmm1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
        ComboSedeAmm1.Select(0, Len(ComboSedeAmm1.Text))
    End Sub

    Private Sub ComboSedeAmm1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm1.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            ' This branch is reached only when entry found no C_SedeDestino; otherwise C_SedeAmm1
            ' is already set.
            If IsNt(C_SedeAmm1) And Not IsNt(C_SedeCompetenza_C) Then
                C_SedeAmm1 = C_SedeCompetenza_C
                ComboSedeAmm1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
            End If
            DataCombo2.Focus()
        End If
    End Sub

	''' <summary>
	''' Save button. The checks run top to bottom, and the first one that fails focuses its control
	''' and exits. Once every check passes, the stored rows are rebuilt.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' A failing statement stops the save, shows its message and then closes the form at
        ' Errore. The form also closes at Errore when execution falls through after
        ' E_UpdateDataFattura. A check that exits early leaves the form open.
        On Error GoTo ErroreMsg

        If IsNt(Description.Text) Then
            Description.Focus()
            Exit Sub
        End If

        If Not IsDate(Iddate.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If

        ' An exchange-difference or bank-charge amount is accepted only with its account chosen.
        ' When both amounts are empty, the accounts are optional.
        If IsNt(C_ContoDiffC) And Not IsNt(DiffCambioCambiati.Text) Then
            DcDCambio.Focus()
            Exit Sub
        End If
        If IsNt(C_ContoSpese_C) And Not IsNt(Bankcharges.Text) Then
            DcSpese.Focus()
            Exit Sub
        End If
        ' Both project ids, both bank accounts and all four site ids are required. A missing site
        ' sends focus to DcProgetto.
        If IsNt(C_ProgettoRendiconto) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        If IsNt(C_progetto_Crendiconto_C) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        If IsNt(C_contobanca) Then
            DCBanca1.Focus()
            Exit Sub
        End If
        If IsNt(Description.Text) Then
            Description.Focus()
            Exit Sub
        End If
        If IsNt(C_ContoBanca_C) Then
            DcBanca2.Focus()
            Exit Sub
        End If
        If IsNt(C_SedeC) Then
            DcProgetto.Focus()
            Exit Sub
        End If

        If IsNt(C_SedeAmm) Then
            DcProgetto.Focus()
            Exit Sub
        End If

        If IsNt(C_SedeCompetenza_C) Then
            DcProgetto.Focus()
            Exit Sub
        End If

        If IsNt(C_SedeAmm1) Then
            DcProgetto.Focus()
            Exit Sub
        End If

        Id_Progetto = C_ProgettoRendiconto

        ' The same date is passed as both bounds, so ControllaDate checks the single transaction
        ' date for each project in turn at Sede_Passaggio.
        If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Sede_Passaggio) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_progetto_Crendiconto_C, Sede_Passaggio) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If

        ' A rate equal to zero counts as incomplete, just as a non-numeric rate does.
        If Not IsNumeric(ExchangeRate.Text) Or CDbl(ExchangeRate.Text) = 0 Then
            MsgBox(S_NonCompleto)
            AmountInCurrency.Focus()
            Exit Sub
        End If

        If Not IsNumeric(ExchangeRate_C.Text) Or CDbl(ExchangeRate_C.Text) = 0 Then
            MsgBox(S_NonCompleto)
            AmountInCurrency.Focus()
            Exit Sub
        End If

        If Not IsNumeric(NetTransferred.Text) Or IsNt(NetTransferred.Text) Then
            MsgBox(S_NonCompleto)
            NetTransferred.Focus()
            Exit Sub
        End If

        If Not IsNumeric(NetTransferred.Text) Or IsNt(NetTransferred.Text) Then
            MsgBox(S_NonCompleto)
            NetTransferred.Focus()
            Exit Sub
        End If
        If Not IsNt(Bankcharges.Text) And IsNt(C_ContoSpese_C) Then
            MsgBox(S_NonCompleto)
            DcSpese.Focus()
            Exit Sub
        End If

        If IsNt(C_ValutaSC) Then
            MsgBox(S_NonCompleto)
            DataCombo1.Focus()
            Exit Sub
        End If

        If Not IsNumeric(grossbirr.Text) Or IsNt(grossbirr.Text) Then
            MsgBox(S_NonCompleto)
            grossbirr.Focus()
            Exit Sub
        End If
        If Not IsNumeric(received.Text) Or IsNt(received.Text) Then
            MsgBox(S_NonCompleto)
            received.Focus()
            Exit Sub
        End If



        If IsNt(C_ValutaC) Then
            MsgBox(S_NonCompleto)
            Exit Sub
        End If


        If IsNt(C_ValutaSC) Then
            MsgBox(S_NonCompleto)
            Exit Sub
        End If
        If IsNt(C_ValutaC) Then
            MsgBox(S_NonCompleto)
            Exit Sub
        End If

        If IsNt(C_ValutaC) Then
            MsgBox(S_NonCompleto)
            Exit Sub
        End If
        If IsNt(C_ValutaSC) Then
            C_ValutaSC = C_ValutaSC
        End If


        ' The currency ids must be numeric as well as non-empty; otherwise S_SelCurr is shown.
        If Not IsNumeric(C_ValutaC) Or Not IsNumeric(C_ValutaSC) Then
            MsgBox(S_SelCurr)
            Exit Sub
        End If

        ' Earlier rows for the C, S and optional D transaction numbers at Sede_Passaggio are
        ' deleted first, so saving again rewrites them instead of adding copies. With C=120, S=121
        ' and D empty, the filter reads (numerotransazione = 120 or numerotransazione = 121) and
        ' idsede = Sede_Passaggio.
        sql = "delete  from partitadoppia"
        sql = sql & vbCrLf & " where ("
        sql = sql & vbCrLf & " numerotransazione = " & NumeroSql(Numerotransazione_C.Text)
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " numerotransazione = " & NumeroSql(Numerotransazione_S.Text)
        If Not IsNt(Numerotransazione_D.Text) Then
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione = " & NumeroSql(Numerotransazione_D.Text)
        End If
        sql = sql & vbCrLf & " ) and idsede = " & Sede_Passaggio

        EseguiSqlComm(sql)

        ' The first leg is saved with the amounts negated: 1500 becomes -1,500.00, with digit
        ' grouping set by the regional settings, for Aggiorna_Lgg and Salvataggio.
        AmountInCurrency.Text = FormatNumber(AmountInCurrency.Text * -1, 2)
        NetTransferred.Text = FormatNumber(NetTransferred.Text * -1, 2)
        Aggiorna_Lgg()

        Salvataggio()

        ' Negating again restores the positive amounts before the remaining routines run. Each
        ' pass also rounds the text to two decimals. Moving these lines changes which sign each
        ' routine sees.
        AmountInCurrency.Text = FormatNumber(AmountInCurrency.Text * -1, 2)
        NetTransferred.Text = FormatNumber(NetTransferred.Text * -1, 2)
        Aggiorna_Lgg_C()

        ' After the flip the order is: the row saves, then the exchange-difference update (only
        ' when DiffCambioCambiati has text), then Salvataggio_C and Aggiorna_Lgg_Sede.
        SalvaRiga()
        SalvaRigaS()
        SalvaRigaOneri()
        If IsNt(DiffCambioCambiati.Text) = False Then
            Aggiorna_LggDiffCambi()
        End If
        Salvataggio_C()
        Aggiorna_Lgg_Sede()

        ' P_AggiornaLoco runs for all three numbers, including an empty Numerotransazione_D.
        CreaViewes_14.P_AggiornaLoco(Numerotransazione_C.Text, Sede_Passaggio)
        CreaViewes_14.P_AggiornaLoco(Numerotransazione_D.Text, Sede_Passaggio)
        CreaViewes_14.P_AggiornaLoco(Numerotransazione_S.Text, Sede_Passaggio)

        ' The link query matches any row in which one of the numbers appears in any of the three
        ' columns. idsede falls back to Id_SedeGlobale when Sede_Passaggio is empty.
        With rrcd1
            sql = "select * from partitadoppiaCollegate"
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " numerotransazione = " & NumeroSql(Numerotransazione_C.Text)
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione1 = " & NumeroSql(Numerotransazione_C.Text)
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione2 = " & NumeroSql(Numerotransazione_C.Text)
            If Not IsNt(Numerotransazione_D.Text) Then
                sql = sql & vbCrLf & " or"
                sql = sql & vbCrLf & " numerotransazione = " & NumeroSql(Numerotransazione_D.Text)
                sql = sql & vbCrLf & " or"
                sql = sql & vbCrLf & " numerotransazione1 = " & NumeroSql(Numerotransazione_D.Text)
                sql = sql & vbCrLf & " or"
                sql = sql & vbCrLf & " numerotransazione2 = " & NumeroSql(Numerotransazione_D.Text)
            End If
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione = " & NumeroSql(Numerotransazione_S.Text)
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione1 = " & NumeroSql(Numerotransazione_S.Text)
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione2 = " & NumeroSql(Numerotransazione_S.Text)
            If IsNt(Sede_Passaggio) Then
                sql = sql & vbCrLf & " ) and idsede = " & Id_SedeGlobale
            Else
                sql = sql & vbCrLf & " ) and idsede = " & Sede_Passaggio
            End If
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' A new link row is added only when none matches; otherwise the first matching row is
            ' overwritten.
            If .EOF Then
                .AddNew()
            End If
            ' All four links are reset to 0 before filling, so a number that is now empty ends up
            ' 0, and NumeroTransazione3 is always 0. S goes to numerotransazione, D to
            ' NumeroTransazione1 and C to NumeroTransazione2.
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0
            If Not IsNt(Numerotransazione_S.Text) Then
                .Fields("numerotransazione").Value = Numerotransazione_S.Text
            End If
            If Not IsNt(Numerotransazione_D.Text) Then
                .Fields("NumeroTransazione1").Value = Numerotransazione_D.Text
            End If
            If Not IsNt(Numerotransazione_C.Text) Then
                .Fields("NumeroTransazione2").Value = Numerotransazione_C.Text
            End If
            If IsNt(Sede_Passaggio) Then
                .Fields("idsede").Value = Id_SedeGlobale
            Else
                .Fields("idsede").Value = Sede_Passaggio
            End If
            .Update()
            .Close()
        End With

        E_UpdateDataFattura()

Errore:
        Azzera()

        Exit Sub
ErroreMsg:
        MsgBox(Err.Description)
        Resume Errore

    End Sub

    ''' <summary>
    ''' Azzera only closes the form. Both the save path and the error path end here.
    ''' </summary>
    Private Sub Azzera()
        Me.Close()
    End Sub

	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

	''' <summary>
	''' Stores the chosen currency in C_ValutaSC and refreshes DataCombo2 with the 'descrizione' of
	''' C_ValutaC from 'valute'. Focus then moves to the amount field.
	''' </summary>
	Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_ValutaSC = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)

        If Not IsNt(C_ValutaSC) Then
            If Not IsNt(C_ValutaC) Then
                DataCombo2.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaC)
            End If
            AmountInCurrency.Focus()
        Else

        End If

    End Sub

	''' <summary>
	''' Selecting all the text on entry lets typing replace the shown currency.
	''' </summary>
	Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
        With DataCombo1
            DataCombo1.Select(0, Len(DataCombo1.Text))
        End With
    End Sub


End Class
