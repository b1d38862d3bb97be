' Records a two-sided transfer in the partitadoppia table and drives the form's date field.
' AggLgg_Debito writes one row on the debit account and a matching row on the transit account,
' both keyed by the transaction number in Numerotransazione_S and by Sede_Passaggio, then calls
' AggiornaScadenziari. It reads form-level values set elsewhere (C_ContoDebito, C_ContoAppoggio,
' C_Valuta, the debit project, contact, badge and sede fields), so these must be filled before it
' runs. The date handlers normalise and check the typed date before moving focus to the project
' picker. Closing the form clears the shared transaction and sede values and calls Back_Form.
Partial Friend Class I_GiroContoCorr
    Inherits System.Windows.Forms.Form

#Region "Variabili"
#End Region

#Region "Aggiorna Debito"

    ''' <summary>
    ''' Upserts the debit row and then the transit row. Each query edits the first matching row if
    ''' one exists, otherwise it adds one, so running it again rewrites the entry instead of adding
    ''' rows. Both rows take the same V_Valuta/V_Euro amounts on opposite sides.
    ''' </summary>
    Private Sub AggLgg_Debito()
        Dim rrcdLocale As New ADODB.Recordset
        ' Project ids above 10000001 carry their own sede, which replaces the competence sede
        ' before either row is written.
        If Not IsNt(C_progetto_Debito) And C_progetto_Debito > 10000001 Then C_SedeCompetenzaDebito = Sede_progetto(C_progetto_Debito)

        ' Until the Resume Next further down, any failure jumps straight to errori and skips the
        ' remaining writes.
        On Error GoTo errori


        ' Selects the debit side: rows of this transaction and sede whose account is neither
        ' transitory account.
        sql = "select * from partitadoppia"
        sql = sql & vbCrLf & " WHERE  not "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "idconto = " & F_IdContoTransitorio()
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & "idconto = " & F_IdContoTransitorioE()
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "and  "
        sql = sql & vbCrLf & " ("
        ' CLng fails on non-numeric text, which jumps to errori before anything is written.
        sql = sql & vbCrLf & "numerotransazione=" & CLng(Numerotransazione_S.Text)
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "and  "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "idsede=" & Sede_Passaggio
        sql = sql & vbCrLf & " )"

        ' A keyset cursor with pessimistic locking lets the found row be edited in place.
        rrcd4.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' EOF means no debit row exists yet. Otherwise the first row found is overwritten.
        If rrcd4.EOF Then
            rrcd4.AddNew()
        End If
        rrcd4.Fields("DataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Descrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        'DEBITO
        rrcd4.Fields("idconto").Value = C_ContoDebito
        ' Group and project are looked up from the account, so they must be set after idconto.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("IdValuta").Value = C_Valuta
        ' definito stays 0 unless Check3 is ticked.
        rrcd4.Fields("definito").Value = 0
        If Check3.CheckState = 1 Then
            rrcd4.Fields("definito").Value = True
        End If
        rrcd4.Fields("idContatto").Value = 0
        If Not IsNt(C_ContattoDebito) Then rrcd4.Fields("idContatto").Value = C_ContattoDebito

        ' Accounts that use a badge store N_BadgeDebito and force the contact back to 0, even if
        ' C_ContattoDebito was set.
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = N_BadgeDebito
            rrcd4.Fields("idContatto").Value = 0
        End If

        rrcd4.Fields("Spunta").Value = False
        rrcd4.Fields("Correzione").Value = False
        rrcd4.Fields("idpagamento").Value = 0

        ' All four amounts are zeroed first so that an existing row keeps no stale values on the
        ' side left unused.
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0


        ' Currency codes above 1001 take the native amount from V_Valuta. Any other code uses
        ' V_Euro for both amounts.
        If C_Valuta > 1001 Then
            rrcd4.Fields("importodepositi").Value = V_Valuta.Text
            rrcd4.Fields("eurodepositi").Value = V_Euro.Text
        Else
            rrcd4.Fields("importodepositi").Value = V_Euro.Text
            rrcd4.Fields("eurodepositi").Value = V_Euro.Text
        End If

        ' Negative amounts are moved to the opposite side as positives. For example, V_Euro = -50
        ' becomes importoprelievi = 50 and importodepositi = 0, and the same happens for the euro
        ' pair.
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If


        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = Numerotransazione_S.Text


        ' Competence sede comes from the project when the id is above 10000001, otherwise from
        ' C_SedeCompetenzaDebito.
        rrcd4.Fields("idProgettoRendiconto").Value = C_progetto_Debito
        If rrcd4.Fields("idProgettoRendiconto").Value > 10000001 Then
            rrcd4.Fields("idsedecompetenza").Value = F_SedeProgetto(rrcd4.Fields("idProgettoRendiconto").Value)
        Else
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenzaDebito
        End If

        ' A blank admin sede defaults to the competence sede. The form field itself is changed, so
        ' the transit row sees it already filled.
        If IsNt(C_SedeAmmDebito) Then
            C_SedeAmmDebito = C_SedeCompetenzaDebito
        End If
        rrcd4.Fields("idsedeamm").Value = C_SedeAmmDebito
        ' From here on, errors no longer stop execution. Failing assignments, updates or the
        ' second row are skipped, but Err stays set, so errori still shows the message.
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' For currency 1001 the native amounts are overwritten with the euro amounts after sign
        ' normalisation.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        ' Multiplying by 0 means DValuta and AValuta are always stored as zero.
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        ' Saves the debit row through Cn_rcd1Update before the recordset is reused for the transit
        ' row.
        Cn_rcd1Update(rrcd4)
        Close_rrcd()

        'contoappoggio
        sql = "select * from partitadoppia"
        ' Uses the same transaction and sede filters, now matching rows on either transitory
        ' account.
        sql = sql & vbCrLf & " WHERE   "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "idconto = " & F_IdContoTransitorio()
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & "idconto = " & F_IdContoTransitorioE()
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "and  "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "numerotransazione=" & CLng(Numerotransazione_S.Text)
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "and  "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "idsede=" & Sede_Passaggio
        sql = sql & vbCrLf & " )"

        rrcd4.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd4.EOF Then
            rrcd4.AddNew()
        End If
        rrcd4.Fields("DataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Descrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        ' The row is set to C_ContoAppoggio, whichever transitory account the query matched.
        rrcd4.Fields("idconto").Value = C_ContoAppoggio
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

        ' The transit row never carries a contact, only a badge when its account uses one.
        rrcd4.Fields("idContatto").Value = 0

        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = N_BadgeDebito
            rrcd4.Fields("idContatto").Value = 0
        End If


        rrcd4.Fields("IdValuta").Value = C_Valuta
        rrcd4.Fields("definito").Value = 0
        If Check3.CheckState = 1 Then
            rrcd4.Fields("definito").Value = True
        End If

        rrcd4.Fields("Spunta").Value = False
        rrcd4.Fields("Correzione").Value = False
        rrcd4.Fields("idpagamento").Value = 0


        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0


        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        ' Amounts go on the withdrawal side, mirroring the debit row's deposits. For example,
        ' V_Euro = 100 with C_Valuta at or below 1001 gives debit eurodepositi = 100 and transit
        ' europrelievi = 100.
        If C_Valuta > 1001 Then
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = V_Valuta.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = V_Euro.Text
        End If
        ' europrelievi always takes V_Euro, whatever the currency.
        rrcd4.Fields("europrelievi").Value = V_Euro.Text


        ' The same sign swap applies, so a negative input puts this row on the deposit side and
        ' the debit row on the withdrawal side.
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If


        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = Numerotransazione_S.Text

        ' Project and sedes follow the debit project, so both rows share the same competence and
        ' admin sede.
        rrcd4.Fields("idProgettoRendiconto").Value = C_progetto_Debito
        If rrcd4.Fields("idProgettoRendiconto").Value > 10000001 Then
            rrcd4.Fields("idsedecompetenza").Value = F_SedeProgetto(rrcd4.Fields("idProgettoRendiconto").Value)
        Else
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenzaDebito
        End If


        If IsNt(C_SedeAmmDebito) Then
            C_SedeAmmDebito = C_SedeCompetenzaDebito
        End If
        rrcd4.Fields("idsedeamm").Value = C_SedeAmmDebito

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


        Cn_rcd1Update(rrcd4)
        rrcd4.Close()
        ' Refreshes the schedules for this transaction and sede once both rows have been written.
        ' Under Resume Next this call is reached even if an earlier step failed.
        AggiornaScadenziari(CDbl(Numerotransazione_S.Text), Sede_Passaggio, False)
' Normal completion also falls through here. A message appears only when an error was recorded.
errori:
        If Err.Description <> "" Then MsgBox(Err.Description)
        ' Any pending edit is cancelled before closing, so a half-filled row is not saved by the
        ' close.
        If rrcd4.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
    End Sub

#End Region

#Region "FormClosed"

    ''' <summary>
    ''' Clears the shared transaction, sede and transfer values so the next use of the form does not
    ''' pick up this entry, then calls Back_Form. Errors are ignored.
    ''' </summary>
    Private Sub I_GiroContoCorr_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        N_transizione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0
        Back_Form()

    End Sub

#End Region

#Region "Iddate_Enter"

    Private Sub Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddate.Enter
        With Iddate
            ' Selects the whole date so that typing replaces it.
            .Select(0, Len(.Text))
        End With
    End Sub

#End Region

#Region "Iddate_KeyPress"

    Private Sub Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddate.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only Enter or Tab triggers validation. Other keys pass through untouched.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Iddate.Text) Then
                Val_Data = Iddate.Text
                ' Chiamo la funzione per verificare la data.
                Formatta_data(Val_Data, valida)
                ' An invalid but non-blank date is reselected so the user can retype it, and focus
                ' stays here.
                If Not valida And Not IsNt(Val_Data) Then
                    With Iddate
                        .Select(0, Len(.Text))
                    End With
                Else
                    If valida Then
                        ' A valid date is written back in the normalised form produced by
                        ' Formatta_data.
                        Iddate.Text = Val_Data
                    End If
                    ' The date is passed as both bounds of ControllaDate, with 10000001 and the
                    ' current sede. A rejection shows S_WrongDate and keeps focus on the date,
                    ' while acceptance moves on to DcProgetto.
                    If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), 10000001, Sede_Passaggio) = False Then
                        MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                        Iddate.Focus()
                    Else
                        DcProgetto.Focus()
                    End If
                End If
            End If
        End If
        ' The typed character is written back unchanged. It is marked handled only if KeyAscii is
        ' 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

#End Region

End Class
