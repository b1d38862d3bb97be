' Builds the table named CambiaDiretto followed by NomePc from four rate sources, picking the
' source by each project's IdWhat, then copies the UseDDoc and UseDReport flags from Progetti onto
' open accounting entries. The routine shares the module's connection cn, recordset rrcd1 and sql
' string with the rest of the module. It runs in a fixed order: it widens the requested period
' from the accounting data, cleans the rate tables, then clears and refills CambiaDiretto. Each
' later insert skips keys an earlier one already wrote, and rows covered by a wider span are
' pruned at the end. Every step can be narrowed to one site through C_sede.
Imports ADODB
Imports System.Reflection
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Module NuovaApplCambi


#Region "CAMBI"

    ''' <summary>  CaricaTassiEuroATutti(InizioPeriodo, FinePeriodo, C_sede)
    ''' </summary>
    Public Sub CaricaTassiEuroATutti(ByVal InizioPeriodo As Date, ByVal FinePeriodo As Date, ByVal C_sede As Double)

        Dim Anno As New Date

        ' The default ledger name is used later by the joins and the UPDATE statements, but the
        ' period query below reads Partitadoppia by name whatever NomeContabilità holds.
        If IsNt(NomeContabilità) Then NomeContabilità = "PartitaDoppia"

        Anno = Id_DataEsercizio
        Dim MinDataBil As New Date
        MinDataBil = Id_DataEsercizio

        ' Finds the earliest and latest transaction, report and invoice dates among entries after
        ' Id_DataBilancio. The passed period is only ever widened to cover them, never shrunk.
        sql = "SELECT "
        sql = sql & vbCrLf & " Min(dataTransazione) as MinDataBil"
        sql = sql & vbCrLf & ", Min(dataReport) AS MinDataReport"
        sql = sql & vbCrLf & ", Min(DataFattura) as MinDataDoc"
        sql = sql & vbCrLf & ",Max(dataTransazione) as DataBil"
        sql = sql & vbCrLf & ", Max(dataReport) AS DataReport"
        sql = sql & vbCrLf & ", Max(DataFattura) as DataDoc "
        sql = sql & vbCrLf & "FROM Partitadoppia"
        sql = sql & vbCrLf & "WHERE DataTransazione > " & StringaData(Id_DataBilancio)

        ' When IsNt does not flag C_sede, the query is limited to that site. Each later statement
        ' uses the same test, against IdSedeCompetenza on ledger rows or PR.IdSede on projects.
        If Not IsNt(C_sede) Then
            sql = sql & Environment.NewLine & "  AND IdSedeCompetenza = " & C_sede

        End If

        ' Errors here reach the caller, because errore1 is only armed later. If no entries match,
        ' the Min and Max values come back Null and the period stays as passed.
        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)

            ' A Null minimum falls back to the current start, so the comparison that follows
            ' changes nothing. The same pattern is used for each of the six fields.
            Anno = If(IsDBNull(.Fields("MinDataBil").Value), InizioPeriodo, .Fields("MinDataBil").Value)
            If Anno < InizioPeriodo Then InizioPeriodo = Anno
            Anno = If(IsDBNull(.Fields("MinDataReport").Value), InizioPeriodo, .Fields("MinDataReport").Value)
            If Anno < InizioPeriodo Then InizioPeriodo = Anno
            Anno = If(IsDBNull(.Fields("MinDataDoc").Value), InizioPeriodo, .Fields("MinDataDoc").Value)
            If Anno < InizioPeriodo Then InizioPeriodo = Anno
            ' The start is snapped to the first of its month, for example 17 Mar becomes 1 Mar, so
            ' a monthly rate whose Inizio is 1 Mar still falls inside the BETWEEN filters on
            ' Inizio. The end date is left exactly as widened.
            InizioPeriodo = DateSerial(Year(InizioPeriodo), Month(InizioPeriodo), 1)


            Anno = If(IsDBNull(.Fields("DataBil").Value), FinePeriodo, .Fields("DataBil").Value)
            If Anno > FinePeriodo Then FinePeriodo = Anno
            Anno = If(IsDBNull(.Fields("DataReport").Value), FinePeriodo, .Fields("DataReport").Value)
            If Anno > FinePeriodo Then FinePeriodo = Anno
            Anno = If(IsDBNull(.Fields("DataDoc").Value), FinePeriodo, .Fields("DataDoc").Value)
            If Anno > FinePeriodo Then FinePeriodo = Anno

            .Close()
        End With

        ' Removes rates with no currency code or whose Inizio and Fine fall in different months.
        ' For example, a row running from 15 Mar to 2 Apr is deleted. Only the month numbers are
        ' compared, not the years.
        sql = "delete from  CambiInfoEuro WHERE IsoValuta IS NULL or not (Month( Inizio)= Month(Fine))"
        cn.Execute(sql)

        sql = "delete from  CambiUIC WHERE IsoValuta IS NULL or not (Month( Inizio)= Month(Fine))"
        cn.Execute(sql)

        ' The null rows are already gone, so this second pass removes non-null codes that do not
        ' sort after the empty literal. The same pair of deletes is repeated for CambiUIC.
        sql = "delete from  CambiInfoEuro WHERE  NOT IsoValuta > ''"
        cn.Execute(sql)

        sql = "delete from  CambiUIC WHERE NOT IsoValuta > ''"
        cn.Execute(sql)

        ' CambiUN gets both code checks in one statement but no month check.
        sql = "delete from  CambiUN WHERE IsoValuta IS NULL OR NOT IsoValuta > ''"
        cn.Execute(sql)


        ' A CambiUN row is deleted when another row shares its IsoValuta and Inizio, and its own
        ' Id is the smallest among those rows whose Fine is not later than its own. For example,
        ' with Id 1 ending 31 Jan and Id 2 ending 28 Feb, Id 1 is removed and Id 2 kept.
        sql = "delete From CambiUN"
        sql = sql & vbCrLf & " Where ((Select COUNT(Inizio) As Expr1"
        sql = sql & vbCrLf & "          From  CambiUn AS CIF"
        sql = sql & vbCrLf & "              Where (IsoValuta =  CambiUn.IsoValuta) "
        sql = sql & vbCrLf & "              And (Inizio =  CambiUn.Inizio)) > 1)"
        sql = sql & vbCrLf & " And Id  =   (SELECT      Min(Id) AS Expr1"
        sql = sql & vbCrLf & "              From  CambiUn AS CIF"
        sql = sql & vbCrLf & "               Where (IsoValuta =  CambiUn.IsoValuta) "
        sql = sql & vbCrLf & "              And (Inizio =  CambiUn.Inizio) "
        sql = sql & vbCrLf & "              And (Fine <=  CambiUn.Fine)"
        sql = sql & vbCrLf & "              ) "
        cn.Execute(sql)

        If IsNt(NomeContabilità) Then NomeContabilità = "PartitaDoppia"

        CreaNewTabellaCambiPC()

        ' From here on, a failing statement is reported and skipped by the handler's Resume Next,
        ' and the statements after it still run. This can leave CambiaDiretto partly filled.
        On Error GoTo errore1
        If Not IsDate(InizioPeriodo) Then Exit Sub
        If Not IsDate(FinePeriodo) Then Exit Sub

        ' The whole table is emptied, so the first insert needs no existence check. Each later
        ' insert guards only against rows already written in this run.
        sql = " DELETE FROM  CambiaDiretto" & NomePc & ""
        cn.Execute(sql)


        ' First source is CambiInfoEuro, matched to valute by ISO code against Descrizione, for
        ' projects with IdWhat 1 or 5, or IdWhat 7 whose report currency is not 1001. Every row
        ' gets the fixed pair 'Euro'/1001 as target, the rate in both Tasso and TassoBase, and
        ' Dividi 1.
        sql = " INSERT INTO  CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & "            (IdProgetto"
        sql = sql & vbCrLf & "            ,Inizio"
        sql = sql & vbCrLf & "            ,Fine"
        sql = sql & vbCrLf & "            ,IsoValuta"
        sql = sql & vbCrLf & "            ,IsoValutaR"
        sql = sql & vbCrLf & "            ,IdValuta"
        sql = sql & vbCrLf & "            ,IdValutaR"
        sql = sql & vbCrLf & "            ,Tasso"
        sql = sql & vbCrLf & "            ,TassoBase"
        sql = sql & vbCrLf & "            ,Dividi)"
        sql = sql & vbCrLf & " Select"
        sql = sql & vbCrLf & " idProgettoRendiconto"
        sql = sql & vbCrLf & " , CIE.Inizio"
        sql = sql & vbCrLf & " , CIE.Fine"
        sql = sql & vbCrLf & " , CIE.IsoValuta"
        sql = sql & vbCrLf & " , 'Euro' AS Expr1"
        sql = sql & vbCrLf & " , V.Id"
        sql = sql & vbCrLf & " , 1001 AS Expr2"
        sql = sql & vbCrLf & " , CIE.Tasso"
        sql = sql & vbCrLf & " , CIE.Tasso AS Expr3"
        sql = sql & vbCrLf & " , 1"
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & " CambiInfoEuro  "
        sql = sql & vbCrLf & " AS CIE "
        sql = sql & vbCrLf & " INNER JOIN  valute AS V ON CIE.IsoValuta = V.Descrizione "
        ' The join to the ledger keeps only currencies that the project's own entries use. It
        ' yields one row per entry, which the GROUP BY below collapses to one row per project,
        ' period, currency and rate.
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P ON V.Id = P.IdValuta"
        sql = sql & vbCrLf & "  where ("
        sql = sql & vbCrLf & " CIE.inizio between " & StringaData(InizioPeriodo)
        sql = sql & vbCrLf & " and " & StringaData(FinePeriodo)
        sql = sql & vbCrLf & " ) "

        If Not IsNt(C_sede) Then
            sql = sql & Environment.NewLine & "  AND IdSedeCompetenza = " & C_sede
        End If

        ' Rates whose period starts on the 31st are left out, as in the CambiUic insert.
        sql = sql & vbCrLf & " and Not ( Day(CIE.inizio) = 31)"
        sql = sql & vbCrLf & " and P.datatransazione  >" & StringaData(Id_DataBilancio)
        sql = sql & vbCrLf & " And EXISTS ( select Id from Progetti PR "
        sql = sql & vbCrLf & "           WHERE Id = P.IdProgettorendiconto"
        sql = sql & vbCrLf & "           AND (IdWhat = 1 OR IdWhat = 5 OR (IdWhat = 7 and NOT PR.IdValutaReport = 1001))"
        sql = sql & vbCrLf & "           )"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " idProgettoRendiconto"
        sql = sql & vbCrLf & " ,CIE.Inizio"
        sql = sql & vbCrLf & " , CIE.Fine"
        sql = sql & vbCrLf & " , CIE.IsoValuta"
        sql = sql & vbCrLf & " , V.Id"
        sql = sql & vbCrLf & " , CIE.Tasso"
        cn.Execute(sql)

        ' Second source is CambiUic, for projects with IdWhat 2, with the same period, day-31,
        ' site and ledger filters as the first. The NOT EXISTS skips any project, start date and
        ' ISO code already written.
        sql = " INSERT INTO  CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & "            (IdProgetto"
        sql = sql & vbCrLf & "            ,Inizio"
        sql = sql & vbCrLf & "            ,Fine"
        sql = sql & vbCrLf & "            ,IsoValuta"
        sql = sql & vbCrLf & "            ,IsoValutaR"
        sql = sql & vbCrLf & "            ,IdValuta"
        sql = sql & vbCrLf & "            ,IdValutaR"
        sql = sql & vbCrLf & "            ,Tasso"
        sql = sql & vbCrLf & "            ,TassoBase"
        sql = sql & vbCrLf & "            ,Dividi)"
        sql = sql & vbCrLf & " Select"
        sql = sql & vbCrLf & " idProgettoRendiconto"
        sql = sql & vbCrLf & " , CIE.Inizio"
        sql = sql & vbCrLf & " , CIE.Fine"
        sql = sql & vbCrLf & " , CIE.IsoValuta"
        sql = sql & vbCrLf & " , 'Euro' AS Expr1"
        sql = sql & vbCrLf & " , V.Id"
        sql = sql & vbCrLf & " , 1001 AS Expr2"
        sql = sql & vbCrLf & " , CIE.Tasso"
        sql = sql & vbCrLf & " , CIE.Tasso AS Expr3"
        sql = sql & vbCrLf & " , 1"
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & " CambiUic  "
        sql = sql & vbCrLf & " AS CIE "
        sql = sql & vbCrLf & " INNER JOIN  valute AS V ON CIE.IsoValuta = V.Descrizione "
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P ON V.Id = P.IdValuta"
        sql = sql & vbCrLf & "  where ("
        sql = sql & vbCrLf & " CIE.inizio between " & StringaData(InizioPeriodo)
        sql = sql & vbCrLf & " and " & StringaData(FinePeriodo)
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " and Not ( Day(CIE.inizio) = 31)"
        If Not IsNt(C_sede) Then
            sql = sql & Environment.NewLine & "  AND IdSedeCompetenza = " & C_sede
        End If
        sql = sql & vbCrLf & " and P.datatransazione  >" & StringaData(Id_DataBilancio)
        sql = sql & vbCrLf & " And Not EXISTS ( select Inizio from CambiaDiretto" & NomePc & " CD"
        sql = sql & vbCrLf & "           WHERE IdProgetto = P.IdProgettorendiconto"
        sql = sql & vbCrLf & "                   And Inizio = CIE.Inizio"
        sql = sql & vbCrLf & "                   And   CIE.IsoValuta= CD.IsoValuta)"
        sql = sql & vbCrLf & " And EXISTS ( select Id from Progetti PR "
        sql = sql & vbCrLf & "           WHERE Id = P.IdProgettorendiconto"
        sql = sql & vbCrLf & "           AND (IdWhat = 2 ) )"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " idProgettoRendiconto"
        sql = sql & vbCrLf & " ,CIE.Inizio"
        sql = sql & vbCrLf & " , CIE.Fine"
        sql = sql & vbCrLf & " , CIE.IsoValuta"
        sql = sql & vbCrLf & " , V.Id"
        sql = sql & vbCrLf & " , CIE.Tasso"
        cn.Execute(sql)

        ' Third source is the project-specific table cambi, joined to valute by IdValuta. It has
        ' no period filter and no ledger join. Projects qualify by IdWhat 3 and IddateStart on or
        ' after Id_DataBilancio, and existing project, start and currency keys are skipped.
        sql = " INSERT INTO  CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & "            (IdProgetto"
        sql = sql & vbCrLf & "            ,Inizio"
        sql = sql & vbCrLf & "            ,Fine"
        sql = sql & vbCrLf & "            ,IsoValuta"
        sql = sql & vbCrLf & "            ,IsoValutaR"
        sql = sql & vbCrLf & "            ,IdValuta"
        sql = sql & vbCrLf & "            ,IdValutaR"
        sql = sql & vbCrLf & "            ,Tasso"
        sql = sql & vbCrLf & "            ,TassoBase"
        sql = sql & vbCrLf & "            ,Dividi)"
        sql = sql & vbCrLf & "Select       "
        sql = sql & vbCrLf & "  CIE.IdProgetto"
        sql = sql & vbCrLf & " , CIE.Inizio"
        sql = sql & vbCrLf & " , CIE.Fine"
        sql = sql & vbCrLf & " , V.Descrizione"
        sql = sql & vbCrLf & " , 'Euro' AS Expr1"
        sql = sql & vbCrLf & " , V.Id"
        sql = sql & vbCrLf & " , 1001 AS Expr2"
        sql = sql & vbCrLf & " , CIE.Tasso"
        sql = sql & vbCrLf & " , CIE.Tasso AS Expr3"
        sql = sql & vbCrLf & " , 1 AS Expr4"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & "  cambi "
        sql = sql & vbCrLf & " AS CIE "
        sql = sql & vbCrLf & " INNER JOIN   valute AS V ON CIE.IdValuta = V.Id "
        sql = sql & vbCrLf & " WHERE NOT EXISTS ( select Inizio from CambiaDiretto" & NomePc & " CD"
        sql = sql & vbCrLf & "                      WHERE IdProgetto = CIE.idProgetto"
        sql = sql & vbCrLf & "                      AND Inizio =CIE.Inizio"
        sql = sql & vbCrLf & "                      AND CD.IdValuta = V.Id )"
        sql = sql & vbCrLf & " And EXISTS ( select Id from Progetti PR "
        sql = sql & vbCrLf & "           WHERE Id = CIE.IdProgetto"
        sql = sql & vbCrLf & "           and PR.IddateStart  >=" & StringaData(Id_DataBilancio)
        If Not IsNt(C_sede) Then
            sql = sql & Environment.NewLine & "           AND PR.IdSede = " & C_sede
        End If
        sql = sql & vbCrLf & "           AND (IdWhat = 3 ) )"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " CIE.Inizio"
        sql = sql & vbCrLf & " , CIE.Fine"
        sql = sql & vbCrLf & " , V.Descrizione"
        sql = sql & vbCrLf & " , V.Id"
        sql = sql & vbCrLf & " , CIE.Tasso"
        sql = sql & vbCrLf & " , CIE.IdProgetto"
        cn.Execute(sql)


        ' Fourth source is CambiFissi, restricted to rows whose IdValutaReport is 1001 and whose
        ' start falls within the period, for IdWhat 7 projects reporting in 1001. Here TassoBase
        ' is fixed at 1 and Dividi is taken from the source row. The existence check also compares
        ' the target currency.
        sql = " INSERT INTO  CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & "            (IdProgetto"
        sql = sql & vbCrLf & "            ,Inizio"
        sql = sql & vbCrLf & "            ,Fine"
        sql = sql & vbCrLf & "            ,IsoValuta"
        sql = sql & vbCrLf & "            ,IsoValutaR"
        sql = sql & vbCrLf & "            ,IdValuta"
        sql = sql & vbCrLf & "            ,IdValutaR"
        sql = sql & vbCrLf & "            ,Tasso"
        sql = sql & vbCrLf & "            ,TassoBase"
        sql = sql & vbCrLf & "            ,Dividi)"
        sql = sql & vbCrLf & "  SELECT       "
        sql = sql & vbCrLf & "  CIE.IdProgetto"
        sql = sql & vbCrLf & " , CIE.Inizio"
        sql = sql & vbCrLf & " , CIE.Fine"
        sql = sql & vbCrLf & " , V1.Descrizione"
        sql = sql & vbCrLf & " , V2.Descrizione"
        sql = sql & vbCrLf & " , CIE.IdValuta"
        sql = sql & vbCrLf & " , CIE.IdValutaReport"
        sql = sql & vbCrLf & " , CIE.Tasso"
        sql = sql & vbCrLf & " , 1"
        sql = sql & vbCrLf & " , Dividi"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " CambiFissi   AS CIE "
        sql = sql & vbCrLf & " INNER JOIN   valute AS V1 ON CIE.IdValuta = V1.Id "
        sql = sql & vbCrLf & " INNER JOIN   valute AS V2 ON CIE.IdValutaReport = V2.Id "
        sql = sql & vbCrLf & " WHERE    (CIE.IdValutaReport =1001  )"
        sql = sql & vbCrLf & " And ("
        sql = sql & vbCrLf & " CIE.inizio between " & StringaData(InizioPeriodo)
        sql = sql & vbCrLf & " And " & StringaData(FinePeriodo)
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " And Not EXISTS ( Select Inizio from CambiaDiretto" & NomePc & " CD"
        sql = sql & vbCrLf & " WHERE IdProgetto = CIE.IdProgetto"
        sql = sql & vbCrLf & " And Inizio = CIE.Inizio"
        sql = sql & vbCrLf & " And  CD.IdValuta  =CIE.IdValuta  "
        sql = sql & vbCrLf & " And  CD.IdValutaR =CIE.IdValutaReport)"
        sql = sql & vbCrLf & " And EXISTS ( select Id from Progetti PR "
        sql = sql & vbCrLf & "           WHERE Id = CIE.IdProgetto"
        If Not IsNt(C_sede) Then
            sql = sql & Environment.NewLine & "            AND PR.IdSede = " & C_sede
        End If
        sql = sql & vbCrLf & "           AND (IdWhat =7 and IdValutaReport = 1001 ) )"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & "  CIE.IdProgetto"
        sql = sql & vbCrLf & " , CIE.Inizio"
        sql = sql & vbCrLf & " , CIE.Fine"
        sql = sql & vbCrLf & " , V1.Descrizione"
        sql = sql & vbCrLf & " , V2.Descrizione"
        sql = sql & vbCrLf & " , CIE.IdValuta"
        sql = sql & vbCrLf & " , CIE.IdValutaReport"
        sql = sql & vbCrLf & " , CIE.Tasso"
        sql = sql & vbCrLf & " , Dividi"
        cn.Execute(sql)

        ' Runs after all four sources, so containment is checked across them. A row is removed
        ' when another row for the same project and currency pair covers its whole span. For
        ' example, with 1–31 Jan and 1 Jan–31 Mar, the January row is removed. The count includes
        ' the row itself; of rows with identical spans it counts only those added before, so the
        ' first of them stays.
        sql = "DELETE "
        ' The sql string begins with the DELETE keyword just above, so this statement prunes the
        ' filled table.
        sql = sql & vbCrLf & " FROM CambiaDiretto" & NomePc & "  "
        sql = sql & vbCrLf & " WHERE  (Select Count(Tasso) From CambiaDiretto" & NomePc & " CC "
        sql = sql & vbCrLf & " where Inizio <= CambiaDiretto" & NomePc & ".Inizio "
        sql = sql & vbCrLf & " And Fine >= CambiaDiretto" & NomePc & ".Fine "
        sql = sql & vbCrLf & " And IdProgetto = CambiaDiretto" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & " And IdValuta = CambiaDiretto" & NomePc & ".IdValuta "
        sql = sql & vbCrLf & " And IdValutaR =CambiaDiretto" & NomePc & ".IdValutaR "
        sql = sql & vbCrLf & " And (Inizio < CambiaDiretto" & NomePc & ".Inizio Or Fine > CambiaDiretto" & NomePc & ".Fine Or ID <= CambiaDiretto" & NomePc & ".ID)"
        sql = sql & vbCrLf & " )> 1 "
        cn.Execute(sql)


        ' Copies the project's UseDDoc onto ledger entries in currencies above 1001 dated after
        ' Id_DataBilancio. Entries marked Definito, Correzione or ReportLocked keep their value,
        ' and a Null in those flags counts as 0.
        sql = "UPDATE  " & NomeContabilità & "  SET"
        sql = sql & vbCrLf & " UseDDoc = (SELECT UseDDoc FROM Progetti where Id= " & NomeContabilità & ".IdProgettorendiconto)"
        sql = sql & vbCrLf & " WHERE (IdValuta > 1001)"
        sql = sql & vbCrLf & " And DataTransazione > " & StringaData(Id_DataBilancio)

        If Not IsNt(C_sede) Then
            sql = sql & Environment.NewLine & "  AND IdSedeCompetenza = " & C_sede
        End If

        sql = sql & vbCrLf & " And (Definito = 0 Or Definito Is NULL)"
        sql = sql & vbCrLf & " And (Correzione=0 Or Correzione Is NULL)"
        sql = sql & vbCrLf & " And (ReportLocked=0 Or ReportLocked Is NULL)"
        ' When the project's UseDDoc is Null, the entry is left untouched rather than overwritten
        ' with Null.
        sql = sql & vbCrLf & " AND NOT (SELECT UseDDoc FROM Progetti where Id= " & NomeContabilità & ".IdProgettorendiconto) IS NULL"
        cn.Execute(sql)

        ' Same rules applied to UseDReport, with its own Null guard. A project can therefore
        ' update one flag and not the other.
        sql = "UPDATE  " & NomeContabilità & "  SET"
        sql = sql & vbCrLf & " UseDReport = (SELECT UseDReport FROM Progetti where Id= " & NomeContabilità & ".IdProgettorendiconto)"
        sql = sql & vbCrLf & " WHERE (IdValuta > 1001)"
        sql = sql & vbCrLf & " And DataTransazione > " & StringaData(Id_DataBilancio)

        If Not IsNt(C_sede) Then
            sql = sql & Environment.NewLine & "  AND IdSedeCompetenza = " & C_sede
        End If

        sql = sql & vbCrLf & " And (Definito = 0 Or Definito Is NULL)"
        sql = sql & vbCrLf & " And (Correzione=0 Or Correzione Is NULL)"
        sql = sql & vbCrLf & " And (ReportLocked=0 Or ReportLocked Is NULL)"
        sql = sql & vbCrLf & " AND NOT (SELECT UseDReport FROM Progetti where Id= " & NomeContabilità & ".IdProgettorendiconto) IS NULL"
        cn.Execute(sql)

' Keeps the normal path from falling into the handler below.
Exit Sub
errore1:
        ' Shows the error and saves the failing command text through SalvaInTxtComando. Resume
        ' Next then continues with the statement after the one that raised.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub


#End Region

End Module
