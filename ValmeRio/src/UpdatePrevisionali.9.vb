' Seeds the ProventiPartners income-forecast table with zero-filled rows for the account returned
' by F_AvereIntroitiDonor, and answers whether forecast rows exist for a given project and year.
' CaricaPrevIntroiti runs four statements in a fixed order on the shared connection cn, building
' each in the shared sql string. The first adds a row per project and report year, and the second
' adds the project's start year. The third copies those rows to other administrative seats and
' transaction years found in partitadoppia, and the last fills Importo from progettiarchivio.
' Later statements read rows written by earlier ones, so the order matters. The two F_EsistePrev
' functions only read, summing monthly columns of PrevisionaleAnno or ProventiPartners.
Imports ValmeRio.VariabiliComuni
Imports ValmeRio.ModuliUniversali

Partial Module UpdatePrevisionali

    ''' <summary>
    ''' Takes no input besides the shared connection and reads the account id itself. Rerunning it
    ''' adds only rows whose NOT EXISTS checks still pass.
    ''' </summary>
    Public Sub CaricaPrevIntroiti()
        Dim C_ProventiPartner As Double

        ' This account id becomes IdConto of every seeded row and the account filter of each
        ' subquery and of the final update.
        C_ProventiPartner = F_AvereIntroitiDonor()

        ' When IsNt reports the account value, the sub returns before any statement touches the
        ' database.
        If IsNt(C_ProventiPartner) Then Exit Sub
        ' From here on, a failing statement is skipped and the next one still runs (see the
        ' handler at the end). One failed insert therefore does not stop the later inserts or the
        ' update.
        On Error GoTo errorHandler
        ' The column list and the SELECT list must stay aligned one for one: seven key columns,
        ' IdTipoContributo, then 29 amount columns from Importo to SpeseD.
        sql = "INSERT INTO ProventiPartners ("
        sql = sql & vbCrLf & " IdProgetto"
        sql = sql & vbCrLf & ", Descrizione"
        sql = sql & vbCrLf & ", Anno"
        sql = sql & vbCrLf & ", IdConto"
        sql = sql & vbCrLf & ", idValuta"
        sql = sql & vbCrLf & ", Tasso"
        sql = sql & vbCrLf & ", idSede"
        sql = sql & vbCrLf & ", IdTipoContributo"
        sql = sql & vbCrLf & ", Importo"
        sql = sql & vbCrLf & ", Precedente"
        sql = sql & vbCrLf & ", Mese1"
        sql = sql & vbCrLf & ", Mese2"
        sql = sql & vbCrLf & ", Mese3"
        sql = sql & vbCrLf & ", Mese4"
        sql = sql & vbCrLf & ", Mese5"
        sql = sql & vbCrLf & ", Mese6"
        sql = sql & vbCrLf & ", Mese7"
        sql = sql & vbCrLf & ", Mese8"
        sql = sql & vbCrLf & ", Mese9"
        sql = sql & vbCrLf & ", Mese10"
        sql = sql & vbCrLf & ", Mese11"
        sql = sql & vbCrLf & ", Mese12"
        sql = sql & vbCrLf & ", Successivo"
        sql = sql & vbCrLf & ", Spese1"
        sql = sql & vbCrLf & ", Spese2"
        sql = sql & vbCrLf & ", Spese3"
        sql = sql & vbCrLf & ", Spese4"
        sql = sql & vbCrLf & ", Spese5"
        sql = sql & vbCrLf & ", Spese6"
        sql = sql & vbCrLf & ", Spese7"
        sql = sql & vbCrLf & ", Spese8"
        sql = sql & vbCrLf & ", Spese9"
        sql = sql & vbCrLf & ", Spese10"
        sql = sql & vbCrLf & ", Spese11"
        sql = sql & vbCrLf & ", Spese12"
        sql = sql & vbCrLf & ", SpeseP"
        sql = sql & vbCrLf & ", SpeseD"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " progetti.ID"
        sql = sql & vbCrLf & " ,  'Introiti' as Expr"
        sql = sql & vbCrLf & " , YEAR(datereport.IdData) AS Anno"
        ' The account is inlined as a literal number, and the same value also appears in the seat
        ' subqueries and the NOT EXISTS below.
        sql = sql & vbCrLf & " , " & C_ProventiPartner
        sql = sql & vbCrLf & " , progetti.IdValutaReport"
        sql = sql & vbCrLf & " , progettitermine.TassoBudget"
        ' Picks the seat as the highest IdSedeAmm above 1 among this project's partitadoppia
        ' entries on the account, or 1 when none exist. For example, entries in seats 1, 3 and 4
        ' give 4, while entries only in seat 1 give 1.
        sql = sql & vbCrLf & ", CASE WHEN"
        sql = sql & vbCrLf & " (SELECT MAX(IdSedeAmm) AS Id"
        sql = sql & vbCrLf & "  FROM   partitadoppia AS PP"
        sql = sql & vbCrLf & "  WHERE (idprogettorendiconto = progetti.ID) AND (IDConto = " & C_ProventiPartner & ") AND (IdSedeAmm > 1)) IS NULL THEN 1 ELSE"
        sql = sql & vbCrLf & " (SELECT MAX(IdSedeAmm) AS Id"
        sql = sql & vbCrLf & "  FROM   partitadoppia AS PP"
        sql = sql & vbCrLf & "  WHERE (idprogettorendiconto = progetti.ID) AND (IDConto = " & C_ProventiPartner & ") AND (IdSedeAmm > 1)) END AS SedeIncasso"
        ' IdTipoContributo is 1, which is the value every NOT EXISTS check in this sub looks for.
        sql = sql & vbCrLf & " , 1 "
        ' These 29 zeros fill Importo, Precedente, Mese1 to Mese12, Successivo, Spese1 to Spese12,
        ' SpeseP and SpeseD. Importo is filled later by the update.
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
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " FROM  progetti INNER JOIN"
        ' Only report dates up to the project's IdDateProroga pass, and GROUP BY folds them to one
        ' row per year. For example, with dates in June 2022, December 2022 and June 2023 and an
        ' extension date in March 2023, only 2022 is seeded.
        sql = sql & vbCrLf & "                datereport ON progetti.ID = datereport.ID AND progetti.IdDateProroga >= datereport.IdData INNER JOIN"
        sql = sql & vbCrLf & "                progettitermine ON progetti.ID = progettitermine.ID"
        ' The NOT EXISTS check is tied to the project. A year is skipped once the project has a row
        ' with IdTipoContributo 1 for this account and year. This also makes reruns skip years
        ' already loaded.
        sql = sql & vbCrLf & " Where NOT EXISTS(Select idconto from ProventiPartners P where IdTipoContributo = 1 AND  IdConto = " & C_ProventiPartner & "  "
        sql = sql & vbCrLf & "  AND P.IdProgetto = progetti.ID AND Anno =YEAR(datereport.IdData))"
        sql = sql & vbCrLf & " "
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " progetti.ID"
        sql = sql & vbCrLf & " , YEAR(datereport.IdData)"
        sql = sql & vbCrLf & " , progetti.IdValutaReport"
        sql = sql & vbCrLf & " , progettitermine.TassoBudget"
        sql = sql & vbCrLf & " , progetti.IDSede"
        ' The filter uses only the grouped project ID, so it acts like a WHERE on projects with
        ' IDs above this value.
        sql = sql & vbCrLf & " HAVING (progetti.ID > 10000001)"

        cn.Execute(sql)

        ' The second insert seeds the year of the project's start date, which the first insert
        ' misses when no report date falls in that year. Its NOT EXISTS sees rows from the first
        ' insert, so a start year already loaded is not added twice.
        sql = "INSERT INTO ProventiPartners ("
        sql = sql & vbCrLf & " IdProgetto"
        sql = sql & vbCrLf & ", Descrizione"
        sql = sql & vbCrLf & ", Anno"
        sql = sql & vbCrLf & ", IdConto"
        sql = sql & vbCrLf & ", idValuta"
        sql = sql & vbCrLf & ", Tasso"
        sql = sql & vbCrLf & ", idSede"
        sql = sql & vbCrLf & ", IdTipoContributo"
        sql = sql & vbCrLf & ", Importo"
        sql = sql & vbCrLf & ", Precedente"
        sql = sql & vbCrLf & ", Mese1"
        sql = sql & vbCrLf & ", Mese2"
        sql = sql & vbCrLf & ", Mese3"
        sql = sql & vbCrLf & ", Mese4"
        sql = sql & vbCrLf & ", Mese5"
        sql = sql & vbCrLf & ", Mese6"
        sql = sql & vbCrLf & ", Mese7"
        sql = sql & vbCrLf & ", Mese8"
        sql = sql & vbCrLf & ", Mese9"
        sql = sql & vbCrLf & ", Mese10"
        sql = sql & vbCrLf & ", Mese11"
        sql = sql & vbCrLf & ", Mese12"
        sql = sql & vbCrLf & ", Successivo"
        sql = sql & vbCrLf & ", Spese1"
        sql = sql & vbCrLf & ", Spese2"
        sql = sql & vbCrLf & ", Spese3"
        sql = sql & vbCrLf & ", Spese4"
        sql = sql & vbCrLf & ", Spese5"
        sql = sql & vbCrLf & ", Spese6"
        sql = sql & vbCrLf & ", Spese7"
        sql = sql & vbCrLf & ", Spese8"
        sql = sql & vbCrLf & ", Spese9"
        sql = sql & vbCrLf & ", Spese10"
        sql = sql & vbCrLf & ", Spese11"
        sql = sql & vbCrLf & ", Spese12"
        sql = sql & vbCrLf & ", SpeseP"
        sql = sql & vbCrLf & ", SpeseD"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " progetti.ID"
        sql = sql & vbCrLf & " ,  'Introiti' as Expr"
        sql = sql & vbCrLf & " , YEAR(Progetti.IdDateStart) AS Anno"
        sql = sql & vbCrLf & " , " & C_ProventiPartner
        sql = sql & vbCrLf & " , progetti.IdValutaReport"
        sql = sql & vbCrLf & " , progettitermine.TassoBudget"
        sql = sql & vbCrLf & ", CASE WHEN"
        sql = sql & vbCrLf & " (SELECT MAX(IdSedeAmm) AS Id"
        sql = sql & vbCrLf & "  FROM   partitadoppia AS PP"
        sql = sql & vbCrLf & "  WHERE (idprogettorendiconto = progetti.ID) AND (IDConto = " & C_ProventiPartner & ") AND (IdSedeAmm > 1)) IS NULL THEN 1 ELSE"
        sql = sql & vbCrLf & " (SELECT MAX(IdSedeAmm) AS Id"
        sql = sql & vbCrLf & "  FROM   partitadoppia AS PP"
        sql = sql & vbCrLf & "  WHERE (idprogettorendiconto = progetti.ID) AND (IDConto = " & C_ProventiPartner & ") AND (IdSedeAmm > 1)) END AS SedeIncasso"
        sql = sql & vbCrLf & " , 1 as Recupero"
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
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " FROM  progetti INNER JOIN"
        sql = sql & vbCrLf & "                progettitermine ON progetti.ID = progettitermine.ID"
        sql = sql & vbCrLf & " Where NOT EXISTS(Select idconto from ProventiPartners P where IdTipoContributo = 1 AND  IdConto = " & C_ProventiPartner & "  "
        sql = sql & vbCrLf & "  AND P.IdProgetto = progetti.ID AND Anno =YEAR(Progetti.IdDateStart))"
        sql = sql & vbCrLf & " "
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " progetti.ID"
        sql = sql & vbCrLf & " , YEAR(Progetti.IdDateStart)"
        sql = sql & vbCrLf & " , progetti.IdValutaReport"
        sql = sql & vbCrLf & " , progettitermine.TassoBudget"
        sql = sql & vbCrLf & " , progetti.IDSede"
        sql = sql & vbCrLf & " HAVING (progetti.ID > 10000001)"
        cn.Execute(sql)


        ' The third insert takes the rows already in ProventiPartners as its source, so it must
        ' run after the first two. It adds a row for each project, transaction year and IdSedeAmm
        ' where partitadoppia has entries on the same account in a seat other than the row's own.
        ' Currency and rate are copied from the source row.
        sql = "INSERT INTO ProventiPartners ("
        sql = sql & vbCrLf & " IdProgetto"
        sql = sql & vbCrLf & ", Descrizione"
        sql = sql & vbCrLf & ", Anno"
        sql = sql & vbCrLf & ", IdConto"
        sql = sql & vbCrLf & ", idValuta"
        sql = sql & vbCrLf & ", Tasso"
        sql = sql & vbCrLf & ", idSede"
        sql = sql & vbCrLf & ", IdTipoContributo"
        sql = sql & vbCrLf & ", Importo"
        sql = sql & vbCrLf & ", Precedente"
        sql = sql & vbCrLf & ", Mese1"
        sql = sql & vbCrLf & ", Mese2"
        sql = sql & vbCrLf & ", Mese3"
        sql = sql & vbCrLf & ", Mese4"
        sql = sql & vbCrLf & ", Mese5"
        sql = sql & vbCrLf & ", Mese6"
        sql = sql & vbCrLf & ", Mese7"
        sql = sql & vbCrLf & ", Mese8"
        sql = sql & vbCrLf & ", Mese9"
        sql = sql & vbCrLf & ", Mese10"
        sql = sql & vbCrLf & ", Mese11"
        sql = sql & vbCrLf & ", Mese12"
        sql = sql & vbCrLf & ", Successivo"
        sql = sql & vbCrLf & ", Spese1"
        sql = sql & vbCrLf & ", Spese2"
        sql = sql & vbCrLf & ", Spese3"
        sql = sql & vbCrLf & ", Spese4"
        sql = sql & vbCrLf & ", Spese5"
        sql = sql & vbCrLf & ", Spese6"
        sql = sql & vbCrLf & ", Spese7"
        sql = sql & vbCrLf & ", Spese8"
        sql = sql & vbCrLf & ", Spese9"
        sql = sql & vbCrLf & ", Spese10"
        sql = sql & vbCrLf & ", Spese11"
        sql = sql & vbCrLf & ", Spese12"
        sql = sql & vbCrLf & ", SpeseP"
        sql = sql & vbCrLf & ", SpeseD"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT "
        ' Worked case: a project seeded with idSede 4 that has entries on this account in seat 2
        ' dated 2023 gets a new 2023 row with idSede 2 and the same currency and rate.
        sql = sql & vbCrLf & " ProventiPartners.IdProgetto"
        sql = sql & vbCrLf & " , 'Introiti' as Expr"
        sql = sql & vbCrLf & " , YEAR(PP.DataTransazione) AS Anno"
        sql = sql & vbCrLf & " , ProventiPartners.IdConto"
        sql = sql & vbCrLf & " , ProventiPartners.IdValuta"
        sql = sql & vbCrLf & " , ProventiPartners.Tasso"
        sql = sql & vbCrLf & ", PP.idsedeamm"
        sql = sql & vbCrLf & " , 1 as Recupero"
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
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " FROM  ProventiPartners INNER JOIN"
        sql = sql & vbCrLf & " partitadoppia PP ON ProventiPartners.IdProgetto = PP.idprogettorendiconto AND "
        ' Entries already booked in the row's own seat are excluded. Under SQL comparison rules, a
        ' NULL on either side also drops the pair.
        sql = sql & vbCrLf & " ProventiPartners.IdConto = PP.IDConto And Not (ProventiPartners.idSede = PP.IdSedeAmm)"
        ' A transaction is left out when any entry sharing its NumeroTransazione and idsede is
        ' posted to the opening or either closing account. Period opening and closing postings
        ' therefore add no rows.
        sql = sql & vbCrLf & "  WHERE  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT idconto FROM partitadoppia AS B "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "  (B.NumeroTransazione = PP.NumeroTransazione"
        sql = sql & vbCrLf & "  and B.idsede = PP.idsede)"
        sql = sql & vbCrLf & "  and ("
        ' Each of these account functions is called once while the string is built, and its result
        ' is inlined as a number.
        sql = sql & vbCrLf & "  b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & "  or"
        sql = sql & vbCrLf & "  b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "  or"
        sql = sql & vbCrLf & "  b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "

        ' This is a second filter on account and transaction year against type-1 rows already
        ' present.
        sql = sql & vbCrLf & " AND NOT EXISTS(Select idconto from ProventiPartners P where IdTipoContributo = 1 AND  IdConto = " & C_ProventiPartner & "  "
        sql = sql & vbCrLf & "  AND Anno =YEAR(PP.DataTransazione))"

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " ProventiPartners.IdProgetto"
        sql = sql & vbCrLf & " , YEAR(PP.DataTransazione)"
        sql = sql & vbCrLf & " , ProventiPartners.IdConto"
        sql = sql & vbCrLf & " , ProventiPartners.IdValuta"
        sql = sql & vbCrLf & " , ProventiPartners.Tasso"
        ' Grouping on the seat as well as the year keeps one row per seat per year, even when many
        ' entries match.
        sql = sql & vbCrLf & " , PP.idsedeamm"
        cn.Execute(sql)

        ' This update rewrites Importo only on rows of this account that still hold 0 and whose
        ' project has a progettiarchivio row. Each one gets the project's full donor share. For
        ' example, BudgetV 200000 with QuotaDonor 25 gives 50000.
        sql = "Update  proventipartners set importo ="
        sql = sql & vbCrLf & "   (SELECT BudgetV*QuotaDonor/100  AS Budget"
        sql = sql & vbCrLf & "              FROM progettiarchivio "
        sql = sql & vbCrLf & "              WHERE (progettiarchivio.IdProgetto = ProventiPartners.IdProgetto)"
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " WHERE IdConto = " & C_ProventiPartner & " AND Importo = 0"
        ' Without this guard, the scalar subquery would return NULL for projects with no
        ' progettiarchivio row, and those rows' Importo would become NULL instead of staying 0.
        sql = sql & vbCrLf & " AND EXISTS (SELECT IdProgetto FROM progettiarchivio WHERE progettiarchivio.IdProgetto = ProventiPartners.IdProgetto)"
        cn.Execute(sql)
        ' Ends the sub here so that normal flow does not fall into the handler.
        Exit Sub
errorHandler:
        ' Resume Next continues at the statement after the one that failed, so no error reaches
        ' the caller and a failed statement leaves its rows unwritten.
        Resume Next
    End Sub
    ''' <summary>
    ''' Returns True when PrevisionaleAnno has at least one row for the proposal id and year whose
    ''' month and Successivo columns are all non-NULL. A sum of 0 still counts as existing.
    ''' </summary>
    Public Function F_EsistePrev(Anno As Integer, C_progetto As Double) As Boolean
        Dim rs As ADODB.Recordset

        ' False is set before the handler is armed, so any error, including a failed open, returns
        ' False.
        F_EsistePrev = False
        On Error GoTo errorHandler
        sql = "Select  "
        ' The thirteen columns are added before being summed. A NULL in any one of them makes that
        ' row's total NULL, and SUM then ignores that row.
        sql = sql & vbCrLf & "SUM(Mese1"
        sql = sql & vbCrLf & "+Mese2"
        sql = sql & vbCrLf & "+Mese3"
        sql = sql & vbCrLf & "+Mese4"
        sql = sql & vbCrLf & "+Mese5"
        sql = sql & vbCrLf & "+Mese6"
        sql = sql & vbCrLf & "+Mese7"
        sql = sql & vbCrLf & "+Mese8"
        sql = sql & vbCrLf & "+Mese9"
        sql = sql & vbCrLf & "+Mese10"
        sql = sql & vbCrLf & "+Mese11"
        sql = sql & vbCrLf & "+Mese12"
        sql = sql & vbCrLf & "+Successivo"
        sql = sql & vbCrLf & " ) As Somma"
        sql = sql & vbCrLf & " FROM  PrevisionaleAnno "
        ' Both parameters are concatenated as literals into the text. The Double id and the
        ' Integer year end up as plain numbers in the WHERE clause.
        sql = sql & vbCrLf & " where Idproposta =" & C_progetto
        sql = sql & vbCrLf & "  AND (PrevisionaleAnno.anno = " & Anno & " ) "

        rs = New ADODB.Recordset
        With rs
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' An aggregate with no GROUP BY returns one row even when nothing matches, with Somma
            ' NULL. The NULL test, not EOF, is what decides the result.
            If Not .EOF Then
                If Not IsNt(.Fields("Somma").Value) Then
                    F_EsistePrev = True
                End If
            End If
            .Close()
        End With
        Exit Function
' Leaves with the False set above. No error is reported to the caller.
errorHandler:
        Exit Function
    End Function

    ''' <summary>
    ''' Works the same way as F_EsistePrev but reads ProventiPartners by IdProgetto and Anno. It
    ''' therefore covers the income rows seeded by CaricaPrevIntroiti.
    ''' </summary>
    Public Function F_EsistePrevIntroiti(Anno As Integer, C_progetto As Double) As Boolean
        Dim rs As ADODB.Recordset

        F_EsistePrevIntroiti = False
        On Error GoTo errorHandler
        sql = "Select  "
        sql = sql & vbCrLf & "SUM(Mese1"
        sql = sql & vbCrLf & "+Mese2"
        sql = sql & vbCrLf & "+Mese3"
        sql = sql & vbCrLf & "+Mese4"
        sql = sql & vbCrLf & "+Mese5"
        sql = sql & vbCrLf & "+Mese6"
        sql = sql & vbCrLf & "+Mese7"
        sql = sql & vbCrLf & "+Mese8"
        sql = sql & vbCrLf & "+Mese9"
        sql = sql & vbCrLf & "+Mese10"
        sql = sql & vbCrLf & "+Mese11"
        sql = sql & vbCrLf & "+Mese12"
        sql = sql & vbCrLf & "+Successivo"
        sql = sql & vbCrLf & " ) As Somma"
        sql = sql & vbCrLf & " FROM  ProventiPartners "
        sql = sql & vbCrLf & " where IdProgetto =" & C_progetto
        ' No account or IdTipoContributo filter is applied, so rows of any account for the project
        ' and year count.
        sql = sql & vbCrLf & "  AND (ProventiPartners.anno = " & Anno & " ) "

        rs = New ADODB.Recordset
        With rs
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                ' Rows seeded by CaricaPrevIntroiti hold 0 in every month and in Successivo, so
                ' they sum to 0, not NULL. A year seeded there makes this function return True.
                If Not IsNt(.Fields("Somma").Value) Then
                    F_EsistePrevIntroiti = True
                End If
            End If
            .Close()
        End With
        Exit Function
errorHandler:
        Exit Function
    End Function

End Module
