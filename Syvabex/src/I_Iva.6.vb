' Generates the VAT ledger lines for a transaction held in the temporary table NomeTemp. CaricaIva
' first removes VAT lines generated earlier, sums the taxable amounts per rate, deduction share,
' account and treatment into NomeTempTotali, and computes the tax on each total. It then writes
' the tax back into NomeTemp: a deductible line on the VAT account from ivaTabellaContiUtili and,
' when only part is deductible, a non-deductible line on the total's own account. Afterwards it
' moves negative amounts to the opposite column, drops zero lines, stamps header values on every
' row and rounds to cents. The shared recordsets rrcd0 and rrcd1 are opened and closed several
' times in a fixed order; with CheckBox1 checked, reverse entries for all VAT lines are appended
' at the end.
Partial Class I_Iva
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any runtime error jumps to errore, which shows the message and resumes at the next
    ''' statement, so a failing step is skipped rather than stopping the sub.
    ''' </summary>
    Private Sub CaricaIva()
        On Error GoTo errore
        ' Each call rebuilds the generated VAT lines from scratch: lines tagged Tipo_Iva,
        ' Tipo_IvaPD or Tipo_IvaND are deleted first, so running the sub twice does not double
        ' them.
        cn.Execute("delete from " & NomeTemp & " where TraIva =" & Tipo_Iva)
        cn.Execute("delete from " & NomeTemp & " where TraIva =" & Tipo_IvaPD)
        cn.Execute("delete from " & NomeTemp & " where TraIva =" & Tipo_IvaND)
        ' Totals are emptied so that only this run's groups are processed below.
        cn.Execute("delete from " & NomeTempTotali)
        ' Amounts are rounded to cents before grouping, so each total is a sum of already rounded
        ' values.
        TblInput = "update  " & NomeTemp & " set importodepositi =Round(importodepositi,2)"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set importoprelievi =Round(importoprelievi,2)"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set Eurodepositi =Round(Eurodepositi,2)"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set Europrelievi =Round(Europrelievi,2)"
        EseguiSqlComm(TblInput)

        ' The sign of the grouped sum depends on tipoiva: for A and VR it is deposits minus
        ' withdrawals, for V, AR and RA the reverse. Any other value, VD included, inserts
        ' nothing, so the totals stay empty and no VAT lines are written for it.
        If tipoiva = "A" Or tipoiva = "VR" Then

            ' The select column aliased IvaEuro lands in Imponibile because INSERT ... SELECT maps
            ' columns by position, not by alias. Only treatments whose Tipo is 2, 6 or 7 are
            ' summed. Example for A: two lines on the same account at 22% with deposits 100 and 20
            ' and a withdrawal of 10 give one total with Imponibile 110.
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
            sql = sql & vbCrLf & " HAVING (((IvaTipoTrattamento.Tipo)=2)) OR (((IvaTipoTrattamento.Tipo)=6)) OR (((IvaTipoTrattamento.Tipo)=7))"

            On Error GoTo errore
            EseguiSqlComm(sql)
        ElseIf tipoiva = "V" Or tipoiva = "AR" Or tipoiva = "RA" Then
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

        ' rscr1 is the same object as rrcd1, so the loop test and MoveNext act on one cursor; that
        ' object is closed after the loop and reopened later on NomeTemp.
        Dim rscr1 As ADODB.Recordset = rrcd1
        rscr1.Open("Select * from " & NomeTempTotali, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While Not rrcd1.EOF
            If Not IsNt(rrcd1.Fields("Aliquota").Value) And Not IsNt(rrcd1.Fields("Imponibile").Value) Then
                ' Tax is taxable × rate / 100, worked out in Decimal and rounded to cents with halves
                ' going up: 12.25 at 22% gives 2.695, which becomes 2.70. Rows with a
                ' null rate or taxable amount get no tax, code or description.
                rscr1.Fields("IvaEuro").Value = CDec(rscr1.Fields("Imponibile").Value) * CDec(rscr1.Fields("Aliquota").Value) / 100
                rscr1.Fields("IvaEuro").Value = Math.Round(CDec(rscr1.Fields("IvaEuro").Value), 2, MidpointRounding.AwayFromZero)
                rscr1.Fields("Sigla").Value = "IVA" & rscr1.Fields("Aliquota").Value
                rscr1.Fields("descrizione").Value = "IVA al " & rscr1.Fields("Aliquota").Value & "%"
                rscr1.Update()
            End If
            rscr1.MoveNext()
        Loop
        rscr1.Close()
        rscr1 = Nothing
        ' The VAT account comes from row 1 of ivaTabellaContiUtili for A and AR, and row 2 for V,
        ' VR and VD. RA matches neither test, so the query has no filter and the first row
        ' returned is used.
        IdContoiva = 0
        ' RRs is rrcd0 itself and must be closed before rrcd0 is opened on the totals, because ADO
        ' will not open a recordset that is already open.
        Dim RRs As ADODB.Recordset = rrcd0
        TblInput = "SELECT idconto, idconto1 FROM ivaTabellaContiUtili"
        If tipoiva = "A" Or tipoiva = "AR" Then
            TblInput = TblInput & " where id = 1"
        End If
        If tipoiva = "V" Or tipoiva = "VR" Or tipoiva = "VD" Then
            TblInput = TblInput & " where id = 2"
        End If
        RRs.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        IdContoiva = RRs.Fields("idconto").Value
        RRs.Close()
        RRs = Nothing

        TblInput = "Select * from " & NomeTempTotali
        ' rrcd0 walks the totals while rrcd1 stays open on NomeTemp to receive the new lines
        ' through AddNew.
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        TblInput = "select * from  " & NomeTemp & " "
        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

        Do While Not rrcd0.EOF
            Dim DescrizioneConto As String
            Calcolo_Iva = 0
            Calcolo_Iva_Deducibile = 0
            ' The tax worked out in the previous loop is rounded to cents again before it is split
            ' into a deductible and a non-deductible part.
            Calcolo_Iva = rrcd0.Fields("IvaEuro").Value
            Calcolo_Iva = Math.Round(Calcolo_Iva, 2)
            Dim perc As Double
            perc = 0
            ' A null deduction share counts as 0, meaning none of the tax is deductible.
            If Not IsNt(rrcd0.Fields("QuotaDeduzione").Value) Then
                perc = rrcd0.Fields("QuotaDeduzione").Value
            End If

            ' Deductible part is the share applied to the rounded tax: 2.70 at 40% gives 2.70 × 40
            ' / 100 = 1.08, leaving 1.62 not deductible.
            Calcolo_Iva_Deducibile = Math.Round(((Calcolo_Iva * perc) / 100), 2)
            ' Above 99% the whole tax counts as deductible, so rounding cannot leave a one-cent
            ' remainder and no second line is written.
            If perc > 99 Then Calcolo_Iva_Deducibile = Calcolo_Iva

            ' First line: the deductible tax on IdContoiva. With a 0 share it is still added with
            ' zero amounts and is removed later by the delete of lines whose euro amounts are both
            ' 0.
            If Not IsNt(Calcolo_Iva_Deducibile) Then
                rrcd1.AddNew()
                rrcd1.Fields("idsede").Value = Id_SedeGlobale
                rrcd1.Fields("dataTransazione").Value = Data.Text
                rrcd1.Fields("idconto").Value = IdContoiva
                ' IdGruppo is looked up from the account just stored, so idconto has to be set
                ' first.
                rrcd1.Fields("IdGruppo").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)

                ' From here errors go to the error handler, which shows the message and carries on.
                ' A failing field assignment leaves that field as it was and the
                ' row is still saved.
                On Error GoTo errore
                ' The text reads like "Iva A  22 %"; it is cut to its first 60 characters when
                ' DescrizioneRiga.Text has 61 or more characters.
                DescrizioneConto = "Iva " & tipoiva & "  " & rrcd0.Fields("Aliquota").Value & " %"
                If Len(DescrizioneRiga.Text) < 61 Then
                    rrcd1.Fields("Description").Value = DescrizioneConto
                Else
                    rrcd1.Fields("Description").Value = Mid(DescrizioneConto, 1, 60)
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
                If Not IsNt(NumeroFattura.Text) Then rrcd1.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
                rrcd1.Fields("DataFattura").Value = DataFattura.Text
                ' A new row's amount fields can be null, and setting them to 0 first lets the
                ' additions below work on numbers.
                If IsNt(rrcd1.Fields("Europrelievi").Value) Then rrcd1.Fields("Europrelievi").Value = 0
                If IsNt(rrcd1.Fields("Eurodepositi").Value) Then rrcd1.Fields("Eurodepositi").Value = 0
                If IsNt(rrcd1.Fields("importoprelievi").Value) Then rrcd1.Fields("importoprelievi").Value = 0
                If IsNt(rrcd1.Fields("importodepositi").Value) Then rrcd1.Fields("importodepositi").Value = 0
                ' V, AR and VD post the tax as a withdrawal and clear the deposit side; every
                ' other code posts it as a deposit and clears the withdrawal side.
                If tipoiva = "V" Or tipoiva = "AR" Or tipoiva = "VD" Then
                    'Scrittura in Dare
                    rrcd1.Fields("Europrelievi").Value = rrcd1.Fields("Europrelievi").Value + Calcolo_Iva_Deducibile
                    ' For currency codes above 1001 with an exchange rate entered, the currency
                    ' amount is the euro amount divided by TassoCambio and rounded to cents: 1.08
                    ' / 1.25 = 0.864, stored as 0.86. Otherwise it equals the euro amount.
                    If C_Valuta > 1001 And Not IsNt(TassoCambio.Text) Then
                        rrcd1.Fields("importoprelievi").Value = Math.Round(rrcd1.Fields("Europrelievi").Value / CDbl(TassoCambio.Text), 2)
                    Else
                        rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("Europrelievi").Value
                    End If
                    rrcd1.Fields("importodepositi").Value = 0
                    rrcd1.Fields("Eurodepositi").Value = 0
                Else
                    'Scrittura in Avere
                    rrcd1.Fields("Eurodepositi").Value = rrcd1.Fields("Eurodepositi").Value + Calcolo_Iva_Deducibile
                    If C_Valuta > 1001 And Not IsNt(TassoCambio.Text) Then
                        rrcd1.Fields("importodepositi").Value = Math.Round(rrcd1.Fields("Eurodepositi").Value / CDbl(TassoCambio.Text), 2)
                    Else
                        rrcd1.Fields("importodepositi").Value = rrcd1.Fields("Eurodepositi").Value
                    End If
                    rrcd1.Fields("Europrelievi").Value = 0
                    rrcd1.Fields("importoprelievi").Value = 0
                End If
                ' Fully deductible lines are tagged Tipo_Iva and partly deductible ones
                ' Tipo_IvaPD; the deletes at the start and the reverse entries at the end select
                ' on these tags.
                If Calcolo_Iva_Deducibile = Calcolo_Iva Then
                    rrcd1.Fields("TraIva").Value = Tipo_Iva
                Else
                    rrcd1.Fields("TraIva").Value = Tipo_IvaPD
                End If
                rrcd1.Fields("Aliquota").Value = rrcd0.Fields("Aliquota").Value
                rrcd1.Fields("QuotaDeduzione").Value = perc
                rrcd1.Fields("TassoCambio").Value = TassoCambio.Text
                rrcd1.Update()
            End If

            ' Second line, only when part of the tax is not deductible: the remainder Calcolo_Iva
            ' − Calcolo_Iva_Deducibile on the total's own account, tagged Tipo_IvaND and posted on
            ' the same side as the first line.
            If Calcolo_Iva_Deducibile <> Calcolo_Iva Then
                rrcd1.AddNew()
                rrcd1.Fields("idsede").Value = Id_SedeGlobale
                rrcd1.Fields("dataTransazione").Value = Data.Text
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("IdGruppo").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)

                DescrizioneConto = "Iva " & tipoiva & " " & rrcd0.Fields("Aliquota").Value & " %"
                If Len(DescrizioneRiga.Text) < 61 Then
                    rrcd1.Fields("Description").Value = DescrizioneConto
                Else
                    rrcd1.Fields("Description").Value = Mid(DescrizioneConto, 1, 60)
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
                If tipoiva = "V" Or tipoiva = "AR" Or tipoiva = "VD" Then
                    'Scrittura in Dare
                    rrcd1.Fields("Europrelievi").Value = Calcolo_Iva - Calcolo_Iva_Deducibile
                    If C_Valuta > 1001 And Not IsNt(TassoCambio.Text) Then
                        rrcd1.Fields("importoprelievi").Value = Math.Round(rrcd1.Fields("Europrelievi").Value / CDbl(TassoCambio.Text), 2)
                    Else
                        rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("Europrelievi").Value
                    End If
                    rrcd1.Fields("importodepositi").Value = 0
                    rrcd1.Fields("Eurodepositi").Value = 0
                Else
                    'Scrittura in Avere
                    rrcd1.Fields("Eurodepositi").Value = Calcolo_Iva - Calcolo_Iva_Deducibile
                    rrcd1.Fields("importoprelievi").Value = 0
                    If C_Valuta > 1001 And Not IsNt(TassoCambio.Text) Then
                        rrcd1.Fields("importodepositi").Value = Math.Round(rrcd1.Fields("Eurodepositi").Value / CDbl(TassoCambio.Text), 2)
                    Else
                        rrcd1.Fields("importodepositi").Value = rrcd1.Fields("Eurodepositi").Value
                    End If
                    rrcd1.Fields("Europrelievi").Value = 0
                End If
                rrcd1.Fields("TraIva").Value = Tipo_IvaND
                rrcd1.Fields("Aliquota").Value = rrcd0.Fields("Aliquota").Value
                rrcd1.Fields("QuotaDeduzione").Value = perc
                rrcd1.Fields("TassoCambio").Value = TassoCambio.Text
                rrcd1.Fields("idsedecompetenza").Value = C_SedeCompetenza
                rrcd1.Update()
            End If
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        rrcd1.Close()

        ' Negative amounts are moved to the opposite column as positive values: a line with
        ' importodepositi −5 and importoprelievi 0 gets importoprelievi 5. Negatives are set to 0
        ' only after all four moves, so these statements must keep their order.
        TblInput = "update  " & NomeTemp & " set importoprelievi = importodepositi * -1 where importodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set importodepositi = importoprelievi * -1 where importoprelievi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set Europrelievi = Eurodepositi * -1 where Eurodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set Eurodepositi = Europrelievi * -1 where Europrelievi < 0"
        EseguiSqlComm(TblInput)

        ' Any negative still left after the moves is cleared, so no amount column holds a value
        ' below 0.
        TblInput = "update  " & NomeTemp & " set importodepositi =0 where importodepositi < 0"
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " set importoprelievi =0 where importoprelievi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set Eurodepositi =0  where Eurodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set Europrelievi =0  where Europrelievi < 0"
        EseguiSqlComm(TblInput)

        ' Every row of NomeTemp with both euro amounts at 0 is deleted, not only the VAT lines
        ' written above.
        EseguiSqlComm("delete  from  " & NomeTemp & " where EuroDepositi = 0 and EuroPrelievi = 0 ")

        ' Null deduction shares become 0, and each header value that is not null is written onto
        ' every row of NomeTemp.
        EseguiSqlComm("update  " & NomeTemp & " set QuotaDeduzione = 0 Where QuotaDeduzione IS NULL ")
        If Not IsNt(C_Pagamento) Then
            EseguiSqlComm("update " & NomeTemp & " set    idpagamento = " & C_Pagamento)
        End If
        If Not IsNt(C_SedeCompetenza) Then
            EseguiSqlComm("update " & NomeTemp & " set    idsedecompetenza = " & C_SedeCompetenza)
        End If
        If Not IsNt(C_SedeAmm) Then
            EseguiSqlComm("update " & NomeTemp & " set    idsedeamm = " & C_SedeAmm)
        End If
        If Not IsNt(C_ProgettoRendiconto) Then
            EseguiSqlComm("update " & NomeTemp & " set    idprogettorendiconto = " & C_ProgettoRendiconto)
        End If

        ' Amounts are rounded to cents once more after the moves and the new lines.
        TblInput = "update  " & NomeTemp & " set importodepositi =Round(importodepositi,2)"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set importoprelievi =Round(importoprelievi,2)"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set Eurodepositi =Round(Eurodepositi,2)"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set Europrelievi =Round(Europrelievi,2)"
        EseguiSqlComm(TblInput)

        If CheckBox1.CheckState = CheckState.Checked Then
            ' The error handler is set again before the reverse entries are written.
            On Error GoTo errore

            ' Each line tagged Tipo_Iva, Tipo_IvaPD or Tipo_IvaND is copied with deposits and
            ' withdrawals swapped and the fixed description 'IVA Assolta dalla PP AA', so every
            ' VAT line gets an opposite line that cancels it.
            sql = " INSERT INTO " & NomeTemp & "("
            sql = sql & vbCrLf & " NumeroTransazioneTemp, "
            sql = sql & vbCrLf & " NumeroTransazione, "
            sql = sql & vbCrLf & " DataTransazione, "
            sql = sql & vbCrLf & " IDConto, "
            sql = sql & vbCrLf & " IDContatto, "
            sql = sql & vbCrLf & " IdValuta, "
            sql = sql & vbCrLf & " ImportoDepositi , "
            sql = sql & vbCrLf & " ImportoPrelievi , "
            sql = sql & vbCrLf & " Description, "
            sql = sql & vbCrLf & " Ref_Nr, "
            sql = sql & vbCrLf & " EuroDepositi , "
            sql = sql & vbCrLf & " EuroPrelievi , "
            sql = sql & vbCrLf & " IdProgetto, "
            sql = sql & vbCrLf & " DataReport, "
            sql = sql & vbCrLf & " IdSede, "
            sql = sql & vbCrLf & " IdProgettoAdmin, "
            sql = sql & vbCrLf & " IdProgettoRendiconto, "
            sql = sql & vbCrLf & " idGruppo, "
            sql = sql & vbCrLf & " SezIva, "
            sql = sql & vbCrLf & " TipoIva, "
            sql = sql & vbCrLf & " NumeroFattura, "
            sql = sql & vbCrLf & " NumeroFatturaAcquisto, "
            sql = sql & vbCrLf & " DataFattura, "
            sql = sql & vbCrLf & " TraIva, "
            sql = sql & vbCrLf & " Aliquota, "
            sql = sql & vbCrLf & " QuotaDeduzione, "
            sql = sql & vbCrLf & " TassoCambio , "
            sql = sql & vbCrLf & " IdSedeCompetenza, "
            sql = sql & vbCrLf & " Correzione ,"
            sql = sql & vbCrLf & " spunta,"
            sql = sql & vbCrLf & " definito,"
            sql = sql & vbCrLf & " IdSedeAmm, "
            sql = sql & vbCrLf & " idpagamento , "
            sql = sql & vbCrLf & " Badge "
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & "SELECT "
            sql = sql & vbCrLf & " NumeroTransazioneTemp, "
            sql = sql & vbCrLf & " NumeroTransazione, "
            sql = sql & vbCrLf & " DataTransazione, "
            sql = sql & vbCrLf & " IDConto, "
            sql = sql & vbCrLf & " IDContatto, "
            sql = sql & vbCrLf & " IdValuta, "
            sql = sql & vbCrLf & " Round(ImportoPrelievi,2) , "
            sql = sql & vbCrLf & " Round(ImportoDepositi,2) , "
            sql = sql & vbCrLf & " 'IVA Assolta dalla PP AA' AS Description, "
            sql = sql & vbCrLf & " Ref_Nr, "
            sql = sql & vbCrLf & " Round(EuroPrelievi,2) , "
            sql = sql & vbCrLf & " Round(EuroDepositi,2) , "
            sql = sql & vbCrLf & " IdProgetto, "
            sql = sql & vbCrLf & " DataReport, "
            sql = sql & vbCrLf & " IdSede, "
            sql = sql & vbCrLf & " IdProgettoAdmin, "
            sql = sql & vbCrLf & " IdProgettoRendiconto, "
            sql = sql & vbCrLf & " idGruppo, "
            sql = sql & vbCrLf & " SezIva, "
            sql = sql & vbCrLf & " TipoIva, "
            sql = sql & vbCrLf & " NumeroFattura, "
            sql = sql & vbCrLf & " NumeroFatturaAcquisto, "
            sql = sql & vbCrLf & " DataFattura, "
            sql = sql & vbCrLf & " TraIva, "
            sql = sql & vbCrLf & " Aliquota, "
            sql = sql & vbCrLf & " QuotaDeduzione, "
            sql = sql & vbCrLf & " TassoCambio , "
            sql = sql & vbCrLf & " IdSedeCompetenza, "
            sql = sql & vbCrLf & " Correzione ,"
            sql = sql & vbCrLf & " spunta,"
            sql = sql & vbCrLf & " definito,"
            sql = sql & vbCrLf & " IdSedeAmm, "
            sql = sql & vbCrLf & " idpagamento , "
            sql = sql & vbCrLf & " Badge "
            sql = sql & vbCrLf & " FROM " & NomeTemp
            sql = sql & vbCrLf & " where (TraIva =" & Tipo_Iva
            sql = sql & vbCrLf & " OR TraIva =" & Tipo_IvaPD
            sql = sql & vbCrLf & " Or TraIva =" & Tipo_IvaND & ")"
            cn.Execute(sql)
        End If
        Exit Sub
errore:
        ' The error message is shown and execution resumes after the statement that failed,
        ' keeping whatever state that step left behind.
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Class
