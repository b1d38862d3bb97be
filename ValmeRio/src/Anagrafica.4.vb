' Resets and saves the fields of the Anagrafica form for a company record and its contact people,
' using ADODB recordsets on the shared connection cn. Azzera clears the company fields and fills
' the state and site from the global defaults in IDENTIFICASEDE. Salvataggio validates the form
' and then inserts into contatti when Id_Fornitore is empty, or updates that row otherwise.
' Azzera_contatto and Salvataggio_contatto do the same for one row of contattidaelenco, linked
' through Id_Fornitore. The company must therefore be saved before its contacts. The rrcd1
' recordset is shared by both save methods.
Imports VB = Microsoft.VisualBasic

Partial Friend Class Anagrafica
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Prepares the form for a new company: it clears the text boxes, zeroes the C_ selection ids
	''' and loads the default state and site names from the database.
	''' </summary>
	Private Sub Azzera()
		IdContatto.Text = ""
		Nomesocietà.Text = ""
		Indirizzo.Text = ""
		DataCombo1.Text = ""
		' From here on, errors are ignored for the rest of the method, so a failed lookup query
		' leaves the combo text as it was instead of stopping the reset.
		On Error Resume Next
		DataSede.Text = ""
		statooprovincia.Text = ""
		Cap.Text = ""
		
		
		telefonoufficio.Text = ""
		Numerofax.Text = ""
		Indirizzopostaelettronica.Text = ""
		DataTipoAnagr.Text = ""
		Note_contatto.Text = ""
		
		
		
		C_Id = 0
		C_Pagamento = 0
		
		' The default state comes from the global state id, and its display name is read from the
		' second column (index 1) of stati.
		C_Stato = IDENTIFICASEDE.Id_StatoGlobale
		Dim rs As New ADODB.Recordset
		rs.Open("Select * from stati where idstato=" & C_Stato, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rs.EOF Then
			DataCombo2.Text = ""
		Else
			DataCombo2.Text = rs.Fields(1).Value
		End If
		rs.Close()
		
		C_primo_contatto = 0
		
		C_Sede = IDENTIFICASEDE.Id_SedeGlobale
		
		' The same Recordset object is reopened after Close for the site lookup.
		rs.Open("Select * from elencosedi where idsede=" & C_Sede, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rs.EOF Then
			' When the global site id has no row in elencosedi, C_Sede is zeroed so the form does
			' not keep a site that does not exist.
			C_Sede = 0
			DataSede.Text = "" 
			Else
			DataSede.Text = rs.Fields("città").Value
		End If
		rs.Close()
		
		DataTipoAnagr.Visible = True
		
		C_tipo_contatto = 0
		
		DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFC0)
		DataSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFC0)
		DataCombo1.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFC0)
		DataCombo2.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFC0)
		DataPagamto.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFC0)
		
		
		Cancella = False
		
		Codice_fiscale.Text = ""
		p_iva.Text = ""
		Abi.Text = ""
		Cab.Text = ""
		C_Corrente.Text = ""
		Banca.Text = ""
		BIC.Text = ""
		IBAN.Text = ""
		Intestatario.Text = ""
		Note_contatto.Text = ""
		
		C_IdGruppo = 0
		
		rs = Nothing
		
	End Sub
	
	''' <summary>
	''' Clears only the contact-person fields and C_funzione. C_idfunzione is left as it is, so a
	''' later Salvataggio_contatto still edits the previously selected row.
	''' </summary>
	Private Sub Azzera_contatto()
		Nome.Text = ""
		Cognome.Text = ""
		C_telefono_ufficio.Text = ""
		C_numero_fax.Text = ""
		C_telefono_cellulare.Text = ""
		C_indirizzopostaelettronica.Text = ""
		C_note_contatto.Text = ""
		C_funzione = ""
		
		DataCombo5.Text = ""
	End Sub

    ''' <summary>
    ''' Each failed check sets ApriDbSede.Errore and leaves without writing. Only the state and type
    ''' checks show a message; the others just move focus.
    ''' </summary>
    Private Sub Salvataggio()

        Nomesocietà.Text = Apostrofo(Nomesocietà.Text)

        If IsNt(C_Sede) Then
            ApriDbSede.Errore = True
            Exit Sub

        End If

        If IsNt(C_Stato) Then
            Risposta = MsgBox(S_NonCompleto, MsgBoxStyle.Critical)
            DataCombo1.Focus()
            ApriDbSede.Errore = True
            Exit Sub
        End If

        If IsNt(Nomesocietà.Text) Then
            Nomesocietà.Focus()
            ApriDbSede.Errore = True
            Exit Sub
        End If

        If DataCombo1.Text = "Seleziona" Or IsNt(DataCombo1.Text) Then
            DataCombo1.Focus()
            ApriDbSede.Errore = True
            Exit Sub
        End If
        If IsNt(C_tipo_contatto) Then
            Risposta = MsgBox(S_NonCompleto, MsgBoxStyle.Critical)
            ApriDbSede.Errore = True
            Exit Sub
        End If

        Dim rs As New ADODB.Recordset

        ' A temporary badge is generated only when the badge box is empty, so a badge that was
        ' typed in or loaded is kept.
        If Not IsNt(C_tipo_contatto) And Not IsNt(Id_SedeGlobale) And IsNt(Badge.Text) Then
            Badge.Text = F_NewBadgeTemp(C_tipo_contatto, Id_SedeGlobale)


        End If

        If IsNt(Id_Fornitore) Then

            ' The filter on idautonumber = 0 opens an editable recordset on contatti only as a
            ' base for AddNew.
            rrcd1.Open("Select * from contatti where idautonumber =0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()



            ' From here on, a failed field assignment (missing column, type mismatch) is skipped
            ' silently and the next line runs.
            On Error Resume Next
            rrcd1.Fields("idcontatto").Value = Id_NuovoContatto
            rrcd1.Fields("nomesocietà").Value = Mid(Nomesocietà.Text, 1, 50)
            Id_NomeD = Mid(Nomesocietà.Text, 1, 50)
            rrcd1.Fields("Indirizzo").Value = Indirizzo.Text
            rrcd1.Fields("Città").Value = DataCombo1.Text
            rrcd1.Fields("statooprovincia").Value = statooprovincia.Text
            rrcd1.Fields("cap").Value = Cap.Text
            rrcd1.Fields("Badge").Value = Badge.Text

            ' Zero is written first, so if assigning C_Stato fails under Resume Next, the field
            ' holds 0 rather than staying unset. The same pattern is used for IDPagamento and
            ' IdGruppo.
            rrcd1.Fields("IdStato").Value = 0
            rrcd1.Fields("IdStato").Value = C_Stato
            rrcd1.Fields("telefonoufficio").Value = telefonoufficio.Text
            rrcd1.Fields("numerofax").Value = Numerofax.Text


            rrcd1.Fields("indirizzopostaelettronica").Value = Indirizzopostaelettronica.Text
            rrcd1.Fields("IDPagamento").Value = 0
            rrcd1.Fields("IDPagamento").Value = C_Pagamento
            rrcd1.Fields("IdGruppo").Value = 0
            rrcd1.Fields("IdGruppo").Value = C_IdGruppo
            rrcd1.Fields("ChiamatoDa").Value = C_primo_contatto
            rrcd1.Fields("Idtipoanagrafica").Value = C_tipo_contatto
            rrcd1.Fields("Note").Value = Note_contatto.Text


            rrcd1.Fields("idsede").Value = C_Sede

            rrcd1.Fields("Codicefiscale").Value = Codice_fiscale.Text
            rrcd1.Fields("PartitaIva").Value = p_iva.Text
            rrcd1.Fields("IDPagamento").Value = C_Pagamento
            rrcd1.Fields("Cab").Value = 0
            ' Bank codes default to 0 or an empty string and are replaced only when the box has
            ' text.
            If Not IsNt(Cab.Text) Then rrcd1.Fields("Cab").Value = Cab.Text
            rrcd1.Fields("Abi").Value = 0
            If Not IsNt(Abi.Text) Then rrcd1.Fields("Abi").Value = Abi.Text

            rrcd1.Fields("Cin").Value = ""
            If Not IsNt(Cin.Text) Then rrcd1.Fields("Cin").Value = Cin.Text
            rrcd1.Fields("IBAN").Value = ""

            ' On insert, a closing date both stores the date and marks the record closed (Chiuso =
            ' 1).
            If Not IsNt(DataChiusura.Text) Then
                rrcd1.Fields("DataScaContr").Value = DataChiusura.Text
                rrcd1.Fields("Chiuso").Value = 1
            Else

            End If
            rrcd1.Fields("BIC").Value = ""
            ' A BIC entered by the user is written to both the BIC and SWIFT columns.
            If Not IsNt(BIC.Text) Then
                rrcd1.Fields("BIC").Value = BIC.Text
                rrcd1.Fields("SWIFT").Value = BIC.Text
            End If
            rrcd1.Fields("ccorrente").Value = ""
            If Not IsNt(C_Corrente.Text) Then rrcd1.Fields("ccorrente").Value = C_Corrente.Text
            rrcd1.Fields("Intestatario").Value = ""
            If Not IsNt(Intestatario.Text) Then rrcd1.Fields("Intestatario").Value = Intestatario.Text
            rrcd1.Fields("Banca").Value = ""
            If Not IsNt(Banca.Text) Then rrcd1.Fields("Banca").Value = Banca.Text


            On Error Resume Next
            rrcd1.Fields("Mnemo").Value = rrcd1.Fields("nomesocietà").Value
            rrcd1.Fields("I_Proj").Value = 0

            ' Clearing Err means the check below sees only a failure raised by Update, not the
            ' errors skipped during the field assignments.
            Err.Clear()
            rrcd1.Update()
            ' A failed insert is cancelled, the recordset is closed and the error flag is set, so
            ' Id_Fornitore stays empty.
            If Err.Number <> 0 Then
                MsgBox(Err.Description)
                rrcd1.CancelUpdate()
                rrcd1.Close()
                Close_rrcd()
                ApriDbSede.Errore = True
                Exit Sub
            End If

            ' The id is read back from the saved row, and Id_ConInfo is set to match.
            ' Salvataggio_contatto later uses Id_Fornitore to link contacts.
            Id_Fornitore = rrcd1.Fields("Idcontatto").Value
            Id_ConInfo = Id_Fornitore
            rrcd1.Close()
            Close_rrcd()
            If IsNt(Id_Fornitore) Then
                MsgBox(S_NonCompleto)
                Exit Sub
            End If

        Else

            ' Update path: errors while opening the existing row jump to L0.
            On Error GoTo L0
            rrcd1.Open("Select * from contatti Where idContatto = " & Id_Fornitore, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not rrcd1.EOF Then
                On Error Resume Next
                rrcd1.Fields("nomesocietà").Value = Mid(Nomesocietà.Text, 1, 50)

                ' Mnemo is filled from the company name only when it is empty, so an existing
                ' short name is kept.
                If IsNt(rrcd1.Fields("Mnemo").Value) Then
                    rrcd1.Fields("Mnemo").Value = rrcd1.Fields("nomesocietà").Value
                Else
                    rrcd1.Fields("Mnemo").Value = rrcd1.Fields("Mnemo").Value
                End If
                rrcd1.Fields("Indirizzo").Value = Indirizzo.Text
                rrcd1.Fields("Città").Value = DataCombo1.Text
                rrcd1.Fields("statooprovincia").Value = statooprovincia.Text
                rrcd1.Fields("cap").Value = Cap.Text
                rrcd1.Fields("Badge").Value = Badge.Text
                rrcd1.Fields("IdStato").Value = 0
                rrcd1.Fields("IdStato").Value = C_Stato
                rrcd1.Fields("telefonoufficio").Value = telefonoufficio.Text
                rrcd1.Fields("numerofax").Value = Numerofax.Text


                rrcd1.Fields("indirizzopostaelettronica").Value = Indirizzopostaelettronica.Text
                rrcd1.Fields("IDPagamento").Value = 0
                rrcd1.Fields("IDPagamento").Value = C_Pagamento
                rrcd1.Fields("IdGruppo").Value = 0
                rrcd1.Fields("IdGruppo").Value = C_IdGruppo
                rrcd1.Fields("ChiamatoDa").Value = C_primo_contatto
                rrcd1.Fields("Idtipoanagrafica").Value = C_tipo_contatto
                rrcd1.Fields("Note").Value = Note_contatto.Text


                rrcd1.Fields("idsede").Value = C_Sede

                rrcd1.Fields("Codicefiscale").Value = Codice_fiscale.Text
                rrcd1.Fields("PartitaIva").Value = p_iva.Text
                rrcd1.Fields("IDPagamento").Value = C_Pagamento
                rrcd1.Fields("Cab").Value = 0
                ' Unlike the insert path, the bank fields are written from the text boxes even
                ' when these are empty.
                rrcd1.Fields("Cab").Value = Cab.Text
                rrcd1.Fields("Abi").Value = 0
                rrcd1.Fields("Abi").Value = Abi.Text
                rrcd1.Fields("Cin").Value = ""
                rrcd1.Fields("Cin").Value = Cin.Text
                rrcd1.Fields("IBAN").Value = ""


                If Not IsNt(DataChiusura.Text) Then
                    rrcd1.Fields("DataScaContr").Value = DataChiusura.Text
                End If


                rrcd1.Fields("BIC").Value = ""
                rrcd1.Fields("BIC").Value = BIC.Text

                rrcd1.Fields("ccorrente").Value = ""
                rrcd1.Fields("ccorrente").Value = C_Corrente.Text

                ' DataScaContr is blanked here and rewritten below only when a date is present.
                ' The net effect is that an empty date box clears the stored date.
                rrcd1.Fields("DataScaContr").Value = ""

                If Not IsNt(DataChiusura.Text) Then
                    rrcd1.Fields("DataScaContr").Value = DataChiusura.Text
                End If

                rrcd1.Fields("Intestatario").Value = ""
                rrcd1.Fields("Intestatario").Value = Intestatario.Text
                rrcd1.Fields("Banca").Value = ""
                rrcd1.Fields("Banca").Value = Banca.Text


                ' Field errors were skipped above, but a failure of Update itself goes to L0.
                On Error GoTo L0
                rrcd1.Update()
            End If
            rrcd1.Close()

            Id_ConInfo = Id_Fornitore
        End If
        Exit Sub
' L0 shows the error and resumes at the statement after the one that failed. For example, after a
' failed Update, Close still runs and Id_ConInfo is still set.
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

	''' <summary>
	''' Saves one contact person. A name is required, otherwise focus moves to Nome and nothing is
	''' written.
	''' </summary>
	Private Sub Salvataggio_contatto()
		If IsNt(Nome.Text) Then
			Nome.Focus()
			Exit Sub
		End If
		
		' An empty C_idfunzione means a new contact row is added. Otherwise the row with that
		' idfunzione is opened and edited in place.
		If IsNt(C_idfunzione) Then
			TblInput = "select * from contattidaelenco"
			rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			rrcd1.AddNew()
		Else
			TblInput = "select * from contattidaelenco where idfunzione =" & C_idfunzione
			rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			rrcd1.MoveFirst()
		End If
		
		
		
		' The contact is attached to the company through Id_Fornitore, so the company must have
		' been saved first.
		rrcd1.Fields("idContatto").Value = Id_Fornitore
		rrcd1.Fields("telefonoufficio").Value = C_telefono_ufficio.Text
		
		rrcd1.Fields("TelefonoCellulare").Value = C_telefono_cellulare.Text
		
		rrcd1.Fields("numerofax").Value = C_numero_fax.Text
		
		
		rrcd1.Fields("indirizzopostaelettronica").Value = C_indirizzopostaelettronica.Text
		
		rrcd1.Fields("nome").Value = Nome.Text
		
		rrcd1.Fields("Note").Value = C_note_contatto.Text
		
		rrcd1.Fields("cognome").Value = Cognome.Text
		' Only the Funzione assignment and the steps after it have errors ignored. A failure on
		' the earlier fields raises normally.
		On Error Resume Next
		rrcd1.Fields("Funzione").Value = DataCombo5.Text
		rrcd1.Fields("Note").Value = C_note_contatto.Text
		
		rrcd1.Update()
		
		Close_rrcd()
		Ridimensiona()
		
	End Sub
End Class
