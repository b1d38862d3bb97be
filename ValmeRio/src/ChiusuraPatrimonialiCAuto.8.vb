' Lets the user pick a display language for the form and then rewrites its captions in that
' language. Entering the language combo fills it with the choices and preselects the current value
' from F_Lingua. Choosing a non-empty entry, or pressing Enter or Tab in the combo, hides the
' combo and runs TraduciFormChiusuraPatrimonialiCAuto. That routine picks the caption set from
' Id_LinguaClient, not from the combo text.
Partial Friend Class ChiusuraPatrimonialiCAuto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' If the text is empty, nothing happens and the combo stays visible, so the user can still
    ''' choose.
    ''' </summary>
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
        If Me.ComboLingua.Text <> "" Then
            ComboLingua.Visible = False
            TraduciFormChiusuraPatrimonialiCAuto()
        End If
    End Sub

    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter

        ' Any error while filling or selecting is skipped, so entering the combo never raises an
        ' exception to the user.
        On Error Resume Next
        With Me.ComboLingua
            ' The list is cleared before the items are added, so entering the combo again does not
            ' add duplicate entries.
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
        End With
        ' The text is set after the items are added, so a matching entry can be shown. F_Lingua is
        ' called with an empty argument.
        Me.ComboLingua.Text = F_Lingua("")
        With Me.ComboLingua
            ' Selects the whole text so that typing replaces it instead of appending to it.
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) and Tab (9) confirm the choice the same way a selection change does. Other
        ' keys pass through.
        If (KeyAscii = 13 Or KeyAscii = 9) Then
            If Me.ComboLingua.Text <> "" Then
                ComboLingua.Visible = False
                TraduciFormChiusuraPatrimonialiCAuto()
            End If
        End If
        ' KeyAscii is never changed here, so the key is written back as typed. The Handled branch
        ' only applies to a null character.
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub TraduciFormChiusuraPatrimonialiCAuto()
        ' A failing caption assignment is skipped, and the remaining labels are still set.
        On Error Resume Next

        ' Only EN, ES, PO and FR have their own caption sets.
        Select Case Id_LinguaClient
            Case "EN"
                Descrizione.Text = "Diversion to NGO"
                Label1.Text = "Record Date"
                Label10.Text = "Account"
                Label11.Text = "F7-F8-F9-F10 to filter"
                Label18.Text = "Exclude NGO Quote"
                Label2.Text = "Description"
                Label21.Text = "Closure Branches To NGO"
                Label3.Text = "NGO Balance"
                Label4.Text = "Balance projects"
                Label5.Text = "Branch"
                Label6.Text = "Use P and L C/Account"
                Label7.Text = "Date"
                Label9.Text = "Last Rcd. Number"
            Case "ES"
                Descrizione.Text = "Desvio para ONG"
                Label1.Text = "Fecha de Registro"
                Label10.Text = "Cuenta"
                Label11.Text = "F7-F8-F9-F10 para filtrar"
                Label18.Text = "Excluir ONG Cita"
                Label2.Text = "Descripción"
                Label21.Text = "Cierre de la sede de la ONG"
                Label3.Text = "Balance ONG"
                Label4.Text = "Balance Proyectos"
                Label5.Text = "Rama"
                Label6.Text = "Utilice C/transitoria Económico"
                Label7.Text = "Fecha"
                Label9.Text = "Último Número de inscripción."
            Case "PO"
                Descrizione.Text = "Desvío a ONG"
                Label1.Text = "Data de Entrada"
                Label10.Text = "Conta"
                Label11.Text = "F7-F8-F9-F10 para filtrar"
                Label18.Text = "Excluir ONGs"
                Label2.Text = "Descrição"
                Label21.Text = "Fechamento da sede da ONG"
                Label3.Text = "ONGs Balanza"
                Label4.Text = "Saldo projetos"
                Label5.Text = "Filial"
                Label6.Text = "Use C/transitória Economic"
                Label7.Text = "Data"
                Label9.Text = "Último Número Reg."
            Case "FR"
                Descrizione.Text = "Détournement vers ONG"
                Label1.Text = "Date d'inscription"
                Label10.Text = "Compte"
                Label11.Text = "F7-F8-F9-F10 pour filtrer"
                Label18.Text = "Exclure les ONG"
                Label2.Text = "Description"
                Label21.Text = "Fermeture du siège de l'ONG"
                Label3.Text = "Solde ONG"
                Label4.Text = "Solde Projets"
                Label5.Text = "Branche"
                Label6.Text = "Utilisez C/transitoire économique"
                Label7.Text = "Date"
                Label9.Text = "Dernière Nombre Reg."
            ' This branch gives the default captions for "IT", for an empty value and for any code
            ' not listed above. For example, choosing IT in the combo ends up here, because there
            ' is no "IT" case.
            Case Else
                Descrizione.Text = "G/Conto a Ong"
                Label1.Text = "Data Registrazione"
                Label10.Text = "Conto"
                Label11.Text = "F7-F8-F9-F10 per filtrare"
                Label18.Text = "Escludi ONG"
                Label2.Text = "Descrizione"
                Label21.Text = "Chiusura Sede alla ONG"
                Label3.Text = "Saldo Ong"
                Label4.Text = "Saldo progetti"
                Label5.Text = "Sede"
                Label6.Text = "Usa C/transitorio Economico"
                Label7.Text = "Data"
                Label9.Text = "Ultimo Numero Reg."
        End Select
    End Sub
End Class
