' Rebuilds the VAT lines of the transaction held in the temporary table NomeTemp, turning purchase
' codes into sale codes and recomputing tax from the current treatment rates. Carica_Intra first
' drops previously generated VAT rows, swaps deposit and withdrawal amounts on every row, and puts
' the invoice total on the traiva = 1 row. It then groups taxable amounts by rate and treatment
' into NomeTempTotali, computes tax per group, and splits it into a deductible and a
' non-deductible row that are appended to NomeTemp. A final series of SQL updates moves negative
' amounts to the other side, rounds to cents, rebalances the traiva = 1 row against all the
' others, and sets transaction number and site ids. NomeTemp must already hold the transaction
' rows, and tipoiva, the recordsets and the form fields are state shared with the rest of the
' form.
Partial Friend Class I_Iva_ModificaModifica
    Inherits System.Windows.Forms.Form
    Private Sub Carica_Intra()

        ' Any failing statement is skipped and execution continues with the next one, so a missing
        ' lookup row or a bad field value leaves the earlier value in place instead of stopping
        ' the routine.
        On Error Resume Next

        ' Zeroed first so that, if the lookup below returns no row, MoveFirst and the field reads
        ' fail silently and both ids end as 0 rather than keeping values from an earlier call.
        IdContoiva = 0
        IdGruppoIva = 0

        sql = "SELECT idconto, idconto1 FROM ivaTabellaContiUtili"
        sql = sql & vbCrLf & " where id = 2"

        ' Cursor type 1 is the ADO keyset cursor and lock type 2 is pessimistic locking; the
        ' recordset that receives new rows further down uses lock type 3 instead.
        rrcd0.Open(sql, cn, 1, 2)

        rrcd0.MoveFirst()

        IdContoiva = rrcd0.Fields("idconto").Value
        IdGruppoIva = rrcd0.Fields("idconto1").Value

        rrcd0.Close()

        ' Purchase codes become sale codes in the stored rows: A turns into V and AR into VR.
        sql = "update " & NomeTemp & "  set tipoIva = 'V' where tipoiva = 'A'"
        cn.Execute(sql)

        sql = "update " & NomeTemp & "  set tipoIva = 'VR' where tipoiva = 'AR'"
        cn.Execute(sql)

        Dim TestoFattura As Double

        ' The same change on the in-memory code: every A is replaced, so A becomes V and AR
        ' becomes VR, and the branches below test this converted value.
        tipoiva = Replace(tipoiva, "A", "V")

        ' Removes the VAT rows that a previous run generated under these three treatments and
        ' empties the totals table, so running the routine again replaces those rows instead of
        ' adding a second set.
        cn.Execute("delete from " & NomeTemp & " where TraIva =" & Tipo_Iva())
        cn.Execute("delete from " & NomeTemp & " where TraIva =" & Tipo_IvaPD())
        cn.Execute("delete from " & NomeTemp & " where TraIva =" & Tipo_IvaND())
        cn.Execute("delete from " & NomeTempTotali & "")

        ' Rows whose treatment is of a type other than 1 and below 96 are moved onto the standard
        ' treatment; rows of type 1 or 96 and above keep their own. This must run before the loop
        ' below, which copies rates from whatever treatment each row now points to.
        sql = "update " & NomeTemp & " set traiva = " & Id_TraIvaStandard()

        sql = sql & vbCrLf & " WHERE EXISTS"

        sql = sql & vbCrLf & "                   (SELECT IvaTipoTrattamento.Tipo"
        sql = sql & vbCrLf & "                    FROM   IvaTipoTrattamento "
        sql = sql & vbCrLf & "                    INNER JOIN IvaTrattamento ON IvaTipoTrattamento.Tipo = IvaTrattamento.Tipo"
        sql = sql & vbCrLf & "                    WHERE (NOT (IvaTipoTrattamento.Tipo = 1)) AND (IvaTipoTrattamento.Tipo < 96)"
        sql = sql & vbCrLf & "                     AND  (" & NomeTemp & ".TraIva = IvaTrattamento.IdAutoNumber))"

        cn.Execute(sql)


        rrcd4.Open(NomeTemp, cn, 1, 2)

        Do While Not rrcd4.EOF

            ' Looks up the row's treatment and copies its deduction, rate and deductible share; a
            ' row whose TraIva matches no treatment keeps its current values.
            rrcd3.Open("select * from Ivatrattamento where idautonumber = " & rrcd4.Fields("TraIva").Value, cn, 1, 2)

            If Not rrcd3.EOF Then
                rrcd4.Fields("Detrazione").Value = rrcd3.Fields("Detrazione").Value
                rrcd4.Fields("Aliquota").Value = rrcd3.Fields("Aliquota").Value
                ' The treatment table names the deductible share quotadetrazione, the temporary
                ' table names it QuotaDeduzione.
                rrcd4.Fields("QuotaDeduzione").Value = rrcd3.Fields("quotadetrazione").Value
            End If

            rrcd3.Close()

            rrcd4.Update()

            rrcd4.MoveNext()

        Loop

        rrcd4.Close()

        ' The invoice total text is converted to Double here and written to the traiva = 1 row
        ' after the swap below.
        TestoFattura = TotaleFattura.Text

        With rrcd1
            .Open("select * from " & NomeTemp, cn, 1, 2)
            Do While Not .EOF

                ' Swaps sides on each row: a nonzero deposit moves to withdrawals and the deposit
                ' becomes 0, otherwise the withdrawal moves to deposits. For example 100 / 0
                ' becomes 0 / 100 and 0 / 40 becomes 40 / 0. Euro and currency amounts are swapped
                ' independently of each other.
                If Not (.Fields("eurodepositi").Value = 0) Then
                    .Fields("europrelievi").Value = .Fields("eurodepositi").Value
                    .Fields("eurodepositi").Value = 0
                Else
                    .Fields("eurodepositi").Value = .Fields("europrelievi").Value
                    .Fields("europrelievi").Value = 0
                End If

                If Not (.Fields("importodepositi").Value = 0) Then
                    .Fields("importoprelievi").Value = .Fields("importodepositi").Value
                    .Fields("importodepositi").Value = 0
                Else
                    .Fields("importodepositi").Value = .Fields("importoprelievi").Value
                    .Fields("importoprelievi").Value = 0
                End If

                .Update()
                .MoveNext()
            Loop

            .Close()

            ' The traiva = 1 row receives the invoice total, in deposits when the converted
            ' tipoiva is V and in withdrawals otherwise. Near the end of the routine both of its
            ' sides are overwritten with the sums of the other rows.
            .Open("select * from " & NomeTemp & " where traiva = 1", cn, 1, 2)

            If Not .EOF Then
                If tipoiva = "V" Then
                    .Fields("eurodepositi").Value = TestoFattura
                Else
                    .Fields("europrelievi").Value = TestoFattura
                End If
                .Update()
            Else
            End If

            .Close()
        End With

        ' Builds one totals row per group of rate, deductible share, account, VAT code and
        ' treatment, keeping only treatment types 2, 6 and 7, with the net amount in Imponibile.
        ' This branch takes deposits minus withdrawals, the next takes withdrawals minus deposits;
        ' for example two rows of one group with withdrawals 100 and 20 and no deposits give
        ' Imponibile 120 there.
        If tipoiva = "A" Or tipoiva = "VR" Then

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
            ' Only this branch also groups by idsedecompetenza, so equal rates on different
            ' competence sites produce separate totals here.
            sql = sql & NomeTemp & " .idsedecompetenza, "
            sql = sql & NomeTemp & " .TipoIva, "
            sql = sql & NomeTemp & " .TraIva, "
            sql = sql & vbCrLf & " IvaTipoTrattamento.Tipo"
            sql = sql & vbCrLf & " HAVING (((IvaTipoTrattamento.Tipo)=2)) OR (((IvaTipoTrattamento.Tipo)=6)) OR (((IvaTipoTrattamento.Tipo)=7))"

            EseguiSqlComm(sql)

        Else
            ' After the conversion above, V (whether it started as A or as V) takes this branch,
            ' while VR takes the one above.
            If tipoiva = "V" Or tipoiva = "AR" Or tipoiva = "RV" Then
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

        ' These three updates overwrite deduction, rate and deductible share with the treatment's
        ' current values matched on TraIva; a total whose TraIva has no treatment gets NULL from
        ' the subquery.
        sql = "update " & NomeTempTotali & " set Detrazione = "
        sql = sql & vbCrLf & "                   (SELECT IvaTrattamento.Detrazione"
        sql = sql & vbCrLf & "                    FROM   IvaTrattamento "
        sql = sql & vbCrLf & "                    WHERE IvaTrattamento.IdAutoNumber = "
        sql = sql & vbCrLf & "                                  " & NomeTempTotali & ".TraIva )"

        cn.Execute(sql)

        sql = "update " & NomeTempTotali & " set Aliquota = "
        sql = sql & vbCrLf & "                   (SELECT IvaTrattamento.Aliquota"
        sql = sql & vbCrLf & "                    FROM   IvaTrattamento "
        sql = sql & vbCrLf & "                    WHERE IvaTrattamento.IdAutoNumber = "
        sql = sql & vbCrLf & "                                  " & NomeTempTotali & ".TraIva )"

        cn.Execute(sql)

        sql = "update " & NomeTempTotali & " set QuotaDeduzione = "
        sql = sql & vbCrLf & "                   (SELECT IvaTrattamento.QuotaDetrazione"
        sql = sql & vbCrLf & "                    FROM   IvaTrattamento "
        sql = sql & vbCrLf & "                    WHERE IvaTrattamento.IdAutoNumber = "
        sql = sql & vbCrLf & "                                  " & NomeTempTotali & ".TraIva  )"

        cn.Execute(sql)

        With rrcd1
            .Open("Select * from " & NomeTempTotali, cn, 1, 2)
            Do While Not .EOF
                ' Totals missing a rate or a taxable amount are skipped, leaving their IvaEuro,
                ' Sigla and descrizione unset.
                If IsNt(rrcd1.Fields("Aliquota").Value) = False And IsNt(rrcd1.Fields("Imponibile").Value) = False Then
                    ' Base × rate / 100 in Decimal, halves rounded up: 12.25 at 22% gives 2.695,
                    ' which rounds to 2.70.
                    .Fields("IvaEuro").Value = CDec(.Fields("Imponibile").Value) * CDec(.Fields("Aliquota").Value) / 100
                    .Fields("IvaEuro").Value = Math.Round(CDec(.Fields("IvaEuro").Value), 2, MidpointRounding.AwayFromZero)
                    ' Code and description are built from the rate, so rate 22 gives IVA22 and IVA
                    ' al 22%.
                    .Fields("Sigla").Value = "IVA" & .Fields("Aliquota").Value
                    .Fields("descrizione").Value = "IVA al " & .Fields("Aliquota").Value & "%"
                    .Update()
                End If
                .MoveNext()
            Loop
            .Close()
        End With

        IdContoiva = 0
        ' rst refers to the same recordset object as rrcd0, so closing it below frees rrcd0 to be
        ' reopened on the totals table; setting rst to Nothing clears only the local reference.
        Dim rst As ADODB.Recordset = rrcd0
        'se viene dalla vendita e attiva mette i crediti iva
        TblInput = "SELECT idconto, idconto1 FROM ivaTabellaContiUtili"

        ' Chooses the VAT account row: id 1 for A and AR, id 2 for V, VR and VD. If none of these
        ' codes matches, the query has no WHERE clause and the first row returned is used.
        If tipoiva = "A" Or tipoiva = "AR" Then
            TblInput = TblInput & " where id = 1"
        End If

        If tipoiva = "V" Or tipoiva = "VR" Or tipoiva = "VD" Then
            TblInput = TblInput & " where id = 2"
        End If

        rst.Open(TblInput, cn, 1, 2)

        IdContoiva = rst.Fields("idconto").Value

        rst.Close()
        rst = Nothing

        TblInput = "Select * from " & NomeTempTotali

        ' Totals are read with lock type 2, while NomeTemp is opened with lock type 3 (optimistic)
        ' so VAT rows can be appended with AddNew.
        rrcd0.Open(TblInput, cn, 1, 2)

        TblInput = "select * from  " & NomeTemp & " "

        rrcd1.Open(TblInput, cn, 1, 3)

        Do While Not rrcd0.EOF

            Calcolo_Iva = 0
            Calcolo_Iva_Deducibile = 0

            'calcolo tutto l'lva se accreditare o mettere in azzeramento coi depositi
            Calcolo_Iva = rrcd0.Fields("IvaEuro").Value
            ' Tax is rounded to cents with Math.Round's default midpoint-to-even rule, unlike the
            ' away-from-zero rounding used when IvaEuro was computed.
            Calcolo_Iva = Math.Round(Calcolo_Iva, 2)

            Dim QuotaDeduzione As Double = 0

            ' A NULL deductible share counts as 0, so none of the tax is treated as deductible.
            If Not IsNt(rrcd0.Fields("QuotaDeduzione").Value) Then QuotaDeduzione = rrcd0.Fields("QuotaDeduzione").Value

            ' Deductible part equals tax × share / 100, rounded to cents. For example tax 2.70
            ' with share 40 gives 1.08, leaving 1.62 for the non-deductible row below.
            Calcolo_Iva_Deducibile = Calcolo_Iva * QuotaDeduzione / 100
            Calcolo_Iva_Deducibile = Math.Round(Calcolo_Iva_Deducibile, 2)

            ' A share above 99 makes the whole tax deductible, so no non-deductible row follows
            ' even if the rounded product would differ by a cent.
            If QuotaDeduzione > 99 Then

                Calcolo_Iva_Deducibile = Calcolo_Iva

            End If

            If IsNt(Calcolo_Iva_Deducibile) = False Then

                'primo ciclo registrazione importi deducibili
                With rrcd1
                    ' First row: the deductible part, posted to the VAT account read above, with
                    ' its group taken from Conto_Collegato for that account.
                    .AddNew()
                    .Fields("idsede").Value = Sede_Passaggio
                    .Fields("dataTransazione").Value = Data.Text
                    .Fields("idconto").Value = IdContoiva
                    .Fields("IdGruppo").Value = (Conto_Collegato(.Fields("idconto").Value))
                    On Error Resume Next
                    Dim descrizione As String = "Iva " & tipoiva & "  " & rrcd0.Fields("Aliquota").Value & " %"

                    ' The stored text is the generated descrizione; it is cut to its first 60
                    ' characters only when DescrizioneRiga holds 61 or more.
                    If Len(DescrizioneRiga.Text) < 61 Then
                        .Fields("Description").Value = descrizione
                    Else
                        .Fields("Description").Value = Mid(descrizione, 1, 60)
                    End If

                    .Fields("Ref_Nr").Value = ""
                    .Fields("DataReport").Value = Data_report.Text
                    .Fields("idprogetto").Value = 10000001
                    .Fields("idContatto").Value = 0
                    .Fields("IdValuta").Value = C_Valuta
                    .Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
                    .Fields("idsedecompetenza").Value = C_SedeCompetenza
                    .Fields("SezIva").Value = Sezionale_Iva
                    .Fields("tipoiva").Value = rrcd0.Fields("tipoiva").Value
                    .Fields("NumeroFattura").Value = 0
                    If IsNt(NumeroFattura.Text) = False Then .Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
                    .Fields("DataFattura").Value = DataFattura.Text

                    ' Fields still NULL on the new row are set to 0 so the additions below do not
                    ' start from NULL.
                    If IsNt(rrcd1.Fields("europrelievi").Value) Then .Fields("europrelievi").Value = 0
                    If IsNt(rrcd1.Fields("eurodepositi").Value) Then .Fields("eurodepositi").Value = 0

                    If IsNt(rrcd1.Fields("importoprelievi").Value) Then .Fields("importoprelievi").Value = 0
                    If IsNt(rrcd1.Fields("importodepositi").Value) Then .Fields("importodepositi").Value = 0


                    ' V, AR and VD put the amount in withdrawals and every other code puts it in
                    ' deposits; the opposite side is set to 0.
                    If tipoiva = "V" Or tipoiva = "AR" Or tipoiva = "VD" Then
                        .Fields("europrelievi").Value = .Fields("europrelievi").Value + Calcolo_Iva_Deducibile
                        ' With a currency id above 1001 and an exchange rate entered, the currency
                        ' amount is the euro amount divided by the rate and rounded to cents, for
                        ' example 1.08 at rate 1.08 gives 1.00; otherwise it equals the euro
                        ' amount.
                        If C_Valuta > 1001 And Not IsNt(TassoCambio.Text) Then
                            .Fields("importoprelievi").Value = Math.Round((.Fields("europrelievi").Value) / CDbl(TassoCambio.Text), 2)
                        Else
                            .Fields("importoprelievi").Value = .Fields("europrelievi").Value
                        End If
                        .Fields("importodepositi").Value = 0
                        .Fields("eurodepositi").Value = 0
                    Else
                        .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + Calcolo_Iva_Deducibile
                        If C_Valuta > 1001 And Not IsNt(TassoCambio.Text) Then
                            .Fields("importodepositi").Value = Math.Round((.Fields("eurodepositi").Value) / CDbl(TassoCambio.Text), 2)
                        Else
                            .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                        End If
                        .Fields("europrelievi").Value = 0
                        .Fields("importoprelievi").Value = 0
                    End If

                    ' The two treatments used here, like Tipo_IvaND below, are the ones deleted at
                    ' the start of the routine, so a later run removes these generated rows before
                    ' rebuilding them.
                    If Calcolo_Iva_Deducibile = Calcolo_Iva Then
                        .Fields("TraIva").Value = Tipo_Iva()
                    Else
                        .Fields("TraIva").Value = Tipo_IvaPD()
                    End If

                    .Fields("Aliquota").Value = rrcd0.Fields("Aliquota").Value
                    .Fields("QuotaDeduzione").Value = QuotaDeduzione
                    .Fields("TassoCambio").Value = TassoCambio.Text

                    .Update()
                End With

            End If

            'secondo ciclo per le iva indeducibili
            If Calcolo_Iva_Deducibile <> Calcolo_Iva Then
                ' Second row: the remainder, tax minus deductible part, posted to the total's own
                ' account rather than the VAT account, for example 2.70 − 1.08 = 1.62.
                With rrcd1
                    .AddNew()
                    .Fields("idsede").Value = Sede_Passaggio

                    .Fields("dataTransazione").Value = Data.Text
                    .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                    .Fields("IdGruppo").Value = (Conto_Collegato(.Fields("idconto").Value))

                    Dim xxx As String = "Iva " & tipoiva & " " & rrcd0.Fields("Aliquota").Value & " %"

                    If Len(DescrizioneRiga.Text) < 61 Then
                        .Fields("Description").Value = xxx
                    Else
                        .Fields("Description").Value = Mid(xxx, 1, 60)
                    End If

                    .Fields("Ref_Nr").Value = ""
                    .Fields("DataReport").Value = Data_report.Text
                    .Fields("idprogetto").Value = 10000001
                    .Fields("idContatto").Value = 0
                    .Fields("IdValuta").Value = C_Valuta
                    .Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
                    .Fields("SezIva").Value = Sezionale_Iva
                    .Fields("tipoiva").Value = rrcd0.Fields("tipoiva").Value
                    .Fields("NumeroFattura").Value = 0
                    If IsNt(NumeroFattura.Text) = False Then .Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
                    .Fields("DataFattura").Value = DataFattura.Text

                    If IsNt(rrcd1.Fields("europrelievi").Value) Then .Fields("europrelievi").Value = 0
                    If IsNt(rrcd1.Fields("eurodepositi").Value) Then .Fields("eurodepositi").Value = 0

                    ' Same side rule as the deductible row: V, AR and VD go to withdrawals, every
                    ' other code to deposits.
                    If tipoiva = "V" Or tipoiva = "AR" Or tipoiva = "VD" Then
                        .Fields("europrelievi").Value = .Fields("europrelievi").Value + Calcolo_Iva - Calcolo_Iva_Deducibile
                        If C_Valuta > 1001 And Not IsNt(TassoCambio.Text) Then
                            .Fields("importoprelievi").Value = Math.Round((.Fields("europrelievi").Value) / CDbl(TassoCambio.Text), 2)
                        Else
                            .Fields("importoprelievi").Value = .Fields("europrelievi").Value
                        End If
                        .Fields("importodepositi").Value = 0
                        .Fields("eurodepositi").Value = 0
                    Else
                        .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + Calcolo_Iva - Calcolo_Iva_Deducibile
                        .Fields("importoprelievi").Value = 0
                        If C_Valuta > 1001 And Not IsNt(TassoCambio.Text) Then
                            .Fields("importodepositi").Value = Math.Round((.Fields("eurodepositi").Value) / CDbl(TassoCambio.Text), 2)
                        Else
                            .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                        End If

                        .Fields("europrelievi").Value = 0
                    End If

                    .Fields("TraIva").Value = Tipo_IvaND()
                    .Fields("Aliquota").Value = rrcd0.Fields("Aliquota").Value
                    .Fields("QuotaDeduzione").Value = QuotaDeduzione
                    .Fields("TassoCambio").Value = TassoCambio.Text
                    .Fields("idsedecompetenza").Value = C_SedeCompetenza
                    .Update()
                End With
            End If

            rrcd0.MoveNext()

        Loop

        rrcd0.Close()
        rrcd1.Close()


        ' NULL shares become 0 on every row, including the rows appended above.
        TblInput = "update  " & NomeTemp & " set QuotaDeduzione = 0 Where QuotaDeduzione IS NULL "
        EseguiSqlComm(TblInput)

        ' A negative amount on one side is copied to the other side as a positive value, and only
        ' afterwards are remaining negatives set to 0; zeroing first would lose the amount. For
        ' example importodepositi −5 gives importoprelievi 5, then importodepositi 0.
        TblInput = "update  " & NomeTemp & " set importoprelievi = importodepositi * -1 where importodepositi < 0"
        EseguiSqlComm(TblInput)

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


        ' Every amount is rounded to cents in SQL after the sign pass.
        TblInput = "update  " & NomeTemp & " set importodepositi =ROUND(ImportoDepositi, 2) "
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " set importoprelievi =ROUND(importoprelievi, 2) "
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " set eurodepositi= ROUND(eurodepositi, 2) "
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " set europrelievi = ROUND(europrelievi, 2) "
        EseguiSqlComm(TblInput)

        ' The traiva = 1 row is rebalanced against all others: its deposits become the sum of
        ' their withdrawals and its withdrawals the sum of their deposits. For example other rows
        ' with withdrawals 100 and 22 give it deposits 122; its own amounts are excluded from both
        ' sums.
        TblInput = "update  " & NomeTemp & " SET EuroDepositi = (Select Sum(EuroPrelievi) from " & NomeTemp & " T where Not Traiva=1)  WHERE Traiva = 1"
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " SET EuroPrelievi = (Select Sum(EuroDepositi ) from " & NomeTemp & " T  where Not Traiva=1) WHERE Traiva = 1"
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " SET IdContatto = 0 WHERE IdContatto IS NULL"
        EseguiSqlComm(TblInput)

        ' Rows without a transaction number take the highest number present in the table.
        TblInput = "update  " & NomeTemp & " SET NumeroTransazione = (Select Max(NumeroTransazione) from " & NomeTemp & " T where Not NumeroTransazione IS NULL=1)  WHERE NumeroTransazione IS NULL"
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " SET IdSede = " & Sede_Passaggio
        EseguiSqlComm(TblInput)


        ' Every row then gets Nr_ContatorePd as its transaction number, replacing any number set
        ' above.
        EseguiSqlComm("Update  " & NomeTemp & " set NumeroTransazione = " & Nr_ContatorePd)

        ' The administrative site id from C_SedeAmm is written to every row.
        EseguiSqlComm("update " & NomeTemp & " Set  idsedeamm = " & C_SedeAmm)

        Exit Sub

        MsgBox(Err.Description)

        Resume Next

    End Sub


End Class
