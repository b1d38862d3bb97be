' Moves a contact record in the contatti table between this form's controls and the shared values
' C_Contatto, C_Pagamento, C_Tipo_Contatto, C_SedeAn, C_StatoAn and C_IBAN. CaricaCondiPagamento
' fills the payment and type combos, VisualizzaAnagrafica copies a stored contact into the
' controls, and SalvaAnagrafica writes the controls back, inserting a new contact when needed.
' Command9 saves first and then links the resulting contact and payment to row 1 of this PC's
' FE_Temp table. All methods share the recordset rrcd1 and connection cn, so each one closes rrcd1
' before another opens it.
Imports ADODB

Partial Public Class ImportaFE
    Inherits System.Windows.Forms.Form

    Private Sub Command9_Click(sender As Object, e As EventArgs) Handles Command9.Click
        ' The save must run first: it may create the contact and set C_Contatto, which the check
        ' below then sees. If the save exits early for a new contact, C_Contatto stays empty and
        ' FE_Temp is not touched.
        Call SalvaAnagrafica()
        If IsNothing.IsNt(C_Contatto) = False Then
            With rrcd1

                ' The table name is built per machine by appending NomePc, so each PC writes only
                ' its own FE_Temp table.
                sql = "SELECT * FROM FE_Temp" & NomePc & " where id = 1 order by ID"
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If Not rrcd1.EOF Then
                    rrcd1.Fields("IdContatto").Value = C_Contatto
                    rrcd1.Fields("IdPagamento").Value = C_Pagamento

                    rrcd1.Update()
                End If
                rrcd1.Close()

            End With
            ' The contact combo shows the company name typed on the form, not the name plus badge
            ' that SalvaAnagrafica loads into it.
            Me.DcContatti.Text = Nomesocietà.Text
        End If

    End Sub


    Private Sub CaricaCondiPagamento()
        ' Carico le condizioni di Pagamento
        On Error Resume Next
        sql = "SELECT CondizioniPagamento.IDPagamento, CondizioniPagamento.Descrizione"
        sql = sql & vbCrLf & " FROM  CondizioniPagamento "
        sql = sql & vbCrLf & " order by CondizioniPagamento.Descrizione"

        Call CaricaCB(DataPagamto, sql, "Descrizione", "IdPagamento")
        ' This selects the description that matches the current C_Pagamento, so the combo reflects
        ' the stored payment condition.
        DataPagamto.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)


        'Carico la Gestione del Tipo di Anagrafica
        sql = "SELECT IdTipoAnagrafica,tipoanagrafe from tipoanagrafica "
        ' Only types 1, 3, 5, 9, 10, 19 and 21, plus any id above 24, are offered in the type
        ' combo.
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " idTipoanagrafica = 1 "
        sql = sql & vbCrLf & " OR idTipoanagrafica = 3 "
        sql = sql & vbCrLf & " OR idTipoanagrafica = 5 "
        sql = sql & vbCrLf & " OR idTipoanagrafica = 9 "
        sql = sql & vbCrLf & " OR idTipoanagrafica = 10 "
        sql = sql & vbCrLf & " OR idTipoanagrafica = 19 "
        sql = sql & vbCrLf & " OR idTipoanagrafica = 21 "
        sql = sql & vbCrLf & " OR idTipoanagrafica > 24 "
        sql = sql & vbCrLf & " order by tipoanagrafe"
        Call CaricaCB(DataTipoAnagr, sql, "TipoAnagrafe", "IdTipoAnagrafica")

    End Sub


    Private Sub VisualizzaAnagrafica()

        If IsNothing.IsNt(C_Contatto) = True Then Exit Sub
        Dim rrct1 As New ADODB.Recordset
        With rrct1
            ' The contact is read by id. Values are copied to controls only where the field is not
            ' empty, so empty fields leave the controls as they were.
            .Open("SELECT * from contatti where idcontatto=" & C_Contatto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' Payment defaults to 1 and is replaced only when the contact has its own IDPagamento.
            C_Pagamento = 1
            If Not IsNothing.IsNt(rrct1.Fields("IDPagamento").Value) Then
                C_Pagamento = CDbl(rrct1.Fields("IDPagamento").Value)
                DataPagamto.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)
            End If
            If Not IsNothing.IsNt(rrct1.Fields("nomesocietà").Value) Then
                Nomesocietà.Text = rrct1.Fields("nomesocietà").Value
            End If
            ' After this line any failing field read or lookup skips its statement, for the rest
            ' of this method.
            On Error Resume Next
            If Not IsNothing.IsNt(rrct1.Fields("idsede").Value) Then DataSede.Text = CaricaValore("elencosedi", "città", "idsede", CDbl(rrct1.Fields("idsede").Value))
            If Not IsNothing.IsNt(rrct1.Fields("Indirizzo").Value) Then Indirizzo.Text = rrct1.Fields("Indirizzo").Value
            If Not IsNothing.IsNt(rrct1.Fields("Città").Value) Then DataCombo1.Text = rrct1.Fields("Città").Value
            If Not IsNothing.IsNt(rrct1.Fields("statooprovincia").Value) Then statooprovincia.Text = rrct1.Fields("statooprovincia").Value
            If Not IsNothing.IsNt(rrct1.Fields("cap").Value) Then Cap.Text = rrct1.Fields("cap").Value
            If Not IsNothing.IsNt(rrct1.Fields("IdStato").Value) Then
                C_StatoAn = rrct1.Fields("IdStato").Value
                DataCombo2.Text = CaricaValore("stati", "Descstato", "idstato", C_StatoAn)
            End If
            If Not IsNothing.IsNt(rrct1.Fields("Badge").Value) Then Badge.Text = rrct1.Fields("BADGE").Value
            ' A numeric stored type is used as is. It is locked only when partitadoppia rows exist
            ' for the contact.
            If IsNumeric(rrct1.Fields("Idtipoanagrafica").Value) = True Then
                C_Tipo_Contatto = rrct1.Fields("Idtipoanagrafica").Value
                DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)
                If IsNothing.IsNt(C_Contatto) = False Then
                    TblInput = "select * from partitadoppia where idcontatto = " & C_Contatto
                    rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd1.EOF Then
                        ' Existing partitadoppia rows for the contact lock the type and mark it
                        ' with this colour. Without them the type stays editable.
                        Me.DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                        DataTipoAnagr.Enabled = False
                    Else
                        DataTipoAnagr.BackColor = DataPagamto.BackColor
                        DataTipoAnagr.Enabled = True
                    End If
                    Close_rrcd()
                End If
            Else
                'Identifica l'anagrafica
                C_Tipo_Contatto = F_IdTipoAnagrafica(C_Contatto)
                DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)
                DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFC0)
            End If
            ' Tax code and VAT number fill their boxes only when the boxes are still empty, so
            ' values already on the form win over the stored ones.
            If IsNothing.IsNt(rrct1.Fields("Codicefiscale").Value) = False And IsNothing.IsNt(Codice_fiscale.Text) Then
                Codice_fiscale.Text = rrct1.Fields("Codicefiscale").Value
            End If
            If IsNothing.IsNt(rrct1.Fields("PartitaIva").Value) = False And IsNothing.IsNt(p_iva.Text) Then
                p_iva.Text = rrct1.Fields("PartitaIva").Value
            End If

            On Error Resume Next
            If Not IsNothing.IsNt(rrct1.Fields("Badge").Value) Then Badge.Text = rrct1.Fields("Badge").Value

            If Not IsNothing.IsNt(rrct1.Fields("Abi").Value) Then Abi.Text = rrct1.Fields("Abi").Value
            If Not IsNothing.IsNt(rrct1.Fields("Cab").Value) Then Cab.Text = rrct1.Fields("Cab").Value

            If Not IsNothing.IsNt(rrct1.Fields("ccorrente").Value) Then C_Corrente.Text = rrct1.Fields("ccorrente").Value
            If Not IsNothing.IsNt(rrct1.Fields("Cin").Value) Then Cin.Text = rrct1.Fields("Cin").Value
            If Not IsNothing.IsNt(rrct1.Fields("IBAN").Value) Then IBAN.Text = rrct1.Fields("IBAN").Value
            If Not IsNothing.IsNt(rrct1.Fields("Intestatario").Value) Then Intestatario.Text = rrct1.Fields("Intestatario").Value

            If Not IsNothing.IsNt(rrct1.Fields("idsede").Value) Then
                ' C_SedeAn is kept here because SalvaAnagrafica writes it back as IdSede.
                C_SedeAn = CDbl(rrct1.Fields("idsede").Value)
                DataSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAn)
            End If
            .Close()

            ' The IBAN box takes C_IBAN only when the box is empty or already equal to it. A
            ' different IBAN from the record is left in place.
            If IsNothing.IsNt(IBAN.Text) = True Or C_IBAN = IBAN.Text Then
                If IsNothing.IsNt(C_IBAN) = False Then
                    IBAN.Text = C_IBAN
                    ' For a 27-character IBAN, Cin takes characters 3-5, Abi 6-10, Cab 11-15, and
                    ' C_Corrente the last 12 (27 - 15).
                    Cin.Text = Mid(C_IBAN, 3, 3)
                    Abi.Text = Mid(C_IBAN, 6, 5)
                    Cab.Text = Mid(C_IBAN, 11, 5)
                    ' A C_IBAN shorter than 15 characters makes Right fail; the On Error Resume
                    ' Next set earlier skips this assignment.
                    C_Corrente.Text = Strings.Right(C_IBAN, Len(C_IBAN) - 15)
                End If
            End If
            ' When Cin is still empty at this point, all four pieces are cut from C_IBAN, whatever
            ' the IBAN box holds.
            If IsNothing.IsNt(C_IBAN) = False Then
                If IsNothing.IsNt(Cin.Text) Then
                    Cin.Text = Mid(C_IBAN, 3, 3)
                    Abi.Text = Mid(C_IBAN, 6, 5)
                    Cab.Text = Mid(C_IBAN, 11, 5)
                    C_Corrente.Text = Strings.Right(C_IBAN, Len(C_IBAN) - 15)
                End If
            End If


            ' Both accounts are looked up for the contact after its record is closed.
            C_ContoIrpef = FF_Irpef(C_Contatto)
            C_ContoCassa = FF_InpsP(C_Contatto)

        End With
    End Sub

    Private Sub SalvaAnagrafica()

        ' A save needs a VAT number, a company name and a known type. Without any of them nothing
        ' is written.
        If IsNothing.IsNt(p_iva.Text) = True Then Exit Sub
        If IsNothing.IsNt(Nomesocietà.Text) = True Then Exit Sub
        If IsNothing.IsNt(C_Tipo_Contatto) = True Then Exit Sub
        If IsNothing.IsNt(Badge.Text) = True Then
            ' Because the type is known at this point, a blank badge always gets a new one from
            ' F_NewBadgeTemp for the type and Id_SedeGlobale, whether or not the contact exists
            ' yet.
            If IsNothing.IsNt(C_Tipo_Contatto) = False And IsNothing.IsNt(C_Contatto) = True Then
                Badge.Text = F_NewBadgeTemp(C_Tipo_Contatto, Id_SedeGlobale)
            ElseIf IsNothing.IsNt(C_Tipo_Contatto) = False And IsNothing.IsNt(C_Contatto) = False Then
                Badge.Text = F_NewBadgeTemp(C_Tipo_Contatto, Id_SedeGlobale)
            Else
                Exit Sub
            End If

        End If
        If IsNothing.IsNt(p_iva.Text) = True Then Exit Sub

        sql = "select * from contatti "
        If IsNothing.IsNt(C_Contatto) = False Then
            sql = sql & vbCrLf & " WHERE  idcontatto = " & C_Contatto
        Else
            ' With no current contact the query looks for id 0. When that returns no row, EOF
            ' sends control to AddNew.
            sql = sql & vbCrLf & " WHERE  idcontatto = 0"
        End If

        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = True Then
            ' Only a new row gets the next contact id, site 1, and phone, e-mail and fax from the
            ' form.
            rrcd1.AddNew()
            rrcd1.Fields("idcontatto").Value = Id_NuovoContatto()
            rrcd1.Fields("idsede").Value = 1
            rrcd1.Fields("telefonoufficio").Value = Me.TelefonoUfficio.Text
            rrcd1.Fields("indirizzopostaelettronica").Value = Me.Indirizzopostaelettronica.Text
            rrcd1.Fields("NumeroFax").Value = Me.Fax.Text
        End If
        On Error Resume Next
        ' The company name is cut to its first 50 characters; a 60-character name keeps characters
        ' 1 to 50.
        rrcd1.Fields("nomesocietà").Value = Mid(Me.Nomesocietà.Text, 1, 50)
        rrcd1.Fields("Indirizzo").Value = Indirizzo.Text
        rrcd1.Fields("Città").Value = DataCombo1.Text
        rrcd1.Fields("statooprovincia").Value = statooprovincia.Text
        rrcd1.Fields("cap").Value = Cap.Text


        If IsNothing.IsNt(Badge.Text) = False Then rrcd1.Fields("Badge").Value = Badge.Text
        ' A non-zero C_SedeAn overwrites the 1 set for a new row. C_SedeAn is 0 unless
        ' VisualizzaAnagrafica read an idsede.
        If C_SedeAn <> 0 Then rrcd1.Fields("IdSede").Value = C_SedeAn
        rrcd1.Fields("IdStato").Value = C_StatoAn
        ' On an existing row, phone, fax and e-mail are filled from the form only when the stored
        ' value is empty.
        If IsNothing.IsNt(rrcd1.Fields("telefonoufficio").Value) = True Then
            rrcd1.Fields("telefonoufficio").Value = Me.TelefonoUfficio.Text
        End If
        If IsNothing.IsNt(rrcd1.Fields("numerofax").Value) = True Then
            rrcd1.Fields("numerofax").Value = Me.Fax.Text
        End If
        If IsNothing.IsNt(rrcd1.Fields("indirizzopostaelettronica").Value) = True Then
            rrcd1.Fields("indirizzopostaelettronica").Value = Me.Indirizzopostaelettronica.Text
        End If


        If IsNothing.IsNt(C_Pagamento) = False Then
            rrcd1.Fields("IDPagamento").Value = C_Pagamento
        End If
        ' Every save sets the group to 0, replacing any stored group.
        rrcd1.Fields("IdGruppo").Value = 0

        If IsNothing.IsNt(C_Tipo_Contatto) = False Then rrcd1.Fields("Idtipoanagrafica").Value = C_Tipo_Contatto

        If IsNothing.IsNt(Codice_fiscale.Text) = False Then rrcd1.Fields("Codicefiscale").Value = Codice_fiscale.Text

        rrcd1.Fields("PartitaIva").Value = p_iva.Text
        rrcd1.Fields("Intestatario").Value = Intestatario.Text


        rrcd1.Fields("IBAN").Value = IBAN.Text
        rrcd1.Fields("Cin").Value = Cin.Text
        rrcd1.Fields("Abi").Value = Abi.Text
        rrcd1.Fields("Cab").Value = Cab.Text
        rrcd1.Fields("CCorrente").Value = C_Corrente.Text


        If IsNothing.IsNt(Intestatario.Text) = False Then rrcd1.Fields("Intestatario").Value = Intestatario.Text
        On Error Resume Next
        ' Mnemo copies the company name already set on the record, so it is also cut to 50
        ' characters.
        rrcd1.Fields("Mnemo").Value = rrcd1.Fields("nomesocietà").Value

        ' The error state is cleared so that only a failure of Update is tested next. On failure
        ' the edit is cancelled and rrcd1 closed, and C_Contatto keeps its old value.
        Err.Clear()
        rrcd1.Update()
        If Err.Number <> 0 Then
            rrcd1.CancelUpdate()
            rrcd1.Close()
            Exit Sub
        End If
        ' For a new row this reads back the id set at AddNew, so later steps and Command9 see the
        ' new contact.
        C_Contatto = rrcd1.Fields("Idcontatto").Value
        rrcd1.Close()
        ' The type is derived again from the saved contact.
        C_Tipo_Contatto = F_IdTipoAnagrafica(C_Contatto)
        sql = "Select  "
        sql = sql & vbCrLf & " IdContatto, "
        sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
        sql = sql & vbCrLf & " FROM contatti "
        sql = sql & vbCrLf & " Where "
        ' The combo is reloaded with the contacts whose type's account has IdMastro 2, each shown
        ' as company name plus badge.
        sql = sql & vbCrLf & " Exists ( SELECT  C.IdContatto FROM    contatti C "
        sql = sql & vbCrLf & "       INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
        sql = sql & vbCrLf & "       INNER JOIN conti CO ON T.IDConto = CO.IdConto"
        sql = sql & vbCrLf & "       WHERE (CO.IdMastro = 2)"
        sql = sql & vbCrLf & "       AND (C.IdContatto = Contatti.IdContatto))"
        sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
        CaricaCB2(DcContatti, sql, "nomesocietà", "idcontatto")

        On Error Resume Next
        TabPage1.Focus()
        ' The saved contact is then selected, using the same name-plus-badge text as the combo
        ' list.
        DcContatti.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
        ConPag.Text = DataPagamto.Text
        ' After a save the type is locked with the same colour that VisualizzaAnagrafica uses when
        ' partitadoppia rows exist.
        DataTipoAnagr.Enabled = False
        DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)

    End Sub


End Class
