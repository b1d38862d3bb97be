' Builds a period-closing summary in a work table and shows its totals on the form.
' CaricaChiusureNEWGV empties the table named by NomeTabellaGv and fills it with net balances from
' partitadoppia, grouped by group, account, contact, currency, site, project and badge. It then
' reworks those rows in a fixed order: nulls become zero, zero rows are removed, negative nets
' move to the withdrawal columns, a report rate is applied and amounts are converted into
' SaldoDare and SaldoAvere. Filters and the rate come from form controls and from shared fields
' such as C_ValutaOr, C_ValutaDest, C_ContoF, C_Progetto and C_Sede. The totals read back at the
' end fill the TDareGV, TAvereGV, BalanceGV and SaldoGV labels before RidimensionaGV is called.
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All SQL is built in the shared sql variable and run on the shared connection cn. The
    ''' statements must run in this order, because later updates read values that earlier ones wrote
    ''' into the work table.
    ''' </summary>
    Private Sub CaricaChiusureNEWGV()
        ' Without an end date the method returns at once, so the work table and the total labels
        ' keep their previous contents.
        If IsNt(DataFine.Text) Then

            Exit Sub
        End If
        ' Until the handler is switched on further down, a failing statement is skipped without a
        ' message and execution goes on with the next one. A bad filter value can therefore leave
        ' the work table empty or only partly updated.
        On Error Resume Next
        Dim DataFine1 As Date
        Dim TassoCambioCorr As Decimal
        Dim TassoCambioCorrPass As String
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' When C_valuta is set it becomes the origin currency and its description is shown in
        ' DCOr. When it is empty, C_ValutaOr keeps whatever value it already held.
        If Not IsNt(C_valuta) Then
            C_ValutaOr = C_valuta
            DCOr.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaOr)
        End If

        ' Rebuilding the date from its year, month and day drops any time part, so the upper bound
        ' of the range covers the whole end day.
        DataFine1 = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text))

        Cursor = System.Windows.Forms.Cursors.AppStarting

        ' The work table is emptied on every run, so its rows reflect only the current filters and
        ' period.
        sql = "Delete from " & NomeTabellaGv
        cn.Execute(sql)

        ' Columns are filled by position. The signed currency net lands in ImportoDepositi and the
        ' signed euro net in EuroDepositi, and both stay signed until the split further down.
        ' Spunta is 1 on every inserted row, and the later conversions and totals select on that
        ' flag.
        sql = "INSERT INTO " & NomeTabellaGv & " ("
        sql = sql & vbCrLf & "   idgruppo"
        sql = sql & vbCrLf & "  , IDConto"
        sql = sql & vbCrLf & "  , IDContatto"
        sql = sql & vbCrLf & "  , IdValuta"
        sql = sql & vbCrLf & "  , ImportoDepositi"
        sql = sql & vbCrLf & "  , ImportoPrelievi"
        sql = sql & vbCrLf & "  , EuroDepositi"
        sql = sql & vbCrLf & "  , EuroPrelievi"
        sql = sql & vbCrLf & "  , DValuta"
        sql = sql & vbCrLf & "  , AValuta"
        sql = sql & vbCrLf & "  , SaldoDare"
        sql = sql & vbCrLf & "  , SaldoAvere"
        sql = sql & vbCrLf & "  , IdProgetto"
        sql = sql & vbCrLf & "  , Spunta"
        sql = sql & vbCrLf & "  , idprogettorendiconto"
        sql = sql & vbCrLf & "  , IdSedeAmm"
        sql = sql & vbCrLf & "  , IdSedeCompetenza"
        sql = sql & vbCrLf & "  , IdValutaDest"
        sql = sql & vbCrLf & "  , Badge"
        sql = sql & vbCrLf & ") "

        sql = sql & vbCrLf & "SELECT"
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " SUM( ImportoDepositi -  ImportoPrelievi)   AS [SaldoValuta], "
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS [SaldoEuro],"
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " 0,"
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " partitadoppia.IdProgetto, "
        sql = sql & vbCrLf & " 1, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        ' C_ValutaDest is written as a literal into every row's IdValutaDest, or 0 when no
        ' destination currency is chosen. The rate steps below test that 0.
        If Not IsNt(C_ValutaDest) Then
            sql = sql & vbCrLf & C_ValutaDest & " , "
        Else
            sql = sql & vbCrLf & " 0, "
        End If
        sql = sql & vbCrLf & " partitadoppia.badge "

        sql = sql & vbCrLf & " from partitadoppia inner join conti on conti.idconto = partitadoppia.idconto "
        sql = sql & vbCrLf & " where "
        ' Val_Data is declared outside this method and receives the end date here.
        Val_Data = DateSerial(Year(DataFine1), Month(DataFine1), Day(DataFine1))
        ' BETWEEN includes both ends. The parenthesis opened here groups the date and optional
        ' filters and is closed after the currency filter.
        sql = sql & vbCrLf & " ( (datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine1) & ")"

        If Not IsNt(C_ContoF) Then
            sql = sql & vbCrLf & " and  ( partitadoppia.idConto = " & C_ContoF & ")"
        End If

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and   (idprogettorendiconto = " & C_Progetto & ")"
        End If
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and   (idsedecompetenza=" & C_Sede & ")"

        End If

        ' This currency filter applies only when there is no destination currency. With a
        ' destination set, the filter further down admits both currencies.
        If Not IsNt(C_ValutaOr) And IsNt(C_ValutaDest) Then
            sql = sql & vbCrLf & " and   (idvaluta=" & C_ValutaOr & ")"
        End If
        sql = sql & vbCrLf & " )"
        ' When the opening option is ticked, whole transactions are left out, matched by
        ' Numerotransazione and IdSede, if any of their lines posts to the account returned by
        ' Id_contoApertura.
        If CheckAper.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " AND NOT EXISTS (Select Numerotransazione from partitadoppia B"
            sql = sql & vbCrLf & "                   Where Numerotransazione = partitadoppia.Numerotransazione"
            sql = sql & vbCrLf & "                   and IdSede = partitadoppia.IdSede"
            sql = sql & vbCrLf & "                   And B.idconto =" & Id_contoApertura()
            sql = sql & vbCrLf & "                 )"
        End If

        ' Only accounts whose IdMastro is 2 or 3 are summed, and the listed special accounts are
        ' then excluded one by one.
        sql = sql & vbCrLf & " and (Conti.IdMastro between 2 and 3)"
        sql = sql & vbCrLf & " and NOT ("
        sql = sql & vbCrLf & " partitadoppia.IDConto =  " & F_ContoInvii()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoTransfers()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoCreditiDonor()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoCreditiDonorLoco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoProventiDonor()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoPrestitiAProgetti()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoInviiDaloco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoInviiTraloco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoIntroiti()
        sql = sql & vbCrLf & " ) "
        ' With an origin currency set, rows must be in that currency, or also in the destination
        ' currency when one is given.
        If Not IsNt(C_ValutaOr) Then
            sql = sql & vbCrLf & "       and (idValuta=" & C_ValutaOr
            If Not IsNt(C_ValutaDest) Then
                sql = sql & vbCrLf & "       OR idValuta=" & C_ValutaDest

            End If
            sql = sql & vbCrLf & " ) "
        End If
        ' The grouping holds every non-aggregated column of the SELECT, so each combination of
        ' these keys yields exactly one row.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.badge, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IdProgetto, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto "

        cn.Execute(sql)
        ProgressBar1.Visible = False

        ' Contacts stored as NULL become 0. The correlated updates below depend on this, since
        ' they match a 0 contact against NULL in partitadoppia.
        sql = "update  " & NomeTabellaGv & " set idcontatto = 0 where"
        sql = sql & vbCrLf & " idcontatto is null "
        EseguiSqlComm(sql)
        ' Rows whose euro net is zero are dropped here, before any recomputation, even when their
        ' currency net is not zero.
        sql = "DELETE FROM  " & NomeTabellaGv & " WHERE EuroDepositi  =0"
        EseguiSqlComm(sql)
        ' With the opening option ticked, both nets are computed again per work-table row by
        ' correlated subqueries that use the same keys, the same opening exclusion and the same
        ' date range. The correlation refers to a table named Chiusura followed by NomePc, so it
        ' only ties to the outer row when that is the table being updated.
        If CheckAper.CheckState = CheckState.Checked Then
            sql = "update  " & NomeTabellaGv & " set ImportoDepositi = "
            sql = sql & vbCrLf & " (SELECT  SUM(P.ImportoDepositi - P.ImportoPrelievi) AS [SaldoValuta] "
            sql = sql & vbCrLf & " From Partitadoppia P"
            sql = sql & vbCrLf & "   WHERE IdConto = Chiusura" & NomePc & ".IdConto"
            sql = sql & vbCrLf & "   AND IDgruppo = Chiusura" & NomePc & ".IDgruppo"
            sql = sql & vbCrLf & "   AND (IDContatto = Chiusura" & NomePc & ".IDContatto OR (IDContatto IS NULL AND Chiusura" & NomePc & ".IDContatto = 0))"
            sql = sql & vbCrLf & "   AND IDValuta = Chiusura" & NomePc & ".IDValuta"
            sql = sql & vbCrLf & "   AND IDsedecompetenza = Chiusura" & NomePc & ".IDsedecompetenza"
            sql = sql & vbCrLf & "   AND IDsedeamm = Chiusura" & NomePc & ".IDsedeamm"
            sql = sql & vbCrLf & "   AND IdProgetto = Chiusura" & NomePc & ".IdProgetto"
            sql = sql & vbCrLf & "   AND IdProgettoRendiconto = Chiusura" & NomePc & ".IdProgettoRendiconto"
            ' Equality never matches NULL. Rows with a NULL badge get a NULL sum here, which the
            ' statements without the badge match further below fill in.
            sql = sql & vbCrLf & "   AND Badge = Chiusura" & NomePc & ".Badge"

            ' This exclusion uses the alias P, so it tests the transaction of the summed line, not
            ' the work-table row.
            sql = sql & vbCrLf & " AND NOT EXISTS (Select Numerotransazione from partitadoppia B"
            sql = sql & vbCrLf & "                   Where Numerotransazione = P.Numerotransazione"
            sql = sql & vbCrLf & "                   and IdSede = P.IdSede"
            sql = sql & vbCrLf & "                   And B.idconto =" & Id_contoApertura()
            sql = sql & vbCrLf & "                 )"

            sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(DataInizio.Text) & " AND " & StringaData(DataFine.Text)
            sql = sql & vbCrLf & " )"
            EseguiSqlComm(sql)

            sql = "update  " & NomeTabellaGv & " set EuroDepositi = "
            sql = sql & vbCrLf & " (SELECT  SUM(P.EuroDepositi - P.EuroPrelievi) AS [Saldo] "
            sql = sql & vbCrLf & " From Partitadoppia P"

            sql = sql & vbCrLf & "   WHERE IdConto = Chiusura" & NomePc & ".IdConto"
            sql = sql & vbCrLf & "   AND IDgruppo = Chiusura" & NomePc & ".IDgruppo"
            sql = sql & vbCrLf & "   AND (IDContatto = Chiusura" & NomePc & ".IDContatto OR (IDContatto IS NULL AND Chiusura" & NomePc & ".IDContatto = 0))"
            sql = sql & vbCrLf & "   AND IDValuta = Chiusura" & NomePc & ".IDValuta"
            sql = sql & vbCrLf & "   AND IDsedecompetenza = Chiusura" & NomePc & ".IDsedecompetenza"
            sql = sql & vbCrLf & "   AND IDsedeamm = Chiusura" & NomePc & ".IDsedeamm"
            sql = sql & vbCrLf & "   AND IdProgetto = Chiusura" & NomePc & ".IdProgetto"
            sql = sql & vbCrLf & "   AND IdProgettoRendiconto = Chiusura" & NomePc & ".IdProgettoRendiconto"
            sql = sql & vbCrLf & "   AND Badge = Chiusura" & NomePc & ".Badge"

            sql = sql & vbCrLf & " AND NOT EXISTS (Select Numerotransazione from partitadoppia B"
            sql = sql & vbCrLf & "                   Where Numerotransazione = P.Numerotransazione"
            sql = sql & vbCrLf & "                   and IdSede = P.IdSede"
            sql = sql & vbCrLf & "                   And B.idconto =" & Id_contoApertura()
            sql = sql & vbCrLf & "                 )"

            sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(DataInizio.Text) & " AND " & StringaData(DataFine.Text)

            sql = sql & vbCrLf & " )"
            EseguiSqlComm(sql)

            ' This pair handles rows whose badge is NULL. The outer WHERE limits it to those rows,
            ' so the badge-matched results written above are not overwritten.
            sql = "update  " & NomeTabellaGv & " set ImportoDepositi = "
            sql = sql & vbCrLf & " (SELECT  SUM(P.ImportoDepositi - P.ImportoPrelievi) AS [SaldoValuta] "
            sql = sql & vbCrLf & " From Partitadoppia P"
            sql = sql & vbCrLf & "   WHERE IdConto = Chiusura" & NomePc & ".IdConto"
            sql = sql & vbCrLf & "   AND IDgruppo = Chiusura" & NomePc & ".IDgruppo"
            sql = sql & vbCrLf & "   AND (IDContatto = Chiusura" & NomePc & ".IDContatto OR (IDContatto IS NULL AND Chiusura" & NomePc & ".IDContatto = 0))"
            sql = sql & vbCrLf & "   AND IDValuta = Chiusura" & NomePc & ".IDValuta"
            sql = sql & vbCrLf & "   AND IDsedecompetenza = Chiusura" & NomePc & ".IDsedecompetenza"
            sql = sql & vbCrLf & "   AND IDsedeamm = Chiusura" & NomePc & ".IDsedeamm"
            sql = sql & vbCrLf & "   AND IdProgetto = Chiusura" & NomePc & ".IdProgetto"
            sql = sql & vbCrLf & "   AND IdProgettoRendiconto = Chiusura" & NomePc & ".IdProgettoRendiconto"
            sql = sql & vbCrLf & "   AND Badge IS NULL"
            sql = sql & vbCrLf & " AND NOT EXISTS (Select Numerotransazione from partitadoppia B"
            sql = sql & vbCrLf & "                   Where Numerotransazione = P.Numerotransazione"
            sql = sql & vbCrLf & "                   and IdSede = P.IdSede"
            sql = sql & vbCrLf & "                   And B.idconto =" & Id_contoApertura()
            sql = sql & vbCrLf & "                 )"

            sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(DataInizio.Text) & " AND " & StringaData(DataFine.Text)

            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & "  WHERE badge IS NULL"
            EseguiSqlComm(sql)

            sql = "update  " & NomeTabellaGv & " set EuroDepositi = "
            sql = sql & vbCrLf & " (SELECT  SUM(P.EuroDepositi - P.EuroPrelievi) AS [Saldo] "
            sql = sql & vbCrLf & " From Partitadoppia P"
            sql = sql & vbCrLf & "   WHERE IdConto = Chiusura" & NomePc & ".IdConto"
            sql = sql & vbCrLf & "   AND IDgruppo = Chiusura" & NomePc & ".IDgruppo"
            sql = sql & vbCrLf & "   AND (IDContatto = Chiusura" & NomePc & ".IDContatto OR (IDContatto IS NULL AND Chiusura" & NomePc & ".IDContatto = 0))"
            sql = sql & vbCrLf & "   AND IDValuta = Chiusura" & NomePc & ".IDValuta"
            sql = sql & vbCrLf & "   AND IDsedecompetenza = Chiusura" & NomePc & ".IDsedecompetenza"
            sql = sql & vbCrLf & "   AND IDsedeamm = Chiusura" & NomePc & ".IDsedeamm"
            sql = sql & vbCrLf & "   AND IdProgetto = Chiusura" & NomePc & ".IdProgetto"
            sql = sql & vbCrLf & "   AND IdProgettoRendiconto = Chiusura" & NomePc & ".IdProgettoRendiconto"
            sql = sql & vbCrLf & "   AND Badge IS NULL"

            sql = sql & vbCrLf & " AND NOT EXISTS (Select Numerotransazione from partitadoppia B"
            sql = sql & vbCrLf & "                   Where Numerotransazione = P.Numerotransazione"
            sql = sql & vbCrLf & "                   and IdSede = P.IdSede"
            sql = sql & vbCrLf & "                   And B.idconto =" & Id_contoApertura()
            sql = sql & vbCrLf & "                 )"

            sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(DataInizio.Text) & " AND " & StringaData(DataFine.Text)

            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & "  WHERE badge IS NULL"
            EseguiSqlComm(sql)
        End If
        ' A correlated SUM that finds no lines returns NULL. These two updates turn such results
        ' into 0 so the comparisons below treat them as numbers.
        sql = "update  " & NomeTabellaGv & " set ImportoDepositi = 0 where ImportoDepositi IS NULL"
        EseguiSqlComm(sql)

        sql = "update  " & NomeTabellaGv & " set EuroDepositi = 0 where EuroDepositi IS NULL"
        EseguiSqlComm(sql)

        ' Rows where all four amount columns are zero carry nothing to report and are removed.
        sql = "delete from " & NomeTabellaGv & " where"
        sql = sql & vbCrLf & " importodepositi = 0 "
        sql = sql & vbCrLf & " and importoprelievi = 0"
        sql = sql & vbCrLf & " and eurodepositi = 0"
        sql = sql & vbCrLf & " and europrelievi = 0"
        EseguiSqlComm(sql)

        ' A negative net is moved to the withdrawal side as a positive value. The copy has to run
        ' before the zeroing; in the reverse order the amount would be lost. For example, a net of
        ' -150 becomes ImportoPrelievi 150 and ImportoDepositi 0.
        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " ImportoPrelievi =importodepositi *-1 "
        sql = sql & vbCrLf & " WHERE importodepositi < 0 "
        cn.Execute(sql)
        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " importodepositi =0 "
        sql = sql & vbCrLf & " WHERE importodepositi < 0 "
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " Europrelievi =eurodepositi *-1 "
        sql = sql & vbCrLf & " WHERE eurodepositi < 0 "
        cn.Execute(sql)
        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " eurodepositi =0 "
        sql = sql & vbCrLf & " WHERE eurodepositi < 0 "
        cn.Execute(sql)

        ' The same two-step sign split is applied to the DValuta and AValuta pair.
        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " AValuta =DValuta *-1 "
        sql = sql & vbCrLf & " WHERE DValuta < 0 "
        cn.Execute(sql)
        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " DValuta =0 "
        sql = sql & vbCrLf & " WHERE DValuta < 0 "
        cn.Execute(sql)

        ' Rows already in the destination currency, or with no destination (IdValutaDest 0), get a
        ' rate of 1, which leaves their amounts unchanged.
        sql = "UPDATE  " & NomeTabellaGv & "  SET TassoReport =  1"
        sql = sql & vbCrLf & "WHERE"
        sql = sql & vbCrLf & "IdValuta =   IdValutaDest "
        sql = sql & vbCrLf & "OR IdValutaDest =0"
        cn.Execute(sql)

        '---------------------------------------------

        TassoCambioCorr = CDec(TassoCambio.Text)
        ' With CheckM ticked, the entered rate is inverted and rounded to 6 decimals, so 1.25
        ' becomes 0.8. If the text is empty or the rate is zero, the error is skipped and
        ' TassoCambioCorr stays 0. Such rows are then left out by the TassoReport = 0 test in the
        ' conversion below.
        If CheckM.CheckState = CheckState.Checked Then
            TassoCambioCorr = System.Math.Round(CDec(1 / TassoCambioCorr), 6)
        End If
        ' The rate text is turned into a SQL literal by removing dots and then turning commas into
        ' dots. Under a comma-decimal culture, "0,8" becomes "0.8".
        TassoCambioCorrPass = CStr(TassoCambioCorr)
        TassoCambioCorrPass = Replace(TassoCambioCorrPass, ".", "")
        TassoCambioCorrPass = Replace(TassoCambioCorrPass, ",", ".")

        ' Only rows going from the origin currency to the destination currency receive the entered
        ' rate.
        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " TassoReport =  " & TassoCambioCorrPass
        sql = sql & vbCrLf & "WHERE"
        sql = sql & vbCrLf & " IdValuta = " & C_ValutaOr
        sql = sql & vbCrLf & "AND IdValutaDest = " & C_ValutaDest
        cn.Execute(sql)

        ' Any row still without a rate falls back to 1.
        sql = "UPDATE  " & NomeTabellaGv & "  SET TassoReport=1"
        sql = sql & vbCrLf & " WHERE   TassoReport IS NULL"
        cn.Execute(sql)
        ' From here on, each failing statement shows its error text and execution resumes with the
        ' next statement.
        On Error GoTo ErroreVB_Descrizione

        '-------------Dare------------------------
        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        ' Rows whose currency differs from the destination are divided by their rate and rounded
        ' to 2 decimals. For example, ImportoDepositi 100 at TassoReport 0.8 gives SaldoDare
        ' 125.00. Rows with a destination of 0 also pass this test and are divided by their rate
        ' of 1.
        sql = sql & vbCrLf & " SaldoDare = Round(ImportoDepositi /TassoReport,2)"
        sql = sql & vbCrLf & " WHERE Spunta = 1 and NOT (TassoReport =0 or TassoReport IS NULL)"
        sql = sql & vbCrLf & "AND NOT IdValutaDest =IdValuta"
        cn.Execute(sql)

        '-------------Avere----------------------
        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        ' The same conversion is applied to the withdrawal side, which the sign split above
        ' filled.
        sql = sql & vbCrLf & " SaldoAvere = Round(ImportoPrelievi /TassoReport,2)"
        sql = sql & vbCrLf & " WHERE Spunta = 1 and NOT (TassoReport =0 or TassoReport IS NULL)"
        sql = sql & vbCrLf & "AND NOT IdValutaDest =IdValuta"
        cn.Execute(sql)

        '-------------Dare------------------------
        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        ' Rows already in the destination currency copy their amounts unchanged into SaldoDare and
        ' SaldoAvere.
        sql = sql & vbCrLf & " SaldoDare = ImportoDepositi "
        sql = sql & vbCrLf & " WHERE Spunta = 1 "
        sql = sql & vbCrLf & "AND  IdValutaDest =IdValuta"
        cn.Execute(sql)

        '-------------Avere----------------------
        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " SaldoAvere = ImportoPrelievi "
        sql = sql & vbCrLf & " WHERE Spunta = 1 "
        sql = sql & vbCrLf & "AND  IdValutaDest =IdValuta"
        cn.Execute(sql)

        ' The labels are reset to 0.00 first, so they show zero when the queries below return no
        ' row or NULL sums.
        TDareGV.Text = FormatNumber(0, 2)
        TAvereGV.Text = FormatNumber(0, 2)
        SaldoGV.Text = FormatNumber(0, 2)
        BalanceGV.Text = FormatNumber(0, 2)

        Dim DTot As Double
        Dim dare As Double
        Dim Avere As Double
        With rrcd1
            ' These totals add the unconverted amounts of rows that are not in the destination
            ' currency.
            sql = "select sum(Importodepositi) as dare, sum(Importoprelievi) as avere from " & NomeTabellaGv
            sql = sql & vbCrLf & " WHERE Spunta = 1 "
            sql = sql & vbCrLf & " AND NOT  IdValuta =  " & C_ValutaDest
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            DTot = 0
            ' An aggregate query normally returns one row, with NULL sums when nothing matches.
            ' dare and Avere then keep their initial 0, and the balance shows 0.00.
            If .EOF Then GoTo ChiudiSaldi
            If Not IsDBNull(.Fields("dare").Value) Then
                dare = .Fields("dare").Value
                DTot = .Fields("dare").Value
                TDareGV.Text = FormatNumber(dare, 2)
            End If
            If Not IsDBNull(.Fields("avere").Value) Then
                Avere = .Fields("avere").Value
                TAvereGV.Text = FormatNumber(Avere, 2)
            End If
ChiudiSaldi:
            ' The balance is deposits minus withdrawals: dare 500 and avere 200 give 300.00.
            DTot = dare - Avere
            BalanceGV.Text = FormatNumber(DTot, 2)
            .Close()
        End With
        With rrcd1
            ' The sign here is the reverse of the balance above, withdrawals minus deposits. A
            ' single row with SaldoDare 125 and SaldoAvere 0 shows -125.00.
            sql = "select sum(SaldoAvere-SaldoDare) as Saldo from " & NomeTabellaGv
            sql = sql & vbCrLf & " WHERE Spunta = 1 "
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields("Saldo").Value) Then
                    SaldoGV.Text = FormatNumber(.Fields("Saldo").Value, 2)
                End If
            End If
            .Close()
        End With
        ' Restores the normal cursor, which was set to wait and then app-starting at the beginning
        ' of the method.
        Cursor = System.Windows.Forms.Cursors.Default
        RidimensionaGV()
        ' Leaving here keeps the normal path from falling into the error handler below.
        Exit Sub
' The handler shows the error text and resumes after the failing statement, so the remaining
' updates and totals still run.
ErroreVB_Descrizione:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Class
