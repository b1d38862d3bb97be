' Finds problem rows in one of several exchange-rate tables and shows them in DataGridCambi, where
' a user can filter them column by column. RidimensionaTassiC first asks PartitaDoppia for its
' earliest invoice date through the form's shared ADO recordset rrcd1, and from that sets
' DataConfronto, the lower date bound for most checks. It then builds one SQL string in
' VariabiliComuni.sql according to which of CheckBox1 to CheckBox6 is checked, and each query
' gives every returned row one label through a CASE. The text runs as an ADO.NET command on the cs
' connection and loads into a DataTable bound through a BindingSource. The grid columns are then
' sized, titled and hidden by index, so a query's column order and its layout block must change
' together. Last, the row at Absolute_Position is scrolled into view and selected.
Imports System.ComponentModel


Imports System.Data.SqlClient
Imports System.Data.OleDb
Partial Friend Class Avvio_Cambi
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Checks the rate table chosen by CheckBox1 to CheckBox6 for duplicate starts, overlaps, gaps,
    ''' wrong end dates and rates of 0 or 1. Each problem row gets a text label, and the rows are
    ''' shown in DataGridCambi with a column layout that depends on the table. CheckBox6 instead
    ''' lists locked report rates that differ from InforEuro.
    ''' </summary>
    Private Sub RidimensionaTassiC()

        'Lo facciamo in Data Dic - in data diretti - in data indicizzati 

        On Error Resume Next


        ' Rs and the rs used below are one variable, because Visual Basic names ignore case. It
        ' never gets a recordset of its own: it is set to rrcd1, so the query below opens and
        ' closes the form's shared recordset object.
        Dim Rs As ADODB.Recordset
        ' DataConfronto is the earliest start date a rate period can have and still be checked. An
        ' aggregate query with no GROUP BY always returns one row, so one of the three assignments
        ' below sets it whenever the query opens.
        Dim DataConfronto As Date
        Dim dataEsercizio As Date
        ' dataEsercizio has two uses: it is the lower bound on DataTransazione in the posting
        ' search, and it is the fallback value for DataConfronto.
        dataEsercizio = F_DataEsercizio()

        rs = rrcd1
        ' The earliest invoice date among postings from the exercise date on is where the checks
        ' begin.
        VariabiliComuni.sql = "SELECT Min(Datafattura) As Data from Partitadoppia Where not DataFattura is NULL and DataTransazione >= " & StringaData(dataEsercizio)
        ' The 1 and 2 are the ADO values adOpenKeyset and adLockPessimistic, the same cursor and
        ' lock that AggiornaCambiMP asks for by name.
        rs.Open(VariabiliComuni.sql, cn, 1, 2)

        ' MIN with no matching postings still returns one row, holding NULL. So it is the IsDBNull
        ' test below, not this EOF test, that catches an empty range of postings.
        If Not rs.EOF Then
            ' Without this test, Year would be given a DBNull value.
            If Not IsDBNull(rs.Fields("data").Value) Then
                ' Only an earliest invoice date later than 2020 is used. An earlier one, a NULL,
                ' or an empty result all fall back to the exercise date. For example, a minimum in
                ' 2019 gives DataConfronto = dataEsercizio.
                If DateAndTime.Year(rs.Fields("data").Value) > 2020 Then
                    DataConfronto = rs.Fields("data").Value
                Else
                    DataConfronto = dataEsercizio
                End If
            Else
                DataConfronto = dataEsercizio
            End If
        End If
        ' The recordset is closed before the grid query runs, so rrcd1 is left closed for its next
        ' user. Setting rs to Nothing only drops this local reference to the object.
        rs.Close()
        rs = Nothing


        ' The blocks run in order and each one replaces VariabiliComuni.sql. When several boxes
        ' are checked, the highest-numbered one decides which query runs and which column layout
        ' applies further down.
        If CheckBox1.CheckState = 1 Then
            ' The five period queries all start with the same six columns in the same order: id,
            ' currency, start, end, rate and label. The layout after binding uses indexes 0 to 5
            ' for them. If no box is checked, VariabiliComuni.sql still holds the earliest-invoice
            ' query built above.
            VariabiliComuni.sql = "SELECT "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " cambiInfoEuro.idautonumber,"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " cambiInfoEuro.isoValuta,"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " inizio,"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " fine,"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " tasso  "
            ' CASE stops at the first WHEN that holds, so each row gets one label even when it
            ' breaks several rules. A duplicated start shows 'Doubled' even if its rate is also
            ' missing. Reordering the WHENs changes which problem is shown.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ",CASE WHEN  (SELECT  COUNT(Inizio)  "
            ' CIE is a second copy of cambiInfoEuro, and the count runs over the whole table, with
            ' no DataConfronto bound and no exclusion of starts on the 31st. For example, two USD
            ' rows that both start on 1 Mar each count 2, so both rows are labelled.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              FROM   cambiInfoEuro CIE WHERE Isovaluta = cambiInfoEuro.Isovaluta AND Inizio = cambiInfoEuro.Inizio) > 1 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  THEN 'Doubled' "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            ' AND binds tighter than OR here, so this reads as (not euro and rate 1) or rate 0.
            ' Any row with a rate of 0 gets 'Missing Rate', euro rows included. A euro row with
            ' rate 1 falls through to 'Not Necessary' below.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "      (not cambiInfoEuro.Isovaluta like 'eur%' and tasso = 1 Or tasso =0)  Then 'Missing Rate'"
            ' The two euro WHENs below only see euro rows whose rate is not 0, because a rate of 0
            ' is caught above. A euro rate of 1.2 gives 'Wrong Rate !!!!', and a euro rate of
            ' exactly 1 gives 'Not Necessary !!!!'.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        (cambiInfoEuro.isoValuta like 'eur%' and not tasso = 1)   Then 'Wrong Rate !!!!'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            ' 'eur%' matches any code that begins with EUR, so all three euro tests treat each
            ' such code as euro.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        (cambiInfoEuro.isoValuta like 'eur%' ) Then 'Not Necessary !!!!'  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            ' An overlap is a period whose start is on or before the latest end of any
            ' earlier-starting period of the same currency. For example, a period ending on the
            ' 31st and a next one starting on that same 31st collide.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        (SELECT MAX(Fine)  From  cambiInfoEuro AS CD1 "
            ' The unqualified Inizio and Fine inside this subquery belong to CD1, and the outer
            ' row is named through the table name. For example, a period from 1 Apr to 30 Apr and
            ' a next one starting on 15 Apr give a MAX(Fine) of 30 Apr. That is on or after 15
            ' Apr, so the later row is a 'Date Error'.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              Where  (Inizio <  cambiInfoEuro.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              And (isoValuta =  cambiInfoEuro.isoValuta))  "
            ' This Day test comes after the subquery, so it applies to the outer row's start. A
            ' row starting on the 31st never gets 'Date Error', whatever its predecessors are.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "           >= cambiInfoEuro.Inizio AND NOT  (Day(Inizio) =31) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Then 'Date Error'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            ' Here the Day filter is inside the subquery, so rows of the same currency and start
            ' that fall on the 31st are left out of this count.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "         (SELECT Count(Fine)  From  cambiInfoEuro AS CD1 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              Where  (Inizio =  cambiInfoEuro.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              AND NOT     (Day(Inizio) =31)"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              And (isoValuta =  cambiInfoEuro.isoValuta))  > 1  Then 'Init Date Error'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            ' Periods must chain with no gap: a period starting on the 1st needs a period of the
            ' same currency ending on the last day of the month before. The search covers the
            ' whole table, so a predecessor before DataConfronto still counts. A currency's
            ' earliest period has nothing before it and gets this label.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  NOT EXISTS(SELECT  Fine  From  cambiInfoEuro AS CD2   "
            ' DATEADD with -1 gives the day before the start, even across a month or year end. For
            ' example, a start of 1 Mar 2024 needs an earlier row ending on 29 Feb 2024, and a
            ' start of 1 Jan needs one ending on 31 Dec of the year before.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    Where (Fine =  DATEADD(Day,-1,cambiInfoEuro.Inizio))  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "           and (Inizio< cambiInfoEuro.Inizio ) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "          And (isoValuta =  cambiInfoEuro.isoValuta)) "
            ' After the subquery's closing parenthesis, Day(Inizio) refers to the outer row again.
            ' So only a candidate that itself starts on the 31st is exempt here, and the
            ' predecessor can start on any day.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "          AND NOT  (Day(Inizio) =31) Then 'Missing Previous End Date'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            ' The end must be the last day of the start's month. A period starting on day 1 of a
            ' 30-day month must end on day 30. A period spanning two months is flagged.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "      Fine  <> EOMONTH(Inizio)  Then 'Wrong End Date'"
            ' The cutoff is the latest start in the whole table, across every currency. A currency
            ' whose newest period starts before that cutoff, and has no period starting the day
            ' after its end, is labelled 'Missing Following Date'. Only rows sharing the
            ' table-wide latest start are exempt.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN (NOT EXISTS "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   (SELECT INIZIO FROM  cambiInfoEuro AS CD2"
            ' For example, a period ending on 30 Apr has a follower only if some row of the same
            ' currency starts on 1 May. A period ending on 31 Dec needs a start of 1 Jan.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            WHERE        (Inizio = DATEADD(Day, 1, cambiInfoEuro.Fine))"
            ' This Day test is inside the subquery, so it applies to the following row: a follower
            ' that starts on the 31st does not count.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND NOT (Day(Inizio) = 31) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND (isoValuta = cambiInfoEuro.isoValuta))) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND Inizio <  (SELECT   MAX(inizio) FROM cambiInfoEuro AS CD3) THEN 'Missing Following Date' "
            ' The label column is named CheckE. It is at index 5 in the grid, under the header
            ' 'Kind of Err '.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ELSE '' END AS CheckE"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM  cambiInfoEuro "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
            ' The parenthesis opened here closes after the last OR branch. So the date bound on
            ' the next line is joined by AND to every check.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "("
            ' Rows starting on the 31st are left out here and in each neighbour search below, both
            ' as candidates and as neighbours.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "((Inizio >=   " & StringaData(DataConfronto) & ")  And  Not (Day(Inizio)=31) )  And "
            ' Each OR branch below repeats one of the CASE tests, so only rows with at least one
            ' problem are returned. If a WHEN is changed but its matching branch here is not, rows
            ' can be listed with an empty label, or a labelled problem can be left out of the
            ' result.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ("
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    ( Fine  <> EOMONTH(Inizio) )"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR "
            ' This branch lets every euro row from DataConfronto on through, even one with the
            ' correct rate of 1. Such a row is labelled 'Not Necessary !!!!' unless an earlier
            ' WHEN applies.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (cambiInfoEuro.isoValuta like 'eur%'  )"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "OR "
            ' Unlike the CASE, this branch has no euro exception. For euro rows it changes
            ' nothing, because the branch above already lets them through.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (tasso = 1 Or tasso =0)  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (SELECT Count(inizio) FROM cambiInfoEuro CIE Where Isovaluta=cambiInfoEuro.Isovaluta and Inizio=cambiInfoEuro.Inizio) > 1"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (cambiInfoEuro.isoValuta like 'eur%' and not tasso = 1  )"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR"
            ' SQL Server applies AND before OR. So the comparison and the Day test on the next two
            ' lines form one branch, and the Day test does not reach the other branches.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (SELECT MAX(Fine)  From  cambiInfoEuro AS CD1   "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    Where (Inizio <  cambiInfoEuro.Inizio)  And (isoValuta =  cambiInfoEuro.isoValuta))"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  >= cambiInfoEuro.Inizio AND NOT  (Day(Inizio) =31)"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  (SELECT Count(Inizio)  From  cambiInfoEuro AS CD1   Where  (Inizio =  cambiInfoEuro.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              And (isoValuta =  cambiInfoEuro.isoValuta)) > 1 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR"
            ' The unqualified Fine and Inizio inside this subquery belong to CD2. Here the Day
            ' test is inside the subquery, so it drops predecessors that start on the 31st. In the
            ' CASE, the same test sits outside and exempts the candidate row instead.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  NOT EXISTS(SELECT  Fine  From  cambiInfoEuro AS CD2   "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    Where (Fine =  DATEADD(Day,-1,cambiInfoEuro.Inizio))  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "           and (Inizio< cambiInfoEuro.Inizio ) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "          AND NOT  (Day(Inizio) =31) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "          And (isoValuta =  cambiInfoEuro.isoValuta))"
            ' This branch mirrors the 'Missing Following Date' WHEN and uses the same table-wide
            ' latest start as its cutoff.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR (NOT EXISTS "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   (SELECT INIZIO FROM  cambiInfoEuro AS CD2"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            WHERE        (Inizio = DATEADD(Day, 1, cambiInfoEuro.Fine))"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND NOT (Day(Inizio) = 31) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND (isoValuta = cambiInfoEuro.isoValuta)) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND Inizio <  (SELECT   MAX(inizio) FROM cambiInfoEuro AS CD3))  "
            ' This closes the list of OR branches. The next line closes the block opened after
            ' WHERE.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " )"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " )"
            ' Only currencies that appear, by description, in some PartitaDoppia posting are
            ' listed. Euro rows are always kept, so their rate checks still show.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " AND (EXISTS (SELECT IdValuta FROM PartitaDoppia B INNER JOIN Valute V ON V.ID=B.IdValuta and V.descrizione =cambiInfoEuro.isoValuta)"
            ' The parentheses keep this OR inside the currency filter. So a euro row still needs a
            ' start from DataConfronto on and a problem from the list above.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR cambiInfoEuro.isoValuta Like 'Eur%')"
            ' Sorting by currency and then by dates puts duplicates and neighbouring periods on
            ' adjacent rows.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY CambiInfoEuro.isoValuta,Inizio,Fine, CambiInfoEuro.idautonumber"


        End If


        ' cambiUIC returns the same six leading columns as cambiInfoEuro and nothing after index
        ' 5, so it uses the same layout.
        If CheckBox2.CheckState = 1 Then
            VariabiliComuni.sql = "SELECT "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " cambiUIC.idautonumber,"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " cambiUIC.isoValuta,"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " inizio,"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " fine,"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " tasso  "


            ' As in the first query, the count covers the whole table for the same currency and
            ' start, so both rows of a duplicated start are labelled.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", CASE WHEN  (SELECT  COUNT(Inizio)  FROM   cambiUIC CIE WHERE Isovaluta = cambiUIC.Isovaluta And Inizio = cambiUIC.Inizio) > 1 THEN 'Doubled' "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            ' No euro exception in this table: a rate of exactly 1 is read as missing for every
            ' currency.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        tasso = 1 Or tasso =0  Then 'Missing Rate'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "         (SELECT MAX(Fine)  From  CambiUIC AS CD1 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              Where  (Inizio <  CambiUIC.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              And (isoValuta =  CambiUIC.isoValuta))  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "           >= CambiUIC.Inizio AND NOT  (Day(Inizio) =31) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Then 'Date Error'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "         (SELECT Count(Fine)  From  CambiUIC AS CD1 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              Where  (Inizio =  CambiUIC.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              AND NOT     (Day(Inizio) =31)"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              And (isoValuta =  CambiUIC.isoValuta))  > 1  Then 'Init Date Error'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "         (SELECT Count(Inizio)  From  CambiUIC AS CD1 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              Where  (Inizio =  CambiUIC.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              And (isoValuta =  CambiUIC.isoValuta))  > 1  Then 'Doubled'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            ' In this query, 'Wrong End Date' is tested before 'Missing Previous End Date', the
            ' reverse of the cambiInfoEuro order. For example, a start of 1 May with an end of 15
            ' May and no row ending on 30 Apr shows 'Wrong End Date' here.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "      Fine  <> EOMONTH(Inizio)  Then 'Wrong End Date'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  NOT EXISTS(SELECT  Fine  From  CambiUIC AS CD2   "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    Where (Fine =  DATEADD(Day,-1,CambiUIC.Inizio))  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "           and (Inizio< CambiUIC.Inizio ) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "          And (isoValuta =  CambiUIC.isoValuta)) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "          AND NOT  (Day(Inizio) =31) Then 'Missing Previous End Date'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN (NOT EXISTS "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   (SELECT INIZIO FROM  CambiUIC AS CD2"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            WHERE        (Inizio = DATEADD(Day, 1, CambiUIC.Fine))"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND NOT (Day(Inizio) = 31) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND (isoValuta = CambiUIC.isoValuta))) "
            ' The cutoff is the latest start in the whole cambiUIC table, across all currencies.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND Inizio <  (SELECT   MAX(inizio) FROM CambiUIC AS CD3) THEN 'Missing Following Date' "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ELSE '' END AS CheckE"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM  cambiUIC "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ("
            ' As in the first query, rows starting on the 31st are never candidates in the dated
            ' part. They can still be returned through the duplicate branch after the OR below.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ((Inizio >=   " & StringaData(DataConfronto) & ") And  Not (Day(Inizio)=31)  )  And "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ("
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    ( Fine  <> EOMONTH(Inizio) )"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR "
            ' This line needs no parentheses of its own: it just adds two more OR branches,
            ' because the whole list is joined by OR.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        tasso = 1 Or tasso =0  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (SELECT MAX(Fine)  From  CambiUIC AS CD1   "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    Where (Inizio <  CambiUIC.Inizio)  And (isoValuta =  CambiUIC.isoValuta))"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  >= CambiUIC.Inizio AND NOT  (Day(Inizio) =31)"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  (SELECT Count(Inizio)  From  CambiUIC AS CD1   Where  (Inizio =  CambiUIC.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              And (isoValuta =  CambiUIC.isoValuta)) > 1 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  NOT EXISTS(SELECT  Fine  From  CambiUIC AS CD2   "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    Where (Fine =  DATEADD(Day,-1,CambiUIC.Inizio))  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "           and (Inizio< CambiUIC.Inizio ) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "          AND NOT  (Day(Inizio) =31) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "          And (isoValuta =  CambiUIC.isoValuta))"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR (NOT EXISTS "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   (SELECT INIZIO FROM  CambiUIC AS CD2"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            WHERE        (Inizio = DATEADD(Day, 1, CambiUIC.Fine))"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND NOT (Day(Inizio) = 31) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND (isoValuta = CambiUIC.isoValuta)) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND Inizio <  (SELECT   MAX(inizio) FROM CambiUIC AS CD3))  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " )"

            ' The OR below sits outside the block that carries the DataConfronto test, and SQL
            ' Server evaluates AND before OR. So a start date repeated for the same currency is
            ' listed even when it falls before DataConfronto. Every other check only applies to
            ' rows from DataConfronto on.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (SELECT Count(inizio) FROM CambiUIC CIE Where Isovaluta=CambiUIC.Isovaluta and Inizio=CambiUIC.Inizio) > 1 "
            ' This closes the outer parenthesis, so the currency filter on the next line is joined
            ' by AND to both the dated checks and the duplicate branch.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " )"
            ' No euro exception here: a currency with no posting is never listed.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " AND EXISTS (SELECT IdValuta FROM PartitaDoppia B INNER JOIN Valute V ON V.ID=B.IdValuta and V.descrizione =cambiUIC.isoValuta)"


            ' Every selected column is grouped, so identical result rows would appear once.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " GROUP BY  cambiUIC.idAutoNumber,  cambiUIC.IsoValuta,  cambiUIC.Inizio,  cambiUIC.Fine,  cambiUIC.Tasso"

            ' Only cambiUIC is in the FROM, so the unqualified names here sort by its own columns.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY isoValuta,Inizio,Fine, idautonumber"
        End If

        ' CambiUN returns the same six leading columns, followed by IdValuta, IdProgetto, IdSede
        ' and TassoCalcolato at indexes 6 to 9. The layout hides those four.
        If CheckBox3.CheckState = 1 Then


            VariabiliComuni.sql = "SELECT "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ID"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,IsoValuta"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,Inizio"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,Fine"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,Tasso"

            ' For CambiUN, duplicates and neighbours are matched on IsoValuta alone.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", CASE WHEN  (SELECT  COUNT(Inizio)  FROM   CambiUN CIE WHERE Isovaluta = CambiUN.Isovaluta AND Inizio = CambiUN.Inizio) > 1 THEN 'Doubled'"

            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            ' In this query, 'Missing Rate' comes right after 'Doubled' and before every date
            ' check. So an overlapping period with a rate of 0 shows 'Missing Rate'.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        tasso = 1 Or tasso =0  Then 'Missing Rate'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "         (SELECT MAX(Fine)  From  CambiUN AS CD1 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              Where  (Inizio <  CambiUN.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              And (isoValuta =  CambiUN.isoValuta))  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "           >= CambiUN.Inizio AND NOT  (Day(Inizio) =31) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Then 'Date Error'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "         (SELECT Count(Fine)  From  CambiUN AS CD1 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              Where  (Inizio =  CambiUN.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              AND NOT     (Day(Inizio) =31)"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              And (isoValuta =  CambiUN.isoValuta))  > 1  Then 'Init Date Error'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  NOT EXISTS(SELECT  Fine  From  CambiUN AS CD2   "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    Where (Fine =  DATEADD(Day,-1,CambiUN.Inizio))  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "           and (Inizio< CambiUN.Inizio ) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "          And (isoValuta =  CambiUN.isoValuta)) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "          AND NOT  (Day(Inizio) =31) Then 'Missing Previous End Date'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN (NOT EXISTS "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   (SELECT INIZIO FROM  CambiUN AS CD2"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            WHERE        (Inizio = DATEADD(Day, 1, CambiUN.Fine))"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND NOT (Day(Inizio) = 31) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND (isoValuta = CambiUN.isoValuta))) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND Inizio <  (SELECT   MAX(inizio) FROM CambiUN AS CD3) THEN 'Missing Following Date' "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ELSE '' END AS CheckE"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,IdValuta"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,IdProgetto"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,IdSede"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,TassoCalcolato"

            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM  CambiUN"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
            ' Unlike the first two queries, this start filter has no Day exclusion, so a row
            ' starting on the 31st can be listed. The Date Error, Init Date Error and Missing
            ' Previous End Date labels still exempt such a row.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (Inizio >=   " & StringaData(DataConfronto) & ")  AND "
            ' USD rows are never listed. No currency-in-use filter applies here, and end dates are
            ' not compared with month end.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " NOT (IsoValuta like 'usd') AND"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ("

            ' This branch repeats 'Doubled' from the CASE. Unlike in the cambiUIC query, it stays
            ' inside the DataConfronto bound, so older duplicates are not listed here.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (SELECT Count(inizio) FROM CambiUN CIE Where Isovaluta=CambiUN.Isovaluta and Inizio=CambiUN.Inizio) > 1"

            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (SELECT MAX(Fine)  From  CambiUN AS CD1   "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    Where (Inizio <  CambiUN.Inizio)  And (isoValuta =  CambiUN.isoValuta))"
            ' AND is applied before OR, so the Day test belongs only to this overlap branch.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  >= CambiUN.Inizio AND NOT  (Day(Inizio) =31)"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  (SELECT Count(Inizio)  From  CambiUN AS CD1   Where  (Inizio =  CambiUN.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              And (isoValuta =  CambiUN.isoValuta)) > 1 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        tasso = 1 Or tasso =0  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  NOT EXISTS(SELECT  Fine  From  CambiUN AS CD2   "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    Where (Fine =  DATEADD(Day,-1,CambiUN.Inizio))  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "           and (Inizio< CambiUN.Inizio ) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "          AND NOT  (Day(Inizio) =31) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "          And (isoValuta =  CambiUN.isoValuta))"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR (NOT EXISTS "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   (SELECT INIZIO FROM  CambiUN AS CD2"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            WHERE        (Inizio = DATEADD(Day, 1, CambiUN.Fine))"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND NOT (Day(Inizio) = 31) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND (isoValuta = CambiUN.isoValuta)) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND Inizio <  (SELECT   MAX(inizio) FROM CambiUN AS CD3))  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " )"
            ' Sorting by currency, then start and end, puts duplicated starts on adjacent rows. ID
            ' breaks any tie.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  ORDER BY isoValuta,Inizio,Fine, ID"

        End If

        ' Here column 1 is the currency description from Valute, though the grid still titles it
        ' 'Iso Valuta'. After the label come the project title, idValuta and idProgetto, at
        ' indexes 6 to 8.
        If CheckBox4.CheckState = 1 Then

            VariabiliComuni.sql = "SELECT  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " CambiDiretti.id , "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " valute.Descrizione, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " CambiDiretti.Inizio, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " CambiDiretti.Fine, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " CambiDiretti.Tasso, "
            ' In CambiDiretti, a period sequence belongs to one currency within one project.
            ' Duplicates and gaps are looked for within that pair.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  CASE WHEN  (SELECT  COUNT(Inizio)  FROM   CambiDiretti CIE "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              WHERE   IdValuta = CambiDiretti.IdValuta "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              AND Inizio = CambiDiretti.Inizio "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              AND IdProgetto = CambiDiretti.IdProgetto) > 1 THEN 'Doubled' "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "         (SELECT MAX(Fine)   FROM CambiDiretti  AS CD1 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              Where  (Inizio <  CambiDiretti.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              And (IdProgetto =  CambiDiretti.IdProgetto)  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              And (IdValuta =  CambiDiretti.IdValuta))  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "           >= CambiDiretti.Inizio AND NOT  (Day(Inizio) =31) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Then 'Date Error'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "         (SELECT Count(Fine)   FROM CambiDiretti  AS CD1 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              Where  (Inizio =  CambiDiretti.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              AND NOT     (Day(Inizio) =31)"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              And (IdProgetto =  CambiDiretti.IdProgetto)  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              And (IdValuta =  CambiDiretti.IdValuta))  > 1  Then 'Init Date Error'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  NOT EXISTS(SELECT  Fine   FROM CambiDiretti  AS CD2   "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    Where (Fine =  DATEADD(Day,-1,CambiDiretti.Inizio))  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "           and (Inizio< CambiDiretti.Inizio ) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              And (IdProgetto =  CambiDiretti.IdProgetto)  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "          And (IdValuta =  CambiDiretti.IdValuta)) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "          AND NOT  (Day(Inizio) =31) Then 'Missing Previous End Date'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            ' Here 'Wrong End Date' comes before 'Missing Rate'. For example, a period from 1 Jun
            ' to 15 Jun at rate 0, with a proper predecessor and no overlap, shows 'Wrong End
            ' Date' and not 'Missing Rate'.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "      Fine  <> EOMONTH(Inizio)  Then 'Wrong End Date'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        tasso = 1 Or tasso =0  Then 'Missing Rate'"

            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN (NOT EXISTS "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   (SELECT INIZIO  FROM CambiDiretti  AS CD2"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            WHERE        (Inizio = DATEADD(Day, 1, CambiDiretti.Fine))"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND NOT (Day(Inizio) = 31) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              And (IdProgetto =  CambiDiretti.IdProgetto)  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND (IdValuta = CambiDiretti.IdValuta))) "
            ' Unlike the neighbour searches, this cutoff is not limited to the row's project or
            ' currency. It is the latest start anywhere in CambiDiretti.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND Inizio <  (SELECT   MAX(inizio) FROM CambiDiretti AS CD3) THEN 'Missing Following Date' "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ELSE '' END AS CheckE"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ",  P.TitoloBreve as Project"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ",  CambiDiretti.idValuta"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ",  CambiDiretti.idProgetto"

            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM   CambiDiretti "
            ' The inner joins drop any rate whose currency or project has no matching row, so such
            ' rates are never checked.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN Valute ON  Valute.Id=  CambiDiretti.idValuta "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN Progetti P ON  P.Id=  CambiDiretti.idProgetto "

            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "

            ' No Day exclusion here either, so rows starting on the 31st can be candidates.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (Inizio >=   " & StringaData(DataConfronto) & ")  "

            ' The parenthesis opened here holds all the OR branches, so the start bound applies to
            ' each of them.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " AND ("

            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (SELECT Count(inizio) FROM CambiDiretti CIE Where IdValuta=CambiDiretti.IdValuta and Inizio=CambiDiretti.Inizio And (IdProgetto =  CambiDiretti.IdProgetto)) > 1"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (SELECT MAX(Fine)   FROM CambiDiretti  AS CD1   "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    Where (Inizio <  CambiDiretti.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    And (IdProgetto =  CambiDiretti.IdProgetto)  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    And (IdValuta =  CambiDiretti.IdValuta))"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  >= CambiDiretti.Inizio "
            ' Because it is joined by AND, this Day test belongs only to the overlap branch above
            ' it.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " AND NOT  (Day(Inizio) =31)"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  (SELECT Count(Inizio)   FROM CambiDiretti  AS CD1   Where  (Inizio =  CambiDiretti.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    And (IdProgetto =  CambiDiretti.IdProgetto)  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              And (IdValuta =  CambiDiretti.IdValuta)) > 1 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    ( Fine  <> EOMONTH(Inizio) )"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        tasso = 1 Or tasso =0   "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  NOT EXISTS(SELECT  Fine   FROM CambiDiretti  AS CD2   "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    Where (Fine =  DATEADD(Day,-1,CambiDiretti.Inizio))  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "           and (Inizio< CambiDiretti.Inizio ) "
            ' The Day test is inside the subquery here, so it drops predecessors that start on the
            ' 31st. The CASE instead exempts a candidate that itself starts on the 31st.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "          AND NOT  (Day(Inizio) =31) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              And (IdProgetto =  CambiDiretti.IdProgetto)  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "          And (IdValuta =  CambiDiretti.IdValuta))"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR (NOT EXISTS "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   (SELECT INIZIO  FROM CambiDiretti  AS CD2"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            WHERE        (Inizio = DATEADD(Day, 1, CambiDiretti.Fine))"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND NOT (Day(Inizio) = 31) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              And (IdProgetto =  CambiDiretti.IdProgetto)  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND (IdValuta = CambiDiretti.IdValuta)) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            AND Inizio <  (SELECT   MAX(inizio) FROM CambiDiretti AS CD3))  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " )"
            ' Rows are ordered by currency description and start only, not by project. So periods
            ' of the same currency from different projects interleave in the grid.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY  valute.Descrizione, CambiDiretti.Inizio"

        End If
        ' In this result, index 0 is IDValutaReport, which is hidden. The label is at index 5
        ' under the name ERR. Dividi, Curr and Project follow at indexes 6 to 8, and the id
        ' columns after them stay hidden.
        If CheckBox5.CheckState = 1 Then

            VariabiliComuni.sql = " SELECT  "
            ' In CambiFissi, a period sequence belongs to one report currency, project and
            ' currency together.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  CambiFissi.IDValutaReport,"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  V2.Descrizione, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  cambifissi.Inizio, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  cambifissi.Fine, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  cambifissi.Tasso, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  CASE WHEN"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            (SELECT        COUNT(Inizio)"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              FROM            CambiFissi CF"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              WHERE        IDValutaReport = CambiFissi.IDValutaReport "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND IdProgetto = CambiFissi.IdProgetto "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND IdValuta = CambiFissi.IdValuta "
            ' The label here is 'Double', not 'Doubled'. A grid filter on one value does not match
            ' the other.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND Inizio = CambiFissi.Inizio) > 1 THEN 'Double' "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN "
            ' 'Missing Rate' is tested second here, before any date check.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        tasso = 1 Or tasso =0  Then 'Missing Rate'"

            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            (SELECT        MAX(Fine)"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              FROM            CambiFissi AS CD1"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              WHERE        (Inizio < CambiFissi.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND IDValutaReport = CambiFissi.IDValutaReport "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND IdProgetto = CambiFissi.IdProgetto "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (IdValuta = CambiFissi.IdValuta)) >= CambiFissi.Inizio "
            ' This Day test follows the subquery, so it exempts an outer row that starts on the
            ' 31st from 'Date Error'.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND NOT (Day(Inizio) = 31)   THEN 'Date Error' "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            (SELECT        COUNT(Fine)"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              FROM            CambiFissi AS CD1"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              WHERE        (Inizio = CambiFissi.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND NOT (Day(Inizio) = 31) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND IDValutaReport = CambiFissi.IDValutaReport "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND IdProgetto = CambiFissi.IdProgetto "
            ' Here a repeated start within the group is labelled 'End Date Error'.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (IdValuta = CambiFissi.IdValuta))  > 1 THEN 'End Date Error' "

            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN NOT EXISTS"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            (SELECT        Fine"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              FROM            CambiFissi AS CD2"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              WHERE        (Fine = DATEADD(Day, - 1, CambiFissi.Inizio)) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (Inizio < CambiFissi.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (IdValuta = CambiFissi.IdValuta) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND IDValutaReport = CambiFissi.IDValutaReport "
            ' This first route to 'Missing Previous End Date' has no date bound of its own, and it
            ' counts a predecessor whatever day that predecessor starts on.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND IdProgetto = CambiFissi.IdProgetto) "

            ' The earliest period of each report currency, project and currency group has no
            ' predecessor, so it is kept out of this label.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "      AND NOT CambiFissi.Inizio= (SELECT  Min(Inizio)"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              FROM            CambiFissi AS CD3"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              WHERE   (IdValuta = CambiFissi.IdValuta) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND IDValutaReport = CambiFissi.IDValutaReport "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND IdProgetto = CambiFissi.IdProgetto)  "
            ' This Day test is outside both subqueries, so it exempts the outer row when that row
            ' starts on the 31st.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND  NOT (Day(Inizio) = 31) THEN 'Missing Previous End Date' "

            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN"
            ' The second route to the same label applies only from the earliest DataFattura on.
            ' Unlike the branch above, it does not exempt the group's first period, and it ignores
            ' predecessors starting on the 31st.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "         (CambiFissi.Inizio >= (SELECT MIN(DataFattura) AS Expr1"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "               FROM   partitadoppia AS partitadoppia_2"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "               WHERE (NOT (DataFattura IS NULL)))) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                  AND (NOT EXISTS (SELECT  Fine"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                  FROM  CambiFissi AS CD2"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                  WHERE  (Fine = DATEADD(Day, - 1, CambiFissi.Inizio)) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                  AND (Inizio < CambiFissi.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                  AND (NOT (DAY(Inizio) = 31)) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                  AND (IdValutaReport = CambiFissi.IdValutaReport) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                  AND  (IdProgetto = CambiFissi.IdProgetto) "
            ' Because the first route is tested first, this one only labels rows the first route
            ' skipped. For example, a group whose earliest period starts on 1 Mar, on or after the
            ' earliest invoice date, gets this label from this route.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                  AND (IdValuta = CambiFissi.IdValuta))) THEN 'Missing Previous End Date' "

            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHEN (NOT EXISTS"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            (SELECT        INIZIO"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              FROM            CambiFissi AS CD2"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              WHERE        (Inizio = DATEADD(Day, 1, CambiFissi.Fine)) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND IDValutaReport = CambiFissi.IDValutaReport "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND IdProgetto = CambiFissi.IdProgetto "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (IdValuta = CambiFissi.IdValuta))) "
            ' Gaps after a period ending on or after the project's IdDateProroga are not reported.
            ' When IdDateProroga is NULL the comparison is unknown, so this label is never given
            ' for that project.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND NOT CambiFissi.Fine>= (SELECT  IdDateProroga FROM Progetti Where Id  = CambiFissi.IdProgetto)  "
            ' The cutoff is the latest start in all of CambiFissi, not the latest within the
            ' group.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND  Inizio < (SELECT  MAX(inizio) FROM CambiFissi AS CD3) THEN 'Missing Following Date' "


            ' The label column is named ERR here, not CheckE, but it still sits at index 5.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ELSE '' END AS ERR, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " CambiFissi.Dividi, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " valute.Descrizione AS Curr, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " progetti.TitoloBreve AS Project, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " CambiFissi.IdProgetto, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " CambiFissi.IdValuta"
            ' The alias keeps the rate row's own ID apart from V2.Id, the report currency's id,
            ' which is selected on the next line.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , CambiFissi.ID AS idRiga"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , V2.Id"

            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM   CambiFissi "
            ' Valute is joined twice: as V2 for the report currency, and under its own name for
            ' the rate's currency. These are inner joins, so a rate whose project, report currency
            ' or currency has no matching row is dropped.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        INNER JOIN progetti ON progetti.ID = CambiFissi.IdProgetto "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        INNER JOIN valute AS V2 ON V2.Id = CambiFissi.IdValutaReport "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        INNER JOIN valute  ON Valute.Id = CambiFissi.IdValuta"


            ' This window starts at the earliest DataFattura of all of PartitaDoppia, not at
            ' DataConfronto. If no posting has a DataFattura, MIN returns NULL, each dated branch
            ' is unknown, and only the rate 0 or 1 rows at the end are returned.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE  "
            ' The OR branches below have no outer AND joining them. So each one repeats the
            ' earliest-DataFattura bound for itself.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  (CambiFissi.Inizio >="
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "            (SELECT        MIN(DataFattura) AS Expr1"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              FROM            partitadoppia"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              WHERE        (NOT (DataFattura IS NULL)))) "
            ' This branch matches the 'Double' label: the same start repeated within one group of
            ' report currency, project and currency.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              AND ((SELECT        COUNT(Inizio) AS Expr1"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "               FROM    CambiFissi AS CF"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 WHERE        (IdValutaReport = CambiFissi.IdValutaReport) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (IdProgetto = CambiFissi.IdProgetto) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (IdValuta = CambiFissi.IdValuta) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (Inizio = CambiFissi.Inizio)) > 1) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        (CambiFissi.Inizio >= (SELECT   MIN(DataFattura) AS Expr1"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              FROM    partitadoppia AS partitadoppia_4"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              WHERE   (NOT (DataFattura IS NULL)))) "
            ' This branch checks for overlap within the group, but only for candidates that do not
            ' start on the 31st.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (NOT (DAY(CambiFissi.Inizio) = 31)) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND ((SELECT  MAX(Fine) AS Expr1"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 FROM    CambiFissi AS CD1"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 WHERE   (Inizio < CambiFissi.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (IdValuta = CambiFissi.IdValuta) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND IdProgetto = CambiFissi.IdProgetto "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (IdValutaReport = CambiFissi.IdValutaReport) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (IdProgetto = CambiFissi.IdProgetto)) >= CambiFissi.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        (CambiFissi.Inizio >= (SELECT  MIN(DataFattura) AS Expr1"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              FROM   partitadoppia AS partitadoppia_3"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              WHERE  (NOT (DataFattura IS NULL)))) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND ((SELECT        COUNT(Fine) AS Expr1"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                FROM  CambiFissi AS CD1"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                WHERE   (Inizio = CambiFissi.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (IdValutaReport = CambiFissi.IdValutaReport) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (IdProgetto = CambiFissi.IdProgetto) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (IdValuta = CambiFissi.IdValuta)) > 1) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        (CambiFissi.Inizio >= (SELECT MIN(DataFattura) AS Expr1"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              FROM   partitadoppia AS partitadoppia_2"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              WHERE (NOT (DataFattura IS NULL)))) "
            ' Like the second route in the CASE, this branch ignores predecessors that start on
            ' the 31st, and it does not exempt the group's earliest period.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (NOT EXISTS (SELECT  Fine"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 FROM  CambiFissi AS CD2"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 WHERE  (Fine = DATEADD(Day, - 1, CambiFissi.Inizio)) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (Inizio < CambiFissi.Inizio) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (NOT (DAY(Inizio) = 31)) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (IdValutaReport = CambiFissi.IdValutaReport) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND  (IdProgetto = CambiFissi.IdProgetto) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                 AND (IdValuta = CambiFissi.IdValuta))) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        (CambiFissi.Inizio >= (SELECT        MIN(DataFattura) AS Expr1"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              FROM   partitadoppia AS partitadoppia_1"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              WHERE (NOT (DataFattura IS NULL)))) "
            ' This branch has no IdDateProroga test. Its successor search also drops followers
            ' that start on the 31st, which the matching WHEN does not. So the rows listed here
            ' and the rows labelled 'Missing Following Date' can differ.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              AND (CambiFissi.Inizio < (SELECT MAX(Inizio) AS Expr1"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              FROM   CambiFissi AS CD3)) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "              AND (NOT EXISTS"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                    (SELECT  Inizio"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                    FROM  CambiFissi AS CD2"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                     WHERE (Inizio = DATEADD(Day, 1, CambiFissi.Fine)) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                    AND (NOT (DAY(Inizio) = 31)) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                    AND (IdValutaReport = CambiFissi.IdValutaReport) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                    AND (IdProgetto = CambiFissi.IdProgetto) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                    AND  (IdValuta = CambiFissi.IdValuta)))"

            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR "
            ' This last OR carries no date condition. A rate of exactly 0 or 1 is therefore listed
            ' for every period in CambiFissi, however old, while all the other checks above only
            ' apply from the earliest DataFattura on.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        tasso = 1 Or tasso =0  "


            ' The query has a GROUP BY, so each plain column in the SELECT list must also appear
            ' here. A column added to the SELECT has to be added here too, or SQL Server rejects
            ' the query.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " GROUP BY "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " CambiFissi.IdValutaReport"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , progetti.TitoloBreve"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , V2.Descrizione"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , valute.Descrizione"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , CambiFissi.Inizio"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , CambiFissi.Fine"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , CambiFissi.Tasso"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , CambiFissi.IdProgetto"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , CambiFissi.IdValuta"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , CambiFissi.ID"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , CambiFissi.Dividi"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , V2.Id"

            ' Project and Curr are SELECT aliases, which SQL Server accepts in ORDER BY. Rows are
            ' ordered by project, report currency, currency, then start.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY Project, V2.Descrizione, Curr, CambiFissi.Inizio"

        End If
        ' TassoPbBloccato is read as a single row source. The layout for this result is the Else
        ' branch further down, where column 0, the project, stays visible.
        If CheckBox6.CheckState = 1 Then


            VariabiliComuni.sql = " SELECT       "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  Project"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , Curr"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , ReportLocked"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , Periodo"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , DataDoc"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , TassoPD"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , InforEuro"
            ' This is the gap from the locked rate as a percentage of TassoPD, rounded to three
            ' decimals. For example, TassoPD 1.10 and InforEuro 1.0945 give (0.0055 / 1.10) * 100
            ' = 0.500.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , ROUND(((TassoPD - InforEuro) / NULLIF(TassoPD, 0))*100, 3) AS Scostamento"
            ' A negative Scostamento means InforEuro is above TassoPD. For example, 1.00 against
            ' 1.02 gives (-0.02 / 1.00) * 100 = -2.000.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , Definito"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , IdValuta"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , IdProgettoRendiconto"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM   TassoPbBloccato"
            ' Rows whose gap rounds to 0.000 are hidden. For example, 1.10 against 1.099995 gives
            ' about 0.00045 and is dropped. A TassoPD of 0 gives no gap, so that row is left out.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE ROUND(((TassoPD - InforEuro) / NULLIF(TassoPD, 0))*100, 3)<>0"
            ' Rows are sorted by project, currency, period and document date, so each project's
            ' rates read in time order.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  Project"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , Curr"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , Periodo"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , DataDoc"
        End If
        ' Apri_Cs is called while On Error Resume Next is still in force, so an error that reaches
        ' this call is skipped. The next error, from CreateCommand on, goes to errore1.
        Apri_Cs()

        ' errore1 resumes at the line after the one that failed. So after an error, the method
        ' still runs on through the binding and layout code.
        On Error GoTo errore1
        ' A new table is made on each call, so rows from an earlier run are not kept. Its columns
        ' are the ones the reader returns.
        Dim dt As System.Data.DataTable = New System.Data.DataTable


        ' The command runs on the cs connection opened by Apri_Cs. The text is also kept in
        ' StringaExportDataGrid1.
        CommandTC = cs.CreateCommand()
        CommandTC.CommandText = sql
        StringaExportDataGrid1 = CommandTC.CommandText
        dt.Clear()
        ' DataTable.Load reads the rows from the reader into dt before the command is disposed
        ' below.
        dt.Load(CommandTC.ExecuteReader)

        CommandTC.Dispose()


        DataGridCambi.InitializeLifetimeService()

        ' With a DataMember of Nothing, the BindingSource binds to dt itself, and dt's rows become
        ' the grid rows.
        Dim SourceData = New BindingSource(dt, Nothing)

        DataGridCambi.ReadOnly = False

        DataGridCambi.DataSource = SourceData
        If DataGridCambi.DataSource IsNot Nothing Then


            For Each c As DataGridViewColumn In DataGridCambi.Columns
                ' The columns exist only once DataSource is set, so each header is wrapped with a
                ' DataGridViewAutoFilterColumnHeaderCell built from the current one after binding.
                ' This gives each column its own filter list.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                ' The size is in pixels because of GraphicsUnit.Pixel, not points.
                c.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2, System.Drawing.GraphicsUnit.Pixel)
            Next


        End If
        DataGridCambi.RowTemplate.Height = 19
        Cs_close(cs, CommandTC)

        ' The grid is locked again after binding, and each column is also set read-only below.
        DataGridCambi.ReadOnly = True
        ' From here, errors are skipped. The layouts below address columns by position, up to
        ' index 10, so a result with fewer columns just leaves the missing settings undone.
        On Error Resume Next
        ' Column 0 holds the row id in the five period layouts. The CheckBox6 branch shows it
        ' again, because there it holds the project.
        DataGridCambi.Columns(0).Visible = False
        For i = 0 To DataGridCambi.Columns.Count - 1
            DataGridCambi.Columns(i).ReadOnly = True
        Next

        ' Layout for the five period tables: 0 id (hidden), 1 currency, 2 start, 3 end, 4 rate, 5
        ' label. Columns after index 5 start hidden and are shown again per table.
        If CheckBox6.CheckState <> 1 Then


            ' The CheckBox6 block is the last to overwrite VariabiliComuni.sql. So testing that
            ' box alone picks the layout that matches the query built above, even when other boxes
            ' are checked too.
            DataGridCambi.Columns(0).Visible = False
            DataGridCambi.Columns(1).Width = 40
            DataGridCambi.Columns(2).Width = 70
            DataGridCambi.Columns(3).Width = 70
            DataGridCambi.Columns(4).Width = 90
            DataGridCambi.Columns(5).Width = 200

            ' 'Iso Valuta' is the title of column 1 for every period table, although CambiDiretti
            ' fills it with the Valute description.
            DataGridCambi.Columns(1).HeaderText = "Iso Valuta"
            DataGridCambi.Columns(2).HeaderText = "From"
            DataGridCambi.Columns(3).HeaderText = "Up to"
            DataGridCambi.Columns(4).HeaderText = "Exchange rate "
            DataGridCambi.Columns(5).HeaderText = "Kind of Err "

            ' Rates are shown with four decimals, with a thousands separator.
            DataGridCambi.Columns(4).DefaultCellStyle.Format = "#,##0.0000"

            ' Indexes 2 to 4 are start, end and rate. Right alignment lines up their values.
            For i = 2 To 4
                DataGridCambi.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next

            ' For cambiInfoEuro and cambiUIC this loop finds nothing to hide. For CambiUN it hides
            ' IdValuta, IdProgetto, IdSede and TassoCalcolato.
            For i = 6 To DataGridCambi.Columns.Count - 1
                DataGridCambi.Columns(i).Visible = False
            Next
            ' In the CambiDiretti result, index 6 is the project title.
            If CheckBox4.CheckState = 1 Then
                ' When CheckBox4 and CheckBox5 are both checked, the CambiFissi query ran. In that
                ' case this line shows Dividi, which the block below shows anyway.
                DataGridCambi.Columns(6).Visible = True
            End If

            ' In the CambiFissi result, indexes 6 to 8 are Dividi, the currency (Curr) and the
            ' project title. Index 1 is the report currency, not the rate's own currency.
            If CheckBox5.CheckState = 1 Then

                DataGridCambi.Columns(6).Width = 50
                DataGridCambi.Columns(7).Width = 70
                DataGridCambi.Columns(8).Width = 150
                DataGridCambi.Columns(6).Visible = True
                DataGridCambi.Columns(7).Visible = True
                DataGridCambi.Columns(8).Visible = True

            End If


        Else

            ' Layout for the locked report rates. Column 0 is the project and stays visible here.
            ' Columns 8 to 10 (Definito, IdValuta, IdProgettoRendiconto) are hidden.
            DataGridCambi.Columns(0).Visible = True
            ' Columns 0 to 7 are, in the order of the CheckBox6 SELECT: project, currency, locked
            ' flag, report period, document date, TassoPD, InforEuro and gap.
            DataGridCambi.Columns(0).Width = 180

            DataGridCambi.Columns(1).Width = 40

            DataGridCambi.Columns(2).Width = 50
            DataGridCambi.Columns(3).Width = 50
            DataGridCambi.Columns(4).Width = 50
            DataGridCambi.Columns(5).Width = 60
            DataGridCambi.Columns(6).Width = 60
            DataGridCambi.Columns(7).Width = 60
            DataGridCambi.Columns(8).Visible = False
            DataGridCambi.Columns(9).Visible = False
            DataGridCambi.Columns(10).Visible = False

            DataGridCambi.Columns(0).HeaderText = "Progetto"
            DataGridCambi.Columns(1).HeaderText = "Curr"
            DataGridCambi.Columns(2).HeaderText = "Locked"
            DataGridCambi.Columns(3).HeaderText = "Data Rep."
            DataGridCambi.Columns(4).HeaderText = "Data Doc"
            DataGridCambi.Columns(5).HeaderText = "Tasso PD"
            DataGridCambi.Columns(6).HeaderText = "InforEuro"
            DataGridCambi.Columns(7).HeaderText = "Diff %"
            DataGridCambi.Columns(8).HeaderText = "Libero"


            For i = 0 To DataGridCambi.Columns.Count - 1
                DataGridCambi.Columns(i).ReadOnly = True
            Next

            For i = 5 To 6
                ' TassoPD and InforEuro are shown with two decimals.
                DataGridCambi.Columns(i).DefaultCellStyle.Format = "#,##0.00"
                DataGridCambi.Columns(i).Width = 60
                DataGridCambi.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            Next
            ' The loop runs once, for index 7, Scostamento.
            For i = 7 To 7
                ' The gap is shown with three decimals, matching the ROUND in the query.
                DataGridCambi.Columns(i).DefaultCellStyle.Format = "#,##0.000"
                DataGridCambi.Columns(i).Width = 60

                DataGridCambi.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next


        End If
        ' Absolute_Position counts from 1: position 1 is row index 0. A position beyond the last
        ' row raises an error that is skipped, leaving the grid unscrolled.
        If IsNt(Absolute_Position) = False Then

            ' For example, an Absolute_Position of 5 scrolls so that row index 4 is at the top,
            ' and the lines below then select that row alone.
            DataGridCambi.FirstDisplayedScrollingRowIndex = Absolute_Position - 1
            ' Binding selects the first row by default, so it is cleared before the saved row is
            ' selected. Otherwise two rows would show as selected.
            DataGridCambi.Rows(DataGridCambi.FirstDisplayedScrollingRowIndex).Selected = False
            ' With an Absolute_Position of 0, the scroll line above fails and is skipped. Rows(-1)
            ' then fails as well, so no row is left selected.
            DataGridCambi.Rows(0).Selected = False
            DataGridCambi.Rows(Absolute_Position - 1).Selected = True

        End If

        ' Exit Sub keeps the normal path from running into the errore1 handler.
        Exit Sub
' After the message and the saved query text, Resume Next continues with the line after the one
' that failed. The grid is still bound, to whatever rows dt holds at that point.
errore1:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next


    End Sub


End Class
