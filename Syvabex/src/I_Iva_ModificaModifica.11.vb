' Rebuilds the VAT lines of one transaction kept in the temporary table NomeTemp. Old VAT lines
' are deleted first. The remaining lines of treatment types 2, 6 and 7 are summed per rate into
' NomeTempTotali, and the tax on each sum is computed there. Each total then adds a deductible
' line on the VAT account read from ivaTabellaContiUtili and, when only part is deductible, a
' non-deductible line on the total's own account. NomeTemp is then sign-normalised, stamped with
' header values from shared state (cn, tipoiva, the C_ values), stripped of zero rows and
' optionally mirrored.
Imports ADODB
Imports System.Data.OleDb
Partial Friend Class I_Iva_ModificaModifica
    Inherits System.Windows.Forms.Form

    Private Sub CaricaIva()
        ' Every failing statement until the next On Error shows its message and execution resumes
        ' at the following statement, so a failure does not stop the rebuild.
        On Error GoTo errore
        ' VAT lines of all three treatments (full, partly deductible, non-deductible) are removed
        ' first, so a rerun recomputes them from the remaining lines instead of adding a second
        ' set.
        cn.Execute("delete from " & NomeTemp & " where TraIva =" & Funzione_Iva.Tipo_Iva)
        cn.Execute("delete from " & NomeTemp & " where TraIva =" & Funzione_Iva.Tipo_IvaPD)
        cn.Execute("delete from " & NomeTemp & " where TraIva =" & Funzione_Iva.Tipo_IvaND)
        ' The totals table is emptied so the INSERT below and both recordset loops see only this
        ' run's sums.
        cn.Execute("delete from " & NomeTempTotali)
        ' Amounts are rounded before summing so the per-rate totals add up the same two-decimal
        ' values that are shown.
        TblInput = "update  " & NomeTemp & " set importodepositi =Round(importodepositi,2)"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set importoprelievi =Round(importoprelievi,2)"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set Eurodepositi =Round(Eurodepositi,2)"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set Europrelievi =Round(Europrelievi,2)"
        EseguiSqlComm(TblInput)
        ' For A and VR the net base is deposits minus withdrawals; for V, AR and RA it is the
        ' reverse. Any other tipoiva, VD included, inserts nothing, so both loops below find no
        ' rows.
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
            ' INSERT … SELECT maps columns by position, so this net sum is stored in Imponibile;
            ' the IvaEuro alias has no effect on where it goes.
            sql = sql & vbCrLf & " (Sum(EuroDepositi)-Sum(EuroPrelievi)) AS IvaEuro, "
            sql = sql & NomeTemp & " .IDConto, "
            sql = sql & NomeTemp & " .TipoIva,"
            sql = sql & NomeTemp & " .TraIva"
            sql = sql + vbCrLf & " FROM (" & NomeTemp & "  INNER JOIN IvaTrattamento ON " & NomeTemp & " .TraIva = IvaTrattamento.IdAutoNumber) INNER JOIN IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & NomeTemp & " .Aliquota, "
            sql = sql & NomeTemp & " .QuotaDeduzione, "
            sql = sql & NomeTemp & " .IDConto, "
            ' Only this branch also groups by idsedecompetenza, so lines that differ in that
            ' column yield separate totals here but are merged in the V/AR/RA branch.
            sql = sql & NomeTemp & " .idsedecompetenza, "
            sql = sql & NomeTemp & " .TipoIva, "
            sql = sql & NomeTemp & " .TraIva, "
            sql = sql & vbCrLf & " IvaTipoTrattamento.Tipo"
            ' HAVING keeps only groups whose treatment type is 2, 6 or 7; lines of other
            ' treatments never reach the totals.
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
            sql = sql + vbCrLf & " FROM (" & NomeTemp & "  INNER JOIN IvaTrattamento ON " & NomeTemp & " .TraIva = IvaTrattamento.IdAutoNumber) INNER JOIN IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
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
        ' A keyset cursor with pessimistic locking lets each row be edited and written back in
        ' place with Update.
        rrcd1.Open("Select * from " & NomeTempTotali, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While Not rrcd1.EOF
            ' Rows missing a rate or a base are left without tax, description or Sigla.
            If Not IsNt(rrcd1.Fields("Aliquota").Value) And Not IsNt(rrcd1.Fields("Imponibile").Value) Then
                ' The tax is Imponibile × Aliquota / 100 in Decimal, rounded to 2 decimals with
                ' halves going up: 12.25 at 22 gives 2.695, which rounds to 2.70.
                rrcd1.Fields("IvaEuro").Value = CDec(rrcd1.Fields("Imponibile").Value) * CDec(rrcd1.Fields("Aliquota").Value) / 100
                rrcd1.Fields("IvaEuro").Value = Math.Round(CDec(rrcd1.Fields("IvaEuro").Value), 2, MidpointRounding.AwayFromZero)
                ' With rate 22 the Sigla becomes "IVA22" and the description "IVA al 22%".
                rrcd1.Fields("Sigla").Value = "IVA" & rrcd1.Fields("Aliquota").Value
                rrcd1.Fields("descrizione").Value = "IVA al " & rrcd1.Fields("Aliquota").Value & "%"
                rrcd1.Update()
            End If
            rrcd1.MoveNext()
        Loop
        rrcd1.Close()
        IdContoiva = 0
        TblInput = "SELECT idconto, idconto1 FROM ivaTabellaContiUtili"
        ' For RA neither condition applies, so the query has no filter and the first row returned
        ' is used.
        If tipoiva = "A" Or tipoiva = "AR" Then
            TblInput = TblInput & " where id = 1"
        End If
        If tipoiva = "V" Or tipoiva = "VR" Or tipoiva = "VD" Then
            TblInput = TblInput & " where id = 2"
        End If
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Only idconto is read; this account receives the deductible VAT line built below.
        IdContoiva = rrcd0.Fields("idconto").Value
        rrcd0.Close()
        TblInput = "Select * from " & NomeTempTotali
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        TblInput = "select * from  " & NomeTemp & " "
        ' Opened on all of NomeTemp only so new lines can be added with AddNew; existing rows are
        ' not read.
        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        Do While Not rrcd0.EOF
            Calcolo_Iva = 0
            Calcolo_Iva_Deducibile = 0
            Calcolo_Iva = rrcd0.Fields("IvaEuro").Value
            ' IvaEuro was already rounded to two decimals in the previous loop, so this round
            ' normally leaves it unchanged.
            Calcolo_Iva = Math.Round(Calcolo_Iva, 2)
            Dim QuotaDeduzione As Double = 0
            ' A null quota counts as 0, so the whole tax becomes non-deductible.
            If Not IsNt(rrcd0.Fields("QuotaDeduzione").Value) Then
                QuotaDeduzione = rrcd0.Fields("QuotaDeduzione").Value
            End If
            ' Example: tax 2.70 at quota 40 gives 2.70 × 40 / 100 = 1.08 deductible, leaving 1.62
            ' for the non-deductible line.
            Calcolo_Iva_Deducibile = CDbl(Math.Round(Calcolo_Iva * (QuotaDeduzione) / 100, 2))
            ' Any quota above 99 makes the deductible part exactly equal to the tax, so the
            ' non-deductible line below is skipped.
            If QuotaDeduzione > 99 Then
                Calcolo_Iva_Deducibile = Calcolo_Iva
            End If
            If IsNt(Calcolo_Iva_Deducibile) = True Then GoTo rileva
            ' The deductible line is added even when its amount is 0 (quota 0); such rows are
            ' removed later by the delete of zero rows.
            rrcd1.AddNew()
            rrcd1.Fields("idsede").Value = Sede_Passaggio
            rrcd1.Fields("dataTransazione").Value = Data.Text
            rrcd1.Fields("idconto").Value = IdContoiva
            rrcd1.Fields("IdGruppo").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)
            ' From here, failing statements are skipped silently instead of being reported, until
            ' the handler is reset inside the CheckBox1 branch.
            On Error Resume Next
            DescrizioneRiga.Text = "Iva " & tipoiva & "  " & rrcd0.Fields("Aliquota").Value & " %"
            ' Descriptions up to 60 characters are stored whole; longer ones are cut to their
            ' first 60.
            If Len(DescrizioneRiga.Text) < 61 Then rrcd1.Fields("Description").Value = DescrizioneRiga.Text
            If Len(DescrizioneRiga.Text) > 60 Then rrcd1.Fields("Description").Value = Mid(DescrizioneRiga.Text, 1, 60)
            rrcd1.Fields("Ref_Nr").Value = ""
            rrcd1.Fields("DataReport").Value = Data_report.Text
            ' The same constant is the threshold in the project check after the loop.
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
            ' Fields of a newly added row can be null, and adding to null would give null, so they
            ' are zeroed before the tax is added.
            If IsNt(rrcd1.Fields("europrelievi").Value) = True Then rrcd1.Fields("europrelievi").Value = 0
            If IsNt(rrcd1.Fields("eurodepositi").Value) = True Then rrcd1.Fields("eurodepositi").Value = 0
            If IsNt(rrcd1.Fields("importoprelievi").Value) = True Then rrcd1.Fields("importoprelievi").Value = 0
            If IsNt(rrcd1.Fields("importodepositi").Value) = True Then rrcd1.Fields("importodepositi").Value = 0
            ' V, AR and VD put the tax on the withdrawals side; every other type puts it on
            ' deposits, with the opposite side zeroed.
            If tipoiva = "V" Or tipoiva = "AR" Or tipoiva = "VD" Then
                rrcd1.Fields("europrelievi").Value = rrcd1.Fields("europrelievi").Value + Calcolo_Iva_Deducibile
                ' When the currency id is above 1001 and a rate is entered, the currency amount is
                ' the euro amount divided by the rate: 100.00 at 1.25 gives 80.00. Otherwise the
                ' two are equal.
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
            ' Equality means the whole tax was deductible, so the line is marked Tipo_Iva; a
            ' partial share is marked Tipo_IvaPD.
            If Calcolo_Iva_Deducibile = Calcolo_Iva Then
                rrcd1.Fields("TraIva").Value = Funzione_Iva.Tipo_Iva
            Else
                rrcd1.Fields("TraIva").Value = Funzione_Iva.Tipo_IvaPD
            End If
            rrcd1.Fields("Aliquota").Value = rrcd0.Fields("Aliquota").Value
            rrcd1.Fields("QuotaDeduzione").Value = QuotaDeduzione
            rrcd1.Fields("TassoCambio").Value = TassoCambio.Text
            rrcd1.Update()
' Reached after the deductible line or directly when that amount is null; the non-deductible line
' follows.
rileva:
            ' A fully deductible tax leaves no remainder, so no non-deductible line is written.
            If Calcolo_Iva_Deducibile = Calcolo_Iva Then GoTo sta
            rrcd1.AddNew()
            rrcd1.Fields("idsede").Value = Sede_Passaggio
            rrcd1.Fields("dataTransazione").Value = Data.Text
            ' The non-deductible share is charged to the total's own account, not to the VAT
            ' account used above.
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("IdGruppo").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)
            DescrizioneRiga.Text = "Iva " & tipoiva & " " & rrcd0.Fields("Aliquota").Value & " %"
            If Len(DescrizioneRiga.Text) < 61 Then rrcd1.Fields("Description").Value = DescrizioneRiga.Text
            If Len(DescrizioneRiga.Text) > 60 Then rrcd1.Fields("Description").Value = Mid(DescrizioneRiga.Text, 1, 60)
            rrcd1.Fields("Ref_Nr").Value = ""
            rrcd1.Fields("DataReport").Value = Data_report.Text
            rrcd1.Fields("idprogetto").Value = 10000001
            rrcd1.Fields("idContatto").Value = 0
            rrcd1.Fields("IdValuta").Value = C_Valuta
            rrcd1.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            rrcd1.Fields("SezIva").Value = Sezionale_Iva
            rrcd1.Fields("tipoiva").Value = rrcd0.Fields("tipoiva").Value
            ' This invoice number differs from the 0 used on the deductible line, but both are
            ' overwritten when numerofattura is set from C_fattura after the loop.
            rrcd1.Fields("NumeroFattura").Value = NrFattura.Text
            If Not IsNt(NumeroFattura.Text) Then
                rrcd1.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
            End If
            rrcd1.Fields("DataFattura").Value = DataFattura.Text
            If IsNt(rrcd1.Fields("europrelievi").Value) = True Then rrcd1.Fields("europrelievi").Value = 0
            If IsNt(rrcd1.Fields("eurodepositi").Value) = True Then rrcd1.Fields("eurodepositi").Value = 0
            If tipoiva = "V" Or tipoiva = "AR" Or tipoiva = "VD" Then
                ' The amount is the non-deductible remainder, tax minus deductible part: 2.70 −
                ' 1.08 = 1.62 in the earlier example.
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
            rrcd1.Fields("TraIva").Value = Funzione_Iva.Tipo_IvaND
            rrcd1.Fields("Aliquota").Value = rrcd0.Fields("Aliquota").Value
            rrcd1.Fields("QuotaDeduzione").Value = QuotaDeduzione
            rrcd1.Fields("TassoCambio").Value = TassoCambio.Text
            ' This value is overwritten by the update from C_SedeCompetenza after the loop
            ' whenever that value is not null.
            rrcd1.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd1.Update()
sta:
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        rrcd1.Close()
        TblInput = "update  " & NomeTemp & " set QuotaDeduzione = 0   where QuotaDeduzione IS NULL"
        EseguiSqlComm(TblInput)
        ' A negative deposit is moved to withdrawals as a positive value, then the negative
        ' original is cleared to 0 below. Example: deposit −5, withdrawal 0 becomes deposit 0,
        ' withdrawal 5.
        TblInput = "update  " & NomeTemp & " set importoprelievi = importodepositi * -1 where importodepositi < 0"
        EseguiSqlComm(TblInput)
        ' The step above has already made those withdrawals positive, so this pass changes only
        ' rows whose withdrawal was negative to begin with.
        TblInput = "update  " & NomeTemp & " set importodepositi = importoprelievi * -1 where importoprelievi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set europrelievi = eurodepositi * -1 where eurodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set eurodepositi = europrelievi * -1 where europrelievi < 0"
        EseguiSqlComm(TblInput)
        ' These four zeroing passes must run after the moves above, or the negative amounts would
        ' be lost instead of transferred.
        TblInput = "update  " & NomeTemp & " set importodepositi =0 where importodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set importoprelievi =0 where importoprelievi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set eurodepositi =0  where eurodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set europrelievi =0  where europrelievi < 0"
        EseguiSqlComm(TblInput)
        ' Only project ids above 10000001 replace the competence site with the project's own site;
        ' it is then written to every line just below.
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
        End If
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
        ' Every line of the transaction, the new VAT lines included, takes the same invoice
        ' number.
        EseguiSqlComm("Update " & NomeTemp & " set numerofattura = " & C_fattura)
        If tipoiva = "V" Then
            ' For sales, lines with traiva 1 or above 97 get a fixed invoice description; credit
            ' notes (VR) get their own text below.
            EseguiSqlComm("Update " & NomeTemp & " set Description = 'Invoice N. " & C_fattura & "' where traiva = 1 or traiva > 97")
            EseguiSqlComm("Update " & NomeTemp & " set NumerofatturaAcquisto =" & C_fattura)
        End If
        If tipoiva = "VR" Then
            EseguiSqlComm("Update " & NomeTemp & " set Description = 'Credit Note " & C_fattura & "' where traiva = 1 or traiva > 97")
            EseguiSqlComm("Update " & NomeTemp & " set NumerofatturaAcquisto = " & C_fattura)
        End If
        EseguiSqlComm("Update " & NomeTemp & " set NumeroTransazione = " & N_transizione)
        EseguiSqlComm("Update " & NomeTemp & " set IdSede = " & Sede_Passaggio)
        ' Drops lines with no euro amount on either side, such as a deductible line built from a
        ' quota of 0.
        EseguiSqlComm("delete  from  " & NomeTemp & " where EuroDepositi = 0 and EuroPrelievi = 0 ")
        EseguiSqlComm("update  " & NomeTemp & " set QuotaDeduzione = 0 Where QuotaDeduzione IS NULL ")
        ' Rounding is repeated because divisions by the exchange rate and the sign moves ran after
        ' the first rounding.
        TblInput = "update  " & NomeTemp & " set importodepositi =Round(importodepositi,2)"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set importoprelievi =Round(importoprelievi,2)"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set Eurodepositi =Round(Eurodepositi,2)"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set Europrelievi =Round(Europrelievi,2)"
        EseguiSqlComm(TblInput)
        ' When checked, every VAT line is copied with deposits and withdrawals swapped: a line
        ' with EuroPrelievi 2.70 gets a copy with EuroDepositi 2.70. This offsets it in the same
        ' transaction.
        If CheckBox1.CheckState = CheckState.Checked Then
            On Error GoTo errore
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
            ' The copies take this fixed description; all other columns are copied unchanged.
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
            ' Only the three VAT treatments are mirrored; the other lines of the transaction are
            ' not copied.
            sql = sql & vbCrLf & " where (TraIva =" & Funzione_Iva.Tipo_Iva
            sql = sql & vbCrLf & " OR TraIva =" & Funzione_Iva.Tipo_IvaPD
            sql = sql & vbCrLf & " Or TraIva =" & Funzione_Iva.Tipo_IvaND & ")"
            cn.Execute(sql)
        End If
        ' Leaving here keeps normal flow from falling into the error handler.
        Exit Sub
errore:
        MsgBox(Err.Description)
        ' After the message, execution continues with the statement after the one that failed, so
        ' the rest of the rebuild still runs.
        Resume Next
    End Sub
End Class
