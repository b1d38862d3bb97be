' Rebuilds the VAT lines of a transaction held in the temporary table NomeTemp. Source lines are
' summed by rate, deduction share, account, VAT type and treatment into NomeTempTotali, and tax is
' worked out for each group. Each group then adds a deductible line on the VAT account read from
' ivaTabellaContiUtili, and when only part is deductible, a second line with the rest on the
' group's own account. After that, every row of NomeTemp has negative amounts moved to the
' opposite side, is rounded to cents and receives payment and office fields from form-level
' values. The recordsets rrcd0 and rrcd1 are shared with the class and are opened here, so they
' must be closed on entry.
Imports ADODB

Partial Class I_IvaIntra
    Inherits System.Windows.Forms.Form

    Private Sub CaricaIva()
        On Error GoTo errori
        ' Lines from an earlier run carry one of the three treatment codes that the new VAT lines
        ' receive further down, so deleting them first keeps a rerun from doubling the VAT and
        ' keeps old VAT out of the sums.
        cn.Execute("delete from " & NomeTemp & " where TraIva =" & Tipo_Iva())
        cn.Execute("delete from " & NomeTemp & " where TraIva =" & Tipo_IvaPD())
        cn.Execute("delete from " & NomeTemp & " where TraIva =" & Tipo_IvaND())
        ' The totals table is emptied so that only this run's groups are read back below.
        cn.Execute("delete from " & NomeTempTotali)
        ' Debit-side types total deposits minus withdrawals, and credit-side types the reverse.
        ' Any other tipoiva inserts nothing, so no VAT lines are posted.
        If tipoiva = "A" Or tipoiva = "VR" Then
            ' The INSERT column list maps to the SELECT by position, so the net sum aliased
            ' IvaEuro is stored in Imponibile.
            sql = "INSERT INTO " & NomeTempTotali
            sql = sql & vbCrLf & "("
            sql = sql & vbCrLf & " Aliquota, "
            sql = sql & vbCrLf & " QuotaDeduzione, "
            sql = sql & vbCrLf & " Imponibile,"
            sql = sql & vbCrLf & " idconto,"
            sql = sql & vbCrLf & " TipoIva,"
            sql = sql & vbCrLf & " TraIva)"
            sql = sql & vbCrLf & " SELECT "

            sql = sql & NomeTemp & " .Aliquota, "
            sql = sql & NomeTemp & " .QuotaDeduzione,"
            sql = sql & vbCrLf & " (Sum(EuroDepositi)-Sum(EuroPrelievi)) AS IvaEuro, "
            sql = sql & NomeTemp & " .IDConto, "
            sql = sql & NomeTemp & " .TipoIva,"
            sql = sql & NomeTemp & " .TraIva"

            sql = sql & vbCrLf & " FROM (" & NomeTemp & "  INNER JOIN IvaTrattamento ON " & NomeTemp & " .TraIva = IvaTrattamento.IdAutoNumber) "
            sql = sql & vbCrLf & " INNER JOIN IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & NomeTemp & " .Aliquota, "
            sql = sql & NomeTemp & " .QuotaDeduzione, "
            sql = sql & NomeTemp & " .IDConto, "
            sql = sql & NomeTemp & " .TipoIva, "
            sql = sql & NomeTemp & " .TraIva, "
            sql = sql & vbCrLf & " IvaTipoTrattamento.Tipo"
            ' Only source lines whose treatment type is 2, 6 or 7 form a group; lines of other
            ' treatment types get no VAT posting.
            sql = sql & vbCrLf & " HAVING (((IvaTipoTrattamento.Tipo)=2)) OR (((IvaTipoTrattamento.Tipo)=6)) OR (((IvaTipoTrattamento.Tipo)=7))"

            On Error GoTo errori
            EseguiSqlComm(sql)
        Else
            If tipoiva = "V" Or tipoiva = "AR" Or tipoiva = "RA" Or tipoiva = "VD" Then
                sql = "INSERT INTO " & NomeTempTotali
                sql = sql & vbCrLf & "("
                sql = sql & vbCrLf & " Aliquota, "
                sql = sql & vbCrLf & " QuotaDeduzione, "
                sql = sql & vbCrLf & " Imponibile,"
                sql = sql & vbCrLf & " idconto,"
                sql = sql & vbCrLf & " TipoIva,"
                sql = sql & vbCrLf & " TraIva)"
                sql = sql & vbCrLf & " SELECT "

                sql = sql & NomeTemp & " .Aliquota, "
                sql = sql & NomeTemp & " .QuotaDeduzione,"
                sql = sql & vbCrLf & " (Sum(EuroPrelievi)-Sum(EuroDepositi))  AS IvaEuro, "
                sql = sql & NomeTemp & " .IDConto, "
                sql = sql & NomeTemp & " .TipoIva,"
                sql = sql & NomeTemp & " .TraIva"

                sql = sql & vbCrLf & " FROM (" & NomeTemp & "  INNER JOIN IvaTrattamento ON " & NomeTemp & " .TraIva = IvaTrattamento.IdAutoNumber)"
                sql = sql & vbCrLf & "  INNER JOIN IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
                sql = sql & vbCrLf & " GROUP BY "
                sql = sql & NomeTemp & " .Aliquota, "
                sql = sql & NomeTemp & " .QuotaDeduzione, "
                sql = sql & NomeTemp & " .IDConto, "
                sql = sql & NomeTemp & " .TipoIva, "
                sql = sql & NomeTemp & " .TraIva, "
                sql = sql & vbCrLf & " IvaTipoTrattamento.Tipo"
                sql = sql & vbCrLf & " HAVING (((IvaTipoTrattamento.Tipo)=2)) OR (((IvaTipoTrattamento.Tipo)=6)) OR (((IvaTipoTrattamento.Tipo)=7))"

                EseguiSqlComm(sql)
            End If
        End If


        With rrcd1
            ' A keyset cursor with a pessimistic lock lets each totals row be edited in place and
            ' saved by Update.
            .Open("Select * from " & NomeTempTotali, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            While Not rrcd1.EOF
                ' Rows with a missing rate or taxable amount are left without IvaEuro, Sigla and
                ' description.
                If Not IsNt(rrcd1.Fields("Aliquota").Value) And Not IsNt(rrcd1.Fields("Imponibile").Value) Then
                    ' Tax is Imponibile × Aliquota / 100, worked out in Decimal and rounded to cents
                    ' with halves going up: 12.25 at 22 gives 2.695, which becomes 2.70.
                    .Fields("IvaEuro").Value = CDec(.Fields("Imponibile").Value) * CDec(.Fields("Aliquota").Value) / 100
                    .Fields("IvaEuro").Value = Math.Round(CDec(.Fields("IvaEuro").Value), 2, MidpointRounding.AwayFromZero)

                    ' For a rate of 22 this writes Sigla IVA22 and the description IVA al 22%.
                    .Fields("Sigla").Value = "IVA" & .Fields("Aliquota").Value
                    .Fields("descrizione").Value = "IVA al " & .Fields("Aliquota").Value & "%"
                    .Update()

                End If
                .MoveNext()

            End While
            .Close()
        End With

        IdContoiva = 0
        With rrcd0
            ' Row 1 supplies the VAT account for A and AR, and row 2 for V, VR and VD; any other
            ' type, such as RA, adds no filter and takes the first row returned.
            TblInput = "SELECT idconto, idconto1 FROM ivaTabellaContiUtili"
            If tipoiva = "A" Or tipoiva = "AR" Then
                TblInput = TblInput & " where id = 1"
            End If
            If tipoiva = "V" Or tipoiva = "VR" Or tipoiva = "VD" Then
                TblInput = TblInput & " where id = 2"
            End If
            .Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' If no row comes back, reading idconto at EOF raises an error and control passes to
            ' the handler.
            IdContoiva = .Fields("idconto").Value
            .Close()
        End With

        TblInput = "Select * from " & NomeTempTotali
        ' rrcd0 walks the groups while rrcd1, opened on the temporary table, receives the new
        ' lines; the groups are already stored, so rows appended here do not change what rrcd0
        ' reads.
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        TblInput = "select * from  " & NomeTemp & " "
        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        Dim qtadeduzione As Double
        While Not rrcd0.EOF
            Calcolo_Iva = 0
            Calcolo_Iva_Deducibile = 0

            Calcolo_Iva = rrcd0.Fields("IvaEuro").Value
            ' Math.Round with no mode rounds halves to even, unlike the away-from-zero rounding
            ' used when IvaEuro was stored.
            Calcolo_Iva = Math.Round(Calcolo_Iva, 2)


            qtadeduzione = 0
            If Not IsNt(rrcd0.Fields("QuotaDeduzione").Value) Then
                qtadeduzione = rrcd0.Fields("QuotaDeduzione").Value
            End If


            'Calcolo IvaDeducibile

            Calcolo_Iva_Deducibile = Calcolo_Iva * qtadeduzione / 100
            ' Example: a tax of 2.70 with a share of 40 gives 1.08 deductible; a null share counts
            ' as 0, so nothing is deductible.
            Calcolo_Iva_Deducibile = Math.Round(Calcolo_Iva_Deducibile, 2)

            ' A share of 100 or more makes the whole tax deductible outright, so the equality test
            ' below picks the full code and no remainder line is written.
            If qtadeduzione > 99 Then
                Calcolo_Iva_Deducibile = Calcolo_Iva
            End If
            Dim NomeIvaInAcquisto As String
            ' When IsNt reports the deductible amount, the deductible line is skipped and only the
            ' remainder part below can run.
            If IsNt(Calcolo_Iva_Deducibile) Then GoTo Continues
            rrcd1.AddNew()
            rrcd1.Fields("idsede").Value = Id_SedeGlobale
            rrcd1.Fields("dataTransazione").Value = Data.Text
            rrcd1.Fields("idconto").Value = IdContoiva
            ' The group is derived from the account just set, so idconto must be assigned first.
            rrcd1.Fields("IdGruppo").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)

            ' No other On Error statement follows in the procedure, so from here on, errors in
            ' field writes, updates and the SQL below are skipped and the handler is no longer
            ' reached.
            On Error Resume Next

            NomeIvaInAcquisto = "Iva " & tipoiva & "  " & rrcd0.Fields("Aliquota").Value & " %"
            If Len(DescrizioneRiga.Text) < 61 Then
                rrcd1.Fields("Description").Value = NomeIvaInAcquisto
            Else
                rrcd1.Fields("Description").Value = Mid(NomeIvaInAcquisto, 1, 60)
            End If
            rrcd1.Fields("Ref_Nr").Value = ""
            rrcd1.Fields("DataReport").Value = Data_report.Text
            rrcd1.Fields("idprogetto").Value = 10000001
            rrcd1.Fields("idContatto").Value = 0
            rrcd1.Fields("IdValuta").Value = C_Valuta
            rrcd1.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            rrcd1.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd1.Fields("SezIva").Value = Sezionale_Iva
            ' The VAT type stored on the line comes from the group row, while the form's tipoiva
            ' chooses the side below.
            rrcd1.Fields("tipoiva").Value = rrcd0.Fields("tipoiva").Value

            rrcd1.Fields("NumeroFattura").Value = 0
            If Not IsNt(NumeroFattura.Text) Then rrcd1.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
            rrcd1.Fields("DataFattura").Value = DataFattura.Text


            ' A freshly added row may hold null amounts; setting them to zero lets the additions
            ' below work on numbers.
            If IsNt(rrcd1.Fields("europrelievi").Value) Then rrcd1.Fields("europrelievi").Value = 0
            If IsNt(rrcd1.Fields("eurodepositi").Value) Then rrcd1.Fields("eurodepositi").Value = 0
            If IsNt(rrcd1.Fields("importoprelievi").Value) Then rrcd1.Fields("importoprelievi").Value = 0
            If IsNt(rrcd1.Fields("importodepositi").Value) Then rrcd1.Fields("importodepositi").Value = 0


            ' For V, AR, VD and RA the tax is posted as a withdrawal, and for all other types as a
            ' deposit. The opposite side is cleared.
            If tipoiva = "V" Or tipoiva = "AR" Or tipoiva = "VD" Or tipoiva = "RA" Then
                rrcd1.Fields("europrelievi").Value = rrcd1.Fields("europrelievi").Value + Calcolo_Iva_Deducibile

                ' For currency codes above 1001 with a rate entered, the currency amount is the
                ' euro amount divided by the rate, so 12.20 at 1.22 gives 10.00; otherwise both
                ' columns hold the same figure.
                If C_Valuta > 1001 And Not IsNt(TassoCambio.Text) Then
                    rrcd1.Fields("importoprelievi").Value = Math.Round(rrcd1.Fields("europrelievi").Value / CDbl(TassoCambio.Text), 2)
                Else
                    rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("europrelievi").Value
                End If

                rrcd1.Fields("importodepositi").Value = 0
                rrcd1.Fields("eurodepositi").Value = 0
            Else
                rrcd1.Fields("eurodepositi").Value = rrcd1.Fields("eurodepositi").Value + Calcolo_Iva_Deducibile
                If C_Valuta > 1001 And Not IsNt(TassoCambio.Text) Then
                    rrcd1.Fields("importodepositi").Value = Math.Round(rrcd1.Fields("eurodepositi").Value / CDbl(TassoCambio.Text), 2)
                Else
                    rrcd1.Fields("importodepositi").Value = rrcd1.Fields("eurodepositi").Value
                End If
                rrcd1.Fields("europrelievi").Value = 0
                rrcd1.Fields("importoprelievi").Value = 0
            End If

            ' The code is chosen by comparing the rounded figures. With a share of 0, the
            ' deductible part is 0 and differs from a nonzero tax, so this line is marked partial
            ' and carries 0 while the remainder line takes the whole tax. A zero tax gives
            ' equality and the full code.
            If Calcolo_Iva_Deducibile = Calcolo_Iva Then
                rrcd1.Fields("TraIva").Value = Tipo_Iva()
            Else
                rrcd1.Fields("TraIva").Value = Tipo_IvaPD()
            End If

            rrcd1.Fields("Aliquota").Value = rrcd0.Fields("Aliquota").Value
            rrcd1.Fields("QuotaDeduzione").Value = qtadeduzione

            rrcd1.Fields("TassoCambio").Value = TassoCambio.Text


            rrcd1.Update()

Continues:
            ' Only a partly deductible group gets this second line. Its amount is the tax less the
            ' deductible part, for example 2.70 - 1.08 = 1.62, and it is posted on the group's own
            ' account rather than the VAT account.
            If Calcolo_Iva_Deducibile = Calcolo_Iva Then GoTo andre
            rrcd1.AddNew()
            rrcd1.Fields("idsede").Value = Id_SedeGlobale
            rrcd1.Fields("dataTransazione").Value = Data.Text
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("IdGruppo").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)

            NomeIvaInAcquisto = "Iva " & tipoiva & " " & rrcd0.Fields("Aliquota").Value & " %"

            If Len(DescrizioneRiga.Text) < 61 Then
                rrcd1.Fields("Description").Value = NomeIvaInAcquisto
            Else
                rrcd1.Fields("Description").Value = Mid(NomeIvaInAcquisto, 1, 60)
            End If
            rrcd1.Fields("Ref_Nr").Value = ""
            rrcd1.Fields("DataReport").Value = Data_report.Text
            rrcd1.Fields("idprogetto").Value = 10000001
            rrcd1.Fields("idContatto").Value = 0
            rrcd1.Fields("IdValuta").Value = C_Valuta
            rrcd1.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto

            rrcd1.Fields("SezIva").Value = Sezionale_Iva
            rrcd1.Fields("tipoiva").Value = rrcd0.Fields("tipoiva").Value
            rrcd1.Fields("NumeroFattura").Value = 0
            If Not IsNt(NumeroFattura.Text) Then rrcd1.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
            rrcd1.Fields("DataFattura").Value = DataFattura.Text


            If tipoiva = "V" Or tipoiva = "AR" Or tipoiva = "VD" Or tipoiva = "RA" Then
                rrcd1.Fields("europrelievi").Value = rrcd1.Fields("europrelievi").Value + Calcolo_Iva - Calcolo_Iva_Deducibile

                If C_Valuta > 1001 And Not IsNt(TassoCambio.Text) Then
                    rrcd1.Fields("importoprelievi").Value = Math.Round(rrcd1.Fields("europrelievi").Value / CDbl(TassoCambio.Text), 2)
                Else
                    rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("europrelievi").Value
                End If
                rrcd1.Fields("importodepositi").Value = 0
                rrcd1.Fields("eurodepositi").Value = 0
            Else

                rrcd1.Fields("eurodepositi").Value = rrcd1.Fields("eurodepositi").Value + Calcolo_Iva - Calcolo_Iva_Deducibile
                rrcd1.Fields("importoprelievi").Value = 0
                If C_Valuta > 1001 And Not IsNt(TassoCambio.Text) Then
                    rrcd1.Fields("importodepositi").Value = Math.Round(rrcd1.Fields("eurodepositi").Value / CDbl(TassoCambio.Text), 2)
                Else
                    rrcd1.Fields("importodepositi").Value = rrcd1.Fields("eurodepositi").Value
                End If
                rrcd1.Fields("europrelievi").Value = 0
            End If

            ' This code is among those deleted at the start, so the line is replaced on the next
            ' run.
            rrcd1.Fields("TraIva").Value = Tipo_IvaND()


            rrcd1.Fields("Aliquota").Value = rrcd0.Fields("Aliquota").Value
            rrcd1.Fields("QuotaDeduzione").Value = qtadeduzione
            rrcd1.Fields("TassoCambio").Value = TassoCambio.Text
            rrcd1.Fields("idsedecompetenza").Value = C_SedeCompetenza

            rrcd1.Update()
andre:
            rrcd0.MoveNext()
        End While
        rrcd0.Close()

        rrcd1.Close()


        ' These updates cover every row of the temporary table, not just the new VAT lines. A
        ' negative on one side is first copied with its sign flipped into the opposite column, and
        ' only afterwards are negatives zeroed: an importodepositi of -5 becomes an
        ' importoprelievi of 5, and then importodepositi is set to 0. Zeroing first would lose the
        ' amount.
        TblInput = "update  " & NomeTemp & " set importoprelievi = importodepositi * -1 where importodepositi < 0"
        EseguiSqlComm(TblInput)

        ' Any importoprelievi written by the step above is already positive, so it is not flipped
        ' back here.
        TblInput = "update  " & NomeTemp & " set importodepositi = importoprelievi * -1 where importoprelievi < 0"
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " set europrelievi = eurodepositi * -1 where eurodepositi < 0"
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " set eurodepositi = europrelievi * -1 where europrelievi < 0"
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " set importodepositi =0 where importodepositi < 0"
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " set importoprelievi =0 where importoprelievi < 0"
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " set eurodepositi =0  where eurodepositi < 0"
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " set europrelievi =0  where europrelievi < 0"
        EseguiSqlComm(TblInput)



        ' Rounding comes after the side moves, so the flipped values are rounded to cents too.
        TblInput = "update  " & NomeTemp & " set importodepositi =ROUND(ImportoDepositi, 2) "
        EseguiSqlComm(TblInput)


        TblInput = "update  " & NomeTemp & " set importoprelievi =ROUND(importoprelievi, 2) "
        EseguiSqlComm(TblInput)


        TblInput = "update  " & NomeTemp & " set eurodepositi= ROUND(eurodepositi, 2) "
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " set europrelievi = ROUND(europrelievi, 2) "
        EseguiSqlComm(TblInput)

        ' A null share becomes 0 on every row, matching how the loop treated a missing share.
        TblInput = "update  " & NomeTemp & " set QuotaDeduzione = 0 Where QuotaDeduzione IS NULL "
        EseguiSqlComm(TblInput)
        'Applicazione campi non presenti ma successivi per inserimento nella tabella delle scadenze e dei pagamenti
        If Not IsNt(C_Pagamento) Then EseguiSqlComm("update " & NomeTemp & " set    idpagamento = " & C_Pagamento)
        ' Like the payment update above, each value IsNt does not report is written to every row,
        ' VAT lines included.
        If Not IsNt(C_SedeCompetenza) Then EseguiSqlComm("update " & NomeTemp & " set    idsedecompetenza = " & C_SedeCompetenza)
        If Not IsNt(C_SedeAmm) Then EseguiSqlComm("update " & NomeTemp & " set    idsedeamm = " & C_SedeAmm)
        If Not IsNt(C_ProgettoRendiconto) Then EseguiSqlComm("update " & NomeTemp & " set    idprogettorendiconto = " & C_ProgettoRendiconto)

        ' Leaving here keeps normal completion from running into the handler.
        Exit Sub
' The message is shown and processing stops; a VAT line half added is dropped and any recordset
' left open is closed.
errori:
        MsgBox(Err.Description)
        If rrcd0.State <> ObjectStateEnum.adStateClosed Then rrcd0.Close()
        ' ADO raises an error when closing a recordset with an edit pending, so the pending AddNew
        ' is cancelled before Close.
        If rrcd1.State <> ObjectStateEnum.adStateClosed AndAlso rrcd1.EditMode = EditModeEnum.adEditAdd Then rrcd1.CancelUpdate()
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then rrcd1.Close()
    End Sub
End Class
