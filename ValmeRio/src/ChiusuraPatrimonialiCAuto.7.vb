' Rebuilds the working table named by NomeTabella with the year-to-date balances of accounts whose
' mastro is 2 or 3, as of the date typed in Data. It first calls CreaViewConta, then runs one
' grouped query on partitadoppia and copies each result row into the table through a second
' recordset. Follow-up SQL statements then fill in defaults, delete rows and recompute the spunta
' flag. The form-level sql, DataComodo, rrcd0, rrcd1 and cn are shared with other routines. Any
' runtime error shows its message and execution resumes at the next statement, so later steps
' still run after a failure.
Imports ADODB

Partial Class ChiusuraPatrimonialiCAuto
    Inherits Form


    Private Sub CaricaChiusureOLD()
        'Old prima 15 05 2012
        Dim PosizioneBarra As Decimal, PassiBarra As Double
        ' Leaves before the confirmation prompt and before any table is touched when IsNt is true
        ' for the date text.
        If IsNt(Data.Text) Then Exit Sub
        If MsgBox(S_Ricalcolo, vbYesNo + vbQuestion) = vbNo Then Exit Sub
        ' C_Sede is set to 0 here so that CreaViewConta always receives a value.
        If IsNt(C_Sede) Then C_Sede = 0
        ' The range for CreaViewConta runs from 1 January of the year after F_DataBilancio to
        ' Data, e.g. F_DataBilancio 31/12/2011 and Data 30/06/2012 give 01/01/2012 to 30/06/2012.
        Call CreaViewConta(DateSerial(Year(F_DataBilancio) + 1, 1, 1), CDate(Data.Text), C_Sede)
        ' Groups postings by group, account, contact, badge, currency, the two site ids and
        ' reporting project, and sums the net currency and euro movements per key.
        sql = " SELECT"
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.Badge, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto, "

        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi)  AS [SaldoValuta], "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS [SaldoEuro] "
        ' DValuta is the constant 0, so the branch that reads it further down always writes
        ' AValuta = 0 * -1 = 0.
        sql = sql & vbCrLf & ",0 AS [DValuta]"

        sql = sql & vbCrLf & " from partitadoppia  inner join conti C on c.idconto= partitadoppia.idconto"

        sql = sql & vbCrLf & " where "


        ' The range starts on 1 January of the year of Data. Rebuilding the end date with
        ' DateSerial drops any time part, so 15/03/2012 gives between 01/01/2012 and 15/03/2012.
        DataComodo = DateSerial(Year(CDate(Data.Text)), 1, 1)

        sql = sql & vbCrLf & " datatransazione between " & StringaData(DataComodo)

        DataComodo = DateSerial(Year(CDate(Data.Text)), Month(CDate(Data.Text)), Day(CDate(Data.Text)))


        sql = sql & vbCrLf & " and " & StringaData(DataComodo)

        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idsedecompetenza = " & C_Sede
        End If
        sql = sql & vbCrLf & " and c.idmastro between 2 and 3"
        If Not IsNt(C_Conto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " partitadoppia.IDConto = " & C_Conto
        End If
        ' With Check1 ticked, postings of reporting project 10000001 are left out of the sums.
        If Check1.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and not partitadoppia.IdProgettorendiconto = 10000001"
        End If
        ' For a date before F_DataBilancio, every posting whose transaction (same
        ' NumeroTransazione and idsede) also has a line on Id_contoChiusuraP or Id_contoChiusuraE
        ' is excluded. The sums then do not include those closing transactions.
        If CDate(Data.Text) < F_DataBilancio() Then
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE
            sql = sql & vbCrLf & " )))  "
        End If



        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.Badge, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto "

        ' Keeps a key only when its currency balance or its euro balance is non-zero.
        sql = sql & vbCrLf & " having "
        sql = sql & vbCrLf & " (SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) <>0  "
        sql = sql & vbCrLf & " or SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)<>0"
        sql = sql & vbCrLf & " )"

        sql = sql & vbCrLf & " order BY "
        sql = sql & vbCrLf & " partitadoppia.IDConto "


        Cursor = Cursors.AppStarting
        ' Errors while closing the previous recordsets are ignored, and the handler is reinstalled
        ' before the real work.
        On Error Resume Next
        Call Close_rrcd()

        On Error GoTo ero_ModificaConta
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' The working table is emptied after the query has been opened and before rrcd1 opens the
        ' same table for appending.
        EseguiSqlComm("delete from " & NomeTabella)
        rrcd1.Open(NomeTabella, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ' MoveLast comes before RecordCount so the keyset count is populated. The step per row
            ' is Maximum / count, e.g. 100 / 40 = 2.5.
            rrcd0.MoveLast()
            PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
            PosizioneBarra = 0
            rrcd0.MoveFirst()
            ProgressBar1.Visible = True
        Else
            ' With no rows, the emptied table is left as it is: totals and layout are refreshed,
            ' the recordsets are closed and the routine exits.
            Cursor = Cursors.Default
            CalcolaTotali()

            Ridimensiona()
            Call Close_rrcd()
            Exit Sub
        End If
        On Error GoTo ero_ModificaConta
        Do While Not rrcd0.EOF
            Label8.Text = rrcd0.Fields("idconto").Value
            With rrcd1
                .AddNew()
                ' Each numeric column is zeroed first. Columns that the source row may not fill
                ' then keep 0, such as idContatto when it is null. Badge is written only when
                ' F_UsaBadge is true for the account.
                .Fields("IdGruppo").Value = 0
                .Fields("idconto").Value = 0
                .Fields("idContatto").Value = 0
                .Fields("IdValuta").Value = 0
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                .Fields("idprogetto").Value = 0
                .Fields("Spunta").Value = 0
                .Fields("idprogettorendiconto").Value = 0
                .Fields("IdSedeCompetenza").Value = 0
                .Fields("IdSedeAmm").Value = 0
                .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                If F_UsaBadge(.Fields("idconto").Value) Then
                    .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                End If
                If Not IsNt(rrcd0.Fields("idContatto").Value) Then
                    .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                End If
                .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

                ' idprogetto comes from Progetto_Collegato for the account, not from the query.
                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

                ' The day after F_DataBilancio is used here; DateSerial rolls the overflowing day,
                ' e.g. 31/12/2011 gives 01/01/2012. This start and Data bound the counts and
                ' minimums below, and the counts drive the delete further down.
                DataComodo = DateSerial(Year(F_DataBilancio), Month(F_DataBilancio), Day(F_DataBilancio) + 1)


                .Fields("C_Valuta").Value = F_CountidContoValute(DataComodo, CDate(Data.Text), .Fields("IdValuta").Value, .Fields("idconto").Value, .Fields("idContatto").Value)


                .Fields("min_Valuta").Value = F_MinValuteidConto(DataComodo, CDate(Data.Text), .Fields("IdValuta").Value, .Fields("idconto").Value, .Fields("idContatto").Value)



                .Fields("C_Progetto").Value = F_CountidContoProgetti(DataComodo, CDate(Data.Text), .Fields("idprogettorendiconto").Value, .Fields("idconto").Value, .Fields("idContatto").Value)
                .Fields("min_progetto").Value = F_MinProgettiIdConto(DataComodo, CDate(Data.Text), .Fields("idprogettorendiconto").Value, .Fields("idconto").Value, .Fields("idContatto").Value)


                .Fields("C_Comp").Value = F_CountidContoComp(DataComodo, CDate(Data.Text), .Fields("IdSedeCompetenza").Value, .Fields("idconto").Value, .Fields("idContatto").Value)
                .Fields("min_comp").Value = F_MinCompidConto(DataComodo, CDate(Data.Text), .Fields("IdSedeCompetenza").Value, .Fields("idconto").Value, .Fields("idContatto").Value)
                .Fields("C_Amm").Value = F_CountidContoAmm(DataComodo, CDate(Data.Text), .Fields("IdSedeAmm").Value, .Fields("idconto").Value, .Fields("idContatto").Value)
                .Fields("Min_Amm").Value = F_MinAmmidConto(DataComodo, CDate(Data.Text), .Fields("IdSedeAmm").Value, .Fields("idconto").Value, .Fields("idContatto").Value)

                ' The signed balance is split into two non-negative columns. A positive value goes
                ' to depositi; zero or negative goes to prelievi as its opposite, e.g. -250 gives
                ' prelievi 250 while depositi stays 0.
                If rrcd0.Fields("saldoValuta").Value > 0 Then
                    .Fields("importodepositi").Value = rrcd0.Fields("saldoValuta").Value
                Else
                    .Fields("importoprelievi").Value = rrcd0.Fields("saldoValuta").Value * -1
                End If

                If rrcd0.Fields("saldoeuro").Value > 0 Then
                    .Fields("eurodepositi").Value = rrcd0.Fields("saldoeuro").Value
                Else
                    .Fields("europrelievi").Value = rrcd0.Fields("saldoeuro").Value * -1
                End If

                If rrcd0.Fields("DValuta").Value > 0 Then
                    .Fields("DValuta").Value = rrcd0.Fields("DValuta").Value
                Else
                    .Fields("AValuta").Value = rrcd0.Fields("DValuta").Value * -1
                End If
                .Update()
            End With
            ' The bar position wraps to 0 instead of passing Maximum, so ProgressBar1.Value stays
            ' in range.
            If CDbl(PosizioneBarra) + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra = CDbl(PosizioneBarra) + PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        rrcd1.Close()
        Label8.Text = ""
        ProgressBar1.Visible = False
        ' After the load, null contacts become 0, zero or null minimums receive fixed defaults,
        ' and null DValuta and AValuta become 0.
        sql = "update  " & NomeTabella & " set idcontatto = 0 where"
        sql = sql & vbCrLf & " idcontatto is null "
        EseguiSqlComm(sql)

        sql = "update  " & NomeTabella & " set Min_Comp = 1 where Min_Comp = 0 or Min_Comp is null"
        EseguiSqlComm(sql)

        sql = "update  " & NomeTabella & " set Min_Progetto = 10000001 where Min_Progetto = 0 or Min_Progetto is null"
        EseguiSqlComm(sql)

        sql = "update  " & NomeTabella & " set Min_Valuta = 1001 where Min_Valuta = 0 or Min_Valuta is null"
        EseguiSqlComm(sql)

        sql = "update  " & NomeTabella & " set DValuta = 0 where DValuta  is null"
        EseguiSqlComm(sql)
        sql = "update  " & NomeTabella & " set AValuta = 0 where AValuta  is null"
        EseguiSqlComm(sql)


        ' Clears spunta, then sets it on every row whose idConto and idContatto pair occurs more
        ' than once in the table.
        sql = "update " & NomeTabella & " set spunta = 0 "
        EseguiSqlComm(sql)

        sql = "update " & NomeTabella & " set spunta = 1 "
        sql = sql & vbCrLf & " where exists ("
        sql = sql & vbCrLf & " Select Count(idConto) as Conta from " & NomeTabella & " P "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " P.idConto =" & NomeTabella & ".idConto  " & " and P.idcontatto =" & NomeTabella & ".idContatto"
        sql = sql & vbCrLf & " group by idConto"
        sql = sql & vbCrLf & " having Count(idConto)> 1 "
        sql = sql & vbCrLf & " ) "
        EseguiSqlComm(sql)

        ProgressBar1.Visible = False
        ' A row is deleted only when all four counts equal 1. A count of 2 in any of them keeps
        ' the row.
        sql = "delete from " & NomeTabella
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  C_Valuta = 1"
        sql = sql & vbCrLf & " and  C_Progetto = 1"
        sql = sql & vbCrLf & " and  C_comp = 1"
        sql = sql & vbCrLf & " and  C_amm = 1"
        EseguiSqlComm(sql)

        ' Removes rows whose net currency and net euro amounts are both zero.
        sql = "delete from " & NomeTabella
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  (ImportoDepositi -  ImportoPrelievi) =0"
        sql = sql & vbCrLf & " and  (EuroDepositi - EuroPrelievi) =0"
        EseguiSqlComm(sql)

        On Error GoTo ero_ModificaConta

        ' spunta is cleared again, so the duplicate flag set above is discarded. Rows are then
        ' flagged when their account and contact pair nets to zero in euro over the whole table.
        sql = "Update " & NomeTabella
        sql = sql & vbCrLf & " set spunta = 0 "
        EseguiSqlComm(sql)

        sql = "Update " & NomeTabella
        sql = sql & vbCrLf & " set spunta = 1 "
        sql = sql & vbCrLf & " where exists ("
        sql = sql & vbCrLf & " Select idconto, idcontatto from " & NomeTabella & " P "
        sql = sql & vbCrLf & " where "
        sql = sql & NomeTabella & ".idConto = p.idConto   and P.idcontatto =" & NomeTabella & ".idContatto "
        sql = sql & vbCrLf & " group by p.idConto, IdContatto"
        sql = sql & vbCrLf & " having  Sum(p.EuroDepositi - p.EuroPrelievi)=0 "
        sql = sql & vbCrLf & " ) "
        EseguiSqlComm(sql)


        ' Same test, narrowed to rows that also share the reporting project. This and the
        ' following updates only set flags and never clear them.
        sql = "Update " & NomeTabella
        sql = sql & vbCrLf & " set spunta = 1 "
        sql = sql & vbCrLf & " where exists ("
        sql = sql & vbCrLf & " Select idconto, idcontatto from " & NomeTabella & " P "
        sql = sql & vbCrLf & " where "
        sql = sql & NomeTabella & ".idConto = p.idConto   and P.idcontatto =" & NomeTabella & ".idContatto "
        sql = sql & vbCrLf & " AND idprogettorendiconto = " & NomeTabella & ".idprogettorendiconto"
        sql = sql & vbCrLf & " group by p.idConto, IdContatto, idprogettorendiconto"
        sql = sql & vbCrLf & " having  Sum(p.EuroDepositi - p.EuroPrelievi)=0 "
        sql = sql & vbCrLf & " ) "
        EseguiSqlComm(sql)

        ' Flags rows whose contact and site of competence have a zero euro balance in
        ' Saldisedecontatti, limited to C_Sede when IsNt is false for it.
        sql = "update " & NomeTabella & " set spunta = 1 where "
        sql = sql & vbCrLf & " exists (select Euro from Saldisedecontatti"
        sql = sql & vbCrLf & " where idcontatto = " & NomeTabella & ".idcontatto"
        sql = sql & vbCrLf & " AND idsedecompetenza = " & NomeTabella & ".idsedecompetenza"
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " AND idsedecompetenza = " & C_Sede
        End If
        sql = sql & vbCrLf & " and euro = 0) "
        EseguiSqlComm(sql)

        ' Flags rows with a contact whose project balance for that contact is zero in
        ' Saldiprogetticontatti.
        sql = "update " & NomeTabella & " set spunta = 1 where "
        sql = sql & vbCrLf & " exists (select idprogettorendiconto from Saldiprogetticontatti"
        sql = sql & vbCrLf & " where  idcontatto = " & NomeTabella & ".idcontatto"
        sql = sql & vbCrLf & " AND idprogettorendiconto = " & NomeTabella & ".idprogettorendiconto"
        sql = sql & vbCrLf & " AND idcontatto > 0"
        sql = sql & vbCrLf & " and euro = 0) "
        EseguiSqlComm(sql)

        ' Same check for rows without a contact, matched on account and project where idcontatto =
        ' 0.
        sql = "update " & NomeTabella & " set spunta = 1 where "
        sql = sql & vbCrLf & " exists (select idprogettorendiconto from Saldiprogetticontatti"
        sql = sql & vbCrLf & " where idconto = " & NomeTabella & ".idconto"
        sql = sql & vbCrLf & " AND idprogettorendiconto = " & NomeTabella & ".idprogettorendiconto"
        sql = sql & vbCrLf & " AND idcontatto = 0"
        sql = sql & vbCrLf & " and euro = 0) "
        EseguiSqlComm(sql)

        ' Flags rows whose account, badge and project net to zero in euro. The HAVING clause
        ' excludes null badges, so rows without a badge are never flagged here.
        sql = "update " & NomeTabella & " set spunta = 1 "
        sql = sql & vbCrLf & " where exists ("
        sql = sql & vbCrLf & " Select Sum(p.EuroDepositi - p.EuroPrelievi) as SaldoEuro from " & NomeTabella & " P "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idConto = " & NomeTabella & ".idConto   "
        sql = sql & vbCrLf & " and badge =" & NomeTabella & ".badge"
        sql = sql & vbCrLf & " and idprogettorendiconto=" & NomeTabella & ".idprogettorendiconto"
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " AND idsedecompetenza = " & C_Sede
        End If

        sql = sql & vbCrLf & " group by idConto, IdContatto, Badge"
        sql = sql & vbCrLf & " having  Sum(p.EuroDepositi - p.EuroPrelievi)=0   and not badge is null"
        sql = sql & vbCrLf & " ) "
        EseguiSqlComm(sql)

        Cursor = Cursors.Default
        Exit Sub
ero_ModificaConta:
        ' Shows the error text, then continues with the statement after the one that failed.
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Class
