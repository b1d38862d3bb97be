' Builds a per-workstation exchange-rate table for reports, CambiaDirettoReport suffixed with
' NomePc, from several rate sources, all with one long SQL batch. It first widens the caller's
' period to cover every ledger date posted after Id_DataBilancio. It then fills the table in
' stages: it copies direct rates, adds fixed rates for IdWhat 7 projects and adds CambiUN rates
' for IdWhat 5 projects in four mutually exclusive currency cases. Later UPDATEs set TassoBase and
' the Dividi flag by project type, and DELETEs drop rows without matching postings and rows
' covered by another row. Each statement relies on the ones before it, so their order matters.
Imports ADODB

Partial Module NuovaApplCambi
    ''' <summary>
    ''' InizioPeriodo and FinePeriodo are strings that are only ever widened, never narrowed;
    ''' because they are passed ByVal, the widened values stay local. C_sede filters by site
    ''' whenever IsNt rejects it, and it is used on the ledger's IdSedeCompetenza in most statements
    ''' but on the project's IdSede for IdWhat 7 rows.
    ''' </summary>
    Public Sub CaricaTassiReportATutti(InizioPeriodo As String, FinePeriodo As String, C_sede As Double)
        ' NomeContabilità is spliced in as the ledger table name in the four IdWhat 5 inserts
        ' below, so a value that IsNt rejects is replaced by "PartitaDoppia" first. The date-range
        ' query and the orphan deletes name Partitadoppia directly and ignore this setting.
        If IsNt(NomeContabilità) Then
            NomeContabilità = "PartitaDoppia"
        End If

        ' Any failing statement jumps to Errore, which reports it and then resumes with the
        ' statement after the one that failed, so the rest of the batch still runs.
        On Error GoTo Errore

        ' Finesp is reused as a scratch holder for each minimum and maximum date read back from
        ' the range query.
        Dim Finesp As DateTime = Id_DataEsercizio
        Dim inizio As DateTime = Id_DataEsercizio
        Dim FineEs As DateTime = DateSerial(Year(inizio), 12, 31)
        '---------Copio i cambi
        sql = "SELECT "
        sql += vbCrLf & " Min(dataTransazione) as MinDataBil"
        sql += vbCrLf & ", Min(dataReport) AS MinDataReport"
        sql += vbCrLf & ", Min(DataFattura) as MinDataDoc"
        sql += vbCrLf & ",Max(dataTransazione) as DataBil"
        sql += vbCrLf & ", Max(dataReport) AS DataReport"
        sql += vbCrLf & ", Max(DataFattura) as DataDoc "
        sql += vbCrLf & "FROM Partitadoppia"
        sql &= vbCrLf & "WHERE DataTransazione > " & StringaData(Id_DataBilancio)

        ' The site filter is added only when C_sede is set, so without it the range spans every
        ' site.
        If Not (IsNt(C_sede)) Then
            sql &= vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If

        With rrcd1
            ' The aggregate always returns exactly one row, so the fields are read without an EOF
            ' check; with no matching postings every field is DBNull.
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Each DBNull minimum falls back to the current InizioPeriodo, which leaves it
            ' unchanged; otherwise the earlier of the two wins. The comparison mixes a DateTime
            ' with a string and relies on implicit conversion.
            Finesp = If(IsDBNull(.Fields("MinDataBil").Value), InizioPeriodo, .Fields("MinDataBil").Value)
            If Finesp < InizioPeriodo Then
                InizioPeriodo = Finesp
            End If
            Finesp = If(IsDBNull(.Fields("MinDataReport").Value), InizioPeriodo, .Fields("MinDataReport").Value)
            If Finesp < InizioPeriodo Then
                InizioPeriodo = Finesp
            End If
            Finesp = If(IsDBNull(.Fields("MinDataDoc").Value), InizioPeriodo, .Fields("MinDataDoc").Value)
            If Finesp < InizioPeriodo Then
                InizioPeriodo = Finesp
            End If
            ' The start is moved back to the first day of its month, so a minimum falling on the
            ' 17th becomes the 1st of that month. This lets monthly rate rows whose Inizio is the
            ' 1st pass the "inizio between" filters. The end is not rounded.
            InizioPeriodo = DateSerial(Year(CDate(InizioPeriodo)), Month(CDate(InizioPeriodo)), 1)
            ' The three maxima push FinePeriodo forward in the same way, and a DBNull keeps the
            ' current value.
            Finesp = If(IsDBNull(.Fields("DataBil").Value), FinePeriodo, .Fields("DataBil").Value)
            If Finesp > FinePeriodo Then
                FinePeriodo = Finesp
            End If
            Finesp = If(IsDBNull(.Fields("DataReport").Value), FinePeriodo, .Fields("DataReport").Value)
            If Finesp > FinePeriodo Then
                FinePeriodo = Finesp
            End If
            Finesp = If(IsDBNull(.Fields("DataDoc").Value), FinePeriodo, .Fields("DataDoc").Value)
            If Finesp > FinePeriodo Then
                FinePeriodo = Finesp
            End If

            ' The recordset is closed before the executes that follow, which need no open cursor.
            .Close()
        End With

        ' Stage 1 copies every direct-rate row of projects whose IdWhat is neither 5 nor 7.
        ' TassoBase starts at 1, and later steps may overwrite it.
        sql = "Insert INTO CambiaDirettoReport" & NomePc
        sql &= vbCrLf & "            (IdProgetto"
        sql &= vbCrLf & "            ,IdSede "
        sql &= vbCrLf & "            ,Inizio"
        sql &= vbCrLf & "            ,Fine"
        sql &= vbCrLf & "            ,IsoValuta"
        sql &= vbCrLf & "            ,IsoValutaR"
        sql &= vbCrLf & "            ,IdValuta"
        sql &= vbCrLf & "            ,IdValutaR"
        sql &= vbCrLf & "            ,Tasso"
        sql &= vbCrLf & "            ,TassoBase"
        sql &= vbCrLf & "            ,Dividi)"
        sql &= vbCrLf & "  SELECT       "
        sql &= vbCrLf & "            IdProgetto"
        sql &= vbCrLf & "            ,IdSede "
        sql &= vbCrLf & "            ,Inizio"
        sql &= vbCrLf & "            ,Fine"
        sql &= vbCrLf & "            ,IsoValuta"
        sql &= vbCrLf & "            ,IsoValutaR"
        sql &= vbCrLf & "            ,IdValuta"
        sql &= vbCrLf & "            ,IdValutaR"
        sql &= vbCrLf & "            ,Tasso"
        sql &= vbCrLf & "            ,1"
        sql &= vbCrLf & "            ,Dividi"
        sql &= vbCrLf & " FROM CambiaDiretto" & NomePc
        sql &= vbCrLf & " WHERE "
        ' A project missing from Progetti also fails this EXISTS, so its rates are not copied.
        sql &= vbCrLf & " Exists( SELECT Id FROM Progetti PR where id=CambiaDiretto" & NomePc & ".IdProgetto and NOT (IdWhat = 5 Or IdWhat=7))"
        cn.Execute(sql)

        ' This UPDATE has no outer WHERE, so it rewrites IdValutaR on every row now in the table
        ' with the project's report currency. It runs before any IdWhat 5 or 7 rows are inserted,
        ' so those later rows keep the IdValutaR they are inserted with.
        sql = "UPDATE CambiaDirettoReport" & NomePc
        sql &= vbCrLf & " SET  IdValutaR ="
        sql &= vbCrLf & "  ( SELECT IdValutaReport FROM Progetti PR "
        sql &= vbCrLf & "    where id=CambiaDirettoReport" & NomePc & ".IdProgetto "
        sql &= vbCrLf & "    and NOT (IdWhat = 5 Or IdWhat=7)"
        sql &= vbCrLf & "    )"
        cn.Execute(sql)

        ' The report currency's Descrizione from Valute is written into IsoValutaR so that later
        ' steps can compare currencies as text.
        sql = "UPDATE CambiaDirettoReport" & NomePc
        sql &= vbCrLf & " SET IsoValutaR = (SELECT Descrizione from Valute WHERE Id = CambiaDirettoReport" & NomePc & ".IdValutaR)"
        sql &= vbCrLf & " WHERE  Exists"
        sql &= vbCrLf & "    ( SELECT Id FROM Progetti PR where id=CambiaDirettoReport" & NomePc & ".IdProgetto "
        sql &= vbCrLf & "    and NOT (IdWhat = 5 Or IdWhat=7)"
        sql &= vbCrLf & "    )"
        cn.Execute(sql)

        ' Where a row's currency already equals its report currency and the project's report
        ' currency is not Id 1001, the row is rewritten to Id 1001, 'Euro' and Tasso 1.
        sql = "UPDATE CambiaDirettoReport" & NomePc
        sql &= vbCrLf & " SET IsoValuta = 'Euro', IdValuta = 1001, Tasso =1"
        sql &= vbCrLf & " WHERE  Exists"
        sql &= vbCrLf & "    ( SELECT Id FROM Progetti PR where id=CambiaDirettoReport" & NomePc & ".IdProgetto "
        sql &= vbCrLf & "    and NOT (IdWhat = 5 Or IdWhat=7)"
        sql &= vbCrLf & "    and NOT (IdValutaReport = 1001)"
        sql &= vbCrLf & "    )"
        sql &= vbCrLf & " AND IsoValuta= IsovalutaR"
        sql &= vbCrLf & " AND IsoValuta= (SELECT Descrizione from Valute WHERE Id = CambiaDirettoReport" & NomePc & ".IdValutaR)"

        cn.Execute(sql)

        ' Rows whose interval is inverted cannot cover any date, so they are removed before new
        ' rows are added. This statement goes through EseguiSqlComm, not the direct execute used
        ' elsewhere.
        sql = "Delete FROM CambiaDirettoReport" & NomePc & " WHERE Fine < Inizio"
        EseguiSqlComm(sql)


        ' Stage 2 adds fixed rates from CambiFissi for IdWhat 7 projects whose Inizio falls in the
        ' widened period and whose report currency is not Id 1001. Both currency descriptions come
        ' from joins with Valute.
        sql = " INSERT INTO  CambiaDirettoReport" & NomePc & ""
        sql &= vbCrLf & "            (IdProgetto"
        sql &= vbCrLf & "            ,Inizio"
        sql &= vbCrLf & "            ,Fine"
        sql &= vbCrLf & "            ,IsoValuta"
        sql &= vbCrLf & "            ,IsoValutaR"
        sql &= vbCrLf & "            ,IdValuta"
        sql &= vbCrLf & "            ,IdValutaR"
        sql &= vbCrLf & "            ,Tasso"
        sql &= vbCrLf & "            ,TassoBase"
        sql &= vbCrLf & "            ,Dividi)"
        sql &= vbCrLf & "  SELECT       "
        sql &= vbCrLf & "  CIE.IdProgetto"
        sql &= vbCrLf & " , CIE.Inizio"
        sql &= vbCrLf & " , CIE.Fine"
        sql &= vbCrLf & " , V1.Descrizione"
        sql &= vbCrLf & " , V2.Descrizione"
        sql &= vbCrLf & " , CIE.IdValuta"
        sql &= vbCrLf & " , CIE.IdValutaReport"
        sql &= vbCrLf & " , CIE.Tasso"
        sql &= vbCrLf & " , 1"
        sql &= vbCrLf & " , Dividi"
        sql &= vbCrLf & " FROM "
        sql &= vbCrLf & " CambiFissi   AS CIE "
        sql &= vbCrLf & " INNER JOIN   valute AS V1 ON CIE.IdValuta = V1.Id "
        sql &= vbCrLf & " INNER JOIN   valute AS V2 ON CIE.IdValutaReport = V2.Id "
        sql &= vbCrLf & " WHERE "
        sql &= vbCrLf & "("
        sql &= " CIE.inizio between " & StringaData(InizioPeriodo)
        sql &= " and " & StringaData(FinePeriodo)
        sql &= vbCrLf & " ) "
        sql &= vbCrLf & " And  NOT ( IdValutaReport = 1001) "
        ' The NOT EXISTS skips any project, start, currency and report-currency combination
        ' already present, so the copies made in stage 1 take precedence.
        sql &= vbCrLf & " And Not EXISTS ( select Inizio from CambiaDirettoReport" & NomePc & " CD"
        sql &= vbCrLf & "                  WHERE IdProgetto = CIE.IdProgetto"
        sql &= vbCrLf & "                  And Inizio = CIE.Inizio"
        sql &= vbCrLf & "                  AND  CD.IdValuta  =CIE.IdValuta  "
        sql &= vbCrLf & "                  AND  CD.IdValutaR =CIE.IdValutaReport)"
        sql &= vbCrLf & " And EXISTS ( select Id from Progetti PR "
        sql &= vbCrLf & "           WHERE Id = CIE.IdProgetto"
        If Not IsNt(C_sede) Then
            ' For IdWhat 7 rows the site filter uses the project's own IdSede rather than a ledger
            ' field.
            sql &= vbCrLf & "           AND PR.IdSede = " & C_sede
        End If
        sql &= vbCrLf & "           AND (IdWhat =7 ) )"
        ' GROUP BY over every selected column collapses identical CambiFissi rows into one
        ' inserted row.
        sql &= vbCrLf & " GROUP BY "
        sql &= vbCrLf & "  CIE.IdProgetto"
        sql &= vbCrLf & " , CIE.Inizio"
        sql &= vbCrLf & " , CIE.Fine"
        sql &= vbCrLf & " , V1.Descrizione"
        sql &= vbCrLf & " , V2.Descrizione"
        sql &= vbCrLf & " , CIE.IdValuta"
        sql &= vbCrLf & " , CIE.IdValutaReport"
        sql &= vbCrLf & " , CIE.Tasso"
        sql &= vbCrLf & " , Dividi"

        cn.Execute(sql)


        ' Stage 3, case A covers IdWhat 5 projects reporting in Usd, for each non-Usd currency
        ' posted in the ledger after Id_DataBilancio. The rate is the CambiUN row whose IsoValuta
        ' equals that currency's description, inserted with TassoBase 0 and Dividi 1.
        sql = " INSERT INTO  CambiaDirettoReport" & NomePc & ""
        sql &= vbCrLf & "            (IdProgetto"
        sql &= vbCrLf & "            ,Inizio"
        sql &= vbCrLf & "            ,Fine"
        sql &= vbCrLf & "            ,IsoValuta"
        sql &= vbCrLf & "            ,IsoValutaR"
        sql &= vbCrLf & "            ,IdValuta"
        sql &= vbCrLf & "            ,IdValutaR"
        sql &= vbCrLf & "            ,Tasso"
        sql &= vbCrLf & "            ,TassoBase"
        sql &= vbCrLf & "            ,Dividi)"
        sql &= vbCrLf & " SELECT "
        sql &= vbCrLf & " P.IdprogettoRendiconto "
        sql &= vbCrLf & " , CIE.Inizio "
        sql &= vbCrLf & " , CIE.Fine "
        sql &= vbCrLf & " , CIE.IsoValuta "
        sql &= vbCrLf & " , (SELECT Descrizione FROM Valute VR where Id = PRR.idvalutaReport) "
        sql &= vbCrLf & " , V.Id "
        sql &= vbCrLf & " , PRR.idvalutaReport "
        sql &= vbCrLf & " , CIE.Tasso "
        sql &= vbCrLf & " , 0 AS Expr3 "
        sql &= vbCrLf & " , 1 "
        sql &= vbCrLf & " FROM   "
        sql &= vbCrLf & " Progetti AS PRR  "
        sql &= vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P ON Prr.Id = P.idProgettorendiconto"
        sql &= vbCrLf & " INNER JOIN  valute AS V ON V.Id = P.IdValuta   "
        ' The join on Descrizione ties ledger currencies to CambiUN by text, so a currency whose
        ' description has no CambiUN entry gets no row at all.
        sql &= vbCrLf & " INNER JOIN  CambiUN AS CIE  ON CIE.IsoValuta = V.Descrizione"
        sql &= vbCrLf & " where "
        sql &= vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
        sql &= vbCrLf & " AND (CIE.inizio between " & StringaData(InizioPeriodo)
        sql &= " and " & StringaData(FinePeriodo)
        sql &= ") "

        If Not IsNt(C_sede) Then
            sql &= vbCrLf & "  AND P.IdSedeCompetenza = " & C_sede
        End If
        ' The NOT EXISTS skips combinations already in the table. This also stops two ledger
        ' postings in the same currency from inserting the same period twice across statements.
        sql &= vbCrLf & " And Not EXISTS ( select Inizio from CambiaDirettoReport" & NomePc & " CD "
        sql &= vbCrLf & "                  WHERE IdProgetto = P.IdProgettorendiconto "
        sql &= vbCrLf & "                  And Inizio = CIE.Inizio "
        sql &= vbCrLf & "                  AND  CD.IdValutaR = PRR.idvalutaReport  "
        sql &= vbCrLf & "                  AND  CD.IdValuta = P.IdValuta) "
        ' LIKE 'Usd' has no wildcard, so it acts as an equality test under the database collation.
        ' The four IdWhat 5 inserts split on this test: report Usd or not, and posting currency
        ' Usd, equal to the report currency, or neither.
        sql &= vbCrLf & " And PRR.IdValutaReport = (SELECT Id FROM Valute V WHERE V.Descrizione LIKE 'Usd') "
        sql &= vbCrLf & " AND (PRR.IdWhat =5 )  "
        sql &= vbCrLf & " AND Not  P.IdValuta = (SELECT Id FROM Valute V WHERE V.Descrizione LIKE 'Usd')"
        sql &= vbCrLf & " GROUP BY  "
        sql &= vbCrLf & " P.IdprogettoRendiconto "
        sql &= vbCrLf & " , CIE.Inizio "
        sql &= vbCrLf & " , CIE.Fine "
        sql &= vbCrLf & " , CIE.IsoValuta "
        sql &= vbCrLf & " , V.Id "
        sql &= vbCrLf & " , PRR.idvalutaReport "
        sql &= vbCrLf & " , CIE.Tasso "
        sql &= vbCrLf & "ORDER BY  "
        sql &= vbCrLf & "P.IdprogettoRendiconto "
        sql &= vbCrLf & ",  CIE.Inizio "
        sql &= vbCrLf & " , CIE.Fine "
        cn.Execute(sql)

        ' Case B covers projects that do not report in Usd, with postings in a currency that is
        ' neither Usd nor the report currency. It stores that currency's CambiUN rate with
        ' TassoBase 0 and Dividi 1; TassoBase is filled in later from the report currency's own
        ' rate.
        sql = " INSERT INTO  CambiaDirettoReport" & NomePc & ""
        sql &= vbCrLf & "            (IdProgetto"
        sql &= vbCrLf & "            ,Inizio"
        sql &= vbCrLf & "            ,Fine"
        sql &= vbCrLf & "            ,IsoValuta"
        sql &= vbCrLf & "            ,IsoValutaR"
        sql &= vbCrLf & "            ,IdValuta"
        sql &= vbCrLf & "            ,IdValutaR"
        sql &= vbCrLf & "            ,Tasso"
        sql &= vbCrLf & "            ,TassoBase"
        sql &= vbCrLf & "            ,Dividi)"
        sql &= vbCrLf & " SELECT "
        sql &= vbCrLf & " P.IdprogettoRendiconto "
        sql &= vbCrLf & " , CIE.Inizio "
        sql &= vbCrLf & " , CIE.Fine "
        sql &= vbCrLf & " , CIE.IsoValuta "
        sql &= vbCrLf & " , (SELECT Descrizione FROM Valute VR where Id = PRR.idvalutaReport) "
        sql &= vbCrLf & " , P.IdValuta "
        sql &= vbCrLf & " , PRR.idvalutaReport "
        sql &= vbCrLf & " , CIE.Tasso "
        sql &= vbCrLf & " , 0 AS Expr3 "
        sql &= vbCrLf & " , 1 "
        sql &= vbCrLf & " FROM   "
        sql &= vbCrLf & " Progetti AS PRR  "
        sql &= vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P ON Prr.Id = P.idProgettorendiconto"
        sql &= vbCrLf & " INNER JOIN  valute AS V ON V.Id = P.IdValuta   "
        sql &= vbCrLf & " INNER JOIN  CambiUN AS CIE  ON CIE.IsoValuta = V.Descrizione"
        sql &= vbCrLf & " where "
        sql &= vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
        sql &= vbCrLf & " AND (CIE.inizio between " & StringaData(InizioPeriodo)
        sql &= " and " & StringaData(FinePeriodo)
        sql &= ") "
        If Not IsNt(C_sede) Then
            sql &= vbCrLf & "  AND P.IdSedeCompetenza = " & C_sede
        End If
        sql &= vbCrLf & " And Not EXISTS ( select Inizio from CambiaDirettoReport" & NomePc & " CD "
        sql &= vbCrLf & "                  WHERE IdProgetto = P.IdProgettorendiconto "
        sql &= vbCrLf & "                  And Inizio = CIE.Inizio "
        sql &= vbCrLf & "                  AND  CD.IdValutaR = PRR.idvalutaReport  "
        sql &= vbCrLf & "                  AND  CD.IdValuta = P.IdValuta) "
        sql &= vbCrLf & " And PRR.IdValutaReport <> (SELECT Id FROM Valute V WHERE V.Descrizione LIKE 'Usd') "
        sql &= vbCrLf & " AND (PRR.IdWhat =5 )  "
        sql &= vbCrLf & " AND Not  P.IdValuta = (SELECT Id FROM Valute V WHERE V.Descrizione LIKE 'Usd')"
        ' This exclusion leaves postings already in the report currency to case D.
        sql &= vbCrLf & " AND Not  P.IdValuta = PRR.IdValutaReport"
        sql &= vbCrLf & " GROUP BY  "
        sql &= vbCrLf & " P.IdprogettoRendiconto "
        sql &= vbCrLf & " , CIE.Inizio "
        sql &= vbCrLf & " , CIE.Fine "
        sql &= vbCrLf & " , CIE.IsoValuta "
        sql &= vbCrLf & " , P.IdValuta "
        sql &= vbCrLf & " , PRR.idvalutaReport "
        sql &= vbCrLf & " , CIE.Tasso "
        sql &= vbCrLf & "ORDER BY  "
        sql &= vbCrLf & "P.IdprogettoRendiconto "
        sql &= vbCrLf & ",  CIE.Inizio "
        sql &= vbCrLf & " , CIE.Fine "
        cn.Execute(sql)

        ' Case C covers non-Usd reporting projects with postings in Usd. CambiUN is joined on the
        ' report currency instead, so Tasso is the report currency's rate, stored with IsoValuta
        ' 'USD', TassoBase 1 and Dividi 0.
        sql = " INSERT INTO  CambiaDirettoReport" & NomePc & ""
        sql &= vbCrLf & "            (IdProgetto"
        sql &= vbCrLf & "            ,Inizio"
        sql &= vbCrLf & "            ,Fine"
        sql &= vbCrLf & "            ,IsoValuta"
        sql &= vbCrLf & "            ,IsoValutaR"
        sql &= vbCrLf & "            ,IdValuta"
        sql &= vbCrLf & "            ,IdValutaR"
        sql &= vbCrLf & "            ,Tasso"
        sql &= vbCrLf & "            ,TassoBase"
        sql &= vbCrLf & "            ,Dividi)"
        sql &= vbCrLf & " SELECT "
        sql &= vbCrLf & " P.IdprogettoRendiconto "
        sql &= vbCrLf & " , CIE.Inizio "
        sql &= vbCrLf & " , CIE.Fine "
        sql &= vbCrLf & " , 'USD'"
        sql &= vbCrLf & " , (SELECT Descrizione FROM Valute VR where Id = PRR.idvalutaReport) "
        sql &= vbCrLf & " , (SELECT Id FROM Valute VI WHERE VI.Descrizione LIKE 'Usd')"
        sql &= vbCrLf & " ,  PRR.idvalutaReport "
        sql &= vbCrLf & " , CIE.Tasso "
        sql &= vbCrLf & " , 1 AS Expr3 "
        sql &= vbCrLf & " , 0 "
        sql &= vbCrLf & " FROM   "
        sql &= vbCrLf & " Progetti AS PRR  "
        sql &= vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P ON Prr.Id = P.idProgettorendiconto"
        sql &= vbCrLf & " INNER JOIN  valute AS V ON V.Id = P.IdValuta   "
        ' A scalar subquery in the join condition turns the project's report currency Id into the
        ' text key used by CambiUN.
        sql &= vbCrLf & " INNER JOIN  CambiUN AS CIE  ON CIE.IsoValuta = (SELECT Descrizione FROM Valute V2 WHERE ID = PRR.IdValutaReport)"
        sql &= vbCrLf & " where "
        sql &= vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
        sql &= vbCrLf & " AND (CIE.inizio between " & StringaData(InizioPeriodo)
        sql &= " and " & StringaData(FinePeriodo)
        sql &= ") "
        If Not IsNt(C_sede) Then
            sql &= vbCrLf & "  AND P.IdSedeCompetenza = " & C_sede
        End If
        sql &= vbCrLf & " And Not EXISTS ( select Inizio from CambiaDirettoReport" & NomePc & " CD "
        sql &= vbCrLf & "                  WHERE IdProgetto = P.IdProgettorendiconto "
        sql &= vbCrLf & "                  And Inizio = CIE.Inizio "
        sql &= vbCrLf & "                  AND  CD.IdValutaR = PRR.idvalutaReport  "
        ' The posting's IdValuta is the Usd Id in this case, so the duplicate check matches the
        ' IdValuta column being inserted.
        sql &= vbCrLf & "                  AND  CD.IdValuta = P.IdValuta) "
        sql &= vbCrLf & " And PRR.IdValutaReport <> (SELECT Id FROM Valute V WHERE V.Descrizione LIKE 'Usd') "
        sql &= vbCrLf & " AND (PRR.IdWhat =5 )  "
        sql &= vbCrLf & " AND P.IdValuta = (SELECT Id FROM Valute V WHERE V.Descrizione LIKE 'Usd')"
        sql &= vbCrLf & " GROUP BY  "
        sql &= vbCrLf & " P.IdprogettoRendiconto "
        sql &= vbCrLf & " , CIE.Inizio "
        sql &= vbCrLf & " , CIE.Fine "
        sql &= vbCrLf & " , PRR.idvalutaReport "
        sql &= vbCrLf & " , CIE.Tasso "
        sql &= vbCrLf & "ORDER BY  "
        sql &= vbCrLf & "P.IdprogettoRendiconto "
        sql &= vbCrLf & ",  CIE.Inizio "
        sql &= vbCrLf & " , CIE.Fine "
        cn.Execute(sql)

        ' Case D covers postings already in the report currency, for non-Usd reporting projects.
        ' It writes identity rows with Tasso 1, TassoBase 1 and Dividi 1. CambiUN is joined on the
        ' report currency only to supply the Inizio and Fine periods.
        sql = " INSERT INTO  CambiaDirettoReport" & NomePc & ""
        sql &= vbCrLf & "            (IdProgetto"
        sql &= vbCrLf & "            ,Inizio"
        sql &= vbCrLf & "            ,Fine"
        sql &= vbCrLf & "            ,IsoValuta"
        sql &= vbCrLf & "            ,IsoValutaR"
        sql &= vbCrLf & "            ,IdValuta"
        sql &= vbCrLf & "            ,IdValutaR"
        sql &= vbCrLf & "            ,Tasso"
        sql &= vbCrLf & "            ,TassoBase"
        sql &= vbCrLf & "            ,Dividi)"
        sql &= vbCrLf & " SELECT "
        sql &= vbCrLf & " P.IdprogettoRendiconto "
        sql &= vbCrLf & " , CIE.Inizio "
        sql &= vbCrLf & " , CIE.Fine "
        sql &= vbCrLf & " , (SELECT Descrizione FROM Valute VR where Id = PRR.idvalutaReport) "
        sql &= vbCrLf & " , (SELECT Descrizione FROM Valute VR where Id = PRR.idvalutaReport) "
        sql &= vbCrLf & " , P.IdValuta "
        sql &= vbCrLf & " , PRR.idvalutaReport "
        sql &= vbCrLf & " , 1 "
        sql &= vbCrLf & " , 1 AS Expr3 "
        sql &= vbCrLf & " , 1 "
        sql &= vbCrLf & " FROM   "
        sql &= vbCrLf & " Progetti AS PRR  "
        sql &= vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P ON Prr.Id = P.idProgettorendiconto"
        sql &= vbCrLf & " INNER JOIN  valute AS V ON V.Id = P.IdValuta   "
        sql &= vbCrLf & " INNER JOIN  CambiUN AS CIE  ON CIE.IsoValuta = (SELECT Descrizione FROM Valute VR where Id = PRR.idvalutaReport)"
        sql &= vbCrLf & " where "
        sql &= vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
        sql &= vbCrLf & " AND (CIE.inizio between " & StringaData(InizioPeriodo)
        sql &= " and " & StringaData(FinePeriodo)
        sql &= ") "
        If Not IsNt(C_sede) Then
            sql &= vbCrLf & "  AND P.IdSedeCompetenza = " & C_sede
        End If
        sql &= vbCrLf & " And Not EXISTS ( select Inizio from CambiaDirettoReport" & NomePc & " CD "
        sql &= vbCrLf & "                  WHERE IdProgetto = P.IdProgettorendiconto "
        sql &= vbCrLf & "                  And Inizio = CIE.Inizio "
        sql &= vbCrLf & "                  AND  CD.IdValutaR = PRR.idvalutaReport  "
        sql &= vbCrLf & "                  AND  CD.IdValuta = P.IdValuta) "
        sql &= vbCrLf & " And PRR.IdValutaReport <> (SELECT Id FROM Valute V WHERE V.Descrizione LIKE 'Usd') "
        sql &= vbCrLf & " AND (PRR.IdWhat =5 )  "
        sql &= vbCrLf & " AND Not  P.IdValuta = (SELECT Id FROM Valute V WHERE V.Descrizione LIKE 'Usd')"
        sql &= vbCrLf & " AND P.IdValuta = PRR.IdValutaReport"
        sql &= vbCrLf & " GROUP BY  "
        sql &= vbCrLf & " CIE.Inizio "
        sql &= vbCrLf & " , CIE.Fine "
        sql &= vbCrLf & " , CIE.IsoValuta "
        sql &= vbCrLf & " , P.IdValuta "
        sql &= vbCrLf & " , P.IdprogettoRendiconto "
        sql &= vbCrLf & " , PRR.idvalutaReport "
        sql &= vbCrLf & "ORDER BY  "
        sql &= vbCrLf & "P.IdprogettoRendiconto "
        sql &= vbCrLf & ",  CIE.Inizio "
        sql &= vbCrLf & " , CIE.Fine "
        cn.Execute(sql)

        ' This UPDATE sets TassoBase to the CambiUn rate for IsoValutaR with the same Inizio,
        ' limited to IdWhat 5 rows in the period. The trailing NOT ... IS NULL guard keeps the
        ' current value whenever CambiUn has no rate for that day and currency.
        sql = " UPDATE CambiaDirettoReport" & NomePc & " Set TassoBase ="
        sql &= vbCrLf & "(Select Tasso FROM"
        sql &= " CambiUn  "
        sql &= vbCrLf & " Where Inizio = CambiaDirettoReport" & NomePc & ".Inizio"
        sql &= vbCrLf & " And IsoValuta= CambiaDirettoReport" & NomePc & ".IsoValutaR"
        sql &= vbCrLf & " )"
        sql &= vbCrLf & " WHERE "
        sql &= vbCrLf & "  EXISTS ( select Id from Progetti PR  "
        sql &= vbCrLf & "           WHERE Id = CambiaDirettoReport" & NomePc & ".Idprogetto "
        sql &= vbCrLf & "           And NOT IdValutaReport  =(SELECT Id FROM Valute Where descrizione like 'Usd') "
        sql &= vbCrLf & "           AND (IdWhat =5) ) "
        sql &= vbCrLf & " And ("
        sql &= " inizio between " & StringaData(InizioPeriodo)
        sql &= " And " & StringaData(FinePeriodo)
        sql &= vbCrLf & " ) "
        sql &= vbCrLf & " And IsoValutaR  Like "
        sql &= vbCrLf & "                (SELECT Descrizione  "
        sql &= vbCrLf & "                 FROM Valute V "
        sql &= vbCrLf & "                 INNER JOIN Progetti PRR ON Prr.IdValutaReport=V.ID "
        sql &= vbCrLf & "                 WHERE PRR.Id = CambiaDirettoReport" & NomePc & ".IdProgetto "
        sql &= vbCrLf & "                 and V.Descrizione  LIKE 'Usd')"
        sql &= vbCrLf & " AND NOT (Select Tasso FROM"
        sql &= " CambiUn  "
        sql &= vbCrLf & " Where Inizio = CambiaDirettoReport" & NomePc & ".Inizio"
        sql &= vbCrLf & " AND IsoValuta= CambiaDirettoReport" & NomePc & ".IsoValutaR"
        sql &= vbCrLf & " ) IS NULL"
        cn.Execute(sql)

        ' IdWhat 5 projects reporting in Usd need no second conversion, so rows in the period
        ' whose IsoValutaR is Usd get TassoBase 1, replacing the 0 that case A inserted.
        sql = " UPDATE CambiaDirettoReport" & NomePc & " Set TassoBase = 1"
        sql &= vbCrLf & " WHERE "
        sql &= vbCrLf & "  EXISTS ( select Id from Progetti PR  "
        sql &= vbCrLf & "           WHERE Id = CambiaDirettoReport" & NomePc & ".Idprogetto "
        sql &= vbCrLf & "           And  IdValutaReport  =(SELECT Id FROM Valute Where descrizione like 'Usd') "
        sql &= vbCrLf & "           AND (IdWhat =5 ) ) "
        sql &= vbCrLf & " And ("
        sql &= " inizio between " & StringaData(InizioPeriodo)
        sql &= " And " & StringaData(FinePeriodo)
        sql &= vbCrLf & " ) "
        sql &= vbCrLf & " And IsoValutaR  Like 'Usd'"
        cn.Execute(sql)

        ' This repeats the Usd reset without the date range or the report-currency test, so every
        ' IdWhat 5 row whose IsoValutaR is 'USD' gets TassoBase 1.
        sql = "UPDATE CambiaDirettoReport" & NomePc & " set TassoBase = 1 "
        sql &= vbCrLf & "WHERE EXISTS (SELECt Id FROM Progetti where Id = CambiaDirettoReport" & NomePc & ".IdProgetto AND (IdWhat = 5 )) "
        sql &= vbCrLf & " AND IsoValutaR like 'USD' "
        cn.Execute(sql)

        ' For non-Usd reporting IdWhat 5 projects, a row whose source and target descriptions both
        ' equal the project's report currency becomes a neutral row. Tasso and TassoBase become 1,
        ' Dividi becomes 0, and IdValutaR is refreshed from the project.
        sql = " UPDATE CambiaDirettoReport" & NomePc & " "
        sql &= vbCrLf & "SET "
        sql &= vbCrLf & " TassoBase = 1  "
        sql &= vbCrLf & ", Dividi =0"
        sql &= vbCrLf & ", IdValutaR = (SELECT IdValutaReport FROM Progetti where Id =CambiaDirettoReport" & NomePc & ".IdProgetto) "
        sql &= vbCrLf & ", tasso= 1"
        sql &= vbCrLf & " WHERE "
        sql &= vbCrLf & "  EXISTS ( select Id from Progetti PR  "
        sql &= vbCrLf & "           WHERE Id = CambiaDirettoReport" & NomePc & ".Idprogetto "
        sql &= vbCrLf & "           And NOT IdValutaReport  =(SELECT Id FROM Valute Where descrizione like 'Usd') "
        sql &= vbCrLf & "           AND (IdWhat =5 ) ) "
        sql &= vbCrLf & " AND ("
        sql &= " inizio between " & StringaData(InizioPeriodo)
        sql &= " and " & StringaData(FinePeriodo)
        sql &= vbCrLf & " ) "
        sql &= vbCrLf & " AND (IsoValuta Like (SELECT Descrizione  FROM Valute V "
        sql &= vbCrLf & "                      INNER JOIN Progetti PRR ON Prr.IdValutaReport=V.ID "
        sql &= vbCrLf & "                      WHERE PRR.Id = CambiaDirettoReport" & NomePc & ".IdProgetto ))"
        sql &= vbCrLf & " AND (IsoValutaR Like (SELECT Descrizione  FROM Valute V "
        sql &= vbCrLf & "                      INNER JOIN Progetti PRR ON Prr.IdValutaReport=V.ID "
        sql &= vbCrLf & "                      WHERE PRR.Id = CambiaDirettoReport" & NomePc & ".IdProgetto ))"

        cn.Execute(sql)

        ' Case B rows get their TassoBase here: the CambiUn rate of the report currency for the
        ' same Inizio. The row then carries both the posting currency's rate and the report
        ' currency's rate. Rows whose currency is Usd or the report currency are excluded because
        ' stages C and D already set them.
        sql = " UPDATE CambiaDirettoReport" & NomePc & " "
        sql &= vbCrLf & "SET "
        sql &= vbCrLf & " TassoBase = "
        sql &= vbCrLf & " (SELECT Tasso FROM CambiUn"
        sql &= vbCrLf & "   where Inizio =CambiaDirettoReport" & NomePc & ".Inizio "
        sql &= vbCrLf & "   AND Isovaluta =  CambiaDirettoReport" & NomePc & ".IsovalutaR) "
        sql &= vbCrLf & " WHERE "
        sql &= vbCrLf & " EXISTS ( select Id from Progetti PR  "
        sql &= vbCrLf & "           WHERE Id = CambiaDirettoReport" & NomePc & ".Idprogetto "
        sql &= vbCrLf & "           And NOT IdValutaReport  =(SELECT Id FROM Valute Where descrizione like 'Usd') "
        sql &= vbCrLf & "           AND (IdWhat =5 ) ) "
        sql &= vbCrLf & " AND ("
        sql &= " inizio between " & StringaData(InizioPeriodo)
        sql &= " and " & StringaData(FinePeriodo)
        sql &= vbCrLf & " ) "
        sql &= vbCrLf & " AND NOT (IsoValuta Like (SELECT Descrizione  FROM Valute V "
        sql &= vbCrLf & "                      INNER JOIN Progetti PRR ON Prr.IdValutaReport=V.ID "
        sql &= vbCrLf & "                      WHERE PRR.Id = CambiaDirettoReport" & NomePc & ".IdProgetto ))"
        sql &= vbCrLf & " AND NOT (IsoValuta Like 'USD')"
        sql &= vbCrLf & " AND (IsoValutaR Like (SELECT Descrizione  FROM Valute V "
        sql &= vbCrLf & "                      INNER JOIN Progetti PRR ON Prr.IdValutaReport=V.ID "
        sql &= vbCrLf & "                      WHERE PRR.Id = CambiaDirettoReport" & NomePc & ".IdProgetto ))"
        cn.Execute(sql)

        ' Rows in the period that ended with a zero Tasso are dropped.
        sql = " DELETE FROM CambiaDirettoReport" & NomePc & " WHERE Tasso =0"
        sql &= vbCrLf & " AND ("
        sql &= " inizio between " & StringaData(InizioPeriodo)
        sql &= " and " & StringaData(FinePeriodo)
        sql &= vbCrLf & " ) "

        cn.Execute(sql)

        ' A row is removed unless the ledger has a posting after Id_DataBilancio for the same
        ' project and currency, and for the same site when C_sede is set. Rows for currencies that
        ' never occur in that project's postings do not survive.
        sql = " DELETE FROM CambiaDirettoReport" & NomePc & ""
        sql &= vbCrLf & " WHERE NOT EXISTS "
        sql &= vbCrLf & " (SELECT IdProgettoRendiconto "
        sql &= vbCrLf & " from Partitadoppia "
        sql &= vbCrLf & "  where idProgettoRendiconto = CambiaDirettoReport" & NomePc & ".IdProgetto"
        sql &= vbCrLf & "  AND IdValuta =CambiaDirettoReport" & NomePc & ".IdValuta"
        If Not IsNt(C_sede) Then
            sql &= vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If
        sql &= vbCrLf & "  AND DataTransazione >    " & StringaData(Id_DataBilancio)
        sql &= vbCrLf & "  )"
        cn.Execute(sql)

        ' This is a stricter overlap test, with no site filter. A row survives if some posting has
        ' at least one of its three dates at or before Fine and at least one at or after Inizio.
        ' The two need not be the same date: a posting invoiced before Inizio but transacted after
        ' Fine still keeps the row. Project 10000001 is never removed here.
        sql = " DELETE FROM CambiaDirettoReport" & NomePc & ""
        sql &= vbCrLf & " WHERE NOT EXISTS "
        sql &= vbCrLf & " (SELECT IdProgettoRendiconto "
        sql &= vbCrLf & " from Partitadoppia "
        sql &= vbCrLf & "  where idProgettoRendiconto = CambiaDirettoReport" & NomePc & ".IdProgetto"
        sql &= vbCrLf & "  AND IdValuta =CambiaDirettoReport" & NomePc & ".IdValuta"
        sql &= vbCrLf & "  AND DataTransazione > " & StringaData(Id_DataBilancio)
        sql &= vbCrLf & "  AND ("
        sql &= vbCrLf & "  DataFattura <=CambiaDirettoReport" & NomePc & ".fine"
        sql &= vbCrLf & "  OR"
        sql &= vbCrLf & "  DataReport <=CambiaDirettoReport" & NomePc & ".Fine"
        sql &= vbCrLf & "  OR"
        sql &= vbCrLf & "  DataTransazione <=CambiaDirettoReport" & NomePc & ".Fine"
        sql &= vbCrLf & "  )"
        sql &= vbCrLf & "  AND ("
        sql &= vbCrLf & "  DataFattura >=CambiaDirettoReport" & NomePc & ".Inizio"
        sql &= vbCrLf & "  OR"
        sql &= vbCrLf & "  DataReport >=CambiaDirettoReport" & NomePc & ".Inizio"
        sql &= vbCrLf & "  OR"
        sql &= vbCrLf & "  DataTransazione >=CambiaDirettoReport" & NomePc & ".Inizio"
        sql &= vbCrLf & " )"
        sql &= vbCrLf & "  )"
        sql &= vbCrLf & "  AND NOT IdProgetto = 10000001"

        cn.Execute(sql)

        ' Rows converting a currency into itself by Id are forced to neutral values so that later
        ' rate lookups cannot change them.
        sql = "UPDATE CambiaDirettoReport" & NomePc & " set TassoBase = 1 ,tasso = 1, Dividi = 0 where IdValuta = IdValutaR "
        cn.Execute(sql)

        ' The same neutral values are applied when the currencies match only by ISO text, which
        ' covers rows whose Ids differ.
        sql = "UPDATE CambiaDirettoReport" & NomePc & " set TassoBase = 1 ,tasso = 1, Dividi = 0 where IsoValuta = IsoValutaR "
        cn.Execute(sql)

        ' The Id-match rows were already set to tasso 1 two steps above, so copying tasso here
        ' leaves their TassoBase at 1.
        sql = "UPDATE CambiaDirettoReport" & NomePc & " set TassoBase = tasso where IdValuta = IdValutaR "
        cn.Execute(sql)

        ' Stage 1 rows, for projects other than IdWhat 5 and 7, whose target is the project's
        ' report currency need no second rate, so TassoBase becomes 1. IdWhat 7 rows get the same
        ' treatment in the next statement.
        sql = "UPDATE CambiaDirettoReport" & NomePc & " set TassoBase = 1 "
        sql &= vbCrLf & " WHERE EXISTS (SELECt Id FROM Progetti where Id = CambiaDirettoReport" & NomePc & ".IdProgetto "
        sql &= vbCrLf & "               AND NOT (IdWhat = 5 Or IdWhat=7) "
        sql &= vbCrLf & "               AND IdValutaReport = CambiaDirettoReport" & NomePc & ".IdValutaR) "
        cn.Execute(sql)

        sql = "UPDATE CambiaDirettoReport" & NomePc & " set TassoBase = 1 "
        sql &= vbCrLf & "WHERE EXISTS (SELECt Id FROM Progetti where Id = CambiaDirettoReport" & NomePc & ".IdProgetto "
        sql &= vbCrLf & "              AND (IdWhat = 7 ) "
        sql &= vbCrLf & "              AND IdValutaReport = CambiaDirettoReport" & NomePc & ".IdValutaR) "
        cn.Execute(sql)

        ' For IdWhat 5 rows converting between two different non-Usd currencies, TassoBase is set
        ' to 0 when CambiUn has no interval containing the row's Inizio to Fine, or has more than
        ' one.
        sql = "UPDATE CambiaDirettoReport" & NomePc & " set TassoBase =0 "
        sql &= vbCrLf & " WHERE "
        sql &= vbCrLf & " EXISTS (SELECT Id FROM Progetti where Id = CambiaDirettoReport" & NomePc & ".IdProgetto AND (IdWhat = 5 )) "
        sql &= vbCrLf & "  AND NOT IsoValutaR like 'USD' "
        sql &= vbCrLf & "  AND NOT IsoValutaR like IsoValuta "
        sql &= vbCrLf & "  AND  ( (SELECT Count(Tasso) From CambiUn where IsoValuta= CambiaDirettoReport" & NomePc & ".IsoValutaR "
        sql &= vbCrLf & "               and Inizio <= CambiaDirettoReport" & NomePc & ".inizio and Fine >=CambiaDirettoReport" & NomePc & ".fine)  > 1"
        sql &= vbCrLf & "  OR  (SELECT Tasso From CambiUn where IsoValuta= CambiaDirettoReport" & NomePc & ".IsoValutaR "
        sql &= vbCrLf & "              and Inizio <= CambiaDirettoReport" & NomePc & ".inizio and Fine >=CambiaDirettoReport" & NomePc & ".fine) IS NULL)"
        cn.Execute(sql)

        ' IdWhat 1 projects whose report currency is not Id 1001 take TassoBase from
        ' CambiInfoEuro, using the interval for IsoValutaR that contains the row's whole period.
        ' Rows already in the report currency are skipped, and TassoBase becomes NULL if no
        ' interval matches.
        sql = "UPDATE CambiaDirettoReport" & NomePc & " set TassoBase = "
        sql &= vbCrLf & "(SELECT Tasso From CambiInfoEuro where IsoValuta= CambiaDirettoReport" & NomePc & ".IsoValutaR "
        sql &= vbCrLf & "              and Inizio <= CambiaDirettoReport" & NomePc & ".inizio and Fine >=CambiaDirettoReport" & NomePc & ".fine) "
        sql &= vbCrLf & " WHERE "
        sql &= vbCrLf & " EXISTS (SELECT Id FROM Progetti where Id = CambiaDirettoReport" & NomePc & ".IdProgetto "
        sql &= vbCrLf & "              AND (IdWhat = 1)"
        sql &= vbCrLf & "              AND NOT IdValutaReport = 1001) "
        sql &= vbCrLf & " AND NOT (IsoValutaR like IsoValuta) "
        sql &= vbCrLf & " AND NOT (IdValuta = (SELECT IdValutaReport FROM Progetti where Id = CambiaDirettoReport" & NomePc & ".IdProgetto)) "

        cn.Execute(sql)

        ' IdWhat 2 projects follow the same rule using CambiUIC.
        sql = "UPDATE CambiaDirettoReport" & NomePc & " set TassoBase = "
        sql &= vbCrLf & "(SELECT Tasso From CambiUIC where IsoValuta= CambiaDirettoReport" & NomePc & ".IsoValutaR "
        sql &= vbCrLf & "              and Inizio <= CambiaDirettoReport" & NomePc & ".inizio and Fine >=CambiaDirettoReport" & NomePc & ".fine) "
        sql &= vbCrLf & " WHERE "
        sql &= vbCrLf & " EXISTS (SELECT Id FROM Progetti where Id = CambiaDirettoReport" & NomePc & ".IdProgetto "
        sql &= vbCrLf & "                     AND (IdWhat = 2)"
        sql &= vbCrLf & "                     AND NOT IdValutaReport = 1001) "
        sql &= vbCrLf & " AND NOT IsoValutaR like IsoValuta "
        sql &= vbCrLf & " AND NOT (IdValuta = (SELECT IdValutaReport FROM Progetti where Id = CambiaDirettoReport" & NomePc & ".IdProgetto)) "
        cn.Execute(sql)

        ' Rows flagged Dividi 1 but still at Tasso 1 take their real rate from TassoBase and
        ' become a single-rate row. For example, Tasso 1, TassoBase 0.8 and Dividi 1 become Tasso
        ' 0.8, TassoBase 1 and Dividi 0. Case D rows have TassoBase 1, so they end with Tasso 1.
        sql = "UPDATE CambiaDirettoReport" & NomePc & " set Tasso = TassoBase, TassoBase = 1, Dividi =0 "
        sql &= vbCrLf & " WHERE Dividi = 1"
        sql &= vbCrLf & " AND Tasso= 1 "
        cn.Execute(sql)

        ' Same-currency rows are normalised once more, because the lookups above may have changed
        ' their TassoBase.
        sql = " UPDATE CambiaDirettoReport" & NomePc & " SET TassoBase =1, Tasso = 1  , Dividi =0"
        sql &= vbCrLf & " WHERE (IsoValuta= IsoValutaR)"
        cn.Execute(sql)


        ' For each project and currency this deletes a row when more than one row, counting
        ' itself, covers its interval and is either strictly wider or has an ID no greater than
        ' its own. With exact duplicates ID 10 and 11, row 10 counts only itself and stays, while
        ' row 11 counts both rows and is deleted. A row nested strictly inside a wider row counts
        ' two and is deleted.
        sql = " DELETE FROM CambiaDirettoReport" & NomePc & " WHERE (Select Count(Dividi) From CambiaDirettoReport" & NomePc & " CD "
        sql &= vbCrLf & " Where IdProgetto = CambiaDirettoReport" & NomePc & ".IdProgetto "
        sql &= vbCrLf & " AND IdValuta = CambiaDirettoReport" & NomePc & ".idValuta "
        sql &= vbCrLf & " AND Inizio <= CambiaDirettoReport" & NomePc & ".Inizio "
        sql &= vbCrLf & " AND Fine >= CambiaDirettoReport" & NomePc & ".Fine "
        sql &= vbCrLf & " AND (Inizio < CambiaDirettoReport" & NomePc & ".Inizio Or Fine > CambiaDirettoReport" & NomePc & ".Fine Or ID <= CambiaDirettoReport" & NomePc & ".ID))> 1 "
        cn.Execute(sql)
        ' Exit Sub stops the successful path from falling into the error handler.
        Exit Sub
Errore:
        ' The error text is shown and the failing SQL is passed to SalvaInTxtComando before Resume
        ' Next continues with the statement after the one that failed.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub


End Module
