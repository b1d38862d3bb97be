' Rebuilds the double-entry rows of one transaction at one site from a temporary table, then
' stamps them with the header values on the form. Aggiorna_Iva deletes the PartitaDoppia rows that
' match N_transizione and Sede_Passaggio. It copies each row of the NomeTemp table into a new row,
' converts amounts with a rate taken from the first temp row, and then runs the follow-up
' procedures. Aggiorna, called last, reopens the same rows, overwrites dates, currency, invoice
' data, sites, payment and report project from form controls and C_ fields, then resets
' idpagamento in the temp table. Both methods rely on the connection cn, form-level recordsets and
' these shared values, which must be set before Aggiorna_Iva is called.
Imports ADODB
Partial Friend Class I_Iva_ModificaModifica
    Inherits System.Windows.Forms.Form

    Private Sub Aggiorna_Iva()
        ' Until both recordsets are open, any failure jumps to erroreApertura, which reports it,
        ' closes whatever was opened and leaves without copying; the delete may already have run
        ' by then.
        On Error GoTo erroreApertura

        ' Existing rows for the transaction and site are removed first, so the rows written below
        ' replace them rather than add to them.
        TblOutput = " delete  From partitadoppia"

        TblOutput = TblOutput & " where NumeroTransazione = " & N_transizione
        TblOutput = TblOutput & " And idsede = " & Sede_Passaggio
        EseguiSqlComm(TblOutput)

        TblOutput = " select *  From partitadoppia"
        TblOutput = TblOutput & " where NumeroTransazione = " & N_transizione
        TblOutput = TblOutput & " And idsede = " & Sede_Passaggio

        ' After the delete this filter normally returns no rows; it is opened keyset and
        ' pessimistic to give an updatable recordset for AddNew. Both recordsets sort by
        ' idcontatto descending, so the temp row with the highest idcontatto is written first and
        ' gets the first-row handling below.
        TblOutput = TblOutput & " order by idcontatto desc"

        rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd0.Open("select * from " & NomeTemp & " order by idcontatto desc", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' From here an error shows its message and execution resumes at the next statement, so one
        ' bad field or row does not stop the copy.
        On Error GoTo errore

        ' The report rate and report currency come from the first temp row only and are then
        ' applied to every row written.
        If Not rrcd0.EOF Then

            Dim TsVal As String

            TsVal = StringaValuta(rrcd0.Fields("IdValuta").Value)
            C_TassoRend = F_TassoRendiconto(TsVal, rrcd0.Fields("dataFattura").Value, rrcd0.Fields("idprogettorendiconto").Value)
            C_valRend = F_ValutaIso(F_ValutaReport(rrcd0.Fields("idprogettorendiconto").Value))


        End If

        ' An empty temp table writes nothing, but the follow-up procedures at fine still run,
        ' leaving the transaction with no rows.
        If rrcd0.EOF Then GoTo fine
        ' If a row survived the delete, it is overwritten in place instead of a new one being
        ' added.
        If rrcd1.EOF Then
            rrcd1.AddNew()

        End If
        rrcd1.Fields("numerotransazione").Value = N_transizione

        rrcd1.Fields("NumeroFattura").Value = C_fattura
        rrcd1.Fields("idsede").Value = Sede_Passaggio


        ' Aliquota stays 0 for the first row, while later rows copy it; QuotaDeduzione is reset
        ' here and then overwritten from the temp row below.
        rrcd1.Fields("Aliquota").Value = 0
        rrcd1.Fields("QuotaDeduzione").Value = 0
        rrcd1.Fields("Spunta").Value = False
        rrcd1.Fields("Correzione").Value = False
        rrcd1.Fields("Definito").Value = True

        rrcd1.Fields("DataFattura").Value = rrcd0.Fields("DataFattura").Value
        rrcd1.Fields("DataReport").Value = rrcd0.Fields("DataReport").Value
        rrcd1.Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
        rrcd1.Fields("Description").Value = rrcd0.Fields("Description").Value
        rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
        rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
        rrcd1.Fields("IdGruppo").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)
        rrcd1.Fields("idprogetto").Value = Progetto_Collegato(rrcd1.Fields("idconto").Value)
        rrcd1.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
        rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
        rrcd1.Fields("importodepositi").Value = rrcd0.Fields("importodepositi").Value
        rrcd1.Fields("importoprelievi").Value = rrcd0.Fields("importoprelievi").Value
        rrcd1.Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
        rrcd1.Fields("europrelievi").Value = rrcd0.Fields("europrelievi").Value
        rrcd1.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("NumerofatturaAcquisto").Value
        rrcd1.Fields("NumeroTransazioneTemp").Value = rrcd0.Fields("NumeroTransazioneTemp").Value
        rrcd1.Fields("Ref_Nr").Value = rrcd0.Fields("Ref_Nr").Value


        If Not IsDBNull(NrPr.Text) Then
            rrcd1.Fields("NrPr").Value = NrPr.Text
        End If
        rrcd1.Fields("TassoCambio").Value = rrcd0.Fields("TassoCambio").Value
        rrcd1.Fields("SezIva").Value = rrcd0.Fields("SezIva").Value
        rrcd1.Fields("tipoiva").Value = rrcd0.Fields("tipoiva").Value
        rrcd1.Fields("TraIva").Value = rrcd0.Fields("TraIva").Value
        rrcd1.Fields("QuotaDeduzione").Value = rrcd0.Fields("QuotaDeduzione").Value
        rrcd1.Fields("idsedecompetenza").Value = rrcd0.Fields("idsedecompetenza").Value
        rrcd1.Fields("idsedeamm").Value = rrcd0.Fields("idsedeamm").Value


        rrcd1.Fields("IDPagamento").Value = 0
        rrcd1.Fields("IDPagamento").Value = rrcd0.Fields("IDPagamento").Value
        ' For the first row the badge comes from F_Badge(C_Contatto); later rows copy Badge from
        ' the temp table instead.
        If F_UsaBadge(rrcd1.Fields("idconto").Value) = True Then
            rrcd1.Fields("Badge").Value = F_Badge(C_Contatto)

        End If
        ' Errors in the remaining assignments are ignored, so a field that cannot be set is simply
        ' left as it was.
        On Error Resume Next

        rrcd1.Fields("DValuta").Value = 0 : rrcd1.Fields("AValuta").Value = 0
        ' With IdValuta 1001 the currency amounts are replaced by the euro amounts, e.g.
        ' eurodepositi 50 makes importodepositi 50 whatever the temp row held.
        If rrcd1.Fields("IdValuta").Value = 1001 Then
            rrcd1.Fields("importodepositi").Value = rrcd1.Fields("eurodepositi").Value
            rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("europrelievi").Value
        End If

        ' Administrative site, payment and flags are forced to the form-level values, overriding
        ' what was copied above; idpagamento becomes C_Pagamento only when IsNt(C_Pagamento) is
        ' false, otherwise it stays 0.
        rrcd1.Fields("idsedeamm").Value = C_SedeAmm
        rrcd1.Fields("idpagamento").Value = 0
        rrcd1.Fields("Spunta").Value = False
        rrcd1.Fields("Correzione").Value = False
        rrcd1.Fields("Definito").Value = True


        If Not IsNt(C_Pagamento) Then rrcd1.Fields("idpagamento").Value = C_Pagamento


        ' Report amounts are the currency amounts times C_TassoRend and TassoReport is its
        ' reciprocal: importodepositi 200 with C_TassoRend 0.8 gives Darerendiconto 160 and
        ' TassoReport 1.25.
        rrcd1.Fields("Darerendiconto").Value = rrcd1.Fields("importodepositi").Value * C_TassoRend
        rrcd1.Fields("AvereRendiconto").Value = rrcd1.Fields("importoprelievi").Value * C_TassoRend
        rrcd1.Fields("IsoValuta").Value = C_valRend
        rrcd1.Fields("TassoReport").Value = 1 / C_TassoRend
        ' Only the Update runs under the reporting handler, so a failed save shows a message and
        ' the copy moves on to the next temp row.
        On Error GoTo errore
        rrcd1.Update()
        On Error Resume Next
        rrcd0.MoveNext()
        ' Each remaining temp row becomes a new row with the same transaction, invoice and site,
        ' repeating the first-row mapping except for Aliquota and Badge.
        Do While rrcd0.EOF = False
            rrcd1.AddNew()
            rrcd1.Fields("numerotransazione").Value = N_transizione
            rrcd1.Fields("NumeroFattura").Value = C_fattura
            rrcd1.Fields("idsede").Value = Sede_Passaggio

            rrcd1.Fields("Spunta").Value = False
            rrcd1.Fields("Correzione").Value = False
            rrcd1.Fields("Definito").Value = True
            rrcd1.Fields("DataFattura").Value = rrcd0.Fields("DataFattura").Value
            rrcd1.Fields("DataReport").Value = rrcd0.Fields("DataReport").Value
            rrcd1.Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
            rrcd1.Fields("Description").Value = rrcd0.Fields("Description").Value
            rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("IdGruppo").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)
            rrcd1.Fields("idprogetto").Value = Progetto_Collegato(rrcd1.Fields("idconto").Value)
            rrcd1.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

            rrcd1.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("NumerofatturaAcquisto").Value
            rrcd1.Fields("NumeroTransazioneTemp").Value = rrcd0.Fields("NumeroTransazioneTemp").Value
            rrcd1.Fields("Ref_Nr").Value = rrcd0.Fields("Ref_Nr").Value


            If Not IsDBNull(NrPr.Text) Then
                rrcd1.Fields("NrPr").Value = NrPr.Text
            End If
            rrcd1.Fields("TassoCambio").Value = rrcd0.Fields("TassoCambio").Value
            rrcd1.Fields("SezIva").Value = rrcd0.Fields("SezIva").Value
            rrcd1.Fields("tipoiva").Value = rrcd0.Fields("tipoiva").Value
            rrcd1.Fields("TraIva").Value = rrcd0.Fields("TraIva").Value
            rrcd1.Fields("Aliquota").Value = rrcd0.Fields("Aliquota").Value

            rrcd1.Fields("QuotaDeduzione").Value = rrcd0.Fields("QuotaDeduzione").Value
            rrcd1.Fields("idsedecompetenza").Value = rrcd0.Fields("idsedecompetenza").Value
            rrcd1.Fields("idsedeamm").Value = rrcd0.Fields("idsedeamm").Value
            If F_UsaBadge(rrcd1.Fields("idconto").Value) = True Then
                rrcd1.Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If
            On Error Resume Next

            rrcd1.Fields("DValuta").Value = 0 : rrcd1.Fields("AValuta").Value = 0
            ' Euro amounts are copied before the currency amounts so the 1001 substitution below
            ' reads this row's values.
            rrcd1.Fields("Eurodepositi").Value = rrcd0.Fields("Eurodepositi").Value
            rrcd1.Fields("europrelievi").Value = rrcd0.Fields("europrelievi").Value
            rrcd1.Fields("importodepositi").Value = rrcd0.Fields("importodepositi").Value
            rrcd1.Fields("importoprelievi").Value = rrcd0.Fields("importoprelievi").Value

            If rrcd1.Fields("IdValuta").Value = 1001 Then
                rrcd1.Fields("importodepositi").Value = rrcd1.Fields("eurodepositi").Value
                rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("europrelievi").Value
            End If

            On Error Resume Next
            rrcd1.Fields("DValuta").Value = rrcd1.Fields("importodepositi").Value * 0
            rrcd1.Fields("AValuta").Value = rrcd1.Fields("importoprelievi").Value * 0

            rrcd1.Fields("idsedeamm").Value = C_SedeAmm
            rrcd1.Fields("idpagamento").Value = 0
            If Not IsNt(C_Pagamento) Then rrcd1.Fields("idpagamento").Value = C_Pagamento
            rrcd1.Fields("Darerendiconto").Value = rrcd1.Fields("importodepositi").Value * C_TassoRend
            rrcd1.Fields("AvereRendiconto").Value = rrcd1.Fields("importoprelievi").Value * C_TassoRend
            rrcd1.Fields("IsoValuta").Value = C_valRend
            rrcd1.Fields("TassoReport").Value = 1 / C_TassoRend
            On Error GoTo errore
            rrcd1.Update()
            On Error Resume Next
            rrcd0.MoveNext()
        Loop
' Follow-up procedures run only after both recordsets are closed, and Aggiorna runs last so the
' form values it writes are not overwritten by the copy.
fine:
        rrcd1.Close()
        rrcd0.Close()
        P_AggiornaLoco(N_transizione, Sede_Passaggio)
        P_AggiornaNrPr(N_transizione, Sede_Passaggio)
        AggiornaScadenziari(N_transizione, Sede_Passaggio, True)
        CheckDifferenceReportNTransazione(N_transizione, Sede_Passaggio)
        Aggiorna()
        Exit Sub


errore:
        MsgBox(Err.Description)
        ' Resume Next continues with the statement after the failing one.
        Resume Next

' Reached only for errors before both recordsets are open; either one may still be closed, hence
' the state checks.
erroreApertura:
        MsgBox(Err.Description)
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then rrcd1.Close()
        If rrcd0.State <> ObjectStateEnum.adStateClosed Then rrcd0.Close()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Overwrites header fields on every stored row of the transaction with the current form
    ''' entries, then aligns the temp table's payment id with C_Pagamento.
    ''' </summary>
    Private Sub Aggiorna()

        tblinput1 = "SELECT * FROM PartitaDoppia WHERE PartitaDoppia.NumeroTransazione = "
        tblinput1 = tblinput1 & N_transizione
        tblinput1 = tblinput1 & " And idsede = "
        tblinput1 = tblinput1 & Sede_Passaggio
        rrcd4.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Try

        ' Rows from another transaction are skipped without being changed.
        Do While rrcd4.EOF = False
            If rrcd4.Fields("numerotransazione").Value <> N_transizione Then
                GoTo salta
            End If

            rrcd4.Fields("dataTransazione").Value = Data.Text
            rrcd4.Fields("DataReport").Value = Data_report.Text
            rrcd4.Fields("IdValuta").Value = C_Valuta
            ' Invoice date and purchase invoice number are written only when IsNt returns false
            ' for the text box, otherwise the stored value is kept.
            If Not IsNt(DataFattura.Text) Then
                rrcd4.Fields("DataFattura").Value = DataFattura.Text
            Else
            End If
            If Not IsNt(NumeroFattura.Text) Then
                rrcd4.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
            Else
            End If

            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            ' Unlike Aggiorna_Iva, idpagamento is set to C_Pagamento here without the IsNt check.
            rrcd4.Fields("idpagamento").Value = C_Pagamento
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto

            ' Each changed row is saved through Cn_rcd1Update before moving on.
            Cn_rcd1Update(rrcd4)
salta:

            rrcd4.MoveNext()
        Loop

        Finally
            ' The recordset is closed even if a field assignment throws.
            rrcd4.Close()
        End Try
        ' All temp rows get idpagamento 0 first; rows with idcontatto above 0 then receive
        ' C_Pagamento when IsNt(C_Pagamento) is false, while rows with idcontatto 0 or less keep
        ' 0.
        EseguiSqlComm("update " & NomeTemp & " set    idpagamento =  0")
        If Not IsNt(C_Pagamento) Then EseguiSqlComm("update " & NomeTemp & " set    idpagamento = " & C_Pagamento & " where idcontatto > 0")

    End Sub

End Class
