' Finds account and contact pairs that appear in transactions with a line on the Id_contoApertura
' account on a given date, and whose amounts net to zero both on that date and over all dates. It
' then deletes every IdSede 1 transaction that has a line for such a pair on that date, and can
' repeat the selection per idprogettorendiconto. PuliziaApertureSuperflue runs a fixed sequence of
' SQL texts on the shared connection cn, each built in the shared variable sql. Each stage is a
' view whose rows are copied into a TAB table, so later stages read frozen figures while
' partitadoppia changes under them. Selected lines are appended to partitadoppiaApertureCanc
' before they are deleted, and the TAB tables then receive the recomputed figures. Errors go to
' L0, which reports the failing text and resumes at the next statement.
Partial Module Controlla_primanota

    ''' <summary>
    ''' DataEsercizio is the transaction date every stage filters on, and it is spliced into each
    ''' SQL text through StringaData; the Id_contoApertura value is spliced in as text the same way.
    ''' With SoloZero True only the account and contact pass runs. With False, a second pass repeats
    ''' the selection per idprogettorendiconto and then refreshes TABApertureEstese. The routine
    ''' returns nothing: its results are the rows removed from partitadoppia, the rows added to
    ''' partitadoppiaApertureCanc and the TAB tables left in the database.
    ''' </summary>
    Public Sub PuliziaApertureSuperflue(ByVal DataEsercizio As Date, ByVal SoloZero As Boolean)
        If IsDate(DataEsercizio) = False Then
            DataEsercizio = F_DataEsercizio()
        End If
        ' Dates on or before the value from F_DataBilancio are left alone. The routine exits
        ' before touching any object, so TAB tables from an earlier run stay as they were.
        If DataEsercizio <= F_DataBilancio() Then
            Exit Sub
        End If

        ' Each stage object is dropped before it is rebuilt, so the CREATE statements below do not
        ' collide with objects from a previous run; Resume Next lets a DROP of an object that does
        ' not exist fail silently. The archive table partitadoppiaApertureCanc is not in this
        ' list, so it survives between runs and keeps collecting rows.
        On Error Resume Next
        sql = "DROP VIEW  ApertureEsaldi2022 "
        cn.Execute(sql)
        sql = "DROP VIEW  ApertureEstese "
        cn.Execute(sql)
        sql = "DROP VIEW Aperture2022Check "
        cn.Execute(sql)
        sql = "DROP VIEW  Aperture2022Superflue"
        cn.Execute(sql)
        sql = "DROP VIEW Aperture2022 "
        cn.Execute(sql)
        sql = "DROP TABLE TABAperture2022 "
        cn.Execute(sql)
        sql = "DROP TABLE TABAperture2022Check "
        cn.Execute(sql)
        sql = "DROP TABLE TABApertureDaCancellare "
        cn.Execute(sql)
        sql = "DROP TABLE TABApertureEsaldi2022 "
        cn.Execute(sql)
        sql = "DROP TABLE TABApertureEstese "
        cn.Execute(sql)


        ' From here each failing statement jumps to L0, which shows the error, saves the SQL text
        ' held in sql and resumes with the statement after the one that failed. A failure
        ' therefore never stops the routine: the next steps run against whatever the failed step
        ' left behind, such as a missing view or an empty table.
        On Error GoTo L0
        ' ApertureEstese yields one row per distinct combination of account, contact,
        ' idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta and Badge. It covers only
        ' lines dated DataEsercizio that belong to a transaction with a line on the
        ' Id_contoApertura account. Unlike Aperture2022 below, it keeps that account's own lines
        ' and takes Badge from partitadoppia rather than from contatti.
        sql = "CREATE VIEW ApertureEstese "
        sql = sql & vbCrLf & "AS"
        sql = sql & vbCrLf & "SELECT  "
        sql = sql & vbCrLf & " P.IDConto"
        sql = sql & vbCrLf & ", P.IDContatto"
        sql = sql & vbCrLf & ", P.IDProgettoRendiconto "
        sql = sql & vbCrLf & ", P.IdSedeCompetenza  "
        sql = sql & vbCrLf & ", P.IdSedeAmm  "
        sql = sql & vbCrLf & ", P.IdValuta "
        sql = sql & vbCrLf & ", P.Badge "
        ' The amount is the net of EuroDepositi minus EuroPrelievi on DataEsercizio for the whole
        ' account and contact, or for the whole account when the contact is not above zero. It is
        ' not split by project, sede or currency, so every combination belonging to one account
        ' and contact repeats the same figure. A NULL IdContatto fails the test and takes the ELSE
        ' branch. Example: lines of +300 and -120 on account 40, contact 7 give 180 on each of
        ' that pair's rows.
        sql = sql & vbCrLf & ", CASE WHEN P.IdContatto > 0 THEN"
        sql = sql & vbCrLf & "     (SELECT  SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "       FROM    partitadoppia PS"
        sql = sql & vbCrLf & "       WHERE  idconto = P.idconto AND IdContatto = P.IdContatto AND (DataTransazione =  " & StringaData(DataEsercizio) & ")) "
        sql = sql & vbCrLf & "ELSE"
        sql = sql & vbCrLf & "     (SELECT  SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "       FROM    partitadoppia PS"
        sql = sql & vbCrLf & "       WHERE  idconto = P.idconto AND (DataTransazione =  " & StringaData(DataEsercizio) & ")) "
        sql = sql & vbCrLf & "END AS AperturaEuro"
        sql = sql & vbCrLf & "FROM  conti AS C "
        sql = sql & vbCrLf & "INNER JOIN partitadoppia AS P ON C.IdConto = P.IDConto "
        sql = sql & vbCrLf & "LEFT OUTER JOIN contatti AS CO ON P.IDContatto = CO.IdContatto"
        ' The EXISTS keeps a line only when some line with the same NumeroTransazione and IdSede
        ' sits on the Id_contoApertura account. Matching IdSede as well stops a line on that
        ' account in another sede, carrying the same number, from qualifying the transaction.
        sql = sql & vbCrLf & "WHERE  EXISTS"
        sql = sql & vbCrLf & "     (SELECT  NumeroTransazione"
        sql = sql & vbCrLf & "      FROM    partitadoppia AS pA"
        sql = sql & vbCrLf & "       WHERE  (NumeroTransazione = P.NumeroTransazione) "
        sql = sql & vbCrLf & "       AND (IdSede = P.IdSede) "
        sql = sql & vbCrLf & "       AND (IDConto = " & Id_contoApertura() & "))"
        sql = sql & vbCrLf & " AND  "
        sql = sql & vbCrLf & " P.DataTransazione =  " & StringaData(DataEsercizio)

        sql = sql & vbCrLf & "GROUP BY "
        sql = sql & vbCrLf & " P.IDConto"
        sql = sql & vbCrLf & ", P.IDContatto"
        sql = sql & vbCrLf & ", P.IDProgettoRendiconto "
        sql = sql & vbCrLf & ", P.IdSedeCompetenza  "
        sql = sql & vbCrLf & ", P.IdSedeAmm  "
        sql = sql & vbCrLf & ", P.IdValuta "
        sql = sql & vbCrLf & ", P.Badge "
        cn.Execute(sql)

        ' The view is materialised into a table so the figures taken before the deletion stay
        ' fixed. Views compute from partitadoppia on every read and would show the after-deletion
        ' state once lines are removed. Id is an identity column that the INSERT leaves to the
        ' server.
        sql = "CREATE TABLE TABApertureEstese "
        sql = sql & vbCrLf & "(Id Int IDENTITY(1,1) NOT NULL  "
        sql = sql & vbCrLf & ", IDConto INT NULL"
        sql = sql & vbCrLf & ", IDContatto INT NULL"
        sql = sql & vbCrLf & ", IDProgettoRendiconto INT NULL"
        sql = sql & vbCrLf & ", IdSedeCompetenza INT NULL"
        sql = sql & vbCrLf & ", IdSedeAmm INT NULL"
        sql = sql & vbCrLf & ", IdValuta INT NULL"
        sql = sql & vbCrLf & ", Badge NVarChar(25) NULL"
        sql = sql & vbCrLf & ", AperturaEuro Decimal (18,2) NULL"
        sql = sql & vbCrLf & ", AperturaDopo Decimal (18,2) NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' AperturaDopo starts at 0. It is filled at the very end with the figure recomputed after
        ' the deletions, but only when SoloZero is False; otherwise this table keeps 0 there.
        sql = "INSERT INTO TABApertureEstese "
        sql = sql & vbCrLf & "( "
        sql = sql & vbCrLf & "IDConto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", IDProgettoRendiconto "
        sql = sql & vbCrLf & ", IdSedeCompetenza  "
        sql = sql & vbCrLf & ", IdSedeAmm  "
        sql = sql & vbCrLf & ", IdValuta "
        sql = sql & vbCrLf & ", Badge "
        sql = sql & vbCrLf & ", AperturaEuro"
        sql = sql & vbCrLf & ", AperturaDopo "
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "SELECT  "
        sql = sql & vbCrLf & "IDConto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", IDProgettoRendiconto "
        sql = sql & vbCrLf & ", IdSedeCompetenza  "
        sql = sql & vbCrLf & ", IdSedeAmm  "
        sql = sql & vbCrLf & ", IdValuta "
        sql = sql & vbCrLf & ", Badge "
        sql = sql & vbCrLf & ", AperturaEuro"
        sql = sql & vbCrLf & ", 0 "

        sql = sql & vbCrLf & "FROM  ApertureEstese"
        cn.Execute(sql)
        ' Aperture2022 gives one row per account and contact, with report code, account name,
        ' contatti Badge and NomeSocietà. It covers lines dated DataEsercizio in transactions that
        ' touch the Id_contoApertura account. Its AperturaEuro uses the same account-plus-contact
        ' rule as ApertureEstese, and it is the figure later compared against zero. Because
        ' contatti is LEFT joined, a line without a matching contact still appears, with NULL
        ' Badge and NomeSocietà.
        sql = "CREATE VIEW Aperture2022 "
        sql = sql & vbCrLf & "AS"
        sql = sql & vbCrLf & "SELECT  "
        sql = sql & vbCrLf & " P.IDConto"
        sql = sql & vbCrLf & ", P.IDContatto"
        sql = sql & vbCrLf & ", C.ContoReport"
        sql = sql & vbCrLf & ", C.NomeConto"
        sql = sql & vbCrLf & ", CO.Badge"
        sql = sql & vbCrLf & ", CO.NomeSocietà"
        sql = sql & vbCrLf & ", P.DataTransazione"
        sql = sql & vbCrLf & ", CASE WHEN P.IdContatto > 0 THEN"
        sql = sql & vbCrLf & "     (SELECT  SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "       FROM    partitadoppia PS"
        sql = sql & vbCrLf & "       WHERE  idconto = P.idconto AND IdContatto = P.IdContatto AND (DataTransazione =  " & StringaData(DataEsercizio) & ")) "
        sql = sql & vbCrLf & "ELSE"
        sql = sql & vbCrLf & "     (SELECT  SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "       FROM    partitadoppia PS"
        sql = sql & vbCrLf & "       WHERE  idconto = P.idconto AND (DataTransazione =  " & StringaData(DataEsercizio) & ")) "
        sql = sql & vbCrLf & "END AS AperturaEuro"
        sql = sql & vbCrLf & "FROM  conti AS C "
        sql = sql & vbCrLf & "INNER JOIN partitadoppia AS P ON C.IdConto = P.IDConto "
        sql = sql & vbCrLf & "LEFT OUTER JOIN contatti AS CO ON P.IDContatto = CO.IdContatto"
        sql = sql & vbCrLf & "WHERE  EXISTS"
        sql = sql & vbCrLf & "     (SELECT  NumeroTransazione"
        sql = sql & vbCrLf & "      FROM    partitadoppia AS pA"
        sql = sql & vbCrLf & "       WHERE  (NumeroTransazione = P.NumeroTransazione) "
        sql = sql & vbCrLf & "       AND (IdSede = P.IdSede) "
        sql = sql & vbCrLf & "       AND (IDConto = " & Id_contoApertura() & "))"
        sql = sql & vbCrLf & "GROUP BY "
        sql = sql & vbCrLf & "P.IDConto"
        sql = sql & vbCrLf & ", C.ContoReport"
        sql = sql & vbCrLf & ", C.NomeConto"
        sql = sql & vbCrLf & ", P.DataTransazione"
        sql = sql & vbCrLf & ", CO.Badge"
        sql = sql & vbCrLf & ", CO.NomeSocietà"
        sql = sql & vbCrLf & ", P.IDContatto"
        ' The date and account conditions sit in HAVING rather than WHERE; both columns are
        ' grouping keys, so the filter still removes whole groups. The Id_contoApertura account is
        ' excluded here, so its own lines are never a candidate pair. Its lines can still be
        ' deleted later as part of a chosen transaction.
        sql = sql & vbCrLf & "HAVING  "
        sql = sql & vbCrLf & "(P.DataTransazione =  " & StringaData(DataEsercizio) & ") "
        sql = sql & vbCrLf & "AND (NOT (P.IDConto = " & Id_contoApertura() & "))"
        cn.Execute(sql)

        ' DataTransazione is stored as smalldatetime here, and every row carries DataEsercizio,
        ' since the view keeps only that date.
        sql = "CREATE TABLE TABAperture2022 "
        sql = sql & vbCrLf & "(Id Int IDENTITY(1,1) NOT NULL  "
        sql = sql & vbCrLf & ", IDConto INT NULL"
        sql = sql & vbCrLf & ", IDContatto INT NULL"
        sql = sql & vbCrLf & ", ContoReport NVARCHAR(40) NULL"
        sql = sql & vbCrLf & ", NomeConto NvarChar(100) NULL"
        sql = sql & vbCrLf & ", Badge NVarChar(25) NULL"
        sql = sql & vbCrLf & ", NomeSocietà NvarChar(100) NULL"
        sql = sql & vbCrLf & ", DataTransazione SmallDateTime NULL"

        sql = sql & vbCrLf & ", AperturaEuro Decimal (18,2) NULL"
        sql = sql & vbCrLf & ", AperturaDopo Decimal (18,2) NULL"
        sql = sql & vbCrLf & ", AperturaDopoPr Decimal (18,2) NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' The SELECT fills the columns by position, so the two trailing zeros land in AperturaDopo
        ' and AperturaDopoPr. Reordering either list without the other shifts values into the
        ' wrong columns.
        sql = "INSERT INTO TABAperture2022 "
        sql = sql & vbCrLf & "( "
        sql = sql & vbCrLf & "IDConto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", NomeConto"
        sql = sql & vbCrLf & ", Badge"
        sql = sql & vbCrLf & ", NomeSocietà"
        sql = sql & vbCrLf & ", DataTransazione"
        sql = sql & vbCrLf & ", AperturaEuro"
        sql = sql & vbCrLf & ", AperturaDopo "
        sql = sql & vbCrLf & ", AperturaDopoPr "

        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "SELECT  "
        sql = sql & vbCrLf & "IDConto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", NomeConto"
        sql = sql & vbCrLf & ", Badge"
        sql = sql & vbCrLf & ", NomeSocietà"
        sql = sql & vbCrLf & ", DataTransazione"
        sql = sql & vbCrLf & ", AperturaEuro"
        sql = sql & vbCrLf & ", 0 "
        sql = sql & vbCrLf & ", 0 "

        sql = sql & vbCrLf & "FROM  Aperture2022"
        cn.Execute(sql)
        On Error GoTo L0
        ' ApertureEsaldi2022 narrows TABAperture2022 to the pairs whose AperturaEuro snapshot is
        ' zero and attaches Saldo, the pair's net across every date. The join to partitadoppia on
        ' the date only requires that the pair still has a line on DataEsercizio. The many joined
        ' lines per pair are collapsed again by the GROUP BY.
        sql = "CREATE VIEW  ApertureEsaldi2022 "
        sql = sql & vbCrLf & "AS"
        sql = sql & vbCrLf & "SELECT "
        sql = sql & vbCrLf & "AP.IDConto"
        sql = sql & vbCrLf & ", AP.IDContatto"
        sql = sql & vbCrLf & ", AP.ContoReport"
        sql = sql & vbCrLf & ", AP.NomeConto"
        sql = sql & vbCrLf & ", AP.Badge"
        sql = sql & vbCrLf & ", AP.NomeSocietà"
        sql = sql & vbCrLf & ", AP.AperturaEuro"
        ' Saldo follows the same contact rule as AperturaEuro but has no date filter. Example: a
        ' pair with +100 and -100 on DataEsercizio and +40 on a later date has AperturaEuro 0 and
        ' Saldo 40.
        sql = sql & vbCrLf & ", CASE WHEN AP.IdContatto > 0 THEN"
        sql = sql & vbCrLf & "     (SELECT  SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "       FROM    partitadoppia PS"
        sql = sql & vbCrLf & "       WHERE  idconto = AP.idconto AND IdContatto = AP.IdContatto) "
        sql = sql & vbCrLf & "ELSE"
        sql = sql & vbCrLf & "     (SELECT  SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "       FROM    partitadoppia PS"
        sql = sql & vbCrLf & "       WHERE  idconto = AP.idconto) "
        sql = sql & vbCrLf & "END AS Saldo"
        sql = sql & vbCrLf & "FROM    TABAperture2022 AS AP "
        ' The join compares IDContatto with equals, so pairs with a NULL contact never match. They
        ' drop out of every later stage even if their figures are zero.
        sql = sql & vbCrLf & "INNER JOIN partitadoppia ON AP.IDConto = partitadoppia.IDConto "
        sql = sql & vbCrLf & "                                              AND AP.IDContatto = partitadoppia.IDContatto"
        sql = sql & vbCrLf & "WHERE  (partitadoppia.DataTransazione =  " & StringaData(DataEsercizio) & ")"
        sql = sql & vbCrLf & "GROUP BY "
        sql = sql & vbCrLf & "AP.IDConto"
        sql = sql & vbCrLf & ", AP.IDContatto"
        sql = sql & vbCrLf & ", AP.ContoReport"
        sql = sql & vbCrLf & ", AP.NomeConto"
        sql = sql & vbCrLf & ", AP.Badge"
        sql = sql & vbCrLf & ", AP.NomeSocietà"
        sql = sql & vbCrLf & ", AP.AperturaEuro"
        ' Only the snapshot value is tested here. A NULL AperturaEuro fails the comparison and is
        ' left out.
        sql = sql & vbCrLf & "HAVING  "
        sql = sql & vbCrLf & "(AP.AperturaEuro = 0)"

        cn.Execute(sql)

        ' Snapshot of the zero-opening pairs with their overall Saldo, taken before any deletion.
        sql = "CREATE TABLE TABApertureEsaldi2022 "
        sql = sql & vbCrLf & "(Id Int IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & ", IDConto INT NULL"
        sql = sql & vbCrLf & ", IDContatto INT NULL"
        sql = sql & vbCrLf & ", ContoReport NVARCHAR(40) NULL"
        sql = sql & vbCrLf & ", NomeConto NvarChar(100) NULL"
        sql = sql & vbCrLf & ", Badge NVarChar(25) NULL"
        sql = sql & vbCrLf & ", NomeSocietà NvarChar(100) NULL"
        sql = sql & vbCrLf & ", AperturaEuro Decimal (18,2) NULL"
        sql = sql & vbCrLf & ", Saldo Decimal (18,2) NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        sql = "INSERT INTO TABApertureEsaldi2022 "
        sql = sql & vbCrLf & "( "
        sql = sql & vbCrLf & "IDConto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", NomeConto"
        sql = sql & vbCrLf & ", Badge"
        sql = sql & vbCrLf & ", NomeSocietà"
        sql = sql & vbCrLf & ", AperturaEuro"
        sql = sql & vbCrLf & ", Saldo"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "SELECT  "
        sql = sql & vbCrLf & "IDConto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", NomeConto"
        sql = sql & vbCrLf & ", Badge"
        sql = sql & vbCrLf & ", NomeSocietà"
        sql = sql & vbCrLf & ", AperturaEuro"
        sql = sql & vbCrLf & ", Saldo"
        sql = sql & vbCrLf & "FROM  ApertureEsaldi2022"
        cn.Execute(sql)

        ' Aperture2022Check keeps the pairs where both the date total and the all-dates total are
        ' zero. Example: +100 and -100 on DataEsercizio with nothing else gives 0 and 0 and
        ' qualifies. The pair with a later +40 has Saldo 40 and is kept out.
        sql = "CREATE VIEW Aperture2022Check "
        sql = sql & vbCrLf & "AS"
        sql = sql & vbCrLf & "SELECT  "
        sql = sql & vbCrLf & "IDConto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", NomeConto"
        sql = sql & vbCrLf & ", Badge"
        sql = sql & vbCrLf & ", NomeSocietà"
        sql = sql & vbCrLf & ", AperturaEuro"
        sql = sql & vbCrLf & ", Saldo"
        sql = sql & vbCrLf & "FROM  TABApertureEsaldi2022 AS ASE"
        sql = sql & vbCrLf & "WHERE  "
        sql = sql & vbCrLf & "(AperturaEuro = 0) AND (Saldo = 0)"
        cn.Execute(sql)

        ' These rows are the pairs whose transactions will be listed for deletion; the Superflue
        ' view reads from this table, not from the view above.
        sql = "CREATE TABLE TABAperture2022Check "
        sql = sql & vbCrLf & "(Id Int IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & ", IDConto INT NULL"
        sql = sql & vbCrLf & ", IDContatto INT NULL"
        sql = sql & vbCrLf & ", ContoReport NVARCHAR(40) NULL"
        sql = sql & vbCrLf & ", NomeConto NvarChar(100) NULL"
        sql = sql & vbCrLf & ", Badge NVarChar(25) NULL"
        sql = sql & vbCrLf & ", NomeSocietà NvarChar(100) NULL"
        sql = sql & vbCrLf & ", AperturaEuro Decimal (18,2) NULL"
        sql = sql & vbCrLf & ", Saldo Decimal (18,2) NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        sql = "INSERT INTO TABAperture2022Check "
        sql = sql & vbCrLf & "( "
        sql = sql & vbCrLf & "IDConto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", NomeConto"
        sql = sql & vbCrLf & ", Badge"
        sql = sql & vbCrLf & ", NomeSocietà"
        sql = sql & vbCrLf & ", AperturaEuro"
        sql = sql & vbCrLf & ", Saldo"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "SELECT  "
        sql = sql & vbCrLf & "IDConto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", NomeConto"
        sql = sql & vbCrLf & ", Badge"
        sql = sql & vbCrLf & ", NomeSocietà"
        sql = sql & vbCrLf & ", AperturaEuro"
        sql = sql & vbCrLf & ", Saldo"
        sql = sql & vbCrLf & "FROM  Aperture2022Check"
        cn.Execute(sql)
        ' Resume Next covers the building of the transaction list and of the archive table, and a
        ' failure in any of these steps is silently ignored, with no message and no log. CREATE
        ' TABLE partitadoppiaApertureCanc fails every time the table already exists from an
        ' earlier run, and this setting absorbs that failure.
        On Error Resume Next
        ' Aperture2022Superflue lists the NumeroTransazione of every line dated DataEsercizio on a
        ' checked account and contact pair. The inner joins to progetti, elencosedi twice and
        ' valute drop lines whose idprogettorendiconto, IdSedeCompetenza, IdSedeAmm or IdValuta
        ' has no matching row, so such transactions are not listed. Because the grouping includes
        ' project, sede and currency columns, one transaction number can appear on several rows.
        sql = "CREATE VIEW  Aperture2022Superflue"
        sql = sql & vbCrLf & "AS"
        sql = sql & vbCrLf & "SELECT  "
        sql = sql & vbCrLf & "partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & ", AC.IDConto"
        sql = sql & vbCrLf & ", AC.IDContatto"
        sql = sql & vbCrLf & ", AC.ContoReport"
        sql = sql & vbCrLf & ", AC.NomeConto"
        sql = sql & vbCrLf & ", AC.Badge"
        sql = sql & vbCrLf & ", AC.NomeSocietà"
        sql = sql & vbCrLf & ", AC.AperturaEuro"
        sql = sql & vbCrLf & ", AC.Saldo"
        sql = sql & vbCrLf & ", progetti.TitoloBreve"
        sql = sql & vbCrLf & ", progetti.IdDateProroga AS DataFine"
        sql = sql & vbCrLf & ", SC.Città AS COMP"
        sql = sql & vbCrLf & ", SF.Città AS FIELD"
        sql = sql & vbCrLf & ", V.Descrizione AS Valuta"
        sql = sql & vbCrLf & ", partitadoppia.idprogettorendiconto"
        sql = sql & vbCrLf & ", partitadoppia.IdSedeCompetenza"
        sql = sql & vbCrLf & ", partitadoppia.IdSedeAmm"
        sql = sql & vbCrLf & ", partitadoppia.IdValuta"
        sql = sql & vbCrLf & "FROM   TABAperture2022Check AS AC "
        sql = sql & vbCrLf & "INNER JOIN partitadoppia ON AC.IDConto = partitadoppia.IDConto AND AC.IDContatto = partitadoppia.IDContatto "
        sql = sql & vbCrLf & "INNER JOIN progetti ON partitadoppia.idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & "INNER JOIN elencosedi AS SC ON partitadoppia.IdSedeCompetenza = SC.IdSede "
        sql = sql & vbCrLf & "INNER JOIN elencosedi AS SF ON partitadoppia.IdSedeAmm = SF.IdSede "
        sql = sql & vbCrLf & "INNER JOIN valute AS V ON partitadoppia.IdValuta = V.Id"
        sql = sql & vbCrLf & "WHERE  (partitadoppia.DataTransazione =  " & StringaData(DataEsercizio) & ")"
        sql = sql & vbCrLf & "GROUP BY "
        sql = sql & vbCrLf & "AC.IDConto"
        sql = sql & vbCrLf & ", AC.IDContatto"
        sql = sql & vbCrLf & ", AC.ContoReport"
        sql = sql & vbCrLf & ", AC.NomeConto"
        sql = sql & vbCrLf & ", AC.Badge"
        sql = sql & vbCrLf & ", AC.NomeSocietà"
        sql = sql & vbCrLf & ", AC.AperturaEuro"
        sql = sql & vbCrLf & ", AC.Saldo"
        sql = sql & vbCrLf & ", progetti.TitoloBreve"
        sql = sql & vbCrLf & ", progetti.IdDateProroga"
        sql = sql & vbCrLf & ", SC.Città"
        sql = sql & vbCrLf & ", SF.Città"
        sql = sql & vbCrLf & ", V.Descrizione"
        sql = sql & vbCrLf & ", partitadoppia.idprogettorendiconto"
        sql = sql & vbCrLf & ", partitadoppia.IdSedeCompetenza"
        sql = sql & vbCrLf & ", partitadoppia.IdSedeAmm"
        sql = sql & vbCrLf & ", partitadoppia.IdValuta"
        sql = sql & vbCrLf & ", partitadoppia.NumeroTransazione"
        cn.Execute(sql)

        ' The list table has no key on NumeroTransazione, so repeated numbers from the view are
        ' stored as they are. The EXISTS tests below still return each partitadoppia line once,
        ' however often its number repeats.
        sql = "CREATE TABLE TABApertureDaCancellare (Id Int IDENTITY(1,1) NOT NULL, NumeroTransazione Int Not Null)"
        cn.Execute(sql)

        ' If the view above failed to build, this INSERT fails silently too. The table is then
        ' empty, or missing if its CREATE also failed. The archive copy below is the first step
        ' that reacts to a missing table.
        sql = "INSERT INTO TABApertureDaCancellare (NumeroTransazione) SELECT NumeroTransazione FROM   Aperture2022Superflue "
        cn.Execute(sql)

        ' The archive has no identity column or key and no DROP above, so every run appends to it.
        ' Seleziona and EtsLocked are NOT NULL with a default of 0, but the copy supplies both
        ' explicitly. A NULL in either column of a selected partitadoppia line therefore makes the
        ' whole INSERT fail.
        sql = "CREATE TABLE  partitadoppiaApertureCanc ("
        sql = sql & vbCrLf & "IDTransazione int  NULL"
        sql = sql & vbCrLf & ", NumeroTransazione int NULL"
        sql = sql & vbCrLf & ", IdSede int NULL"
        sql = sql & vbCrLf & ", DataTransazione datetime NULL"
        sql = sql & vbCrLf & ", DataReport datetime NULL"
        sql = sql & vbCrLf & ", idgruppo int NULL"
        sql = sql & vbCrLf & ", IDConto int NULL"
        sql = sql & vbCrLf & ", IDContatto int NULL"
        sql = sql & vbCrLf & ", Badge nvarchar(20) NULL"
        sql = sql & vbCrLf & ", IdProgetto int NULL"
        sql = sql & vbCrLf & ", idprogettorendiconto int NULL"
        sql = sql & vbCrLf & ", IdSedeCompetenza int NULL"
        sql = sql & vbCrLf & ", IdSedeAmm int NULL"
        sql = sql & vbCrLf & ", Description nvarchar(60) NULL"
        sql = sql & vbCrLf & ", Ref_Nr nvarchar(50) NULL"
        sql = sql & vbCrLf & ", IdValuta int NULL"
        sql = sql & vbCrLf & ", ImportoDepositi decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", ImportoPrelievi decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", EuroDepositi decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", EuroPrelievi decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", IsoValuta nvarchar(5) NULL"
        sql = sql & vbCrLf & ", TassoCambio numeric(19, 6) NULL"
        sql = sql & vbCrLf & ", TassoReport numeric(19, 6) NULL"
        sql = sql & vbCrLf & ", DareRendiconto decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", AvereRendiconto decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", Loco bit NULL"
        sql = sql & vbCrLf & ", ReportLocked bit NULL"
        sql = sql & vbCrLf & ", SezIva int NULL"
        sql = sql & vbCrLf & ", TipoIva nvarchar(2) NULL"
        sql = sql & vbCrLf & ", NumeroFattura int NULL"
        sql = sql & vbCrLf & ", NumeroFatturaAcquisto nvarchar(15) NULL"
        sql = sql & vbCrLf & ", DataFattura datetime NULL"
        sql = sql & vbCrLf & ", TraIva int NULL"
        sql = sql & vbCrLf & ", Aliquota float NULL"
        sql = sql & vbCrLf & ", QuotaDeduzione float NULL"
        sql = sql & vbCrLf & ", Spunta smallint NULL"
        sql = sql & vbCrLf & ", Correzione smallint NULL"
        sql = sql & vbCrLf & ", Definito smallint NULL"
        sql = sql & vbCrLf & ", NumeroTransazioneTemp nvarchar(50) NULL"
        sql = sql & vbCrLf & ", IdProgettoAdmin int NULL"
        sql = sql & vbCrLf & ", ComodoAutoNumberSede int NULL"
        sql = sql & vbCrLf & ", idSedeLocale int NULL"
        sql = sql & vbCrLf & ", IdPrevidenza int NULL"
        sql = sql & vbCrLf & ", IdImpegnoDettaglio int NULL"
        sql = sql & vbCrLf & ", Seleziona bit NOT NULL Default '0'"
        sql = sql & vbCrLf & ", EuroDepositiInforEuro decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", EuroPrelieviInforEuro decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", EuroDepositiUic decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", EuroPrelieviUic decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", EuroCont decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", eurobilancio decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", EuroReport decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", DiffCambioInforEuro decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", DiffCambioUic decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", DValuta numeric(19, 4) NULL"
        sql = sql & vbCrLf & ", AValuta numeric(19, 4) NULL"
        sql = sql & vbCrLf & ", DareBLoco numeric(19, 2) NULL"
        sql = sql & vbCrLf & ", AvereBLoco numeric(19, 2) NULL"
        sql = sql & vbCrLf & ", idPagamento int NULL"
        sql = sql & vbCrLf & ", TassoBil decimal(18, 4) NULL"
        sql = sql & vbCrLf & ", NrRes int NULL"
        sql = sql & vbCrLf & ", Quantita decimal(12, 2) NULL"
        sql = sql & vbCrLf & ", Prezzo decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", NrPr nvarchar(20) NULL"
        sql = sql & vbCrLf & ", EtsLocked bit NOT NULL  Default '0'"
        sql = sql & vbCrLf & ", IDMacroP int NULL"
        sql = sql & vbCrLf & ", IDModuloP int NULL"
        sql = sql & vbCrLf & ", IDAreaBilP numeric(3, 1) NULL"
        sql = sql & vbCrLf & ", IDQuadroP int NULL"
        sql = sql & vbCrLf & ", IDGruppiP nvarchar(25) NULL"
        sql = sql & vbCrLf & ", IdBilETSP int NULL "
        sql = sql & vbCrLf & ", IdEconP Int Null"

        sql = sql & vbCrLf & ") "
        cn.Execute(sql)


        ' Errors go back to L0 while the archive INSERT text is built; the copy switches to local
        ' handling just before it runs.
        On Error GoTo L0
        ' The column list and the SELECT list pair up by position and must stay aligned.
        ' IdBilETSP, IdEconP and IDGruppiP appear in a different order from the CREATE TABLE,
        ' which works because the names in the INSERT list decide the target columns. A column
        ' added to the archive must be added to both lists here and to the copy in the project
        ' pass.
        sql = "INSERT INTO PartitadoppiaApertureCanc "
        sql = sql & vbCrLf & "(idTransazione "
        sql = sql & vbCrLf & "     ,NumeroTransazione"
        sql = sql & vbCrLf & "     ,IdSede"
        sql = sql & vbCrLf & "     ,DataTransazione"
        sql = sql & vbCrLf & "     ,DataReport"
        sql = sql & vbCrLf & "     ,idgruppo"
        sql = sql & vbCrLf & "     ,IDConto"
        sql = sql & vbCrLf & "     ,IDContatto"
        sql = sql & vbCrLf & "     ,Badge"
        sql = sql & vbCrLf & "     ,IdProgetto"
        sql = sql & vbCrLf & "     ,idprogettorendiconto"
        sql = sql & vbCrLf & "     ,IdSedeCompetenza"
        sql = sql & vbCrLf & "     ,IdSedeAmm"
        sql = sql & vbCrLf & "     ,Description"
        sql = sql & vbCrLf & "     ,Ref_Nr"
        sql = sql & vbCrLf & "     ,IdValuta"
        sql = sql & vbCrLf & "     ,ImportoDepositi"
        sql = sql & vbCrLf & "     ,ImportoPrelievi"
        sql = sql & vbCrLf & "     ,EuroDepositi"
        sql = sql & vbCrLf & "     ,EuroPrelievi"
        sql = sql & vbCrLf & "     ,IsoValuta"
        sql = sql & vbCrLf & "     ,TassoCambio"
        sql = sql & vbCrLf & "     ,TassoReport"
        sql = sql & vbCrLf & "     ,DareRendiconto"
        sql = sql & vbCrLf & "     ,AvereRendiconto"
        sql = sql & vbCrLf & "     ,Loco"
        sql = sql & vbCrLf & "     ,ReportLocked"
        sql = sql & vbCrLf & "     ,SezIva"
        sql = sql & vbCrLf & "     ,TipoIva"
        sql = sql & vbCrLf & "     ,NumeroFattura"
        sql = sql & vbCrLf & "     ,NumeroFatturaAcquisto"
        sql = sql & vbCrLf & "     ,DataFattura"
        sql = sql & vbCrLf & "     ,TraIva"
        sql = sql & vbCrLf & "     ,Aliquota"
        sql = sql & vbCrLf & "     ,QuotaDeduzione"
        sql = sql & vbCrLf & "     ,Spunta"
        sql = sql & vbCrLf & "     ,Correzione"
        sql = sql & vbCrLf & "     ,Definito"
        sql = sql & vbCrLf & "     ,NumeroTransazioneTemp"
        sql = sql & vbCrLf & "     ,IdProgettoAdmin"
        sql = sql & vbCrLf & "     ,ComodoAutoNumberSede"
        sql = sql & vbCrLf & "     ,idSedeLocale"
        sql = sql & vbCrLf & "     ,IdPrevidenza"
        sql = sql & vbCrLf & "     ,IdImpegnoDettaglio"
        sql = sql & vbCrLf & "     ,Seleziona"
        sql = sql & vbCrLf & "     ,EuroDepositiInforEuro"
        sql = sql & vbCrLf & "     ,EuroPrelieviInforEuro"
        sql = sql & vbCrLf & "     ,EuroDepositiUic"
        sql = sql & vbCrLf & "     ,EuroPrelieviUic"
        sql = sql & vbCrLf & "     ,EuroCont"
        sql = sql & vbCrLf & "     ,eurobilancio"
        sql = sql & vbCrLf & "     ,EuroReport"
        sql = sql & vbCrLf & "     ,DiffCambioInforEuro"
        sql = sql & vbCrLf & "     ,DiffCambioUic"
        sql = sql & vbCrLf & "     ,DValuta"
        sql = sql & vbCrLf & "     ,AValuta"
        sql = sql & vbCrLf & "     ,DareBLoco"
        sql = sql & vbCrLf & "     ,AvereBLoco"
        sql = sql & vbCrLf & "     ,idPagamento"
        sql = sql & vbCrLf & "     ,TassoBil"
        sql = sql & vbCrLf & "     ,NrRes"
        sql = sql & vbCrLf & "     ,Quantita"
        sql = sql & vbCrLf & "     ,Prezzo"
        sql = sql & vbCrLf & "     ,NrPr"
        sql = sql & vbCrLf & "     ,EtsLocked"
        sql = sql & vbCrLf & "     ,IDMacroP"
        sql = sql & vbCrLf & "     ,IDModuloP"
        sql = sql & vbCrLf & "     ,IDAreaBilP"
        sql = sql & vbCrLf & "     ,IDQuadroP"
        sql = sql & vbCrLf & "     ,IdBilETSP "
        sql = sql & vbCrLf & "     ,IdEconP "
        sql = sql & vbCrLf & "     ,IDGruppiP)"
        sql = sql & vbCrLf & "SELECT "
        sql = sql & vbCrLf & "     idTransazione"
        sql = sql & vbCrLf & "     ,NumeroTransazione"
        sql = sql & vbCrLf & "     ,IdSede"
        sql = sql & vbCrLf & "     ,DataTransazione"
        sql = sql & vbCrLf & "     ,DataReport"
        sql = sql & vbCrLf & "     ,idgruppo"
        sql = sql & vbCrLf & "     ,IDConto"
        sql = sql & vbCrLf & "     ,IDContatto"
        sql = sql & vbCrLf & "     ,Badge"
        sql = sql & vbCrLf & "     ,IdProgetto"
        sql = sql & vbCrLf & "     ,idprogettorendiconto"
        sql = sql & vbCrLf & "     ,IdSedeCompetenza"
        sql = sql & vbCrLf & "     ,IdSedeAmm"
        sql = sql & vbCrLf & "     ,Description"
        sql = sql & vbCrLf & "     ,Ref_Nr"
        sql = sql & vbCrLf & "     ,IdValuta"
        sql = sql & vbCrLf & "     ,ImportoDepositi"
        sql = sql & vbCrLf & "     ,ImportoPrelievi"
        sql = sql & vbCrLf & "     ,EuroDepositi"
        sql = sql & vbCrLf & "     ,EuroPrelievi"
        sql = sql & vbCrLf & "     ,IsoValuta"
        sql = sql & vbCrLf & "     ,TassoCambio"
        sql = sql & vbCrLf & "     ,TassoReport"
        sql = sql & vbCrLf & "     ,DareRendiconto"
        sql = sql & vbCrLf & "     ,AvereRendiconto"
        sql = sql & vbCrLf & "     ,Loco"
        sql = sql & vbCrLf & "     ,ReportLocked"
        sql = sql & vbCrLf & "     ,SezIva"
        sql = sql & vbCrLf & "     ,TipoIva"
        sql = sql & vbCrLf & "     ,NumeroFattura"
        sql = sql & vbCrLf & "     ,NumeroFatturaAcquisto"
        sql = sql & vbCrLf & "     ,DataFattura"
        sql = sql & vbCrLf & "     ,TraIva"
        sql = sql & vbCrLf & "     ,Aliquota"
        sql = sql & vbCrLf & "     ,QuotaDeduzione"
        sql = sql & vbCrLf & "     ,Spunta"
        sql = sql & vbCrLf & "     ,Correzione"
        sql = sql & vbCrLf & "     ,Definito"
        sql = sql & vbCrLf & "     ,NumeroTransazioneTemp"
        sql = sql & vbCrLf & "     ,IdProgettoAdmin"
        sql = sql & vbCrLf & "     ,ComodoAutoNumberSede"
        sql = sql & vbCrLf & "     ,idSedeLocale"
        sql = sql & vbCrLf & "     ,IdPrevidenza"
        sql = sql & vbCrLf & "     ,IdImpegnoDettaglio"
        sql = sql & vbCrLf & "     ,Seleziona"
        sql = sql & vbCrLf & "     ,EuroDepositiInforEuro"
        sql = sql & vbCrLf & "     ,EuroPrelieviInforEuro"
        sql = sql & vbCrLf & "     ,EuroDepositiUic"
        sql = sql & vbCrLf & "     ,EuroPrelieviUic"
        sql = sql & vbCrLf & "     ,EuroCont"
        sql = sql & vbCrLf & "     ,eurobilancio"
        sql = sql & vbCrLf & "     ,EuroReport"
        sql = sql & vbCrLf & "     ,DiffCambioInforEuro"
        sql = sql & vbCrLf & "     ,DiffCambioUic"
        sql = sql & vbCrLf & "     ,DValuta"
        sql = sql & vbCrLf & "     ,AValuta"
        sql = sql & vbCrLf & "     ,DareBLoco"
        sql = sql & vbCrLf & "     ,AvereBLoco"
        sql = sql & vbCrLf & "     ,idPagamento"
        sql = sql & vbCrLf & "     ,TassoBil"
        sql = sql & vbCrLf & "     ,NrRes"
        sql = sql & vbCrLf & "     ,Quantita"
        sql = sql & vbCrLf & "     ,Prezzo"
        sql = sql & vbCrLf & "     ,NrPr"
        sql = sql & vbCrLf & "     ,EtsLocked"
        sql = sql & vbCrLf & "     ,IDMacroP"
        sql = sql & vbCrLf & "     ,IDModuloP"
        sql = sql & vbCrLf & "     ,IDAreaBilP"
        sql = sql & vbCrLf & "     ,IDQuadroP"
        sql = sql & vbCrLf & "     ,IdBilETSP "
        sql = sql & vbCrLf & "     ,IdEconP "
        sql = sql & vbCrLf & "     ,IDGruppiP"
        sql = sql & vbCrLf & "FROM Partitadoppia"
        ' A line qualifies when its NumeroTransazione is in the list and its IdSede is 1. Lines
        ' with other IdSede values and the same number stay in partitadoppia and are neither
        ' copied nor deleted.
        sql = sql & vbCrLf & "where exists (Select NumeroTransazione FROM   TABApertureDaCancellare  where numeroTransazione = partitadoppia.numeroTransazione) and idsede = 1"
        ' The copy runs under local Resume Next so its outcome can be read from Err.Number instead
        ' of jumping to L0. Err.Clear is needed because earlier steps ran under Resume Next and
        ' may have left an error set. A leftover error would otherwise count as a failed copy and
        ' block the delete.
        On Error Resume Next
        Err.Clear()
        cn.Execute(sql)
        ' ErroreCopia is True when the copy raised an error, for example because
        ' TABApertureDaCancellare is missing. An empty list is not an error: the copy adds zero
        ' rows, ErroreCopia stays False and the delete below removes nothing. On failure the
        ' message is shown and the SQL saved, as L0 would do, and execution carries on without the
        ' delete.
        Dim ErroreCopia As Boolean = (Err.Number <> 0)
        If ErroreCopia Then
            MsgBox(Err.Description)
            SalvaInTxtComando(sql)
        End If
        On Error GoTo L0

        ' This removes every IdSede 1 line whose NumeroTransazione is in the list, whatever its
        ' account, contact or date, so the lines of those transactions on the opening account go
        ' as well. Matching is on the number alone. The WHERE must stay identical to the archive
        ' copy above so that exactly the archived rows are deleted. If that copy failed, the
        ' delete is skipped.
        sql = "DELETE FROM    Partitadoppia where exists (Select NumeroTransazione FROM   TABApertureDaCancellare where numeroTransazione = partitadoppia.numeroTransazione) and idsede = 1"
        If Not ErroreCopia Then cn.Execute(sql)
        ' TABAperture2022 is recomputed after the deletion so that AperturaDopo sits beside the
        ' AperturaEuro snapshot for the same pair. SUM over no rows is NULL, so a pair whose lines
        ' on DataEsercizio were all removed ends with NULL, not 0. Example: AperturaEuro 0 from
        ' +100 and -100, both removed, gives AperturaDopo NULL. If only the transaction holding
        ' the +100 line was removed, AperturaDopo is -100.
        sql = "UPDATE TABAperture2022"
        sql = sql & vbCrLf & "SET"
        sql = sql & vbCrLf & " AperturaDopo = (SELECT  SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "       FROM    partitadoppia PS"
        sql = sql & vbCrLf & "       WHERE  "
        sql = sql & vbCrLf & "      idconto = TABAperture2022.idconto "
        sql = sql & vbCrLf & "      AND IdContatto = TABAperture2022.IdContatto"
        sql = sql & vbCrLf & "      AND (DataTransazione =  " & StringaData(DataEsercizio) & ")) "
        sql = sql & vbCrLf & " WHERE IdContatto > 0"
        cn.Execute(sql)


        ' This pass handles contact values of 0 or below with the account-only sum. NOT IdContatto
        ' > 0 is unknown for a NULL contact, so rows with a NULL contact are updated by neither
        ' pass and keep the 0 they were inserted with.
        sql = "UPDATE TABAperture2022"
        sql = sql & vbCrLf & "SET"
        sql = sql & vbCrLf & " AperturaDopo = (SELECT  SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "       FROM    partitadoppia PS"
        sql = sql & vbCrLf & "       WHERE  "
        sql = sql & vbCrLf & "      idconto = TABAperture2022.idconto "
        sql = sql & vbCrLf & "      AND (DataTransazione =  " & StringaData(DataEsercizio) & ")) "
        sql = sql & vbCrLf & " WHERE NOT IdContatto > 0"
        cn.Execute(sql)

        ' With SoloZero True the routine ends here. The project pass, the project tables and the
        ' AperturaDopo refresh of TABApertureEstese are skipped, so TABApertureEstese keeps 0 in
        ' AperturaDopo.
        If SoloZero Then
            Exit Sub
        End If

        ' The Resume Next set here stays in force through every step of the project pass, up to
        ' the creation of TABApertureProgettiDaCancellare. Failures in those views, tables and
        ' updates pass with no message and no saved SQL.
        On Error Resume Next
        sql = "DROP VIEW Aperture2022Progetti"
        cn.Execute(sql)
        sql = "DROP TABLE TABAperture2022Progetti"
        cn.Execute(sql)
        sql = "DROP VIEW  ApertureEsaldi2022Progetti "
        cn.Execute(sql)
        sql = "DROP TABLE TABApertureEsaldi2022Progetti "
        cn.Execute(sql)
        sql = "DROP VIEW Aperture2022ProgettiCheck "
        cn.Execute(sql)
        sql = "DROP TABLE TABAperture2022ProgettiCheck "
        cn.Execute(sql)
        sql = "DROP VIEW  Aperture2022ProgettiSuperflue"
        cn.Execute(sql)
        sql = "DROP TABLE TABApertureProgettiDaCancellare"
        cn.Execute(sql)

        ' Aperture2022Progetti repeats Aperture2022 with idprogettorendiconto added to the
        ' grouping. It gives one row per account, contact and project on DataEsercizio, in
        ' transactions that touch the Id_contoApertura account. Its AperturaEuro is netted per
        ' account, contact and project, with the same rule for a NULL contact or one not above
        ' zero.
        sql = "CREATE VIEW Aperture2022Progetti"
        sql = sql & vbCrLf & "AS"
        sql = sql & vbCrLf & "SELECT "
        sql = sql & vbCrLf & "P.IDConto"
        sql = sql & vbCrLf & ", P.IDContatto"
        sql = sql & vbCrLf & ", P.idprogettorendiconto"
        sql = sql & vbCrLf & ", C.ContoReport"
        sql = sql & vbCrLf & ", C.NomeConto"
        sql = sql & vbCrLf & ", CO.Badge"
        sql = sql & vbCrLf & ", CO.NomeSocietà"
        sql = sql & vbCrLf & ", P.DataTransazione"
        sql = sql & vbCrLf & ", CASE WHEN P.IdContatto > 0 THEN"
        sql = sql & vbCrLf & "        (SELECT SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "          FROM  partitadoppia PS"
        sql = sql & vbCrLf & "          WHERE idconto = P.idconto AND IdContatto = P.IdContatto AND idprogettorendiconto = P.idprogettorendiconto AND (DataTransazione = " & StringaData(DataEsercizio) & ")) "
        sql = sql & vbCrLf & "         ELSE"
        sql = sql & vbCrLf & "         (SELECT SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "          FROM     partitadoppia PS"
        sql = sql & vbCrLf & "          WHERE idconto = P.idconto AND idprogettorendiconto = P.idprogettorendiconto AND (DataTransazione = " & StringaData(DataEsercizio) & ")) "
        sql = sql & vbCrLf & "          END AS AperturaEuro"
        sql = sql & vbCrLf & "FROM  conti AS C "
        sql = sql & vbCrLf & "INNER JOIN partitadoppia AS P ON C.IdConto = P.IDConto "
        sql = sql & vbCrLf & "LEFT OUTER JOIN contatti AS CO ON P.IDContatto = CO.IdContatto"
        sql = sql & vbCrLf & "WHERE EXISTS"
        sql = sql & vbCrLf & "        (SELECT NumeroTransazione"
        sql = sql & vbCrLf & "          FROM   partitadoppia AS pA"
        sql = sql & vbCrLf & "          WHERE (NumeroTransazione = P.NumeroTransazione) AND (IdSede = P.IdSede) AND (IDConto = " & Id_contoApertura() & "))"
        sql = sql & vbCrLf & "GROUP BY P.IDConto, C.ContoReport, C.NomeConto, P.DataTransazione, CO.Badge, CO.NomeSocietà, P.IDContatto, P.idprogettorendiconto"
        sql = sql & vbCrLf & "HAVING "
        sql = sql & vbCrLf & "(P.DataTransazione = " & StringaData(DataEsercizio) & ") "
        sql = sql & vbCrLf & "AND (NOT (P.IDConto = " & Id_contoApertura() & "))"
        cn.Execute(sql)

        ' After the steps below, AperturaEuroPr holds the project-level figure before deletion.
        ' AperturaEuro holds the account-and-contact figure before deletion, and AperturaDopoPr
        ' the project-level figure after deletion. AperturaDopo is inserted as 0.
        sql = "CREATE TABLE TABAperture2022Progetti"
        sql = sql & vbCrLf & "(Id Int IDENTITY(1,1) NOT NULL  "
        sql = sql & vbCrLf & ", IDConto INT NULL"
        sql = sql & vbCrLf & ", IDContatto INT NULL"
        sql = sql & vbCrLf & ", IDProgettoRendiconto INT NULL"
        sql = sql & vbCrLf & ", ContoReport NVARCHAR(40) NULL"
        sql = sql & vbCrLf & ", NomeConto NvarChar(100) NULL"
        sql = sql & vbCrLf & ", Badge NVarChar(25) NULL"
        sql = sql & vbCrLf & ", NomeSocietà NvarChar(100) NULL"
        sql = sql & vbCrLf & ", DataTransazione SmallDateTime NULL"

        sql = sql & vbCrLf & ", AperturaEuro Decimal (18,2) NULL"
        sql = sql & vbCrLf & ", AperturaEuroPr Decimal (18,2) NULL"
        sql = sql & vbCrLf & ", AperturaDopo Decimal (18,2) NULL"
        sql = sql & vbCrLf & ", AperturaDopoPr Decimal (18,2) NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        sql = "UPDATE TABAperture2022Progetti"
        sql = sql & vbCrLf & "SET"
        sql = sql & vbCrLf & " AperturaDopoPr = (SELECT  SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "       FROM    partitadoppia PS"
        sql = sql & vbCrLf & "       WHERE  "
        sql = sql & vbCrLf & "      idconto = TABAperture2022Progetti.idconto "
        sql = sql & vbCrLf & "      AND IdContatto = TABAperture2022Progetti.IdContatto"
        sql = sql & vbCrLf & "      AND IDProgettoRendiconto = TABAperture2022Progetti.IDProgettoRendiconto"
        sql = sql & vbCrLf & "      AND (DataTransazione =  " & StringaData(DataEsercizio) & ")) "
        sql = sql & vbCrLf & " WHERE IdContatto > 0"
        cn.Execute(sql)


        sql = "UPDATE TABAperture2022Progetti"
        sql = sql & vbCrLf & "SET"
        sql = sql & vbCrLf & " AperturaDopoPr = (SELECT  SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "       FROM    partitadoppia PS"
        sql = sql & vbCrLf & "       WHERE  "
        sql = sql & vbCrLf & "      idconto = TABAperture2022Progetti.idconto "
        sql = sql & vbCrLf & "      AND IDProgettoRendiconto = TABAperture2022Progetti.IDProgettoRendiconto"
        sql = sql & vbCrLf & "      AND (DataTransazione =  " & StringaData(DataEsercizio) & ")) "
        sql = sql & vbCrLf & " WHERE NOT IdContatto > 0"
        cn.Execute(sql)

        ' The column list puts AperturaEuroPr before AperturaEuro, so by position the view's
        ' project-level AperturaEuro lands in AperturaEuroPr. AperturaEuro receives 0 and is
        ' overwritten by the two updates below.
        sql = "INSERT INTO TABAperture2022Progetti "
        sql = sql & vbCrLf & "( "
        sql = sql & vbCrLf & "IDConto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", IDProgettoRendiconto "
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", NomeConto"
        sql = sql & vbCrLf & ", Badge"
        sql = sql & vbCrLf & ", NomeSocietà"
        sql = sql & vbCrLf & ", DataTransazione"
        sql = sql & vbCrLf & ", AperturaEuroPr"
        sql = sql & vbCrLf & ", AperturaEuro"
        sql = sql & vbCrLf & ", AperturaDopo "
        sql = sql & vbCrLf & ", AperturaDopoPr "

        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "SELECT  "
        sql = sql & vbCrLf & "IDConto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", IDProgettoRendiconto "
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", NomeConto"
        sql = sql & vbCrLf & ", Badge"
        sql = sql & vbCrLf & ", NomeSocietà"
        sql = sql & vbCrLf & ", DataTransazione"
        sql = sql & vbCrLf & ", AperturaEuro"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"

        sql = sql & vbCrLf & "FROM  Aperture2022Progetti"
        cn.Execute(sql)

        ' AperturaEuro is replaced with the account-and-contact net on DataEsercizio, ignoring the
        ' project. Every project row of one pair therefore carries the same figure used in the
        ' first pass. Example: a pair with +50 on project A and -50 on project B gets
        ' AperturaEuroPr 50 and -50, but AperturaEuro 0 on both rows.
        sql = "UPDATE TABAperture2022Progetti"
        sql = sql & vbCrLf & "SET"
        sql = sql & vbCrLf & " AperturaEuro = (SELECT  SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "       FROM    partitadoppia PS"
        sql = sql & vbCrLf & "       WHERE  "
        sql = sql & vbCrLf & "      idconto = TABAperture2022Progetti.idconto "
        sql = sql & vbCrLf & "      AND IdContatto = TABAperture2022Progetti.IdContatto"
        sql = sql & vbCrLf & "      AND (DataTransazione =  " & StringaData(DataEsercizio) & ")) "
        sql = sql & vbCrLf & " WHERE IdContatto > 0"
        cn.Execute(sql)

        ' Rows with a contact of 0 or below get the account-only net. Rows with a NULL contact
        ' match neither update and keep 0, and the contact join in the next view drops them
        ' anyway.
        sql = "UPDATE TABAperture2022Progetti"
        sql = sql & vbCrLf & "SET"
        sql = sql & vbCrLf & " AperturaEuro = (SELECT  SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "       FROM    partitadoppia PS"
        sql = sql & vbCrLf & "       WHERE  "
        sql = sql & vbCrLf & "      idconto = TABAperture2022Progetti.idconto "
        sql = sql & vbCrLf & "      AND (DataTransazione =  " & StringaData(DataEsercizio) & ")) "
        sql = sql & vbCrLf & " WHERE NOT IdContatto > 0"
        cn.Execute(sql)

        ' ApertureEsaldi2022Progetti keeps the project rows whose AperturaEuro, the
        ' account-and-contact figure, is zero. It sets Saldo to the net of that account, contact
        ' and project across all dates. The filter thus tests the pair's date total but each
        ' project's overall balance. In the A and B example both rows pass the HAVING, and each is
        ' kept later only if its own project nets to zero over all dates.
        sql = "CREATE VIEW  ApertureEsaldi2022Progetti "
        sql = sql & vbCrLf & "AS"
        sql = sql & vbCrLf & "SELECT "
        sql = sql & vbCrLf & "AP.IDConto"
        sql = sql & vbCrLf & ", AP.IDContatto"
        sql = sql & vbCrLf & ", AP.IDProgettoRendiconto"
        sql = sql & vbCrLf & ", AP.ContoReport"
        sql = sql & vbCrLf & ", AP.NomeConto"
        sql = sql & vbCrLf & ", AP.Badge"
        sql = sql & vbCrLf & ", AP.NomeSocietà"
        sql = sql & vbCrLf & ", AP.AperturaEuro"
        sql = sql & vbCrLf & ", CASE WHEN AP.IdContatto > 0 THEN"
        sql = sql & vbCrLf & "     (SELECT  SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "       FROM    partitadoppia PS"
        sql = sql & vbCrLf & "       WHERE  idconto = AP.idconto AND IdContatto = AP.IdContatto AND IDProgettoRendiconto=AP.IDProgettoRendiconto) "
        sql = sql & vbCrLf & "ELSE"
        sql = sql & vbCrLf & "     (SELECT  SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "       FROM    partitadoppia PS"
        sql = sql & vbCrLf & "       WHERE  idconto = AP.idconto AND IDProgettoRendiconto=AP.IDProgettoRendiconto) "
        sql = sql & vbCrLf & "END AS Saldo"
        sql = sql & vbCrLf & "FROM    TABAperture2022Progetti AS AP "
        ' The three-column equality join requires a line for the same account, contact and project
        ' on DataEsercizio. A NULL in the contact or the project makes the row drop out.
        sql = sql & vbCrLf & "INNER JOIN partitadoppia ON AP.IDConto = partitadoppia.IDConto "
        sql = sql & vbCrLf & "AND AP.IDContatto = partitadoppia.IDContatto"
        sql = sql & vbCrLf & "AND AP.IDProgettoRendiconto = partitadoppia.IDProgettoRendiconto"
        sql = sql & vbCrLf & "WHERE  (partitadoppia.DataTransazione =  " & StringaData(DataEsercizio) & ") "
        sql = sql & vbCrLf & "GROUP BY "
        sql = sql & vbCrLf & "AP.IDConto"
        sql = sql & vbCrLf & ", AP.IDContatto"
        sql = sql & vbCrLf & ", AP.IDProgettoRendiconto"
        sql = sql & vbCrLf & ", AP.ContoReport"
        sql = sql & vbCrLf & ", AP.NomeConto"
        sql = sql & vbCrLf & ", AP.Badge"
        sql = sql & vbCrLf & ", AP.NomeSocietà"
        sql = sql & vbCrLf & ", AP.AperturaEuro"
        sql = sql & vbCrLf & "HAVING  "
        sql = sql & vbCrLf & "(AP.AperturaEuro = 0)"
        cn.Execute(sql)

        ' Snapshot of the candidate project rows with their project-level Saldo, taken before the
        ' project-pass deletion.
        sql = "CREATE TABLE TABApertureEsaldi2022Progetti "
        sql = sql & vbCrLf & "(Id Int IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & ", IDConto INT NULL"
        sql = sql & vbCrLf & ", IDContatto INT NULL"
        sql = sql & vbCrLf & ", IDProgettoRendiconto INT NULL"
        sql = sql & vbCrLf & ", ContoReport NVARCHAR(40) NULL"
        sql = sql & vbCrLf & ", NomeConto NvarChar(100) NULL"
        sql = sql & vbCrLf & ", Badge NVarChar(25) NULL"
        sql = sql & vbCrLf & ", NomeSocietà NvarChar(100) NULL"
        sql = sql & vbCrLf & ", AperturaEuro Decimal (18,2) NULL"
        sql = sql & vbCrLf & ", Saldo Decimal (18,2) NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        sql = "INSERT INTO TABApertureEsaldi2022Progetti"
        sql = sql & vbCrLf & "( "
        sql = sql & vbCrLf & "IDConto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", IDProgettoRendiconto"
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", NomeConto"
        sql = sql & vbCrLf & ", Badge"
        sql = sql & vbCrLf & ", NomeSocietà"
        sql = sql & vbCrLf & ", AperturaEuro"
        sql = sql & vbCrLf & ", Saldo"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "SELECT  "
        sql = sql & vbCrLf & "IDConto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", IDProgettoRendiconto"
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", NomeConto"
        sql = sql & vbCrLf & ", Badge"
        sql = sql & vbCrLf & ", NomeSocietà"
        sql = sql & vbCrLf & ", AperturaEuro"
        sql = sql & vbCrLf & ", Saldo"
        sql = sql & vbCrLf & "FROM  ApertureEsaldi2022Progetti"
        cn.Execute(sql)

        ' Aperture2022ProgettiCheck keeps the rows where both the account-and-contact date total
        ' and the project all-dates total are zero.
        sql = "CREATE VIEW Aperture2022ProgettiCheck "
        sql = sql & vbCrLf & "AS"
        sql = sql & vbCrLf & "SELECT  "
        sql = sql & vbCrLf & "IDConto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", IDProgettoRendiconto"
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", NomeConto"
        sql = sql & vbCrLf & ", Badge"
        sql = sql & vbCrLf & ", NomeSocietà"
        sql = sql & vbCrLf & ", AperturaEuro"
        sql = sql & vbCrLf & ", Saldo"
        sql = sql & vbCrLf & "FROM  TABApertureEsaldi2022Progetti AS ASE"
        sql = sql & vbCrLf & "WHERE  "
        sql = sql & vbCrLf & "(AperturaEuro = 0) AND (Saldo = 0)"
        cn.Execute(sql)

        sql = "CREATE TABLE TABAperture2022ProgettiCheck "
        sql = sql & vbCrLf & "(Id Int IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & ", IDConto INT NULL"
        sql = sql & vbCrLf & ", IDContatto INT NULL"
        sql = sql & vbCrLf & ", IDProgettoRendiconto INT NULL"
        sql = sql & vbCrLf & ", ContoReport NVARCHAR(40) NULL"
        sql = sql & vbCrLf & ", NomeConto NvarChar(100) NULL"
        sql = sql & vbCrLf & ", Badge NVarChar(25) NULL"
        sql = sql & vbCrLf & ", NomeSocietà NvarChar(100) NULL"
        sql = sql & vbCrLf & ", AperturaEuro Decimal (18,2) NULL"
        sql = sql & vbCrLf & ", Saldo Decimal (18,2) NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        sql = "INSERT INTO TABAperture2022ProgettiCheck "
        sql = sql & vbCrLf & "( "
        sql = sql & vbCrLf & "IDConto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", IDProgettoRendiconto"
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", NomeConto"
        sql = sql & vbCrLf & ", Badge"
        sql = sql & vbCrLf & ", NomeSocietà"
        sql = sql & vbCrLf & ", AperturaEuro"
        sql = sql & vbCrLf & ", Saldo"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "SELECT  "
        sql = sql & vbCrLf & "IDConto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", IDProgettoRendiconto"
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", NomeConto"
        sql = sql & vbCrLf & ", Badge"
        sql = sql & vbCrLf & ", NomeSocietà"
        sql = sql & vbCrLf & ", AperturaEuro"
        sql = sql & vbCrLf & ", Saldo"
        sql = sql & vbCrLf & "FROM  Aperture2022ProgettiCheck "
        cn.Execute(sql)

        ' Aperture2022ProgettiSuperflue lists the NumeroTransazione of lines dated DataEsercizio
        ' for each checked account, contact and project. As in the first pass, the inner joins to
        ' progetti, elencosedi and valute drop lines whose keys do not resolve, and one number can
        ' appear on several rows. Transactions removed in the first pass are already gone from
        ' partitadoppia and cannot be listed again.
        sql = "CREATE VIEW  Aperture2022ProgettiSuperflue"
        sql = sql & vbCrLf & "AS"
        sql = sql & vbCrLf & "SELECT  "
        sql = sql & vbCrLf & "partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & ", AC.IDConto"
        sql = sql & vbCrLf & ", AC.IDContatto"
        sql = sql & vbCrLf & ", AC.IDProgettoRendiconto"
        sql = sql & vbCrLf & ", AC.ContoReport"
        sql = sql & vbCrLf & ", AC.NomeConto"
        sql = sql & vbCrLf & ", AC.Badge"
        sql = sql & vbCrLf & ", AC.NomeSocietà"
        sql = sql & vbCrLf & ", AC.AperturaEuro"
        sql = sql & vbCrLf & ", AC.Saldo"
        sql = sql & vbCrLf & ", progetti.TitoloBreve"
        sql = sql & vbCrLf & ", progetti.IdDateProroga AS DataFine"
        sql = sql & vbCrLf & ", SC.Città AS COMP"
        sql = sql & vbCrLf & ", SF.Città AS FIELD"
        sql = sql & vbCrLf & ", V.Descrizione AS Valuta"
        sql = sql & vbCrLf & ", partitadoppia.IdSedeCompetenza"
        sql = sql & vbCrLf & ", partitadoppia.IdSedeAmm"
        sql = sql & vbCrLf & ", partitadoppia.IdValuta"
        sql = sql & vbCrLf & "FROM   TABAperture2022ProgettiCheck AS AC "
        sql = sql & vbCrLf & "INNER JOIN partitadoppia ON AC.IDConto = partitadoppia.IDConto AND AC.IDContatto = partitadoppia.IDContatto AND AC.idprogettorendiconto= partitadoppia.idprogettorendiconto"
        sql = sql & vbCrLf & "INNER JOIN progetti ON AC.idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & "INNER JOIN elencosedi AS SC ON partitadoppia.IdSedeCompetenza = SC.IdSede "
        sql = sql & vbCrLf & "INNER JOIN elencosedi AS SF ON partitadoppia.IdSedeAmm = SF.IdSede "
        sql = sql & vbCrLf & "INNER JOIN valute AS V ON partitadoppia.IdValuta = V.Id"
        sql = sql & vbCrLf & "WHERE  (partitadoppia.DataTransazione = " & StringaData(DataEsercizio) & ") "
        sql = sql & vbCrLf & "GROUP BY "
        sql = sql & vbCrLf & "AC.IDConto"
        sql = sql & vbCrLf & ", AC.IDContatto"
        sql = sql & vbCrLf & ", AC.IDProgettoRendiconto"
        sql = sql & vbCrLf & ", AC.ContoReport"
        sql = sql & vbCrLf & ", AC.NomeConto"
        sql = sql & vbCrLf & ", AC.Badge"
        sql = sql & vbCrLf & ", AC.NomeSocietà"
        sql = sql & vbCrLf & ", AC.AperturaEuro"
        sql = sql & vbCrLf & ", AC.Saldo"
        sql = sql & vbCrLf & ", progetti.TitoloBreve"
        sql = sql & vbCrLf & ", progetti.IdDateProroga"
        sql = sql & vbCrLf & ", SC.Città"
        sql = sql & vbCrLf & ", SF.Città"
        sql = sql & vbCrLf & ", V.Descrizione"
        sql = sql & vbCrLf & ", partitadoppia.IdSedeCompetenza"
        sql = sql & vbCrLf & ", partitadoppia.IdSedeAmm"
        sql = sql & vbCrLf & ", partitadoppia.IdValuta"
        sql = sql & vbCrLf & ", partitadoppia.NumeroTransazione"
        cn.Execute(sql)
        ' Errors go to L0 again for the list table, the second copy and the second delete.
        On Error GoTo L0
        ' These two statements pass their text straight to cn.Execute without storing it in sql.
        ' If one fails, L0 saves the view definition still held in sql rather than the failing
        ' command.
        cn.Execute("CREATE TABLE TABApertureProgettiDaCancellare (Id Int IDENTITY(1, 1) Not NULL, NumeroTransazione Int Not Null)")
        cn.Execute("INSERT INTO TABApertureProgettiDaCancellare (NumeroTransazione) SELECT NumeroTransazione FROM   Aperture2022ProgettiSuperflue ")

        sql = ""

        ' Second archive copy into the same table. The lines copied in the first pass were deleted
        ' from partitadoppia, so they cannot be copied again here.
        sql = "INSERT INTO PartitadoppiaApertureCanc "
        sql = sql & vbCrLf & "(idTransazione "
        sql = sql & vbCrLf & "     ,NumeroTransazione"
        sql = sql & vbCrLf & "     ,IdSede"
        sql = sql & vbCrLf & "     ,DataTransazione"
        sql = sql & vbCrLf & "     ,DataReport"
        sql = sql & vbCrLf & "     ,idgruppo"
        sql = sql & vbCrLf & "     ,IDConto"
        sql = sql & vbCrLf & "     ,IDContatto"
        sql = sql & vbCrLf & "     ,Badge"
        sql = sql & vbCrLf & "     ,IdProgetto"
        sql = sql & vbCrLf & "     ,idprogettorendiconto"
        sql = sql & vbCrLf & "     ,IdSedeCompetenza"
        sql = sql & vbCrLf & "     ,IdSedeAmm"
        sql = sql & vbCrLf & "     ,Description"
        sql = sql & vbCrLf & "     ,Ref_Nr"
        sql = sql & vbCrLf & "     ,IdValuta"
        sql = sql & vbCrLf & "     ,ImportoDepositi"
        sql = sql & vbCrLf & "     ,ImportoPrelievi"
        sql = sql & vbCrLf & "     ,EuroDepositi"
        sql = sql & vbCrLf & "     ,EuroPrelievi"
        sql = sql & vbCrLf & "     ,IsoValuta"
        sql = sql & vbCrLf & "     ,TassoCambio"
        sql = sql & vbCrLf & "     ,TassoReport"
        sql = sql & vbCrLf & "     ,DareRendiconto"
        sql = sql & vbCrLf & "     ,AvereRendiconto"
        sql = sql & vbCrLf & "     ,Loco"
        sql = sql & vbCrLf & "     ,ReportLocked"
        sql = sql & vbCrLf & "     ,SezIva"
        sql = sql & vbCrLf & "     ,TipoIva"
        sql = sql & vbCrLf & "     ,NumeroFattura"
        sql = sql & vbCrLf & "     ,NumeroFatturaAcquisto"
        sql = sql & vbCrLf & "     ,DataFattura"
        sql = sql & vbCrLf & "     ,TraIva"
        sql = sql & vbCrLf & "     ,Aliquota"
        sql = sql & vbCrLf & "     ,QuotaDeduzione"
        sql = sql & vbCrLf & "     ,Spunta"
        sql = sql & vbCrLf & "     ,Correzione"
        sql = sql & vbCrLf & "     ,Definito"
        sql = sql & vbCrLf & "     ,NumeroTransazioneTemp"
        sql = sql & vbCrLf & "     ,IdProgettoAdmin"
        sql = sql & vbCrLf & "     ,ComodoAutoNumberSede"
        sql = sql & vbCrLf & "     ,idSedeLocale"
        sql = sql & vbCrLf & "     ,IdPrevidenza"
        sql = sql & vbCrLf & "     ,IdImpegnoDettaglio"
        sql = sql & vbCrLf & "     ,Seleziona"
        sql = sql & vbCrLf & "     ,EuroDepositiInforEuro"
        sql = sql & vbCrLf & "     ,EuroPrelieviInforEuro"
        sql = sql & vbCrLf & "     ,EuroDepositiUic"
        sql = sql & vbCrLf & "     ,EuroPrelieviUic"
        sql = sql & vbCrLf & "     ,EuroCont"
        sql = sql & vbCrLf & "     ,eurobilancio"
        sql = sql & vbCrLf & "     ,EuroReport"
        sql = sql & vbCrLf & "     ,DiffCambioInforEuro"
        sql = sql & vbCrLf & "     ,DiffCambioUic"
        sql = sql & vbCrLf & "     ,DValuta"
        sql = sql & vbCrLf & "     ,AValuta"
        sql = sql & vbCrLf & "     ,DareBLoco"
        sql = sql & vbCrLf & "     ,AvereBLoco"
        sql = sql & vbCrLf & "     ,idPagamento"
        sql = sql & vbCrLf & "     ,TassoBil"
        sql = sql & vbCrLf & "     ,NrRes"
        sql = sql & vbCrLf & "     ,Quantita"
        sql = sql & vbCrLf & "     ,Prezzo"
        sql = sql & vbCrLf & "     ,NrPr"
        sql = sql & vbCrLf & "     ,EtsLocked"
        sql = sql & vbCrLf & "     ,IDMacroP"
        sql = sql & vbCrLf & "     ,IDModuloP"
        sql = sql & vbCrLf & "     ,IDAreaBilP"
        sql = sql & vbCrLf & "     ,IDQuadroP"
        sql = sql & vbCrLf & "     ,IdBilETSP "
        sql = sql & vbCrLf & "     ,IdEconP "
        sql = sql & vbCrLf & "     ,IDGruppiP)"
        sql = sql & vbCrLf & "SELECT "
        sql = sql & vbCrLf & "     idTransazione"
        sql = sql & vbCrLf & "     ,NumeroTransazione"
        sql = sql & vbCrLf & "     ,IdSede"
        sql = sql & vbCrLf & "     ,DataTransazione"
        sql = sql & vbCrLf & "     ,DataReport"
        sql = sql & vbCrLf & "     ,idgruppo"
        sql = sql & vbCrLf & "     ,IDConto"
        sql = sql & vbCrLf & "     ,IDContatto"
        sql = sql & vbCrLf & "     ,Badge"
        sql = sql & vbCrLf & "     ,IdProgetto"
        sql = sql & vbCrLf & "     ,idprogettorendiconto"
        sql = sql & vbCrLf & "     ,IdSedeCompetenza"
        sql = sql & vbCrLf & "     ,IdSedeAmm"
        sql = sql & vbCrLf & "     ,Description"
        sql = sql & vbCrLf & "     ,Ref_Nr"
        sql = sql & vbCrLf & "     ,IdValuta"
        sql = sql & vbCrLf & "     ,ImportoDepositi"
        sql = sql & vbCrLf & "     ,ImportoPrelievi"
        sql = sql & vbCrLf & "     ,EuroDepositi"
        sql = sql & vbCrLf & "     ,EuroPrelievi"
        sql = sql & vbCrLf & "     ,IsoValuta"
        sql = sql & vbCrLf & "     ,TassoCambio"
        sql = sql & vbCrLf & "     ,TassoReport"
        sql = sql & vbCrLf & "     ,DareRendiconto"
        sql = sql & vbCrLf & "     ,AvereRendiconto"
        sql = sql & vbCrLf & "     ,Loco"
        sql = sql & vbCrLf & "     ,ReportLocked"
        sql = sql & vbCrLf & "     ,SezIva"
        sql = sql & vbCrLf & "     ,TipoIva"
        sql = sql & vbCrLf & "     ,NumeroFattura"
        sql = sql & vbCrLf & "     ,NumeroFatturaAcquisto"
        sql = sql & vbCrLf & "     ,DataFattura"
        sql = sql & vbCrLf & "     ,TraIva"
        sql = sql & vbCrLf & "     ,Aliquota"
        sql = sql & vbCrLf & "     ,QuotaDeduzione"
        sql = sql & vbCrLf & "     ,Spunta"
        sql = sql & vbCrLf & "     ,Correzione"
        sql = sql & vbCrLf & "     ,Definito"
        sql = sql & vbCrLf & "     ,NumeroTransazioneTemp"
        sql = sql & vbCrLf & "     ,IdProgettoAdmin"
        sql = sql & vbCrLf & "     ,ComodoAutoNumberSede"
        sql = sql & vbCrLf & "     ,idSedeLocale"
        sql = sql & vbCrLf & "     ,IdPrevidenza"
        sql = sql & vbCrLf & "     ,IdImpegnoDettaglio"
        sql = sql & vbCrLf & "     ,Seleziona"
        sql = sql & vbCrLf & "     ,EuroDepositiInforEuro"
        sql = sql & vbCrLf & "     ,EuroPrelieviInforEuro"
        sql = sql & vbCrLf & "     ,EuroDepositiUic"
        sql = sql & vbCrLf & "     ,EuroPrelieviUic"
        sql = sql & vbCrLf & "     ,EuroCont"
        sql = sql & vbCrLf & "     ,eurobilancio"
        sql = sql & vbCrLf & "     ,EuroReport"
        sql = sql & vbCrLf & "     ,DiffCambioInforEuro"
        sql = sql & vbCrLf & "     ,DiffCambioUic"
        sql = sql & vbCrLf & "     ,DValuta"
        sql = sql & vbCrLf & "     ,AValuta"
        sql = sql & vbCrLf & "     ,DareBLoco"
        sql = sql & vbCrLf & "     ,AvereBLoco"
        sql = sql & vbCrLf & "     ,idPagamento"
        sql = sql & vbCrLf & "     ,TassoBil"
        sql = sql & vbCrLf & "     ,NrRes"
        sql = sql & vbCrLf & "     ,Quantita"
        sql = sql & vbCrLf & "     ,Prezzo"
        sql = sql & vbCrLf & "     ,NrPr"
        sql = sql & vbCrLf & "     ,EtsLocked"
        sql = sql & vbCrLf & "     ,IDMacroP"
        sql = sql & vbCrLf & "     ,IDModuloP"
        sql = sql & vbCrLf & "     ,IDAreaBilP"
        sql = sql & vbCrLf & "     ,IDQuadroP"
        sql = sql & vbCrLf & "     ,IdBilETSP "
        sql = sql & vbCrLf & "     ,IdEconP "
        sql = sql & vbCrLf & "     ,IDGruppiP"
        sql = sql & vbCrLf & "FROM Partitadoppia"
        sql = sql & vbCrLf & "where exists (Select NumeroTransazione FROM   TABApertureProgettiDaCancellare  where numeroTransazione = partitadoppia.numeroTransazione) and idsede = 1"
        cn.Execute(sql)

        ' This pass has no ErroreCopia check: if the copy above fails, L0 reports it and resumes
        ' with this statement, so the delete still runs. It removes every IdSede 1 line whose
        ' number is in the project list, on any account or date.
        sql = "DELETE FROM    Partitadoppia where exists (Select NumeroTransazione FROM   TABApertureProgettiDaCancellare where numeroTransazione = partitadoppia.numeroTransazione) and idsede = 1"
        cn.Execute(sql)

        ' AperturaDopoPr is recomputed per account, contact and project after the project-pass
        ' deletion, beside the AperturaEuroPr snapshot. A project whose lines on the date were all
        ' removed gets NULL.
        sql = "UPDATE TABAperture2022Progetti"
        sql = sql & vbCrLf & "SET"
        sql = sql & vbCrLf & " AperturaDopoPr = (SELECT  SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "       FROM    partitadoppia PS"
        sql = sql & vbCrLf & "       WHERE  "
        sql = sql & vbCrLf & "      idconto = TABAperture2022Progetti.idconto "
        sql = sql & vbCrLf & "      AND IdContatto = TABAperture2022Progetti.IdContatto"
        sql = sql & vbCrLf & "      AND IDProgettoRendiconto = TABAperture2022Progetti.IDProgettoRendiconto"
        sql = sql & vbCrLf & "      AND (DataTransazione =  " & StringaData(DataEsercizio) & ")) "
        sql = sql & vbCrLf & " WHERE IdContatto > 0"
        cn.Execute(sql)

        ' Rows with a contact of 0 or below get the account-and-project net; rows with a NULL
        ' contact keep the 0 from the insert.
        sql = "UPDATE TABAperture2022Progetti"
        sql = sql & vbCrLf & "SET"
        sql = sql & vbCrLf & " AperturaDopoPr = (SELECT  SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "       FROM    partitadoppia PS"
        sql = sql & vbCrLf & "       WHERE  "
        sql = sql & vbCrLf & "      idconto = TABAperture2022Progetti.idconto "
        sql = sql & vbCrLf & "      AND IDProgettoRendiconto = TABAperture2022Progetti.IDProgettoRendiconto"
        sql = sql & vbCrLf & "      AND (DataTransazione =  " & StringaData(DataEsercizio) & ")) "
        sql = sql & vbCrLf & " WHERE NOT IdContatto > 0"
        cn.Execute(sql)


        ' TABApertureEstese gets its after-deletion figure per full key: account, contact,
        ' project, both sedi and currency. Its AperturaEuro is per account and contact only, so
        ' the two columns are netted over different sets of lines. Each key is compared with
        ' equals, so a row with a NULL in any key column matches no line and receives NULL. This
        ' runs after both deletions, so AperturaDopo reflects both passes.
        sql = "UPDATE TABApertureEstese "
        sql = sql & vbCrLf & "SET"
        sql = sql & vbCrLf & " AperturaDopo = (SELECT  SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "       FROM    partitadoppia PS"
        sql = sql & vbCrLf & "       WHERE  "
        sql = sql & vbCrLf & "      idconto = TABApertureEstese.idconto "
        sql = sql & vbCrLf & "      AND IdContatto = TABApertureEstese.IdContatto"
        sql = sql & vbCrLf & "      AND IDProgettoRendiconto = TABApertureEstese.IDProgettoRendiconto"
        sql = sql & vbCrLf & "      AND IdSedeCompetenza = TABApertureEstese.IdSedeCompetenza"
        sql = sql & vbCrLf & "      AND IdSedeAmm = TABApertureEstese.IdSedeAmm"
        sql = sql & vbCrLf & "      AND IdValuta = TABApertureEstese.IdValuta"
        sql = sql & vbCrLf & "      AND (DataTransazione =  " & StringaData(DataEsercizio) & ")) "
        sql = sql & vbCrLf & " WHERE IdContatto > 0"
        cn.Execute(sql)


        ' Same refresh for contacts of 0 or below, with the contact left out of the match. Rows
        ' with a NULL contact are not updated and keep 0.
        sql = "UPDATE TABApertureEstese "
        sql = sql & vbCrLf & "SET"
        sql = sql & vbCrLf & " AperturaDopo = (SELECT  SUM(EuroDepositi - EuroPrelievi)"
        sql = sql & vbCrLf & "       FROM    partitadoppia PS"
        sql = sql & vbCrLf & "       WHERE  "
        sql = sql & vbCrLf & "      idconto = TABApertureEstese.idconto "
        sql = sql & vbCrLf & "      AND IDProgettoRendiconto = TABApertureEstese.IDProgettoRendiconto"
        sql = sql & vbCrLf & "      AND IdSedeCompetenza = TABApertureEstese.IdSedeCompetenza"
        sql = sql & vbCrLf & "      AND IdSedeAmm = TABApertureEstese.IdSedeAmm"
        sql = sql & vbCrLf & "      AND IdValuta = TABApertureEstese.IdValuta"
        sql = sql & vbCrLf & "      AND (DataTransazione =  " & StringaData(DataEsercizio) & ")) "
        sql = sql & vbCrLf & " WHERE NOT IdContatto > 0"

        cn.Execute(sql)


        ' Exit Sub keeps normal completion from falling into the L0 handler below.
        Exit Sub
' L0 shows the error, saves the current contents of sql through SalvaInTxtComando and resumes at
' the statement after the failing one. Later stages read the tables that earlier stages fill. One
' failure can therefore leave a later view or table missing or empty, making further statements
' fail in turn, each reported separately.
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next


    End Sub
End Module
