' Copies one contatti row into the form's registry controls and writes those controls back,
' inserting a new row when none matches. VisualizzaAnagrafica reads the row named by C_Contatto
' and sets the shared C_Pagamento, C_StatoAn, C_SedeAn and C_Tipo_Contatto, then fills blank bank
' fields from C_IBAN. SalvaAnagrafica later writes those same variables and the control texts to
' the row. After a successful save, C_Contatto holds the saved row's id, and DcContatti is
' reloaded and set to that contact.
Imports ADODB
Partial Public Class ImportaFEIVA_ACQ
    Inherits System.Windows.Forms.Form

    Private Sub VisualizzaAnagrafica()
        ' When IsNt reports C_Contatto, the whole load is skipped and every control keeps its
        ' current text.
        If Not IsNt(C_Contatto) Then
            Dim rs As New ADODB.Recordset

            ' Cursor 3 and lock 3 are ADO's static cursor and optimistic locking. Errors here and
            ' in the first field reads are not trapped, because On Error Resume Next starts only
            ' further down.
            rs.Open("SELECT * from contatti where idcontatto=" & C_Contatto, cn, 3, 3)

            ' Payment terms default to id 1 when the row has no IDPagamento, and ConPag and
            ' DataPagamto then keep their previous text.
            C_Pagamento = 1
            If IsNt(rs("IDPagamento").Value) = False Then
                C_Pagamento = rs("IDPagamento").Value
                ConPag.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)
                DataPagamto.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)
            End If

            If IsNt(rs("nomesocietà").Value) = False Then Nomesocietà.Text = rs("nomesocietà").Value

            ' From here to the end of the method, any failing statement, such as a read of a
            ' column the row lacks, is skipped and the next one runs.
            On Error Resume Next

            If IsNt(rs("idsede").Value) = False Then DataSede.Text = CaricaValore("elencosedi", "città", "idsede", rs("idsede").Value)
            If IsNt(rs("Indirizzo").Value) = False Then Indirizzo.Text = rs("Indirizzo").Value
            If IsNt(rs("Città").Value) = False Then DataCombo1.Text = rs("Città").Value
            If IsNt(rs("statooprovincia").Value) = False Then statooprovincia.Text = rs("statooprovincia").Value
            If IsNt(rs("cap").Value) = False Then Cap.Text = rs("cap").Value
            If IsNt(rs("IdStato").Value) = False Then
                C_StatoAn = rs("IdStato").Value
                DataCombo2.Text = CaricaValore("stati", "Descstato", "idstato", C_StatoAn)
            End If

            If IsNt(rs("Badge").Value) = False Then Badge.Text = rs("BADGE").Value

            ' A non-numeric Idtipoanagrafica, null included, goes to the Else branch, which takes
            ' the type from F_IdTipoAnagrafica instead.
            If IsNumeric(rs("Idtipoanagrafica").Value) Then

                C_Tipo_Contatto = rs("Idtipoanagrafica").Value
                DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)

                If IsNt(C_Contatto) = False Then
                    ' With partitadoppia rows for the contact, the type control gets the highlight
                    ' colour and its Enabled state is left as it was. With none, it takes
                    ' DataPagamto's colour and is enabled.
                    TblInput = "select * from partitadoppia where idcontatto = " & C_Contatto
                    rrcd1.Open(TblInput, cn, 3, 3)
                    If rrcd1.EOF = False Then
                        DataTipoAnagr.BackColor = ColorTranslator.FromOle(&HC0FFFF)
                    Else
                        DataTipoAnagr.BackColor = DataPagamto.BackColor
                        DataTipoAnagr.Enabled = True
                    End If
                    Call Close_rrcd()
                End If
            Else
                C_Tipo_Contatto = F_IdTipoAnagrafica(C_Contatto)
                DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)
                DataTipoAnagr.BackColor = ColorTranslator.FromOle(&HFFFFC0)
            End If

            ' Tax code and VAT number go only into empty boxes, so values already on the form win
            ' over the stored ones.
            If IsNt(rs("Codicefiscale").Value) = False And IsNt(Codice_fiscale.Text) Then
                Codice_fiscale.Text = rs("Codicefiscale").Value
            End If
            If IsNt(rs("PartitaIva").Value) = False And IsNt(p_iva.Text) Then
                p_iva.Text = rs("PartitaIva").Value
            End If

            On Error Resume Next

            If IsNt(rs("Badge").Value) = False Then Badge.Text = rs("Badge").Value
            If IsNt(rs("Abi").Value) = False Then Abi.Text = rs("Abi").Value
            If IsNt(rs("Cab").Value) = False Then Cab.Text = rs("Cab").Value
            If IsNt(rs("ccorrente").Value) = False Then C_Corrente.Text = rs("ccorrente").Value
            If IsNt(rs("Cin").Value) = False Then Cin.Text = rs("Cin").Value
            If IsNt(rs("IBAN").Value) = False Then IBAN.Text = rs("IBAN").Value
            If IsNt(rs("Intestatario").Value) = False Then Intestatario.Text = rs("Intestatario").Value
            ' C_SedeAn is set only here, and SalvaAnagrafica writes it to IdSede. A row without
            ' idsede therefore leaves whatever value C_SedeAn held before.
            If IsNt(rs("idsede").Value) = False Then
                C_SedeAn = rs("idsede").Value
                DataSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAn)
            End If

            rs.Close()

            ' C_IBAN takes over the IBAN box only when the box is empty or already equal to it. A
            ' different IBAN read from the row is kept.
            If IsNt(IBAN.Text) Or C_IBAN = IBAN.Text Then
                If Not IsNt(C_IBAN) Then
                    IBAN.Text = C_IBAN
                    ' The IBAN is split by fixed positions: characters 3-5 go to Cin, 6-10 to Abi,
                    ' 11-15 to Cab, and the account number takes everything after the first 15
                    ' characters. For a 27-character IBAN, that is the last 12 characters.
                    Cin.Text = Mid(C_IBAN, 3, 3)
                    Abi.Text = Mid(C_IBAN, 6, 5)
                    Cab.Text = Mid(C_IBAN, 11, 5)
                    C_Corrente.Text = Strings.Right(C_IBAN, Len(C_IBAN) - 15)
                End If
            End If
            ' Even when a different IBAN was kept above, a blank Cin rebuilds all four bank parts
            ' from C_IBAN. A C_IBAN shorter than 15 characters gives Strings.Right a negative
            ' length, and the raised error skips that one assignment.
            If Not IsNt(C_IBAN) Then
                If IsNt(Cin.Text) Then
                    Cin.Text = Mid(C_IBAN, 3, 3)
                    Abi.Text = Mid(C_IBAN, 6, 5)
                    Cab.Text = Mid(C_IBAN, 11, 5)
                    C_Corrente.Text = Strings.Right(C_IBAN, Len(C_IBAN) - 15)
                End If
            End If

            C_ContoIrpef = FF_Irpef(C_Contatto)
            C_ContoCassa = FF_InpsP(C_Contatto)
        End If
    End Sub

    Private Sub SalvaAnagrafica()
        ' A save needs a VAT number, a company name and a contact type. If any is missing, the
        ' method returns silently with nothing written.
        If IsNt(p_iva.Text) = True Then Exit Sub
        If IsNt(Nomesocietà.Text) = True Then Exit Sub
        If IsNt(C_Tipo_Contatto) = True Then Exit Sub


        ' C_Tipo_Contatto has already passed the check above, so a blank badge is replaced through
        ' F_NewBadgeTemp for both new and existing contacts.
        If IsNt(Badge.Text) Then
            If IsNt(C_Tipo_Contatto) = False And IsNt(C_Contatto) Then
                Badge.Text = F_NewBadgeTemp(C_Tipo_Contatto, Id_SedeGlobale)
            ElseIf IsNt(C_Tipo_Contatto) = False And IsNt(C_Contatto) = False Then
                Badge.Text = F_NewBadgeTemp(C_Tipo_Contatto, Id_SedeGlobale)
            Else
                Exit Sub
            End If
        End If

        If IsNt(p_iva.Text) = True Then Exit Sub

        sql = "select * from contatti "

        ' With no current contact, the query asks for id 0, and the empty result leads to AddNew.
        ' An id that matches no row is also inserted, under a fresh id from Id_NuovoContatto.
        If IsNt(C_Contatto) = False Then
            sql = sql & vbCrLf & " WHERE  idcontatto = " & C_Contatto
        Else
            sql = sql & vbCrLf & " WHERE  idcontatto = 0"
        End If

        rrcd1.Open(sql, cn, 3, 3)
        If rrcd1.EOF Then
            ' Phone, e-mail and fax are set here only on insert. For existing rows they are filled
            ' below only where the stored column is blank.
            rrcd1.AddNew()
            rrcd1("idcontatto").Value = Id_NuovoContatto()
            rrcd1("idsede").Value = 1
            rrcd1("telefonoufficio").Value = TelefonoUfficio.Text
            rrcd1("indirizzopostaelettronica").Value = Indirizzopostaelettronica.Text
            rrcd1("NumeroFax").Value = Fax.Text
        End If

        ' From here, a failing field assignment is skipped and the remaining fields and Update
        ' still run. A failing Update is shown and ends the save.
        On Error Resume Next
        ' The company name is cut to its first 50 characters, and Mnemo later copies this
        ' truncated value.
        rrcd1("nomesocietà").Value = Mid(Nomesocietà.Text, 1, 50)
        rrcd1("Indirizzo").Value = Indirizzo.Text
        rrcd1("Città").Value = DataCombo1.Text
        rrcd1("statooprovincia").Value = statooprovincia.Text
        rrcd1("cap").Value = Cap.Text
        If IsNt(Badge.Text) = False Then rrcd1("Badge").Value = Badge.Text
        ' These overwrite the idsede of 1 given to a new row with the values VisualizzaAnagrafica
        ' stored.
        rrcd1("IdSede").Value = C_SedeAn
        rrcd1("IdStato").Value = C_StatoAn

        If IsNt(rrcd1("telefonoufficio").Value) Then rrcd1("telefonoufficio").Value = TelefonoUfficio.Text
        If IsNt(rrcd1("numerofax").Value) Then rrcd1("numerofax").Value = Fax.Text
        If IsNt(rrcd1("indirizzopostaelettronica").Value) Then rrcd1("indirizzopostaelettronica").Value = Indirizzopostaelettronica.Text
        If IsNt(C_Pagamento) = False Then rrcd1("IDPagamento").Value = C_Pagamento


        rrcd1("IdGruppo").Value = 0


        If IsNt(C_Tipo_Contatto) = False Then
            rrcd1("Idtipoanagrafica").Value = C_Tipo_Contatto
        End If


        If IsNt(Codice_fiscale.Text) = False Then rrcd1("Codicefiscale").Value = Codice_fiscale.Text
        rrcd1("PartitaIva").Value = p_iva.Text
        rrcd1("Intestatario").Value = Intestatario.Text

        rrcd1("IBAN").Value = IBAN.Text
        rrcd1("Cin").Value = Cin.Text
        rrcd1("Abi").Value = Abi.Text
        rrcd1("Cab").Value = Cab.Text
        rrcd1("CCorrente").Value = C_Corrente.Text

        If IsNt(Intestatario.Text) = False Then rrcd1("Intestatario").Value = Intestatario.Text
        On Error Resume Next
        rrcd1("Mnemo").Value = rrcd1("nomesocietà").Value


        ' Err is cleared so that the check below sees only a failure from Update, not one skipped
        ' among the field assignments.
        Err.Clear()
        rrcd1.Update()
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            ' On failure, the pending changes are dropped and C_Contatto keeps its old value, so
            ' an unsaved new contact gets no id.
            rrcd1.CancelUpdate()
            rrcd1.Close()
            Exit Sub
        End If

        ' Reading the id back gives C_Contatto the id of a freshly added row, which the type
        ' lookup and list selection below use.
        C_Contatto = rrcd1("Idcontatto").Value
        rrcd1.Close()

        C_Tipo_Contatto = F_IdTipoAnagrafica(C_Contatto)

        ' A Tipoiva containing V lists contacts whose type's account has IdMastro 3, and any other
        ' value lists IdMastro 2. ISNULL stops contacts without a badge from getting a null
        ' display name.
        If Tipoiva Like "*V*" Then
            sql = "Select  " & _
            vbCrLf & " IdContatto, " & _
            vbCrLf & " NomeSocietà + ' ' + ISNULL(Badge, '') as nomesocietà " & _
            vbCrLf & " FROM contatti " & _
            vbCrLf & " Where " & _
            vbCrLf & " Exists ( SELECT  C.IdContatto FROM    contatti C " & _
            vbCrLf & "       INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica " & _
            vbCrLf & "       INNER JOIN conti CO ON T.IDConto = CO.IdConto" & _
            vbCrLf & "       WHERE (CO.IdMastro = 3)" & _
            vbCrLf & "       AND (C.IdContatto = Contatti.IdContatto))" & _
            vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

        Else
            sql = "Select  " & _
            vbCrLf & " IdContatto, " & _
            vbCrLf & " NomeSocietà + ' ' + ISNULL(Badge, '') as nomesocietà " & _
            vbCrLf & " FROM contatti " & _
            vbCrLf & " Where " & _
            vbCrLf & " Exists ( SELECT  C.IdContatto FROM    contatti C " & _
            vbCrLf & "       INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica " & _
            vbCrLf & "       INNER JOIN conti CO ON T.IDConto = CO.IdConto" & _
            vbCrLf & "       WHERE (CO.IdMastro = 2)" & _
            vbCrLf & "       AND (C.IdContatto = Contatti.IdContatto))" & _
            vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
        End If

        Call CaricaCB2(DcContatti, sql, "nomesocietà", "idcontatto")
        On Error Resume Next
        TabPage1.Focus()
        DcContatti.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
        ConPag.Text = DataPagamto.Text
        ' After a save the type control is locked with the same colour used for contacts that have
        ' partitadoppia rows.
        DataTipoAnagr.Enabled = False
        DataTipoAnagr.BackColor = ColorTranslator.FromOle(&HC0FFFF)
    End Sub
End Class
