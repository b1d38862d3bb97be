' Loads one contact row from the contatti table into the form's controls and writes those controls
' back, adding a new row when no contact is selected. VisualizzaAnagrafica reads by C_Contatto. It
' fills text boxes and lookup descriptions through CaricaValore, sets C_Pagamento, C_StatoAn,
' C_SedeAn and C_Tipo_Contatto, and splits C_IBAN into the bank code boxes. SalvaAnagrafica writes
' those same shared variables and controls through the shared recordset rrcd1, then stores the
' saved id back in C_Contatto. It then reloads the DcContatti list and locks the type selector.
' Both methods use the connection cn, and rrcd1 is opened and closed within each call.
Imports ADODB

Partial Public Class ImportaFEIVA_VEN
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Does nothing when C_Contatto is empty. Record values overwrite a control only when the field
    ''' is not null, so a null field leaves that control with whatever it held before.
    ''' </summary>
    Private Sub VisualizzaAnagrafica()
        If IsNt(C_Contatto) = False Then
            Dim Rs As New ADODB.Recordset
            Rs.Open("SELECT * from contatti where idcontatto=" & C_Contatto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' The payment id defaults to 1 when the record has no IDPagamento, and DataPagamto
            ' then keeps its previous text.
            C_Pagamento = 1
            If IsNt(Rs.Fields!IDPagamento.Value) = False Then
                C_Pagamento = Rs.Fields!IDPagamento.Value
                DataPagamto.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)
            End If
            If IsNt(Rs.Fields!nomesocietà.Value) = False Then
                Nomesocietà.Text = Rs.Fields!nomesocietà.Value
            End If
            ' From here on a runtime error skips to the next statement. A failed conversion or
            ' lookup therefore leaves that control unchanged, and loading continues.
            On Error Resume Next

            If IsNt(Rs.Fields!idsede.Value) = False Then
                DataSede.Text = CaricaValore("elencosedi", "città", "idsede", CDbl(Rs.Fields!idsede.Value))
            End If

            If IsNt(Rs.Fields!Indirizzo.Value) = False Then
                Indirizzo.Text = Rs.Fields!Indirizzo.Value
            End If

            If IsNt(Rs.Fields!Città.Value) = False Then
                DataCombo1.Text = Rs.Fields!Città.Value
            End If


            If IsNt(Rs.Fields!statooprovincia.Value) = False Then
                statooprovincia.Text = Rs.Fields!statooprovincia.Value
            End If

            If IsNt(Rs.Fields!cap.Value) = False Then
                Cap.Text = Rs.Fields!cap.Value
            End If


            If IsNt(Rs.Fields!IdStato.Value) = False Then
                C_StatoAn = Rs.Fields!IdStato.Value
                DataCombo2.Text = CaricaValore("stati", "Descstato", "idstato", C_StatoAn)
            End If

            If IsNt(Rs.Fields!Badge.Value) = False Then
                Badge.Text = Rs.Fields!BADGE.Value
            End If


            ' A numeric type id comes from the record. Otherwise the id comes from
            ' F_IdTipoAnagrafica, and the selector gets a different background.
            If IsNumeric(Rs.Fields!Idtipoanagrafica.Value) = True Then
                C_Tipo_Contatto = Rs.Fields!Idtipoanagrafica.Value
                DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)
                If IsNt(C_Contatto) = False Then
                    TblInput = "select * from partitadoppia where idcontatto = " & C_Contatto
                    rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    ' If any partitadoppia row exists for the contact, the selector gets the same
                    ' background SalvaAnagrafica sets after saving. If none exists, the selector
                    ' is enabled so the type can still be chosen.
                    If rrcd1.EOF = False Then
                        DataTipoAnagr.BackColor = ColorTranslator.FromOle(12648447)
                    Else
                        DataTipoAnagr.BackColor = DataPagamto.BackColor
                        DataTipoAnagr.Enabled = True
                    End If
                    Close_rrcd()
                End If
            Else

                C_Tipo_Contatto = F_IdTipoAnagrafica(C_Contatto)
                DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)
                DataTipoAnagr.BackColor = ColorTranslator.FromOle(16777152)
            End If

            ' The stored tax code and VAT number fill their boxes only when the box is still
            ' empty, so values already typed or imported are kept.
            If IsNt(Rs.Fields!Codicefiscale.Value) = False And IsNt(Codice_fiscale.Text) Then
                Codice_fiscale.Text = Rs.Fields!Codicefiscale.Value
            End If

            If IsNt(Rs.Fields!PartitaIva.Value) = False And IsNt(p_iva.Text) Then
                p_iva.Text = Rs.Fields!PartitaIva.Value
            End If


            On Error Resume Next

            If IsNt(Rs.Fields!Badge.Value) = False Then
                Badge.Text = Rs.Fields!Badge.Value
            End If


            If IsNt(Rs.Fields!Abi.Value) = False Then
                Abi.Text = Rs.Fields!Abi.Value
            End If

            If IsNt(Rs.Fields!Cab.Value) = False Then
                Cab.Text = Rs.Fields!Cab.Value
            End If

            If IsNt(Rs.Fields!ccorrente.Value) = False Then
                C_Corrente.Text = Rs.Fields!ccorrente.Value
            End If

            If IsNt(Rs.Fields!Cin.Value) = False Then
                Cin.Text = Rs.Fields!Cin.Value
            End If

            If IsNt(Rs.Fields!IBAN.Value) = False Then
                IBAN.Text = Rs.Fields!IBAN.Value
            End If
            If IsNt(Rs.Fields!Intestatario.Value) = False Then
                Intestatario.Text = Rs.Fields!Intestatario.Value
            End If
            ' C_SedeAn is set here so that SalvaAnagrafica can write it back as IdSede.
            If IsNt(Rs.Fields!idsede.Value) = False Then
                C_SedeAn = Rs.Fields!idsede.Value
                DataSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAn)
            End If
            ' Rs is closed before the IBAN handling, which works only from C_IBAN and the form's
            ' boxes.
            Rs.Close()

            ' C_IBAN replaces the box contents when the IBAN box is empty or already equals
            ' C_IBAN.
            If IsNt(IBAN.Text) = True Or C_IBAN = IBAN.Text Then
                If IsNt(C_IBAN) = False Then
                    IBAN.Text = C_IBAN
                    ' The split is by position. For a 27-character IBAN, Cin gets characters 3–5,
                    ' Abi 6–10, Cab 11–15 and C_Corrente the last 12. If C_IBAN is shorter than 15
                    ' characters, Right raises an error, which the active On Error Resume Next
                    ' skips.
                    Cin.Text = Mid(C_IBAN, 3, 3)
                    Abi.Text = Mid(C_IBAN, 6, 5)
                    Cab.Text = Mid(C_IBAN, 11, 5)
                    C_Corrente.Text = Strings.Right(C_IBAN, Len(C_IBAN) - 15)
                End If
            End If

            ' Runs even when the block above did not. Whenever Cin is still empty, the bank boxes
            ' are filled from C_IBAN, even if the IBAN box holds a different value.
            If IsNt(C_IBAN) = False Then
                If IsNt(Cin.Text) = True Then
                    Cin.Text = Mid(C_IBAN, 3, 3)
                    Abi.Text = Mid(C_IBAN, 6, 5)
                    Cab.Text = Mid(C_IBAN, 11, 5)
                    C_Corrente.Text = Strings.Right(C_IBAN, Len(C_IBAN) - 15)
                End If
            End If
            ' The account ids are looked up last, once every form field has been set.
            C_ContoIrpef = FF_Irpef(C_Contatto)
            C_ContoCassa = FF_InpsP(C_Contatto)
        End If
    End Sub

    ''' <summary>
    ''' Exits without saving when the VAT number and tax code are both empty, the name is empty, or
    ''' C_Tipo_Contatto is empty. A later check also requires a VAT number, so a tax code alone does
    ''' not allow a save.
    ''' </summary>
    Private Sub SalvaAnagrafica()
        If IsNt(p_iva.Text) = True And IsNt(Codice_fiscale.Text) = True Then Exit Sub

        If IsNt(Nomesocietà.Text) = True Then Exit Sub

        If IsNt(C_Tipo_Contatto) = True Then Exit Sub

        ' An empty badge is filled by F_NewBadgeTemp from the contact type and Id_SedeGlobale, the
        ' same way for new and existing contacts.
        If IsNt(Badge.Text) = True Then
            If IsNt(C_Tipo_Contatto) = False And IsNt(C_Contatto) = True Then
                Badge.Text = F_NewBadgeTemp(C_Tipo_Contatto, Id_SedeGlobale)
            ElseIf IsNt(C_Tipo_Contatto) = False And IsNt(C_Contatto) = False Then
                Badge.Text = F_NewBadgeTemp(C_Tipo_Contatto, Id_SedeGlobale)
            Else

                Exit Sub
            End If
        End If

        If IsNt(p_iva.Text) = True Then Exit Sub

        sql = "select * from contatti "
        ' With no selected contact the filter uses id 0. When that returns no row, the recordset
        ' goes into AddNew.
        If IsNt(C_Contatto) = False Then
            sql = sql & vbCrLf & " WHERE  idcontatto = " & C_Contatto
        Else
            sql = sql & vbCrLf & " WHERE  idcontatto = 0"
        End If

        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' A new row gets its id from Id_NuovoContatto and takes phone, e-mail and fax from the
        ' form. Its IdSede of 1 is overwritten below by C_SedeAn. For an existing row, those three
        ' contact fields are filled only if they are null.
        If rrcd1.EOF = True Then
            rrcd1.AddNew()
            rrcd1.Fields!idcontatto.Value = Id_NuovoContatto()
            rrcd1.Fields!idsede.Value = 1
            rrcd1.Fields!telefonoufficio.Value = TelefonoUfficio.Text
            rrcd1.Fields!indirizzopostaelettronica.Value = Indirizzopostaelettronica.Text
            rrcd1.Fields!NumeroFax.Value = Fax.Text
        End If
        ' From here, field writes and the list refresh continue past errors. A failed Update is
        ' reported and ends the save.
        On Error Resume Next

        ' The name is cut to its first 50 characters. For example, a 60-character name keeps
        ' characters 1 to 50.
        rrcd1.Fields!nomesocietà.Value = Mid(Nomesocietà.Text, 1, 50)
        rrcd1.Fields!Indirizzo.Value = Indirizzo.Text
        rrcd1.Fields!Città.Value = DataCombo1.Text
        rrcd1.Fields!statooprovincia.Value = statooprovincia.Text
        rrcd1.Fields!cap.Value = Cap.Text

        If IsNt(Badge.Text) = False Then
            rrcd1.Fields!Badge.Value = Badge.Text
        End If


        rrcd1.Fields!IdSede.Value = C_SedeAn
        rrcd1.Fields!IdStato.Value = C_StatoAn
        If IsNt(rrcd1.Fields!telefonoufficio.Value) = True Then
            rrcd1.Fields!telefonoufficio.Value = TelefonoUfficio.Text
        End If
        If IsNt(rrcd1.Fields!numerofax.Value) = True Then
            rrcd1.Fields!numerofax.Value = Fax.Text
        End If
        If IsNt(rrcd1.Fields!indirizzopostaelettronica.Value) = True Then
            rrcd1.Fields!indirizzopostaelettronica.Value = Indirizzopostaelettronica.Text
        End If
        If IsNt(C_Pagamento) = False Then
            rrcd1.Fields!IDPagamento.Value = C_Pagamento
        End If
        rrcd1.Fields!IdGruppo.Value = 0
        If IsNt(C_Tipo_Contatto) = False Then
            rrcd1.Fields!Idtipoanagrafica.Value = C_Tipo_Contatto
        End If
        If IsNt(Codice_fiscale.Text) = False Then
            rrcd1.Fields!Codicefiscale.Value = Codice_fiscale.Text
        End If
        ' These fields are written even when their boxes are empty, so an empty box replaces the
        ' stored value with an empty string.
        rrcd1.Fields!PartitaIva.Value = p_iva.Text
        rrcd1.Fields!Intestatario.Value = Intestatario.Text
        rrcd1.Fields!IBAN.Value = IBAN.Text
        rrcd1.Fields!Cin.Value = Cin.Text
        rrcd1.Fields!Abi.Value = Abi.Text
        rrcd1.Fields!Cab.Value = Cab.Text
        rrcd1.Fields!CCorrente.Value = C_Corrente.Text

        If IsNt(Intestatario.Text) = False Then rrcd1.Fields!Intestatario.Value = Intestatario.Text
        On Error Resume Next
        ' Mnemo copies the name already written to the record, which means the truncated form.
        rrcd1.Fields!Mnemo.Value = rrcd1.Fields!nomesocietà.Value
        ' Err is cleared right before Update so that the check below reflects only the Update and
        ' not errors skipped earlier.
        Err.Clear()
        rrcd1.Update()
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            rrcd1.CancelUpdate()
            rrcd1.Close()
            Exit Sub
        End If
        ' After a successful Update, the row's id becomes the current contact; for a new row this
        ' is the newly assigned id. The type is then fetched again through F_IdTipoAnagrafica.
        C_Contatto = rrcd1.Fields!Idcontatto.Value
        rrcd1.Close()
        C_Tipo_Contatto = F_IdTipoAnagrafica(C_Contatto)

        ' When Tipoiva contains V, the list holds contacts whose type's account has IdMastro 3;
        ' otherwise it uses IdMastro 2. Both lists show the name plus the badge and are ordered by
        ' that same text.
        If Tipoiva Like "*V*" Then
            sql = "Select  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " Where "
            sql = sql & vbCrLf & " Exists ( SELECT  C.IdContatto FROM    contatti C "
            sql = sql & vbCrLf & "       INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
            sql = sql & vbCrLf & "       INNER JOIN conti CO ON T.IDConto = CO.IdConto"
            sql = sql & vbCrLf & "       WHERE (CO.IdMastro = 3)"
            sql = sql & vbCrLf & "       AND (C.IdContatto = Contatti.IdContatto))"
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
        Else

            sql = "Select  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " Where "
            sql = sql & vbCrLf & " Exists ( SELECT  C.IdContatto FROM    contatti C "
            sql = sql & vbCrLf & "       INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
            sql = sql & vbCrLf & "       INNER JOIN conti CO ON T.IDConto = CO.IdConto"
            sql = sql & vbCrLf & "       WHERE (CO.IdMastro = 2)"
            sql = sql & vbCrLf & "       AND (C.IdContatto = Contatti.IdContatto))"
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
        End If

        ' The combo is reloaded and then set to the saved contact's text, built with the same
        ' NomeSocietà + ' ' + Badge expression as the list so that it matches an entry.
        CaricaCB2(DcContatti, sql, "nomesocietà", "idcontatto")
        On Error Resume Next
        TabPage1.Focus()
        DcContatti.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
        ConPag.Text = DataPagamto.Text

        ' After a save, the type selector is disabled and given the background that
        ' VisualizzaAnagrafica uses when partitadoppia rows exist.
        DataTipoAnagr.Enabled = False
        DataTipoAnagr.BackColor = ColorTranslator.FromOle(12648447)
    End Sub
End Class
