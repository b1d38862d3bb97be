' Drives the transfer tab of the I_PD form. The date, seat, project, currency and description
' controls fill the I_PD_Variabili values (and the PD_ values) and move focus along a fixed chain:
' date to project, seat to administrative seat or debit account, description to currency to
' amount. Enter or Tab in a control is usually swallowed, and focus advances only when the value
' that control needs is present. GCCommand1_Click then checks each required value in turn and
' focuses the first missing one. Once all pass, it posts the debit and credit through I_PD_Contab,
' stores one linking row in partitadoppiaCollegate and calls GCAzzera to clear everything for the
' next entry.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' On entering the commercial seat combo with a project above 10000001, the seat comes from
    ''' Sede_progetto for that project. The administrative seat defaults to Id_SedeGlobale when
    ''' empty, and focus is pushed on to the administrative seat combo, or straight to the debit
    ''' account when Funzioni.UsaSedeAmm is false.
    ''' </summary>
    Private Sub GCDcSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCDcSede.Enter
        ' And does not short-circuit, so both tests run; a project of 10000001 or less takes the
        ' Else branch just like an empty one.
        If Not IsNothing.IsNt(I_PD_Variabili.PD_ProgR) And I_PD_Variabili.PD_ProgR > 10000001 Then
            I_PD_Variabili.PD_SedeCom = Funzioni.Sede_progetto(I_PD_Variabili.PD_ProgR)
            If IsNothing.IsNt(I_PD_Variabili.PD_SedeAmm) Then I_PD_Variabili.PD_SedeAmm = Identificasede.Id_SedeGlobale
            GCDcSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", I_PD_Variabili.PD_SedeAmm)
            ' Not applies after the comparison, so the test is simply Not IsNt(PD_SedeAmm).
            If Not IsNothing.IsNt(I_PD_Variabili.PD_SedeAmm) = True Then
                GCDcSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", I_PD_Variabili.PD_SedeAmm)
                If Funzioni.UsaSedeAmm Then
                    GCDcSedeAmm.Focus()
                Else
                    GCDCDebito.Focus()
                End If
            End If
        Else
            ' Seats are defaulted only when no commercial seat is held yet; an existing commercial
            ' seat is kept, and its administrative seat is left as it is.
            If IsNothing.IsNt(I_PD_Variabili.PD_SedeCom) Then
                I_PD_Variabili.PD_SedeCom = Identificasede.Id_SedeGlobale
                If IsNothing.IsNt(I_PD_Variabili.PD_SedeAmm) Then I_PD_Variabili.PD_SedeAmm = Identificasede.Id_SedeGlobale
            End If
            GCDcSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", I_PD_Variabili.PD_SedeCom)
            GCDcSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", I_PD_Variabili.PD_SedeAmm)
        End If
    End Sub

    ''' <summary>
    ''' A committed pick stores the combo's SelectedValue as the commercial seat; with Option Strict
    ''' Off the Object is converted implicitly on assignment.
    ''' </summary>
    Private Sub GCDcSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles GCDcSede.SelectionChangeCommitted
        If Not GCDcSede.SelectedValue Is Nothing Then
            I_PD_Variabili.PD_SedeCom = GCDcSede.SelectedValue
            GCDcSede.Text = GCDcSede.GetItemText(GCDcSede.SelectedItem)
            If IsNothing.IsNt(I_PD_Variabili.PD_SedeAmm) Then I_PD_Variabili.PD_SedeAmm = Identificasede.Id_SedeGlobale
            GCDcSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", I_PD_Variabili.PD_SedeAmm)
            ' Focus advances the same way as on entry: to the administrative seat when UsaSedeAmm,
            ' otherwise to the debit account.
            If Not IsNothing.IsNt(I_PD_Variabili.PD_SedeCom) Then
                If Funzioni.UsaSedeAmm Then
                    GCDcSedeAmm.Focus()
                Else
                    GCDCDebito.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) is swallowed so the combo does not act on it; the administrative seat
    ''' is defaulted when empty and focus moves on as in GCDcSede_Enter.
    ''' </summary>
    Private Sub GCDcSede_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles GCDcSede.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNothing.IsNt(I_PD_Variabili.PD_SedeAmm) Then
                I_PD_Variabili.PD_SedeAmm = Identificasede.Id_SedeGlobale
                GCDcSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", I_PD_Variabili.PD_SedeAmm)
            End If
            If Not IsNothing.IsNt(I_PD_Variabili.PD_SedeAmm) = True Then
                GCDcSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", I_PD_Variabili.PD_SedeAmm)
                If Funzioni.UsaSedeAmm Then
                    GCDcSedeAmm.Focus()
                Else
                    GCDCDebito.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub GCDcSede_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles GCDcSede.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift
        If KeyCode = System.Windows.Forms.Keys.F4 And Shift = 0 Then
        End If
    End Sub

    ''' <summary>
    ''' Choosing an administrative seat stores it in PD_SedeAmm and always sends focus to the debit
    ''' account.
    ''' </summary>
    Private Sub GCDcSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles GCDcSedeAmm.SelectionChangeCommitted
        If Not GCDcSedeAmm.SelectedValue Is Nothing Then
            I_PD_Variabili.PD_SedeAmm = GCDcSedeAmm.SelectedValue
            GCDcSedeAmm.Text = GCDcSedeAmm.GetItemText(GCDcSedeAmm.SelectedItem)
            GCDCDebito.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Selecting all text on entry lets typing replace the shown city in one go; the other Enter
    ''' handlers below do the same.
    ''' </summary>
    Private Sub GCDcSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCDcSedeAmm.Enter
        With GCDcSedeAmm
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub GCDcSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles GCDcSedeAmm.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            ' Enter or Tab always moves on to the debit account, whether or not a seat is held; a
            ' missing seat is caught later by GCCommand1_Click.
            If IsNothing.IsNt(I_PD_Variabili.PD_SedeAmm) Then GCDcSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", I_PD_Variabili.PD_SedeAmm)
            GCDCDebito.Focus()
        End If
    End Sub

    Private Sub GCDcSedeAmm_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles GCDcSedeAmm.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift
        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
        End If
    End Sub

    ''' <summary>
    ''' The second project's administrative seat goes to PD_SedeAmmDiv and focus moves to the credit
    ''' account, mirroring the debit side above.
    ''' </summary>
    Private Sub GCDcSedeAmm1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles GCDcSedeAmm1.SelectionChangeCommitted
        If Not GCDcSedeAmm1.SelectedValue Is Nothing Then
            I_PD_Variabili.PD_SedeAmmDiv = GCDcSedeAmm1.SelectedValue
            GCDcSedeAmm1.Text = GCDcSedeAmm1.GetItemText(GCDcSedeAmm1.SelectedItem)
            GCDcCredito.Focus()
        End If
    End Sub

    Private Sub GCDcSedeAmm1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCDcSedeAmm1.Enter
        With GCDcSedeAmm1
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub GCDcSedeAmm1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles GCDcSedeAmm1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            ' With no administrative seat for the second project, its commercial seat is copied
            ' in. For example, SedeComDiv 3 with SedeAmmDiv empty yields SedeAmmDiv 3, and the
            ' combo shows seat 3's city; focus then always goes to the credit account.
            If IsNothing.IsNt(I_PD_Variabili.PD_SedeAmmDiv) And Not IsNothing.IsNt(I_PD_Variabili.PD_SedeComDiv) Then
                I_PD_Variabili.PD_SedeAmmDiv = I_PD_Variabili.PD_SedeComDiv
                GCDcSedeAmm1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", I_PD_Variabili.PD_SedeAmmDiv)
            End If
            GCDcCredito.Focus()
        End If
    End Sub

    Private Sub GCCommand1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCCommand1.Click
        ' A failing step jumps to the error handler at the end, which shows the error and resets
        ' the form.
        On Error GoTo ErrGC
        ' Checks run in a fixed order and stop at the first failure, leaving focus on the control
        ' that needs input; nothing is posted until every check passes.
        If IsDate(IGCddate.Text) = False Then
            MsgBox(S_WrongDate, 16) : IGCddate.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(I_PD_Variabili.PD_ProgR) Then GCDcProgetto.Focus() : Exit Sub
        If IsNothing.IsNt(I_PD_Variabili.PD_ProgRDiv) Then GCDcProgetto1.Focus() : Exit Sub
        ' For projects above 10000001 the commercial seats are recomputed from the projects,
        ' overriding any seat picked in the combos; for other projects the picked seat is kept.
        If I_PD_Variabili.PD_ProgR > 10000001 Then I_PD_Variabili.PD_SedeCom = Funzioni.Sede_progetto(I_PD_Variabili.PD_ProgR)
        If I_PD_Variabili.PD_ProgRDiv > 10000001 Then I_PD_Variabili.PD_SedeComDiv = Funzioni.Sede_progetto(I_PD_Variabili.PD_ProgRDiv)

        ' An empty commercial seat sends focus back to the project combo rather than to the seat
        ' combo.
        If IsNothing.IsNt(I_PD_Variabili.PD_SedeCom) Then GCDcProgetto.Focus() : Exit Sub
        If IsNothing.IsNt(I_PD_Variabili.PD_SedeAmm) Then GCDcSedeAmm.Focus() : Exit Sub
        If IsNothing.IsNt(I_PD_Variabili.PD_ProgRDiv) Then GCDcProgetto1.Focus() : Exit Sub
        If IsNothing.IsNt(I_PD_Variabili.PD_SedeComDiv) Then GCDcProgetto1.Focus() : Exit Sub
        If IsNothing.IsNt(I_PD_Variabili.PD_SedeAmmDiv) Then GCDcSedeAmm1.Focus() : Exit Sub
        ' The transit, debit and credit accounts and a non-empty description are all required.
        If IsNothing.IsNt(I_PD_Variabili.PD_ContoAppoggio) Then GCDcCTransitorio.Focus() : Exit Sub
        If IsNothing.IsNt(I_PD_Variabili.PD_ContoD) Then GCDCDebito.Focus() : Exit Sub
        If IsNothing.IsNt(I_PD_Variabili.PD_ContoCp) Then GCDcCredito.Focus() : Exit Sub
        If IsNothing.IsNt(GCDescrizione.Text) Then GCDescrizione.Focus() : Exit Sub
        ' ControllaDate gets the same date as both bounds, once per project with the global seat;
        ' if either project rejects it, the posting stops.
        If Funzioni_datadefinitiva.ControllaDate(CDate(IGCddate.Text), CDate(IGCddate.Text), I_PD_Variabili.PD_ProgR, Identificasede.Id_SedeGlobale) = False Then MsgBox(S_WrongDate, 16) : IGCddate.Focus() : Exit Sub
        If Funzioni_datadefinitiva.ControllaDate(CDate(IGCddate.Text), CDate(IGCddate.Text), I_PD_Variabili.PD_ProgRDiv, Identificasede.Id_SedeGlobale) = False Then MsgBox(S_WrongDate, 16) : IGCddate.Focus() : Exit Sub

        ' Or evaluates both sides: text that is not numeric, or that is empty, is refused.
        If Not VB.IsNumeric(GCV_Euro.Text) Or IsNothing.IsNt(GCV_Euro.Text) Then MsgBox(S_NonCompleto) : GCV_Euro.Focus() : Exit Sub

        If IsNothing.IsNt(I_PD_Variabili.PD_Val) Then MsgBox(S_NonCompleto) : GCDC_Valuta.Focus() : Exit Sub
        ' Currency ids above 1001 also need GCV_Valuta filled; lower ids are checked only on
        ' GCV_Euro.
        If I_PD_Variabili.PD_Val > 1001 And IsNothing.IsNt(GCV_Valuta.Text) Then MsgBox(S_NonCompleto) : GCV_Valuta.Focus() : Exit Sub
        ' An account for which F_UsaContatto returns True must carry a contact on its side:
        ' PD_ContattoD for debit, PD_ContattoC for credit.
        If ValutaIdeale.F_UsaContatto(I_PD_Variabili.PD_ContoD) = True And IsNothing.IsNt(I_PD_Variabili.PD_ContattoD) Then GCDCDebito.Focus() : Exit Sub
        If ValutaIdeale.F_UsaContatto(I_PD_Variabili.PD_ContoCp) = True And IsNothing.IsNt(I_PD_Variabili.PD_ContattoC) Then GCDcCredito.Focus() : Exit Sub

        ' A badge-using account without a badge clears the matching contact box and focuses it, so
        ' the badge has to be entered again.
        If ValutaIdeale.F_UsaBadge(I_PD_Variabili.PD_ContoD) = True Then
            If IsNothing.IsNt(I_PD_Variabili.PD_BadgeD) Then GCDcContatto2.Text = "" : GCDcContatto2.Focus() : Exit Sub
        End If
        If ValutaIdeale.F_UsaBadge(I_PD_Variabili.PD_ContoCp) = True Then
            If IsNothing.IsNt(I_PD_Variabili.PD_BadgeC) Then GCDcContatto4.Text = "" : GCDcContatto4.Focus() : Exit Sub
        End If
        ' DataDefinitivaLeggi must return True for the date; any other result is treated as a
        ' wrong date.
        If DataDefinitivaLeggi(CDate(IGCddate.Text)) = True Then
        Else
            MsgBox(S_WrongDate, 16) : IGCddate.Focus()
            Exit Sub
        End If

        ' The debit is written before the credit. LastNrPn keeps the text of
        ' GCNumerotransazione_C, which GCAzzera empties right afterwards.
        I_PD_Contab.GCAggLgg_Debito()
        I_PD_Contab.GCAggLgg_Credito()
        LastNrPn.Text = GCNumerotransazione_C.Text


        ' One row ties the two postings together. All four transaction numbers start at 0;
        ' numerotransazione then gets the S number and numerotransazione1 the C number when
        ' present, and the other two stay 0. The keyset cursor with a pessimistic lock makes the
        ' recordset updatable for AddNew and Update.
        sql = "select * FROM partitadoppiaCollegate"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd1.AddNew()
        rrcd1("Form").Value = "I_Giroconto"
        rrcd1("numerotransazione").Value = 0
        rrcd1("numerotransazione1").Value = 0
        rrcd1("numerotransazione2").Value = 0
        rrcd1("numerotransazione3").Value = 0
        If Not IsNothing.IsNt(GCNumerotransazione_S.Text) Then rrcd1("numerotransazione").Value = GCNumerotransazione_S.Text
        If Not IsNothing.IsNt(GCNumerotransazione_C.Text) Then rrcd1("numerotransazione1").Value = GCNumerotransazione_C.Text

        rrcd1("idsede").Value = Identificasede.Id_SedeGlobale
        rrcd1.Update()
        rrcd1.Close()
' Success and error both end here. From this point errors are ignored, so clearing the form and
' calling I_PD_Adj.ViewTabPage9 always run to the end.
L0:
        On Error Resume Next
        GCAzzera()
        I_PD_Adj.ViewTabPage9()
        IGCddate.Focus()
        Exit Sub
' Resume clears the error state before continuing at L0, which a plain GoTo would not do.
ErrGC:
        MsgBox(Err.Description)
        Resume L0
    End Sub

    ''' <summary>
    ''' Sets every PD_ value to 0 and each badge to empty text. Restores the boxes to their starting
    ''' text: empty date and transaction numbers, amounts 0,00 and the description prefix G/Conto.
    ''' Errors from the final ViewTabPage9 call are ignored.
    ''' </summary>
    Private Sub GCAzzera()
        PD_ProgR = 0 : PD_SedeCom = 0 : PD_SedeAmm = 0 : PD_Val = 0 : PD_ContoAppoggio = 0
        PD_ContoD = 0 : PD_ContattoD = 0 : PD_BadgeD = ""
        PD_ProgRDiv = 0 : PD_SedeComDiv = 0 : PD_SedeAmmDiv = 0
        PD_ContoCp = 0 : PD_ContattoC = 0 : PD_BadgeC = ""
        GCCheck3.CheckState = System.Windows.Forms.CheckState.Unchecked
        GCDcContatto4.Text = "" : GCDcContatto2.Text = ""
        IGCddate.Text = ""
        GCV_Valuta.Text = "0,00"
        GCV_Euro.Text = "0,00"
        GCNumerotransazione_C.Text = ""
        GCNumerotransazione_S.Text = ""
        GCDescrizione.Text = "G/Conto "
        On Error Resume Next
        I_PD_Adj.ViewTabPage9()
    End Sub

    ''' <summary>
    ''' The currency id is stored in PD_Val, which GCCommand1_Click compares with 1001 to decide
    ''' whether GCV_Valuta is required.
    ''' </summary>
    Private Sub GCDC_Valuta_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles GCDC_Valuta.SelectionChangeCommitted
        If Not GCDC_Valuta.SelectedValue Is Nothing Then
            PD_Val = GCDC_Valuta.SelectedValue
            GCDC_Valuta.Text = GCDC_Valuta.GetItemText(GCDC_Valuta.SelectedItem)
            GCV_Valuta.Focus()
        End If
    End Sub

    Private Sub GCDC_Valuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCDC_Valuta.Enter
        With GCDC_Valuta
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Tab always leaves at once for the currency amount box, so the second test acts only on
    ''' Enter, which moves there only once PD_Val is set.
    ''' </summary>
    Private Sub GCDC_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles GCDC_Valuta.KeyPress
        If Asc(e.KeyChar) = 9 Then GCV_Valuta.Focus() : Exit Sub
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNothing.IsNt(PD_Val) Then
                GCV_Valuta.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' F8 reloads both project combos with open projects (chiuso 0 or null) whose titolobreve
    ''' contains the typed text; typing Rom, for example, builds like '%Rom%'. F9 reloads them with
    ''' every project, closed ones included. After either key, GCDcProgetto1 shows the title for
    ''' PD_ProgRDiv again, selected, so the typed filter text is replaced.
    ''' </summary>
    Private Sub GCDcProgetto1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles GCDcProgetto1.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift

        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            sql = "Select id,titolobreve FROM progetti"
            sql = sql + vbCrLf + " where "
            sql = sql + vbCrLf + " titolobreve like '%" + Controlla_Likestringa(GCDcProgetto1.Text) + "%' "
            sql = sql + vbCrLf + "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(Me.GCDcProgetto, sql, "TitoloBreve", "id")
            CaricaCB(Me.GCDcProgetto1, sql, "TitoloBreve", "id")
            ' From here to the end of the handler errors are skipped, so a failing title lookup or
            ' selection does not stop the key handling.
            On Error Resume Next
            On Error Resume Next
            GCDcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgRDiv)
            With Me.GCDcProgetto1
                .Select(0, Len(.Text))
            End With
        End If

        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
            sql = "Select id,titolobreve FROM progetti"
            sql = sql + vbCrLf + "    order by titolobreve"
            CaricaCB(Me.GCDcProgetto, sql, "TitoloBreve", "id")
            CaricaCB(Me.GCDcProgetto1, sql, "TitoloBreve", "id")
            On Error Resume Next
            On Error Resume Next
            GCDcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgRDiv)
            With Me.GCDcProgetto1
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    Private Sub GCDescrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCDescrizione.Enter
        With GCDescrizione
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub GCDescrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles GCDescrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 9 Or KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' An empty description keeps focus here; otherwise the currency combo is next.
            If Not IsNothing.IsNt(GCDescrizione.Text) Then GCDC_Valuta.Focus()
        End If
    End Sub

    Private Sub GCIddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IGCddate.Enter
        ' An empty date box is prefilled with today's date, formatted by the current culture, and
        ' fully selected, so Enter accepts it and typing replaces it.
        If IsNothing.IsNt(IGCddate.Text) Then IGCddate.Text = CStr(Today)
        With IGCddate
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub GCIddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IGCddate.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            ' An empty box keeps focus, and no message is shown.
            If IsNothing.IsNt(IGCddate.Text) = True Then Exit Sub
            Val_Data = IGCddate.Text
            ' Formatta_data receives Val_Data and valida; this handler then reads valida and
            ' writes Val_Data back into the box only when valida is True.
            Formatta_data(Val_Data, valida)
            ' A non-empty entry that is not valid is left selected for retyping, with no message.
            If valida = False And IsNothing.IsNt(Val_Data) = False Then
                With IGCddate
                    .Select(0, Len(.Text))
                End With
                Exit Sub
            End If
            If valida = True Then IGCddate.Text = Val_Data
            ' The accepted date goes through ControllaDate with the same value as both bounds,
            ' 10000001 in place of a project, and the global seat; only then does focus move to
            ' the first project combo.
            If Funzioni_datadefinitiva.ControllaDate(CDate(IGCddate.Text), CDate(IGCddate.Text), 10000001, Identificasede.Id_SedeGlobale) = False Then MsgBox(S_WrongDate, 16) : IGCddate.Focus() : Exit Sub
            GCDcProgetto.Focus()
        End If
    End Sub
End Class
