' Rewrites the intra-EU VAT lines of transaction N_transizione at site Sede_Passaggio from the
' temporary table named by NomeTemp. Existing lines are deleted first. The temp rows are then
' stamped with invoice number C_fattura and, for tipoiva V or VR, a description. Each temp row is
' copied field by field into partitadoppiaIntra through the shared recordsets rrcd0 and rrcd4.
' MemorizzaData runs only after the loop ends; an error shows a message, drops a pending new row
' and closes the recordsets.
Partial Class I_Iva_ModificaModifica
    Inherits System.Windows.Forms.Form

    Private Sub Aggiorna_IvaIntra()

        ' Old lines are removed first, so saving again replaces the transaction's intra lines
        ' instead of duplicating them.
        TblOutput = " delete  From partitadoppiaINTRA"
        TblOutput = TblOutput & " where NumeroTransazione = " & N_transizione
        TblOutput = TblOutput & " and idsede = " & Sede_Passaggio
        EseguiSqlComm(TblOutput)

        On Error GoTo ERR_InsRecord_Click

        ' Every temp row receives the invoice number, so every copied line carries it.
        cn.Execute("Update " & NomeTemp & "  set numerofattura = " & C_fattura)

        If tipoiva = "V" Then
            ' The description is set only on lines whose traiva is 1 or above 97; other lines keep
            ' their own.
            cn.Execute("Update " & NomeTemp & "  set Description = 'Fattura N. " & C_fattura & "' where traiva = 1 or traiva > 97")
            cn.Execute("Update " & NomeTemp & "  set NumerofatturaAcquisto =" & C_fattura)
        End If


        If tipoiva = "VR" Then
            cn.Execute("Update " & NomeTemp & "  set Description = 'Accr.N. " & C_fattura & "' where traiva = 1 or traiva > 97")
            cn.Execute("Update " & NomeTemp & "  set NumerofatturaAcquisto = " & C_fattura)
        End If


        ' No rows are read from this query; it only serves as the target for AddNew.
        rrcd4.Open("select * from partitadoppiaIntra  where numerotransazione =0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd0.Open("select * from " & NomeTemp, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Do While rrcd0.EOF = False
            rrcd4.AddNew()
            ' partitadoppiaIntra has no NrPr, IDPagamento or Badge column: those copies fail and
            ' are skipped. A failed save of the row is reported.
            On Error Resume Next
            rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value

            ' Group and project come from the account's linked values, not from the temp row.
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("DataReport").Value = rrcd0.Fields("DataReport").Value
            rrcd4.Fields("DataTransazione").Value = rrcd0.Fields("DataTransazione").Value
            rrcd4.Fields("Description").Value = rrcd0.Fields("Description").Value

            rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            rrcd4.Fields("idsede").Value = rrcd0.Fields("idsede").Value
            rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd4.Fields("numerotransazione").Value = rrcd0.Fields("numerotransazione").Value

            rrcd4.Fields("NumeroTransazioneTemp").Value = rrcd0.Fields("NumeroTransazioneTemp").Value

            rrcd4.Fields("ref_nr").Value = rrcd0.Fields("ref_nr").Value
            If Not IsDBNull(NrPr.Text) Then
                rrcd4.Fields("NrPr").Value = NrPr.Text
            End If
            rrcd4.Fields("SezIva").Value = rrcd0.Fields("SezIva").Value

            rrcd4.Fields("Aliquota").Value = rrcd0.Fields("Aliquota").Value
            rrcd4.Fields("DataFattura").Value = rrcd0.Fields("DataFattura").Value
            rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFattura").Value
            rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("NumerofatturaAcquisto").Value


            rrcd4.Fields("QuotaDeduzione").Value = rrcd0.Fields("QuotaDeduzione").Value

            rrcd4.Fields("TassoCambio").Value = rrcd0.Fields("TassoCambio").Value

            rrcd4.Fields("tipoiva").Value = rrcd0.Fields("tipoiva").Value
            rrcd4.Fields("TraIva").Value = rrcd0.Fields("TraIva").Value

            rrcd4.Fields("idsedecompetenza").Value = rrcd0.Fields("idsedecompetenza").Value
            rrcd4.Fields("idsedeamm").Value = rrcd0.Fields("idsedeamm").Value
            rrcd4.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            ' IDPagamento defaults to 0 and is copied only when IsNt reports the contact as set.
            rrcd4.Fields("IDPagamento").Value = 0
            If IsNt(rrcd4.Fields("idContatto").Value) = False Then
                rrcd4.Fields("IDPagamento").Value = rrcd0.Fields("IDPagamento").Value
            End If

            rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
            rrcd4.Fields("europrelievi").Value = rrcd0.Fields("europrelievi").Value
            rrcd4.Fields("importodepositi").Value = rrcd0.Fields("importodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("importoprelievi").Value
            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = CaricaValore("contatti", "badge", "idcontatto", C_Contatto)
            End If

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' For IdValuta 1001 the currency amounts are forced equal to the euro amounts.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If


            ' Restores the jump to the handler before Update, so a failed save stops the loop
            ' instead of being skipped.
            On Error GoTo ERR_InsRecord_Click
            rrcd4.Update()

            rrcd0.MoveNext()
        Loop
        Close_rrcd()

        ' Reached only when the loop ends without an error; an error jumps past it.
        MemorizzaData()


        Exit Sub
ERR_InsRecord_Click:
        MsgBox(Err.Description)
        ' A pending AddNew is cancelled so the half-built row is not kept when the recordsets are
        ' closed.
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
        Close_rrcd()
    End Sub

End Class
