' Builds a per-project fund statement for the projects linked to balance areas 1 to 3, then
' exports it to an Excel sheet with subtotals and saves the workbook. A scratch table named after
' NomePc gets one row per project and area link. Each amount column is then filled by a correlated
' UPDATE over the partitadoppia entries dated from DataInizio to DataChiusura. When the start year
' differs from the year of F_DataEsercizio, a second scratch table sums the same figures for the
' earlier span, and their net becomes the opening fund; otherwise the opening fund comes from
' opening entries. Nulls are zeroed, the period provision is derived, and the rows are written to
' the "Fondi Progetti" sheet, subtotalled and saved.
Imports excel = Microsoft.Office.Interop.Excel

Partial Friend Class ChiusuraProgettiiBilancio
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Works only through shared form state: the connection cn, the sql buffer, NomePc, the
    ''' DataInizio and DataChiusura text boxes, MyXl and xlSheet, and N_RigheRset. The order of
    ''' steps matters. Every UPDATE needs the rows seeded by the INSERT. The null zeroing must come
    ''' before the AccantonamentoEs arithmetic. The export query must run after all amounts are
    ''' filled, or the sheet shows partial figures.
    ''' </summary>
    Private Sub EsportaInExcelBis()

        'tabelle di comodo per la strutturazione del bilancio FondiProgetti
        'insert solo dei progetti comparabili nei fondi di bilancio chiusura, apertura ed esercizio
        On Error Resume Next
        ' The drop runs under Resume Next, so a first run, when the table does not exist yet,
        ' raises nothing. Rows left by a previous run are discarded together with the table.
        sql = "DROP TABLE [TmpChiusura" & NomePc & "]"
        cn.Execute(sql)
        ' The table name ends in NomePc, so runs with different NomePc values use separate tables.
        ' The amount columns allow NULL because each one is filled by a subquery that returns NULL
        ' when no entry matches.
        sql = "CREATE TABLE [TmpChiusura" & NomePc & "] ("
        sql = sql & vbCrLf & " [ID] int NOT NULL identity(1,1)"
        sql = sql & vbCrLf & " , IdProgetto  Int Not Null"
        sql = sql & vbCrLf & " , IdAreaBil  Int Null"
        sql = sql & vbCrLf & " , CoFin bit NOT Null Default 0"
        sql = sql & vbCrLf & " , FondoIniziale Decimal(18,2) Null"
        sql = sql & vbCrLf & " , FondoIncrementi Decimal(18,2) Null"
        sql = sql & vbCrLf & " , FondoDecrementi Decimal(18,2) Null"
        sql = sql & vbCrLf & " , ricavi Decimal(18,2) Null"
        sql = sql & vbCrLf & " , Oneri Decimal(18,2) Null"
        sql = sql & vbCrLf & " , RicaviAltri Decimal(18,2) Null"
        sql = sql & vbCrLf & " , OneriOng Decimal(18,2) Null"
        sql = sql & vbCrLf & " , Invii Decimal(18,2) Null"
        sql = sql & vbCrLf & " , AccantonamentoEs Decimal(18,2) Null"
        sql = sql & vbCrLf & " , IdDateStart DateTime  Null"
        sql = sql & vbCrLf & " , IdDateProroga DateTime Null"
        sql = sql & vbCrLf & " )"
        ' From here on, a failing statement jumps to errori, which shows the message and resumes
        ' at the next statement. A failed CREATE therefore still lets the INSERT and the UPDATEs
        ' run against whatever table exists.
        On Error GoTo errori
        cn.Execute(sql)


        ' Seeds one row per link whose IdAreaBil is 1, 2 or 3 (BETWEEN is inclusive). A project
        ' linked to two of these areas gets two rows. Every later UPDATE on this table matches on
        ' IDProgetto only, so both rows get the same amounts and appear twice in the export.
        sql = "Insert Into TmpChiusura" & NomePc
        sql = sql & vbCrLf & "(IdProgetto "
        sql = sql & vbCrLf & " , IdAreaBil "
        sql = sql & vbCrLf & " , CoFin"
        sql = sql & vbCrLf & " , IdDateStart"
        sql = sql & vbCrLf & " , IdDateProroga"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT     "
        sql = sql & vbCrLf & " progetti.ID"
        sql = sql & vbCrLf & " , AreaBilProgetti.IdAreaBil"
        sql = sql & vbCrLf & " , AreaBilProgetti.CoFin"
        sql = sql & vbCrLf & " , progetti.IdDateStart"
        sql = sql & vbCrLf & " , progetti.IdDateProroga"

        sql = sql & vbCrLf & "  FROM         "
        sql = sql & vbCrLf & "  progetti INNER JOIN AreaBilProgetti ON progetti.ID = AreaBilProgetti.Idprogetto"
        sql = sql & vbCrLf & "  Where (AreaBilProgetti.IdAreaBil between 1 and 3) "
        sql = sql & vbCrLf & "  ORDER BY "
        sql = sql & vbCrLf & "  AreaBilProgetti.IdAreaBil "
        sql = sql & vbCrLf & " , AreaBilProgetti.CoFin"
        sql = sql & vbCrLf & " , progetti.ID"

        cn.Execute(sql)


        'preparazione Select con due data una per i movimenti fino a datachiusJura.text compresa
        ' le date sono il 1 gennaio dell'esercizio preParazioneBilanCio e il 31 dicembre
        Dim d1, DataInizio3, d3 As Date
        ' d1 and DataInizio3 both start at F_DataEsercizio. d1 is overwritten just below, while
        ' DataInizio3 stays the lower bound of the earlier-period sums.
        d1 = F_DataEsercizio
        DataInizio3 = F_DataEsercizio
        d3 = DateSerial(Year(DataChiusura.Text) - 1, 1, 1)
        ' d1 becomes 31 December of the year before DataChiusura. For a closing date in year Y,
        ' the earlier-period sums run from F_DataEsercizio through 31 December of Y-1, inclusive.
        d1 = DateSerial(Year(DataChiusura.Text) - 1, 12, 31)


        'si prepara il codice per le variazioni fondi iniziali per il calcolo dei ricavi nell'anno come ricavi netti meno gli oneri tot
        'cioè per il progetto i depositi vanno sottratti ai costi e i prelieveil di fondo negli anni precedenti
        If Year(DataInizio.Text) <> Year(F_DataEsercizio) Then


            ' Entered only when the chosen start year differs from the year of F_DataEsercizio.
            ' The movements before the current period are then summed into a second scratch table,
            ' and their net is carried into TmpChiusura.FondoIniziale. The drop again tolerates a
            ' missing table.
            On Error Resume Next
            sql = "DROP TABLE [TmpChiusuraPYear" & NomePc & "]"
            cn.Execute(sql)

            On Error GoTo errori
            ' Same layout as TmpChiusura plus a Fondo column. That column is only zeroed below and
            ' takes no part in the roll-forward.
            sql = "CREATE TABLE [TmpChiusuraPYear" & NomePc & "] ("
            sql = sql & vbCrLf & " [ID] int NOT NULL identity(1,1)"
            sql = sql & vbCrLf & " , IdProgetto  Int Not Null"
            sql = sql & vbCrLf & " , IdAreaBil  Int Null"
            sql = sql & vbCrLf & " , CoFin bit NOT Null Default 0"
            sql = sql & vbCrLf & " , Fondo Decimal(18,2) Null"
            sql = sql & vbCrLf & " , FondoIniziale Decimal(18,2) Null"
            sql = sql & vbCrLf & " , FondoIncrementi Decimal(18,2) Null"
            sql = sql & vbCrLf & " , FondoDecrementi Decimal(18,2) Null"
            sql = sql & vbCrLf & " , ricavi Decimal(18,2) Null"
            sql = sql & vbCrLf & " , Oneri Decimal(18,2) Null"
            sql = sql & vbCrLf & " , RicaviAltri Decimal(18,2) Null"
            sql = sql & vbCrLf & " , OneriOng Decimal(18,2) Null"
            sql = sql & vbCrLf & " , Invii Decimal(18,2) Null"
            sql = sql & vbCrLf & " , AccantonamentoEs Decimal(18,2) Null"
            sql = sql & vbCrLf & " , IdDateStart DateTime  Null"
            sql = sql & vbCrLf & " , IdDateProroga DateTime Null"
            sql = sql & vbCrLf & " )"
            On Error GoTo errori
            cn.Execute(sql)


            ' Uses the same join, filter and order as the TmpChiusura seed, so both tables hold
            ' the same project, area and CoFin triples. The roll-forward at the end of this branch
            ' matches on exactly those three columns.
            sql = "Insert Into TmpChiusuraPYear" & NomePc
            sql = sql & vbCrLf & "(IdProgetto "
            sql = sql & vbCrLf & " , IdAreaBil "
            sql = sql & vbCrLf & " , CoFin"
            sql = sql & vbCrLf & " , IdDateStart"
            sql = sql & vbCrLf & " , IdDateProroga"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " SELECT     "
            sql = sql & vbCrLf & " progetti.ID"
            sql = sql & vbCrLf & " , AreaBilProgetti.IdAreaBil"
            sql = sql & vbCrLf & " , AreaBilProgetti.CoFin"
            sql = sql & vbCrLf & " , progetti.IdDateStart"
            sql = sql & vbCrLf & " , progetti.IdDateProroga"

            sql = sql & vbCrLf & "  FROM         "
            sql = sql & vbCrLf & "  progetti INNER JOIN AreaBilProgetti ON progetti.ID = AreaBilProgetti.Idprogetto"
            sql = sql & vbCrLf & "  Where (AreaBilProgetti.IdAreaBil between 1 and 3) "
            sql = sql & vbCrLf & "  ORDER BY "
            sql = sql & vbCrLf & "  AreaBilProgetti.IdAreaBil "
            sql = sql & vbCrLf & " , AreaBilProgetti.CoFin"
            sql = sql & vbCrLf & " , progetti.ID"

            cn.Execute(sql)

            '- FondoIniziale
            sql = "UPDATE TmpChiusuraPYear" & NomePc & " SET "
            ' Earlier-period opening fund: EuroPrelievi minus EuroDepositi on the F_DebitiSad or
            ' F_CreditiSad accounts, for entries dated exactly DataInizio3. Only transactions that
            ' also have a line on the Id_contoApertura account count; a transaction is identified
            ' by NumeroTransazione within the same idsede. For example, lines of 500 prelievi and
            ' 120 depositi give 380.
            sql = sql & vbCrLf & " FondoIniziale="
            sql = sql & vbCrLf & " (SELECT    SUM(EuroPrelievi - EuroDepositi) AS Fondo"
            sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
            sql = sql & vbCrLf & "               WHERE      "
            sql = sql & vbCrLf & " (idprogettorendiconto = TmpChiusuraPYear" & NomePc & ".IDProgetto) "
            sql = sql & vbCrLf & " AND ("
            sql = sql & vbCrLf & " p.datatransazione =" & StringaData(DataInizio3)
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and  ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & ")))  "

            sql = sql & vbCrLf & "  AND (p.IDConto = " & F_DebitiSad() & " or p.idconto = " & F_CreditiSad() & ")"


            sql = sql & vbCrLf & ") "

            cn.Execute(sql)

            '- FondoIncrementi
            sql = "UPDATE TmpChiusuraPYear" & NomePc & " SET "
            ' Increments from DataInizio3 through d1 on the same two accounts. Transactions with a
            ' line on the opening account or on Id_ContoProventi are excluded, so the opening
            ' entries already counted in FondoIniziale are not counted again.
            sql = sql & vbCrLf & " FondoIncrementi="
            sql = sql & vbCrLf & " (SELECT    SUM(EuroPrelievi ) AS Fondo"
            sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
            sql = sql & vbCrLf & "               WHERE      "
            sql = sql & vbCrLf & "              (idprogettorendiconto = TmpChiusuraPYear" & NomePc & ".IDProgetto) "
            sql = sql & vbCrLf & "              AND (p.datatransazione between" & StringaData(DataInizio3)
            sql = sql & vbCrLf & " and" & StringaData(d1)
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " AND (p.IDConto = " & F_DebitiSad() & " or p.idconto = " & F_CreditiSad() & ")"
            sql = sql & vbCrLf & " and  ( NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " OR"
            sql = sql & vbCrLf & " b.idconto = " & Id_ContoProventi()
            sql = sql & vbCrLf & ")))  "

            sql = sql & vbCrLf & ") "

            cn.Execute(sql)

            '- FondoDecrementi
            sql = "UPDATE TmpChiusuraPYear" & NomePc & " SET "
            ' Same filter as the increments, but sums EuroDepositi, which gives the decrements
            ' subtracted in the roll-forward.
            sql = sql & vbCrLf & " FondoDecrementi="
            sql = sql & vbCrLf & " (SELECT    SUM(Eurodepositi ) AS Fondo"
            sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
            sql = sql & vbCrLf & "               WHERE      "
            sql = sql & vbCrLf & "              (idprogettorendiconto = TmpChiusuraPYear" & NomePc & ".IDProgetto) "
            sql = sql & vbCrLf & "              AND (p.datatransazione between" & StringaData(DataInizio3)
            sql = sql & vbCrLf & " and" & StringaData(d1)
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & "               AND (p.IDConto = " & F_DebitiSad() & " or p.idconto = " & F_CreditiSad() & ")"
            sql = sql & vbCrLf & " and  ( NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " OR"
            sql = sql & vbCrLf & " b.idconto = " & Id_ContoProventi()
            sql = sql & vbCrLf & ")))  "

            sql = sql & vbCrLf & ") "

            cn.Execute(sql)

            '- ricavi
            sql = "UPDATE TmpChiusuraPYear" & NomePc & " SET "
            ' Revenues: prelievi minus depositi on two kinds of account. The first is mastro 1
            ' accounts whose idgruppi starts with A.1; the second is any account listed in
            ' donazioniincassi. Rows must carry this project in idprogettorendiconto and not
            ' 10000001. Transactions with an Id_ContoProventi line are left out in this earlier
            ' period.
            sql = sql & vbCrLf & " ricavi="
            sql = sql & vbCrLf & " (SELECT    SUM(EuroPrelievi - EuroDepositi) AS Fondo"
            sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
            sql = sql & vbCrLf & "               INNER JOIN CONTI ON CONTI.IDCONTO= p.idconto"
            sql = sql & vbCrLf & "               WHERE      "
            sql = sql & vbCrLf & "               (P.idprogettorendiconto = TmpChiusuraPYear" & NomePc & ".IDProgetto) AND"
            sql = sql & vbCrLf & "                NOT (p.idprogettorendiconto = 10000001) "
            sql = sql & vbCrLf & "                AND    (p.datatransazione between" & StringaData(DataInizio3)
            sql = sql & vbCrLf & "                       and" & StringaData(d1)
            sql = sql & vbCrLf & "                    )"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & "       (conti.idmastro = 1 and idgruppi like 'A.1%') "
            sql = sql & vbCrLf & "       or  exists (select idconto from donazioniincassi DI where DI.idconto=p.idconto)"
            sql = sql & vbCrLf & "   )"
            sql = sql & vbCrLf & " and  ( NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_ContoProventi()
            sql = sql & vbCrLf & ")))  "

            sql = sql & vbCrLf & ") "

            cn.Execute(sql)

            '- RicaviAltri
            sql = "UPDATE TmpChiusuraPYear" & NomePc & " SET "
            ' Other revenues: the mastro 1 accounts outside both the A.1 groups and
            ' donazioniincassi. This makes them disjoint from ricavi, so no entry is counted in
            ' both columns.
            sql = sql & vbCrLf & " RicaviAltri="
            sql = sql & vbCrLf & " (SELECT    SUM(EuroPrelievi - EuroDepositi) AS Fondo"
            sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
            sql = sql & vbCrLf & "               INNER JOIN CONTI ON CONTI.IDCONTO= p.idconto"
            sql = sql & vbCrLf & "               WHERE      "
            sql = sql & vbCrLf & "               (P.idprogettorendiconto = TmpChiusuraPYear" & NomePc & ".IDProgetto) "
            sql = sql & vbCrLf & "               AND     (conti.idmastro = 1 ) "
            sql = sql & vbCrLf & "               and  NOT (conti.idmastro = 1 and idgruppi like 'A.1%')"
            sql = sql & vbCrLf & "               and  NOT  exists (select idconto from donazioniincassi DI where DI.idconto=p.idconto)"
            sql = sql & vbCrLf & "               AND (      p.datatransazione between" & StringaData(DataInizio3)
            sql = sql & vbCrLf & "                       and" & StringaData(d1)
            sql = sql & vbCrLf & "                    )"
            sql = sql & vbCrLf & " and  ( NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_ContoProventi()
            sql = sql & vbCrLf & ")))  "
            sql = sql & vbCrLf & ")  "
            cn.Execute(sql)

            '- Oneri
            sql = "UPDATE TmpChiusuraPYear" & NomePc & " SET "
            ' Costs are matched through the account's own idprogetto, not through
            ' idprogettorendiconto. The subtraction is reversed (depositi minus prelievi), and the
            ' roll-forward subtracts the result.
            sql = sql & vbCrLf & " Oneri="
            sql = sql & vbCrLf & " (SELECT    SUM(EuroDepositi - EuroPrelievi) AS Fondo"
            sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
            sql = sql & vbCrLf & "               INNER JOIN CONTI ON CONTI.IDCONTO= p.idconto"
            sql = sql & vbCrLf & "               WHERE      "
            sql = sql & vbCrLf & "               (conti.idprogetto = TmpChiusuraPYear" & NomePc & ".IDProgetto) "
            sql = sql & vbCrLf & "               AND     (p.datatransazione between" & StringaData(DataInizio3)
            sql = sql & vbCrLf & "                       and" & StringaData(d1)
            sql = sql & vbCrLf & "                    )"
            sql = sql & vbCrLf & ") "

            cn.Execute(sql)

            '- OneriOng
            sql = "UPDATE TmpChiusuraPYear" & NomePc & " SET "
            ' OneriOng takes mastro 4 entries charged to the project through idprogettorendiconto
            ' on accounts that do not belong to it, skipping the F_IdContoTransitorioE and
            ' F_ContoQuoteOngDonazioni accounts. Accounts with a NULL idprogetto drop out as well,
            ' because the negated comparison is unknown.
            sql = sql & vbCrLf & " OneriOng="
            sql = sql & vbCrLf & " (SELECT    SUM(EuroDepositi - EuroPrelievi) AS Fondo"
            sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
            sql = sql & vbCrLf & "               INNER JOIN CONTI ON CONTI.IDCONTO= p.idconto"
            sql = sql & vbCrLf & "               WHERE      "
            sql = sql & vbCrLf & "                (P.idprogettorendiconto = TmpChiusuraPYear" & NomePc & ".IDProgetto) "
            sql = sql & vbCrLf & "               AND not (conti.idprogetto = TmpChiusuraPYear" & NomePc & ".IDProgetto) "
            sql = sql & vbCrLf & "               AND (conti.idmastro = 4) "
            sql = sql & vbCrLf & "               AND not (P.idconto = " & F_IdContoTransitorioE() & ") "
            sql = sql & vbCrLf & "               AND not (P.idconto = " & F_ContoQuoteOngDonazioni() & ") "
            sql = sql & vbCrLf & "               AND     (p.datatransazione between" & StringaData(DataInizio3)
            sql = sql & vbCrLf & "                       and" & StringaData(d1)
            sql = sql & vbCrLf & "                    )"
            sql = sql & vbCrLf & ")  "

            cn.Execute(sql)


            '- Oneri Fondo totale variazioni precedenti
            sql = "UPDATE TmpChiusuraPYear" & NomePc & " SET Fondo=0 where fondo is null "
            cn.Execute(sql)
            sql = "UPDATE TmpChiusuraPYear" & NomePc & " SET FondoIniziale=0 where FondoIniziale is null "
            cn.Execute(sql)
            sql = "UPDATE TmpChiusuraPYear" & NomePc & " SET FondoIncrementi=0 where FondoIncrementi is null "
            cn.Execute(sql)
            sql = "UPDATE TmpChiusuraPYear" & NomePc & " SET FondoDecrementi=0 where FondoDecrementi is null "
            cn.Execute(sql)
            sql = "UPDATE TmpChiusuraPYear" & NomePc & " SET ricavi=0 where ricavi is null "
            cn.Execute(sql)
            sql = "UPDATE TmpChiusuraPYear" & NomePc & " SET Oneri=0 where Oneri is null "
            cn.Execute(sql)
            sql = "UPDATE TmpChiusuraPYear" & NomePc & " SET RicaviAltri=0 where RicaviAltri is null "
            cn.Execute(sql)
            sql = "UPDATE TmpChiusuraPYear" & NomePc & " SET OneriOng=0 where OneriOng is null "
            cn.Execute(sql)
            sql = "UPDATE TmpChiusuraPYear" & NomePc & " SET Invii=0 where Invii is null "
            cn.Execute(sql)
            sql = "UPDATE TmpChiusuraPYear" & NomePc & " SET AccantonamentoEs=0 where AccantonamentoEs is null "
            cn.Execute(sql)

            ' Rolls the earlier period into the opening fund for the matching project, area and
            ' CoFin: FondoIniziale + FondoIncrementi + ricavi + RicaviAltri - FondoDecrementi -
            ' Oneri - OneriOng. Example: 100 + 50 + 300 + 20 - 30 - 200 - 40 = 200. Invii and
            ' AccantonamentoEs take no part.
            sql = "UPDATE TmpChiusura" & NomePc & " SET "
            sql = sql & vbCrLf & " FondoIniziale="
            sql = sql & vbCrLf & " (SELECT    SUM("
            sql = sql & vbCrLf & " FondoIniziale+"
            sql = sql & vbCrLf & " FondoIncrementi+"
            sql = sql & vbCrLf & " ricavi+"
            sql = sql & vbCrLf & " RicaviAltri-"
            sql = sql & vbCrLf & " FondoDecrementi-"
            sql = sql & vbCrLf & " Oneri-"
            sql = sql & vbCrLf & " OneriOng"
            sql = sql & vbCrLf & " ) AS Fondo"
            sql = sql & vbCrLf & "               FROM          TmpChiusuraPYear" & NomePc & ""
            sql = sql & vbCrLf & "               WHERE      "
            sql = sql & vbCrLf & "              (TmpChiusuraPYear" & NomePc & ".idprogetto = TmpChiusura" & NomePc & ".IDProgetto) "
            sql = sql & vbCrLf & "              AND (TmpChiusuraPYear" & NomePc & ".IdAreaBil = TmpChiusura" & NomePc & ".IdAreaBil) "
            sql = sql & vbCrLf & "              AND (TmpChiusuraPYear" & NomePc & ".CoFin = TmpChiusura" & NomePc & ".CoFin) "
            sql = sql & vbCrLf & ") "


            cn.Execute(sql)
        Else

            'include dopo lo spaccamento di FondoIniziale come  saldo fondi dare meno fondi avere dal 1 gennaio fino all'altro ieri la data di inizio esercizio (F_DataEsercizio)
            '- FondoIniziale
            sql = "UPDATE TmpChiusura" & NomePc & " SET "
            ' Same-year case: the opening fund is the net of the opening-account transactions on
            ' the two fund accounts dated exactly DataInizio, with no roll-forward. Projects
            ' without such entries stay NULL until zeroed below.
            sql = sql & vbCrLf & " FondoIniziale="
            sql = sql & vbCrLf & " (SELECT    SUM(EuroPrelievi - EuroDepositi) AS Fondo"
            sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
            sql = sql & vbCrLf & "               WHERE      "
            sql = sql & vbCrLf & " (idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
            sql = sql & vbCrLf & "  AND (p.IDConto = " & F_DebitiSad() & " or p.idconto = " & F_CreditiSad() & ")"
            sql = sql & vbCrLf & " AND ("
            sql = sql & vbCrLf & " p.datatransazione =" & StringaData(DataInizio.Text)
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and  ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & ")))  "
            sql = sql & vbCrLf & ") "
            cn.Execute(sql)

        End If


        '- FondoIncrementi
        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        ' Current-period increments from DataInizio through DataChiusura, inclusive. Unlike the
        ' earlier-period version, only transactions that touch Id_contoApertura are excluded, so
        ' entries with an Id_ContoProventi line are counted here.
        sql = sql & vbCrLf & " FondoIncrementi="
        sql = sql & vbCrLf & " (SELECT    SUM(EuroPrelievi ) AS Fondo"
        sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
        sql = sql & vbCrLf & "               WHERE      "
        sql = sql & vbCrLf & "              (idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & " AND (p.IDConto = " & F_DebitiSad() & " or p.idconto = " & F_CreditiSad() & ")"

        sql = sql & vbCrLf & "              AND (p.datatransazione between" & StringaData(DataInizio.Text)
        sql = sql & vbCrLf & " and" & StringaData(DataChiusura.Text)
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and  ( NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = P.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & ")))  "
        sql = sql & vbCrLf & ") "

        cn.Execute(sql)

        '- FondoDecrementi
        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        ' Same filter as the increments just above, summing EuroDepositi to give the
        ' current-period decrements.
        sql = sql & vbCrLf & " FondoDecrementi="
        sql = sql & vbCrLf & " (SELECT    SUM(Eurodepositi ) AS Fondo"
        sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
        sql = sql & vbCrLf & "               WHERE      "
        sql = sql & vbCrLf & "              (idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & "               AND (p.IDConto = " & F_DebitiSad() & " or p.idconto = " & F_CreditiSad() & ")"

        sql = sql & vbCrLf & "               AND (p.datatransazione between" & StringaData(DataInizio.Text)
        sql = sql & vbCrLf & " and" & StringaData(DataChiusura.Text)
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and  ( NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = P.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & ")))  "
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)

        '- ricavi
        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        ' Uses the same account and project rules as the earlier-period ricavi. There is no
        ' Id_ContoProventi exclusion, so every matching entry in the date range counts.
        sql = sql & vbCrLf & " ricavi="
        sql = sql & vbCrLf & " (SELECT    SUM(EuroPrelievi - EuroDepositi) AS Fondo"
        sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
        sql = sql & vbCrLf & "               INNER JOIN CONTI ON CONTI.IDCONTO= p.idconto"
        sql = sql & vbCrLf & "               WHERE      "
        sql = sql & vbCrLf & "               (P.idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) AND"
        sql = sql & vbCrLf & "                NOT (p.idprogettorendiconto = 10000001) AND"
        sql = sql & vbCrLf & "                    ("
        sql = sql & vbCrLf & "                       p.datatransazione between" & StringaData(DataInizio.Text)
        sql = sql & vbCrLf & "                       and" & StringaData(DataChiusura.Text)
        sql = sql & vbCrLf & "                    )"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & "       (conti.idmastro = 1 and idgruppi like 'A.1%') "
        sql = sql & vbCrLf & "       or  exists (select idconto from donazioniincassi DI where DI.idconto=p.idconto)"
        sql = sql & vbCrLf & "   )"
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)

        '- RicaviAltri
        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        ' Other mastro 1 revenues over the current period. They stay disjoint from ricavi through
        ' the same A.1 and donazioniincassi tests.
        sql = sql & vbCrLf & " RicaviAltri="
        sql = sql & vbCrLf & " (SELECT    SUM(EuroPrelievi - EuroDepositi) AS Fondo"
        sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
        sql = sql & vbCrLf & "               INNER JOIN CONTI ON CONTI.IDCONTO= p.idconto"
        sql = sql & vbCrLf & "               WHERE      "
        sql = sql & vbCrLf & "               (P.idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & "               AND     (conti.idmastro = 1 ) "
        sql = sql & vbCrLf & "               and  NOT (conti.idmastro = 1 and idgruppi like 'A.1%')"
        sql = sql & vbCrLf & "               and  NOT  exists (select idconto from donazioniincassi DI where DI.idconto=p.idconto)"
        sql = sql & vbCrLf & "               AND (      p.datatransazione between" & StringaData(DataInizio.Text)
        sql = sql & vbCrLf & "                       and" & StringaData(DataChiusura.Text)
        sql = sql & vbCrLf & "                    )"
        sql = sql & vbCrLf & ")  "
        cn.Execute(sql)

        '- Oneri
        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        ' Current-period costs, matched through conti.idprogetto, with depositi minus prelievi as
        ' in the earlier period.
        sql = sql & vbCrLf & " Oneri="
        sql = sql & vbCrLf & " (SELECT    SUM(EuroDepositi - EuroPrelievi) AS Fondo"
        sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
        sql = sql & vbCrLf & "               INNER JOIN CONTI ON CONTI.IDCONTO= p.idconto"
        sql = sql & vbCrLf & "               WHERE      "
        sql = sql & vbCrLf & "               (conti.idprogetto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & "               AND     (p.datatransazione between" & StringaData(DataInizio.Text)
        sql = sql & vbCrLf & "                       and" & StringaData(DataChiusura.Text)
        sql = sql & vbCrLf & "                    )"

        sql = sql & vbCrLf & ") "

        cn.Execute(sql)

        '- OneriOng
        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        ' Current-period OneriOng with the same exclusions as the earlier-period version. Accounts
        ' owned by the project are left to Oneri, so no entry is counted in both columns.
        sql = sql & vbCrLf & " OneriOng="
        sql = sql & vbCrLf & " (SELECT    SUM(EuroDepositi - EuroPrelievi) AS Fondo"
        sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
        sql = sql & vbCrLf & "               INNER JOIN CONTI ON CONTI.IDCONTO= p.idconto"
        sql = sql & vbCrLf & "               WHERE      "
        sql = sql & vbCrLf & "                (P.idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & "               AND not (conti.idprogetto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & "               AND (conti.idmastro = 4) "
        sql = sql & vbCrLf & "               AND not (P.idconto = " & F_IdContoTransitorioE() & ") "
        sql = sql & vbCrLf & "               AND not (P.idconto = " & F_ContoQuoteOngDonazioni() & ") "
        sql = sql & vbCrLf & "               AND     (p.datatransazione between" & StringaData(DataInizio.Text)
        sql = sql & vbCrLf & "                       and" & StringaData(DataChiusura.Text)
        sql = sql & vbCrLf & "                    )"
        sql = sql & vbCrLf & ")  "

        cn.Execute(sql)

        '- Invii
        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        ' Invii: depositi minus prelievi on the F_ContoInvii account for the project, skipping
        ' transactions that also contain an F_IdContoTransitorioE line. It is computed for the
        ' current period only and not rolled forward.
        sql = sql & vbCrLf & " Invii="
        sql = sql & vbCrLf & " (SELECT    SUM(EuroDepositi - EuroPrelievi) AS Fondo"
        sql = sql & vbCrLf & "               FROM          partitadoppia AS P"
        sql = sql & vbCrLf & "               INNER JOIN CONTI ON CONTI.IDCONTO= p.idconto"
        sql = sql & vbCrLf & "               WHERE      "
        sql = sql & vbCrLf & "               (P.idprogettorendiconto = TmpChiusura" & NomePc & ".IDProgetto) "
        sql = sql & vbCrLf & "               AND (P.idconto = " & F_ContoInvii() & ") "
        sql = sql & vbCrLf & "               AND     (p.datatransazione between" & StringaData(DataInizio.Text)
        sql = sql & vbCrLf & "                       and" & StringaData(DataChiusura.Text)
        sql = sql & vbCrLf & "                    )"
        sql = sql & vbCrLf & " and  ( NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = P.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & F_IdContoTransitorioE()
        sql = sql & vbCrLf & ")))  "
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)

        '- Oneri Fondo totale variazioni precedenti
        sql = "UPDATE TmpChiusura" & NomePc & " SET FondoIniziale=0 where FondoIniziale is null "
        cn.Execute(sql)
        sql = "UPDATE TmpChiusura" & NomePc & " SET FondoIncrementi=0 where FondoIncrementi is null "
        cn.Execute(sql)
        sql = "UPDATE TmpChiusura" & NomePc & " SET FondoDecrementi=0 where FondoDecrementi is null "
        cn.Execute(sql)
        sql = "UPDATE TmpChiusura" & NomePc & " SET ricavi=0 where ricavi is null "
        cn.Execute(sql)
        sql = "UPDATE TmpChiusura" & NomePc & " SET Oneri=0 where Oneri is null "
        cn.Execute(sql)
        sql = "UPDATE TmpChiusura" & NomePc & " SET RicaviAltri=0 where RicaviAltri is null "
        cn.Execute(sql)
        sql = "UPDATE TmpChiusura" & NomePc & " SET OneriOng=0 where OneriOng is null "
        cn.Execute(sql)
        sql = "UPDATE TmpChiusura" & NomePc & " SET Invii=0 where Invii is null "
        cn.Execute(sql)
        sql = "UPDATE TmpChiusura" & NomePc & " SET AccantonamentoEs=0 where AccantonamentoEs is null "
        cn.Execute(sql)

        sql = "UPDATE TmpChiusura" & NomePc & " SET "
        ' The period provision for every row is ricavi + RicaviAltri - Oneri; for example, 1000 +
        ' 200 - 700 gives 500. OneriOng and Invii are not subtracted.
        sql = sql & vbCrLf & " AccantonamentoEs=ricavi+RicaviAltri-oneri"
        cn.Execute(sql)
        'fine inserimento fondi apertura, chiusura ed esercizio x i progetti di mie aree


        'copia xls
        MyXl.Application.Visible = True

        ' FocusSheet switches to the sheet the rows are written to. Excel is shown while the sheet
        ' is filled.
        FocusSheet("Fondi Progetti")

        'pulisco e metto a fuoco tutti i fogli da trattare
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()

        ' Columns 1 to 6 are area, area description, CoFin, title and the two dates; columns 7 to
        ' 14 are the eight amounts. Only rows with IdDateProroga on or after Id_DataEsercizio are
        ' kept; a NULL IdDateProroga fails the comparison and is dropped. Sorting by area, then
        ' CoFin, then title groups the rows the way the subtotals below expect.
        sql = " select"
        sql = sql & vbCrLf & " TOP (100) PERCENT "
        sql = sql & vbCrLf & "  TmpChiusura" & NomePc & ".IdAreaBil "
        sql = sql & vbCrLf & " ,AreeBilanci.Descrizione "
        sql = sql & vbCrLf & " , CoFin "
        sql = sql & vbCrLf & " , TitoloBreve"
        sql = sql & vbCrLf & " , TmpChiusura" & NomePc & ".IdDateStart "
        sql = sql & vbCrLf & " , TmpChiusura" & NomePc & ".IdDateProroga"
        sql = sql & vbCrLf & " , FondoIniziale "
        sql = sql & vbCrLf & " , FondoIncrementi "
        sql = sql & vbCrLf & " , FondoDecrementi "
        sql = sql & vbCrLf & " , ricavi "
        sql = sql & vbCrLf & " , Oneri "
        sql = sql & vbCrLf & " , RicaviAltri "
        sql = sql & vbCrLf & " , OneriOng "
        sql = sql & vbCrLf & " , Invii "
        sql = sql & vbCrLf & "  FROM         "
        sql = sql & vbCrLf & "  TmpChiusura" & NomePc & ""
        sql = sql & vbCrLf & "  INNER JOIN progetti ON progetti.ID = TmpChiusura" & NomePc & ".IDProgetto"
        sql = sql & vbCrLf & "  INNER JOIN AreeBilanci ON AreeBilanci.IdAreaBil = TmpChiusura" & NomePc & ".IdAreaBil"
        sql = sql & vbCrLf & " WHERE TmpChiusura" & NomePc & ".IdDateProroga >=" & StringaData(Id_DataEsercizio)
        sql = sql & vbCrLf & "  ORDER BY "
        sql = sql & vbCrLf & "  TmpChiusura" & NomePc & ".IdAreaBil "
        sql = sql & vbCrLf & " , TmpChiusura" & NomePc & ".CoFin"
        sql = sql & vbCrLf & " ,  progetti.TitoloBreve"

        ' Writes the rows starting at A3. N_RigheRset, read below, sizes the subtotal range and
        ' decides whether subtotals are added.
        ExportRsetInXls("A3", sql)

        MyXl.Application.Visible = True
        MyXl.Application.Cells(1, 1).select()
        Dim CCfin() As Integer

        ' The range runs from row 2 to row N_RigheRset + 3 over columns A to N; 10 rows give
        ' A2:N13. Excel's Subtotal treats the first row of the range as headers.
        Stringa = "A2:N" & N_RigheRset + 3
        ' Column indexes 7 to 14 within the range are the eight amount columns, FondoIniziale
        ' through Invii, which are summed at each group break.
        CCfin = New Integer() {7, 8, 9, 10, 11, 12, 13, 14}

        MyXl.Application.Visible = True
        MyXl.Application.Cells(1, 1).select()
        ' When IsNt is true for N_RigheRset, the subtotal step is skipped and the sheet keeps only
        ' the exported rows.
        If IsNt(N_RigheRset) Then


        Else

            MyXl.Application.Range(Stringa).select()
            ' The first pass groups on column 1 (IdAreaBil) with Replace set to true, clearing any
            ' earlier subtotals. The second groups on column 3 (CoFin) with Replace false, so its
            ' totals nest inside each area. Both put summaries below the data and add no page
            ' breaks. Run the other way round, Replace true would wipe the CoFin totals.
            MyXl.Application.Selection.Subtotal(1, excel.XlConsolidationFunction.xlSum, CCfin, True, False, True)
            MyXl.Application.Selection.Subtotal(3, excel.XlConsolidationFunction.xlSum, CCfin, False, False, True)
        End If

        ' Excel is hidden again before the workbook is saved.
        MyXl.Application.Visible = False

        Dim nff As String
        ' The file name comes from the start year; a DataInizio in year Y gives ChiusuraProgY.
        nff = "ChiusuraProg" & Year(DataInizio.Text)
        SalvaXls(nff)
        ' Ends the normal path so that control does not fall into the error handler below.
        Exit Sub
errori:
        ' Shows the error text and resumes at the statement after the one that failed. One failed
        ' query does not stop the remaining steps, and the handler stays active for the following
        ' statements.
        MsgBox(Err.Description)
        Resume Next

    End Sub
End Class
