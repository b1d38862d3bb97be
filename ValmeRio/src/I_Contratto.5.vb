' Handles project and seat selection on the contract entry form and sets its label captions for
' the client language. Choosing a project, by committing a list item or by pressing Enter or Tab,
' looks up that project's seat with Sede_progetto into C_Sede. C_SedeAmm is filled from C_Sede
' only while it is still empty. Both seats are shown as city names read through CaricaValore from
' elencosedi. Focus then moves to ComboSede, whose Enter handler passes it on to ComboSedeAmm or
' Data, so the seat combo is stepped over rather than edited. C_Progetto, C_Sede and C_SedeAmm are
' shared by these handlers.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class I_Contratto
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' The Text of each of these labels is rewritten by TraduciFormI_Contratto according to
	''' Id_LinguaClient.
	''' </summary>
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label23 As System.Windows.Forms.Label
	Public WithEvents Label22 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label16 As System.Windows.Forms.Label
	Public WithEvents Label17 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label

    ''' <summary>
    ''' Runs when the user commits a list choice. It stores the project id, then derives the two
    ''' seats and refreshes their city names.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcProgetto.SelectionChangeCommitted

        ' Typed text that matches no item leaves SelectedValue empty. The handler then stops and
        ' keeps the previous C_Progetto.
        If DcProgetto.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_Progetto = DcProgetto.SelectedValue
        ' Sets the visible text to the committed item's display text, so the box shows the chosen
        ' title and not a partial entry.
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)

        If Not IsNt(C_Progetto) Then

            Cursor = System.Windows.Forms.Cursors.AppStarting

            ' Only an empty C_SedeAmm takes the project's seat. If the project's seat is 5 and
            ' C_SedeAmm is empty, both become 5; if C_SedeAmm already holds 3, it stays 3.
            C_Sede = Sede_progetto(C_Progetto)

            If Not IsNt(C_Sede) Then
                If IsNt(C_SedeAmm) Then
                    C_SedeAmm = C_Sede
                End If
            End If

            ' Both boxes are refreshed even if the seat lookup came back empty.
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)

            Cursor = System.Windows.Forms.Cursors.Default

            ComboSede.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) repeats the seat derivation for the project already held in
    ''' C_Progetto. It does not read the list selection.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles DcProgetto.KeyPress
        If (Asc(e.KeyChar) = 13) Or (Asc(e.KeyChar) = 9) Then
            If Not IsNt(C_Progetto) Then
                Cursor = System.Windows.Forms.Cursors.AppStarting

                C_Sede = Sede_progetto(C_Progetto)
                C_Sede = Sede_progetto(C_Progetto)
                If Not IsNt(C_Sede) Then
                    If IsNt(C_SedeAmm) Then
                        C_SedeAmm = C_Sede
                    End If

                End If

                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
                Cursor = System.Windows.Forms.Cursors.Default
                ComboSede.Focus()
            End If
        End If

    End Sub

	''' <summary>
	''' ComboSede never keeps focus. Entering it at once sends focus to ComboSedeAmm when UsaSedeAmm
	''' is true, and otherwise to Data.
	''' </summary>
	Private Sub ComboSede_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ComboSede.Enter
		Cursor = System.Windows.Forms.Cursors.Default
        If UsaSedeAmm() Then
            ComboSedeAmm.Focus()
        Else
            Data.Focus()
        End If
    End Sub

    Private Sub ComboSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
    End Sub

    Private Sub ComboSede_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles ComboSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

        End If
    End Sub

    ''' <summary>
    ''' A committed administrative seat replaces C_SedeAmm, even when one was already derived from
    ''' the project. Focus moves to Data only when the new value is not empty.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub

        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        If Not IsNt(C_SedeAmm) Then
            Data.Focus()
        End If
    End Sub

	''' <summary>
	''' On entry, an empty C_SedeAmm falls back to C_Sede. The whole text is then selected, so
	''' typing replaces it.
	''' </summary>
	Private Sub ComboSedeAmm_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ComboSedeAmm.Enter
		If IsNt(C_SedeAmm) And Not IsNt(C_Sede) Then
			C_SedeAmm = C_Sede
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		End If
        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
	End Sub

    ''' <summary>
    ''' Enter or Tab moves on to Data only when an administrative seat is held. Otherwise focus
    ''' stays here.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(C_SedeAmm) Then
                Data.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets label captions by language code. On Error Resume Next keeps one failing assignment from
    ''' stopping the rest.
    ''' </summary>
    Private Sub TraduciFormI_Contratto()
        On Error Resume Next


        ' Codes other than EN, ES, PO and FR, including an empty one, fall to Case Else and get
        ' the Italian captions.
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Project"
                Label11.Text = "Description"
                Label12.Text = "NGO in kind"
                Label16.Text = "NGO Cash"
                Label17.Text = "Local Partner"
                Label2.Text = "Date"
                Label21.Text = "Contract Donor"
                Label22.Text = "Branch"
                Label23.Text = "Field"
                Label3.Text = "Currency"
                Label4.Text = "Debit"
                Label5.Text = "Donor"
                Label6.Text = "Total Project"
                Label7.Text = "Donor"
                Label8.Text = "Credit"
                Label9.Text = "Other Partners"
            Case "ES"
                Label1.Text = "Proyecto"
                Label11.Text = "Descripción"
                Label12.Text = "Ong no financiero"
                Label16.Text = "ONG Efectivo"
                Label17.Text = "Socio Local"
                Label2.Text = "Fecha"
                Label21.Text = "Contrato Donantes"
                Label22.Text = "Rama Principal"
                Label23.Text = "Rama"
                Label3.Text = "Moneda"
                Label4.Text = "Débito"
                Label5.Text = "Donante"
                Label6.Text = "Total del proyecto"
                Label7.Text = "Donante"
                Label8.Text = "Haber"
                Label9.Text = "Otros Socios"
            Case "PO"
                Label1.Text = "Projeto"
                Label11.Text = "Descrição"
                Label12.Text = "Ong Valorizado"
                Label16.Text = "ONGs Dinheiro"
                Label17.Text = "C/Part local"
                Label2.Text = "Data"
                Label21.Text = "Contrato Doador"
                Label22.Text = "Filial Comp."
                Label23.Text = "Filial"
                Label3.Text = "Moeda"
                Label4.Text = "Débito"
                Label5.Text = "Doador"
                Label6.Text = "Total do projeto"
                Label7.Text = "Doador"
                Label8.Text = "Have"
                Label9.Text = "Outros Parceiros"
            Case "FR"
                Label1.Text = "Projet"
                Label11.Text = "Description"
                Label12.Text = "ONG Estimé"
                Label16.Text = "ONG trésorerie"
                Label17.Text = "C/partie locale"
                Label2.Text = "Date"
                Label21.Text = "Contrat Donateur"
                Label22.Text = "Branche Comp."
                Label23.Text = "Branche"
                Label3.Text = "Devise"
                Label4.Text = "Donner"
                Label5.Text = "Donateur"
                Label6.Text = "Total du projet"
                Label7.Text = "Donateur"
                Label8.Text = "Crédit"
                Label9.Text = "Autres partenaires"
            Case Else

                Label1.Text = "Progetto"
                Label11.Text = "Descrizione"
                Label12.Text = "Ong Valorizzato"
                Label16.Text = "ONG Cash"
                Label17.Text = "C/Parte Locale"
                Label2.Text = "Data"
                Label21.Text = "Contratto Donor"
                Label22.Text = "Sede Comp."
                Label23.Text = "Sede Amm."
                Label3.Text = "Valuta"
                Label4.Text = "Dare"
                Label5.Text = "Donor"
                Label6.Text = "Totale progetto"
                Label7.Text = "Donor"
                Label8.Text = "Avere"
                Label9.Text = "Altri Partner"
        End Select
    End Sub
End Class
