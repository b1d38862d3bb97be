' Computes single totals for reports. Each function builds SQL in the shared Ssql variable, opens
' it on the shared recordset rc over connection cn, reads the Totale column and closes rc again.
' Ledger sums come from the table named by NomeContabilità, which most ledger functions set to
' "Partitadoppia" when empty, and that change persists for later callers. Budget sums come from
' EstrazioneQuoteBudget and EstrazioneBudgetRealizzato. Most ledger queries drop whole
' transactions, matched on numerotransazione and idsede, that also post to opening, closing or
' transitory accounts, and the optional Anno narrows rows to one year. A NULL total leaves the
' result at 0.
Partial Module StampaRicevuta

    ''' <summary>
    ''' Sums credit minus debit (AvereRendiconto-DareRendiconto) on the Id_PatrApportoTerzi account
    ''' for one project, so a line with Avere 500 and Dare 200 adds 300. Without Anno it adds no
    ''' exclusion at all. With Anno it drops only transactions touching the two closing accounts and
    ''' keeps opening ones. F_IncrementoFondoAltri sums the same account but always drops opening
    ''' and closing transactions.
    ''' </summary>
    Public Function F_FondoAltri(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = vbEmpty) As Double

        F_FondoAltri = 0
        ' When IsNt reports the project id as empty, no query runs and 0 is returned.
        If IsNt(C_Progetto) = True Then Exit Function
        ' Assigning the default here changes the shared NomeContabilità for every later caller,
        ' not only this query.
        If IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"


        With rc

            '-----------------------------------------------------------------------------
            '20/04/2015
            '-----------------------------------------------------------------------------

            Ssql = "SELECT "
            ' The alias M is needed because the correlated NOT EXISTS subquery below refers to
            ' M.numerotransazione and M.idsede.
            Ssql = Ssql & vbCrLf & " SUM( AvereRendiconto-DareRendiconto) as Totale from " & NomeContabilità & " M"
            Ssql = Ssql & vbCrLf & " WHERE  "
            Ssql = Ssql & " (idconto= " & Id_PatrApportoTerzi() & ")"
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto

            ' Stringa_Unione is inserted before the closing parenthesis, so its text continues the
            ' project condition and must be valid SQL in that position.
            If S_Unione = True Then Ssql = Ssql & Stringa_Unione

            Ssql = Ssql & vbCrLf & " )"

            ' The default Anno is vbEmpty, which is zero. The year filter and the closing
            ' exclusion are both added only when IsNt judges Anno not empty.
            If IsNt(Anno) = False Then
                Ssql = Ssql & "  and year(datatransazione) = " & Anno

                Ssql = Ssql & vbCrLf & " and     "
                ' A transaction that has a line on either closing account is dropped in full,
                ' matched on numerotransazione and idsede, so its other lines on this account do
                ' not enter the sum either.
                Ssql = Ssql & vbCrLf & " (NOT EXISTS"
                Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
                Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
                Ssql = Ssql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
                Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
                Ssql = Ssql & vbCrLf & " or"
                Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
                Ssql = Ssql & vbCrLf & " ))) "
            End If

            ' rc is shared, so it must be closed on entry, since ADO raises an error when Open is
            ' called on an already open recordset.
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            ' SUM without GROUP BY returns exactly one row even when nothing matches, with a NULL
            ' Totale in that case; the null check then leaves the result at 0.
            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then
                    F_FondoAltri = .Fields("Totale").Value
                End If
            End If

            .Close()
        End With

    End Function
    ''' <summary>
    ''' Same credit-minus-debit sum, but over two accounts, Id_PatrApportoONG and
    ''' Id_PatrApportoPrivati. It always drops transactions touching the opening account or either
    ''' closing account, with or without Anno. So a grant of 1000 credited and 100 reversed gives
    ''' 900, while a transaction carrying an opening balance is ignored.
    ''' </summary>
    Public Function F_IncrementoFondoOng(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = vbEmpty) As Double

        F_IncrementoFondoOng = 0
        If IsNt(C_Progetto) = True Then Exit Function
        If IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"


        With rc

            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM( AvereRendiconto-DareRendiconto) as Totale from " & NomeContabilità & " M"
            Ssql = Ssql & vbCrLf & " WHERE  "
            ' Both account ids sit inside one parenthesised OR, so the following AND applies to
            ' either account.
            Ssql = Ssql & " (idconto= " & Id_PatrApportoONG() & " or idconto = " & Id_PatrApportoPrivati() & ")"
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto

            If S_Unione = True Then Ssql = Ssql & Stringa_Unione

            Ssql = Ssql & vbCrLf & " )"

            ' Here only the year filter depends on Anno; the exclusion block below is appended
            ' unconditionally.
            If IsNt(Anno) = False Then Ssql = Ssql & "  and year(datatransazione) = " & Anno

            Ssql = Ssql & vbCrLf & " and     "
            ' Three accounts are excluded, including the opening account, unlike the two-account
            ' exclusion in F_FondoAltri, which only applies with a year.
            Ssql = Ssql & vbCrLf & " (NOT EXISTS"
            Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
            Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
            Ssql = Ssql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
            Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & " Z.idconto = " & Id_contoApertura()
            Ssql = Ssql & vbCrLf & " ))) "

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then
                    F_IncrementoFondoOng = .Fields("Totale").Value
                End If
            End If

            .Close()
        End With

    End Function
    ''' <summary>
    ''' Sums credit minus debit on the same Id_PatrApportoTerzi account as F_FondoAltri. It always
    ''' drops transactions touching the opening or closing accounts, so only movements within the
    ''' period remain: one year with Anno, all years without.
    ''' </summary>
    Public Function F_IncrementoFondoAltri(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = vbEmpty) As Double

        F_IncrementoFondoAltri = 0
        If IsNt(C_Progetto) = True Then Exit Function
        If IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"


        With rc

            '-----------------------------------------------------------------------------
            '20/04/2015
            '-----------------------------------------------------------------------------

            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM( AvereRendiconto-DareRendiconto) as Totale from " & NomeContabilità & " M"
            Ssql = Ssql & vbCrLf & " WHERE  "
            Ssql = Ssql & " (idconto= " & Id_PatrApportoTerzi() & ")"
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto

            If S_Unione = True Then Ssql = Ssql & Stringa_Unione

            Ssql = Ssql & vbCrLf & " )"

            If IsNt(Anno) = False Then Ssql = Ssql & "  and year(datatransazione) = " & Anno

            Ssql = Ssql & vbCrLf & " and     "
            Ssql = Ssql & vbCrLf & " (NOT EXISTS"
            Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
            Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
            Ssql = Ssql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
            Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & " Z.idconto = " & Id_contoApertura()
            Ssql = Ssql & vbCrLf & " ))) "
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then
                    F_IncrementoFondoAltri = .Fields("Totale").Value
                End If
            End If

            .Close()
        End With

    End Function
    ''' <summary>
    ''' Credit-minus-debit sum on the Id_CreditiProgettiRealizzati account for one project. It never
    ''' excludes opening or closing transactions. Both its filter and its sign depend on the company
    ''' name in ApriDbSede.Nome_Azienda.
    ''' </summary>
    Public Function F_CreditiProgettiRealizzati(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = vbEmpty) As Double

        F_CreditiProgettiRealizzati = 0
        If IsNt(C_Progetto) = True Then Exit Function
        If IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"


        With rc

            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM( AvereRendiconto-DareRendiconto) as Totale from " & NomeContabilità & " M"
            Ssql = Ssql & vbCrLf & " WHERE  "
            Ssql = Ssql & " (idconto= " & Id_CreditiProgettiRealizzati() & ")"
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then Ssql = Ssql & Stringa_Unione
            Ssql = Ssql & vbCrLf & " )"

            ' The name is lowercased before the Like match, so the check ignores case. For a
            ' matching company only transactions that also post to the Id_ContoProventi account
            ' are counted.
            If LCase(ApriDbSede.Nome_Azienda) Like "*evdarex*" Then
                Ssql = Ssql & vbCrLf & " and      "
                Ssql = Ssql & vbCrLf & " ( EXISTS"
                Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
                Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
                Ssql = Ssql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
                Ssql = Ssql & " Z.idconto = " & Id_ContoProventi()
                Ssql = Ssql & vbCrLf & " ))) "

                ' For the matching company the year test is strictly less, so Anno = N sums years
                ' up to N-1. The else branch takes only year N.
                If IsNt(Anno) = False Then Ssql = Ssql & "  and year(datatransazione) < " & Anno
            Else
                If IsNt(Anno) = False Then Ssql = Ssql & "  and year(datatransazione) = " & Anno
            End If

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then
                    F_CreditiProgettiRealizzati = .Fields("Totale").Value
                End If
            End If

            .Close()
        End With

        ' The same company test flips the sign, so a credit-minus-debit of 400 comes back as -400
        ' for that company only. This test must stay identical to the one above to keep filter and
        ' sign in step.
        If LCase(ApriDbSede.Nome_Azienda) Like "*evdarex*" Then F_CreditiProgettiRealizzati = F_CreditiProgettiRealizzati * -1

    End Function

    ''' <summary>
    ''' Sums debit minus credit, the opposite sign of the fund functions, over ledger lines whose
    ''' account is listed in ContiForfait. It filters on idprogetto with Stringa_UnioneP, not on
    ''' idprogettorendiconto with Stringa_Unione. Opening and closing transactions are always
    ''' dropped.
    ''' </summary>
    Public Function F_SpesoForfait(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = vbEmpty) As Double

        F_SpesoForfait = 0
        If IsNt(C_Progetto) = True Then Exit Function
        If IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"


        With rc

            '-----------------------------------------------------------------------------
            '20/04/2015
            '-----------------------------------------------------------------------------

            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM( DareRendiconto-AvereRendiconto) as Totale from " & NomeContabilità & " M"

            ' The inner join keeps only lines whose account appears in ContiForfait. An account
            ' listed twice there has its lines counted twice.
            Ssql = Ssql & vbCrLf & " inner join ContiForfait AS C on c.idconto = M.idconto"

            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogetto = " & C_Progetto
            If S_Unione = True Then Ssql = Ssql & Stringa_UnioneP
            Ssql = Ssql & vbCrLf & " )"
            If IsNt(Anno) = False Then Ssql = Ssql & "  and year(datatransazione) = " & Anno
            Ssql = Ssql & vbCrLf & " and     "
            Ssql = Ssql & vbCrLf & " (NOT EXISTS"
            Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
            Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
            Ssql = Ssql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
            Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & " Z.idconto = " & Id_contoApertura()
            Ssql = Ssql & vbCrLf & " ))) "
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            ' The aggregate returns a single row, so the loop body runs once. Accumulating gives
            ' the same value as assigning and still skips a NULL total.
            Do While .EOF = False

                If IsNt(.Fields("Totale").Value) = False Then
                    F_SpesoForfait = F_SpesoForfait + .Fields("Totale").Value
                End If

                .MoveNext()
            Loop

            .Close()
        End With

    End Function
    ''' <summary>
    ''' Sums budgeteuro for one IdAreaBil, limited to idprogetto above 10000001 and to rows whose
    ''' cofin is zero or NULL, and rounds to two decimals. The result is not preset to 0; the Double
    ''' default of 0 is returned when nothing matches or an error occurs before assignment.
    ''' </summary>
    Public Function F_TotaleImponibileForfait(ByRef Area As Double, Optional ByRef Anno As Integer = vbEmpty) As Double


        With rc

            '-----------------------------------------------------------------------------
            '20/04/2015
            '-----------------------------------------------------------------------------

            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM( budgeteuro) as Totale from EstrazioneQuoteBudget "

            Ssql = Ssql & " where idprogetto > 10000001 and IdAreaBil = " & Area

            ' Zero and NULL cofin are treated alike, so a NULL row counts here and not in
            ' F_TotaleImponibileForfaitCofin.
            Ssql = Ssql & vbCrLf & " and (cofin =0 or cofin is null)"


            ' From here a runtime error jumps to Errori. Its description is shown in a message box
            ' and the function returns the result it had so far.
            On Error GoTo Errori
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then
                    F_TotaleImponibileForfait = Math.Round(.Fields("Totale").Value, 2)
                End If
            End If

            .Close()
        End With
' Normal completion also falls through this label. Err.Number is then 0, so no message appears,
' and On Error GoTo 0 switches the handler off before returning.
Errori:
        If Err.Number <> 0 Then MsgBox(Err.Description)
        On Error GoTo 0
    End Function
    ''' <summary>
    ''' Exact complement of F_TotaleImponibileForfait on the same area and project range. NOT (cofin
    ''' = 0 OR cofin IS NULL) is false for NULL, so NULL rows fall only on the other side. Example:
    ''' rows of 1000 (cofin 0), 500 (NULL) and 300 (cofin 1) give 1500 there and 300 here.
    ''' </summary>
    Public Function F_TotaleImponibileForfaitCofin(ByRef Area As Double, Optional ByRef Anno As Integer = vbEmpty) As Double

        F_TotaleImponibileForfaitCofin = 0
        With rc

            '-----------------------------------------------------------------------------
            '20/04/2015
            '-----------------------------------------------------------------------------

            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM( budgeteuro) as Totale from EstrazioneQuoteBudget "

            Ssql = Ssql & " where idprogetto > 10000001 and IdAreaBil = " & Area
            Ssql = Ssql & vbCrLf & " and not (cofin =0 or cofin is null)"

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then
                    F_TotaleImponibileForfaitCofin = Math.Round(.Fields("Totale").Value, 2)
                End If
            End If

            .Close()
        End With

    End Function
    ''' <summary>
    ''' Sums budgeteuro times quotaforfait for the area and divides by 100, so quotaforfait acts as
    ''' a percentage: a row of 2000 at 7 gives 14000 / 100 = 140.00. There is no cofin filter, so
    ''' the rows of both previous functions are included.
    ''' </summary>
    Public Function F_TotaleQuoteForfait(ByRef Area As Double, Optional ByRef Anno As Integer = vbEmpty) As Double

        F_TotaleQuoteForfait = 0

        With rc

            '-----------------------------------------------------------------------------
            '20/04/2015
            '-----------------------------------------------------------------------------

            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM( budgeteuro*quotaforfait) as Totale from EstrazioneQuoteBudget "

            Ssql = Ssql & " where idprogetto > 10000001 and idareabil = " & Area

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then
                    ' The division applies to the summed value before rounding to two decimals. A
                    ' row whose quotaforfait or budgeteuro is NULL adds nothing to the SUM.
                    F_TotaleQuoteForfait = Math.Round(.Fields("Totale").Value / 100, 2)
                End If
            End If

            .Close()
        End With

    End Function
    ''' <summary>
    ''' Debit-minus-credit balance of one account across all projects, optionally for one year. The
    ''' exclusion clauses are built in the separate variable sql and appended to Ssql. The outer
    ''' table has no alias, so its columns are qualified with NomeContabilità and the subqueries can
    ''' reach the outer row.
    ''' </summary>
    Public Function F_TotaleConto(ByRef C_Conto As Double, Optional ByRef Anno As Integer = vbEmpty) As Double

        F_TotaleConto = 0
        If IsNt(C_Conto) = True Then Exit Function

        If IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"


        With rc

            '-----------------------------------------------------------------------------
            '20/04/2015
            '-----------------------------------------------------------------------------

            Ssql = "SELECT "
            Ssql = Ssql & " SUM( DareRendiconto-AvereRendiconto) as Totale from " & NomeContabilità & " "
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & " " & NomeContabilità & ".idconto = " & C_Conto

            If IsNt(Anno) = False Then
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & "  year(" & NomeContabilità & ".datatransazione) = " & Anno
            End If

            ' First exclusion: transactions posting to the transitory account. It is
            ' F_IdContoTransitorioE when F_UsaCaEconomico returns True, otherwise
            ' F_IdContoTransitorio.
            sql = " and not exists (select numerotransazione from partitadoppia b"
            sql = sql & vbCrLf & " where b.numerotransazione = " & NomeContabilità & ".numerotransazione "
            sql = sql & vbCrLf & " and b.idsede = " & NomeContabilità & ".idsede "

            If F_UsaCaEconomico() = True Then
                sql = sql & vbCrLf & " and b.idconto = " & F_IdContoTransitorioE()
            Else
                sql = sql & vbCrLf & " and b.idconto = " & F_IdContoTransitorio()
            End If
            sql = sql & vbCrLf & ")"

            ' Second exclusion: opening and both closing accounts. The two NOT EXISTS clauses are
            ' ANDed, so a transaction touching any of the four accounts is dropped.
            sql = sql & vbCrLf & " and not exists (select numerotransazione from partitadoppia b"
            sql = sql & vbCrLf & " where b.numerotransazione = " & NomeContabilità & ".numerotransazione "
            sql = sql & vbCrLf & " and b.idsede = " & NomeContabilità & ".idsede "
            sql = sql & vbCrLf & " and ("

            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & "   ))"

            Ssql = Ssql & sql

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then
                    F_TotaleConto = .Fields("Totale").Value
                End If
            End If

            .Close()
        End With

    End Function
    ''' <summary>
    ''' Same balance and exclusions as F_TotaleConto, further restricted to rows whose idsedeamm
    ''' equals C_Sede. If either id is reported empty, 0 is returned without a query. The sede
    ''' filter uses idsedeamm, while the subqueries match transactions on idsede.
    ''' </summary>
    Public Function F_TotaleContoSede(ByRef C_Conto As Double, ByRef C_Sede As Double, Optional ByRef Anno As Integer = vbEmpty) As Double

        F_TotaleContoSede = 0
        If IsNt(C_Conto) = True Then Exit Function
        If IsNt(C_Sede) = True Then Exit Function

        If IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"

        With rc

            '-----------------------------------------------------------------------------
            '20/04/2015
            '-----------------------------------------------------------------------------

            Ssql = "SELECT "
            Ssql = Ssql & " SUM( DareRendiconto-AvereRendiconto) as Totale from " & NomeContabilità & " "
            Ssql = Ssql & vbCrLf & " where "
            ' Outer columns are unqualified here, but the subqueries still correlate through the
            ' full table name, which works because the outer table has no alias.
            Ssql = Ssql & " idconto = " & C_Conto
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & " idsedeamm = " & C_Sede

            If IsNt(Anno) = False Then
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & "  year(datatransazione) = " & Anno
            End If

            sql = " and not exists (select numerotransazione from partitadoppia b"
            sql = sql & vbCrLf & " where b.numerotransazione = " & NomeContabilità & ".numerotransazione "
            sql = sql & vbCrLf & " and b.idsede = " & NomeContabilità & ".idsede "

            If F_UsaCaEconomico() = True Then
                sql = sql & vbCrLf & " and b.idconto = " & F_IdContoTransitorioE()
            Else
                sql = sql & vbCrLf & " and b.idconto = " & F_IdContoTransitorio()
            End If
            sql = sql & vbCrLf & ")"

            sql = sql & vbCrLf & " and not exists (select numerotransazione from partitadoppia b"
            sql = sql & vbCrLf & " where b.numerotransazione = " & NomeContabilità & ".numerotransazione "
            sql = sql & vbCrLf & " and b.idsede = " & NomeContabilità & ".idsede "
            sql = sql & vbCrLf & " and ("

            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & "   ))"

            Ssql = Ssql & sql

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then
                    F_TotaleContoSede = .Fields("Totale").Value
                End If
            End If

            .Close()
        End With

    End Function
    ''' <summary>
    ''' Sums BudgetRealizzato from EstrazioneBudgetRealizzato for one project, extended by
    ''' Stringa_UnioneP when S_Unione is set. No ledger table or opening/closing exclusion is
    ''' involved, so NomeContabilità is not used.
    ''' </summary>
    Public Function F_BudgetRealizzato(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = vbEmpty) As Double

        F_BudgetRealizzato = 0
        If IsNt(C_Progetto) = True Then Exit Function


        With rc

            '-----------------------------------------------------------------------------
            '20/04/2015
            '-----------------------------------------------------------------------------

            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM( BudgetRealizzato) as Totale from EstrazioneBudgetRealizzato "
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogetto = " & C_Progetto

            If S_Unione = True Then Ssql = Ssql & Stringa_UnioneP

            Ssql = Ssql & vbCrLf & " )"
            ' The year filter compares the stored anno column, not the year of a date.
            If IsNt(Anno) = False Then Ssql = Ssql & "  and anno = " & Anno

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then
                    F_BudgetRealizzato = .Fields("Totale").Value
                End If
            End If

            .Close()
        End With

    End Function
    ''' <summary>
    ''' Debit-minus-credit sum for one project, counting only transactions that also contain a line
    ''' on an account whose IdGruppi matches 'C.IV.%.2' with IDMastro 3. It does not default
    ''' NomeContabilità, so the table name must already be set when it runs.
    ''' </summary>
    Public Function F_PagatoLoco(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = vbEmpty) As Double

        ' Exiting here returns the Double default of 0, even though the explicit assignment comes
        ' later inside the With.
        If IsNt(C_Progetto) = True Then Exit Function

        With rc
            F_PagatoLoco = 0
            '-----------------------------------------------------------------------------
            '19/06/2020
            '-----------------------------------------------------------------------------

            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & "   SUM(DareRendiconto-AvereRendiconto) as Totale  "
            Ssql = Ssql & vbCrLf & " from  " & NomeContabilità & " C   "
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogetto = " & C_Progetto

            If S_Unione = True Then Ssql = Ssql & Stringa_UnioneP

            Ssql = Ssql & vbCrLf & " )"
            If IsNt(Anno) = False Then Ssql = Ssql & "  and year(datatransazione) = " & Anno


            Ssql = Ssql & vbCrLf & "  and ( "
            Ssql = Ssql & vbCrLf & "   exists "
            Ssql = Ssql & vbCrLf & "  ("
            Ssql = Ssql & vbCrLf & "   select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
            Ssql = Ssql & vbCrLf & "  where D.numerotransazione =C.NumeroTransazione"
            Ssql = Ssql & vbCrLf & "  and D.idsede =C.IdSede"
            Ssql = Ssql & vbCrLf & " and "
            ' In the LIKE pattern, % matches any run of characters and the dots are literal, so
            ' both C.IV.1.2 and C.IV.10.2 match.
            Ssql = Ssql & vbCrLf & " (conti.IdGruppi like N'C.IV.%.2' and conti.IDMastro = 3)"
            Ssql = Ssql & vbCrLf & "  )     "
            Ssql = Ssql & vbCrLf & "  )     "

            '-----------------------------------------------------------------------------------------------
            On Error GoTo Errori
            ' An error in Open or the read jumps to the Errori label, which holds no code, so the
            ' function returns silently with the value set so far, normally 0.
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then
                    F_PagatoLoco = .Fields("Totale").Value
                End If
            End If

            .Close()
Errori:

        End With
    End Function
End Module
