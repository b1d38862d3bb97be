' Event handlers and helper routines for a form that checks dates, picks a project, account, group
' and offices, and writes movement rows into a per-workstation temporary table named TempLgg
' followed by NomePc. The date boxes move focus forward on Enter or Tab only when their text
' passes Formatta_data, and the report date is then checked against the project through
' ControllaDate and DataValiditaProgetto. State is shared through variables outside these methods,
' such as C_Conto, C_IdGruppo, C_SedeAmm, C_descrizione, verofalso and Errore. Salvataggio reports
' failure by setting Errore instead of returning a value. Closing the form empties the temporary
' table.
Imports System.Data.OleDb
Imports ADODB

Partial Friend Class M_Ripartisci
    Inherits System.Windows.Forms.Form
#Region "Dichiarazione variabili"
#End Region

    Private Sub DataOrigine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataOrigine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim verofalso As  Boolean
        ' Enter (13) and Tab (9) are marked handled so the form does its own move; testo is
        ' written back after Formatta_data, so any change that routine makes to its argument shows
        ' in the box.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Dim testo As String = DataOrigine.Text
            Formatta_data(testo, verofalso)
            ' When the flag comes back False, the whole text is selected and focus stays, so the
            ' user can retype the date at once.
            If verofalso = False Then
                With DataOrigine
                    .Select(0, Len(.Text))
                End With
                DataOrigine.Focus()
            Else
                DataOrigine.Text = testo
                DatareportOrigine.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
    End Sub

	Private Sub DatareportOrigine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DatareportOrigine.Enter
		' The origin date must parse before anything else, because every later step calls CDate on
		' it.
		If Not IsDate(DataOrigine.Text) Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			DataOrigine.Focus()
			Exit Sub
		End If
		' OrElse short-circuits, so CDate is never run on empty text; an empty box or one left at
		' today's date takes the origin date as its default.
		If IsNt(DatareportOrigine.text) OrElse CDate(DatareportOrigine.text) = Today Then
			DatareportOrigine.text = DataOrigine.text
		End If
		If ControllaDate(CDate(DataOrigine.Text), CDate(DatareportOrigine.Text), C_progettoOrigine, Id_SedeGlobale) = False Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			DataOrigine.Focus()
		Else
			If ControllaDate(CDate(DataOrigine.Text), CDate(DatareportOrigine.Text), C_progettoOrigine, Id_SedeGlobale) = False Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				DatareportOrigine.Focus()
			Else
				' A date outside the project's validity only warns; unlike the ControllaDate
				' checks, it does not move focus back.
				If DataValiditaProgetto(CDate(DatareportOrigine.Text), C_progettoOrigine) = False Then MsgBox(S_NonElDate, MsgBoxStyle.Critical)
				With DatareportOrigine
					.Select(0, Len(.Text))
				End With
			End If
		End If
	End Sub

    Private Sub DatareportOrigine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DatareportOrigine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim verofalso As  Boolean
        ' Same pattern as DataOrigine_KeyPress, but a valid report date sends focus on to Ref_Nr.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Dim testo As String = DatareportOrigine.Text
            Formatta_data(testo, verofalso)
            If verofalso = False Then
                With DatareportOrigine
                    .Select(0, Len(.Text))
                End With
                DatareportOrigine.Focus()
            Else
                DatareportOrigine.text = testo
                Ref_Nr.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
    End Sub

	Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
		' Shift is Boolean, so comparing it with 0 means the key was pressed without Shift; Delete
		' clears the chosen reporting project.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
			C_ProgettoRendiconto = 0
		End If
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			If InStr(1, sql, "where") <> 0 Then
				sql = sql & vbCrLf & " and "
			Else
				sql = sql & vbCrLf & " where "
			End If
			' The typed text goes through Controlla_Likestringa and is wrapped in % signs, so
			' typing "acqua" lists every title containing "acqua" anywhere.
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
			' Only open projects are listed here: chiuso equal to 0 or null.
			sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
			CaricaCB(DcProgetto, sql, "titolobreve", "id")
			' From here on, errors in the handler are skipped, so a failed lookup of the current
			' project's title leaves the combo text as it was without raising.
			On Error Resume Next
			DcProgetto.text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
			With DcProgetto
				.Select(0, Len(.Text))
			End With
		End If
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
			' F9 lists every project with no title filter and without the open-only condition, so
			' closed projects appear too.
			sql = "Select id,titolobreve from progetti"
			sql = sql & vbCrLf & "    order by titolobreve"
			CaricaCB(DcProgetto, sql, "titolobreve", "id")
			On Error Resume Next
			DcProgetto.text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
			With DcProgetto
				.Select(0, Len(.Text))
			End With
		End If
	End Sub

	Private Sub DescrMovimento_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DescrMovimento.Enter
		' An empty box is prefilled with the last description confirmed in
		' DescrMovimento_KeyPress, so consecutive rows can reuse it.
		If IsNT(DescrMovimento.Text) Then
			DescrMovimento.Text = C_descrizione
		End If
		With DescrMovimento
			.Select(0, Len(.Text))
		End With
	End Sub

    Private Sub DescrMovimento_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DescrMovimento.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' Storing the text here is what DescrMovimento_Enter and Salvataggio later read back.
            C_descrizione = DescrMovimento.Text
            Data.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
    End Sub
    ''' <summary>
    ''' Clears the account, contact, group, admin office and donor choices together, then refreshes
    ''' the admin office combo from the cleared C_SedeAmm.
    ''' </summary>
    Private Sub Azzera()
        DcBItem.text = ""
        C_Conto = vbNullString
        C_Contatto = vbNullString
        C_IdGruppo = vbNullString
        C_SedeAmm = vbNullString
        C_Donor = vbNullString
        DataCombo2.Text = ""
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
    End Sub
    ''' <summary>
    ''' Result is returned through the shared verofalso flag: True when the account or group is
    ''' missing or they do not match, False when the group's IdMacro equals the account's Idmastro.
    ''' </summary>
    Private Sub ControllaQuadriBilancio()
        Dim RsConto As Recordset
        verofalso = False
        On Error Resume Next
        RsConto = New adodb.Recordset
        Dim Rsgruppo As Recordset
        Rsgruppo = New adodb.Recordset

        If IsNT(C_Conto) = False And IsNT(C_IdGruppo) = False Then
            RsConto.Open("select * from conti where idconto = " & C_Conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If RsConto.EOF = False Then RsConto.MoveFirst()
            Rsgruppo.Open("select * from gruppicoge where idgruppo = " & C_IdGruppo, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Rsgruppo.EOF = False Then Rsgruppo.MoveFirst()
        Else
            RsConto.Close()
            Rsgruppo.Close()
            verofalso = True
            Exit Sub
        End If

        ' Compatibility rule: the group's IdMacro must equal the account's Idmastro; a mismatch
        ' warns and sets verofalso to True.
        If Rsgruppo.Fields("IdMacro").Value <> RsConto.Fields("Idmastro").Value Then
            MsgBox(S_WarnNonCompatibile, vbOKOnly)
            verofalso = True
        Else
            verofalso = False
        End If
        RsConto.Close()
        Rsgruppo.Close()
    End Sub
    ''' <summary>
    ''' Each check that fails sets Errore, moves focus to the field to correct and exits before any
    ''' row is written, so callers must test Errore after the call.
    ''' </summary>
    Private Sub Salvataggio()
        Dim MioConto As Double

        If IsNT(C_SedeC) = True Then
            Errore = True
            ComboSede.Focus()
            Exit Sub
        End If
        ' A missing admin office is filled from the origin's admin office, but Errore is still set
        ' so the user sees the value before saving again.
        If IsNT(C_SedeAmm) = True And IsNT(C_sedeAmmOrigine) = False Then
            Errore = True
            C_SedeAmm = C_sedeAmmOrigine
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            If UsaSedeAmm() = True Then ComboSedeAmm.Focus()
            Exit Sub
        End If
        If IsNT(C_SedeAmm) = True Then
            Errore = True
            If UsaSedeAmm() = True Then
                ComboSedeAmm.Focus()
            Else
                ComboSede.Focus()
            End If
            Exit Sub
        End If
        If IsNT(C_Conto) = True Then
            Errore = True
            DcBItem.Focus()
            Exit Sub
        End If
        'controlla che sia compatibile gruppo e conto
        If F_UsaBadge(C_Conto) = True Then
            N_Badge = F_Badge(C_Contatto)
            If IsNT(N_Badge) Then
                Errore = True
                DataCombo2.Focus()
                Exit Sub
            End If
        End If
        If IsNT(C_IdGruppo) = True Then
            Errore = True
            MsgBox(S_WarnNonCompatibile, vbOKOnly)
            DcBItem.Focus()
            Exit Sub
        End If
        If IsDate(Data.Text) = False Then
            Errore = True
            Exit Sub
        End If
        If IsDate(Data_report.text) = False Then
            Errore = True
            Exit Sub
        End If
        If IsNT(C_Conto) = True Then
            Errore = True
            MsgBox(S_MancaConto)
            Exit Sub
        End If
        ' Only project ids above 10000001 override the competence office with the project's own
        ' office.
        If IsNT(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)
        End If
        If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Errore = True
            Data.Focus()
            Exit Sub
        End If
        ' Any currency other than "euro" is looked up through F_Valuta; euro is stored as 1001,
        ' the value tested below to skip conversion.
        If LCase(ValutaOrigine.Text) <> "euro" Then C_Valuta = F_Valuta(ValutaOrigine.Text) Else C_Valuta = 1001

        ' With no N_riga a new row is added; otherwise the existing row whose IDTransazione equals
        ' N_riga is edited in place.
        If IsNT(N_riga) = True Then
            Sql = "Select * from TempLgg" & NomePc & " "
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
        Else
            Sql = "Select * from TempLgg" & NomePc & " where IDTransazione=" & N_riga
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.MoveFirst()
        End If
        rrcd1.Fields("idsedeamm").Value = C_SedeAmm
        rrcd1.Fields("idsedecompetenza").Value = C_SedeC
        rrcd1.Fields("numerotransazione").Value = 0


        rrcd1.Fields("dataTransazione").Value = Data.Text
        rrcd1.Fields("idconto").Value = C_Conto
        rrcd1.Fields("idContatto").Value = 0
        rrcd1.Fields("idprogettoadmin").Value = C_Contatto
        MioConto = rrcd1.Fields("idconto").Value
        ' A project linked to the account takes precedence over the chosen reporting project when
        ' its id is above 10000001.
        If Progetto_Collegato(MioConto) > 10000001 Then
            rrcd1.Fields("idprogettorendiconto").Value = Progetto_Collegato(MioConto)
        Else
            rrcd1.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        End If
        rrcd1.Fields("idprogetto").Value = Progetto_Collegato(MioConto)
        rrcd1.Fields("idsede").Value = 0
        rrcd1.Fields("IdValuta").Value = C_Valuta
        If C_Valuta = 1001 Then
            rrcd1.Fields("importodepositi").Value = FormatNumber(Importo.Text, 2)
            rrcd1.Fields("importoprelievi").Value = 0
            rrcd1.Fields("eurodepositi").Value = FormatNumber(Importo.Text, 2)
            rrcd1.Fields("europrelievi").Value = 0
        Else
            rrcd1.Fields("importodepositi").Value = FormatNumber(Importo.Text, 2)
            rrcd1.Fields("importoprelievi").Value = 0
            ' Foreign amounts are converted with the origin report date and origin currency, not
            ' with Data_report.
            rrcd1.Fields("europrelievi").Value = F_CambioInforEuro((rrcd1.Fields("importoprelievi").Value), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
            rrcd1.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd1.Fields("importodepositi").Value), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
        End If
        ' Sign normalisation: a negative amount moves to the opposite column as a positive one.
        ' For example, Importo of -150 first gives importodepositi -150, which becomes
        ' importoprelievi 150 and importodepositi 0.
        If rrcd1.Fields("europrelievi").Value < 0 Then
            rrcd1.Fields("eurodepositi").Value = rrcd1.Fields("europrelievi").Value * -1
            rrcd1.Fields("europrelievi").Value = 0
        End If
        If rrcd1.Fields("eurodepositi").Value < 0 Then
            rrcd1.Fields("europrelievi").Value = rrcd1.Fields("eurodepositi").Value * -1
            rrcd1.Fields("eurodepositi").Value = 0
        End If
        If rrcd1.Fields("importoprelievi").Value < 0 Then
            rrcd1.Fields("importodepositi").Value = rrcd1.Fields("importoprelievi").Value * -1
            rrcd1.Fields("importoprelievi").Value = 0
        End If
        If rrcd1.Fields("importodepositi").Value < 0 Then
            rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("importodepositi").Value * -1
            rrcd1.Fields("importodepositi").Value = 0
        End If

        rrcd1.Fields("Description").Value = C_descrizione
        rrcd1.Fields("DataReport").Value = Data_report.Text
        rrcd1.Fields("IdGruppo").Value = C_IdGruppo
        ' The badge found during validation is stored only for accounts that use badges.
        If F_UsaBadge(rrcd1.Fields("idconto").Value) = True Then
            rrcd1.Fields("Badge").Value = N_Badge
        End If
        rrcd1.Update()
        rrcd1.Close()
    End Sub
    Private Sub MRipartisci_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Errors are skipped so every cleanup step runs even if an earlier one fails.
        On Error Resume Next
        Id_Progetto = vbNullString
        C_Progetto = vbNullString
        Id_Transazione = vbNullString
        ' Deletes every row from this workstation's temporary table, discarding all rows
        ' Salvataggio wrote that were not carried elsewhere.
        EseguiSqlComm("delete  from templgg" & NomePc)
        Ripeti = True
        Close_rrcd()
        On Error Resume Next
        Scegli_Badge.Close()
        Back_Form()
    End Sub
End Class
