' Builds SQL Server views over the PartitadoppiaValuta ledger by string concatenation and runs
' them through the module-level connection cn, reusing the shared sql variable.
' StringaValutaBilancioLoco returns a WHERE fragment that begins with AND.
' StampaBilancioValutaSpesoLoco appends that fragment after its date condition to create
' StampaBilancioSpesoLoco. CaricaValutaFornitoriParzialeDonor builds MastriFornitoriAccesValute on
' its own. Both subs drop their view before recreating it and ignore errors from the drop. Both
' views leave out any transaction that has a line on the opening or closing accounts read from
' Funzioni_leggi_conto_fornitori.
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Windows.Forms

Partial Module StampaRicevutaValuta
    ''' <summary>
    ''' Returns a condition that starts with " AND ", so it must follow a complete WHERE condition.
    ''' It names the outer tables PartitadoppiaValuta and elencosedi, so the caller's FROM must join
    ''' both. It keeps a row only when its site's idstato equals CCStato and its transaction has a
    ''' qualifying line and no opening or closing line.
    ''' </summary>
    Public Function StringaValutaBilancioLoco(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef CCStato As Integer) As String
        Dim stringa As String

        stringa = ""
        stringa = stringa & " AND "
        stringa = stringa & "("
        stringa = stringa & " elencosedi.idstato=" & CCStato
        stringa = stringa & " )"
        stringa = stringa & "and "
        stringa = stringa & " ( "

        stringa = stringa & "EXISTS"
        stringa = stringa & " ("
        stringa = stringa & "SELECT  * FROM  PartitadoppiaValuta AS C "
        stringa = stringa & " left JOIN contatti "
        stringa = stringa & " ON C.IDcontatto = contatti.IDcontatto"
        stringa = stringa & " INNER JOIN gruppicoge ON gruppicoge.IDGruppo= C.idgruppo"
        stringa = stringa & " where "
        stringa = stringa & "("
        stringa = stringa & "("

        ' StringaFinCashLoco is pasted in as raw SQL, so it must be a complete boolean expression
        ' over alias C.
        stringa = stringa & Funzioni_leggi_conto_fornitori.StringaFinCashLoco
        stringa = stringa & " OR"
        stringa = stringa & " C.idconto = " & IdTerzi
        stringa = stringa & ")"
        ' The contact branch depends on the module-level C_Stato, while its state test uses
        ' CCStato. With C_Stato = 1, only cash lines or IdTerzi lines can satisfy the EXISTS.
        If C_Stato > 1 Then
            stringa = stringa & " or"
            ' Requiring a contact keeps the LEFT JOIN's unmatched rows out of this branch, since
            ' their contatti.IdStato would be null.
            stringa = stringa & " (C.idcontatto >0 "
            stringa = stringa & " And"
            stringa = stringa & " contatti.IdStato =" & CCStato
            stringa = stringa & ")"
        End If
        stringa = stringa & " )"
        stringa = stringa & " and  "
        stringa = stringa & " ("
        ' This correlation ties the EXISTS to the outer row's transaction, identified by
        ' NumeroTransazione plus IdSede. Without it, any qualifying line anywhere in the table
        ' would let every row through.
        stringa = stringa & " PartitadoppiaValuta.NumeroTransazione = c.NumeroTransazione"
        stringa = stringa & " AND PartitadoppiaValuta.IdSede = c.IdSede "
        stringa = stringa & ")"
        stringa = stringa & " ))"


        ' Drops every line of a transaction that also posts to the opening or either closing
        ' account, so carry-forward entries never reach the balance.
        stringa = stringa & " and (NOT EXISTS"
        stringa = stringa & " (SELECT  * FROM  PartitadoppiaValuta AS B "
        stringa = stringa & "  WHERE"
        stringa = stringa & " B.NumeroTransazione = PartitadoppiaValuta.NumeroTransazione"
        stringa = stringa & " and B.idsede = PartitadoppiaValuta.idsede"
        stringa = stringa & " and ("
        stringa = stringa & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
        stringa = stringa & " or"
        stringa = stringa & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
        stringa = stringa & " or"
        stringa = stringa & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
        ' The three closing parentheses close the idconto group, the subquery and the "and (NOT
        ' EXISTS" group.
        stringa = stringa & " )))  "

        StringaValutaBilancioLoco = stringa
    End Function

    ''' <summary>
    ''' The parameters take the end date before the start date, which is the reverse of
    ''' StringaValutaBilancioLoco, so callers must pass them in this order.
    ''' </summary>
    Public Sub StampaBilancioValutaSpesoLoco(ByRef DataFine As Date, ByRef DataInizio As Date, ByRef CCStato As Integer)

        Funzioni_leggi_conto_fornitori.IdgruppoLeggiCash(IdCassa, IdBanca, idTransf, idTransf1, IdTerzi, IdTerzi1, IdDonor)
        ' This check runs after IdgruppoLeggiCash, so those ids are loaded even when the sub then
        ' returns. An early return leaves the existing view unchanged.
        If IsNothing.IsNt(DataInizio) Or IsNothing.IsNt(DataFine) Then Exit Sub

        ' The drop fails when the view does not exist yet, as on a first run, so its error is
        ' ignored. On Error GoTo 0 then makes a failing CREATE raise to the caller.
        On Error Resume Next
        sql = "drop view StampaBilancioSpesoLoco"
        cn.Execute(sql)
        On Error GoTo 0
        ApriDbSede.Stringa = VerificaEsistenzaBudget.F_TabBudget(Id_Progetto)
        sql = " CREATE VIEW [StampaBilancioSpesoLoco] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " gruppicoge.IdGruppi, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem, "
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.Dettagli, "
        ' Euro deposits minus euro withdrawals for each account group. For example, 500 deposited
        ' and 200 withdrawn gives a Saldo of 300.
        sql = sql & vbCrLf & " Sum(eurodepositi-EuroPrelievi) AS Saldo"
        sql = sql & vbCrLf & ", gruppicoge.idgruppo "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " OrdineBilancio INNER JOIN gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro"
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " INNER JOIN PartitadoppiaValuta ON gruppicoge.IDGruppo = PartitadoppiaValuta.idgruppo"
        ' The site is joined on idsedecompetenza, so the CCStato filter in the appended fragment
        ' applies to the competence site's state.
        sql = sql & vbCrLf & " INNER JOIN elencosedi ON PartitadoppiaValuta.idsedecompetenza = elencosedi.idsede"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (("
        sql = sql & vbCrLf & " (PartitadoppiaValuta.DataTransazione) "
        ' BETWEEN includes both ends, so transactions dated on DataInizio or DataFine are counted.
        sql = sql & vbCrLf & " Between " & StringaData(DataInizio)
        sql = sql & vbCrLf & " And " & StringaData(DataFine)
        sql = sql & vbCrLf & " ))"
        ' The fragment has to sit here, after the date condition and before GROUP BY, because it
        ' starts with AND.
        sql = sql & StringaValutaBilancioLoco(DataInizio, DataFine, CCStato)
        ' Every non-aggregated column in the SELECT is listed here. A column added to the SELECT
        ' must also be added to the GROUP BY or the CREATE fails.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " gruppicoge.IdGruppi, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem, "
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.Dettagli"
        sql = sql & vbCrLf & ", gruppicoge.idgruppo "
        cn.Execute(sql)

    End Sub

    ''' <summary>
    ''' Creates MastriFornitoriAccesValute: ledger lines in the period for contacts of type 2, 3 or
    ''' 8, each with Totale. Totale is the contact's euro withdrawals on the same report project
    ''' from DataBilancio to DataFine. Only rows whose Totale exceeds C_Importo are kept. DataInizio
    ''' is ByRef and can be moved back for the caller.
    ''' </summary>
    Public Sub CaricaValutaFornitoriParzialeDonor(ByRef DataBilancio As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Integer, ByRef MastroInizio As String, ByRef MastroFine As String, ByRef C_SedeAmm As Integer, ByRef C_Importo As Decimal)
        ' Until the handler set further down, any error, including a failed drop, is skipped and
        ' execution continues.
        On Error Resume Next
        sql = "drop view MastriFornitoriAccesValute"
        cn.Execute(sql)
        sql = " CREATE VIEW [MastriFornitoriAccesValute] AS "
        Dim DataIn As Date
        ' DateSerial normalises day zero to the previous month's last day, so a DataInizio of 1
        ' March gives the last day of February.
        DataIn = DateSerial(Year(DataInizio), Month(DataInizio), DateAndTime.Day(DataInizio) - 1)

        ' When DataBilancio is earlier, the listed period starts at DataBilancio. For example,
        ' DataBilancio of 1 January and DataInizio of 1 March lists rows from 1 January, and the
        ' caller's variable changes too.
        If DataBilancio < DataInizio Then
            DataInizio = DataBilancio
        End If
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " PartitadoppiaValuta.isoValuta, partitadoppiaValuta.idstato,contatti.IdTipoAnagrafica,"
        sql = sql & vbCrLf & " contatti.NomeSocietà,"
        ' The period bounds are written into the view as constant columns, after any adjustment
        ' above.
        sql = sql & vbCrLf & StringaData(DataInizio) & " As DataInizio,"
        sql = sql & vbCrLf & StringaData(DataFine) & " As DataFine,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.IdProgetto, "
        sql = sql & vbCrLf & " PartitadoppiaValuta.IDContatto, "
        sql = sql & vbCrLf & " PartitadoppiaValuta.IdValuta,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.idsedecompetenza,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.idsedeamm,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.idprogettorendiconto,"
        ' Rows are filtered on DataReport, which the view exposes under the name DataTransazione.
        sql = sql & vbCrLf & " DataReport as DataTransazione,"
        sql = sql & vbCrLf & " Description,"
        sql = sql & vbCrLf & " Ref_Nr,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.ImportoDepositi,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.ImportoPrelievi,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.EuroDepositi,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.EuroPrelievi,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.NumeroTransazione, "
        sql = sql & vbCrLf & " PartitadoppiaValuta.Idsede"
        ' Totale repeats the same value on every row of one contact and project. It uses the same
        ' opening and closing exclusion as the outer rows.
        sql = sql & vbCrLf & ", (select sum (C.EuroPrelievi)"
        sql = sql & vbCrLf & "   from PartitadoppiaValuta as C "
        sql = sql & vbCrLf & "   where c.idcontatto = PartitadoppiaValuta.idcontatto"
        sql = sql & vbCrLf & "   AND C.idprogettorendiconto= PartitadoppiaValuta.idprogettorendiconto"
        sql = sql & vbCrLf & "   AND C.DataReport Between " & StringaData(DataBilancio)
        sql = sql & vbCrLf & "   And " & StringaData(DataFine)
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  * FROM  PartitadoppiaValuta AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.numerotransazione = C.numerotransazione"
        sql = sql & vbCrLf & " and B.idsede = C.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
        sql = sql & vbCrLf & "))) "
        sql = sql & vbCrLf & "   )"
        sql = sql & vbCrLf & " AS Totale "

        sql = sql & vbCrLf & " From PartitadoppiaValuta inner join contatti on contatti.idcontatto = PartitadoppiaValuta.idcontatto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ( "
        sql = sql & vbCrLf & " PartitadoppiaValuta.DataReport between " & StringaData(DataInizio)
        sql = sql & vbCrLf & " And " & StringaData(DataFine)
        sql = sql & vbCrLf & " ) "
        ' Each optional filter is added only when IsNothing.IsNt reports a value, so an empty
        ' argument widens the view.
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " PartitadoppiaValuta.idprogettorendiconto= " & C_Progetto
        End If
        If IsNothing.IsNt(C_SedeAmm) = False Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " PartitadoppiaValuta.idsedeAmm=" & C_SedeAmm
        End If
        If IsNothing.IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " PartitadoppiaValuta.idsedecompetenza=" & C_Sede
        End If
        ' The name range applies only when both bounds are given. Doubling quotes keeps the
        ' literal intact, so O'Neil becomes O''Neil.
        If IsNothing.IsNt(MastroInizio) = False And IsNothing.IsNt(MastroFine) = False Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " contatti.NomeSocietà between '"
            sql = sql & Replace(MastroInizio, "'", "''") & "' And '"
            sql = sql & Replace(MastroFine, "'", "''") & "' "
        End If
        sql = sql & vbCrLf & " and (contatti.IdTipoAnagrafica=2 or contatti.IdTipoAnagrafica=3 or contatti.IdTipoAnagrafica=8)"

        ' Uses the same exclusion as inside Totale, so the listed rows and their totals count the
        ' same transactions.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  * FROM  PartitadoppiaValuta AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.numerotransazione = PartitadoppiaValuta.numerotransazione"
        sql = sql & vbCrLf & " and B.idsede = PartitadoppiaValuta.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
        sql = sql & vbCrLf & "))) "

        ' This repeats the Totale expression because WHERE cannot refer to a SELECT alias, so both
        ' copies must change together. The comparison is strict, so a total equal to C_Importo is
        ' left out.
        sql = sql & vbCrLf & " and   (select sum (C.EuroPrelievi)"
        sql = sql & vbCrLf & "   from PartitadoppiaValuta as C "
        sql = sql & vbCrLf & "   where c.idcontatto = PartitadoppiaValuta.idcontatto"
        sql = sql & vbCrLf & "   AND C.idprogettorendiconto= PartitadoppiaValuta.idprogettorendiconto"
        sql = sql & vbCrLf & "   AND C.DataReport Between " & StringaData(DataBilancio)
        sql = sql & vbCrLf & "   And " & StringaData(DataFine)
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  * FROM  PartitadoppiaValuta AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.numerotransazione = C.numerotransazione"
        sql = sql & vbCrLf & " and B.idsede = C.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
        sql = sql & vbCrLf & "))) "
        ' The invariant culture writes the threshold with a dot, for example 1500.5, which the SQL
        ' parser accepts whatever the user's locale.
        sql = sql & vbCrLf & "   )>" & C_Importo.ToString(System.Globalization.CultureInfo.InvariantCulture)

        ' If the CREATE fails, control jumps to L0. Its Resume Next continues at Exit Sub, so the
        ' sub returns normally and the caller is not told.
        On Error GoTo L0
        cn.Execute(sql)
        Exit Sub
L0:
        Resume Next
    End Sub
End Module
