' Writes one double-entry transaction to the partitadoppia table. It gets a number in nrr, shows
' it on the form, then adds two rows with that number: the account in PD_ContoCp with the amount
' on the prelievi side, and the account in PD_ContoAppoggio with the same amount on the depositi
' side. Both rows take the form's date, description and definito flag, and the module-level
' currency, office and project values. Negative amounts move to the opposite column. Once the rows
' are saved, P_AggiornaLoco and AggiornaScadenziari run with nrr, and Close_rrcd ends the routine.
Partial Module I_PD_Contab

    Public Sub GCAggLgg_Credito()

        On Error GoTo errore_Agg_Credito
        ' nrr is passed to AggiornaProgressivoPrimaNota before any use, and the value it then
        ' holds is stamped on both rows and passed to the follow-up calls.
        Dim nrr As Double

        'Devo aggiornare e riccorpare le partite doppie della transazione
        AggiornaProgressivoPrimaNota(nrr)
        MsgBox(S_InfoRcdNr() & nrr)

        I_PD.GCNumerotransazione_C.Text = nrr

        TblOutput = "select * from partitadoppia where idtransazione =0"
        ' The recordset is opened only to insert into: both rows go through AddNew on it, and it
        ' stays open until after the second Update.
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd4.AddNew()

        rrcd4.Fields("DataTransazione").Value = I_PD.IGCddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD.IGCddate.Text
        rrcd4.Fields("DataReport").Value = I_PD.IGCddate.Text

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        ' definito starts at 0 and becomes True only when GCCheck3 is checked; the second row
        ' repeats this so both rows carry the same flag.
        rrcd4.Fields("definito").Value = 0

        If I_PD.GCCheck3.CheckState = System.Windows.Forms.CheckState.Checked Then
            rrcd4.Fields("definito").Value = True
        End If


        rrcd4.Fields("Description").Value = I_PD.GCDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""


        rrcd4.Fields("idconto").Value = PD_ContoCp
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idContatto").Value = 0
        ' A badge account stores the badge and resets the contact to 0, so a badge takes
        ' precedence over a contact.
        If F_UsaContatto(PD_ContoCp) = True Then rrcd4.Fields("idContatto").Value = PD_ContattoC
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("Badge").Value = PD_BadgeC
            rrcd4.Fields("idContatto").Value = 0
        End If
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0

        ' Currency 1001 puts the euro text box in both columns; any other currency stores the
        ' currency amount and its euro value separately.
        If PD_Val <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = I_PD.GCV_Valuta.Text
            rrcd4.Fields("europrelievi").Value = I_PD.GCV_Euro.Text
        Else
            rrcd4.Fields("importoprelievi").Value = I_PD.GCV_Euro.Text
            rrcd4.Fields("europrelievi").Value = I_PD.GCV_Euro.Text
        End If
        'sogg2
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

        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = nrr
        rrcd4.Fields("idProgettoRendiconto").Value = PD_ProgRDiv
        ' A project id above 10000001 takes its office from F_SedeProgetto: 10000002 goes there,
        ' while 10000001 uses PD_SedeComDiv.
        If rrcd4.Fields("idProgettoRendiconto").Value > 10000001 Then
            rrcd4.Fields("idsedecompetenza").Value = F_SedeProgetto(rrcd4.Fields("idProgettoRendiconto").Value)
        Else
            rrcd4.Fields("idsedecompetenza").Value = PD_SedeComDiv
        End If
        'FASE prova
        If IsNt(PD_SedeAmmDiv) Then
            ' This changes the shared PD_SedeAmmDiv itself, so the second row, which has no such
            ' check, reuses the fallback.
            PD_SedeAmmDiv = PD_SedeComDiv
        End If
        rrcd4.Fields("idsedeamm").Value = PD_SedeAmmDiv
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency 1001 the amount columns are overwritten with the euro columns after the
        ' sign swap, keeping both pairs equal.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' sogg
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()


        ' Second row: same amount on the depositi side so the pair balances; it never takes a
        ' contact and sets idpagamento to 0.
        rrcd4.AddNew()

        rrcd4.Fields("DataTransazione").Value = I_PD.IGCddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD.IGCddate.Text
        rrcd4.Fields("DataReport").Value = I_PD.IGCddate.Text

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("definito").Value = 0

        If I_PD.GCCheck3.CheckState = System.Windows.Forms.CheckState.Checked Then
            rrcd4.Fields("definito").Value = True
        End If


        rrcd4.Fields("Description").Value = I_PD.GCDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""


        'P delta
        rrcd4.Fields("idconto").Value = PD_ContoAppoggio
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idContatto").Value = 0
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("Badge").Value = PD_BadgeC
            rrcd4.Fields("idContatto").Value = 0
        End If
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("idpagamento").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0

        If PD_Val <> 1001 Then
            rrcd4.Fields("importodepositi").Value = I_PD.GCV_Valuta.Text
            rrcd4.Fields("eurodepositi").Value = I_PD.GCV_Euro.Text
        Else
            rrcd4.Fields("importodepositi").Value = I_PD.GCV_Euro.Text
            rrcd4.Fields("eurodepositi").Value = I_PD.GCV_Euro.Text
        End If
        'sogg2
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

        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = nrr
        rrcd4.Fields("idProgettoRendiconto").Value = PD_ProgRDiv
        If rrcd4.Fields("idProgettoRendiconto").Value > 10000001 Then
            rrcd4.Fields("idsedecompetenza").Value = F_SedeProgetto(rrcd4.Fields("idProgettoRendiconto").Value)
        Else
            rrcd4.Fields("idsedecompetenza").Value = PD_SedeComDiv
        End If
        'FASE prova
        rrcd4.Fields("idsedeamm").Value = PD_SedeAmmDiv

        ' From here on, errors in the second entry's fields, its Update and the Close go to errdoppio.
        ' The flow reaches NoDoppio only when they succeed.
        On Error GoTo errdoppio
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()
        rrcd4.Close()
        On Error GoTo errdoppio
' Reached after the second row is saved, or via Resume from errore_Agg_Credito; either way the
' follow-up calls and Close_rrcd run with nrr.
NoDoppio:

        P_AggiornaLoco(nrr, Id_SedeGlobale)
        AggiornaScadenziari(nrr, Id_SedeGlobale, False)

        Close_rrcd()
        Exit Sub

errore_Agg_Credito:

        ' Errors before the switch to errdoppio land here, including one in the first row's
        ' Update.
        MsgBox(Err.Description)
        Resume NoDoppio
errdoppio:

        ' This handler has no Resume: after cleanup the Sub ends without calling P_AggiornaLoco or
        ' AggiornaScadenziari.
        MsgBox(Err.Description)
        ' A row left pending would keep rrcd4 open, and the next posting from opening it.
        If rrcd4.State <> ADODB.ObjectStateEnum.adStateClosed AndAlso rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
        Close_rrcd()

    End Sub

End Module
