' Rebuilds the database view BilancioStato, which totals double-entry amounts for the state in
' Id_Stato over a date range and attaches them to the balance-sheet classification rows. Each
' group's net total goes into a debit (dare) or a credit (avere) column. Each procedure first
' drops the view, ignoring any error, then builds a CREATE VIEW text in the shared sql variable
' and runs it on the shared connection cn. Both write the same view name, so the last one called
' decides its columns; CaricaBilancioBItems adds conti.idconto and splits totals per account.
' RefreshLinks follows the create: always in CaricaBilancioBItems, and in CaricaBilancio only when
' the view was new.
Partial Module GestioneBilanci

    Public Sub CaricaBilancio(ByRef DataInizio As Date, ByRef DataFine As Date)
        ' Resume Next covers the existence check and the drop, so when no view exists yet the
        ' failing drop is skipped and the procedure continues.
        On Error Resume Next
        Dim esiste As Boolean = False
        ' Checked before the drop, because afterwards the view would never be found; the flag is
        ' used only at the end to decide whether RefreshLinks runs.
        esiste = TrovaVIEW("BilancioStato")


        sql = "drop view BilancioStato"
        EseguiSqlComm(sql)
        ' From here errors are no longer swallowed: a failing CREATE VIEW raises to the caller and
        ' RefreshLinks is skipped, with the old view already gone.
        On Error GoTo 0

        sql = " CREATE VIEW [BilancioStato] AS "

        sql += vbCrLf & " SELECT "
        sql += vbCrLf & " TOP 100 PERCENT "
        ' The dates also appear as constant text columns, converted by the Visual Basic default
        ' Date-to-String rules, so their form follows the current culture; they label the rows and
        ' do not filter them.
        sql += vbCrLf & "'" & DataInizio & "' as DataInizio, "
        sql += vbCrLf & "'" & DataFine & "' as DataFine, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.IdTipo,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.DescrizioneTipo,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.IDMacro as idmacro, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Quadro as natura, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.IdGruppi as IdCodice, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Descrizione as gruppi, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione1,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione1,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione2,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione2,"
            sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione3,"
            sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione3,"
            sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione4,"
            sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione4,"
            sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione5,"
            sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione5,"
            sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione,"
        sql += vbCrLf & " ClassificazioneBilancio_StatiConti.Idgruppo,"
        sql += vbCrLf & " gruppicoge.Dettagli as dettagli, "
        sql += vbCrLf & " gruppicoge.BudgetItem as budgetitem, "
        ' The net of each group is deposits minus withdrawals, put in dare only when positive:
        ' deposits 150 and withdrawals 100 give a net of 50, so dare is 50 and avere is 0.
        sql += vbCrLf & " CASE WHEN "
        sql += vbCrLf & "("
        sql += vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2))"
        sql += vbCrLf & ")"
        sql += vbCrLf & "  > 0 THEN "
        sql += vbCrLf & "  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2))  "
        sql += vbCrLf & "  ELSE 0 "
        sql += vbCrLf & " END "
        sql += vbCrLf & " As dare, "
        ' Mirror of dare with the sign reversed; both come from the same net sum, so at most one
        ' of the two is non-zero per row, and both are 0 when the net is exactly zero.
        sql += vbCrLf & " CASE WHEN "
        sql += vbCrLf & " cast(Sum((EuroPrelievi-eurodepositi))  AS decimal(18, 2))"
        sql += vbCrLf & "  > 0 THEN "
        sql += vbCrLf & " cast(Sum((EuroPrelievi-eurodepositi))  AS decimal(18, 2))"
        sql += vbCrLf & "  ELSE 0 "
        sql += vbCrLf & " END "
        sql += vbCrLf & " As avere, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.IdStato"
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " ClassificazioneBilancio_Stati "
        sql += vbCrLf & " INNER JOIN ClassificazioneBilancio_StatiConti"
        ' Each classification row reaches ledger groups through StatiConti (IdCollega to
        ' idautonumber); a group linked to several classification rows contributes its entries to
        ' each of them.
        sql += vbCrLf & " ON  ClassificazioneBilancio_Stati.idautonumber"
        sql += vbCrLf & " =ClassificazioneBilancio_StatiConti.IdCollega"
        sql += vbCrLf & " inner JOIN"
        sql += vbCrLf & " gruppicoge "
        sql += vbCrLf & " ON GruppiCoge.Idgruppo = "
        sql += vbCrLf & " ClassificazioneBilancio_StatiConti.Idgruppo "
        sql += vbCrLf & " inner JOIN"
        sql += vbCrLf & " partitadoppiaValuta "
        sql += vbCrLf & " ON gruppicoge.IDGruppo = "
        sql += vbCrLf & " partitadoppiaValuta.IDGruppo"
        sql += vbCrLf & " inner  JOIN"
        ' Entries belong to a site and the site to a state; the inner joins drop entries whose
        ' group or site has no match.
        sql += vbCrLf & " elencosedi ON partitadoppiaValuta.IdSedecompetenza = elencosedi.IdSede "
        ' Id_Stato is shared state and must be set before the call; it filters both the sites and
        ' the classification rows, so only rows where the two belong to the same state survive.
        sql += vbCrLf & " where elencosedi.idstato = " & Id_Stato
        sql += vbCrLf & " and "
        sql += vbCrLf & " PartitaDoppiaValuta.datatransazione"
        sql += vbCrLf & " Between "
        ' BETWEEN includes both ends of the range; StringaData supplies the date literal used by
        ' the filter.
        sql += StringaData(DataInizio)
        sql += vbCrLf & " And"
        sql += StringaData(DataFine)
        sql += vbCrLf & " And"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.idstato = "
        sql &= Id_Stato
        ' Every non-aggregated column in the SELECT must be repeated here, or the CREATE fails;
        ' these columns also set the granularity, one row per classification row and group.
        sql += vbCrLf & " GROUP BY "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.IdTipo,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.DescrizioneTipo,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.IDMacro, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Quadro, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.IdGruppi, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Descrizione, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione1,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione1,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione2,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione2,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione3,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione3,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione4,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione4,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione5,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione5,"
        sql += vbCrLf & " ClassificazioneBilancio_StatiConti.Idgruppo,"
        sql += vbCrLf & " gruppicoge.Dettagli, "
        sql += vbCrLf & " gruppicoge.BudgetItem, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.IdStato"

        cn.Execute(sql)
        ' RefreshLinks runs only when the view did not exist before this call.
        If Not esiste Then
            Call RefreshLinks()
        End If

    End Sub
    ''' <summary>
    ''' Same view as CaricaBilancio, but with totals per account and a stricter error path; dates
    ''' are only read.
    ''' </summary>
    Public Sub CaricaBilancioBItems(ByRef DataInizio As Date, ByRef DataFine As Date)
        On Error Resume Next

        ' The drop error is ignored, as when no view exists yet.
        sql = "drop view BilancioStato"
        EseguiSqlComm(sql)
        ' From here on, any error jumps to L0, which passes it on to the caller. A failed
        ' create therefore stops the refresh.
        On Error GoTo L0

        sql = " CREATE VIEW [BilancioStato] AS "
        sql += vbCrLf & " SELECT "
        sql += vbCrLf & " TOP 100 PERCENT "
        sql += vbCrLf & "'" & DataInizio & "' as DataInizio, "
        sql += vbCrLf & "'" & DataFine & "' as DataFine, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.IdTipo,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.DescrizioneTipo,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.IDMacro as idmacro, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Quadro as natura, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.IdGruppi as IdCodice, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Descrizione as gruppi, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione1,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione1,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione2,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione2,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione3,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione3,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione4,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione4,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione5,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione5,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione,"
        sql += vbCrLf & " ClassificazioneBilancio_StatiConti.Idgruppo,"
        sql += vbCrLf & " gruppicoge.Dettagli as dettagli, "
        sql += vbCrLf & " gruppicoge.BudgetItem as budgetitem, "
        ' With idconto in both SELECT and GROUP BY, netting happens per account: account A at +50
        ' and account B at -30 in one group give two rows, dare 50 and avere 30, instead of one
        ' row with dare 20.
        sql += vbCrLf & " conti.idconto, "
        sql += vbCrLf & " CASE WHEN "
        sql += vbCrLf & "("
        sql += vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2))"
        sql += vbCrLf & ")"
        sql += vbCrLf & "  > 0 THEN "
        sql += vbCrLf & "  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2))  "
        sql += vbCrLf & "  ELSE 0 "
        sql += vbCrLf & " END "
        sql += vbCrLf & " As dare, "
        sql += vbCrLf & " CASE WHEN "
        sql += vbCrLf & " cast(Sum((EuroPrelievi-eurodepositi))  AS decimal(18, 2))"
        sql += vbCrLf & "  > 0 THEN "
        sql += vbCrLf & " cast(Sum((EuroPrelievi-eurodepositi))  AS decimal(18, 2))"
        sql += vbCrLf & "  ELSE 0 "
        sql += vbCrLf & " END "
        sql += vbCrLf & " As avere, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.IdStato"
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " ClassificazioneBilancio_Stati "
        sql += vbCrLf & " INNER JOIN ClassificazioneBilancio_StatiConti"
        sql += vbCrLf & " ON  ClassificazioneBilancio_Stati.idautonumber"
        sql += vbCrLf & " =ClassificazioneBilancio_StatiConti.IdCollega"
        sql += vbCrLf & " inner JOIN"
        sql += vbCrLf & " gruppicoge "
        sql += vbCrLf & " ON GruppiCoge.Idgruppo = "
        sql += vbCrLf & " ClassificazioneBilancio_StatiConti.Idgruppo "
        sql += vbCrLf & " inner JOIN"
        sql += vbCrLf & " partitadoppiaValuta "
        sql += vbCrLf & " ON gruppicoge.IDGruppo = "
        sql += vbCrLf & " partitadoppiaValuta.IDGruppo"
        ' A left join keeps entries whose IDconto has no match in conti; they are grouped together
        ' under a null idconto.
        sql += vbCrLf & " left JOIN"
        sql += vbCrLf & " conti "
        sql += vbCrLf & " ON conti.IDconto = "
        sql += vbCrLf & " partitadoppiaValuta.IDconto"
        sql += vbCrLf & " inner  JOIN"
        sql += vbCrLf & " elencosedi ON partitadoppiaValuta.IdSedecompetenza = elencosedi.IdSede "
        sql += vbCrLf & " where elencosedi.idstato = " & Id_Stato
        sql += vbCrLf & " and "
        sql += vbCrLf & " PartitaDoppiaValuta.datatransazione"
        sql += vbCrLf & " Between "
        sql += StringaData(DataInizio)
        sql += vbCrLf & " And"
        sql += StringaData(DataFine)
        sql += vbCrLf & " And"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.idstato = "
        sql &= Id_Stato
        sql += vbCrLf & " GROUP BY "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.IdTipo,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.DescrizioneTipo,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.IDMacro, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Quadro, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.IdGruppi, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Descrizione, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione1,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione1,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione2,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione2,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione3,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione3,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione4,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione4,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.Posizione5,"
        sql += vbCrLf & " ClassificazioneBilancio_Stati.descrizione5,"
        sql += vbCrLf & " ClassificazioneBilancio_StatiConti.Idgruppo,"
        sql += vbCrLf & " gruppicoge.Dettagli, "
        sql += vbCrLf & " gruppicoge.BudgetItem, "
        sql += vbCrLf & " conti.idconto, "
        sql += vbCrLf & " ClassificazioneBilancio_Stati.IdStato"

        cn.Execute(sql)
        ' Unlike CaricaBilancio, RefreshLinks runs every time here, whether or not the view
        ' existed before.
        Call RefreshLinks()

        ' Exit Sub keeps the success path from falling into the L0 handler.
        Exit Sub
L0:
        ' Re-raising with the original number, source and description gives the caller the same
        ' error that occurred after the drop.
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub
End Module
