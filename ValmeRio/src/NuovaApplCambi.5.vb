' Builds the exchange-rate periods for one project, plus the other projects that the union clauses
' pull in when S_Unione is set, in the cambi table. Two INSERT…SELECT statements add one row per
' reporting date and currency, starting the day after the previous report. A series of UPDATEs
' then fills or stretches period starts and ends from project dates and transaction dates, and a
' DELETE drops rows that still have no start. A final UPDATE sets each period's computed rate as
' an average from a daily-rate table. The steps run in a fixed order, each relying on the previous
' ones.
Partial Module NuovaApplCambi

    Public Sub CaricaPeriodiInterimInCambi(ByVal C_Progetto As Double)


        ' A NaN or empty project id is treated as nothing to do.
        If IsNt(C_Progetto) Then Exit Sub

        ' The accounting table name is spliced straight into every query below, so it must name a
        ' table with idprogettorendiconto, IdValuta and DataTransazione columns.
        If IsNt(NomeContabilità) Then
            NomeContabilità = "PartitaDoppia"
        End If

        ' First pass: the currencies tied to the project's site through valuteLoco.
        sql = " INSERT INTO cambi"
        sql = sql & vbCrLf & "            (IdProgetto"
        sql = sql & vbCrLf & "            ,Inizio"
        sql = sql & vbCrLf & "            ,Fine"
        sql = sql & vbCrLf & "            ,IdSede"
        sql = sql & vbCrLf & "           , IdValuta"
        sql = sql & vbCrLf & "            ,Tasso"
        sql = sql & vbCrLf & "            ,TassoCalcolato"
        sql = sql & vbCrLf & "             )"
        sql = sql & vbCrLf & " SELECT        "
        sql = sql & vbCrLf & " DR.ID"
        ' A period starts the day after the previous report date of the same project. For reports
        ' on 2020-06-30 and 2020-12-31, the second row gets Inizio 2020-07-01 and Fine 2020-12-31.
        ' The first report has no predecessor, so its Inizio is NULL until the update that
        ' follows.
        sql = sql & vbCrLf & " , DATEADD(Day,1,(Select Max(idData) FROM datereport AS DR1 where Id=DR.ID and IdData < Dr.IdData))"
        sql = sql & vbCrLf & " , DR.IdData AS Fine"
        sql = sql & vbCrLf & " , PR.IdSede"
        sql = sql & vbCrLf & " , VL.Id AS IdValuta"
        sql = sql & vbCrLf & " ,0 As Tasso"
        sql = sql & vbCrLf & " ,0 as TassoCalcolato"
        sql = sql & vbCrLf & " FROM  datereport AS DR "
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS PD ON DR.ID = PD.idprogettorendiconto "
        ' Report dates after the project's extension date are left out.
        sql = sql & vbCrLf & " INNER JOIN  progetti AS PR ON DR.ID = PR.ID AND DR.IdData <= PR.IdDateProroga"
        sql = sql & vbCrLf & " INNER JOIN  valuteLoco AS VL ON PR.IdSede = VL.IdSede"
        sql = sql & vbCrLf & " WHERE        (DR.KindOfReport LIKE N'Report')"
        ' A date is skipped when the project and currency already have a period ending on or after
        ' it. On repeated runs, this means only newer report dates are added.
        sql = sql & vbCrLf & " AND NOT Exists "
        sql = sql & vbCrLf & "              (SELECT Fine from Cambi"
        sql = sql & vbCrLf & "                   where (Fine >= DR.IdData OR Fine >=PR.IdDateProroga) "
        sql = sql & vbCrLf & "                   and IdProgetto = DR.ID AND IdValuta = VL.Id )"
        sql = sql & vbCrLf & " AND (PR.ID = " & C_Progetto
        ' The shared union clause is rewritten from IdProgetto to the PR alias used in this query.
        If S_Unione Then sql = sql & Replace(Stringa_UnioneIDProg, " IdProgetto ", " PR.ID ")
        sql = sql & vbCrLf & ")"
        ' The join to the accounting table yields one row per entry, and grouping collapses those
        ' to one row per project, date, site and currency.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " DR.ID"
        sql = sql & vbCrLf & " , DR.IdData"
        sql = sql & vbCrLf & " , PR.IdSede"
        sql = sql & vbCrLf & " , VL.Id "

        cn.Execute(sql)

        ' Second pass: same periods, but for the currencies that actually appear in the accounting
        ' entries.
        sql = " INSERT INTO cambi"
        sql = sql & vbCrLf & "            (IdProgetto"
        sql = sql & vbCrLf & "            ,Inizio"
        sql = sql & vbCrLf & "            ,Fine"
        sql = sql & vbCrLf & "            ,IdSede"
        sql = sql & vbCrLf & "           , IdValuta"
        sql = sql & vbCrLf & "            ,Tasso"
        sql = sql & vbCrLf & "            ,TassoCalcolato"
        sql = sql & vbCrLf & "             )"
        sql = sql & vbCrLf & " SELECT        "
        sql = sql & vbCrLf & " DR.ID"
        sql = sql & vbCrLf & " , DATEADD(Day,1,(Select Max(idData) FROM datereport AS DR1 where Id=DR.ID and IdData < Dr.IdData))"
        sql = sql & vbCrLf & " , DR.IdData AS Fine"
        sql = sql & vbCrLf & " , PR.IdSede"
        sql = sql & vbCrLf & " , VL.Id AS IdValuta"
        sql = sql & vbCrLf & " ,0 As Tasso"
        sql = sql & vbCrLf & " ,0 as TassoCalcolato"
        sql = sql & vbCrLf & " FROM  datereport AS DR "
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS PD ON DR.ID = PD.idprogettorendiconto "
        sql = sql & vbCrLf & " INNER JOIN  progetti AS PR ON DR.ID = PR.ID AND DR.IdData <= PR.IdDateProroga"
        sql = sql & vbCrLf & " INNER JOIN  valute AS VL ON PD.IdValuta = VL.Id "
        sql = sql & vbCrLf & " WHERE        (DR.KindOfReport LIKE N'Report')"
        sql = sql & vbCrLf & " AND NOT Exists "
        sql = sql & vbCrLf & "              (SELECT Fine from Cambi"
        sql = sql & vbCrLf & "                   where (Fine >= DR.IdData OR Fine >=PR.IdDateProroga) "
        sql = sql & vbCrLf & "                   and IdProgetto = DR.ID AND IdValuta = VL.Id )"
        sql = sql & vbCrLf & " AND (PR.ID = " & C_Progetto
        If S_Unione Then sql = sql & Replace(Stringa_UnioneIDProg, " IdProgetto ", " PR.ID ")
        sql = sql & vbCrLf & ")"
        ' Currency 1001 is kept out of this pass.
        sql = sql & vbCrLf & " AND NOT (VL.Id = 1001)"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " DR.ID"
        sql = sql & vbCrLf & " , DR.IdData"
        sql = sql & vbCrLf & " , PR.IdSede"
        sql = sql & vbCrLf & " , VL.Id "

        cn.Execute(sql)


        ' Open starts, which belong to the first report of each project, take the earliest project
        ' start date among the selected projects.
        sql = " UPDATE      cambi "
        sql = sql & vbCrLf & " SET Inizio = "
        sql = sql & vbCrLf & " (Select Min(IdDatestart) from Progetti  "
        sql = sql & vbCrLf & "          WHERE  (id = " & C_Progetto
        If S_Unione Then sql = sql & Stringa_UnioneID
        sql = sql & vbCrLf & ") )"
        sql = sql & vbCrLf & " Where inizio IS NULL "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione Then sql = sql & Stringa_UnioneIDProg
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        ' The earliest period of each project and currency is moved to the first transaction date.
        ' Starts falling on the 31st are left unchanged, and so are projects with no transactions,
        ' so a NULL start is never written here.
        sql = " UPDATE      cambi "
        sql = sql & vbCrLf & " SET INIzio = "
        sql = sql & vbCrLf & " (Select Min(DataTransazione) from " & NomeContabilità & "  "
        sql = sql & vbCrLf & "          WHERE  (idprogettorendiconto = " & C_Progetto
        If S_Unione Then sql = sql & Stringa_Unione
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " Where inizio = (Select Min(inizio) from cambi C where idprogetto=Cambi.idprogetto And idValuta = Cambi.idValuta) "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione Then sql = sql & Stringa_UnioneIDProg
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " And Not Day(Inizio) = 31"
        sql = sql & vbCrLf & " and NOT (Select Min(DataTransazione) from " & NomeContabilità & "  "
        sql = sql & vbCrLf & "          WHERE  (idprogettorendiconto = " & C_Progetto
        If S_Unione Then sql = sql & Stringa_Unione
        sql = sql & vbCrLf & ")) IS NULL"


        cn.Execute(sql)

        ' The latest period of each project and currency gets the last transaction date as its
        ' end.
        sql = " UPDATE      cambi "
        sql = sql & vbCrLf & " Set Fine = "
        sql = sql & vbCrLf & " (Select Max(DataTransazione) from " & NomeContabilità & "   where (idProgettorendiconto  = " & C_Progetto
        If S_Unione Then sql = sql & Stringa_Unione
        sql = sql & vbCrLf & "   )"
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " Where inizio = (Select Max(inizio) from cambi C where idprogetto=Cambi.idprogetto And idValuta = Cambi.idValuta) "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione Then sql = sql & Stringa_UnioneIDProg
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " And Not Day(Inizio) = 31"
        sql = sql & vbCrLf & " AND NOT  (Select Max(DataTransazione) from " & NomeContabilità & "   where (idProgettorendiconto  = " & C_Progetto
        If S_Unione Then sql = sql & Stringa_Unione
        sql = sql & vbCrLf & "   )"
        ' NOT applies to the whole comparison, so the end changes only when the last transaction
        ' falls on or after the current Fine. A NULL maximum makes the test unknown, and the row
        ' is left alone.
        sql = sql & vbCrLf & " ) < Fine "


        cn.Execute(sql)

        ' Any end still NULL takes the latest extension date among the selected projects.
        sql = " UPDATE      cambi "
        sql = sql & vbCrLf & " SET Fine = "
        sql = sql & vbCrLf & " (SELECT Max(IdDateProroga) from Progetti  "
        sql = sql & vbCrLf & "          WHERE  (id = " & C_Progetto
        If S_Unione Then sql = sql & Stringa_UnioneID
        sql = sql & vbCrLf & ") )"
        sql = sql & vbCrLf & " Where FINE IS NULL "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione Then sql = sql & Stringa_UnioneIDProg
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        ' Rows whose start could not be set, for example when the projects have no start date, are
        ' removed before rates are computed.
        sql = " DELETE FROM  cambi WHERE Inizio is NULL  "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione Then sql = sql & Stringa_UnioneIDProg
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        ' The rate is the mean of the daily rates whose date lies within the period, excluding
        ' dates on the 31st. It is matched on the ISO code held in valute.descrizione. With no
        ' matching days, AVG gives NULL.
        sql = "  UPDATE CAMBI Set TassoCalcolato="
        sql = sql & vbCrLf & " (Select "
        sql = sql & vbCrLf & " AVG(Tasso) As Expr1"
        ' F_UsaUic decides which daily-rate table supplies the averages.
        If ValutaIdeale.F_UsaUic() Then
            sql = sql & vbCrLf & " FROM       CambiUIC"
        Else
            sql = sql & vbCrLf & " FROM       CambiInfoEuro"
        End If
        sql = sql & vbCrLf & " WHERE        "
        sql = sql & vbCrLf & " (Inizio BETWEEN Cambi.inizio And Cambi.Fine)"
        sql = sql & vbCrLf & " And Not Day(Inizio) = 31"
        sql = sql & vbCrLf & " And IsoValuta = (Select descrizione from valute where id=Cambi.idValuta)"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE (idprogetto = " & C_Progetto
        If S_Unione Then sql = sql & Stringa_UnioneIDProg
        sql = sql & vbCrLf & ")"
        ' Only rates that are unset or zero are recomputed, so rates already stored are kept.
        sql = sql & vbCrLf & " And (TassoCalcolato Is NULL Or TassoCalcolato =0)"

        cn.Execute(sql)
        ' Exit Sub stops execution before it reaches the error label below.
        Exit Sub

' The handler shows the error text, and Resume Next continues at the statement after the one that
' failed.
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Module
