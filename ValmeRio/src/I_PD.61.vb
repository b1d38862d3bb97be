' Event handlers for two site combo boxes on the I_PD form: BP24ComboSede sets PD_SedeCom and
' BP24Field sets PD_SedeAmm. Each choice is written into the per-machine table TempLggBusta plus
' NomePc, in the idsedeCompetenza and idsedeAmm columns. When PD_SedeAmm is still IsNt, it falls
' back to Id_SedeGlobale, or to PD_SedeCom on leaving the first combo. UsaSedeAmm() decides
' whether focus stops on BP24Field or skips straight to BP24DcValuta.
Option Strict Off
Option Explicit On
Imports ADODB
Imports System.Data.OleDb

Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Ignores commits with no selected value and keeps the displayed text in step with the chosen
	''' item.
	''' </summary>
	Private Sub BP24ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles BP24ComboSede.SelectionChangeCommitted
        If BP24ComboSede.SelectedValue Is Nothing Then Exit Sub
		PD_SedeCom = BP24ComboSede.SelectedValue
        BP24ComboSede.Text = BP24ComboSede.GetItemText(BP24ComboSede.SelectedItem)
        ' Defaults the admin site to the global site and shows its città name, so the second combo
        ' is never left blank.
        If IsNt(PD_SedeAmm) Then
            PD_SedeAmm = Id_SedeGlobale
            BP24Field.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        End If
        BP24Frame2.Enabled = True
        BP24_DGBustaPaga.Visible = True

        ' From here on, a failed update does not stop the focus move below.
        On Error Resume Next
        cn.Execute("update TempLggBusta" & NomePc & " set idsedeCompetenza = " & PD_SedeCom)
        cn.Execute("update TempLggBusta" & NomePc & " set idsedeAmm = " & PD_SedeAmm)
        ' Focus goes to the admin-site combo only when UsaSedeAmm() is true; otherwise it skips to
        ' the currency field.
        If UsaSedeAmm() Then
            BP24Field.Focus()
        Else
            BP24DcValuta.Focus()
        End If
    End Sub
	
	Private Sub BP24ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BP24ComboSede.Enter
        ' When PD_ProgR exceeds 10000001, the grid is enabled and focus moves on at once instead
        ' of waiting in this combo.
        If PD_ProgR > 10000001 Then
            BP24Frame2.Enabled = True
            BP24_DGBustaPaga.Visible = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            If IsNt(PD_SedeAmm) Then PD_SedeAmm = Id_SedeGlobale
            BP24Field.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
            If UsaSedeAmm() Then
                BP24Field.Focus()
            Else
                BP24DcValuta.Focus()
            End If

        Else
            ' Otherwise the whole text is selected so typing replaces it.
            With BP24ComboSede
                .Select(0, Len(.Text))
            End With
		End If
	End Sub
	
	Private Sub BP24ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BP24ComboSede.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		' Enter (13) or Tab (9) is swallowed and used to advance focus, but only once a competence
		' site exists.
		If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNt(PD_SedeAmm) Then PD_SedeAmm = Id_SedeGlobale
            If Not IsNt(PD_SedeCom) Then
                BP24Field.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
                If UsaSedeAmm() Then
                    BP24Field.Focus()
                Else
                    BP24DcValuta.Focus()
                End If
            End If
		End If
	End Sub
	
	''' <summary>
	''' Nothing is written until a competence site is chosen.
	''' </summary>
	Private Sub BP24ComboSede_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles BP24ComboSede.Leave
        If IsNt(PD_SedeCom) Then Exit Sub

		Cn.Execute("update TempLggBusta" & NomePc & " set idsedeCompetenza = " & PD_SedeCom)
        ' Here a missing admin site falls back to the competence site, not to Id_SedeGlobale.
        If IsNt(PD_SedeAmm) Then PD_SedeAmm = PD_SedeCom

		Cn.Execute("update TempLggBusta" & NomePc & " set idsedeAmm = " & PD_SedeAmm)
	End Sub
	
	''' <summary>
	''' Commits the admin site and writes only the idsedeamm column.
	''' </summary>
	Private Sub BP24Field_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles BP24Field.SelectionChangeCommitted
        If BP24Field.SelectedValue Is Nothing Then Exit Sub
		PD_SedeAmm = BP24Field.SelectedValue
        BP24Field.Text = BP24Field.GetItemText(BP24Field.SelectedItem)
		
		' Update errors are passed over, so focus still moves to the currency field.
		On Error Resume Next
		cn.Execute("update TempLggBusta" & NomePc & " set idsedeamm = " & PD_SedeAmm)
        If Not IsNt(PD_SedeAmm) Then
            BP24DcValuta.Focus()
        End If
	End Sub
	
	Private Sub BP24Field_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BP24Field.Enter
        ' Without PD_ProgR, the user is sent back to BP24DcProgetto before any site can be set.
        If IsNt(PD_ProgR) Then
            BP24DcProgetto.Focus()
            Exit Sub
        End If
        If IsNt(PD_SedeAmm) Then
            PD_SedeAmm = Id_SedeGlobale
            BP24Field.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        End If
		BP24Field.Select(0, Len(BP24Field.Text))
        ' When UsaSedeAmm() is false, this combo is passed straight through.
        If Not UsaSedeAmm() Then BP24DcValuta.Focus()

	End Sub
	
	Private Sub BP24Field_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BP24Field.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		' Enter or Tab moves on only when an admin site is set.
		If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNt(PD_SedeAmm) Then
                BP24DcValuta.Focus()
            End If
		End If
	End Sub
	
	Private Sub BP24Field_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles BP24Field.Leave
		' Leaving with no admin site writes nothing.
		If IsNt(PD_SedeAmm) Then Exit Sub
		
        ' Both columns are rewritten when a payslip site is set, not just the admin site.
        If Not IsNt(PD_SedeCom) Then Cn.Execute("update TempLggBusta" & NomePc & " set idsedeCompetenza = " & PD_SedeCom)
		Cn.Execute("update TempLggBusta" & NomePc & " set idsedeAmm = " & PD_SedeAmm)

	End Sub
End Class
