' Posts a compensation entry for a payee (percipiente) to the double-entry ledger and saves its
' header record, using ADODB recordsets over the shared connection. RegistraStipendi reads the
' form's text boxes and module-level state (C_Contatto, C_Conto, C_Valuta, N_transizione,
' Sede_Passaggio, Id_percipienti). Inside one transaction it rebuilds the PartitaDoppia rows for
' the transaction: one gross-amount row for the contact, then one opposite-side row per
' PercipientiDettaglio line. After the commit it updates the schedules, upserts PercipientiTesta,
' calls MemorizzaIrpef and empties the temporary tables. C_SedeCompetenza and C_Valuta must be set
' before the call, and Carica_Valuta supplies the currency id.
Imports ADODB
Partial Friend Class PercipientiCorrezione_14
    Inherits System.Windows.Forms.Form

    Public WithEvents NumeroFattura As TextBox
    Public WithEvents Emolumentolordo As TextBox

    ''' <summary>
    ''' Stops with a message before any database work if the competence site or the currency is
    ''' missing. Most field writes run under On Error Resume Next, so a failing assignment is
    ''' skipped silently. Only the ledger Open and Update calls jump to Errore_Partita, which rolls
    ''' the whole transaction back.
    ''' </summary>
    Private Sub RegistraStipendi()
        Dim Detrazioni As Double, AccontiPagamenti As Double
        Dim K_anno As Integer
        Dim ImportoLordo As Double, InpsDipendente As Double, Inf_Datore As Double, INAIL_DIP As Double, INAIL_DAT As Double, Don As Double, Irpef_Lorda As Double
        Dim Totale_Imponibile_INPSDA As Double
        If IsNt(C_SedeCompetenza) Then
            MsgBox(S_MancaSede)
            Exit Sub
        End If
        If IsNt(C_Valuta) Then
            MsgBox(S_MancaValuta)
            Exit Sub
        End If
        Dim acconti As Double = 0
        Detrazioni = 0
        Dim InpsDipendenteCausale As Double = 0
        AccontiPagamenti = 0
        Dim InailDatScaricati As Double = 0
        Totale_Percipienti()
        Dim Percentuale As Decimal = 0
        ' Detrazioni is still 0 here, so the gross amount equals the typed emolument. For example,
        ' 1500 gives ImportoLordo = 1500, and Irpef_Lorda gets the same value.
        ImportoLordo = CDbl(Emolumentolordo.Text) + Detrazioni
        InpsDipendente = 0
        Inf_Datore = 0
        INAIL_DIP = 0
        INAIL_DAT = 0
        Don = 0
        Irpef_Lorda = CDbl(Emolumentolordo.Text) + Detrazioni



        'Determino l'importo su cui calcolare InpsDatorente
        On Error Resume Next
        ' A non-numeric TotaleImponibile does not raise an error here, because Resume Next is
        ' active and the next statement simply runs.
        Totale_Imponibile_INPSDA = CDbl(TotaleImponibile.Text) + InpsDipendenteCausale
        TblInput = "Select * from contatti where idcontatto = "

        TblInput = TblInput & C_Contatto
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        rrcd0.MoveFirst()
        ' Loads the contact's name and registry type into shared variables that other routines of
        ' the form read.
        collaboratore = rrcd0.Fields("nomesocietà").Value
        TipoCollaboratore = rrcd0.Fields("idtipoanagrafica").Value
        TipoAnagrafica = TipoCollaboratore
        rrcd0.Close()
        ' Only project ids above 10000001 override the competence site with the project's own
        ' site. The header ledger row always gets 10000001 as its idprogetto.
        If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
        End If

        If IsNt(Id_percipienti) = False Then
            Stringa = S_C_sql
            ' The detail lines opened here drive the per-project ledger rows written in the loop
            ' below.
            TblInput = "Select * from PercipientiDettaglio where idPercipienti=" & Id_percipienti
        End If
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)


        ' Everything from here to CommitTrans is one unit. Errore_Partita calls RollbackTrans, so
        ' a failed Update leaves the earlier ledger rows untouched.
        cn.BeginTrans()
        TblOutput = "Delete FROM PartitaDoppia "
        TblOutput = TblOutput & " WHERE NumeroTransazione = "
        TblOutput = TblOutput & N_transizione
        TblOutput = TblOutput & " And idsede = " & Sede_Passaggio
        ' Only rows without a positive idcontatto are deleted. The contact's own row survives and
        ' is reused below, so its key is kept rather than recreated.
        TblOutput = TblOutput & " And Not idcontatto > 0"
        EseguiSqlComm(TblOutput)

        TblInput = "delete from partitadoppiacofinanziatori where NumeroTransazione = " & N_transizione & " And idsede = " & Sede_Passaggio
        EseguiSqlComm(TblInput)

        On Error GoTo Errore_Partita
        TblOutput = "Select * from PartitaDoppia"
        TblOutput = TblOutput & " WHERE NumeroTransazione = "
        TblOutput = TblOutput & N_transizione
        TblOutput = TblOutput & " And idsede = " & Sede_Passaggio

        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        On Error Resume Next
        ' If a contact row survived the delete, it is overwritten in place. Otherwise a new row is
        ' added.
        If rrcd4.EOF Then
            rrcd4.AddNew()
        End If
        rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
        rrcd4.Fields("idsedeamm").Value = C_SedeAmm
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = DataPercipienti.Text
        rrcd4.Fields("DataFattura").Value = DataFattura.Text
        rrcd4.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
        ' The invoice date is appended directly after the contact name, and the invoice number is
        ' appended after a space.
        rrcd4.Fields("Description").Value = "Compensi " & DataCombo1.Text
        If IsNt(DataFattura.Text) = False Then
            rrcd4.Fields("Description").Value = rrcd4.Fields("Description").Value & DataFattura.Text
        End If
        If IsNt(NumeroFattura.Text) = False Then
            rrcd4.Fields("Description").Value = rrcd4.Fields("Description").Value & " " & NumeroFattura.Text
        End If
        rrcd4.Fields("Ref_Nr").Value = ""
        If IsDBNull(NrPr.Text) = False Then
            rrcd4.Fields("NrPr").Value = NrPr.Text
        End If
        rrcd4.Fields("idContatto").Value = C_Contatto


        rrcd4.Fields("idconto").Value = C_Conto
        Dim Conto_cc As Double = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("IdGruppo").Value = Conto_cc
        rrcd4.Fields("DataReport").Value = Me.DataReport.Text

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        ' With "Debito" the gross amount goes on the withdrawal side of the contact row. Any other
        ' choice puts it on the deposit side.
        If Combo1.Text = "Debito" Then
            rrcd4.Fields("europrelievi").Value = ImportoLordo
        Else
            rrcd4.Fields("eurodepositi").Value = ImportoLordo  'deposito compensi
        End If
        'storno
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        rrcd4.Fields("IdValuta").Value = C_Valuta
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = N_transizione
        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        rrcd4.Fields("idprogettoadmin").Value = 0


        On Error Resume Next
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' Only for currency 1001, the value Carica_Valuta sets, are the amount columns copied from
        ' the euro columns. For any other currency they stay 0.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


        On Error GoTo Errore_Partita
        rrcd4.Update()

        On Error Resume Next
        rrcd0.MoveFirst()
        Do While rrcd0.EOF = False
            ' Rows whose amount is empty or non-numeric are skipped. The jump to the label still
            ' runs MoveNext, so the loop keeps advancing.
            If IsNumeric(rrcd0.Fields("eurodepositi").Value) = False Or IsNt(rrcd0.Fields("eurodepositi").Value) = True Then
                GoTo no
            End If
            If IsNt(rrcd0.Fields("eurodepositi").Value) Then
                GoTo no
            End If
            Percentuale = 0
            Percentuale = (rrcd0.Fields("eurodepositi").Value * 100) / Irpef_Lorda
            rrcd4.AddNew()
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            ' Each detail row keeps its own project, account, Ref_Nr and admin project, while the
            ' dates and invoice data come from the form.
            rrcd4.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
            rrcd4.Fields("dataTransazione").Value = DataPercipienti.Text
            rrcd4.Fields("DataFattura").Value = DataFattura.Text
            rrcd4.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
            ' The detail's own description is preferred, with a generic "Compensi" text as the
            ' fallback.
            If Not IsNt(rrcd0.Fields("Description").Value) Then
                rrcd4.Fields("Description").Value = rrcd0.Fields("Description").Value
            Else
                rrcd4.Fields("Description").Value = "Compensi " & DataCombo1.Text
            End If
            rrcd4.Fields("Ref_Nr").Value = rrcd0.Fields("Ref_Nr").Value
            If IsDBNull(NrPr.Text) = False Then
                rrcd4.Fields("NrPr").Value = NrPr.Text
            End If
            rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            Conto_cc = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("IdGruppo").Value = Conto_cc
            ' idContatto 0 marks these rows as the ones the next save deletes and rebuilds.
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("DataReport").Value = Me.DataReport.Text

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            ' Detail rows take the side opposite to the contact row. The transaction balances when
            ' the detail amounts add up to the gross amount.
            If Combo1.Text = "Debito" Then
                rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
            Else

                rrcd4.Fields("europrelievi").Value = rrcd0.Fields("eurodepositi").Value
            End If
            'Storno
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            rrcd4.Fields("IdValuta").Value = C_Valuta
            rrcd4.Fields("idsede").Value = Sede_Passaggio
            rrcd4.Fields("numerotransazione").Value = N_transizione
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            rrcd4.Fields("idprogettoadmin").Value = rrcd0.Fields("idprogettoadmin").Value


            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            On Error GoTo Errore_Partita
            rrcd4.Update()
            On Error Resume Next
no:
            rrcd0.Update()
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        rrcd4.Close()
        cn.CommitTrans()
        ' The schedules are refreshed only after the commit, outside the transaction, so a failure
        ' there does not undo the ledger rows.
        AggiornaScadenziari(N_transizione, Sede_Passaggio, False)


        On Error GoTo Errore_Testa
        ' From here on, an error jumps to Errore_Testa, which skips the rest of the header save
        ' but still runs the IRPEF and cleanup steps.
        TblInput = "Select * from PercipientiTesta where idPercipienti =" & Id_percipienti
        rrcd4.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        On Error Resume Next
        ' A new header starts with Acconti 0. An existing header keeps its recorded advances.
        If rrcd4.EOF Then
            rrcd4.AddNew()
            rrcd4.Fields("Acconti").Value = 0
        End If

        rrcd4.Fields("AltreTrattenute").Value = 0
        rrcd4.Fields("ConguaglioIrpef").Value = 0
        rrcd4.Fields("DataPercipienti").Value = DataPercipienti.Text
        rrcd4.Fields("idsedeamm").Value = C_SedeAmm
        rrcd4.Fields("DataFattura").Value = DataFattura.Text
        rrcd4.Fields("Numerofattura").Value = NumeroFattura.Text
        If IsDate(Me.DataReport.Text) Then
            rrcd4.Fields("DataReport").Value = Me.DataReport.Text
        End If
        ' The same debit/credit choice is stored both as the entry side and as the adjustment
        ' side.
        rrcd4.Fields("Debito_Credito").Value = Combo1.Text
        rrcd4.Fields("Debito_CreditoConguaglio").Value = Combo1.Text

        rrcd4.Fields("DetrazioneIrpef").Value = 0
        rrcd4.Fields("idContatto").Value = C_Contatto
        rrcd4.Fields("Donazione").Value = Don
        rrcd4.Fields("idprogetto").Value = C_ProgettoRendiconto


        rrcd4.Fields("idsede").Value = C_SedeCompetenza
        rrcd4.Fields("idsedelocale").Value = Sede_Passaggio

        rrcd4.Fields("IdValuta").Value = C_Valuta
        rrcd4.Fields("InailDatore").Value = INAIL_DAT
        rrcd4.Fields("InailDipendente").Value = INAIL_DIP
        rrcd4.Fields("InpsDatore").Value = Inf_Datore
        rrcd4.Fields("InpsDipendente").Value = InpsDipendente
        rrcd4.Fields("IrpefLorda").Value = 0
        rrcd4.Fields("NettoInPercipienti").Value = NettoInPercipienti.Text
        rrcd4.Fields("IrpefNetta").Value = ImpIrpef.Text
        rrcd4.Fields("AddRegionale").Value = 0
        rrcd4.Fields("AddComunale").Value = 0
        rrcd4.Fields("ArrPrecedente").Value = 0

        rrcd4.Fields("ArrAttuale").Value = 0
        ' AccontiPagamenti is set to 0 only when it is null, so a value already recorded is kept.
        If IsNt(rrcd4.Fields("AccontiPagamenti").Value) Then
            rrcd4.Fields("AccontiPagamenti").Value = 0
        End If
        rrcd4.Fields("numerotransazione").Value = N_transizione
        Cn_rcd1Update(rrcd4)
        ' The saved header's key is read back after the update. If it comes back empty, it is
        ' looked up again by transaction number and local site.
        K_anno = rrcd4.Fields("IdPercipienti").Value
        rrcd4.Close()

        ' Clears nulls left by any earlier saves across the whole table, not just this payee's
        ' record.
        sql = "update Percipientitesta Set AccontiPagamenti=0 where AccontiPagamenti Is null "
        EseguiSqlComm(sql)

        If IsNt(K_anno) Then
            TblInput = "Select * "
            TblInput = TblInput & " FROM PercipientiTesta where "
            TblInput = TblInput & " NumeroTransazione = "
            TblInput = TblInput & Val(NumeroTransazione.Text)
            TblInput = TblInput & " And idsedelocale = " & Sede_Passaggio
            rrcd24.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
            rrcd24.MoveFirst()
            K_anno = rrcd24.Fields("IdPercipienti").Value
            rrcd24.Close()
        End If
vediamo:

        Close_rrcd()
        MemorizzaIrpef()
        ' These clears run on cnn, a separate connection from cn, and happen after MemorizzaIrpef
        ' has run.
        cnn.Execute("delete from PercipientiTestaTmp")
        cnn.Execute("delete from PercipientiDettaglioTmp")
        On Error Resume Next
        Close_rrcd()
        Exit Sub
Errore_Testa:
        ' A header failure is not reported. Execution resumes at the cleanup label as if the save
        ' had completed.
        Resume vediamo
Errore_Partita:
        ' Shows the error, then cancels the pending row, closes both recordsets and rolls back
        ' every ledger change made since BeginTrans.
        MsgBox(Err.Description)
        Resume Annulla_Partita
Annulla_Partita:
        On Error Resume Next
        rrcd4.CancelUpdate()
        rrcd0.Close()
        rrcd4.Close()
        cn.RollbackTrans()
        Exit Sub
    End Sub
    Private Sub Carica_Valuta()
        ' 1001 is the currency id for which RegistraStipendi mirrors the euro columns into the
        ' amount columns.
        C_Valuta = 1001
    End Sub
End Class
