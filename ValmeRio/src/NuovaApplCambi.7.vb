' Rebuilds the interim exchange-rate periods of a project, and of the projects added by the union
' strings when S_Unione is set, in the tables CambiDiretti and CambiFissi. It does this by running
' a fixed sequence of SQL statements, built in the shared variable sql, over the shared connection
' cn. Each routine first inserts period rows with zero rates. It then runs UPDATEs that fill a
' missing Inizio or Fine from neighbouring rows, ledger dates or project dates, and finally
' deletes rows still lacking a start. The order matters, because most UPDATEs only touch rows that
' earlier steps left NULL. The ledger table is named by NomeContabilità.
Partial Module NuovaApplCambi
    ''' <summary>
    ''' Derives one CambiDiretti period per report date, sede of competence and currency from the
    ''' project's ledger lines, replacing whatever rows the project had before.
    ''' </summary>
    Public Sub CaricaPeriodiInterimInCambiDiretti(ByVal C_Progetto As Double)
        If IsNothing.IsNt(C_Progetto) Then Exit Sub
        ' Defaults the ledger table to PartitaDoppia when no name is set; every query below reads
        ' from this table.
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "PartitaDoppia"
        ' A failing statement shows its message and resumes at the next line, so later steps still
        ' run on whatever the earlier ones left.
        On Error GoTo ERRORI

        ' Clears the project's rows first, so the INSERT below cannot duplicate periods from an
        ' earlier run.
        sql = " Delete FROM  CambiDiretti "
        sql = sql & vbCrLf & " Where (idProgetto= " & C_Progetto
        ' The union string is appended inside the open parenthesis, extending the project filter
        ' before the bracket is closed.
        If S_Unione = True Then sql = sql & Stringa_UnioneIDProg
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' Tasso and TassoCalcolato start at 0 and Fine is not supplied, so each new period begins
        ' without a rate or an end.
        sql = " INSERT INTO CambiDiretti "
        sql = sql & vbCrLf & "            (IdProgetto"
        sql = sql & vbCrLf & "            ,Inizio"
        sql = sql & vbCrLf & "            ,IdSede"
        sql = sql & vbCrLf & "           , IdValuta"
        sql = sql & vbCrLf & "            ,Tasso"
        sql = sql & vbCrLf & "            ,TassoCalcolato"
        sql = sql & vbCrLf & "             )"
        sql = sql & vbCrLf & " Select        "
        sql = sql & vbCrLf & " PR.ID"
        sql = sql & vbCrLf & " , PD.DataReport As Inizio"
        sql = sql & vbCrLf & " , PD.IdSedeCompetenza"
        sql = sql & vbCrLf & " , PD.IdValuta"
        sql = sql & vbCrLf & " ,0 As Tasso"
        sql = sql & vbCrLf & " ,0 As TassoCalcolato"


        sql = sql & vbCrLf & "  FROM     " & NomeContabilità & " As PD   "

        sql = sql & vbCrLf & "  inner join conti on conti.idconto=PD.idconto"

        sql = sql & vbCrLf & "  INNER JOIN  progetti As PR On   PR.ID =PD.idprogettorendiconto"

        sql = sql & vbCrLf & " WHERE    "
        sql = sql & vbCrLf & " (PR.ID = " & C_Progetto

        ' The union filter refers to column IdProgetto, so it is renamed to PR.ID to match the
        ' alias used in this query.
        If S_Unione = True Then sql = sql & Replace(Stringa_UnioneIDProg, "IdProgetto", " PR.ID ")


        sql = sql & vbCrLf & ")"
        ' Only currencies with an id above 1001 produce periods.
        sql = sql & vbCrLf & "  AND (idValuta > 1001  ) "

        ' Restricts to accounts of mastro 3 whose group code starts with C.IV, and to entries
        ' whose Definito is 1 or -1.
        sql = sql & vbCrLf & "  AND (conti.IdMastro = 3) AND (conti.idgruppi LIKE N'C.IV%')"

        sql = sql & vbCrLf & "  AND (Definito =1 or definito=-1)"
        ' The line's transaction, in the same sede, must also touch one of the accounts returned
        ' by these helper functions, whose ids are spliced into the SQL text.
        sql = sql & vbCrLf & "  AND (EXISTS"
        sql = sql & vbCrLf & "              (SELECT NumeroTransazione FROM  " & NomeContabilità & " AS BB "
        sql = sql & vbCrLf & "                WHERE"
        sql = sql & vbCrLf & "                (BB.NumeroTransazione = PD.NumeroTransazione"
        sql = sql & vbCrLf & "                    and BB.idsede = PD.idsede)"
        sql = sql & vbCrLf & "                AND ( BB.idconto = " & F_ContoTransfers()
        sql = sql & vbCrLf & "                       OR BB.idconto = " & F_ContoInvii()
        sql = sql & vbCrLf & "                       OR BB.idconto = " & F_DareIntroitiDonor()
        sql = sql & vbCrLf & "                       OR BB.idconto = " & F_DareIntroitiDonor()
        sql = sql & vbCrLf & "                       OR BB.idconto = " & F_ProgettiDebiti_V_Ong()
        sql = sql & vbCrLf & "                       OR BB.idconto = " & Id_ContoIntroiti() & " )"
        sql = sql & vbCrLf & "        ))  "


        ' Transactions involving the opening or closing accounts are excluded, so those entries
        ' open no period.
        sql = sql & vbCrLf & "   and (NOT EXISTS"
        sql = sql & vbCrLf & "            (SELECT NumeroTransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "                               WHERE"
        sql = sql & vbCrLf & "                              (B.NumeroTransazione = PD.NumeroTransazione"
        sql = sql & vbCrLf & "                              and B.idsede = PD.idsede)"
        sql = sql & vbCrLf & "                              and ("
        sql = sql & vbCrLf & "                              b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & "                              or"
        sql = sql & vbCrLf & "                              b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "      )      ))  "

        ' Grouping collapses several ledger lines with the same project, report date, sede and
        ' currency into a single period row.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " PR.ID"
        sql = sql & vbCrLf & " , PD.DataReport"
        sql = sql & vbCrLf & " , PD.IdSedeCompetenza"
        sql = sql & vbCrLf & " , PD.IdValuta"

        cn.Execute(sql)


        ' Each open row ends one day before the next later Inizio for the same currency and
        ' project. For example, starts D1 and D2 give the D1 row Fine = D2 minus one day. The
        ' latest row finds no later start, so the subquery returns NULL and its Fine stays NULL
        ' for the next steps.
        sql = " UPDATE      cambiDiretti "
        sql = sql & vbCrLf & " SET Fine = "
        sql = sql & vbCrLf & " DATEADD(Day,-1,"
        sql = sql & vbCrLf & "              (Select MIN(Inizio) from cambiDiretti C "
        sql = sql & vbCrLf & "                  where Inizio > cambiDiretti.inizio "
        sql = sql & vbCrLf & "                          and idValuta= cambiDiretti.idValuta "
        sql = sql & vbCrLf & "                          and idprogetto =cambiDiretti.IdProgetto ) "
        sql = sql & vbCrLf & "                  ) "
        sql = sql & vbCrLf & " Where  (idprogetto = " & C_Progetto

        If S_Unione = True Then sql = sql & Stringa_UnioneIDProg
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " And Fine Is NULL"
        cn.Execute(sql)

        'UPDATE IDaTE su Cambi Diretti
        sql = " UPDATE      cambiDiretti "
        sql = sql & vbCrLf & " Set Fine = "
        sql = sql & vbCrLf & " (Select Max(DataReport) from " & NomeContabilità & "   "
        sql = sql & vbCrLf & "  WHERE  (idprogettorendiconto = " & C_Progetto

        If S_Unione = True Then sql = sql & Stringa_Unione

        sql = sql & vbCrLf & ")) "

        sql = sql & vbCrLf & " Where inizio = (Select Max(inizio) from cambiDiretti C where idprogetto=cambiDiretti.idprogetto And idValuta = cambiDiretti.idValuta) "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione = True Then sql = sql & Stringa_UnioneIDProg
        sql = sql & vbCrLf & ")"

        sql = sql & vbCrLf & "AND NOT (Select Max(DataReport) from " & NomeContabilità & "   "
        sql = sql & vbCrLf & "  WHERE  (idprogettorendiconto = " & C_Progetto

        If S_Unione = True Then sql = sql & Stringa_Unione

        sql = sql & vbCrLf & ")) IS NULL"
        sql = sql & vbCrLf & " AND Fine IS NULL"

        cn.Execute(sql)

        ' Any period still open ends at the latest extension date (IdDateProroga) among the
        ' selected projects.
        sql = " UPDATE      cambidiretti "
        sql = sql & vbCrLf & " SET Fine = "
        sql = sql & vbCrLf & " (SELECT Max(IdDateProroga) from Progetti  "
        sql = sql & vbCrLf & "          WHERE  (id = " & C_Progetto

        If S_Unione = True Then sql = sql & Stringa_UnioneID

        sql = sql & vbCrLf & ") )"
        sql = sql & vbCrLf & " Where FINE IS NULL "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione = True Then sql = sql & Stringa_UnioneIDProg
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        ' Rows whose Inizio came out NULL, for example from ledger lines without a DataReport, are
        ' dropped.
        sql = " DELETE FROM cambiDiretti WHERE Inizio is NULL  "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione = True Then sql = sql & Stringa_UnioneIDProg
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        Exit Sub
ERRORI:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Adds CambiFissi periods for each report date of the project up to its extension date, one
    ''' per local currency of the project's sede. Each period runs from the day after the previous
    ''' report date to the current one. Existing rows are kept; the NOT EXISTS test below decides
    ''' which dates are new.
    ''' </summary>
    Public Sub CaricaPeriodiInterimInCambiFissi(ByVal C_Progetto As Double, ByVal C_Valuta As Double)

        If IsNothing.IsNt(C_Progetto) Then Exit Sub
        If IsNothing.IsNt(C_Valuta) Then Exit Sub
        ' Defaults the ledger table to PartitaDoppia, as in the routine above.
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "PartitaDoppia"

        sql = " INSERT INTO CambiFissi"
        sql = sql & vbCrLf & "            (IdProgetto"
        sql = sql & vbCrLf & "            ,Inizio"
        sql = sql & vbCrLf & "            ,Fine"
        sql = sql & vbCrLf & "            ,IdSede"
        sql = sql & vbCrLf & "           , IdValuta"
        sql = sql & vbCrLf & "           , IdValutaReport"
        sql = sql & vbCrLf & "            ,Tasso"
        sql = sql & vbCrLf & "            ,TassoCalcolato"
        sql = sql & vbCrLf & "            ,Dividi"
        sql = sql & vbCrLf & "             )"
        sql = sql & vbCrLf & " SELECT        "
        sql = sql & vbCrLf & " DR.ID"
        ' Inizio is the day after the previous report date of the same project. The first report
        ' date has no predecessor, so its Inizio is NULL and is filled later.
        sql = sql & vbCrLf & " , DATEADD(Day,1,(Select Max(idData) FROM datereport AS DR1 where Id=DR.ID and IdData < Dr.IdData))"
        sql = sql & vbCrLf & " , DR.IdData AS Fine"
        sql = sql & vbCrLf & " , PR.IdSede"
        sql = sql & vbCrLf & " , VL.Id AS IdValuta"


        If IsNothing.IsNt(C_Valuta) Then
            sql = sql & vbCrLf & " , PR.IdValutaReport "
        Else
            ' The report currency is written into every inserted row as the literal value of
            ' C_Valuta.
            sql = sql & vbCrLf & " ,   " & C_Valuta
        End If


        sql = sql & vbCrLf & " ,0 As Tasso"
        sql = sql & vbCrLf & " ,0 as TassoCalcolato"
        sql = sql & vbCrLf & " ,1 As Dividi"
        sql = sql & vbCrLf & " FROM  datereport AS DR "
        ' The ledger join only requires the project to have ledger lines. GROUP BY collapses the
        ' repeated matches to one row per date, sede and local currency.
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS PD ON DR.ID = PD.idprogettorendiconto "
        sql = sql & vbCrLf & " INNER JOIN  progetti AS PR ON DR.ID = PR.ID AND DR.IdData <= PR.IdDateProroga"
        sql = sql & vbCrLf & " INNER JOIN  valuteLoco AS VL ON PR.IdSede = VL.IdSede"
        ' Only dates whose KindOfReport is Report define period ends.
        sql = sql & vbCrLf & " WHERE        (DR.KindOfReport LIKE N'Report')"
        ' A report date is skipped when CambiFissi already holds a period for the same project,
        ' local currency and report currency that ends on or after that date, or on or after the
        ' extension date. As a result, repeated calls only add later periods.
        sql = sql & vbCrLf & " AND NOT Exists "
        sql = sql & vbCrLf & "              (SELECT Fine from CambiFissi"
        sql = sql & vbCrLf & "                   where (Fine >= DR.IdData OR Fine >=PR.IdDateProroga) "

        If IsNothing.IsNt(C_Valuta) Then
            sql = sql & vbCrLf & "                   and IdValutaReport = PR.IdValutaReport  "
        Else
            sql = sql & vbCrLf & "                   and IdValutaReport = " & C_Valuta
        End If

        sql = sql & vbCrLf & "                   and IdProgetto = DR.ID AND IdValuta = VL.Id )"

        sql = sql & vbCrLf & " AND (PR.ID = " & C_Progetto
        If S_Unione = True Then sql = sql & Replace(Stringa_UnioneIDProg, " IdProgetto ", " PR.ID ")
        sql = sql & vbCrLf & ")"

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " DR.ID"
        sql = sql & vbCrLf & " , DR.IdData"
        sql = sql & vbCrLf & " , PR.IdSede"
        sql = sql & vbCrLf & " , VL.Id "

        If IsNothing.IsNt(C_Valuta) = False Then
            sql = sql & vbCrLf & " , PR.IdValutaReport "
        End If

        cn.Execute(sql)



        ' The first period, left without an Inizio, takes the earliest start date among the
        ' selected projects.
        sql = " UPDATE      CambiFissi "
        sql = sql & vbCrLf & " SET Inizio = "
        sql = sql & vbCrLf & " (Select Min(IdDatestart) from Progetti  "
        sql = sql & vbCrLf & "          WHERE  (id = " & C_Progetto
        If S_Unione = True Then sql = sql & Stringa_UnioneID
        sql = sql & vbCrLf & ") )"
        sql = sql & vbCrLf & " Where inizio IS NULL "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione = True Then sql = sql & Stringa_UnioneIDProg
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)


        ' The earliest period of each currency is then moved to the first ledger transaction date.
        ' This is skipped when its start falls on day 31 or when the project has no transactions.
        sql = " UPDATE      CambiFissi "
        sql = sql & vbCrLf & " SET INIzio = "
        sql = sql & vbCrLf & " (Select Min(DataTransazione) from " & NomeContabilità & "  "
        sql = sql & vbCrLf & "          WHERE  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql = sql & Stringa_Unione
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " Where inizio = (Select Min(inizio) from CambiFissi C where idprogetto=CambiFissi.idprogetto And idValuta = CambiFissi.idValuta) "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione = True Then sql = sql & Stringa_UnioneIDProg
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " And Not Day(Inizio) = 31"
        sql = sql & vbCrLf & " and NOT (Select Min(DataTransazione) from " & NomeContabilità & "  "
        sql = sql & vbCrLf & "          WHERE  (idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then sql = sql & Stringa_Unione
        sql = sql & vbCrLf & ")) IS NULL"
        cn.Execute(sql)


        ' The latest period of each currency is extended to the last transaction date when that
        ' date is on or after its current Fine. If either value is NULL, the test is not true and
        ' the row is left alone.
        sql = " UPDATE      CambiFissi "
        sql = sql & vbCrLf & " Set Fine = "
        sql = sql & vbCrLf & " (Select Max(DataTransazione) from " & NomeContabilità & "   where (idProgettorendiconto  = " & C_Progetto
        If S_Unione = True Then sql = sql & Stringa_Unione
        sql = sql & vbCrLf & "   )"
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " Where inizio = (Select Max(inizio) from CambiFissi C where idprogetto=CambiFissi.idprogetto And idValuta = CambiFissi.idValuta) "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione = True Then sql = sql & Stringa_UnioneIDProg
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " AND NOT  (Select Max(DataTransazione) from " & NomeContabilità & "   where (idProgettorendiconto  = " & C_Progetto
        If S_Unione = True Then sql = sql & Stringa_Unione
        sql = sql & vbCrLf & "   )"
        sql = sql & vbCrLf & " ) < Fine "
        cn.Execute(sql)



        ' Periods still without a Fine take the latest extension date of the selected projects.
        sql = " UPDATE      CambiFissi "
        sql = sql & vbCrLf & " SET Fine = "
        sql = sql & vbCrLf & " (SELECT Max(IdDateProroga) from Progetti  "
        sql = sql & vbCrLf & "          WHERE  (id = " & C_Progetto
        If S_Unione = True Then sql = sql & Stringa_UnioneID
        sql = sql & vbCrLf & ") )"
        sql = sql & vbCrLf & " Where FINE IS NULL "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione = True Then sql = sql & Stringa_UnioneIDProg
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)




        ' When the report currency is not 1001, rows whose local currency equals the report
        ' currency get IdValuta 1001.
        If C_Valuta <> 1001 Then

            sql = " UPDATE      CambiFissi "
            sql = sql & vbCrLf & " SET IdValuta = 1001"
            sql = sql & vbCrLf & " Where IdValutaReport = " & C_Valuta
            sql = sql & vbCrLf & " AND IdValuta  = " & C_Valuta
            sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
            If S_Unione = True Then sql = sql & Stringa_UnioneIDProg
            sql = sql & vbCrLf & ")"
        End If

        cn.Execute(sql)


        ' Rows whose Inizio is still NULL are removed.
        sql = " DELETE FROM  CambiFissi WHERE Inizio is NULL  "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione = True Then sql = sql & Stringa_UnioneIDProg
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        'DETERMINAZIONE DELLA DIvisione
        sql = "  UPDATE CambiFissi Set Dividi =1"
        sql = sql & vbCrLf & " WHERE (Dividi IS NULL)  "
        cn.Execute(sql)
        Exit Sub

        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
