' Rebuilds the database view MastriFornitoriAcces, which lists ledger movements per contact for a
' reporting period, and runs the CREATE statement through EseguiSqlComm. The single procedure
' drops the old view, then builds the new view's SQL as one string in the shared Sql variable.
' When the balance date falls before the period start, the view begins with one aggregated
' carry-forward row per group, joined by UNION to the period's detail rows. Optional project,
' seat, administrative seat and name-range arguments add matching WHERE clauses. Detail rows are
' kept only for contacts whose period outflows exceed C_Importo.
Imports System.Data.SqlClient
Imports System.ComponentModel

Partial Module StampeBilanci1_14

    ''' <summary>
    ''' DataBilancio to the day before DataInizio is the carry-forward window, and DataInizio to
    ''' DataFine is the detail window. An argument that IsNothing.IsNt reports as unset adds no
    ''' filter. Excl additionally drops period transactions that touch a closing account.
    ''' C_TipoAnagrafe filters only the carry-forward part.
    ''' </summary>
    Sub CaricaFornitoriParziale(ByRef DataBilancio As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Integer, ByRef MastroInizio As String, ByRef MastroFine As String, ByRef C_SedeAmm As Double, ByRef C_Importo As Decimal, Optional ByRef Excl As Boolean = False, Optional ByRef C_TipoAnagrafe As Double = Nothing)
        ' The first DROP fails when the view does not yet exist, and this handler lets the
        ' procedure continue into building the CREATE statement.
        On Error Resume Next
        Dim Datafine2 As Date

        ' The view has to be dropped first because CREATE VIEW fails on an existing name.
        Sql = "drop view MastriFornitoriAcces"
        EseguiSqlComm(Sql)

        Sql = " CREATE VIEW [MastriFornitoriAcces] AS "
        ' DateSerial rolls a day of zero back into the previous month, so a start on the 1st
        ' yields the last day of the month before. This is the last day of the carry-forward
        ' window.
        Datafine2 = DateSerial(Year(DataInizio), Month(DataInizio), Day(DataInizio) - 1)

        ' The ledger table name is spliced into every FROM clause below, so it must be set before
        ' any SQL text is built.
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        ' The carry-forward block is emitted only when there is a gap between the balance date and
        ' the period start. Otherwise the view holds just the detail SELECT.
        If DataBilancio < DataInizio Then
            Sql = Sql & vbCrLf & " SELECT "
            Sql = Sql & vbCrLf & "contatti.IdTipoAnagrafica,"
            Sql = Sql & vbCrLf & "contatti.NomeSocietà,"
            Sql = Sql & vbCrLf & StringaData(DataInizio) & " As DataInizio,"
            Sql = Sql & vbCrLf & StringaData(DataFine) & " As Datafine,"
            Sql = Sql & vbCrLf & "  P.IdProgetto, "
            Sql = Sql & vbCrLf & "  P.IDContatto, "
            ' Each column of this SELECT must line up by position with the detail SELECT after
            ' UNION. So when a grouping flag is off, a constant stands in for the column and
            ' nothing is grouped on it.
            If RaggruppaValuta = True Then Sql = Sql & vbCrLf & "  P.IdValuta," Else Sql = Sql & vbCrLf & "1001 as IdValuta,"

            ' A filter on a seat forces grouping by that seat even when RaggruppaSede is off. The
            ' same rule applies to the administrative seat and the project below.
            If RaggruppaSede = True Or IsNothing.IsNt(C_Sede) = False Then
                Sql = Sql & vbCrLf & "  P.idsedecompetenza,"
            Else
                Sql = Sql & vbCrLf & "0 as idsedecompetenza,"
            End If
            If RaggruppaSedeAmm = True Or IsNothing.IsNt(C_SedeAmm) = False Then
                Sql = Sql & vbCrLf & "  P.idsedeamm,"
            Else
                Sql = Sql & vbCrLf & "0 as idsedeamm,"
            End If

            If RaggruppaProgetto = True Or IsNothing.IsNt(C_Progetto) = False Then
                Sql = Sql & vbCrLf & "  P.idprogettorendiconto,"
            Else
                Sql = Sql & vbCrLf & "0 as idprogettorendiconto,"
            End If
            ' Carry-forward rows are dated at the period start, so they sort ahead of that
            ' period's movements.
            Sql = Sql & vbCrLf & StringaData(DataInizio) & " AS DataTransazione,"
            Sql = Sql & vbCrLf & StringaData(DataInizio) & " As DataFattura, "
            Sql = Sql & vbCrLf & "'' as NumeroFatturaAcquisto, "
            Sql = Sql & vbCrLf & "'Riporto dal periodo precedente' as Description,"
            Sql = Sql & vbCrLf & "' ' as Ref_Nr,"
            ' Amounts are summed over the whole carry-forward window and cast to two decimals.
            ' Totale is fixed at 0 for these rows.
            Sql = Sql & vbCrLf & "cast(Sum( P.ImportoDepositi)  AS decimal(18, 2)) AS ImportoDepositi,"
            Sql = Sql & vbCrLf & "cast(Sum( P.ImportoPrelievi)  AS decimal(18, 2)) AS importoprelievi,"
            Sql = Sql & vbCrLf & "cast(Sum( P.EuroDepositi)  AS decimal(18, 2)) AS eurodepositi,"
            Sql = Sql & vbCrLf & "cast(Sum( P.EuroPrelievi)  AS decimal(18, 2)) AS EuroPrelievi,"
            Sql = Sql & vbCrLf & "0 as NumeroTransazione,"
            Sql = Sql & vbCrLf & "0 as idsede, 0 as Totale,"
            Sql = Sql & vbCrLf & "0 As IdTransazione"

            ' The inner join drops ledger rows whose contact has no match in contatti.
            Sql = Sql & vbCrLf & "From " & NomeContabilità & " AS P  INNER  join contatti on contatti.idcontatto =  P.idcontatto"


            Sql = Sql & vbCrLf & "where "
            Sql = Sql & vbCrLf & "( "
            ' Both window ends are inclusive, because BETWEEN includes its bounds.
            Sql = Sql & vbCrLf & " " & " P.DataTransazione between " & StringaData(DataBilancio)
            Sql = Sql & vbCrLf & " And " & StringaData(Datafine2)

            Sql = Sql & vbCrLf & " ) "

            ' This type filter exists only in the carry-forward part. The detail part instead uses
            ' the fixed type list further down.
            If IsNothing.IsNt(C_TipoAnagrafe) = False Then
                Sql = Sql & vbCrLf & " And "
                Sql = Sql & vbCrLf & "(idtipoanagrafica= " & C_TipoAnagrafe & ")"
            End If

            If IsNothing.IsNt(C_Progetto) = False Then
                Sql = Sql & vbCrLf & " And "
                Sql = Sql & vbCrLf & "( P.idprogettorendiconto= " & C_Progetto & ")"
            End If

            If IsNothing.IsNt(C_SedeAmm) = False Then
                Sql = Sql & vbCrLf & " And "
                Sql = Sql & vbCrLf & "( P.idsedeAmm=" & C_SedeAmm & ")"
            End If

            If IsNothing.IsNt(C_Sede) = False Then
                Sql = Sql & vbCrLf & " And "
                Sql = Sql & vbCrLf & "( P.idsedecompetenza=" & C_Sede
                Sql = Sql & vbCrLf & ") "
            End If

            ' The name range applies only when both bounds are set. Single quotes are doubled so
            ' that a name containing an apostrophe stays inside the SQL literal.
            If IsNothing.IsNt(MastroInizio) = False And IsNothing.IsNt(MastroFine) = False Then
                Sql = Sql & vbCrLf & " And "
                Sql = Sql & vbCrLf & "contatti.NomeSocietà between '" & Replace(MastroInizio, "'", "''") & "' And '" & Replace(MastroFine, "'", "''") & "' "
            End If

            ' A row is excluded when any row of the same transaction (same NumeroTransazione and
            ' idsede) is posted to the opening account or to either closing account. This keeps
            ' opening and closing entries out of the carry-forward.
            Sql = Sql & vbCrLf & "and (NOT EXISTS"
            Sql = Sql & vbCrLf & "(SELECT idconto FROM  " & NomeContabilità & " AS B  "
            Sql = Sql & vbCrLf & " " & " WHERE"
            Sql = Sql & vbCrLf & "(B.numerotransazione =  P.numerotransazione"
            Sql = Sql & vbCrLf & "and B.idsede =  P.idsede)"
            Sql = Sql & vbCrLf & "and ("
            Sql = Sql & vbCrLf & "b.idconto = " & Id_contoApertura()
            Sql = Sql & vbCrLf & "or"
            Sql = Sql & vbCrLf & "b.idconto = " & Id_contoChiusuraP()
            Sql = Sql & vbCrLf & "or"
            Sql = Sql & vbCrLf & "b.idconto = " & Id_contoChiusuraE()
            Sql = Sql & vbCrLf & ")))"
            ' The GROUP BY is built under the same conditions as the SELECT list above, so every
            ' non-constant, non-aggregated column appears in it.
            Sql = Sql & vbCrLf & " GROUP BY "
            Sql = Sql & vbCrLf & "contatti.IdTipoAnagrafica,"
            Sql = Sql & vbCrLf & "contatti.NomeSocietà,"
            Sql = Sql & vbCrLf & "  P.idprogetto, "
            If RaggruppaValuta = True Then Sql = Sql & vbCrLf & "  P.IdValuta,"
            If RaggruppaSede = True Or IsNothing.IsNt(C_Sede) = False Then Sql = Sql & vbCrLf & "  P.idsedecompetenza,"
            If RaggruppaSedeAmm = True Or IsNothing.IsNt(C_SedeAmm) = False Then Sql = Sql & vbCrLf & "  P.idsedeamm,"
            If RaggruppaProgetto = True Or IsNothing.IsNt(C_Progetto) = False Then Sql = Sql & vbCrLf & "  P.idprogettorendiconto,"
            Sql = Sql & vbCrLf & "  P.IDContatto"

            ' UNION, unlike UNION ALL, also removes identical rows from the combined result.
            Sql = Sql & vbCrLf & "UNION "
        End If

        ' The detail part returns one row per ledger line in the period, taking the currency,
        ' seat, administrative-seat and project columns straight from the ledger.
        Sql = Sql & vbCrLf & "SELECT "
        Sql = Sql & vbCrLf & "contatti.IdTipoAnagrafica,"
        Sql = Sql & vbCrLf & "contatti.NomeSocietà,"
        Sql = Sql & vbCrLf & StringaData(DataInizio) & " As DataInizio,"
        Sql = Sql & vbCrLf & StringaData(DataFine) & " As DataFine,"
        Sql = Sql & vbCrLf & "  P.IdProgetto, "
        Sql = Sql & vbCrLf & "  P.IDContatto, "
        Sql = Sql & vbCrLf & "  P.IdValuta,"
        Sql = Sql & vbCrLf & "  P.idsedecompetenza,"
        Sql = Sql & vbCrLf & "  P.idsedeamm,"
        Sql = Sql & vbCrLf & "  P.idprogettorendiconto,"
        Sql = Sql & vbCrLf & "DataTransazione,"
        Sql = Sql & vbCrLf & "DataFattura, "
        Sql = Sql & vbCrLf & "NumeroFatturaAcquisto, "
        Sql = Sql & vbCrLf & "Description,"
        Sql = Sql & vbCrLf & "Ref_Nr,"
        Sql = Sql & vbCrLf & "  P.ImportoDepositi,"
        Sql = Sql & vbCrLf & "  P.ImportoPrelievi,"
        Sql = Sql & vbCrLf & "  P.EuroDepositi,"
        Sql = Sql & vbCrLf & "  P.EuroPrelievi,"
        Sql = Sql & vbCrLf & "  P.NumeroTransazione, "
        Sql = Sql & vbCrLf & "  P.Idsede"
        ' Totale is the period's total EuroPrelievi for the same contact and reporting project. It
        ' skips transactions that touch the opening or either closing account, and it repeats that
        ' value on each of the contact's rows.
        Sql = Sql & vbCrLf & ", (select sum (C.EuroPrelievi)"
        Sql = Sql & vbCrLf & "   from " & NomeContabilità & " as C "
        Sql = Sql & vbCrLf & "   where c.idcontatto =  P.idcontatto"
        Sql = Sql & vbCrLf & "   AND C.idprogettorendiconto= P.idprogettorendiconto "
        Sql = Sql & vbCrLf & "   AND C.DataTransazione Between " & StringaData(DataInizio)
        Sql = Sql & vbCrLf & "   And " & StringaData(DataFine)
        Sql = Sql & vbCrLf & "and (NOT EXISTS"
        Sql = Sql & vbCrLf & "(SELECT idconto FROM  " & NomeContabilità & " AS B  "
        Sql = Sql & vbCrLf & " " & " WHERE"
        Sql = Sql & vbCrLf & "(B.numerotransazione = C.numerotransazione"
        Sql = Sql & vbCrLf & "and B.idsede = C.idsede)"
        Sql = Sql & vbCrLf & "and ("
        Sql = Sql & vbCrLf & "b.idconto = " & Id_contoApertura()
        Sql = Sql & vbCrLf & "or"
        Sql = Sql & vbCrLf & "b.idconto = " & Id_contoChiusuraP()
        Sql = Sql & vbCrLf & "or"
        Sql = Sql & vbCrLf & "b.idconto = " & Id_contoChiusuraE()
        Sql = Sql & vbCrLf & ")))"

        Sql = Sql & vbCrLf & "   )"
        Sql = Sql & vbCrLf & "AS Totale, "
        Sql = Sql & vbCrLf & "  P.IdTransazione"

        Sql = Sql & vbCrLf & "From " & NomeContabilità & " AS P  INNER  join contatti on contatti.idcontatto =  P.idcontatto"


        Sql = Sql & vbCrLf & "where "
        Sql = Sql & vbCrLf & "( "
        ' The detail window starts exactly at DataInizio, one day after the carry-forward window
        ' ends, so no day falls in both parts.
        Sql = Sql & vbCrLf & "  P.DataTransazione between " & StringaData(DataInizio)
        Sql = Sql & vbCrLf & "  And " & StringaData(DataFine)
        Sql = Sql & vbCrLf & " ) "

        If IsNothing.IsNt(C_Progetto) = False Then
            Sql = Sql & vbCrLf & " And "
            Sql = Sql & vbCrLf & "( P.idprogettorendiconto= " & C_Progetto & ")"
        End If

        If IsNothing.IsNt(C_SedeAmm) = False Then
            Sql = Sql & vbCrLf & " And "
            Sql = Sql & vbCrLf & "( P.idsedeAmm=" & C_SedeAmm & ")"
        End If

        If IsNothing.IsNt(C_Sede) = False Then
            Sql = Sql & vbCrLf & " And "
            Sql = Sql & vbCrLf & "( P.idsedecompetenza=" & C_Sede
            Sql = Sql & vbCrLf & ") "

        End If

        If IsNothing.IsNt(MastroInizio) = False And IsNothing.IsNt(MastroFine) = False Then
            Sql = Sql & vbCrLf & " And "
            Sql = Sql & vbCrLf & "contatti.NomeSocietà between '" & Replace(MastroInizio, "'", "''") & "' And '" & Replace(MastroFine, "'", "''") & "' "
        End If

        ' This applies the same opening/closing exclusion as in the carry-forward part, here to
        ' the detail rows.
        Sql = Sql & vbCrLf & "and (NOT EXISTS"
        Sql = Sql & vbCrLf & "(SELECT idconto FROM  " & NomeContabilità & " AS B  "
        Sql = Sql & vbCrLf & " " & " WHERE"
        Sql = Sql & vbCrLf & "(B.numerotransazione =  P.numerotransazione"
        Sql = Sql & vbCrLf & "and B.idsede =  P.idsede)"
        Sql = Sql & vbCrLf & "and ("
        Sql = Sql & vbCrLf & "b.idconto = " & Id_contoApertura()
        Sql = Sql & vbCrLf & "or"
        Sql = Sql & vbCrLf & "b.idconto = " & Id_contoChiusuraP()
        Sql = Sql & vbCrLf & "or"
        Sql = Sql & vbCrLf & "b.idconto = " & Id_contoChiusuraE()
        Sql = Sql & vbCrLf & ")))"
        'Fornitori
        Sql = Sql & vbCrLf & "and (contatti.IdTipoAnagrafica=2 or contatti.IdTipoAnagrafica=3 or contatti.IdTipoAnagrafica=8)"

        ' With Excl set, transactions that touch either closing account are removed once more.
        ' This condition does not mention the opening account.
        If Excl = True Then
            Sql = Sql & vbCrLf & "and (NOT EXISTS"
            Sql = Sql & vbCrLf & "(SELECT idconto FROM  " & NomeContabilità & " AS B  "
            Sql = Sql & vbCrLf & " " & " WHERE"
            Sql = Sql & vbCrLf & "B.NumeroTransazione =  P.NumeroTransazione"
            Sql = Sql & vbCrLf & "and B.idsede =  P.idsede"
            Sql = Sql & vbCrLf & "and ("
            Sql = Sql & vbCrLf & "b.idconto = " & Id_contoChiusuraE()
            Sql = Sql & vbCrLf & "or"
            Sql = Sql & vbCrLf & "b.idconto = " & Id_contoChiusuraP()
            Sql = Sql & vbCrLf & ")))"
        End If

        ' The detail part keeps only contacts whose period EuroPrelievi total, for the same
        ' reporting project, exceeds C_Importo. This sum excludes only the two closing accounts,
        ' so opening entries count here even though Totale leaves them out.
        Sql = Sql & vbCrLf & "and   (select sum (C.EuroPrelievi)"
        Sql = Sql & vbCrLf & "   from " & NomeContabilità & " as C "
        Sql = Sql & vbCrLf & "   where c.idcontatto =  P.idcontatto"
        Sql = Sql & vbCrLf & "   AND C.idprogettorendiconto= P.idprogettorendiconto "
        Sql = Sql & vbCrLf & "   AND C.DataTransazione Between " & StringaData(DataInizio)
        Sql = Sql & vbCrLf & "   And " & StringaData(DataFine)
        Sql = Sql & vbCrLf & "and (NOT EXISTS"
        Sql = Sql & vbCrLf & "(SELECT idconto FROM  " & NomeContabilità & " AS B  "
        Sql = Sql & vbCrLf & " " & " WHERE"
        Sql = Sql & vbCrLf & "(B.numerotransazione = C.numerotransazione"
        Sql = Sql & vbCrLf & "and B.idsede = C.idsede)"
        Sql = Sql & vbCrLf & "and ("
        Sql = Sql & vbCrLf & "b.idconto = " & Id_contoChiusuraP()
        Sql = Sql & vbCrLf & "or"
        Sql = Sql & vbCrLf & "b.idconto = " & Id_contoChiusuraE()
        Sql = Sql & vbCrLf & ")))"
        ' The threshold is formatted with the invariant culture so that its decimal separator is a
        ' dot whatever the local settings. For example, 1500.5 is written as 1500.5, not 1500,5.
        Sql = Sql & vbCrLf & "   )>" & C_Importo.ToString(System.Globalization.CultureInfo.InvariantCulture)

        ' From here, an error in the CREATE statement jumps to L0.
        On Error GoTo L0

        EseguiSqlComm(Sql)
        Exit Sub
' Resume Next returns to the line after the failed call, which is Exit Sub. So a failed CREATE
' ends the procedure without raising an error to the caller.
L0:
        Resume Next


    End Sub


End Module
