' Validates and saves a paired debit and credit entry from this form, each side with its own
' project, seats, account and contact. Command1_Click checks the fields in a fixed order and stops
' at the first failure, focusing its control. It then runs the debit steps before the credit steps
' and adds a row to partitadoppiaCollegate holding the two transaction numbers. On error, pending
' edits on the shared recordsets rrcd1 and rrcd4 are cancelled. After a save the form closes if
' one of the listed movement forms is loaded; otherwise Azzera clears it for the next entry.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class I_GiroConto
	Inherits System.Windows.Forms.Form
	
    Dim C_ContoAppoggio As Double
    ''' <summary>
    ''' Credit-side project id; it drives the credit seat lookup and both date checks for that side.
    ''' </summary>
    Dim C_progetto_Credito As Double
    Public WithEvents Numerotransazione_C As System.Windows.Forms.TextBox
    Public WithEvents Numerotransazione_S As System.Windows.Forms.TextBox
    Public WithEvents ComboSede1 As System.Windows.Forms.ComboBox
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        ' From here on, a step that raises an error stops the steps after it, including
        ' the saves and the link row, and the error is shown.
        On Error GoTo ErrGiroConto
        ' The date is checked here so that the later CDate(Iddate.Text) calls get a valid date.
        If Not IsDate(Iddate.Text) Then MsgBox(S_WrongDate(), MsgBoxStyle.Critical) : Iddate.Focus() : Exit Sub

        If IsNt(C_progetto_Debito) Then DcProgetto.Focus() : Exit Sub

        If IsNt(C_progetto_Credito) Then DcProgetto1.Focus() : Exit Sub

        ' Only project ids above 10000001 take their competence seat from Sede_progetto; for
        ' example 10000002 is looked up, while 10000001 keeps the seat chosen on the form.
        If C_progetto_Debito > 10000001 Then C_SedeCompetenzaDebito = Sede_progetto(C_progetto_Debito)
        If C_progetto_Credito > 10000001 Then C_SedeCompetenzaCredito = Sede_progetto(C_progetto_Credito)
        If IsNt(C_SedeCompetenzaDebito) Then DcProgetto.Focus() : Exit Sub
        If IsNt(C_SedeAmmDebito) Then ComboSedeAmm.Focus() : Exit Sub
        If IsNt(C_SedeCompetenzaCredito) Then ComboSede1.Focus() : Exit Sub
        If IsNt(C_SedeAmmCredito) Then ComboSedeAmm1.Focus() : Exit Sub

        If IsNt(C_ContoAppoggio) Then Iddate.Focus() : Exit Sub
        If IsNt(C_ContoDebito) Then DCDebito.Focus() : Exit Sub
        If IsNt(C_ContoCredito) Then DCDebito.Focus() : Exit Sub

        If IsNt(Descrizione.Text) Then Descrizione.Focus() : Exit Sub


        ' The same date is passed as both ends of the range, once for each project, with the
        ' global seat.
        If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_progetto_Debito, Id_SedeGlobale) Then MsgBox(S_WrongDate(), MsgBoxStyle.Critical) : Iddate.Focus() : Exit Sub
        If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_progetto_Credito, Id_SedeGlobale) Then MsgBox(S_WrongDate(), MsgBoxStyle.Critical) : Iddate.Focus() : Exit Sub
        ' The euro amount must be numeric and not empty before the currency checks run.
        If Not IsNumeric(V_Euro.Text) Or IsNt(V_Euro.Text) Then MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly) : V_Euro.Focus() : Exit Sub

        If IsNt(C_Valuta) Then MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly) : DC_Valuta.Focus() : Exit Sub
        ' Currency codes above 1001 need their own currency amount typed in.
        If C_Valuta > 1001 And IsNt(V_Valuta.Text) Then MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly) : V_Valuta.Focus() : Exit Sub
        ' Up to 1001 the euro amount is the currency amount too, as V_Euro_KeyPress sets it on Enter,
        ' so the saves below do not stop on an empty V_Valuta.
        If C_Valuta <= 1001 And IsNt(V_Valuta.Text) Then V_Valuta.Text = V_Euro.Text
        ' For a debit account without a badge, the account and its linked account go to
        ' IdContoLeggi; when that returns True, a debit contact is required.
        If Not F_UsaBadge(C_ContoDebito) Then
            Variabile_passaggio = C_ContoDebito
            Variabile_passaggio1 = Conto_Collegato(C_ContoDebito)
            If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                If IsNt(C_ContattoDebito) Then DataCombo2.Text = "" : DataCombo2.Focus() : Exit Sub
            End If
        End If

        ' Same contact rule as above, for the credit account.
        If Not F_UsaBadge(C_ContoCredito) Then
            Variabile_passaggio = C_ContoCredito
            Variabile_passaggio1 = Conto_Collegato(C_ContoCredito)
            If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                If IsNt(C_ContattoCredito) Then DataCombo4.Text = "" : DataCombo4.Focus() : Exit Sub
            End If
        End If

        ' The date must pass DataDefinitivaLeggi and then DataDefinitivaProgetto for both projects
        ' before anything is written.
        If DataDefinitivaLeggi(CDate(Iddate.Text)) Then
        Else
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical) : Iddate.Focus() : Exit Sub
        End If

        If Not DataDefinitivaProgetto(CDate(Iddate.Text), C_progetto_Debito) Then MsgBox(S_WrongDate(), MsgBoxStyle.Critical) : Iddate.Focus() : Exit Sub
        If Not DataDefinitivaProgetto(CDate(Iddate.Text), C_progetto_Credito) Then MsgBox(S_WrongDate(), MsgBoxStyle.Critical) : Iddate.Focus() : Exit Sub

        If DataDefinitivaLeggi(CDate(Iddate.Text)) Then
        Else
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical) : Iddate.Focus() : Exit Sub
            If Not DataDefinitivaProgetto(CDate(Iddate.Text), C_progetto_Debito) Then MsgBox(S_WrongDate(), MsgBoxStyle.Critical) : Iddate.Focus() : Exit Sub
            If Not DataDefinitivaProgetto(CDate(Iddate.Text), C_progetto_Credito) Then MsgBox(S_WrongDate(), MsgBoxStyle.Critical) : Iddate.Focus() : Exit Sub
        End If

        ' Each side runs AggLgg before Salva_Riga, and the debit side runs before the credit side.
        AggLgg_Debito()

        Salva_RigaDebito()


        AggLgg_Credito()

        Salva_RigaCredito()

        Dim rs As Recordset
        ' The link row reuses the shared rrcd1 recordset, which is why the handler below cancels
        ' pending edits on it.
        rs = rrcd1
        sql = "select * from partitadoppiaCollegate"
        rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rs.AddNew()
        ' The form name is cut to at most 100 characters before it is stored.
        rs.Fields("Form").Value = Strings.Left(Me.Name, 100)

        ' All four transaction fields start at 0, so an empty number box stores 0;
        ' numerotransazione2 and numerotransazione3 stay 0 on this path.
        rs.Fields("numerotransazione").Value = 0
        rs.Fields("numerotransazione1").Value = 0
        rs.Fields("numerotransazione2").Value = 0
        rs.Fields("numerotransazione3").Value = 0
        ' Numerotransazione_S goes to numerotransazione and Numerotransazione_C goes to
        ' numerotransazione1.
        If Not IsNt(Numerotransazione_S.Text) Then rs.Fields("numerotransazione").Value = Numerotransazione_S.Text
        If Not IsNt(Numerotransazione_C.Text) Then rs.Fields("numerotransazione1").Value = Numerotransazione_C.Text
        rs.Fields("idsede").Value = Sede_Passaggio
        rs.Update()
        rs.Close()
        rs = Nothing
' With movimenti_contabilità_Cerca loaded the form closes without resetting anything. With
' MovimentiFiltri_Pd loaded it also clears P_BadgeOri. If none of the listed forms is loaded, the
' form stays open and is cleared.
L2:
        If IsLd("MovimentiFiltri_Pd") Then : C_conto_2 = 0 : C_fornitore_2 = 0 : C_progetto_2 = 0 : P_BadgeOri = "" : Close()
        ElseIf IsLd("movimenti_contabilità_Cerca") Then : Close()
        ElseIf IsLd("movimentiBadge_filtra") Then : C_conto_2 = 0 : C_fornitore_2 = 0 : C_progetto_2 = 0 : Close()
        ElseIf IsLd("movimenti_conto_1") Then : C_conto_2 = 0 : C_fornitore_2 = 0 : C_progetto_2 = 0 : Close()
        Else : Azzera() : Exit Sub
            MsgBox(Err.Description)
            Resume L2
        End If
        Exit Sub
' Shows the error, then falls through to the cleanup steps.
ErrGiroConto:
        MsgBox(Err.Description)
        Resume ChiudiGiroConto
ChiudiGiroConto:
        ' A save stopped half-way leaves its shared recordset open with the row pending.
        On Error Resume Next
        rrcd1.CancelUpdate()
        rrcd4.CancelUpdate()
        Close_rrcd()
    End Sub
    ''' <summary>
    ''' Resets the amounts, currency, contacts, badge numbers and transaction numbers. It keeps the
    ''' projects and seats, and reloads their combo texts from the stored ids. The description goes
    ''' back to its "G/Conto " prefix and the amounts to "0,00".
    ''' </summary>
    Private Sub Azzera()
        C_ContattoDebito = 0
        C_ContattoCredito = 0
        DataCombo4.Text = ""
        DataCombo2.Text = ""
        Iddate.Text = ""
        V_Valuta.Text = "0,00"
        V_Euro.Text = "0,00"
        C_Valuta = 0
        Numerotransazione_C.Text = ""
        Numerotransazione_S.Text = ""
        Descrizione.Text = "G/Conto "
        N_BadgeCredito = ""
        N_BadgeDebito = ""
        On Error Resume Next
        DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoDebito)
        DataCombo4.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoCredito)
        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Debito)
        DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Credito)
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
        ComboSede1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaCredito)
        ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmCredito)
    End Sub
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Close()
    End Sub
    ''' <summary>
    ''' With no selected value, C_Valuta keeps its previous value and focus stays here.
    ''' </summary>
    Private Sub DC_Valuta_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DC_Valuta.SelectionChangeCommitted
        If DC_Valuta.SelectedValue Is Nothing Then Exit Sub
        C_Valuta = DC_Valuta.SelectedValue
        DC_Valuta.Text = DC_Valuta.GetItemText(DC_Valuta.SelectedItem)
        V_Valuta.Focus()
    End Sub
    Private Sub DC_Valuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DC_Valuta.Enter
        With DC_Valuta
            ' Selecting the whole text on entry lets typing replace the current currency name.
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DC_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DC_Valuta.KeyPress
        ' Tab always moves to the currency amount; Enter moves there only once a currency is
        ' chosen.
        If Asc(e.KeyChar) = 9 Then V_Valuta.Focus() : Exit Sub
        If Asc(e.KeyChar) = 13 Then
            If Not IsNt(C_Valuta) Then V_Valuta.Focus()
        End If
    End Sub
    Private Sub DcProgetto1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto1.KeyUp
        ' F8 without Shift reloads both project combos with the open projects whose short title
        ' contains the text typed here.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            ' The base query has no "where", so the Else branch adds " where " and jumps past the
            ' " and " line.
            If InStr(1, sql, "where") Then
            Else : sql = sql & vbCrLf & " where "
                GoTo L0
            End If
            sql = sql & vbCrLf & " and "
L0:
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto1.Text) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")
            On Error Resume Next
            On Error Resume Next
            ' After the reload, the text is set back to the current credit project; any error in
            ' the lookup is ignored.
            DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Credito)
            With DcProgetto1
                .Select(0, Len(.Text))
            End With
        End If
        ' F9 without Shift reloads both combos with every project, closed ones included, sorted by
        ' short title.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")
            On Error Resume Next
            On Error Resume Next
            DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Credito)
            With DcProgetto1
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    Private Sub Descrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Enter
        With Descrizione
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Tab or Enter moves on to the currency only when the description is not empty.
        If KeyAscii = 9 Or KeyAscii = 13 Then If Not IsNt(Descrizione.Text) Then DC_Valuta.Focus()
        eventArgs.KeyChar = Chr(KeyAscii)
        ' KeyAscii is not changed above, so only an incoming character code 0 is marked handled.
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
End Class
