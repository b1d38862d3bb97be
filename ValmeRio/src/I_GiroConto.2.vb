' Drives the debit side, amount fields and credit administrative seat of a transfer entry form.
' The date must be valid before a project can be entered. Picking a project stores
' C_progetto_Debito and reloads debit accounts through Carica_ContiDebito. For ids above 10000000
' it also derives the competence seat with Sede_progetto; otherwise the seat defaults to
' Id_SedeGlobale. The administrative seat copies the competence seat only while it is empty. Focus
' then moves to ComboSedeAmm or DCDebito. Leaving DCDebito sends the user to DataCombo2 or
' Descrizione, based on F_UsaBadge and IdContoLeggi. Amounts are entered in V_Valuta, then V_Euro,
' which is filled from CambiUtilizza.Cambio on entry.
Option Strict Off
Option Explicit On
Partial Friend Class I_GiroConto
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Currency id. V_Euro_KeyPress compares it with 1001, and DcProgetto_Leave turns it into a
    ''' description through CaricaValore on the valute table.
    ''' </summary>
    Dim C_Valuta As Double

    ''' <summary>
    ''' Seat ids for each side. IsNothing.IsNt decides whether one is empty, and an administrative
    ''' seat follows its competence seat only while it is empty.
    ''' </summary>
    Dim C_SedeCompetenzaDebito As Double
    Dim C_SedeAmmDebito As Double
    Dim C_SedeAmmCredito As Double
    Dim C_SedeCompetenzaCredito As Double

    Public WithEvents Check3 As System.Windows.Forms.CheckBox
    Public WithEvents V_Valuta As System.Windows.Forms.TextBox
    Public WithEvents V_Euro As System.Windows.Forms.TextBox
    Public WithEvents Iddate As System.Windows.Forms.TextBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents ComboSedeAmm1 As System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto1 As System.Windows.Forms.ComboBox
    Public WithEvents DC_Valuta As System.Windows.Forms.ComboBox
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Option13, Option14 and Option15 are cleared by hand so only one stays checked. Each newly
    ''' checked option reloads the debit account list.
    ''' </summary>
    Private Sub Option14_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option14.CheckedChanged
        If eventSender.Checked Then
            Option13.Checked = False
            Option15.Checked = False
            Carica_ContiDebito()
        End If
    End Sub

    Private Sub Option15_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option15.CheckedChanged
        If eventSender.Checked Then
            Option13.Checked = False
            Option14.Checked = False
            Carica_ContiDebito()
        End If
    End Sub



    ''' <summary>
    ''' Unless Check3 is checked, entering V_Euro recomputes it with CambiUtilizza.Cambio from the
    ''' currency text, the V_Valuta amount and the date. Any value typed earlier is overwritten.
    ''' With Check3 checked, the existing V_Euro text is kept.
    ''' </summary>
    Private Sub V_Euro_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles V_Euro.Enter

        If Not IsNothing.IsNt(V_Valuta.Text) And (Check3.CheckState <> 1) Then
            V_Euro.Text = CambiUtilizza.Cambio(DC_Valuta.Text, V_Valuta.Text, Iddate.Text)
        End If
        With V_Euro
            .Select(0, Len(.Text))
        End With


    End Sub


    ''' <summary>
    ''' On Enter or Tab, a numeric amount is reformatted to two decimals, for example 12.5 becomes
    ''' 12.50 with the locale's separators. Focus then goes to DcProgetto1 whether or not the text
    ''' was numeric.
    ''' </summary>
    Private Sub V_Euro_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles V_Euro.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(V_Euro.Text) Then
                ControllaVirgola(V_Euro.Text)
                V_Euro.Text = FormatNumber(V_Euro.Text, 2)
                ' Only when C_Valuta equals 1001 is the formatted V_Euro amount copied back into
                ' V_Valuta.
                If C_Valuta = 1001 Then

                    V_Valuta.Text = V_Euro.Text

                End If
            End If
            DcProgetto1.Focus()

        End If
        ' Writes KeyAscii back into the event. A zero value would mark the key as handled and
        ' suppress it.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub V_Valuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles V_Valuta.Enter
        With V_Valuta
            .Select(0, Len(.Text))
        End With


    End Sub

    ''' <summary>
    ''' Enter or Tab formats a numeric V_Valuta to two decimals and moves to V_Euro, whose Enter
    ''' handler then recomputes the converted amount.
    ''' </summary>
    Private Sub V_Valuta_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles V_Valuta.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(V_Valuta.Text) Then
                ControllaVirgola(V_Valuta.Text)
                V_Valuta.Text = FormatNumber(V_Valuta.Text, 2)

            End If
            V_Euro.Focus()

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Committing a project stores its id and reloads debit accounts before any seat is derived.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted


        If DcProgetto.SelectedValue Is Nothing Then Exit Sub

        C_progetto_Debito = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)

        Carica_ContiDebito()


        ' Ids above 10000000 take the competence seat from Sede_progetto. Any other id, or an
        ' empty one, goes to the Else branch and uses Id_SedeGlobale when no seat is set.
        If Not IsNothing.IsNt(C_progetto_Debito) And C_progetto_Debito > 10000000 Then
            C_SedeCompetenzaDebito = Sede_progetto(C_progetto_Debito)

            ' An empty administrative seat copies the project's seat. Example: project seat 7 with
            ' an empty admin seat gives 7 for both.
            If IsNothing.IsNt(C_SedeAmmDebito) Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
            End If

            If Not IsNothing.IsNt(C_SedeCompetenzaDebito) Then
                If IsNothing.IsNt(C_SedeAmmDebito) And Not IsNothing.IsNt(C_SedeCompetenzaDebito) Then
                    C_SedeAmmDebito = C_SedeCompetenzaDebito
                End If
            End If

            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)

            ' A tinted background marks a seat taken from the project. The Else branch sets
            ' &HFFFFFF instead and sends focus into ComboSede for a manual choice.
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFC0)
            ' ComboSedeAmm is shown and focused only when UsaSedeAmm is true. Otherwise the user
            ' goes straight to the debit account.
            If UsaSedeAmm() Then
                ComboSedeAmm.Visible = True
                ComboSedeAmm.Focus()
            Else
                DCDebito.Focus()
            End If


        Else

            ' Fills the competence seat from Id_SedeGlobale only when it is empty, so an earlier
            ' manual choice is kept.
            If IsNothing.IsNt(C_SedeCompetenzaDebito) Then
                C_SedeCompetenzaDebito = Id_SedeGlobale
            End If
            If Not IsNothing.IsNt(C_SedeCompetenzaDebito) Then
                If IsNothing.IsNt(C_SedeAmmDebito) And Not IsNothing.IsNt(C_SedeCompetenzaDebito) Then
                    C_SedeAmmDebito = C_SedeCompetenzaDebito
                End If
            End If

            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)

            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            ComboSede.Focus()

        End If
    End Sub
    ''' <summary>
    ''' The project can only be entered after Iddate holds a date that ControllaDate accepts for the
    ''' current project and Id_SedeGlobale. Otherwise S_WrongDate is shown and focus returns to
    ''' Iddate.
    ''' </summary>
    Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter

        If Not IsDate(Iddate.Text) Then
            Iddate.Focus()
            Exit Sub
        End If

        If Not ControllaDate(Iddate.Text, Iddate.Text, C_progetto_Debito, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
        Else
            DcProgetto.Select(0, Len(DcProgetto.Text))
        End If
    End Sub

    ''' <summary>
    ''' Only Enter (13) is handled here, not Tab. Nothing happens while no project is held.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        If Asc(e.KeyChar) = 13 Then

            If IsNothing.IsNt(C_progetto_Debito) Then Exit Sub
            On Error Resume Next
            Carica_ContiDebito()
            ComboSede.Focus()

        End If
    End Sub

    ''' <summary>
    ''' F8 without Shift reloads DcProgetto and DcProgetto1 with open projects whose short title
    ''' contains the typed text.
    ''' </summary>
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And CInt(eventArgs.Shift) = 0 Then

            sql = "Select id,titolobreve from progetti"
            If InStr(1, sql, "where") <> 0 Then
            Else
                ' The base query holds no "where", so " where " is added and the GoTo skips the "
                ' and " line. For typed text x, the query reads "... where titolobreve like '%x%'
                ' and (chiuso=0 or chiuso is null) order by titolobreve", with x as returned by
                ' Controlla_Likestringa.
                sql = sql & vbCrLf & " where "
                GoTo proseguecerca
            End If

            sql = sql & vbCrLf & " and "
proseguecerca:


            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "

            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"



            CaricaCB( _
                DcProgetto, _
                sql, _
                "TitoloBreve", _
                "id" _
                )
            CaricaCB( _
                DcProgetto1, _
                sql, _
                "TitoloBreve", _
                "id" _
                )
            On Error Resume Next
            ' After reloading, the box shows the title of the project already held, not the filter
            ' text, and selects it all.
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Debito)
            With DcProgetto
                .Select(0, Len(.Text))
            End With

        End If

        ' F9 without Shift reloads both project lists with every project, closed ones included,
        ' ordered by short title.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And CInt(eventArgs.Shift) = 0 Then


            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"

            CaricaCB( _
                DcProgetto, _
                sql, _
                "TitoloBreve", _
                "id" _
                )
            CaricaCB( _
                DcProgetto1, _
                sql, _
                "TitoloBreve", _
                "id" _
                )
            On Error Resume Next
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Debito)
            With DcProgetto
                .Select(0, Len(.Text))
            End With

        End If
    End Sub

    ''' <summary>
    ''' Leaving the project box re-derives the seats, refreshes both seat names and the currency
    ''' description, and then routes focus.
    ''' </summary>
    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
        If Not IsNothing.IsNt(C_progetto_Debito) Then

            ' Above 10000000 the seat always follows the project. Exactly 10000000 uses
            ' Id_SedeGlobale only when no seat is set yet.
            If C_progetto_Debito > 10000000 Then
                C_SedeCompetenzaDebito = Sede_progetto(C_progetto_Debito)
            ElseIf C_progetto_Debito = 10000000 And IsNothing.IsNt(C_SedeCompetenzaDebito) Then
                C_SedeCompetenzaDebito = Id_SedeGlobale
            End If


            ' A seat chosen earlier for the administrative side is not overwritten.
            If IsNothing.IsNt(C_SedeAmmDebito) Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito
            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)

            Cursor = System.Windows.Forms.Cursors.AppStarting
            If Not IsNothing.IsNt(C_Valuta) Then
                DC_Valuta.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
            End If
            On Error Resume Next
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFC0)
            Cursor = System.Windows.Forms.Cursors.Default
        End If

        ' Id 10000000 leaves the competence seat to the user: white background and focus on
        ' ComboSede. Any other value sends focus on, to ComboSedeAmm if visible or else to
        ' DCDebito.
        If C_progetto_Debito = 10000000 Then
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            ComboSede.Focus()
        Else
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFC0)
            If ComboSedeAmm.Visible Then
                ComboSedeAmm.Focus()
            Else
                DCDebito.Focus()
            End If
        End If
    End Sub

    Private Sub DcDebito_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCDebito.Enter
        With DCDebito
            .Select(0, Len(DCDebito.Text))
        End With

    End Sub

    ''' <summary>
    ''' Stores the committed debit account and moves to Descrizione. The Leave handler then decides
    ''' whether DataCombo2 is needed.
    ''' </summary>
    Private Sub DcDebito_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCDebito.SelectionChangeCommitted

        If DCDebito.SelectedValue Is Nothing Then Exit Sub

        C_ContoDebito = DCDebito.SelectedValue
        DCDebito.Text = DCDebito.GetItemText(DCDebito.SelectedItem)

        Descrizione.Focus()

    End Sub

    Private Sub DcDebito_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCDebito.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNothing.IsNt(C_ContoDebito) Then Exit Sub

            Descrizione.Focus()
        End If
    End Sub

    ''' <summary>
    ''' With no debit account chosen, focus goes to DataCombo2.
    ''' </summary>
    Private Sub DCDebito_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCDebito.Leave



        If IsNothing.IsNt(C_ContoDebito) Then
            DataCombo2.Focus()

            Exit Sub
        End If

        If Not IsNothing.IsNt(C_ContoDebito) Then
            ' Passes the account and its linked account through the shared Variabile_passaggio
            ' variables before the checks below run.
            Variabile_passaggio = C_ContoDebito

            Variabile_passaggio1 = Conto_Collegato(C_ContoDebito)

            ' When F_UsaBadge is true for the account, DataCombo2 is enabled and focused, and the
            ' IdContoLeggi test is skipped.
            If F_UsaBadge(C_ContoDebito) Then

                DataCombo2.Enabled = True
                DataCombo2.Focus()
                Exit Sub
            End If

            ' If IdContoLeggi is false for the account and its linked account, the debit contact
            ' is reset to 0, DataCombo2 is cleared and focus goes to Descrizione. Otherwise
            ' DataCombo2 is enabled for a contact.
            If IdContoLeggi(C_ContoDebito, Conto_Collegato(C_ContoDebito)) = False Then
                C_ContattoDebito = 0

                Descrizione.Enabled = True
                DataCombo2.Text = ""
                Descrizione.Focus()
                Exit Sub
            Else

                DataCombo2.Enabled = True

                DataCombo2.Focus()
            End If


        End If

        If Not IsNothing.IsNt(C_ContoDebito) Then

            If F_UsaBadge(C_ContoDebito) Then
                DataCombo2.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' For ids above 10000000, entering ComboSede recomputes the seat from the project and forwards
    ''' focus once an administrative seat is known. The seat therefore cannot be edited by hand for
    ''' such projects.
    ''' </summary>
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter


        If Not IsNothing.IsNt(C_progetto_Debito) And C_progetto_Debito > 10000000 Then
            C_SedeCompetenzaDebito = Sede_progetto(C_progetto_Debito)

            If IsNothing.IsNt(C_SedeAmmDebito) And Not IsNothing.IsNt(C_SedeCompetenzaDebito) Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito
            End If

            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
            If Not IsNothing.IsNt(C_SedeAmmDebito) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    DCDebito.Focus()
                End If
            End If
        Else
            ' Without such a project, an empty competence seat becomes Id_SedeGlobale. The
            ' administrative seat copies it only if that one is empty too.
            If IsNothing.IsNt(C_SedeCompetenzaDebito) Then
                C_SedeCompetenzaDebito = Id_SedeGlobale
                If IsNothing.IsNt(C_SedeAmmDebito) Then
                    C_SedeAmmDebito = C_SedeCompetenzaDebito
                End If
            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)


        End If
    End Sub
    ''' <summary>
    ''' A manual seat choice replaces the competence seat. The administrative seat follows it only
    ''' while empty, so an earlier admin choice is kept.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted

        If ComboSede.SelectedValue Is Nothing Then Exit Sub

        C_SedeCompetenzaDebito = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)

        If IsNothing.IsNt(C_SedeAmmDebito) And Not IsNothing.IsNt(C_SedeCompetenzaDebito) Then
            C_SedeAmmDebito = C_SedeCompetenzaDebito
        End If
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)

        If Not IsNothing.IsNt(C_SedeCompetenzaDebito) Then
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                DCDebito.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter or Tab defaults an empty administrative seat from the competence seat. It moves focus
    ''' only when a competence seat exists.
    ''' </summary>
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNothing.IsNt(C_SedeAmmDebito) And Not IsNothing.IsNt(C_SedeCompetenzaDebito) Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
            End If
            If Not IsNothing.IsNt(C_SedeCompetenzaDebito) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    DCDebito.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub ComboSede_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboSede.KeyUp

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F4 And CInt(eventArgs.Shift) = 0 Then
        End If
    End Sub
    ''' <summary>
    ''' A committed administrative seat is kept as is and focus moves to the debit account.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted

        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub

        C_SedeAmmDebito = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)


        DCDebito.Focus()
    End Sub

    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter

        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))

    End Sub

    ''' <summary>
    ''' Enter or Tab copies the competence seat into an empty administrative seat, even an empty
    ''' one, and always moves on to DCDebito.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            If IsNothing.IsNt(C_SedeAmmDebito) Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
            End If
            DCDebito.Focus()
        End If
    End Sub


    Private Sub ComboSedeAmm_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboSedeAmm.KeyUp

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And CInt(eventArgs.Shift) = 0 Then

        End If
    End Sub

    ''' <summary>
    ''' Credit side counterpart of ComboSedeAmm: stores C_SedeAmmCredito and moves to DcCredito.
    ''' </summary>
    Private Sub ComboSedeAmm1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm1.SelectionChangeCommitted

        If ComboSedeAmm1.SelectedValue Is Nothing Then Exit Sub

        C_SedeAmmCredito = ComboSedeAmm1.SelectedValue
        ComboSedeAmm1.Text = ComboSedeAmm1.GetItemText(ComboSedeAmm1.SelectedItem)


        DcCredito.Focus()

    End Sub

    Private Sub ComboSedeAmm1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm1.Enter

        ComboSedeAmm1.Select(0, Len(ComboSedeAmm1.Text))

    End Sub
    ''' <summary>
    ''' On Enter or Tab, an empty credit administrative seat takes C_SedeCompetenzaCredito only if
    ''' that is set. Focus always moves to DcCredito.
    ''' </summary>
    Private Sub ComboSedeAmm1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm1.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            If IsNothing.IsNt(C_SedeAmmCredito) And Not IsNothing.IsNt(C_SedeCompetenzaCredito) Then
                C_SedeAmmCredito = C_SedeCompetenzaCredito
                ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmCredito)
            End If
            DcCredito.Focus()
        End If
    End Sub
End Class
