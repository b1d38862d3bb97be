' A form lets the user pick a contact from a combo box filled from the contatti table, leaving out
' four idtipoanagrafica values, and stores the choice in the shared Id_Badge and N_Badge values.
' Load fills the list and, when N_Badge already holds text, turns it back into an id and shows
' that contact. Choosing an item or pressing Enter refreshes the badge text and moves focus to a
' field on another form, if one is loaded. F8 filters the list by the typed text, and Delete
' clears the choice.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class Scegli_Badge
    Inherits System.Windows.Forms.Form

	Private Sub DcContatti_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCContatti.SelectionChangeCommitted
        ' SelectedValue is Nothing when no item is committed, and returning here leaves Id_Badge
        ' as it was.
        If DCContatti.SelectedValue Is Nothing Then Exit Sub

        Id_Badge = DCContatti.SelectedValue
        DCContatti.Text = DCContatti.GetItemText(DCContatti.SelectedItem)
        TestoBadge.Text = F_Badge(Id_Badge)
        N_Badge = TestoBadge.Text
        ' Focus goes to the first of the two forms for which IsLd returns true. If neither does,
        ' focus stays on this form.
        If IsLd("i_partita_doppia_ConValuta") Then
            i_partita_doppia_ConValuta.Description.Focus()
        Else
            If IsLd("M_Partitadoppia_errori") Then
                M_Partitadoppia_errori.DataCombo2.Focus()
            Else

            End If
        End If
    End Sub


    Private Sub DcContatti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCContatti.Enter
        With DCContatti
            ' On entry the text is rebuilt from the current Id_Badge with the same name-plus-badge
            ' expression the list shows, then fully selected so typing replaces it.
            .Text = CaricaValore("contatti", "NomeSocietà  + ' ' + Badge ", "idcontatto", Id_Badge)
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DcContatti_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCContatti.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)


        ' Enter (13) uses the Id_Badge already stored, not the typed text, so typing without
        ' choosing an item keeps the previous badge.
        If KeyAscii = 13 Then
            TestoBadge.Text = F_Badge(Id_Badge)
            N_Badge = TestoBadge.Text
            If IsLd("i_partita_doppia_ConValuta") Then
                i_partita_doppia_ConValuta.Description.Focus()
                Exit Sub
            Else
                If IsLd("M_Partitadoppia_errori") Then
                    M_Partitadoppia_errori.DataCombo2.Focus()
                Else

                End If
            End If
        Else

        End If
    End Sub

    Private Sub DCContatti_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCContatti.KeyUp

        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift
        ' Delete with no modifier key resets Id_Badge to 0 and recomputes the badge text from
        ' that.
        If KeyCode = System.Windows.Forms.Keys.Delete And Shift = 0 Then
            Id_Badge = 0
            TestoBadge.Text = F_Badge(Id_Badge)
            N_Badge = TestoBadge.Text

        End If
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then

            sql = "SELECT "
            sql = sql & vbCrLf & " P.idContatto, "
            sql = sql & vbCrLf & " P.NomeSocietà  + ' ' + p.Badge as nomesocietà"
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " contatti AS P where (not idtipoanagrafica = 1 and not idtipoanagrafica = 8 and not idtipoanagrafica =17 and not idtipoanagrafica=18) "
            sql = sql & vbCrLf & " and ( "
            ' The typed text passes through Controlla_Likestringa and is placed in three LIKE
            ' patterns, so a row matches on the name, the badge, or both joined by a space.
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DCContatti.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DCContatti.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DCContatti.Text) & "%' )"
            sql = sql & vbCrLf & " order by "
            sql = sql & vbCrLf & " P.NomeSocietà  + ' ' + p.Badge "
            CaricaCB(DCContatti, sql, "nomesocietà", "idcontatto")
            ' After filtering, the text shows only nomesocietà for the current Id_Badge, not the
            ' joined name and badge used elsewhere.
            DCContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Badge)

        End If
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    Private Sub Scegli_Badge_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Call TraduciFormScegli_Badge()
        sql = "SELECT "
        sql = sql & vbCrLf & " P.idContatto, "
        sql = sql & vbCrLf & " P.NomeSocietà  + ' ' + p.Badge as nomesocietà"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " contatti AS P where not idtipoanagrafica = 1 and not idtipoanagrafica = 8 and not idtipoanagrafica =17 and not idtipoanagrafica=18"
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " P.NomeSocietà  + ' ' + p.Badge "
        CaricaCB(DCContatti, sql, "nomesocietà", "idcontatto")

        ' If the CDbl conversion or the lookup raises an error, it is skipped and Load carries on.
        On Error Resume Next
        DCContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", CDbl(Id_Badge))

        On Error Resume Next
        ' A non-empty N_Badge takes precedence: the id is recomputed from it and the box text
        ' replaced.
        If IsNt(N_Badge) = False Then
            Id_Badge = F_IdBadge(N_Badge)
            TestoBadge.Text = N_Badge

            With DCContatti
                .Text = CaricaValore("contatti", "NomeSocietà  + ' ' + Badge ", "idcontatto", Id_Badge)
                .Select(0, Len(.Text))
            End With

        End If

    End Sub
    Private Sub TraduciFormScegli_Badge()

        On Error Resume Next

        ' Any language code not listed falls back to the Italian caption.
        Select Case Id_LinguaClient
            Case "EN"
                Label21.Text = "Select BADGE"
            Case "ES"
                Label21.Text = "Seleccione BADGE"
            Case "PO"
                Label21.Text = "Escolha BADGEs"
            Case "FR"
                Label21.Text = "Choix BADGE"
            Case Else
                Label21.Text = "Scelta BADGE"
        End Select

    End Sub
End Class
