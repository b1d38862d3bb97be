' Handles the keys and selections for the credit side of an entry whose debit side is held in
' C_progetto_Debito and C_SedeCompetenzaDebito. Each handler writes the user's choice into a
' shared field, such as C_progetto_Credito, C_SedeCompetenzaCredito, C_SedeAmmCredito or
' C_ContoAppoggio, and other handlers read it back later. Enter or Tab moves focus along the
' chain: date, project, site, admin site or account, and finally Command1. Choosing or confirming
' a project reloads the credit account list through Carica_ContiCredito. Leaving the project field
' fills in any missing sites and checks the date against the chosen project.
Partial Friend Class I_GiroConto
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Stays disabled until a transit account has been committed in DcCTransitorio; both
   ''' DcCTransitorio handlers enable it.
   ''' </summary>
   Public WithEvents Command1 As System.Windows.Forms.Button

   ''' <summary>
   ''' Passed to Formatta_data and read straight after the call to decide whether the formatted text
   ''' replaces what the user typed.
   ''' </summary>
   Dim valida As Boolean

   ''' <summary>
   ''' Only Enter (13) or Tab (9) triggers validation. Empty text exits with focus unchanged. Text
   ''' that fails formatting is selected so the user can retype it. A valid date is then passed to
   ''' ControllaDate as both arguments, with project 10000001 and the global site; only if that
   ''' passes does focus move to DcProgetto.
   ''' </summary>
   Private Sub Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddate.KeyPress
      Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
      If KeyAscii = 13 Or KeyAscii = 9 Then
         If IsNt(Iddate.Text) Then Exit Sub
         Val_Data = Iddate.Text
         Formatta_data(Val_Data, valida)
         If Not valida And Not IsNt(Val_Data) Then Iddate.Select(0, Len(Iddate.Text)) : Exit Sub
         If valida Then Iddate.Text = Val_Data
         If Not ControllaDate(Iddate.Text, Iddate.Text, 10000001, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
         Else
            DcProgetto.Focus()
         End If
      End If
      eventArgs.KeyChar = Chr(KeyAscii)
      If KeyAscii = 0 Then eventArgs.Handled = True
   End Sub


   ''' <summary>
   ''' Builds the credit account query from the option buttons. Option12, and the case where no
   ''' option is checked, list accounts of project 10000001 plus the credit project. Option10 and
   ''' Option11 list only the credit project, or 10000001 when none is set. Option10 puts the code
   ''' before the name and sorts by it. Every branch drops accounts whose ContoReport ends in ".0".
   ''' Example: with C_progetto_Credito = 10000050 and Option12 checked, the filter becomes
   ''' (idprogetto = 10000001) or (idprogetto = 10000050).
   ''' </summary>
   Private Sub Carica_ContiCredito()

      If Option12.Checked = True Then
         sql = "SELECT  "
         sql = sql & vbCrLf & " Idconto, "
         sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
         sql = sql & vbCrLf & " From conti "
         sql = sql & vbCrLf & " where ("
         sql = sql & vbCrLf & " (idprogetto = 10000001) "
         If Not IsNt(C_progetto_Credito) Then
            sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_Credito & ") "
         End If
         sql = sql & vbCrLf & " )"
         sql = sql & vbCrLf & " and not (contoreport like '%.0')"
         sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
      ElseIf Option10.Checked = True Then
         sql = "SELECT  "
         sql = sql & vbCrLf & " Idconto, "
         sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
         sql = sql & vbCrLf & " From conti "
         sql = sql & vbCrLf & " where ("
         sql = sql & vbCrLf & " idprogetto =  "
         If IsNt(C_progetto_Credito) Then
            sql = sql & vbCrLf & " 10000001"
         Else
            ' The id is appended with no vbCrLf so it follows "idprogetto =" on the same line.
            sql = sql & C_progetto_Credito
         End If
         sql = sql & vbCrLf & " )"
         sql = sql & vbCrLf & " and not (contoreport like '%.0')"
         sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
      Else
         If Option11.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_progetto_Credito) Then
               sql = sql & vbCrLf & " 10000001"
            Else
               sql = sql & C_progetto_Credito
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
         Else
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If Not IsNt(C_progetto_Credito) Then
               sql = sql & vbCrLf & " or "
               sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_Credito & ") "
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
         End If
      End If

      ' Binds DcCredito with NomeConto as the shown text and idconto as the value, so
      ' SelectedValue returns the account id.
      CaricaCB(DcCredito, sql, "NomeConto", "idconto")
      On Error Resume Next
      ' Restores the account chosen earlier. The lookup uses the same column order as the
      ' NomeConto alias for the active option, so the text matches an item in the list. Errors
      ' from the lookup are ignored.
      If Not IsNt(C_ContoCredito) Then DcCredito.Text = CaricaValore("conti", If(Option10.Checked, "contoreport + ' ' + nomeconto", "nomeconto + ' ' + contoreport"), "idconto", C_ContoCredito)
   End Sub


   Private Sub DcCTransitorio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCTransitorio.Enter

      ' Selecting all text on entry means typing replaces the current account name.
      DcCTransitorio.Select(0, Len(DcCTransitorio.Text))
   End Sub

   Private Sub DcCTransitorio_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcCTransitorio.SelectionChangeCommitted

      If DcCTransitorio.SelectedValue Is Nothing Then
         Exit Sub
      Else
         ' The committed value is the account id, because CaricaCB bound it as the value member.
         C_ContoAppoggio = DcCTransitorio.SelectedValue
         DcCTransitorio.Text = DcCTransitorio.GetItemText(DcCTransitorio.SelectedItem)
         If Not IsNt(C_ContoAppoggio) Then
            Command1.Enabled = True
            Command1.Focus()
         End If
      End If
   End Sub

   Private Sub DcCTransitorio_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcCTransitorio.KeyPress

      ' Typed text alone does not set C_ContoAppoggio, so Enter or Tab enables Command1 only if an
      ' account was committed before.
      If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
         On Error Resume Next
         If Not IsNt(C_ContoAppoggio) Then
            Command1.Enabled = True : Command1.Focus()
         End If
      End If
   End Sub

   Private Sub ComboSede1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede1.Enter

      ' For a project above 10000001, the project decides the competence site. The admin site
      ' copies it only when the admin site is still empty.
      If Not IsNt(C_progetto_Credito) And C_progetto_Credito > 10000001 Then
         C_SedeCompetenzaCredito = Sede_progetto(C_progetto_Credito)
         If IsNt(C_SedeAmmCredito) And Not IsNt(C_SedeCompetenzaCredito) Then
            C_SedeAmmCredito = C_SedeCompetenzaCredito
            ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmCredito)
         End If
      Else
         If IsNt(C_SedeCompetenzaCredito) Then
            ' With no project-specific site, the competence site defaults to the global site, and
            ' the admin site follows when it is empty.
            C_SedeCompetenzaCredito = Id_SedeGlobale
            If IsNt(C_SedeAmmCredito) And Not IsNt(C_SedeCompetenzaCredito) Then
               C_SedeAmmCredito = C_SedeCompetenzaCredito
            Else
            End If
         Else

         End If
      End If
      ' Both combos are refreshed from the ids here, so text the user typed is replaced by the
      ' stored site names.
      ComboSede1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaCredito)
      ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmCredito)
      ComboSede1.Select(0, Len(ComboSede1.Text))
   End Sub

   Private Sub ComboSede1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede1.SelectionChangeCommitted

      If ComboSede1.SelectedValue Is Nothing Then
         Exit Sub
      Else
         C_SedeCompetenzaCredito = ComboSede1.SelectedValue
         ComboSede1.Text = ComboSede1.GetItemText(ComboSede1.SelectedItem)
         ' A site the user has already set for administration is kept; only an empty one copies
         ' the competence site.
         If IsNt(C_SedeAmmCredito) And Not IsNt(C_SedeCompetenzaCredito) Then
            C_SedeAmmCredito = C_SedeCompetenzaCredito
            ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmCredito)
         Else

         End If
         If Not IsNt(C_SedeCompetenzaCredito) Then
            ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmCredito)
            ' UsaSedeAmm decides whether the admin site field is part of the focus path or is
            ' skipped in favour of the account list.
            If UsaSedeAmm() Then
               ComboSedeAmm1.Focus()
            Else
               DcCredito.Focus()
            End If
         End If
      End If
   End Sub

   Private Sub ComboSede1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede1.KeyPress

      ' Repeats the commit logic without storing a value, so it acts on whatever
      ' C_SedeCompetenzaCredito already holds.
      If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
         If IsNt(C_SedeAmmCredito) And Not IsNt(C_SedeCompetenzaCredito) Then
            C_SedeAmmCredito = C_SedeCompetenzaCredito
            ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmCredito)
         Else

         End If
         If Not IsNt(C_SedeCompetenzaCredito) Then
            ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmCredito)
            If UsaSedeAmm() Then
               ComboSedeAmm1.Focus()
            Else
               DcCredito.Focus()
            End If
         End If
      End If
   End Sub

   Private Sub DcProgetto1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto1.SelectionChangeCommitted

      If DcProgetto1.SelectedValue Is Nothing Then
         Exit Sub
      Else
         C_progetto_Credito = DcProgetto1.SelectedValue
         DcProgetto1.Text = DcProgetto1.GetItemText(DcProgetto1.SelectedItem)
         ' For projects above 10000001 the site field is skipped, because DcProgetto1_Leave
         ' derives the site from the project. Other projects send focus to ComboSede1 so a site
         ' can be chosen. The account list is reloaded in both cases.
         If C_progetto_Credito > 10000001 Then

            Carica_ContiCredito()

            If UsaSedeAmm() Then
               ComboSedeAmm1.Focus()
            Else
               DcCredito.Focus()
            End If
         Else
            ComboSede1.Focus()
            Carica_ContiCredito()
         End If
      End If
   End Sub

   Private Sub DcProgetto1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto1.Enter
      On Error Resume Next
      ' Offers the debit project as the default credit project when none is chosen yet.
      If IsNt(C_progetto_Credito) Then
         If Not IsNt(C_progetto_Debito) Then
            C_progetto_Credito = C_progetto_Debito
         End If
      End If
      DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Credito)
      DcProgetto1.Select(0, Len(DcProgetto1.Text))

   End Sub

   Private Sub DcProgetto1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto1.KeyPress

      If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
         ' Uses the project already committed through selection; typed text does not change
         ' C_progetto_Credito.
         If C_progetto_Credito > 10000001 Then

            If UsaSedeAmm() Then
               ComboSedeAmm1.Focus()
            Else
               DcCredito.Focus()
            End If
            Carica_ContiCredito()
         Else
            ComboSede1.Focus()
            Carica_ContiCredito()
         End If
      End If
   End Sub

   Private Sub DcProgetto1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto1.Leave

      If IsNt(C_progetto_Credito) Then Exit Sub
      ' Fallback order for the competence site: the site of a project above 10000001 overrides
      ' everything; otherwise the debit side's site fills it only when it is empty. Example:
      ' credit project 10000001 with no site takes the debit site, and an empty admin site then
      ' copies it.
      If IsNt(C_SedeCompetenzaCredito) Then C_SedeCompetenzaCredito = C_SedeCompetenzaDebito
      If C_progetto_Credito > 10000001 Then
         C_SedeCompetenzaCredito = Sede_progetto(C_progetto_Credito)
         If IsNt(C_SedeAmmCredito) Then C_SedeAmmCredito = C_SedeCompetenzaCredito
      Else
         If C_progetto_Debito = 10000001 And IsNt(C_SedeCompetenzaCredito) Then
            C_SedeCompetenzaCredito = C_SedeCompetenzaDebito
         End If
      End If
      If IsNt(C_SedeAmmCredito) Then C_SedeAmmCredito = C_SedeCompetenzaCredito
      ComboSede1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaCredito)
      ComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmCredito)

      ' An unreadable date sends focus back to Iddate with no message.
      If Not IsDate(Iddate.Text) Then Iddate.Focus() : Exit Sub
      ' When DataDefinitivaLeggi rejects the date, focus returns to Iddate silently. Only the
      ' project check below shows S_WrongDate.
      If DataDefinitivaLeggi(CDate(Iddate.Text)) = True Then
         'OK
      Else
         Iddate.Focus() : Exit Sub
      End If

      ' This period check uses the credit project chosen here.
      If DataDefinitivaProgetto(CDate(Iddate.Text), C_progetto_Credito) = False Then
         MsgBox(S_WrongDate, MsgBoxStyle.Critical)
         Iddate.Focus()
      Else
      End If
   End Sub

End Class
