' Rebuilds the rows of the table named by NomeTabella with contact balances up to the date typed
' in Data.Text. After the user confirms, CaricaChiusureNew calls CreaViewConta, inserts net
' balances from partitadoppia grouped by account, currency, project and branch, then fills
' per-contact counts and minimum identifiers from grouping views and partitadoppia. It then
' applies defaults, deletes rows whose contact has a single value in every counted dimension or a
' zero net, and sets Spunta from totals and the Saldi views. Every step builds its statement in
' the shared sql string and shares one errori handler, which logs the failing statement and
' carries on.
Partial Class ChiusuraDebitoriCAuto
    Inherits System.Windows.Forms.Form

    Private Sub CaricaChiusureNew()
        ' Exits when IsNt is True for Data.Text, because every later query converts that text with
        ' CDate or StringaData.
        If IsNt(Data.Text) = True Then Exit Sub
        ' Answering No to the S_Ricalcolo prompt leaves the table untouched, since nothing has run
        ' yet.
        If MsgBox(S_Ricalcolo, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = vbNo Then
            Exit Sub
        End If
        ' DallaData is 1 January of the year after F_DataBilancio, so a balance date in year N
        ' gives 1 January of N+1; it reaches only CreaViewConta, and the INSERT below uses its own
        ' range.
        Dim DallaData As Date = DateSerial(Year(F_DataBilancio) + 1, 1, 1)

        Dim AllaData As Date = CDate(Data.Text)
        CreaViewConta(DallaData, AllaData, 0)

        'aggiungo i dati mancanti'

        On Error GoTo errori

        ' From here any failing statement jumps to errori and execution resumes at the next one.
        ' The INSERT names 24 columns, and the SELECT below must supply 24 values in this same
        ' order.
        sql = "INSERT INTO " & NomeTabella & " ("
        sql = sql & vbCrLf & "   idgruppo"
        sql = sql & vbCrLf & ",   IDConto"
        sql = sql & vbCrLf & ",   IDContatto"
        sql = sql & vbCrLf & ",   IDValuta"
        sql = sql & vbCrLf & ",   ImportoDepositi"
        sql = sql & vbCrLf & ",   ImportoPrelievi"
        sql = sql & vbCrLf & ",   EuroDepositi"
        sql = sql & vbCrLf & ",   EuroPrelievi"
        sql = sql & vbCrLf & ",   DValuta"
        sql = sql & vbCrLf & ",   AValuta"
        sql = sql & vbCrLf & ",   IdProgetto"
        sql = sql & vbCrLf & ",   Spunta"
        sql = sql & vbCrLf & ",   idprogettorendiconto"
        sql = sql & vbCrLf & ",   IdSedeAmm"
        sql = sql & vbCrLf & ",   IdSedeCompetenza"
        sql = sql & vbCrLf & ",   C_Valuta"
        sql = sql & vbCrLf & ",   C_Progetto"
        sql = sql & vbCrLf & ",   C_Amm"
        sql = sql & vbCrLf & ",   C_Comp"
        sql = sql & vbCrLf & ",   Min_Valuta"
        sql = sql & vbCrLf & ",   Min_Progetto"
        sql = sql & vbCrLf & ",   Min_Comp"
        sql = sql & vbCrLf & ",   Min_Amm"
        sql = sql & vbCrLf & ",  Badge"
        sql = sql & vbCrLf & ") "


        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & " partitadoppia.IDgruppo "
        sql = sql & vbCrLf & ",  partitadoppia.IDConto "
        sql = sql & vbCrLf & ",  partitadoppia.IDContatto "
        sql = sql & vbCrLf & ",  partitadoppia.IDValuta "
        ' The net goes into ImportoDepositi and 0 into ImportoPrelievi, so deposits of 500 and
        ' withdrawals of 200 are stored as 300 and 0, and a negative net is stored as a negative
        ' deposit.
        sql = sql & vbCrLf & ",  SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi)  AS [SaldoValuta] "
        sql = sql & vbCrLf & ", 0"
        ' Euro amounts follow the same rule, so EuroDepositi - EuroPrelievi on the new row equals
        ' the group's euro balance.
        sql = sql & vbCrLf & ",  SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS [SaldoEuro] "

        sql = sql & vbCrLf & ", 0"

        ' DValuta, AValuta, Spunta and the eight count and minimum columns start at 0; the later
        ' updates fill them.
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"

        sql = sql & vbCrLf & ",  partitadoppia.IdProgetto "
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ",  partitadoppia.IdProgettorendiconto "
        sql = sql & vbCrLf & ",  partitadoppia.IDsedeamm "
        sql = sql & vbCrLf & ",  partitadoppia.IDsedecompetenza "
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", partitadoppia.Badge "
        sql = sql & vbCrLf & " from partitadoppia  "

        'filtri'
        sql = sql & vbCrLf & " where "
        ' The range starts on 1 January of the year in Data.Text, so a date in mid-June covers
        ' January through that day.
        DataComodo = DateSerial(Year(CDate(Data.Text)), 1, 1)
        sql = sql & vbCrLf & " datatransazione between " & StringaData(DataComodo)
        ' Rebuilding the date from its year, month and day drops any time of day, so the upper
        ' bound is the day itself.
        DataComodo = DateSerial(Year(CDate(Data.Text)), Month(CDate(Data.Text)), Day(CDate(Data.Text)))
        sql = sql & vbCrLf & " and " & StringaData(DataComodo)
        ' C_ProgettoComp, C_Contatto and C_FiltraComp are optional filters, each joined into the
        ' SQL as it is and skipped when IsNt is True for it.
        If IsNt(C_ProgettoComp) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = "
            sql = sql & C_ProgettoComp
        End If

        If IsNt(C_Contatto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( partitadoppia.idcontatto =" & C_Contatto
            sql = sql & vbCrLf & " ) "
        End If


        If IsNt(C_FiltraComp) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( partitadoppia.idsedecompetenza =" & C_FiltraComp
            sql = sql & vbCrLf & " ) "
        End If

        ' When Check1 is ticked, rows with project-report identifier 10000001 are left out of the
        ' sums.
        If Check1.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and not partitadoppia.IdProgettorendiconto = 10000001"
        End If
        ' Only rows with a positive contact identifier are summed.
        sql = sql & vbCrLf & " and idcontatto > 0 and not  idcontatto is null"
        '--------------

        If CDate(Data.Text) < F_DataBilancio() Then
            ' For a date before F_DataBilancio, a line is dropped when any line of the same
            ' transaction (same NumeroTransazione and idsede) posts to the account from
            ' Id_contoChiusuraP or Id_contoChiusuraE, so those transactions stay out of the
            ' balances.
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
        End If
        ' The grouping keys match the non-aggregated columns of the SELECT, so each combination of
        ' group, badge, account, contact, currency, project and branch gives one row.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.Badge, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " partitadoppia.IdProgetto, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto "

        sql = sql & vbCrLf & " having "

        ' A group is kept when either its currency net or its euro net is non-zero, so one of the
        ' two may still be zero.
        sql = sql & vbCrLf & " (SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) <>0  "
        sql = sql & vbCrLf & " or SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)<>0"
        sql = sql & vbCrLf & " )"

        ' The INSERT runs on cn directly, while every later statement goes through EseguiSqlComm.
        cn.Execute(sql)

        'aggiorno'
        sql = "update  " & NomeTabella & " set C_Valuta = "
        ' C_Valuta becomes the number of currencies listed for the contact in
        ' RaggruppaValuteContatti. A contact absent there gets NULL, not 0, because the correlated
        ' subquery returns no row.
        sql = sql & vbCrLf & "( select count(IdValuta) as Con"
        sql = sql & vbCrLf & "  from RaggruppaValuteContatti  "
        sql = sql & vbCrLf & "  Where idcontatto = " & NomeTabella & ".idcontatto"
        sql = sql & vbCrLf & "  group by idcontatto)"
        EseguiSqlComm(sql)

        ' Min_Valuta is the lowest currency the contact used from F_DataEsercizio to Data.Text,
        ' taken over all of partitadoppia without the optional filters above. The project,
        ' competence and administration updates below follow this pattern with their own grouping
        ' views.
        sql = "update  " & NomeTabella & " set min_Valuta = "
        sql = sql & vbCrLf & "(  select Min(IdValuta) as Con"
        sql = sql & vbCrLf & " from partitadoppia  "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " datatransazione between " & StringaData(F_DataEsercizio)
        sql = sql & vbCrLf & " and " & StringaData(Data.Text)
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " idcontatto = " & NomeTabella & ".idcontatto"
        sql = sql & vbCrLf & "   ) "

        EseguiSqlComm(sql)


        sql = "update  " & NomeTabella & " set C_Progetto = "
        sql = sql & vbCrLf & "(  select count(IdProgettoRendiconto)  as Con"
        sql = sql & vbCrLf & " from RaggruppaProgettiContatti  "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcontatto = " & NomeTabella & ".idcontatto"
        sql = sql & vbCrLf & " group by idcontatto "
        sql = sql & vbCrLf & "   ) "
        EseguiSqlComm(sql)

        sql = "update  " & NomeTabella & " set min_progetto = "
        sql = sql & vbCrLf & "(  select Min(IdProgettoRendiconto) as Con"
        sql = sql & vbCrLf & " from partitadoppia  "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " datatransazione between " & StringaData(F_DataEsercizio)
        sql = sql & vbCrLf & " and " & StringaData(Data.Text)
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " idcontatto = " & NomeTabella & ".idcontatto"
        sql = sql & vbCrLf & "   ) "

        EseguiSqlComm(sql)


        sql = "update  " & NomeTabella & " set C_Comp = "
        sql = sql & vbCrLf & "(  select count(IdSedeCompetenza)  as Con"
        sql = sql & vbCrLf & " from RaggruppaBranchContatti  "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcontatto = " & NomeTabella & ".idcontatto"
        sql = sql & vbCrLf & " group by idcontatto "
        sql = sql & vbCrLf & "   ) "
        EseguiSqlComm(sql)

        sql = "update  " & NomeTabella & " set min_comp = "
        sql = sql & vbCrLf & "(  select Min(IdSedeCompetenza) as Con"
        sql = sql & vbCrLf & " from partitadoppia  "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " datatransazione between " & StringaData(F_DataEsercizio)
        sql = sql & vbCrLf & " and " & StringaData(Data.Text)
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " idcontatto = " & NomeTabella & ".idcontatto"
        sql = sql & vbCrLf & "   ) "

        EseguiSqlComm(sql)

        sql = "update  " & NomeTabella & " set C_Amm = "
        sql = sql & vbCrLf & "(  select count(IdSedeAmm)  as Con"
        sql = sql & vbCrLf & " from RaggruppaFieldContatti  "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcontatto = " & NomeTabella & ".idcontatto"
        sql = sql & vbCrLf & " group by idcontatto "
        sql = sql & vbCrLf & "   ) "
        EseguiSqlComm(sql)


        sql = "update  " & NomeTabella & " set Min_Amm = "
        sql = sql & vbCrLf & "(  select Min(IdSedeAmm) as Con"
        sql = sql & vbCrLf & " from partitadoppia  "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " datatransazione between " & StringaData(F_DataEsercizio)
        sql = sql & vbCrLf & " and " & StringaData(Data.Text)
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " idcontatto = " & NomeTabella & ".idcontatto"
        sql = sql & vbCrLf & "   ) "

        EseguiSqlComm(sql)

0:
        ' Clears the progress label and hides the bar before the clean-up steps.
        Label8.Text = ""
        ProgressBar1.Visible = False

        sql = "update  " & NomeTabella & " set idcontatto = 0 where"
        sql = sql & vbCrLf & " idcontatto is null "
        EseguiSqlComm(sql)

        ' Minima still zero or NULL get defaults: 1 for competence, 10000001 for project (the
        ' value Check1 can exclude) and 1001 for currency. These must run after the Min updates,
        ' which would overwrite them.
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

        ' Spunta is rebuilt in stages, starting with a reset to 0 and then 1 for every contact
        ' that has more than one row in the table.
        sql = "update " & NomeTabella & " set spunta = 0 "
        EseguiSqlComm(sql)

        sql = "update " & NomeTabella & " set spunta = 1 "
        sql = sql & vbCrLf & " where exists ("
        sql = sql & vbCrLf & " Select Count(idcontatto) as Conta from " & NomeTabella & " P "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " P.idcontatto =" & NomeTabella & ".idcontatto "
        sql = sql & vbCrLf & " group by idcontatto"
        sql = sql & vbCrLf & " having Count(idcontatto)> 1 "
        sql = sql & vbCrLf & " ) "
        EseguiSqlComm(sql)

        ProgressBar1.Visible = False

        ' Removes rows whose contact has exactly one currency, project, competence branch and
        ' administration branch. A NULL count never equals 1, so contacts missing from a grouping
        ' view stay, and this delete depends on the count updates having run first.
        sql = "delete from " & NomeTabella
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  C_Valuta = 1"
        sql = sql & vbCrLf & " and  C_Progetto = 1"
        sql = sql & vbCrLf & " and  C_comp = 1"
        sql = sql & vbCrLf & " and  C_amm = 1"
        EseguiSqlComm(sql)

        ' Also removes rows whose currency net and euro net are both zero.
        sql = "delete from " & NomeTabella
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  (ImportoDepositi -  ImportoPrelievi) =0"
        sql = sql & vbCrLf & " and  (EuroDepositi - EuroPrelievi) =0"
        EseguiSqlComm(sql)

        On Error GoTo errori
        ' Clears the flag for every contact whose remaining euro rows do not sum to zero. After
        ' this, Spunta = 1 stays only on contacts with several rows that net to zero, for example
        ' +100 and -100.
        sql = "Update " & NomeTabella
        sql = sql & vbCrLf & " set spunta = 0 "
        sql = sql & vbCrLf & " where exists ("
        sql = sql & vbCrLf & " Select Sum(p.EuroDepositi - p.EuroPrelievi) as SaldoEuro from " & NomeTabella & " P "
        sql = sql & vbCrLf & " where "
        sql = sql & NomeTabella & ".idcontatto = p.idcontatto  "
        sql = sql & vbCrLf & " group by p.idcontatto"
        sql = sql & vbCrLf & " having not Sum(p.EuroDepositi - p.EuroPrelievi)=0 "
        sql = sql & vbCrLf & " ) "
        EseguiSqlComm(sql)

        ' Sets Spunta to 1, whatever the earlier stages left, where Saldisedecontatti shows a zero
        ' euro balance for the row's contact and competence branch.
        sql = "update " & NomeTabella & " set spunta = 1 where "
        sql = sql & vbCrLf & " exists (select Euro from Saldisedecontatti"
        sql = sql & vbCrLf & " where idcontatto = " & NomeTabella & ".idcontatto"
        sql = sql & vbCrLf & " AND idsedecompetenza = " & NomeTabella & ".idsedecompetenza"
        sql = sql & vbCrLf & " and euro = 0) "
        EseguiSqlComm(sql)

        ' Does the same where Saldiprogetticontatti shows a zero euro balance for the row's
        ' contact and project.
        sql = "update " & NomeTabella & " set spunta = 1 where "
        sql = sql & vbCrLf & " exists (select Euro from Saldiprogetticontatti"
        sql = sql & vbCrLf & " where idcontatto = " & NomeTabella & ".idcontatto"
        sql = sql & vbCrLf & " AND idprogettorendiconto = " & NomeTabella & ".idprogettorendiconto"
        sql = sql & vbCrLf & " and euro = 0) "
        EseguiSqlComm(sql)

        Cursor = Cursors.Default
        ' Exit Sub keeps a normal run from falling into the handler.
        Exit Sub
' Shows the error, saves the failing sql through SalvaInTxtComando, and with Resume Next continues
' after that statement, so the remaining steps run on whatever the table then holds.
errori:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Class
