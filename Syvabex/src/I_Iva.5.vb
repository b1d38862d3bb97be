' Posts one accounting entry from the temporary table named by NomeTemp into the partitadoppia
' journal. Aggiorna_Iva first normalises the temporary rows and stamps them with the form's header
' selections. It then draws a VAT number and a transaction number and copies every temporary row
' into the journal inside one transaction, adding report-currency amounts. Once that transaction
' commits, it runs follow-up updates keyed by the transaction number. The method shares state with
' the rest of the form through fields such as Errore, C_ProgettoRendiconto, the recordsets rrcd4
' and rrcd30 and the connection cn.
Partial Friend Class I_Iva
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' rigasped holds first the VAT number and then the transaction number, so each later use takes
    ''' whichever was assigned last.
    ''' </summary>
    Private Sub Aggiorna_Iva()
        Dim rigasped As Double
        'incrementiamo e aumentiamo i progressivi
        On Error GoTo errore


        ' The four swaps move a negative amount to the opposite column as a positive value. For
        ' example, importodepositi -50 puts 50 into importoprelievi, and the euro pair works the
        ' same way.
        TblInput = "update  " & NomeTemp & " set importoprelievi = importodepositi * -1 where importodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set importodepositi = importoprelievi * -1 where importoprelievi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set Europrelievi = Eurodepositi * -1 where Eurodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set Eurodepositi = Europrelievi * -1 where Europrelievi < 0"
        EseguiSqlComm(TblInput)
        ' Zeroing runs only after the swaps, so the negative source column becomes 0 and each row
        ' keeps non-negative amounts. A deposit of -50 ends as deposit 0 and withdrawal 50.
        TblInput = "update  " & NomeTemp & " set importodepositi =0 where importodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set importoprelievi =0 where importoprelievi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set Eurodepositi =0  where Eurodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set Europrelievi =0  where Europrelievi < 0"
        EseguiSqlComm(TblInput)
        ' A null payment id becomes 0, so the copy below never carries a null idpagamento unless a
        ' header value replaces it.
        TblInput = "update  " & NomeTemp & " set idpagamento =0  where idpagamento is null"
        EseguiSqlComm(TblInput)


        ' Each header selection that is set overwrites the matching column on every temporary row.
        ' A selection that is not set leaves the per-row values as they are.
        If IsNt(C_Pagamento) = False Then
            EseguiSqlComm("update " & NomeTemp & " set    idpagamento = " & C_Pagamento)
        End If
        If IsNt(C_SedeCompetenza) = False Then
            EseguiSqlComm("update " & NomeTemp & " set    idsedecompetenza = " & C_SedeCompetenza)
        End If
        If IsNt(C_SedeAmm) = False Then
            EseguiSqlComm("update " & NomeTemp & " set    idsedeamm = " & C_SedeAmm)
        End If
        'cerco progetto sede
        If IsNt(C_ProgettoRendiconto) = False Then
            EseguiSqlComm("update " & NomeTemp & " set    idprogettorendiconto = " & C_ProgettoRendiconto)
        End If
        ' Without a VAT number (no such VAT section, or a type it does not number) nothing is
        ' posted and Errore tells Command1_Click to keep the entry.
        AggiornaProgressivoIva(Sezionale_Iva, tipoiva, rigasped)
        If IsNt(rigasped) Then
            MsgBox("Numero IVA non assegnato: controllare sezionale e tipo IVA")
            Errore = True
            GoTo prossimo
        End If
        ' From here, failures in the numbering updates are skipped, so the posting continues even
        ' if one of these statements fails.
        On Error Resume Next
        EseguiSqlComm("Update  " & NomeTemp & " set numerofattura = " & rigasped)
        ' For types V and VR, rows with traiva 1 or above 97 get a description carrying the new
        ' number. NumerofatturaAcquisto also takes the same number.
        If tipoiva = "V" Then
            EseguiSqlComm("Update  " & NomeTemp & " set Description = 'Fattura N. " & rigasped & "' where traiva = 1 or traiva > 97")
            EseguiSqlComm("Update  " & NomeTemp & " set NumerofatturaAcquisto =" & rigasped)
        End If
        If tipoiva = "VR" Then
            EseguiSqlComm("Update  " & NomeTemp & " set Description = 'Accr.N. " & rigasped & "' where traiva = 1 or traiva > 97")
            EseguiSqlComm("Update  " & NomeTemp & " set NumerofatturaAcquisto = " & rigasped)
        End If
        ' The call repeats until it yields a value, so the journal rows are never written without
        ' a transaction number.
        Do
            AggiornaProgressivoPrimaNotaserie(rigasped)
        Loop Until IsNt(rigasped) = False
        EseguiSqlComm("Update  " & NomeTemp & " set NumeroTransazione = " & rigasped)

        ' The journal rows are written in one transaction, which errore rolls back.
        cn.BeginTrans()
        ' The filter on idtransazione 0 is used here only to open an insertable keyset with
        ' pessimistic locking on the journal table.
        rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' aggiorniamo i record di partita doppia
        Nrmov.Text = rigasped
        ' Report projects numbered above 10000001 take their competence site from the project.
        ' This overrides any header site stamped earlier.
        If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
            EseguiSqlComm("update " & NomeTemp & " set    idsedecompetenza = " & C_SedeCompetenza)
        End If

        ' The rate and the ISO code are read once from the first temporary row and applied to all
        ' rows. If the table is empty, they stay at 1 and an empty string and no rows are added.
        Dim valore_cambio As Double = 1
        Dim Valuta_Tran As String = ""
        sql = "SELECT  *"
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & NomeTemp
        rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd30.EOF = False Then
            valore_cambio = F_TassoRendiconto(StringaValuta(rrcd30.Fields("IdValuta").Value), rrcd30.Fields("dataFattura").Value, rrcd30.Fields("idprogettorendiconto").Value)
            Valuta_Tran = F_ValutaIso(F_ValutaReport(rrcd30.Fields("idprogettorendiconto").Value))
        End If
        While rrcd30.EOF = False
            On Error GoTo errore

            ' Each temporary row becomes one journal row that shares the transaction number
            ' rigasped.
            rrcd4.AddNew()
            rrcd4.Fields("numerotransazione").Value = rigasped
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("dataTransazione").Value = rrcd30.Fields("dataTransazione").Value
            rrcd4.Fields("dataFattura").Value = rrcd30.Fields("dataFattura").Value
            rrcd4.Fields("Description").Value = rrcd30.Fields("Description").Value
            rrcd4.Fields("Ref_Nr").Value = rrcd30.Fields("Ref_Nr").Value
            If IsDBNull(NrPr.Text) = False Then
                rrcd4.Fields("NrPr").Value = NrPr.Text
            End If
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("Eurodepositi").Value = 0
            rrcd4.Fields("Europrelievi").Value = 0
            rrcd4.Fields("IdValuta").Value = rrcd30.Fields("IdValuta").Value
            rrcd4.Fields("Europrelievi").Value = rrcd30.Fields("Europrelievi").Value
            rrcd4.Fields("Eurodepositi").Value = rrcd30.Fields("Eurodepositi").Value
            rrcd4.Fields("importodepositi").Value = rrcd30.Fields("importodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd30.Fields("importoprelievi").Value
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd30.Fields("Europrelievi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd30.Fields("Eurodepositi").Value
            End If
            rrcd4.Fields("idconto").Value = rrcd30.Fields("idconto").Value
            ' The group and the project are derived from the account, not copied from the
            ' temporary row.
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idContatto").Value = rrcd30.Fields("idContatto").Value
            rrcd4.Fields("DataReport").Value = Data_report.Text
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogettorendiconto").Value = rrcd30.Fields("IdProgettoRendiconto").Value
            rrcd4.Fields("IdSedeCompetenza").Value = rrcd30.Fields("IdSedeCompetenza").Value
            rrcd4.Fields("IdSedeAmm").Value = rrcd30.Fields("IdSedeAmm").Value
            rrcd4.Fields("Spunta").Value = False
            rrcd4.Fields("Correzione").Value = False
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("SezIva").Value = rrcd30.Fields("SezIva").Value
            rrcd4.Fields("tipoiva").Value = rrcd30.Fields("tipoiva").Value
            rrcd4.Fields("NumeroFattura").Value = rrcd30.Fields("NumeroFattura").Value
            rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd30.Fields("NumerofatturaAcquisto").Value
            rrcd4.Fields("DataFattura").Value = rrcd30.Fields("DataFattura").Value
            rrcd4.Fields("TraIva").Value = rrcd30.Fields("TraIva").Value
            rrcd4.Fields("Aliquota").Value = rrcd30.Fields("Aliquota").Value
            rrcd4.Fields("QuotaDeduzione").Value = rrcd30.Fields("QuotaDeduzione").Value
            ' Rows with traiva 1 are stored with a rate and a deduction share of 0.
            If rrcd4.Fields("Traiva").Value = 1 Then
                rrcd4.Fields("Aliquota").Value = 0
                rrcd4.Fields("QuotaDeduzione").Value = 0
            End If
            rrcd4.Fields("TassoCambio").Value = rrcd30.Fields("TassoCambio").Value
            rrcd4.Fields("idpagamento").Value = rrcd30.Fields("idpagamento").Value
            ' Errors in the badge and value-date assignments are ignored, so the row is still
            ' saved.
            On Error Resume Next
            ' For badge accounts the contact is cleared and the badge is kept instead.
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                rrcd4.Fields("Badge").Value = rrcd30.Fields("Badge").Value
                rrcd4.Fields("idContatto").Value = 0
            End If
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            'trattiamo le valute extra euro
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("Eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("Europrelievi").Value

            End If
            ' Report amounts are the local amounts times the rate. With a deposit of 100 and a
            ' rate of 0.9, Darerendiconto is 90 and TassoCambio becomes 1/0.9, about 1.111.
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * valore_cambio
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * valore_cambio
            rrcd4.Fields("IsoValuta").Value = Valuta_Tran
            rrcd4.Fields("TassoCambio").Value = (1 / valore_cambio)
            ' Error handling is restored so that a failed save jumps to errore while the
            ' transaction is still open.
            On Error GoTo errore
            Cn_rcd1Update(rrcd4)
            rrcd30.MoveNext()
        End While
        rrcd30.Close()
        rrcd4.Close()
        ' The commit follows the closing of both recordsets, so only complete sets of rows are
        ' made permanent.
        cn.CommitTrans()
        ' The rows are posted, so errors in the follow-up updates are skipped.
        On Error Resume Next
        ' These calls rely on the committed rows, so they must run after CommitTrans and with the
        ' same transaction number.
        P_AggiornaLoco(rigasped, Id_SedeGlobale)
        P_AggiornaNrPr(rigasped, Sede_Passaggio)
        AggiornaScadenziari(rigasped, Id_SedeGlobale, False)
        CheckDifferenceReportNTransazione(rigasped, Id_SedeGlobale)
        Cursor = Cursors.Default
        Nrmov.Text = rigasped
        DescrizioneRiga.Text = ""
        DcProgetto.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        DcProgetto.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
        ' After posting, the project selector is recoloured and locked.
        DcProgetto.Enabled = False
        Close_rrcd() 'Attenzione errore su quadratura e depositi e prelievi, anche nel caso estero

' Both the success path and the error path leave through here, so the cursor is always restored.
prossimo:
        Cursor = Cursors.Default
        Exit Sub
errore:
        ' After the message the pending row is dropped, the journal rows are rolled back and the
        ' recordsets closed; Errore tells Command1_Click to keep the entry. Then prossimo
        ' restores the cursor and leaves the sub.
        MsgBox(Err.Description)
        Errore = True
        ' Resume clears the pending error before cleanup, so the cleanup statements run under
        ' their own Resume Next handler.
        Resume annulla
annulla:
        On Error Resume Next
        ' With Resume Next active, CancelUpdate and RollbackTrans can fail without stopping the
        ' cleanup, for example when no row is pending or no transaction is open.
        rrcd4.CancelUpdate()
        cn.RollbackTrans()
        Close_rrcd()
        GoTo prossimo
    End Sub

End Class
