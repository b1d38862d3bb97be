' Builds a period-closing summary for one account in the work table named by NomeTabellaGv, and
' fills the origin-currency combo that drives it. CaricaChiusureNEWGV empties the table and
' inserts net balances from partitadoppia, grouped by group, badge, account, contact, currency,
' sites and projects. It then splits each net into positive deposit and withdrawal columns,
' assigns a conversion rate, marks rows through Spunta and converts the marked rows into
' SaldoDare/SaldoAvere. Finally it totals those columns into the GV text boxes. Every statement
' reuses the shared sql string and reads shared form state such as C_Conto, C_Progetto, C_Sede,
' C_ValutaOr and C_ValutaDest.
Imports ADODB

Partial Friend Class ChiusuraC_PAtrimonialiACurr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs a fixed sequence of statements on NomeTabellaGv, and each step depends on the previous
    ''' one: insert, clean-up, sign split, rate assignment, marking, conversion, then totals.
    ''' </summary>
    Private Sub CaricaChiusureNEWGV()

        ' Without an account and an end date there is nothing to close, so the table and the
        ' totals are left as they were.
        If IsNt(C_Conto) Then Exit Sub
        If IsNt(DataFine.Text) Then Exit Sub

        ' Until the handler is switched at the On Error GoTo L0 line, any failing statement is
        ' skipped silently and execution continues with the next one.
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor

        Dim DataChiusura As Date
        ' Rebuilds the end date from its year, month and day so that any time part of the text is
        ' dropped.
        DataChiusura = DateSerial(DatePart(DateInterval.Year, CDate(DataFine.Text)), DatePart(DateInterval.Month, CDate(DataFine.Text)), DatePart(DateInterval.Day, CDate(DataFine.Text)))

        Me.Cursor = Cursors.AppStarting

        ' Empties the work table first so that a repeated run does not add its rows to an earlier
        ' result.
        sql = "Delete from " & NomeTabellaGv
        cn.Execute(sql)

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
        ' Each net sum goes into the deposit column and the matching withdrawal column gets 0. The
        ' sign updates further down split these values into the two columns.
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS [SaldoEuro],"
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " SUM(partitadoppia.DValuta - partitadoppia.AValuta) AS [SaldoReport],"
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " partitadoppia.IdProgetto, "

        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto, "

        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "

        ' The destination currency id is written as a literal into IdValutaDest on every inserted
        ' row, or 0 when none is chosen. Later updates compare IdValuta with this value.
        If Not IsNt(C_ValutaDest) Then
            sql = sql & vbCrLf & C_ValutaDest & " , "
        Else
            sql = sql & vbCrLf & " 0, "
        End If
        sql = sql & vbCrLf & " partitadoppia.badge "
        sql = sql & vbCrLf & " from partitadoppia inner join conti on conti.idconto = partitadoppia.idconto "

        sql = sql & vbCrLf & " where "

        Val_Data = DateSerial(DatePart(DateInterval.Year, CDate(DataChiusura)), DatePart(DateInterval.Month, CDate(DataChiusura)), DatePart(DateInterval.Day, CDate(DataChiusura)))
        sql = sql & vbCrLf & " ("
        ' BETWEEN includes both ends, so transactions dated on DataInizio and on the closing date
        ' are both counted.
        sql = sql & vbCrLf & " datatransazione between " & StringaData(DataInizio.Text) & vbCrLf & " and " & StringaData(DataChiusura)

        If Not IsNt(C_Conto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " partitadoppia.idConto = "
            sql = sql & C_Conto
        End If

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = "
            sql = sql & C_Progetto
        End If

        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & "       and idsedecompetenza=" & C_Sede
        End If

        sql = sql & vbCrLf & " )"


        ' Leaves out of the summary the entries posted to the accounts returned by these
        ' functions.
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

        ' When an origin currency is set, only rows in that currency or in the destination
        ' currency are kept.
        If Not IsNt(C_ValutaOr) Then
            sql = sql & vbCrLf & "       and (idValuta=" & C_ValutaOr
            If Not IsNt(C_ValutaDest) Then
                sql = sql & vbCrLf & "       OR idValuta=" & C_ValutaDest
            End If
            sql = sql & vbCrLf & " ) "
        End If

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


        ' A group whose euro net is zero is dropped even when its currency net or report net is
        ' not zero.
        sql = sql & vbCrLf & " having not SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) =0"


        cn.Execute(sql)


        ProgressBar1.Visible = False


        ' Replaces a null contact with 0 so that later filters and joins see a number.
        sql = "update  " & NomeTabellaGv & " set idcontatto = 0 where"
        sql = sql & vbCrLf & " idcontatto is null "

        EseguiSqlComm(sql)
        ' Removes rows where every amount column is zero.
        sql = "delete from " & NomeTabellaGv & " where"
        sql = sql & vbCrLf & " importodepositi = 0 "
        sql = sql & vbCrLf & " and importoprelievi = 0"
        sql = sql & vbCrLf & " and eurodepositi = 0"
        sql = sql & vbCrLf & " and europrelievi = 0"
        EseguiSqlComm(sql)


        ' The withdrawal column must be filled while the deposit is still negative, so this update
        ' has to run before the zeroing update. Example: a net of -150 becomes ImportoPrelievi 150
        ' and ImportoDepositi 0. The same pair of steps follows for the euro and report columns.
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


        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " AValuta =DValuta *-1 "
        sql = sql & vbCrLf & " WHERE DValuta < 0 "
        cn.Execute(sql)
        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " DValuta =0 "
        sql = sql & vbCrLf & " WHERE DValuta < 0 "
        cn.Execute(sql)

        ' Rows that need no conversion, either because the currency already equals the destination
        ' or because no destination is set, get a rate of 1.
        sql = "UPDATE  " & NomeTabellaGv & "  SET TassoReport =  1"
        sql = sql & vbCrLf & "WHERE"
        sql = sql & vbCrLf & "IdValuta =   IdValutaDest "
        sql = sql & vbCrLf & "OR IdValutaDest =0"
        cn.Execute(sql)

        ' Reads the rate typed in Italian number style by removing the thousands dots and turning
        ' the decimal comma into a dot. Example: "1.234,56" becomes "1234.56" and is parsed with
        ' the invariant culture.
        Dim TassoCambio_ As String
        TassoCambio_ = TassoCambio.Text
        TassoCambio_ = Replace(TassoCambio_, ".", "")
        TassoCambio_ = Replace(TassoCambio_, ",", ".")
        Dim TassoValore As Double
        If Double.TryParse(TassoCambio_, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, TassoValore) Then
            TassoCambio_ = TassoValore.ToString(Globalization.CultureInfo.InvariantCulture)
        Else
            ' An unreadable rate stops the run only when both currencies are chosen, because only
            ' then is a conversion required.
            If Not IsNt(C_ValutaOr) AndAlso Not IsNt(C_ValutaDest) Then
                MsgBox("Tasso di cambio non valido.")
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            TassoCambio_ = ""
        End If

        ' Applies the typed rate to the rows that convert from the origin currency to the
        ' destination currency.
        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " TassoReport =  " & TassoCambio_
        sql = sql & vbCrLf & "WHERE"
        sql = sql & vbCrLf & " IdValuta = " & C_ValutaOr
        sql = sql & vbCrLf & "AND IdValutaDest = " & C_ValutaDest
        cn.Execute(sql)


        ' Because AND binds tighter than OR, the row is marked in either of two cases. The first:
        ' the currency is the origin, the administrative site is not 1, and the account does not
        ' match 'C.IV.%' in mastro 3. The second, whatever the currency: the administrative site
        ' differs from the competence site and the account does not match 'C.IV.%.1' in mastro 3.
        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " Spunta =1 "
        sql = sql & vbCrLf & " WHERE IdValuta = " & C_ValutaOr
        sql = sql & vbCrLf & " AND Not idSedeamm =1"
        sql = sql & vbCrLf & " and not exists (select IdConto from conti "
        sql = sql & vbCrLf & " where idconto = " & NomeTabellaGv & ".idconto"
        sql = sql & vbCrLf & " and idgruppi like 'C.IV.%' and idmastro = 3"
        sql = sql & vbCrLf & " )"

        sql = sql & vbCrLf & " OR (NOT idSedeamm = idsedecompetenza"
        sql = sql & vbCrLf & " and not exists (select IdConto from conti "
        sql = sql & vbCrLf & "                  where idconto = " & NomeTabellaGv & ".idconto"
        sql = sql & vbCrLf & "                  and idgruppi like 'C.IV.%.1' and idmastro = 3"
        sql = sql & vbCrLf & "                  )"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)


        ' Any row that no earlier update gave a rate gets 1, so that the divisions below have a
        ' value.
        sql = "UPDATE  " & NomeTabellaGv & "  SET TassoReport=1"
        sql = sql & vbCrLf & " WHERE   TassoReport IS NULL"
        cn.Execute(sql)

        ' From here on, an error shows its message, saves the failing SQL through
        ' SalvaInTxtComando and then resumes at the next statement.
        On Error GoTo L0

        ' Converts marked foreign-currency rows by dividing by the rate and rounding to 2
        ' decimals. Example: deposits of 1000 at a rate of 1.25 give a SaldoDare of 800.00. Rows
        ' whose rate is zero or null are skipped to avoid a division by zero.
        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " SaldoDare = Round(ImportoDepositi /TassoReport,2)"
        sql = sql & vbCrLf & " WHERE Spunta = 1 and NOT (TassoReport =0 or TassoReport IS NULL)"
        sql = sql & vbCrLf & "AND NOT IdValutaDest =IdValuta"
        cn.Execute(sql)


        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " SaldoAvere = Round(ImportoPrelievi /TassoReport,2)"
        sql = sql & vbCrLf & " WHERE Spunta = 1 and NOT (TassoReport =0 or TassoReport IS NULL)"
        sql = sql & vbCrLf & "AND NOT IdValutaDest =IdValuta"
        cn.Execute(sql)

        ' Marked rows already in the destination currency are copied across without conversion.
        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " SaldoDare = ImportoDepositi "
        sql = sql & vbCrLf & " WHERE Spunta = 1 "
        sql = sql & vbCrLf & "AND  IdValutaDest =IdValuta"
        cn.Execute(sql)


        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " SaldoAvere = ImportoPrelievi "
        sql = sql & vbCrLf & " WHERE Spunta = 1 "
        sql = sql & vbCrLf & "AND  IdValutaDest =IdValuta"
        cn.Execute(sql)

        ' Shows zeros first, so that stale totals do not remain when the queries below return no
        ' rows or null sums.
        TDareGV.Text = FormatNumber(0, 2)
        TAvereGV.Text = FormatNumber(0, 2)
        SaldoGV.Text = FormatNumber(0, 2)
        BalanceGV.Text = FormatNumber(0, 2)

        Dim Rs As Recordset
        Rs = rrcd1
        ' The currency totals count only marked rows that are not already in the destination
        ' currency.
        sql = "select sum(Importodepositi) as dare, sum(Importoprelievi) as avere from " & NomeTabellaGv
        sql = sql & vbCrLf & " WHERE Spunta = 1 "
        sql = sql & vbCrLf & " AND NOT  IdValuta =  " & C_ValutaDest
        Rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Dim Dare As Double = 0
        Dim Avere As Double = 0
        Dim DareTot As Double = 0

        If Not Rs.EOF Then
            If Not IsDBNull(Rs.Fields("dare").Value) Then
                DareTot = Rs.Fields("dare").Value
                Dare = Rs.Fields("dare").Value
                TDareGV.Text = FormatNumber(DareTot, 2)
            End If
            If Not IsDBNull(Rs.Fields("avere").Value) Then
                Avere = Rs.Fields("avere").Value
                TAvereGV.Text = FormatNumber(Avere, 2)
            End If
        End If
        ' The balance is deposits minus withdrawals. Example: dare 500 and avere 200 give 300; a
        ' null sum counts as 0.
        Dare = DareTot - Avere
        BalanceGV.Text = FormatNumber(Dare, 2)
        Rs.Close()
        Rs = Nothing


        Dim RSU As Recordset
        RSU = rrcd1
        ' The converted balance is avere minus dare, which is the reverse sign of the currency
        ' balance above.
        sql = "select sum(SaldoAvere-SaldoDare) as Saldo from " & NomeTabellaGv
        sql = sql & vbCrLf & " WHERE Spunta = 1 "
        RSU.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not RSU.EOF Then
            If Not IsDBNull(RSU.Fields("Saldo").Value) Then
                SaldoGV.Text = FormatNumber(RSU.Fields("Saldo").Value, 2)
            End If
        End If
        RSU.Close()
        RSU = Nothing

        Me.Cursor = Cursors.Default

        RidimensionaGV()

        Exit Sub
' Reached only after On Error GoTo L0. Resume Next lets the remaining statements run after the
' error has been shown.
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub

    ''' <summary>
    ''' Loads into DCOr only the currencies that have entries in partitadoppia for the current
    ''' account. The list is narrowed to the selected site (as competence or administrative site)
    ''' and to the selected project when these are set. The previously chosen origin currency is
    ''' then shown again.
    ''' </summary>
    Private Sub CaricaDcValuteGV()
        If IsNt(C_Conto) Then Exit Sub

        ' Null currency ids are set to 0 so that they can be used as numbers afterwards.
        If IsDBNull(C_ValutaOr) Then C_ValutaOr = 0
        If IsDBNull(C_ValutaDest) Then C_ValutaDest = 0

        sql = "SELECT  "
        sql = sql & vbCrLf & " V.id AS ID "
        sql = sql & vbCrLf & ", V.descrizione  AS descr"
        sql = sql & vbCrLf & " From valute V"
        ' The guard above has already returned when no account is set, so this condition always
        ' holds at this point.
        If Not IsNt(C_Conto) Then
            sql = sql & vbCrLf & " Where exists (Select idValuta from Partitadoppia P"
            sql = sql & vbCrLf & " Where idValuta= V.id and  P.idConto =" & C_Conto
            If Not IsNt(C_Sede) Then
                sql = sql & vbCrLf & " AND (P.idSedecompetenza =" & C_Sede
                sql = sql & vbCrLf & " OR P.idSedeAmm =" & C_Sede & ")"
            End If
            sql = sql & vbCrLf & ")"
        End If
        ' The project filter uses its own EXISTS subquery. A currency therefore passes if it has
        ' entries for the account and, separately, entries for the project; both need not be on
        ' the same row.
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " AND exists (Select idValuta from Partitadoppia P"
            sql = sql & vbCrLf & " Where idValuta= V.id and  P.idProgettorendiconto =" & C_Progetto
            sql = sql & vbCrLf & ")"
        End If
        sql = sql & vbCrLf & " ORDER BY V.descrizione"

        ' CaricaCB replaces the combo contents, which is why the current origin currency's
        ' description is looked up afterwards and written back, with errors from that lookup
        ' ignored.
        CaricaCB(DCOr, sql, "Descr", "id")
        On Error Resume Next
        DCOr.Text = CaricaValore("valute", "descrizione", "id", C_ValutaOr)

    End Sub

    ''' <summary>
    ''' Rebuilds the currency list only when a project is set, then selects the whole text so that
    ''' typing replaces it.
    ''' </summary>
    Private Sub DCOr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCOr.Enter
        If IsNt(C_Progetto) Then Exit Sub

        CaricaDcValuteGV()
        With DCOr
            .Select(0, Len(DCOr.Text))
        End With

    End Sub

End Class
