' Rebuilds the intra-community VAT posting held in the temporary table NomeTemp for the current
' form. It rounds and side-swaps the existing rows and stamps them with treatment data. It then
' groups the taxable amounts per treatment into NomeTempTotali, works out the tax of each group
' and appends a deductible VAT row and, when needed, a non-deductible one back into NomeTemp.
' Finally it makes every amount non-negative and balances the traiva = 1 row against all others.
' Work is shared through class-level fields (cn, the rrcd0…rrcd4 recordsets, tipoiva, NomeTemp,
' NomeTempTotali), so each recordset must be closed before it is reopened.
Imports ADODB

Partial Friend Class I_IvaIntra
    Inherits System.Windows.Forms.Form

    Private Sub Carica_Intra()

        ' Any failing statement from here on is skipped and execution continues with the next one.
        ' For example, if a lookup recordset is empty, MoveFirst and the field reads fail silently
        ' and the target variables keep the values set just before.
        On Error Resume Next

        ' Amounts are cut to cents first, so the zero tests in the side swap and the later sums
        ' work on the same two-decimal values that get posted.
        TblInput = "update  " & NomeTemp & " set importodepositi =Round(importodepositi,2)"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set importoprelievi =Round(importoprelievi,2)"
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " set Eurodepositi =Round(Eurodepositi,2)"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set Europrelievi =Round(Europrelievi,2)"
        EseguiSqlComm(TblInput)


        ' Both ids are reset so that a failed lookup under Resume Next leaves them at 0 instead of
        ' holding values from an earlier call.
        IdContoiva = 0

        IdGruppoIva = 0

        ' Reads the account pair stored in row id 2 of ivaTabellaContiUtili. If that row is
        ' missing, MoveFirst and the reads fail silently and both ids stay 0.
        sql = "SELECT idconto, idconto1 FROM ivaTabellaContiUtili"
        sql = sql & vbCrLf & " where id = 2"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd0.MoveFirst()
        IdContoiva = rrcd0.Fields("idconto").Value
        IdGruppoIva = rrcd0.Fields("idconto1").Value
        rrcd0.Close()

        ' A/AR rows are rewritten to V/VR. Only tipoiva "A" and "AR" are rewritten, so "AR" becomes
        ' "VR" and other values such as "RA" are kept.
        sql = "update " & NomeTemp & "  set tipoIva = 'V' where tipoiva = 'A'"
        cn.Execute(sql)
        sql = "update " & NomeTemp & "  set tipoIva = 'VR' where tipoiva = 'AR'"
        cn.Execute(sql)
        ' The form-level tipoiva is aligned with the rewritten rows, and this changes which
        ' branches run below. "A" now takes the V paths: the withdrawal-minus-deposit grouping,
        ' account row id 2 and posting on prelievi. "VR" takes the first grouping and id 2, but
        ' posts on depositi.
        If tipoiva = "A" Or tipoiva = "AR" Then tipoiva = Replace(tipoiva, "A", "V")


        ' Removes VAT rows left by a previous run. These are the three treatments this routine
        ' appends later, so running it again does not duplicate them.
        cn.Execute("delete from " & NomeTemp & " where TraIva =" & Tipo_Iva)
        cn.Execute("delete from " & NomeTemp & " where TraIva =" & Tipo_IvaPD)
        cn.Execute("delete from " & NomeTemp & " where TraIva =" & Tipo_IvaND)

        ' The totals table is emptied so that the INSERT … SELECT below starts from nothing.
        cn.Execute("delete from " & NomeTempTotali)

        ' Every row whose current treatment has a Tipo other than 1 and below 96 is moved to
        ' treatment Id_TraIvaStandard. From then on, its Tipo for the grouping filter is that of
        ' the standard treatment.
        sql = "update " & NomeTemp & " set traiva = " & Id_TraIvaStandard
        sql = sql & vbCrLf & " WHERE EXISTS"
        sql = sql & vbCrLf & "                   (SELECT IvaTipoTrattamento.Tipo"
        sql = sql & vbCrLf & "                    FROM   IvaTipoTrattamento "
        sql = sql & vbCrLf & "                    INNER JOIN IvaTrattamento ON IvaTipoTrattamento.Tipo = IvaTrattamento.Tipo"
        sql = sql & vbCrLf & "                    WHERE (NOT (IvaTipoTrattamento.Tipo = 1)) AND (IvaTipoTrattamento.Tipo < 96)"
        sql = sql & vbCrLf & "                     AND  (" & NomeTemp & ".TraIva = IvaTrattamento.IdAutoNumber))"
        cn.Execute(sql)

        ' Visits every row of the temp table and copies Detrazione, Aliquota and the deduction
        ' quota from its treatment. A row with no matching treatment keeps its own values but is
        ' still updated.
        rrcd4.Open(NomeTemp, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While rrcd4.EOF = False

            rrcd3.Open("select * from Ivatrattamento where idautonumber = " & rrcd4.Fields("TraIva").Value, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If rrcd3.EOF = False Then

                rrcd4.Fields("Detrazione").Value = rrcd3.Fields("Detrazione").Value
                rrcd4.Fields("Aliquota").Value = rrcd3.Fields("Aliquota").Value
                ' The column names differ: the temp table's QuotaDeduzione takes
                ' IvaTrattamento.quotadetrazione.
                rrcd4.Fields("QuotaDeduzione").Value = rrcd3.Fields("quotadetrazione").Value
            End If
            ' rrcd3 is closed on each pass so that it can be reopened for the next row's
            ' treatment.
            rrcd3.Close()
            rrcd4.Update()
            rrcd4.MoveNext()
        Loop
        rrcd4.Close()

        Dim TotaleIvain_accrediti As Decimal
        ' If the invoice total text is not numeric, CDec fails, the assignment is skipped and the
        ' value stays 0.
        TotaleIvain_accrediti = CDec(TotaleFattura.Text)
        TotaleIvain_accrediti = Math.Round(TotaleIvain_accrediti, 2)

        With rrcd1

            .Open("select * from " & NomeTemp, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do While .EOF = False

                ' Swaps the side of each row. Eurodepositi 100 becomes europrelievi 100 with
                ' eurodepositi 0, and europrelievi 40 alone becomes eurodepositi 40. A row holding
                ' both amounts keeps only the deposit amount, now as a withdrawal.
                If Not .Fields("eurodepositi").Value = 0 Then
                    .Fields("europrelievi").Value = .Fields("eurodepositi").Value
                    .Fields("eurodepositi").Value = 0
                Else
                    .Fields("eurodepositi").Value = .Fields("europrelievi").Value
                    .Fields("europrelievi").Value = 0

                End If
                ' The currency columns are swapped by the same rule, independently of the euro
                ' columns.
                If Not .Fields("importodepositi").Value = 0 Then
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
            ' Only the first traiva = 1 row gets the invoice total: in eurodepositi for "V",
            ' otherwise in europrelievi. The closing balance updates replace both of these amounts
            ' with sums of the other rows.
            .Open("select * from " & NomeTemp & " where traiva = 1", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then

                If tipoiva = "V" Then
                    .Fields("eurodepositi").Value = TotaleIvain_accrediti
                Else
                    .Fields("europrelievi").Value = TotaleIvain_accrediti
                End If
                .Update()

            End If
            .Close()
        End With


        ' creazione del totale iva 
        If tipoiva = "A" Or tipoiva = "VR" Then
            ' Groups rows by aliquota, quota, account, sede, tipo and treatment, and keeps only
            ' those whose treatment type is 2, 6 or 7. The group value is deposits minus
            ' withdrawals and is stored in Imponibile. For example, two type-2 rows at the same
            ' rate with deposits 100 and 50 give Imponibile 150.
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
            sql = sql & NomeTemp & " .idsedecompetenza, "
            sql = sql & NomeTemp & " .TipoIva, "
            sql = sql & NomeTemp & " .TraIva, "
            sql = sql & vbCrLf & " IvaTipoTrattamento.Tipo"
            sql = sql & vbCrLf & " HAVING (((IvaTipoTrattamento.Tipo)=2)) OR (((IvaTipoTrattamento.Tipo)=6)) OR (((IvaTipoTrattamento.Tipo)=7))"
            EseguiSqlComm(sql)

        Else

            ' This grouping uses withdrawals minus deposits and does not group by
            ' idsedecompetenza, so rows of different sedi at the same rate merge. For any tipoiva
            ' outside both conditions, no totals are inserted and the loops below do nothing.
            If tipoiva = "V" Or tipoiva = "AR" Or tipoiva = "RA" Then

                ' creazione del totale iva 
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

        ' These three updates refresh Detrazione, Aliquota and QuotaDeduzione of each total from
        ' its treatment. When no treatment matches, the subquery yields NULL, and a NULL Aliquota
        ' makes the tax loop below pass the row over.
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
            ' Computes the tax for each total row. Rows with a NULL rate or NULL taxable keep
            ' IvaEuro, Sigla and descrizione unset.
            .Open("Select * from " & NomeTempTotali, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do While .EOF = False

                'Aggiornamento totali iva 
                ' Dalla tabella totali iva calcolo le percentuali per memorizzarle su DB 
                If IsNt(rrcd1.Fields("Aliquota").Value) = False And IsNt(rrcd1.Fields("Imponibile").Value) = False Then
                    ' Tax is Imponibile × Aliquota / 100, worked out in Decimal and rounded to
                    ' cents with halves going up, as CaricaIva does: 12.25 at 22 gives 2.695,
                    ' which becomes 2.70.
                    .Fields("IvaEuro").Value = CDec(.Fields("Imponibile").Value) * CDec(.Fields("Aliquota").Value) / 100
                    .Fields("IvaEuro").Value = Math.Round(CDec(.Fields("IvaEuro").Value), 2, MidpointRounding.AwayFromZero)
                    ' The labels come from the rate: Aliquota 22 gives Sigla "IVA22" and
                    ' descrizione "IVA al 22%".
                    .Fields("Sigla").Value = "IVA" & .Fields("Aliquota").Value
                    .Fields("descrizione").Value = "IVA al " & .Fields("Aliquota").Value & "%"
                    .Update()
                End If
                .MoveNext()
            Loop
            .Close()
        End With
        ' Picks the VAT account by tipoiva: row id 1 for A/AR and row id 2 for V/VR/VD. Any other
        ' value, such as "RA", leaves the query unfiltered, so the first row's idconto is used.
        IdContoiva = 0
        With rrcd0
            TblInput = "SELECT idconto, idconto1 FROM ivaTabellaContiUtili"
            If tipoiva = "A" Or tipoiva = "AR" Then TblInput = TblInput & " where id = 1"
            If tipoiva = "V" Or tipoiva = "VR" Or tipoiva = "VD" Then TblInput = TblInput & " where id = 2"

            .Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            IdContoiva = .Fields("idconto").Value
            .Close()
        End With

        ' rrcd0 walks the totals while rrcd1 stays open on the temp table to receive the appended
        ' rows; both remain open until the loop ends.
        TblInput = "Select * from " & NomeTempTotali
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        TblInput = "select * from  " & NomeTemp & " "
        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)


        Do While rrcd0.EOF = False

            ' The deductible share is tax × quota / 100, rounded to cents. For example, IvaEuro
            ' 2.70 with quota 40 gives 1.08 deductible, and the non-deductible row takes 1.62. A
            ' NULL quota counts as 0, which gives 0 deductible.
            Calcolo_Iva = 0
            Calcolo_Iva_Deducibile = 0
            Calcolo_Iva = rrcd0.Fields("IvaEuro").Value

            Calcolo_Iva = Math.Round(Calcolo_Iva, 2)
            Dim CalcoloDaDedurre As Double = 0

            If Not IsNt(rrcd0.Fields("QuotaDeduzione").Value) Then
                CalcoloDaDedurre = rrcd0.Fields("QuotaDeduzione").Value
            End If

            Calcolo_Iva_Deducibile = CDbl(Calcolo_Iva) * CalcoloDaDedurre / 100

            Calcolo_Iva_Deducibile = Math.Round(Calcolo_Iva_Deducibile, 2)
            ' With a quota above 99 the deductible share is forced to equal the full tax, so the
            ' equality tests below choose the plain treatment and skip the non-deductible row.
            If CalcoloDaDedurre > 99 Then Calcolo_Iva_Deducibile = Calcolo_Iva

            Dim MessaggioDi_Pd As String

            If IsNt(Calcolo_Iva_Deducibile) = False Then

                ' The first appended row carries the deductible amount on the VAT account from
                ' ivaTabellaContiUtili, not on the group's own account.
                rrcd1.AddNew()
                rrcd1.Fields("idsede").Value = Id_SedeGlobale
                rrcd1.Fields("dataTransazione").Value = Data.Text
                rrcd1.Fields("idconto").Value = IdContoiva
                ' IdGruppo is derived through Conto_Collegato from the account just assigned, so
                ' idconto must be set first.
                rrcd1.Fields("IdGruppo").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)


                On Error Resume Next

                MessaggioDi_Pd = "Iva " & tipoiva & "  " & rrcd0.Fields("Aliquota").Value & " %"
                ' The message is cut to 60 characters only when DescrizioneRiga holds more than 60
                ' characters.
                If Len(DescrizioneRiga.Text) < 61 Then
                    rrcd1.Fields("Description").Value = MessaggioDi_Pd
                Else
                    rrcd1.Fields("Description").Value = Mid(MessaggioDi_Pd, 1, 60)
                End If
                rrcd1.Fields("Ref_Nr").Value = ""
                rrcd1.Fields("DataReport").Value = Data_report.Text
                rrcd1.Fields("idprogetto").Value = 10000001
                rrcd1.Fields("idContatto").Value = 0
                rrcd1.Fields("IdValuta").Value = C_Valuta


                rrcd1.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
                rrcd1.Fields("idsedecompetenza").Value = C_SedeCompetenza

                rrcd1.Fields("SezIva").Value = Sezionale_Iva
                rrcd1.Fields("tipoiva").Value = rrcd0.Fields("tipoiva").Value
                rrcd1.Fields("NumeroFattura").Value = 0

                If IsNt(NumeroFattura.Text) = False Then
                    rrcd1.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
                End If

                rrcd1.Fields("DataFattura").Value = DataFattura.Text
                ' The columns of the new row may start NULL. They are set to 0 so that the
                ' additions below do not yield NULL.
                If IsNt(rrcd1.Fields("europrelievi").Value) Then
                    rrcd1.Fields("europrelievi").Value = 0
                End If
                If IsNt(rrcd1.Fields("eurodepositi").Value) Then
                    rrcd1.Fields("eurodepositi").Value = 0
                End If
                If IsNt(rrcd1.Fields("importoprelievi").Value) Then
                    rrcd1.Fields("importoprelievi").Value = 0
                End If
                If IsNt(rrcd1.Fields("importodepositi").Value) Then
                    rrcd1.Fields("importodepositi").Value = 0
                End If

                ' V, AR and VD post the VAT on the withdrawal side, and every other tipoiva posts
                ' it on the deposit side. When C_Valuta > 1001 and a rate is given, the currency
                ' amount is euro divided by the rate, rounded to cents (1.08 / 1.2 gives 0.90);
                ' otherwise it equals the euro amount.
                If tipoiva = "V" Or tipoiva = "AR" Or tipoiva = "VD" Then

                    rrcd1.Fields("europrelievi").Value = rrcd1.Fields("europrelievi").Value + Calcolo_Iva_Deducibile
                    If C_Valuta > 1001 And IsNt(TassoCambio.Text) = False Then
                        rrcd1.Fields("importoprelievi").Value = Math.Round(rrcd1.Fields("europrelievi").Value / CDbl(TassoCambio.Text), 2)
                    Else
                        rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("europrelievi").Value
                    End If
                    rrcd1.Fields("importodepositi").Value = 0
                    rrcd1.Fields("eurodepositi").Value = 0


                Else
                    rrcd1.Fields("eurodepositi").Value = rrcd1.Fields("eurodepositi").Value + Calcolo_Iva_Deducibile

                    If C_Valuta > 1001 And IsNt(TassoCambio.Text) = False Then
                        rrcd1.Fields("importodepositi").Value = Math.Round(rrcd1.Fields("eurodepositi").Value / CDbl(TassoCambio.Text), 2)
                    Else
                        rrcd1.Fields("importodepositi").Value = rrcd1.Fields("eurodepositi").Value
                    End If
                    rrcd1.Fields("europrelievi").Value = 0
                    rrcd1.Fields("importoprelievi").Value = 0
                End If

                ' A fully deductible tax gets treatment Tipo_Iva and a partial one gets
                ' Tipo_IvaPD. These are the same treatments deleted at the start, so a rerun
                ' clears them.
                If Calcolo_Iva_Deducibile = Calcolo_Iva Then
                    rrcd1.Fields("TraIva").Value = Tipo_Iva()
                Else
                    rrcd1.Fields("TraIva").Value = Tipo_IvaPD()
                End If
                rrcd1.Fields("Aliquota").Value = rrcd0.Fields("Aliquota").Value
                rrcd1.Fields("QuotaDeduzione").Value = CalcoloDaDedurre
                rrcd1.Fields("TassoCambio").Value = TassoCambio.Text

                rrcd1.Update()

            End If

            ' A fully deductible group needs no second row. Otherwise a row for the remainder
            ' (2.70 − 1.08 = 1.62 in the earlier example) is posted on the group's own account
            ' with treatment Tipo_IvaND.
            If Calcolo_Iva_Deducibile = Calcolo_Iva Then GoTo VaiaiProssimo
            rrcd1.AddNew()
            rrcd1.Fields("idsede").Value = Id_SedeGlobale
            rrcd1.Fields("dataTransazione").Value = Data.Text
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("IdGruppo").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)

            MessaggioDi_Pd = "Iva " & tipoiva & " " & rrcd0.Fields("Aliquota").Value & " %"

            If Len(DescrizioneRiga.Text) < 61 Then
                rrcd1.Fields("Description").Value = MessaggioDi_Pd
            Else
                rrcd1.Fields("Description").Value = Mid(MessaggioDi_Pd, 1, 60)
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

            If IsNt(NumeroFattura.Text) = False Then
                rrcd1.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
            End If

            rrcd1.Fields("DataFattura").Value = DataFattura.Text

            If tipoiva = "V" Or tipoiva = "AR" Or tipoiva = "VD" Then
                ' The side and currency conversion follow the same rule as the deductible row,
                ' applied to tax minus deductible.
                rrcd1.Fields("europrelievi").Value = rrcd1.Fields("europrelievi").Value + Calcolo_Iva - Calcolo_Iva_Deducibile
                If C_Valuta > 1001 And IsNt(TassoCambio.Text) = False Then
                    rrcd1.Fields("importoprelievi").Value = Math.Round(rrcd1.Fields("europrelievi").Value / CDbl(TassoCambio.Text), 2)
                Else
                    rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("europrelievi").Value
                End If
                rrcd1.Fields("importodepositi").Value = 0
                rrcd1.Fields("eurodepositi").Value = 0

            Else
                rrcd1.Fields("eurodepositi").Value = rrcd1.Fields("eurodepositi").Value + Calcolo_Iva - Calcolo_Iva_Deducibile
                rrcd1.Fields("importoprelievi").Value = 0
                If C_Valuta > 1001 And IsNt(TassoCambio.Text) = False Then
                    rrcd1.Fields("importodepositi").Value = Math.Round(rrcd1.Fields("eurodepositi").Value / CDbl(TassoCambio.Text), 2)
                Else
                    rrcd1.Fields("importodepositi").Value = rrcd1.Fields("eurodepositi").Value
                End If
                rrcd1.Fields("europrelievi").Value = 0
            End If
            rrcd1.Fields("TraIva").Value = Tipo_IvaND()
            rrcd1.Fields("Aliquota").Value = rrcd0.Fields("Aliquota").Value
            rrcd1.Fields("QuotaDeduzione").Value = CalcoloDaDedurre
            rrcd1.Fields("TassoCambio").Value = TassoCambio.Text

            rrcd1.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd1.Update()

VaiaiProssimo:
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        rrcd1.Close()

        ' Turns negative amounts into positive ones on the opposite side: importodepositi −5 sets
        ' importoprelievi to 5. The order matters, because the prelievi value just written is
        ' positive and so the second statement leaves that row alone.
        TblInput = "update  " & NomeTemp & " set importoprelievi = importodepositi * -1 where importodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set importodepositi = importoprelievi * -1 where importoprelievi < 0"
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " set europrelievi = eurodepositi * -1 where eurodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set eurodepositi = europrelievi * -1 where europrelievi < 0"
        EseguiSqlComm(TblInput)


        ' Zeroes the negatives still left in the source columns, so −5/5 becomes 0/5 and every
        ' amount sits on one side only.
        TblInput = "update  " & NomeTemp & " set importodepositi =0 where importodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set importoprelievi =0 where importoprelievi < 0"
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " set eurodepositi =0  where eurodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set europrelievi =0  where europrelievi < 0"
        EseguiSqlComm(TblInput)

        ' Rounds again, because currency division and the remainder subtraction can leave more
        ' than two decimals.
        TblInput = "update  " & NomeTemp & " set importodepositi =ROUND(ImportoDepositi, 2) "
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " set importoprelievi =ROUND(importoprelievi, 2) "
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " set eurodepositi= ROUND(eurodepositi, 2) "
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " set europrelievi = ROUND(europrelievi, 2) "
        EseguiSqlComm(TblInput)

        ' Balances the entry: the traiva = 1 row gets, as deposits, the sum of all other rows'
        ' withdrawals, and the reverse. With others withdrawing 150 and 33, its eurodepositi
        ' becomes 183. Rows whose Traiva is NULL fail "Not Traiva=1" and are left out of both
        ' sums.
        TblInput = "update  " & NomeTemp & " SET EuroDepositi = (Select Sum(EuroPrelievi) from " & NomeTemp & " T where Not Traiva=1)  WHERE Traiva = 1"
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " SET EuroPrelievi = (Select Sum(EuroDepositi ) from " & NomeTemp & " T  where Not Traiva=1) WHERE Traiva = 1"
        EseguiSqlComm(TblInput)

        ' Contacts left NULL, such as those of imported rows, are set to 0.
        TblInput = "update  " & NomeTemp & " SET IdContatto = 0 WHERE IdContatto IS NULL"
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " SET NumeroTransazione = (Select Max(NumeroTransazione) from " & NomeTemp & " T where Not NumeroTransazione IS NULL=1)  WHERE NumeroTransazione IS NULL"
        EseguiSqlComm(TblInput)


        TblInput = "update  " & NomeTemp & " SET IdSede = " & Id_SedeGlobale
        EseguiSqlComm(TblInput)

        ' Every row gets the same transaction number, Nr_ContatorePd, plus the global sede and the
        ' administrative sede.
        EseguiSqlComm("Update  " & NomeTemp & " set NumeroTransazione = " & Nr_ContatorePd)
        EseguiSqlComm("Update  " & NomeTemp & " set IdSede = " & Id_SedeGlobale)
        EseguiSqlComm("update " & NomeTemp & " Set  idsedeamm = " & C_SedeAmm)

        ' Rows that never received a quota, such as rows without a matching treatment, are given 0
        ' instead of NULL.
        TblInput = "update  " & NomeTemp & " set QuotaDeduzione = 0 Where QuotaDeduzione IS NULL "
        EseguiSqlComm(TblInput)

        Exit Sub

ErrGes:
        MsgBox(Err.Description)

        Resume Next
    End Sub
End Class
