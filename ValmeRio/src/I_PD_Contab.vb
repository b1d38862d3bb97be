' Records one double-entry transaction. A new transaction number is obtained first. Two rows are
' then added to the partitadoppia table: the first puts the entered amount on the deposit side of
' the counter account PD_ContoCp, and the second puts it on the withdrawal side of the account
' PD_Conto. Both rows share the number, the dates and the rate, so they balance. The code relies
' on form controls and on module-wide values (PD_*, cn, rrcd4, Id_SedeGlobale) being set
' beforehand. After both rows are written, P_AggiornaLoco, P_AggiornaNrPr and AggiornaScadenziari
' run with the same number and site.
Partial Module I_PD_Contab
    Dim RANrPn As Double
    Dim RALNrPn As Double, C_ContoPr As Double
    Public Sub ICPAggiorna()
        On Error Resume Next

        Dim d As Double
        Dim Tasso As Decimal
        ' From here on, any error jumps to Errori, which shows the message and resumes at the next
        ' statement. A failing field or call therefore does not stop the remaining steps.
        On Error GoTo Errori
        ' The value left in d after this call is used as numerotransazione on both rows and passed
        ' to the follow-up updates, so this call must come first.
        AggiornaProgressivoPrimaNota(d)

        MsgBox(d)
        I_PD.SINr_record.Text = d

        ' The table is opened through a filter on idtransazione = 0 so that AddNew can insert
        ' rows. A keyset cursor with pessimistic locking allows the inserts.
        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()


        rrcd4.Fields("dataTransazione").Value = I_PD.SIData.Text
        rrcd4.Fields("Description").Value = PD_Descrizione
        rrcd4.Fields("Ref_Nr").Value = I_PD.ICPRef_Nr.Text

        If Not IsNt(I_PD.ICPNrPr.Text) Then rrcd4.Fields("NrPr").Value = I_PD.ICPNrPr.Text
        rrcd4.Fields("IdValuta").Value = PD_Val

        rrcd4.Fields("dataFattura").Value = I_PD.ICPDataFattura.Text

        rrcd4.Fields("idconto").Value = PD_ContoCp

        ' Project and group are derived from the account, so idconto must be assigned before these
        ' two lines.
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("IdProgettoAdmin").Value = 0

        rrcd4.Fields("idContatto").Value = 0

        ' If the account uses both a badge and a contact, the contact check runs second, so
        ' idContatto ends up as PD_ContattoCp.
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = P_BadgeOri
            rrcd4.Fields("idContatto").Value = 0
        End If
        If F_UsaContatto(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("idContatto").Value = PD_ContattoCp
        End If
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm

        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        ' When the project value is 10000001, the competence site comes from PD_SedeCom. Any other
        ' project takes its site from F_SedeProgetto.
        If PD_ProgR = 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        End If
        ' The first row holds the entered amount as a deposit and zero as a withdrawal.
        rrcd4.Fields("importodepositi").Value = I_PD.ICPAccount.Text
        rrcd4.Fields("importoprelievi").Value = 0

        rrcd4.Fields("eurodepositi").Value = I_PD.ICPAccountE.Text
        rrcd4.Fields("europrelievi").Value = 0

        ' Negative amounts are moved to the other side as positive values. For example,
        ' ICPAccountE = -50 gives eurodepositi -50, and the check two steps below then sets
        ' europrelievi 50 and eurodepositi 0.
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If

        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If


        If Not IsNt(I_PD.ICPNumeroFattura.Text) Then rrcd4.Fields("NumerofatturaAcquisto").Value = I_PD.ICPNumeroFattura.Text
        If Not IsNt(I_PD.ICPDataFattura.Text) Then rrcd4.Fields("DataFattura").Value = I_PD.ICPDataFattura.Text

        rrcd4.Fields("DataReport").Value = I_PD.SIData_report.Text
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = d
        If I_PD.ICPCheck3.CheckState <> CheckState.Checked Then
            rrcd4.Fields("Definito").Value = 0
        Else
            rrcd4.Fields("Definito").Value = True
        End If
        rrcd4.Fields("Idpagamento").Value = 0
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' When IdValuta is 1001, the currency amounts are overwritten with the euro amounts after
        ' the sign normalisation.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' Tasso depends on currency, report date and report project. It is computed once here and
        ' reused for the second row, which is given the same values. A zero rate makes the 1 /
        ' Tasso division fail, and the error handler then continues.
        Tasso = F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' Report-currency amounts are the row amounts times the rate. For example, 100 at Tasso
        ' 0.9 gives Darerendiconto 90, and TassoCambio is stored as 1 / 0.9 ≈ 1.111.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Tasso
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Tasso

        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / Tasso

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

        ' The second row mirrors the first on the other account, using N_Badge and PD_Contatto,
        ' with the amount on the opposite side.
        rrcd4.AddNew()


        rrcd4.Fields("dataTransazione").Value = I_PD.SIData.Text
        rrcd4.Fields("Description").Value = PD_Descrizione
        rrcd4.Fields("Ref_Nr").Value = I_PD.ICPRef_Nr.Text

        If Not IsNt(I_PD.ICPNrPr.Text) Then rrcd4.Fields("NrPr").Value = I_PD.ICPNrPr.Text

        rrcd4.Fields("dataFattura").Value = I_PD.ICPDataFattura.Text

        rrcd4.Fields("idconto").Value = PD_Conto

        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("IdProgettoAdmin").Value = 0
        rrcd4.Fields("idContatto").Value = 0

        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = N_Badge
            rrcd4.Fields("idContatto").Value = 0
        End If
        If F_UsaContatto(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("idContatto").Value = PD_Contatto
        End If

        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        rrcd4.Fields("IdValuta").Value = PD_Val

        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        If PD_ProgR = 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        End If

        ' Amounts are swapped relative to the first row. An entry of 100 gives deposit 100 on the
        ' first row and withdrawal 100 here. An entry of -100 gives, after normalisation,
        ' withdrawal 100 on the first row and deposit 100 here.
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = I_PD.ICPAccount.Text

        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = I_PD.ICPAccountE.Text
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If

        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If


        If Not IsNt(I_PD.ICPNumeroFattura.Text) Then rrcd4.Fields("NumerofatturaAcquisto").Value = I_PD.ICPNumeroFattura.Text
        If Not IsNt(I_PD.ICPDataFattura.Text) Then rrcd4.Fields("DataFattura").Value = I_PD.ICPDataFattura.Text
        rrcd4.Fields("DataReport").Value = I_PD.SIData_report.Text
        rrcd4.Fields("idsede").Value = Id_SedeGlobale

        rrcd4.Fields("numerotransazione").Value = d
        If I_PD.ICPCheck3.CheckState <> CheckState.Checked Then
            rrcd4.Fields("Definito").Value = 0
        Else
            rrcd4.Fields("Definito").Value = True
        End If
        rrcd4.Fields("Idpagamento").Value = 0
        rrcd4.Fields("Correzione").Value = False
        rrcd4.Fields("Spunta").Value = False
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' The rate from the first row is reused, which is correct only because currency, report
        ' date and project are identical on both rows.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Tasso
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Tasso

        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / Tasso
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()


        ' The recordset is closed before the follow-up updates, which identify the transaction by
        ' the number d and the global site.
        rrcd4.Close()
        P_AggiornaLoco(d, Id_SedeGlobale)
        P_AggiornaNrPr(d, Id_SedeGlobale)
        AggiornaScadenziari(d, Id_SedeGlobale, False)
        ' Shows the new transaction number on the form after all writes.
        I_PD.INC_NrPn.Text = d
        Exit Sub
' Resume Next returns to the statement after the one that failed. Execution then carries on
' through the rest of the routine, including the later Update calls.
Errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
