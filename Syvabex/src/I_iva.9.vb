' Drives the entry form's keyboard and focus flow, in which Enter or Tab on each field validates
' it, fills dependent combos and moves focus to the next field. Handlers share form-level state
' (C_Conto, C_Contatto, C_Progetto, C_ProgettoRendiconto, C_SedeCompetenza, C_SedeAmm, C_Valuta),
' so values set in one handler are read by later ones. CaricaCB fills a combo from a query, and
' CaricaValore fetches a single column to display. The account combo's content depends on the
' treatment type read from C_traiva and on tipoiva, and both date fields must pass their checks
' before focus advances.
Imports ADODB

Partial Friend Class I_Iva
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' The treatment type of C_traiva picks how the account combo is filled. Type 1 derives the
	''' account from the contact's anagraphic type, types above 89 use a fixed account from
	''' ivaTabellaContiUtili, and any other type loads the full list through CaricaDcBitem.
	''' </summary>
	Private Sub DCBitem_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DCBItem.Enter
		' A runtime error in any lookup or query skips to the next statement instead of leaving
		' the handler.
		On Error Resume Next
        ' When C_traiva is null the type stays 0, so it takes the CaricaDcBitem branch.
        Dim ivatipotrattamento As Double = 0
		If IsNt(C_traiva) = False Then
			ivatipotrattamento = CaricaValore("ivatrattamento", "Tipo", "IdAutoNumber", C_traiva)
		End If
		' For type 1 the account comes from the contact, so with no contact yet focus goes to the
		' contact combo first.
		If ivatipotrattamento = 1 And IsNt(C_Contatto) Then
			DataCombo2.Focus()
		Else
			If ivatipotrattamento = 1 Then
				tblInput = "SELECT tipoanagrafica.IdTipoAnagrafica"
				tblInput = tblInput & vbCrLf & ", tipoanagrafica.IDConto"
				tblInput = tblInput & vbCrLf & " FROM "
				tblInput = tblInput & vbCrLf & " contatti "
				tblInput = tblInput & vbCrLf & " INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  "
				tblInput = tblInput & vbCrLf & " where idcontatto = " & C_Contatto
				rrcd21.Open(tblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				' C_Conto is overwritten only when the contact row exists; otherwise the earlier
				' account remains.
				If rrcd21.EOF = False Then
					C_Conto = rrcd21.Fields("idconto").Value
					DataFattura.Focus()
				End If
				rrcd21.Close()
				' The combo gets just this one account, so the user sees only the derived choice.
				sql = "select idconto, nomeconto + ' ' + contoreport as NomeConto from Conti where idconto =" & C_Conto
				CaricaCB(DCBItem, sql, "NomeConto", "Idconto")
				On Error Resume Next
				DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
				Ref_Nr.Focus()
			Else
                ' For example, type 95 takes this branch, while types 2 to 89 fall through to the
                ' full list.
                If ivatipotrattamento > 89 Then
                    DCBItem.Enabled = (True)
                    IdContoiva = 0
                    ' rscd3 refers to the same Recordset object as rrcd0, so setting rscd3 to
                    ' Nothing below clears only the local reference.
                    Dim rscd3 As Recordset = rrcd0
                    tblInput = "SELECT idconto, idconto1 FROM ivaTabellaContiUtili"
                    ' "A" and "AR" read row id 1 and "V", "VR" and "VD" read row id 2; any other
                    ' tipoiva leaves the query unfiltered, and the first row returned is used.
                    If tipoiva = "A" Or tipoiva = "AR" Then tblInput = tblInput & " where id = 1"
                    If tipoiva = "V" Or tipoiva = "VR" Or tipoiva = "VD" Then tblInput = tblInput & " where id = 2"
                    rscd3.Open(tblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    IdContoiva = rscd3.Fields("idconto").Value
                    C_Conto = IdContoiva
                    rscd3.Close()
                    rscd3 = Nothing
                    sql = "select idconto, nomeconto + ' ' + contoreport as NomeConto from Conti where idconto =" & C_Conto

                    CaricaCB(DCBItem, sql, "NomeConto", "Idconto")
                    On Error Resume Next
                    DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

                Else
                    DCBItem.Enabled = (True)
                    CaricaDcBitem()
                End If
				' Shows the account name when C_Conto is set, otherwise the placeholder
				' "Seleziona".
				If IsNt(C_Conto) = False Then
					DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
				Else
					DCBItem.Text = "Seleziona"
				End If
				' Selecting the whole text lets typing replace it.
				DCBItem.Select(0, Len(DCBItem.Text))
            End If
		End If
	End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) confirms the account. F_UsaBadge and F_UsaContatto on C_Conto then
    ''' choose the next field: the badge combo, the contact combo, or Ref_Nr with the contact
    ''' cleared.
    ''' </summary>
    Private Sub DCBitem_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress

        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            ' Marking the key handled stops the combo's default processing of Enter or Tab.
            e.Handled = True
            ' With no account chosen, focus stays here.
            If IsNt(C_Conto) Then
                Exit Sub
            End If
            If IsNt(C_Conto) = False Then
                Dim UsaBadge As Boolean = F_UsaBadge(C_Conto)
                If UsaBadge = True Then
                    Label43.Text = "Badge"
                    DcBadge.Enabled = True
                    DcBadge.Visible = True
                    DcBadge.Visible = True
                    DcBadge.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                    DcBadge.Focus()
                Else
                    Dim UsaContatto As Boolean = F_UsaContatto(C_Conto)
                    If UsaContatto = False Then
                        ' Clearing the contact keeps one chosen for a previous account from being
                        ' carried over.
                        C_Contatto = 0
                        DcBadge.Text = "Seleziona"
                        Ref_Nr.Focus()
                    Else
                        DcBadge.Enabled = True
                        DcBadge.Focus()
                    End If
                End If
            End If
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Stores the chosen project and reuses it as the reporting project. Only ids above 10000001
    ''' load the site, currency and project title.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then Exit Sub
        C_Progetto = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        'usa progetto per rendicont
        C_ProgettoRendiconto = C_Progetto
        ' For example, 10000001 itself fails this test and 10000002 passes.
        If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
            If IsNt(C_SedeCompetenza) = False Then
                ' A missing administrative site defaults to Id_SedeGlobale.
                If IsNt(C_SedeAmm) Then C_SedeAmm = Id_SedeGlobale
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            End If
            ' A missing currency defaults to id 1001.
            If IsNt(C_Valuta) Then C_Valuta = 1001
            sql = "Select id, descrizione from valute order by descrizione"
            CaricaCB(DataCombo3, sql, "descrizione", "id")
            DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If

        ComboSede.Focus()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Repeats the selection handler's loading on Enter or Tab, but uses the C_ProgettoRendiconto
    ''' already set and does not refresh the project title. The site texts are set even when no
    ''' competence site was found.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
                Me.Cursor = System.Windows.Forms.Cursors.Default
                C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
                If IsNt(C_SedeCompetenza) = False Then
                    If IsNt(C_SedeAmm) Then C_SedeAmm = Id_SedeGlobale
                End If
                If IsNt(C_Valuta) Then C_Valuta = 1001
                sql = "Select id, descrizione from valute order by descrizione"
                CaricaCB(DataCombo3, sql, "descrizione", "id")
                DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End If

            ComboSede.Focus()
        End If

    End Sub
    ''' <summary>
    ''' The account list is refilled every time focus leaves the project combo, whether or not the
    ''' project changed.
    ''' </summary>
    Private Sub DcProgetto_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DcProgetto.Leave
        CaricaDcBitem()
    End Sub
    ''' <summary>
    ''' Stores the competence site, makes sure an administrative site exists, and shows the
    ''' movements grid. Focus then goes to the administrative site only when UsaSedeAmm is true,
    ''' otherwise to the contact.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub

        C_SedeCompetenza = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        If IsNt(C_SedeAmm) Then
            C_SedeAmm = Id_SedeGlobale
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
        Frame2.Enabled = True 'elenco movimenti
        DataGrid2.Visible = True
        If UsaSedeAmm() = True Then
            ComboSedeAmm.Focus()
        Else
            DataCombo2.Focus()
        End If

    End Sub
    Private Sub ComboSede_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ComboSede.Enter
        ' A project above the threshold has already set the site, so focus passes straight on;
        ' otherwise the text is selected for typing.
        If C_ProgettoRendiconto > 10000001 Then
            Frame2.Enabled = True
            DataGrid2.Visible = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            If IsNt(C_SedeAmm) Then C_SedeAmm = Id_SedeGlobale
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If UsaSedeAmm() = True Then
                ComboSedeAmm.Focus()
            Else
                DataCombo2.Focus()
            End If
        Else
            With ComboSede
                .Select(0, Len(.Text))
            End With

        End If
    End Sub
    ''' <summary>
    ''' Enter or Tab advances only once a competence site is set; otherwise focus stays here.
    ''' </summary>
    Private Sub ComboSede_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNt(C_SedeAmm) Then C_SedeAmm = Id_SedeGlobale
            If IsNt(C_SedeCompetenza) = False Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If UsaSedeAmm() = True Then
                    ComboSedeAmm.Focus()
                Else
                    DataCombo2.Focus()
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' A committed administrative site moves focus to the contact combo.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        If IsNt(C_SedeAmm) = False Then
            DataCombo2.Focus()
        End If
    End Sub
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ComboSedeAmm.Enter
        ' Defaulting on entry ensures the combo always shows a site name.
        If IsNt(C_SedeAmm) Then
            C_SedeAmm = Id_SedeGlobale
        End If
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        With ComboSedeAmm
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab advances only when an administrative site is set.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNt(C_SedeAmm) = False Then
                DataCombo2.Focus()
            End If
        End If
    End Sub
    Private Sub Data_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Data.Enter
        With Data
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Only Enter is handled here, not Tab. An invalid date keeps focus with its text selected.
    ''' </summary>
    Private Sub Data_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True

            Dim testoData As String = Data.Text
            ' Formatta_data reports validity in valida, and the formatted testoData is written
            ' back to Data only when the date is valid.
            Formatta_data(testoData, valida)
            If valida = False Then
                With Data
                    .Select(0, Len(.Text))
                End With
                Exit Sub
            Else
                Data.Text = testoData
                If IsNt(Data_definitiva) = False And IsNt(Data.Text) = False Then
                    ' A date earlier than Data_definitiva is refused; for example, with
                    ' Data_definitiva 31/03 an entry of 15/03 shows the message and focus stays
                    ' here.
                    If Data_definitiva > CDate(Data.Text) Then
                        MsgBox("data Errata!!!!!")
                        Exit Sub
                    End If

                End If
                If IsNt(C_Progetto) = False Then
                    ' With a project set, DataDefinitivaLeggi must also accept the date before
                    ' focus moves on.
                    If Not DataDefinitivaLeggi(CDate(Data.Text)) Then
                        MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                        Data.Focus()
                        Exit Sub
                    End If
                End If
                ' Focus goes to the project combo when it is enabled, otherwise to the
                ' administrative site.
                If DcProgetto.Enabled = True Then
                    DcProgetto.Focus()
                Else
                    ComboSedeAmm.Focus()
                End If
            End If
        End If
    End Sub
    Private Sub Data_report_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Data_report.Enter

        On Error Resume Next

        With Data_report
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Validates the report date on Enter. ControllaDate checks it against Data, the project and
    ''' the global site, and a failure sends focus back to Data.
    ''' </summary>
    Private Sub Data_report_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim data_valida As Boolean
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Dim testoReport As String = Data_report.Text
            Formatta_data(testoReport, data_valida)
            If data_valida = False Then
                Data_report.Focus()

            Else
                Data_report.Text = testoReport
                If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_Progetto, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Data.Focus()
                    Exit Sub
                End If
                ' A date outside the project's validity only raises a warning; entry still
                ' continues.
                If DataValiditaProgetto(CDate(Data_report.Text), C_Progetto) = False Then
                    MsgBox(S_NonElDate, MsgBoxStyle.Critical)
                End If
                Frame2.Enabled = True 'elenco movimenti
                DataGrid2.Visible = True
                ' "A" and "AR" go to the invoice number, and every other tipoiva goes to the
                ' treatment combo.
                If tipoiva = "A" Or tipoiva = "AR" Then
                    NumeroFattura.Enabled = True
                    NumeroFattura.Focus()
                Else

                    DCIvaTrattamento.Focus()
                End If
            End If
        End If

        Exit Sub
    End Sub
    ''' <summary>
    ''' F8 without Shift searches contacts by the typed text, and F9 without Shift opens the
    ''' Anagrafica form with Ripeti set.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = False Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as NomeSocieta "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            ' The typed text goes through Controlla_Likestringa before being placed in each LIKE
            ' pattern.
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            ' Matching the combined name and badge also finds entries whose typed text spans both
            ' fields.
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB(DataCombo2, sql, "NomeSocieta", "idcontatto")
            On Error Resume Next
            ' After reloading, the text reverts to the current contact's name, replacing the typed
            ' search text.
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = False Then 'tasto funzione F9
            Ripeti = True
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            LoadForm("Anagrafica", True)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' A chosen contact sets C_Contatto and loads its payment terms into ComboBox1, which then
    ''' takes focus.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
        C_Contatto = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)

        C_Pagamento = CaricaValore("contatti", "idpagamento", "idcontatto", C_Contatto)
        ComboBox1.Text = CaricaValore("condizionipagamento ", "Descrizione", "Idpagamento", C_Pagamento)
        ComboBox1.Focus()

    End Sub
End Class
