' Builds, in a per-computer work table named ChiusuraFE followed by NomePc, one row per project
' holding the figures used to close the year between the dates in DataInizio and DataFine.
' CaricaChiusuraEvdarex first inserts a row for each project that has PartitaDoppia entries in the
' period and no row yet. It then writes into every row the account ids returned by the F_
' functions. Next it fills each amount column with correlated subqueries that read those ids back
' from the same row. The order matters: the id columns must be set before the amount updates, and
' NULL sums must become 0 before the final subtraction and copy. AggiornaSaldiChiusuraEvdarex runs
' last, on the completed rows.
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    Private Sub CaricaChiusuraEvdarex()
        ' A failing statement shows its error to the user and stops the closing, so no later
        ' UPDATE works on partial values.
        On Error GoTo errore
        ' The table name is built from NomePc, so each machine works on its own ChiusuraFE table,
        ' and every later statement repeats the same concatenation to reach it.
        sql = " INSERT INTO  ChiusuraFE" & NomePc & " ("
        ' The column list and the SELECT list are matched by position, 36 targets against 36
        ' values, so adding or removing a column needs a matching change in both lists.
        sql = sql & vbCrLf & "   Description  "
        sql = sql & vbCrLf & " , IDProgetto "
        sql = sql & vbCrLf & " , Cofin "
        sql = sql & vbCrLf & " , OneriTotali "
        sql = sql & vbCrLf & " , QuotaDonor "
        sql = sql & vbCrLf & " , QuotaOng  "
        sql = sql & vbCrLf & " , QuotaTerzi  "
        sql = sql & vbCrLf & " , DebitoDonor "
        sql = sql & vbCrLf & " , CreditoDonor "
        sql = sql & vbCrLf & " , CreditoOng "
        sql = sql & vbCrLf & " , ProventiDonor "
        sql = sql & vbCrLf & " , SCDebitoDonor "
        sql = sql & vbCrLf & " , SCCreditoDonor "
        sql = sql & vbCrLf & " , SCCreditoOng "
        sql = sql & vbCrLf & " , SCProventiDonor "
        sql = sql & vbCrLf & " , SCProventiOngForfait "
        sql = sql & vbCrLf & " , ProventiCofin "
        sql = sql & vbCrLf & " , NuoviOneriCofin "
        sql = sql & vbCrLf & " , ProventiOngForfait "
        sql = sql & vbCrLf & " , RisultatoEsercizio "
        sql = sql & vbCrLf & " , Saldo "
        sql = sql & vbCrLf & " , SaldoCEconomico "
        sql = sql & vbCrLf & " , Chiudi "
        sql = sql & vbCrLf & " , SCProventiNoDonor "
        sql = sql & vbCrLf & " , SCSaldoProventiAC "
        sql = sql & vbCrLf & " , SCSaldoOneriProgetto "
        sql = sql & vbCrLf & " , RecuperoQuoteStruttura"
        sql = sql & vbCrLf & " , SCProventiOngValorizzati"
        sql = sql & vbCrLf & " , IdDebitoDonor "
        sql = sql & vbCrLf & " , IdCreditoDonor "
        sql = sql & vbCrLf & " , IdCreditoOng "
        sql = sql & vbCrLf & " , IdProventiDonor "
        sql = sql & vbCrLf & " , IdProventiCofin "
        sql = sql & vbCrLf & " , IdProventiRealizzati "
        sql = sql & vbCrLf & " , IdProventiOngForfait "
        sql = sql & vbCrLf & " , IdRisultatoEsercizio "
        sql = sql & vbCrLf & " ) "

        sql = sql & vbCrLf & " SELECT "
        ' Every inserted row gets the same fixed description text.
        sql = sql & vbCrLf & "   'Chiusura Fine Esercizio' "
        sql = sql & vbCrLf & " , P.IDProgetto "
        sql = sql & vbCrLf & " , COALESCE(AreaBilProgetti.CoFin,0)   "
        ' OneriTotali starts as the project's net movement in the period, depositi minus prelievi;
        ' the later UPDATE recomputes the same figure for every row, including rows kept from an
        ' earlier load.
        sql = sql & vbCrLf & " , Sum(EuroDepositi-EuroPrelievi) "

        ' QuotaDonor is whatever share the partner and third parties leave, e.g. QuotaOng 20 and
        ' QuotaTerzi 10 give 70. A NULL share counts as 0, matching the zero defaults below.
        sql = sql & vbCrLf & " , (100-COALESCE(QuotaOng,0)-COALESCE(QuotaTerzi,0)) "
        sql = sql & vbCrLf & " , QuotaOng  "
        sql = sql & vbCrLf & " , QuotaTerzi  "
        ' The remaining 29 values, for DebitoDonor through IdRisultatoEsercizio, start at 0; the
        ' updates below overwrite the id columns and the amounts they compute, and the other
        ' columns keep 0 unless a later step sets them.
        sql = sql & vbCrLf & " , 0 "
        sql = sql & vbCrLf & " , 0 "
        sql = sql & vbCrLf & " , 0 "
        sql = sql & vbCrLf & " , 0 "
        sql = sql & vbCrLf & " , 0 "
        sql = sql & vbCrLf & " , 0 "
        sql = sql & vbCrLf & " , 0 "
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        ' Rows come from PartitaDoppia joined to Progetti, so entries whose project id has no
        ' Progetti row never produce a closing row.
        sql = sql & vbCrLf & " FROM Progetti"
        sql = sql & vbCrLf & " INNER JOIN PartitaDoppia P on Progetti.id=p.idProgetto"
        ' A LEFT JOIN is used so that a project without an AreaBilProgetti row is still inserted,
        ' with CoFin 0.
        sql = sql & vbCrLf & " LEFT JOIN AreaBilProgetti ON AreaBilProgetti.Idprogetto = progetti.ID"


        sql = sql & vbCrLf & " WHERE"
        ' Both ends of the period come from the form's text boxes through StringaData, and Between
        ' includes both end dates.
        sql = sql & vbCrLf & " DataTransazione Between" & StringaData(DataInizio.Text) & " AND " & StringaData(DataFine.Text)
        ' Projects that already have a row are skipped, so loading twice does not duplicate a
        ' project; its existing row is kept and is refreshed by the updates below, which have no
        ' WHERE on the project.
        sql = sql & vbCrLf & " AND NOT EXISTS (SELECT IdProgetto from ChiusuraFE" & NomePc & " Where IdProgetto =  P.IDProgetto) "

        sql = sql & vbCrLf & " AND P.IDProgetto > 10000001 "

        ' Grouping on the project and on the values copied from AreaBilProgetti gives one row per
        ' project only while AreaBilProgetti holds at most one row per project; several rows would
        ' also multiply the summed entries.
        sql = sql & vbCrLf & " GROUP BY"
        sql = sql & vbCrLf & "  P.IDProgetto "
        sql = sql & vbCrLf & " , COALESCE(AreaBilProgetti.CoFin,0)   "
        sql = sql & vbCrLf & " , QuotaOng  "
        sql = sql & vbCrLf & " , QuotaTerzi  "
        ' QuotaOng and QuotaTerzi can still be NULL after this insert; they are only set to 0 by
        ' the defaults near the end.
        cn.Execute(sql)
        sql = sql & vbCrLf & " , SCDebitoDonor "
        ' Chiudi is reset to 0 on every row in the table, including rows kept from an earlier
        ' load.
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET Chiudi=0 ")


        ' Each F_ function supplies one account id that is written into every row alike, so all
        ' projects share the same accounts; the amount updates below read these columns back,
        ' which is why these updates must run first.
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET IdDebitoDonor =" & F_DebitoVDonor())
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET IdCreditoDonor =" & F_CreditoVDonor())
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET IdCreditoOng =" & F_CreditoVONG())
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET IdProventiDonor =" & F_ProventiApportoDonor())
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET IdProventiCofin =" & F_ProventiApportoCofin())
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET IdProventiOngForfait =" & F_ProventiApportoOngForfait())
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET IdRisultatoEsercizio =" & F_ProgettoRisultatoEsercizio())
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET IdProventiRealizzati =" & F_ProventiPL())
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET IdRecuperoDaProgetti =" & F_RecuperoDaProgetti())


        ' OneriTotali is recomputed per row from the entries matched on IdProgetto; for a project
        ' with no entries in the period the subquery gives NULL, which the defaults later turn
        ' into 0.
        sql = "UPDATE ChiusuraFE" & NomePc & " SET OneriTotali ="
        sql = sql & vbCrLf & "(SELECT Sum(EuroDepositi-EuroPrelievi) FROM PartitaDoppia P"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (P.IdProgetto =ChiusuraFE" & NomePc & ".IdProgetto)"

        sql = sql & vbCrLf & " AND DataTransazione Between" & StringaData(DataInizio.Text) & " AND " & StringaData(DataFine.Text)
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        ' SCDebitoDonor takes entries on the donor debit account that are reported under this
        ' project through IdProgettoRendiconto, with the sign reversed against the cost figures:
        ' prelievi 500 and depositi 200 give 300.
        sql = "UPDATE ChiusuraFE" & NomePc & " SET SCDebitoDonor ="
        sql = sql & vbCrLf & "(SELECT Sum(EuroPrelievi-EuroDepositi) FROM PartitaDoppia P"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (P.IdConto =ChiusuraFE" & NomePc & ".IdDebitoDonor)"
        sql = sql & vbCrLf & " AND (P.IdProgettoRendiconto =ChiusuraFE" & NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & " AND DataTransazione Between" & StringaData(DataInizio.Text) & " AND " & StringaData(DataFine.Text)
        ' An entry is left out when any line of the same transaction, matched on Numerotransazione
        ' and IdSede, is on the account from Id_contoChiusuraP, so a transaction touching that
        ' account contributes none of its lines.
        sql = sql & vbCrLf & " AND NOT EXISTS (Select Numerotransazione from partitadoppia B"
        sql = sql & vbCrLf & "                   Where Numerotransazione = P.Numerotransazione"
        sql = sql & vbCrLf & "                   and IdSede = P.IdSede"
        sql = sql & vbCrLf & "                   And (B.idconto =" & Id_contoChiusuraP() & "  )"
        sql = sql & vbCrLf & "                 )"
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        sql = sql & vbCrLf & " , SCCreditoDonor "

        ' SCCreditoDonor uses the same filters and exclusion but sums depositi minus prelievi on
        ' the IdCreditoDonor account.
        sql = "UPDATE ChiusuraFE" & NomePc & " SET SCCreditoDonor ="
        sql = sql & vbCrLf & "(SELECT Sum(EuroDepositi-EuroPrelievi) FROM PartitaDoppia P"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (P.IdConto =ChiusuraFE" & NomePc & ".IdCreditoDonor)"
        sql = sql & vbCrLf & " AND (P.IdProgettoRendiconto =ChiusuraFE" & NomePc & ".IdProgetto)"

        sql = sql & vbCrLf & " AND DataTransazione Between" & StringaData(DataInizio.Text) & " AND " & StringaData(DataFine.Text)
        sql = sql & vbCrLf & " AND NOT EXISTS (Select Numerotransazione from partitadoppia B"
        sql = sql & vbCrLf & "                   Where Numerotransazione = P.Numerotransazione"
        sql = sql & vbCrLf & "                   and IdSede = P.IdSede"
        sql = sql & vbCrLf & "                   And (B.idconto =" & Id_contoChiusuraP() & ")"
        sql = sql & vbCrLf & "                 )"
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        sql = sql & vbCrLf & " , SCCreditoOng "

        ' SCCreditoOng follows the same pattern on the IdCreditoOng account, again as depositi
        ' minus prelievi.
        sql = "UPDATE ChiusuraFE" & NomePc & " SET SCCreditoOng ="
        sql = sql & vbCrLf & "(SELECT Sum(EuroDepositi-EuroPrelievi) FROM PartitaDoppia P"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " P.IdConto =ChiusuraFE" & NomePc & ".IdCreditoOng"
        sql = sql & vbCrLf & " AND (P.IdProgettoRendiconto =ChiusuraFE" & NomePc & ".IdProgetto)"

        sql = sql & vbCrLf & " AND DataTransazione Between" & StringaData(DataInizio.Text) & " AND " & StringaData(DataFine.Text)
        sql = sql & vbCrLf & " AND NOT EXISTS (Select Numerotransazione from partitadoppia B"
        sql = sql & vbCrLf & "                   Where Numerotransazione = P.Numerotransazione"
        sql = sql & vbCrLf & "                   and IdSede = P.IdSede"
        sql = sql & vbCrLf & "                   And (B.idconto =" & Id_contoChiusuraP() & " )"
        sql = sql & vbCrLf & "                 )"
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        sql = sql & vbCrLf & " , SCProventiDonor "

        ' SCProventiDonor takes prelievi minus depositi on the IdProventiDonor account; here a
        ' transaction is excluded when it touches the account from Id_contoChiusuraE rather than
        ' Id_contoChiusuraP.
        sql = "UPDATE ChiusuraFE" & NomePc & " SET SCProventiDonor ="
        sql = sql & vbCrLf & "(SELECT Sum(EuroPrelievi-EuroDepositi) FROM PartitaDoppia P"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " P.IdConto =ChiusuraFE" & NomePc & ".IdProventiDonor"
        sql = sql & vbCrLf & " AND (P.IdProgettoRendiconto =ChiusuraFE" & NomePc & ".IdProgetto)"

        sql = sql & vbCrLf & " AND DataTransazione Between" & StringaData(DataInizio.Text) & " AND " & StringaData(DataFine.Text)
        sql = sql & vbCrLf & " AND NOT EXISTS (Select Numerotransazione from partitadoppia B"
        sql = sql & vbCrLf & "                   Where Numerotransazione = P.Numerotransazione"
        sql = sql & vbCrLf & "                   and IdSede = P.IdSede"
        sql = sql & vbCrLf & "                   And (  B.IDConto =  " & Id_contoChiusuraE() & " )"
        sql = sql & vbCrLf & "                 )"
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        sql = sql & vbCrLf & " , ProventiCofin "

        ' ProventiCofin is computed like SCProventiDonor but on the IdProventiCofin account, with
        ' the same Id_contoChiusuraE exclusion.
        sql = "UPDATE ChiusuraFE" & NomePc & " SET ProventiCofin ="
        sql = sql & vbCrLf & "(SELECT Sum(EuroPrelievi-EuroDepositi) FROM PartitaDoppia P"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " P.IdConto =ChiusuraFE" & NomePc & ".IdProventiCofin"
        sql = sql & vbCrLf & " AND (P.IdProgettoRendiconto =ChiusuraFE" & NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & " AND DataTransazione Between" & StringaData(DataInizio.Text) & " AND " & StringaData(DataFine.Text)
        sql = sql & vbCrLf & " AND NOT EXISTS (Select Numerotransazione from partitadoppia B"
        sql = sql & vbCrLf & "                   Where Numerotransazione = P.Numerotransazione"
        sql = sql & vbCrLf & "                   and IdSede = P.IdSede"
        sql = sql & vbCrLf & "                   And (  B.IDConto =  " & Id_contoChiusuraE() & " )"
        sql = sql & vbCrLf & "                 )"
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        ' OneriTotaliRegistrati sums only depositi on the IdDebitoDonor account and leaves out
        ' transactions that touch the account from Id_contoApertura; the result is subtracted from
        ' OneriTotali at the end.
        sql = "UPDATE ChiusuraFE" & NomePc & " SET OneriTotaliRegistrati ="
        sql = sql & vbCrLf & "(SELECT Sum(EuroDepositi) FROM PartitaDoppia P"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " P.IdConto =ChiusuraFE" & NomePc & ".IdDebitoDonor"
        sql = sql & vbCrLf & " AND (P.IdProgettoRendiconto =ChiusuraFE" & NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & " AND DataTransazione Between" & StringaData(DataInizio.Text) & " AND " & StringaData(DataFine.Text)
        sql = sql & vbCrLf & " AND NOT EXISTS (Select Numerotransazione from partitadoppia B"
        sql = sql & vbCrLf & "                   Where Numerotransazione = P.Numerotransazione"
        sql = sql & vbCrLf & "                   and IdSede = P.IdSede"
        sql = sql & vbCrLf & "                   And (  B.IDConto =  " & Id_contoApertura() & " )"
        sql = sql & vbCrLf & "                 )"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        sql = sql & vbCrLf & " , SCProventiOngForfait "

        ' SCProventiOngForfait excludes a transaction when it touches either the Id_contoChiusuraP
        ' account or the Id_contoChiusuraE account.
        sql = "UPDATE ChiusuraFE" & NomePc & " SET SCProventiOngForfait ="
        sql = sql & vbCrLf & "(SELECT Sum(EuroPrelievi-EuroDepositi) FROM PartitaDoppia P"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " P.IdConto =ChiusuraFE" & NomePc & ".IdProventiOngForfait"
        sql = sql & vbCrLf & " And (P.IdProgettoRendiconto =ChiusuraFE" & NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & " And DataTransazione Between" & StringaData(DataInizio.Text) & " And " & StringaData(DataFine.Text)
        sql = sql & vbCrLf & " And Not EXISTS (Select Numerotransazione from partitadoppia B"
        sql = sql & vbCrLf & "                   Where Numerotransazione = P.Numerotransazione"
        sql = sql & vbCrLf & "                   And IdSede = P.IdSede"
        ' The Or sits inside the parentheses that close two lines below, so both account tests
        ' belong to the same NOT EXISTS.
        sql = sql & vbCrLf & "                   And (B.idconto =" & Id_contoChiusuraP()
        sql = sql & vbCrLf & "                       Or B.IDConto =  " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "                       )"
        sql = sql & vbCrLf & "                 )"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        sql = sql & vbCrLf & " , SaldoCEconomico "
        ' SaldoCEconomico starts as the project's net depositi minus prelievi matched on
        ' IdProgetto; the next update adds to this value, so this one must run first.
        sql = "UPDATE ChiusuraFE" & NomePc & " SET SaldoCEconomico ="
        sql = sql & vbCrLf & "(SELECT Sum(EuroDepositi-EuroPrelievi) "
        sql = sql & vbCrLf & " FROM PartitaDoppia P"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " DataTransazione Between" & StringaData(DataInizio.Text) & " And " & StringaData(DataFine.Text)
        sql = sql & vbCrLf & " And ("
        sql = sql & vbCrLf & "  (P.IdProgetto =ChiusuraFE" & NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & "   )"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' This adds the project's master-1, group A.1.1 balance to the cost balance set just
        ' above. An A.1.1 sum over no rows counts as 0. If the cost sum finds no rows the result
        ' is NULL, and the defaults below then store 0.
        sql = "UPDATE ChiusuraFE" & NomePc & " SET SaldoCEconomico =SaldoCEconomico +"
        sql = sql & vbCrLf & "COALESCE((SELECT Sum(EuroDepositi-EuroPrelievi) "
        sql = sql & vbCrLf & " FROM PartitaDoppia P"
        sql = sql & vbCrLf & " INNER JOIN Conti C On C.IdConto = P.IdConto"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " DataTransazione Between" & StringaData(DataInizio.Text) & " And " & StringaData(DataFine.Text)
        sql = sql & vbCrLf & " And ("
        ' Unlike the cost sum above, this sum matches on IdProgettoRendiconto, so A.1.1 entries
        ' are found by the project they are reported under.
        sql = sql & vbCrLf & "  ((P.IdProgettoRendiconto =ChiusuraFE" & NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & "       And (C.IdMastro=1) "
        sql = sql & vbCrLf & "       And (C.IdGruppi='A.1.1') "
        sql = sql & vbCrLf & "     )"
        sql = sql & vbCrLf & "   )"
        sql = sql & vbCrLf & "),0)"
        cn.Execute(sql)

        sql = sql & vbCrLf & " , SCProventiNoDonor "

        ' SCProventiNoDonor sums, as prelievi minus depositi, the project's master-1 group A.1.1
        ' entries other than those on the IdProventiDonor account, with no closing-account
        ' exclusion.
        sql = "UPDATE ChiusuraFE" & NomePc & " SET SCProventiNoDonor ="

        sql = sql & vbCrLf & "(SELECT Sum(EuroPrelievi-EuroDepositi) "
        sql = sql & vbCrLf & " FROM PartitaDoppia P"
        sql = sql & vbCrLf & " INNER JOIN Conti C On C.IdConto = P.IdConto"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " DataTransazione Between" & StringaData(DataInizio.Text) & " AND " & StringaData(DataFine.Text)
        sql = sql & vbCrLf & " AND (P.IdProgettoRendiconto =ChiusuraFE" & NomePc & ".IdProgetto) "
        sql = sql & vbCrLf & " AND (C.IdMastro=1) AND (C.IdGruppi='A.1.1')"
        sql = sql & vbCrLf & " AND Not (P.IdConto = ChiusuraFE" & NomePc & ".IdProventiDonor)"
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)



        sql = sql & vbCrLf & " , SCProventiOngValorizzati"
        ' SCProventiOngValorizzati narrows the SCProventiNoDonor set: an entry counts only if its
        ' transaction also has a line on a master-4 account and no line on a master-2 or master-3
        ' account, both matched on Numerotransazione and IdSede.
        sql = "UPDATE ChiusuraFE" & NomePc & " SET SCProventiOngValorizzati ="
        sql = sql & vbCrLf & "(SELECT Sum(EuroPrelievi-EuroDepositi) "
        sql = sql & vbCrLf & " FROM PartitaDoppia P"
        sql = sql & vbCrLf & " INNER JOIN Conti C On C.IdConto = P.IdConto"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " DataTransazione Between" & StringaData(DataInizio.Text) & " AND " & StringaData(DataFine.Text)
        sql = sql & vbCrLf & " AND (P.IdProgettoRendiconto =ChiusuraFE" & NomePc & ".IdProgetto) "
        sql = sql & vbCrLf & " AND (C.IdMastro=1) AND (C.IdGruppi='A.1.1')"
        sql = sql & vbCrLf & " AND Not (P.IdConto = ChiusuraFE" & NomePc & ".IdProventiDonor)"
        ' For example, a transaction with an A.1.1 line and a master-4 line counts, but adding a
        ' master-2 line to the same transaction drops it.
        sql = sql & vbCrLf & " And EXISTS (Select Numerotransazione from partitadoppia B"
        sql = sql & vbCrLf & "                  INNER JOIN Conti C1 ON C1.IdConto= B.IdConto"
        sql = sql & vbCrLf & "                   Where Numerotransazione = P.Numerotransazione"
        sql = sql & vbCrLf & "                   And B.IdSede = P.IdSede"
        sql = sql & vbCrLf & "                   And (C1.IdMastro= 4)"
        sql = sql & vbCrLf & "                 )"
        sql = sql & vbCrLf & " And NOT EXISTS (Select Numerotransazione from partitadoppia B1"
        sql = sql & vbCrLf & "                  INNER JOIN Conti C2 ON C2.IdConto= B1.IdConto"
        sql = sql & vbCrLf & "                   Where Numerotransazione = P.Numerotransazione"
        sql = sql & vbCrLf & "                   And B1.IdSede = P.IdSede"
        sql = sql & vbCrLf & "                   And (C2.IdMastro Between 2 and 3)"
        sql = sql & vbCrLf & "                 )"
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)


        sql = sql & vbCrLf & " , SCSaldoProventiAC "
        ' SCSaldoProventiAC takes the same master-1 group A.1.1 sum as SCProventiNoDonor, with the
        ' IdProventiDonor account left out and no closing-account exclusion.
        sql = "UPDATE ChiusuraFE" & NomePc & " SET SCSaldoProventiAC ="
        sql = sql & vbCrLf & "(SELECT Sum(EuroPrelievi-EuroDepositi) "
        sql = sql & vbCrLf & " FROM PartitaDoppia P"
        sql = sql & vbCrLf & " INNER JOIN Conti C On C.IdConto = P.IdConto"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " DataTransazione Between" & StringaData(DataInizio.Text) & " AND " & StringaData(DataFine.Text)
        sql = sql & vbCrLf & " AND (P.IdProgettoRendiconto =ChiusuraFE" & NomePc & ".IdProgetto) "
        sql = sql & vbCrLf & " AND (C.IdMastro=1) AND (IdGruppi = 'A.1.1')"
        sql = sql & vbCrLf & " AND Not (P.IdConto = ChiusuraFE" & NomePc & ".IdProventiDonor)"
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        sql = sql & vbCrLf & " , SCSaldoOneriProgetto "
        ' SCSaldoOneriProgetto takes the project's net depositi minus prelievi matched on
        ' IdProgetto, the same base as OneriTotali, and this method does not adjust it afterwards.
        sql = "UPDATE ChiusuraFE" & NomePc & " SET SCSaldoOneriProgetto ="
        sql = sql & vbCrLf & "(SELECT Sum(EuroDepositi-EuroPrelievi) "
        sql = sql & vbCrLf & " FROM PartitaDoppia P"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " DataTransazione Between" & StringaData(DataInizio.Text) & " AND " & StringaData(DataFine.Text)
        sql = sql & vbCrLf & " AND (P.IdProgetto =ChiusuraFE" & NomePc & ".IdProgetto) "
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' These defaults must come before the subtraction below, because while
        ' OneriTotaliRegistrati is NULL, OneriTotali minus it would also be NULL.
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  OneriTotaliRegistrati=0 WHERE OneriTotaliRegistrati   IS NULL")

        ' Each default changes only NULL cells, so computed values stay as they are; subqueries
        ' that match no entries are what leave NULLs in these columns.
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  OneriTotali=0 WHERE OneriTotali   IS NULL")
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  QuotaDonor=0 WHERE QuotaDonor   IS NULL")
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  QuotaOng =0 WHERE QuotaOng   IS NULL")
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  QuotaTerzi =0 WHERE QuotaTerzi   IS NULL")
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  DebitoDonor=0 WHERE DebitoDonor  IS NULL")
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  CreditoDonor=0 WHERE CreditoDonor  IS NULL")
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  CreditoOng=0 WHERE CreditoOng  IS NULL")
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  ProventiDonor=0 WHERE ProventiDonor  IS NULL")

        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  SCDebitoDonor=0 WHERE SCDebitoDonor  IS NULL")
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  SCCreditoDonor=0 WHERE SCCreditoDonor  IS NULL")
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  SCCreditoOng=0 WHERE SCCreditoOng  IS NULL")
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  SCProventiDonor=0 WHERE SCProventiDonor  IS NULL")
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  SCProventiOngForfait=0 WHERE SCProventiOngForfait  IS NULL")
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  ProventiCofin=0 WHERE ProventiCofin  IS NULL")
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  NuoviOneriCofin=0 WHERE NuoviOneriCofin  IS NULL")
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  ProventiOngForfait=0 WHERE ProventiOngForfait  IS NULL")
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  RisultatoEsercizio=0 WHERE RisultatoEsercizio  IS NULL")
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  Saldo=0 WHERE Saldo  IS NULL")
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  SaldoCEconomico=0 WHERE SaldoCEconomico  IS NULL")
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  SCProventiNoDonor=0 WHERE SCProventiNoDonor  IS NULL")

        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  SCProventiOngValorizzati=0 WHERE SCProventiOngValorizzati  IS NULL")


        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  SCSaldoProventiAC=0 WHERE SCSaldoProventiAC  IS NULL")
        cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  SCSaldoOneriProgetto=0 WHERE SCSaldoOneriProgetto  IS NULL")

        ' The subtraction applies to every row; for example, OneriTotali 1000 and
        ' OneriTotaliRegistrati 300 store 700. Rows kept from an earlier load are not reduced
        ' twice, because OneriTotali was recomputed above.
        cn.Execute("UPDATE ChiusuraFE" & NomePc & " SET OneriTotali = OneriTotali-OneriTotaliRegistrati ")
        ' CreditoDonor is overwritten with SCCreditoDonor on every row, replacing the 0 it was
        ' inserted with.
        cn.Execute("UPDATE ChiusuraFE" & NomePc & " SET CreditoDonor = SCCreditoDonor")
        ' This runs only after every column is filled and defaulted, so it always works on
        ' complete rows.
        AggiornaSaldiChiusuraEvdarex()

        ' Exit Sub keeps the success path from falling into the errore label.
        Exit Sub

errore:
        ' After the message the method returns, and the rows and columns written before the error
        ' stay in the table as they are.
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        Exit Sub

    End Sub


End Class
