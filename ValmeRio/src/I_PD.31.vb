' Drives the lookup combo boxes on the I_PD form for project, commercial and administrative seat,
' contact, credit account and transit account. Each combo's commit or Enter/Tab handler copies the
' chosen id into a shared PD_ field and rewrites the combo text with the label fetched by
' CaricaValore. It then moves focus to the next field, so entry runs from project to seat to
' credit account to transit account and ends at GCCommand1. The project id in PD_ProgRDiv picks
' the path: above 10000001 the seat comes from the project and the seat combo is skipped,
' otherwise the seat combo is visited. GCCarica_ContiCredito reloads the credit account list
' whenever the project is confirmed, because that list is filtered by project id.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Rebuilds the GCDcCredito list from conti according to the checked GCOption button, then
	''' redisplays PD_ContoCp. GCOption12 and the fallback branch list accounts of project 10000001
	''' plus, when set, those of PD_ProgRDiv. GCOption10 and GCOption11 list only PD_ProgRDiv, or
	''' 10000001 when it is unset. Every branch drops accounts whose ContoReport ends in ".0".
	''' GCOption10 puts ContoReport first in the label and sorts by it.
	''' </summary>
	Private Sub GCCarica_ContiCredito()
		If GCOption12.Checked Then
			
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " FROM conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " (idprogetto = 10000001) "
			' Example: with PD_ProgRDiv = 10000005 the filter reads (idprogetto = 10000001) or
			' (idprogetto = 10000005).
			If IsNt(PD_ProgRDiv) = False Then
				sql = sql & vbCrLf & " or "
				sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgRDiv & ") "
			End If
			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
		ElseIf GCOption10.Checked Then 
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
			sql = sql & vbCrLf & " FROM conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " idprogetto =  "
			If IsNt(PD_ProgRDiv) Then
				sql = sql & vbCrLf & " 10000001"
			Else
				' No vbCrLf here, so the id follows "idprogetto =  " on the same line, giving e.g.
				' "idprogetto =  10000005".
				sql = sql & PD_ProgRDiv
			End If
			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
		ElseIf GCOption11.Checked Then 
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " FROM conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " idprogetto =  "
			If IsNt(PD_ProgRDiv) Then
				sql = sql & vbCrLf & " 10000001"
			Else
				sql = sql & PD_ProgRDiv
			End If
			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
		Else
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " FROM conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " (idprogetto = 10000001) "
			If IsNt(PD_ProgRDiv) = False Then
				sql = sql & vbCrLf & " or "
				sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgRDiv & ") "
			End If
			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
		End If
		
		' CaricaCB binds NomeConto as display and idconto as value, which are the aliases every
		' branch's SELECT produces.
		CaricaCB(GCDcCredito, sql, "NomeConto", "idconto")
        ' From here errors are ignored, so a failed lookup leaves the combo text as it was.
        On Error Resume Next
        ' The list was just replaced, so the label of the already chosen account is put back, if
        ' there is one.
        If IsNt(PD_ContoCp) = False Then GCDcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
	End Sub

	Private Sub GCDcCTransitorio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCDcCTransitorio.Enter
		'UPGRADE_ISSUE: oggetto GCDcCTransitorio non è stato aggiornato. Fai clic qui per ulteriori informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="E9E157F7-EF0C-4016-A38B-0A86B0A04BCB"'
		With GCDcCTransitorio
			' Selecting the whole text on entry lets typing replace it.
			GCDcCTransitorio.Select(0, Len(GCDcCTransitorio.Text))
		End With
	End Sub

    Private Sub GCDcCTransitorio_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles GCDcCTransitorio.SelectionChangeCommitted
        ' There is nothing to store when the commit leaves no selected item.
        If GCDcCTransitorio.SelectedValue Is Nothing Then Exit Sub
        PD_ContoAppoggio = GCDcCTransitorio.SelectedValue
        ' Setting the text from the item makes the combo show the bound display text rather than
        ' what was typed.
        GCDcCTransitorio.Text = GCDcCTransitorio.GetItemText(GCDcCTransitorio.SelectedItem)

        ' The transit account is the last field of the chain; once it is set, GCCommand1 becomes
        ' usable and takes focus.
        If IsNt(PD_ContoAppoggio) = False Then
            GCCommand1.Enabled = True
            GCCommand1.Focus()
        End If
    End Sub

    Private Sub GCDcCTransitorio_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles GCDcCTransitorio.KeyPress
        ' Keys.Return is 13 and Keys.Tab is 9, the character codes of Enter and Tab, so this tests
        ' the typed character against those keys.
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            On Error Resume Next
            ' Marking the key handled keeps the combo from acting on Enter/Tab itself; focus moves
            ' only through the code below.
            e.Handled = True
            ' The keyboard path uses the id already stored by SelectionChangeCommitted; text that
            ' was typed but not committed does not set PD_ContoAppoggio.
            If IsNt(PD_ContoAppoggio) = False Then
                GCCommand1.Enabled = True
                GCCommand1.Focus()
            End If
        End If
    End Sub

    Private Sub GCDcSede1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCDcSede1.Enter
        '*** CARICAMENTO MENU per selezionI ***
        If IsNt(PD_ProgRDiv) = False And PD_ProgRDiv > 10000001 Then
            PD_SedeComDiv = Sede_progetto(PD_ProgRDiv)
            If IsNt(PD_SedeAmmDiv) And IsNt(PD_SedeComDiv) = False Then
                PD_SedeAmmDiv = PD_SedeComDiv
                GCDcSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmmDiv)
            End If
        Else
            If IsNt(PD_SedeComDiv) Then
                PD_SedeComDiv = Id_SedeGlobale
                'sede locale
                'usa nella sede amministrativa quella globale
                If IsNt(PD_SedeAmmDiv) And IsNt(PD_SedeComDiv) = False Then
                    PD_SedeAmmDiv = PD_SedeComDiv
                End If
            End If

        End If

        '*** CARICAMENTO MENU per selezionI ***
        GCDcSede1.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeComDiv)
        ' Both labels are refreshed on every entry, so they show the current PD_ seats whatever
        ' text was there before.
        GCDcSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmmDiv)
        '*** CARICAMENTO MENU per selezionI ***
        'UPGRADE_ISSUE: oggetto GCDcSede1 non è stato aggiornato. Fai clic qui per ulteriori informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="E9E157F7-EF0C-4016-A38B-0A86B0A04BCB"'
        With GCDcSede1
            GCDcSede1.Select(0, Len(GCDcSede1.Text))
        End With
    End Sub

    Private Sub GCDcSede1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles GCDcSede1.SelectionChangeCommitted
        If GCDcSede1.SelectedValue Is Nothing Then Exit Sub
        PD_SedeComDiv = GCDcSede1.SelectedValue
        GCDcSede1.Text = GCDcSede1.GetItemText(GCDcSede1.SelectedItem)

        ' After a seat is chosen, an empty administrative seat defaults to the global seat, not to
        ' the chosen one.
        If IsNt(PD_SedeAmmDiv) Then
            PD_SedeAmmDiv = Id_SedeGlobale
        End If


        GCDcSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmmDiv)

        ' UsaSedeAmm decides whether the administrative seat is visited next or the cursor goes
        ' straight to the credit account.
        If IsNt(PD_SedeComDiv) = False Then
            If UsaSedeAmm() Then
                GCDcSedeAmm1.Focus()
            Else
                GCDcCredito.Focus()
            End If

            Exit Sub

        End If


    End Sub

    Private Sub GCDcSede1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles GCDcSede1.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            e.Handled = True
            If IsNt(PD_SedeAmmDiv) Then
                PD_SedeAmmDiv = Id_SedeGlobale
            End If

            ' Rewriting the text from PD_SedeComDiv discards uncommitted typing, so Enter/Tab
            ' confirms the last committed seat.
            GCDcSede1.Text = CaricaValore("elencosedi", "Città", "idsede", PD_SedeComDiv)
            GCDcSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmmDiv)

            If IsNt(PD_SedeComDiv) = False Then
                If UsaSedeAmm() Then
                    GCDcSedeAmm1.Focus()
                Else
                    GCDcCredito.Focus()
                End If
                Exit Sub
            End If

        End If
    End Sub


    '--------------------
    Private Sub GCDcProgetto1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles GCDcProgetto1.SelectionChangeCommitted
        If GCDcProgetto1.SelectedValue Is Nothing Then Exit Sub
        PD_ProgRDiv = GCDcProgetto1.SelectedValue
        GCDcProgetto1.Text = GCDcProgetto1.GetItemText(GCDcProgetto1.SelectedItem)
        ' Example: 10000005 is divisional, so the seat combo is skipped; 10000001 sends focus to
        ' GCDcSede1 first.
        If PD_ProgRDiv > 10000001 Then
            'divisionali 
            GCCarica_ContiCredito()
            If UsaSedeAmm() Then
                GCDcSedeAmm1.Focus()
            Else
                GCDcCredito.Focus()
            End If
            Exit Sub
        Else
            ' The seat combo's Enter handler fills in default seats for non-divisional projects.
            GCDcSede1.Focus()
            GCCarica_ContiCredito()
        End If
    End Sub

    Private Sub GCDcProgetto1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCDcProgetto1.Enter
        ' Errors are ignored, so a project id with no matching row does not stop the field from
        ' being entered.
        On Error Resume Next
        If IsNt(PD_ProgRDiv) Then
            If Not IsNt(PD_ProgRDiv) Then PD_ProgRDiv = PD_ProgRDiv
        End If
        GCDcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgRDiv)

        GCDcProgetto1.Select(0, Len(GCDcProgetto1.Text))
    End Sub

    Private Sub GCDcProgetto1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles GCDcProgetto1.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            e.Handled = True

            ' The branch tests the stored PD_ProgRDiv, that is the last committed project, not the
            ' combo text.
            If PD_ProgRDiv > 10000001 Then
                'divisionali                
                If UsaSedeAmm() Then
                    GCDcSedeAmm1.Focus()
                Else
                    GCDcCredito.Focus()
                End If
                ' Here the reload follows the focus move, the reverse of the commit handler;
                ' either way the list ends filtered by the current project.
                GCCarica_ContiCredito()
            Else                
                GCDcSede1.Focus()
                GCCarica_ContiCredito()
            End If


        End If
    End Sub

    ''' <summary>
    ''' Leaving the project field settles both seats and then checks the date in IGCddate against
    ''' the project.
    ''' </summary>
    Private Sub GCDcProgetto1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCDcProgetto1.Leave
        If IsNt(PD_ProgRDiv) Then Exit Sub
        ' An empty commercial seat first takes PD_SedeCom; for a divisional project it is then
        ' overwritten by the project's own seat.
        If IsNt(PD_SedeComDiv) Then
            PD_SedeComDiv = PD_SedeCom

        End If
        If PD_ProgRDiv > 10000001 Then
            PD_SedeComDiv = Sede_progetto(PD_ProgRDiv)

            If IsNt(PD_SedeAmmDiv) Then
                PD_SedeAmmDiv = Id_SedeGlobale
            End If
        ElseIf PD_ProgRDiv = 10000001 And IsNt(PD_SedeComDiv) Then
            PD_SedeComDiv = PD_SedeCom
        End If

        GCDcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgRDiv)
        '*** CARICAMENTO MENU per filtrare ***
        If IsNt(PD_SedeAmmDiv) Then
            PD_SedeAmmDiv = Id_SedeGlobale
        End If
        ' Both seat labels are rewritten from the ids just settled.
        GCDcSede1.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeComDiv)
        GCDcSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmmDiv)

        '*** CARICAMENTO MENU per filtrare ***




        If DataDefinitivaLeggi(CDate(IGCddate.Text)) = True Then
            'se è una data definitiva non ti considerare nessuna variazione
            'lascia esattamente quella che viene letta
        Else
            ' When DataDefinitivaLeggi returns False, focus goes back to the date and the project
            ' check is skipped. CDate needs IGCddate.Text to parse as a date, and this handler
            ' sets no error trap, so an unparsable date raises an error.
            IGCddate.Focus()
            Exit Sub

        End If

        ' This is reached only after DataDefinitivaLeggi returned True; a False for this project
        ' shows S_WrongDate and returns focus to the date.
        If DataDefinitivaProgetto(CDate(IGCddate.Text), PD_ProgRDiv) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            IGCddate.Focus()
        Else
            Exit Sub
        End If
    End Sub

    Private Sub GCDcContatto4_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles GCDcContatto4.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' eventArgs.Shift is a Boolean that becomes -1 as a Short when Shift is held and 0
        ' otherwise, so Shift = 0 means no Shift. Ctrl and Alt are not checked.
        Dim Shift As Short = eventArgs.Shift
        If KeyCode = System.Windows.Forms.Keys.Delete And Shift = 0 Then
            ' Delete clears the contact by setting the id to 0 and emptying the text, then jumps
            ' to the credit account.
            PD_ContattoC = 0
            '*** VALORE ETICHETTA PER CANCELLARE
            GCDcContatto4.Text = ""
            GCDcCredito.Focus()
        End If


        ' F8 searches: the typed text, passed through Controlla_Likestringa, is matched anywhere
        ' in the company name, in the badge, or in both joined by a space.
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(GCDcContatto4.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(GCDcContatto4.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(GCDcContatto4.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB(GCDcContatto4, sql, "nomesocietà", "idcontatto")
            On Error Resume Next

            ' After the refill the text is reset to the stored contact's name, so the search text
            ' disappears and a pick must be committed from the list.
            GCDcContatto4.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_ContattoC)
        End If
        ' F9 lists every contact with no filter.
        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB(GCDcContatto4, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            GCDcContatto4.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_ContattoC)
        End If
    End Sub

    Private Sub GCDcContatto4_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles GCDcContatto4.SelectionChangeCommitted
        If GCDcContatto4.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
        PD_ContattoC = GCDcContatto4.SelectedValue
        GCDcContatto4.Text = GCDcContatto4.GetItemText(GCDcContatto4.SelectedItem)

        ' If the current credit account uses badges, the contact only supplies the badge:
        ' PD_ContoCp is kept and the badge is read through F_Badge.
        If IsNt(PD_ContoCp) = False Then
            If F_UsaBadge(PD_ContoCp) Then
                'qui serve un conto poco fa creato in testata
                N_Badge = ""
                If IsNt(PD_ContattoC) = False Then
                    Id_Badge = PD_ContattoC
                    PD_BadgeC = F_Badge(Id_Badge)
                End If

                GCDcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
                GCDcCTransitorio.Focus()
                On Error Resume Next
                Exit Sub
            End If
        End If

        If IsNt(PD_ContattoC) = False Then
            ' Otherwise the credit account comes from the IDConto of the contact's tipoanagrafica
            ' row, replacing any account chosen before.
            TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe, " & _
                    " tipoanagrafica.IDConto, " & _
                    " tipoanagrafica.idconto1, " & _
                    " contatti.IdContatto " & _
                    " FROM contatti INNER JOIN " & _
                    " tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & _
                    " where idcontatto = " & PD_ContattoC

            rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd21.EOF = False Then
                ' A Null idconto leaves PD_ContoCp unset, and the check below then leaves the
                ' credit label untouched.
                PD_ContoCp = rrcd21.Fields("idconto").Value
                ' rrcd21 is closed in both outcomes, so the next Open on it starts from a closed
                ' recordset.
                rrcd21.Close()
                If IsNt(PD_ContoCp) = False Then
                    '*** VALORE ETICHETTA PER CANCELLARE
                    GCDcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
                End If
                GCDcCTransitorio.Focus()

            Else
                rrcd21.Close()
            End If
        Else
            If IsNt(PD_ContattoC) = False And IsNt(PD_ContoCp) Then
                TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe, " & _
                        " tipoanagrafica.IDConto, " & _
                        " tipoanagrafica.idconto1, " & _
                        " contatti.IdContatto " & _
                        " FROM contatti INNER JOIN " & _
                        " tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & _
                        " where idcontatto = " & PD_ContattoC

                rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd21.EOF = False Then
                    PD_ContoCp = rrcd21.Fields("idconto").Value
                    rrcd21.Close()
                    If IsNt(PD_ContoCp) = False Then
                        '*** VALORE ETICHETTA PER CANCELLARE
                        GCDcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
                    End If
                    GCDcCTransitorio.Focus()

                Else
                    rrcd21.Close()
                End If
            Else
                ' With no committed contact, Close_rrcd is called; unless the credit account uses
                ' badges, the contact id, its text and the badge are reset.
                Close_rrcd()
                On Error Resume Next
                If F_UsaBadge(PD_ContoCp) = False Then
                    PD_ContattoC = 0
                    '*** VALORE ETICHETTA PER CANCELLARE
                    GCDcContatto4.Text = ""
                    PD_BadgeC = ""
                End If
            End If
        End If
    End Sub


End Class
