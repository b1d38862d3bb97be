' Recomputes the report-currency figures of one project's ledger entries from a chosen
' exchange-rate source, building every statement as text in the shared sql variable and running it
' on the shared connection cn. Control runs in a fixed order: settle a date range from the
' arguments, the project record and the ledger's own dates; empty and refill the rate table
' CambiaDiretto & NomePc; normalise its Tasso, TassoBase and Dividi columns; then write
' TassoCambio, Dividi, report amounts and Prezzo into unlocked entries. Each later statement reads
' what the earlier ones wrote, so the steps cannot be reordered freely. The module-level values
' S_Unione, Stringa_Unione, NomeContabilità, NomePc, DataRep and DataFat shape almost every
' statement. A single error handler reports a failing statement and resumes with the next one.
Partial Module NuovaApplCambi
    ''' <summary>
    ''' applCambi di un Progetto passando
    ''' tutti i parametri
    ''' </summary>
    ''' <param name="InizioP">Inizio di applicazione</param>
    ''' <param name="FineP">Fine di applicazione</param>
    Public Sub Applica_NewTassiReport(ByVal C_Progetto As Double, ByVal InizioP As String, ByVal FineP As String, ByVal QualeUsoD As Integer, ByVal IsoC As String, ByVal IdDest As Double)
        ' Rebuilds the monthly rate rows of CambiaDiretto & NomePc for one project, then
        ' recalculates the report amounts, TassoCambio, Dividi and Prezzo of its unlocked
        ' ledger entries. QualeUsoD picks the source: 1 CambiInfoEuro, 2 CambiUIC, 3 cambi, 4
        ' CambiDiretti, 5 CambiUN, 6 cambiAvgIE, 7 CambiFissi. A value above 7 returns at
        ' once. IdDest falls back to 1001, the id every insert pairs with 'Euro'.
        Dim MinData, DataBil, DataDoc As Date
        ' MyData holds the working start and DataFine the working end. Both are widened by the
        ' ledger's own dates and then used in every range filter that follows, so any change to
        ' them reaches every statement in the method.
        Dim MyData, DataFine As Date
        Dim IdValuta, solo_id As Double
        solo_id = 0
        ' When IsNt reports the mode or the project as missing, the call returns before it touches
        ' the database.
        If IsNt(QualeUsoD) Then Exit Sub
        If IsNt(C_Progetto) Then Exit Sub
        If IsNt(IdDest) Then IdDest = 1001
        ' NomeContabilità names the ledger table used throughout; it defaults to
        ' PartitaDoppia.
        If IsNt(NomeContabilità) Then NomeContabilità = "PartitaDoppia"
        If QualeUsoD > 7 Then Exit Sub
        ' Errors raised by the checks above this line are not caught here; they reach the
        ' caller.
        On Error GoTo Errore
        ' Single quotes in IsoC are doubled because IsoC is placed inside quoted SQL literals
        ' below.
        IsoC = Replace(IsoC, "'", "''")
        ' Only parsable strings set the range. A missing bound is read from the project's
        ' IdDateStart or IdDateProroga.
        If IsDate(InizioP) Then MyData = CDate(InizioP)
        If IsDate(FineP) Then DataFine = CDate(FineP)
        If (IsNt(MyData) Or IsNt(DataFine)) Then
            sql = " Select  IdDateStart, IdDateProroga from progetti"
            ' The call has already returned when C_Progetto was missing, so this test passes here
            ' and the lookup always reads the single project row by its id.
            If Not IsNt(C_Progetto) Then

                sql += vbCrLf &
                            " where id = " & C_Progetto
            End If
            With rrcd3
                ' rrcd3 and cn are shared objects of the module. The recordset is opened with a
                ' keyset cursor and pessimistic locking. It must be closed on every way out of
                ' this block, as both branches below do, because the same recordset is opened
                ' again for the date aggregates.
                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            End With
            ' An unknown project ends the call before anything is deleted or written.
            If Not rrcd3.EOF Then
                ' Each bound is filled only when it is still missing. A start date supplied by the
                ' caller therefore survives even when the project has its own IdDateStart.
                If IsNt(MyData) Then MyData = rrcd3.Fields("IdDateStart").Value

                If IsNt(DataFine) Then DataFine = rrcd3.Fields("IdDateProroga").Value
            Else
                rrcd3.Close()
                Exit Sub
            End If
            rrcd3.Close()
        End If
        sql = "SELECT "
        ' One aggregate row gives the earliest and latest transaction, report and invoice dates
        ' among the project's entries. When the project has no entries, every column of that row
        ' comes back null.
        sql += vbCrLf & " Min(dataTransazione) as MinDataBil" & vbCrLf &
            ", Min(dataReport) AS MinDataReport" & vbCrLf &
            ", Min(DataFattura) as MinDataDoc" & vbCrLf &
            ",Max(dataTransazione) as DataBil" & vbCrLf &
            ", Max(dataReport) AS DataReport" & vbCrLf &
            ", Max(DataFattura) as DataDoc "
        ' The ledger table named by NomeContabilità is read here and updated at the end, so the
        ' range and the updates always refer to the same table.
        sql += vbCrLf & " FROM " & NomeContabilità
        If Not IsNt(C_Progetto) Then

            ' Unlike the ledger updates further down, this condition has no surrounding
            ' parentheses, so the Stringa_Unione text is appended directly after the project test.
            sql += vbCrLf &
                        " where idProgettorendiconto = " & C_Progetto
            ' Whenever S_Unione is set, Stringa_Unione is appended inside the parentheses of
            ' the project condition. Its text must therefore read as a continuation of that
            ' condition.
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
        End If

        With rrcd3
            ' An aggregate without GROUP BY always yields exactly one row, so the EOF test below
            ' passes even for a project without entries, and the null checks handle that case.
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        End With
        ' The range only widens. The earliest transaction, report and invoice dates of the
        ' project's entries can push MyData back, and the latest ones push DataFine forward.
        ' Caller-supplied bounds are never narrowed.
        If Not rrcd3.EOF Then
            ' A null aggregate falls back to the current bound, which turns the comparison into a
            ' no-op. Example: with MyData at 1 March and MinDataBil at 15 February, MyData moves
            ' to 15 February, and the month alignment further down then makes it 1 February.
            MinData = If(IsDBNull(rrcd3.Fields("MinDataBil").Value), MyData, rrcd3.Fields("MinDataBil").Value)
            If MinData < MyData Then MyData = MinData
            MinData = If(IsDBNull(rrcd3.Fields("MinDataReport").Value), MyData, rrcd3.Fields("MinDataReport").Value)
            If MinData < MyData Then MyData = MinData
            MinData = If(IsDBNull(rrcd3.Fields("MinDataDoc").Value), MyData, rrcd3.Fields("MinDataDoc").Value)
            If MinData < MyData Then MyData = MinData
            MinData = If(IsDBNull(rrcd3.Fields("MinDataDoc").Value), MyData, rrcd3.Fields("MinDataDoc").Value)
            If MinData < MyData Then MyData = MinData
            ' From here on MinData holds maxima. It is reused for the latest transaction, report
            ' and invoice dates, and each of them can only move DataFine later.
            MinData = If(IsDBNull(rrcd3.Fields("DataBil").Value), DataFine, rrcd3.Fields("DataBil").Value)
            If MinData > DataFine Then DataFine = MinData
            MinData = If(IsDBNull(rrcd3.Fields("DataReport").Value), DataFine, rrcd3.Fields("DataReport").Value)
            If MinData > DataFine Then DataFine = MinData
            MinData = If(IsDBNull(rrcd3.Fields("DataDoc").Value), DataFine, rrcd3.Fields("DataDoc").Value)
            If MinData > DataFine Then DataFine = MinData
        End If
        ' rrcd3 is not used again in this method. Every later step runs as a command on cn.
        rrcd3.Close()
        ' Both bounds must be dates for the range filters below. Otherwise the call ends before
        ' the rate table is emptied.
        If Not IsDate(MyData) Then Exit Sub
        If Not IsDate(DataFine) Then Exit Sub
        ' The start moves to the first of its month so the between filters on Inizio include
        ' the month of the earliest date. For example, 17 March becomes 1 March. DataFine is
        ' not moved.
        MyData = DateSerial(Year(MyData), Month(MyData), 1)
        ' The working table is emptied for the project before every rebuild. The NOT EXISTS
        ' guards in the inserts therefore only keep one statement from repeating months that
        ' an earlier statement added in this same call.
        sql = " DELETE FROM " & " CambiaDiretto" & NomePc
        ' Stringa_UnioneIDProg is appended inside the same parentheses as IdProgetto = C_Progetto,
        ' before the bracket that closes a few lines down. Its text must therefore continue that
        ' condition.
        sql = sql & vbCrLf & " WHERE (IdProgetto =" & C_Progetto
        If S_Unione = True Then
            sql = sql & Stringa_UnioneIDProg
        End If
        sql = sql & vbCrLf & ")"
        ' The delete has no date filter. Every stored month of the project goes, including months
        ' outside the new range, for any mode that got this far.
        cn.Execute(sql)
        ' First pass, for every source except 5. Modes 1-4 and 6 write rows that convert
        ' ledger currencies into euro, with IdValutaR 1001, TassoBase equal to Tasso and
        ' Dividi 1. Mode 7 writes fixed rates that already target IdDest.
        If (QualeUsoD >= 1 And QualeUsoD <= 4) Or (QualeUsoD > 5) Then
            ' Every select that follows must return ten columns in exactly this order, because the
            ' insert maps them by position: project, Inizio, Fine, IsoValuta, IsoValutaR,
            ' IdValuta, IdValutaR, Tasso, TassoBase, Dividi.
            sql = " INSERT INTO " & " CambiaDiretto" & NomePc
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
            ' Modes 1 and 2 match currencies by ISO code and keep only currencies that appear
            ' in the project's ledger. The group by folds one row per ledger entry into one
            ' row per currency and month.
            If QualeUsoD = 1 Or QualeUsoD = 2 Then

                sql = sql & vbCrLf & " Select"
                ' The project id comes from the ledger entry. When S_Unione is set, entries of any
                ' project admitted by Stringa_Unione produce rows under their own project id, not
                ' only under C_Progetto.
                sql = sql & vbCrLf & " P.IdProgettorendiconto"
                sql = sql & vbCrLf & " , CIE.Inizio"
                sql = sql & vbCrLf & " , CIE.Fine"
                sql = sql & vbCrLf & " , CIE.IsoValuta"
                ' Columns map in order to the insert list: IsoValutaR 'Euro', IdValutaR 1001,
                ' Tasso and TassoBase both equal to the source rate, and Dividi 1. The
                ' euro-target ledger updates read only rows with IdValutaR 1001.
                sql = sql & vbCrLf & " , 'Euro' AS Expr1"
                ' V.Id goes into IdValuta. That is the key the ledger lookups later match against
                ' each entry's IdValuta.
                sql = sql & vbCrLf & " , V.Id"
                sql = sql & vbCrLf & " , 1001 AS Expr2"
                sql = sql & vbCrLf & " , CIE.Tasso"
                sql = sql & vbCrLf & " , CIE.Tasso AS Expr3"
                ' Dividi 1 on these euro rows is the value the euro path later copies into the
                ' Dividi of entries in other currencies.
                sql = sql & vbCrLf & " , 1"
                sql = sql & vbCrLf & " FROM  "
                If QualeUsoD = 1 Then
                    ' Here CambiInfoEuro and CambiUIC are read through the same columns (Inizio,
                    ' Fine, IsoValuta, Tasso), keyed by ISO code rather than by currency id.
                    sql = sql & " CambiInfoEuro  "
                Else
                    If QualeUsoD = 2 Then

                        sql = sql & " CambiUIC  "
                    End If
                End If
                sql = sql & vbCrLf & " AS CIE "
                ' The join matches the source's code against valute.Descrizione. A source currency
                ' without a matching valute row produces no rate row, and its entries later find
                ' no rate.
                sql = sql & vbCrLf & " INNER JOIN  valute AS V ON CIE.IsoValuta = V.Descrizione "
                ' Joining the ledger yields one row per entry in that currency, and the group by
                ' below folds them together. A currency with no entries in the project gets no row
                ' at all.
                sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P ON V.Id = P.IdValuta"
                sql = sql & vbCrLf & " where ("
                ' Only source periods whose Inizio lies between the month-aligned start and
                ' DataFine are copied. Example: with DataFine on 20 March, a period starting 1
                ' March is copied, but one starting 1 April is not.
                sql = sql & " CIE.inizio between " & StringaData(MyData) & " and " & StringaData(DataFine)
                sql = sql & ") "
                ' Source rows starting on day 31 are never copied for modes 1 and 2.
                sql = sql & vbCrLf & " and Not ( Day(CIE.inizio) = 31)"
                sql = sql & " and (IdProgettoRendiconto =" & C_Progetto
                If S_Unione = True Then
                    sql = sql & Stringa_Unione
                End If
                sql = sql & vbCrLf & ")"
                ' The guard reads the table as it stands. It looks for a row of the same month
                ' whose IsoValuta equals IsoC and whose target is IdDest, not for a row of the
                ' source currency.
                sql = sql & vbCrLf & " And Not EXISTS ( select Inizio from " & "CambiaDiretto" & NomePc & " CD"
                sql = sql & vbCrLf & " WHERE IdProgetto = P.IdProgettorendiconto"
                sql = sql & vbCrLf & " And Inizio = CIE.Inizio"
                sql = sql & vbCrLf & " AND  CD.IdValutaR =" & IdDest & " "
                sql = sql & vbCrLf & " And     CD.IsoValuta='" & IsoC & "')"
                ' Tasso is part of the group key. Two source rows for the same currency and month
                ' with different rates therefore still give two rate rows, and the ledger lookups
                ' later fold them with Max.
                sql = sql & vbCrLf & " GROUP BY "
                sql = sql & vbCrLf & " P.IdProgettorendiconto"
                sql = sql & vbCrLf & " , CIE.Inizio"
                sql = sql & vbCrLf & " , CIE.Fine"
                sql = sql & vbCrLf & " , CIE.IsoValuta"
                sql = sql & vbCrLf & " , V.Id"
                sql = sql & vbCrLf & " , CIE.Tasso"

            Else
                ' Modes 3, 4 and 6 read rates stored per project and currency, matched by id.
                ' This branch has no Inizio range filter, so every stored month of the project
                ' is copied.
                If QualeUsoD = 3 Or QualeUsoD = 4 Or QualeUsoD = 6 Then

                    ' These tables already carry IdProgetto and IdValuta, so no ledger join is
                    ' needed. A stored rate is copied whether or not the project has entries in
                    ' that currency.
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
                    If QualeUsoD = 3 Then
                        sql = sql & vbCrLf & "  cambi "
                    Else
                        If QualeUsoD = 4 Then

                            sql = sql & vbCrLf & "  CambiDiretti  "
                        Else
                            If QualeUsoD = 6 Then

                                sql = sql & vbCrLf & "  cambiAvgIE  "
                            End If
                        End If
                    End If
                    sql = sql & vbCrLf & " AS CIE "
                    ' The currency is matched by id, and its code is taken from
                    ' valute.Descrizione. That code fills IsoValuta for the later code-based
                    ' comparisons.
                    sql = sql & vbCrLf & " INNER JOIN   valute AS V ON CIE.IdValuta = V.Id "
                    ' This guard compares IdValuta with V.Id, so it works per currency. The guard
                    ' of modes 1 and 2 compares IsoValuta with IsoC instead.
                    sql = sql & vbCrLf & " WHERE NOT EXISTS ( select Inizio from " & "CambiaDiretto" & NomePc & " CD"
                    sql = sql & vbCrLf & "                      WHERE IdProgetto = CIE.idProgetto"
                    sql = sql & vbCrLf & "                      AND Inizio =CIE.Inizio"
                    sql = sql & vbCrLf & "                      AND CD.IdValuta = V.Id )"
                    ' C_Progetto has already passed the entry check, so this project filter is
                    ' always added. It is the only limit on this copy, since there is no date
                    ' condition.
                    If Not IsNt(C_Progetto) Then

                        sql = sql & vbCrLf & " AND  "
                        ' Whatever condition Stringa_UnionePP carries is combined with
                        ' CIE.IdProgetto = C_Progetto before the bracket closes.
                        sql = sql & vbCrLf & "  ( CIE.IdProgetto = " & C_Progetto
                        If S_Unione = True Then
                            ' The replacement is written back into the shared
                            ' Stringa_UnionePP, so its later users also see CIE. in place of
                            ' P.
                            Stringa_UnionePP = Replace(Stringa_UnionePP, "P.", "CIE.")
                            sql = sql & Stringa_UnionePP
                        End If
                        sql = sql & vbCrLf & " )"
                    End If
                    ' Grouping by project, month, currency and rate folds exact duplicate rows of
                    ' the source into one.
                    sql = sql & vbCrLf & " GROUP BY "
                    sql = sql & vbCrLf & " CIE.Inizio"
                    sql = sql & vbCrLf & " , CIE.Fine"
                    sql = sql & vbCrLf & " , V.Descrizione"
                    sql = sql & vbCrLf & " , V.Id"
                    sql = sql & vbCrLf & " , CIE.Tasso"
                    sql = sql & vbCrLf & " , CIE.IdProgetto"
                Else
                    ' Fixed rates: each row already names its report currency, TassoBase is 1
                    ' and Dividi comes from CambiFissi. No cross-rate step follows for mode 7.
                    If QualeUsoD = 7 Then

                        ' Mode 7 fills all ten columns from CambiFissi itself. IsoValuta and
                        ' IsoValutaR come from the two valute joins, TassoBase is fixed at 1 and
                        ' Dividi is copied, so each fixed rate decides for itself whether entries
                        ' are divided or multiplied.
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
                        ' Unlike modes 3, 4 and 6, mode 7 limits the copy to the month range, and
                        ' it uses Stringa_UnioneIDProg for the additional project condition.
                        sql = sql & vbCrLf & " WHERE (IdProgetto =" & C_Progetto
                        If S_Unione = True Then
                            sql = sql & Stringa_UnioneIDProg
                        End If
                        sql = sql & vbCrLf & ")"

                        ' Only fixed rates whose report currency is IdDest are taken.
                        sql = sql & vbCrLf & " AND  (CIE.IdValutaReport =" & IdDest & " )"
                        ' The range applies to Inizio only. A fixed rate that starts before the
                        ' month-aligned MyData is not copied, even when its Fine reaches into the
                        ' range.
                        sql = sql & vbCrLf & " AND (" & " CIE.inizio between " & StringaData(MyData) & " and " & StringaData(DataFine)
                        sql = sql & vbCrLf & " ) "
                        sql = sql & vbCrLf & " And Not EXISTS ( select Inizio from " & "CambiaDiretto" & NomePc & " CD"
                        sql = sql & vbCrLf & " WHERE IdProgetto = " & "CIE.IdProgetto"
                        sql = sql & vbCrLf & " And Inizio = CIE.Inizio"
                        sql = sql & vbCrLf & " AND  CD.IdValuta  =CIE.IdValuta  "
                        sql = sql & vbCrLf & " AND  CD.IdValutaR =CIE.IdValutaReport)"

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

                    End If
                End If
            End If
            ' One statement runs for whichever mode was built. Mode 5 skips this block, so nothing
            ' has been inserted for it yet.
            cn.Execute(sql)
        End If
        ' This delete has no project filter, so it drops reversed periods for every project
        ' held in the table.
        ModuliUniversali.TblInput3 = "Delete FROM " & "CambiaDiretto" & NomePc & " WHERE Fine < Inizio"
        ' The text is kept in ModuliUniversali.TblInput3 and run through EseguiSqlComm instead of
        ' cn.Execute. sql is not changed by this step.
        EseguiSqlComm(ModuliUniversali.TblInput3)
        ' Second pass, for modes 1-4 and 6 with a non-euro target. The same source rates are
        ' added again, aimed at IdDest/IsoC with TassoBase 0. The updates below fill TassoBase
        ' with the target's own rate.
        If QualeUsoD < 5 Or QualeUsoD = 6 Then
            If IdDest <> 1001 Then
                ' The column order is the same as in the first pass. Only the values selected
                ' below differ.
                sql = " INSERT INTO " & " CambiaDiretto" & NomePc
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

                If QualeUsoD = 1 Or QualeUsoD = 2 Then

                    sql = sql & vbCrLf & " SELECT"
                    sql = sql & vbCrLf & " P.IdProgettorendiconto"
                    sql = sql & vbCrLf & " , CIE.Inizio"
                    sql = sql & vbCrLf & " , CIE.Fine"
                    sql = sql & vbCrLf & " , CIE.IsoValuta"
                    ' Unlike the first pass, IsoValutaR and IdValutaR hold the reporting
                    ' currency here, and TassoBase starts at 0.
                    sql = sql & vbCrLf & " , '" & IsoC & "' AS Expr1"
                    sql = sql & vbCrLf & " , V.Id"
                    ' IdDest is written as the target id. These are therefore the rows the
                    ' non-euro ledger lookup reads, since that lookup filters on IdValutaR =
                    ' IdDest.
                    sql = sql & vbCrLf & " , " & IdDest & " AS Expr2"
                    sql = sql & vbCrLf & " , CIE.Tasso"
                    sql = sql & vbCrLf & " , 0 AS Expr3"
                    sql = sql & vbCrLf & " , 1"
                    sql = sql & vbCrLf & " FROM  "

                    If QualeUsoD = 1 Then
                        sql = sql & " CambiInfoEuro  "
                    Else
                        If QualeUsoD = 2 Then

                            sql = sql & " CambiUIC  "
                        End If
                    End If
                    sql = sql & vbCrLf & " AS CIE "
                    ' The joins are the same as in the first pass, so the same currencies and
                    ' months qualify. Only the target columns differ.
                    sql = sql & vbCrLf & " INNER JOIN  valute AS V ON CIE.IsoValuta = V.Descrizione "
                    sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P ON V.Id = P.IdValuta"
                    sql = sql & " where ("
                    sql = sql & " CIE.inizio between " & StringaData(MyData) & " and " & StringaData(DataFine)
                    sql = sql & ") "
                    If Not QualeUsoD = 5 Then
                        sql = sql & vbCrLf & " and Not ( Day(CIE.inizio) = 31)"
                    End If
                    sql = sql & " and (IdProgettoRendiconto =" & C_Progetto
                    If S_Unione = True Then
                        sql = sql & Stringa_Unione
                    End If
                    If QualeUsoD = 5 Then
                        sql = sql & " AND NOT CIE.IsoValuta like 'USD' "
                    End If
                    sql = sql & vbCrLf & ")"
                    ' The guard checks only the month and the target. First-pass rows carry
                    ' IdValutaR 1001, which differs from IdDest in this branch, so they never
                    ' block these inserts.
                    sql = sql & vbCrLf & " And Not EXISTS ( select Inizio from " & "CambiaDiretto" & NomePc & " CD"
                    sql = sql & vbCrLf & " WHERE IdProgetto = P.IdProgettorendiconto"
                    sql = sql & vbCrLf & " And Inizio = CIE.Inizio"
                    sql = sql & vbCrLf & " AND  CD.IdValutaR =" & IdDest & " )"
                    sql = sql & vbCrLf & " GROUP BY "
                    sql = sql & vbCrLf & " P.IdProgettorendiconto"
                    sql = sql & vbCrLf & " , CIE.Inizio"
                    sql = sql & vbCrLf & " , CIE.Fine"
                    sql = sql & vbCrLf & " , CIE.IsoValuta"
                    sql = sql & vbCrLf & " , V.Id"
                    sql = sql & vbCrLf & " , CIE.Tasso"
                Else
                    If QualeUsoD = 3 Or QualeUsoD = 4 Or QualeUsoD = 6 Then

                        sql = sql & vbCrLf & "  SELECT       "
                        sql = sql & vbCrLf & "  CIE.IdProgetto"
                        sql = sql & vbCrLf & " , CIE.Inizio"
                        sql = sql & vbCrLf & " , CIE.Fine"
                        sql = sql & vbCrLf & " , V.Descrizione"
                        sql = sql & vbCrLf & " , '" & IsoC & "' AS Expr1"
                        sql = sql & vbCrLf & " , V.Id"
                        sql = sql & vbCrLf & " , " & IdDest & " AS Expr2"
                        sql = sql & vbCrLf & " , CIE.Tasso"
                        sql = sql & vbCrLf & " , 0 AS Expr3"
                        sql = sql & vbCrLf & " , 1 AS Expr4"
                        sql = sql & vbCrLf & " FROM "

                        If QualeUsoD = 3 Then
                            sql = sql & vbCrLf & "  cambi "
                        Else
                            If QualeUsoD = 4 Then

                                sql = sql & vbCrLf & "  CambiDiretti  "
                            Else
                                If QualeUsoD = 6 Then

                                    sql = sql & vbCrLf & "  cambiAvgIE  "
                                End If
                            End If
                        End If
                        sql = sql & vbCrLf & " AS CIE "
                        sql = sql & vbCrLf & " INNER JOIN   valute AS V ON CIE.IdValuta = V.Id "
                        ' Here the copy is limited by project and by the month range, while the
                        ' first pass for these modes had only the project filter. Stored months
                        ' outside the range therefore get a euro row but no row toward IdDest.
                        sql = sql & vbCrLf & " WHERE (IdProgetto =" & C_Progetto
                        If S_Unione = True Then
                            sql = sql & Stringa_UnioneIDProg
                        End If
                        sql = sql & vbCrLf & ")"

                        sql = sql & vbCrLf & " AND (" & " CIE.inizio between " & StringaData(MyData) & " and " & StringaData(DataFine)
                        sql = sql & vbCrLf & " ) "
                        sql = sql & vbCrLf & " And Not EXISTS ( select Inizio from " & "CambiaDiretto" & NomePc & " CD"
                        sql = sql & vbCrLf & " WHERE IdProgetto = " & "CIE.IdProgetto"
                        sql = sql & vbCrLf & " And Inizio = CIE.Inizio"
                        sql = sql & vbCrLf & " AND  CD.IdValutaR =" & IdDest & " )"
                        sql = sql & vbCrLf & " GROUP BY "
                        sql = sql & vbCrLf & " CIE.Inizio"
                        sql = sql & vbCrLf & " , CIE.Fine"
                        sql = sql & vbCrLf & " , V.Descrizione"
                        sql = sql & vbCrLf & " , V.Id"
                        sql = sql & vbCrLf & " , CIE.Tasso"
                        sql = sql & vbCrLf & " , CIE.IdProgetto"
                    End If
                End If

                cn.Execute(sql)
            End If
            ' TassoBase takes the same source's rate of the reporting currency for the same
            ' month. Modes 1 and 2 match it by ISO code, modes 3, 4 and 6 by id. The NOT ... IS
            ' NULL guard leaves TassoBase at 0, rather than null, in months without a target
            ' rate.
            If IdDest <> 1001 And (QualeUsoD = 1 Or QualeUsoD = 2 Or QualeUsoD = 3 Or QualeUsoD = 4 Or QualeUsoD = 6) Then
                ' The scalar subquery reads the source rate of the row's target currency for the
                ' row's own month. It is correlated on month and currency only, so the source must
                ' hold at most one such rate. Otherwise the statement fails and the handler moves
                ' on with TassoBase still 0.
                sql = " UPDATE " & "CambiaDiretto" & NomePc & " SET TassoBase ="
                sql = sql & vbCrLf & "(Select Tasso FROM"
                If QualeUsoD = 1 Then
                    sql = sql & " CambiInfoEuro  "
                Else
                    If QualeUsoD = 2 Then

                        sql = sql & " CambiUIC  "
                    Else
                        If QualeUsoD = 3 Then
                            sql = sql & vbCrLf & "  cambi "
                        Else
                            If QualeUsoD = 4 Then
                                sql = sql & vbCrLf & "  CambiDiretti  "
                            Else
                                If QualeUsoD = 6 Then

                                    sql = sql & vbCrLf & "  cambiAvgIE  "
                                End If
                            End If
                        End If
                    End If
                End If
                sql = sql & vbCrLf & " Where Inizio = " & "CambiaDiretto" & NomePc & ".Inizio"
                If QualeUsoD = 1 Or QualeUsoD = 2 Then

                    sql = sql & vbCrLf & " AND IsoValuta= " & "CambiaDiretto" & NomePc & ".IsoValutaR"
                Else
                    If QualeUsoD = 3 Or QualeUsoD = 4 Or QualeUsoD = 6 Then
                        sql = sql & vbCrLf & " AND IdValuta= " & "CambiaDiretto" & NomePc & ".IdValutaR"
                    End If
                End If
                sql = sql & vbCrLf & " )"

                ' The rate-table updates filter on IdProgetto = C_Progetto alone, without the
                ' Stringa_Unione extension. Rows written for other joined projects keep the values
                ' their inserts gave them.
                sql = sql & vbCrLf & " WHERE IdProgetto =" & C_Progetto
                sql = sql & vbCrLf & " AND ("
                sql = sql & " inizio between " & StringaData(MyData) & " and " & StringaData(DataFine)
                sql = sql & vbCrLf & " ) "

                ' Only rows whose target code is IsoC are filled, which are the second-pass rows.
                ' First-pass rows carry 'Euro' as their target code.
                sql = sql & vbCrLf & " AND  IsoValutaR= " & "'" & IsoC & "'"
                sql = sql & vbCrLf & " AND NOT (Select Tasso FROM"
                If QualeUsoD = 1 Then
                    sql = sql & " CambiInfoEuro  "
                Else
                    If QualeUsoD = 2 Then

                        sql = sql & " CambiUIC  "
                    Else
                        If QualeUsoD = 3 Then
                            sql = sql & vbCrLf & "  cambi "
                        Else
                            If QualeUsoD = 4 Then
                                sql = sql & vbCrLf & "  CambiDiretti  "
                            Else
                                If QualeUsoD = 6 Then

                                    sql = sql & vbCrLf & "  cambiAvgIE  "
                                End If
                            End If
                        End If
                    End If
                End If
                sql = sql & vbCrLf & " Where Inizio = " & "CambiaDiretto" & NomePc & ".Inizio"
                If QualeUsoD = 1 Or QualeUsoD = 2 Then

                    sql = sql & vbCrLf & " AND IsoValuta= " & "CambiaDiretto" & NomePc & ".IsoValutaR"
                Else
                    If QualeUsoD = 3 Or QualeUsoD = 4 Or QualeUsoD = 6 Then
                        sql = sql & vbCrLf & " AND IdValuta= " & "CambiaDiretto" & NomePc & ".IdValutaR"
                    End If
                End If
                sql = sql & vbCrLf & " ) IS NULL "
                cn.Execute(sql)

            Else
                ' With a euro target the base is 1, since the first-pass rates are already
                ' against euro.
                If IdDest = 1001 And (QualeUsoD = 1 Or QualeUsoD = 2 Or QualeUsoD = 3 Or QualeUsoD = 4 Or QualeUsoD = 6) Then

                    ' Every row of the project in range gets TassoBase 1. This includes first-pass
                    ' rows, whose TassoBase the insert had set equal to Tasso. The euro path later
                    ' reads Tasso alone, so this base is only kept consistent.
                    sql = " UPDATE " & "CambiaDiretto" & NomePc & " SET TassoBase =1"
                    sql = sql & vbCrLf & " WHERE IdProgetto =" & C_Progetto
                    sql = sql & vbCrLf & " AND ("
                    sql = sql & " inizio between " & StringaData(MyData) & " and " & StringaData(DataFine)
                    sql = sql & vbCrLf & " ) "

                    cn.Execute(sql)
                End If
            End If
            If IdDest <> 1001 And (QualeUsoD = 1 Or QualeUsoD = 2 Or QualeUsoD = 3 Or QualeUsoD = 4 Or QualeUsoD = 6) Then
                ' This statement has the same text and filters as the TassoBase fill just before.
                ' It writes the same subquery values to the same rows, so the result after both
                ' runs equals the result after one.
                sql = " UPDATE " & "CambiaDiretto" & NomePc & " SET TassoBase ="
                sql = sql & vbCrLf & "(Select Tasso FROM"
                If QualeUsoD = 1 Then
                    sql = sql & " CambiInfoEuro  "
                Else
                    If QualeUsoD = 2 Then

                        sql = sql & " CambiUIC  "
                    Else
                        If QualeUsoD = 3 Then
                            sql = sql & vbCrLf & "  cambi "
                        Else
                            If QualeUsoD = 4 Then
                                sql = sql & vbCrLf & "  CambiDiretti  "
                            Else
                                If QualeUsoD = 6 Then

                                    sql = sql & vbCrLf & "  cambiAvgIE  "
                                End If
                            End If
                        End If
                    End If
                End If
                sql = sql & vbCrLf & " Where Inizio = " & "CambiaDiretto" & NomePc & ".Inizio"
                If QualeUsoD = 1 Or QualeUsoD = 2 Then

                    sql = sql & vbCrLf & " AND IsoValuta= " & "CambiaDiretto" & NomePc & ".IsoValutaR"
                Else
                    If QualeUsoD = 3 Or QualeUsoD = 4 Or QualeUsoD = 6 Then
                        sql = sql & vbCrLf & " AND IdValuta= " & "CambiaDiretto" & NomePc & ".IdValutaR"
                    End If
                End If
                sql = sql & vbCrLf & " )"

                sql = sql & vbCrLf & " WHERE IdProgetto =" & C_Progetto
                sql = sql & vbCrLf & " AND ("
                sql = sql & " inizio between " & StringaData(MyData) & " and " & StringaData(DataFine)
                sql = sql & vbCrLf & " ) "

                sql = sql & vbCrLf & " AND  IsoValutaR= " & "'" & IsoC & "'"
                sql = sql & vbCrLf & " AND NOT (Select Tasso FROM"
                If QualeUsoD = 1 Then
                    sql = sql & " CambiInfoEuro  "
                Else
                    If QualeUsoD = 2 Then

                        sql = sql & " CambiUIC  "
                    Else
                        If QualeUsoD = 3 Then
                            sql = sql & vbCrLf & "  cambi "
                        Else
                            If QualeUsoD = 4 Then
                                sql = sql & vbCrLf & "  CambiDiretti  "
                            Else
                                If QualeUsoD = 6 Then

                                    sql = sql & vbCrLf & "  cambiAvgIE  "
                                End If
                            End If
                        End If
                    End If
                End If
                sql = sql & vbCrLf & " Where Inizio = " & "CambiaDiretto" & NomePc & ".Inizio"
                If QualeUsoD = 1 Or QualeUsoD = 2 Then

                    sql = sql & vbCrLf & " AND IsoValuta= " & "CambiaDiretto" & NomePc & ".IsoValutaR"
                Else
                    If QualeUsoD = 3 Or QualeUsoD = 4 Or QualeUsoD = 6 Then
                        sql = sql & vbCrLf & " AND IdValuta= " & "CambiaDiretto" & NomePc & ".IdValutaR"
                    End If
                End If
                sql = sql & vbCrLf & " ) IS NULL"
                cn.Execute(sql)
            Else
                If IdDest = 1001 And (QualeUsoD = 1 Or QualeUsoD = 2 Or QualeUsoD = 3 Or QualeUsoD = 4 Or QualeUsoD = 6) Then

                    sql = " UPDATE " & "CambiaDiretto" & NomePc & " SET TassoBase =1"
                    sql = sql & vbCrLf & " WHERE IdProgetto =" & C_Progetto
                    sql = sql & vbCrLf & " AND ("
                    sql = sql & " inizio between " & StringaData(MyData) & " and " & StringaData(DataFine)
                    sql = sql & vbCrLf & " ) "

                    cn.Execute(sql)
                End If
            End If
            If IdDest <> 1001 And (QualeUsoD = 1 Or QualeUsoD = 2 Or QualeUsoD = 3 Or QualeUsoD = 4 Or QualeUsoD = 6) Then
                ' This must run before the cross-rate update below. The reporting currency's
                ' own row moves its rate into TassoBase, sets Tasso to 1 and is relabelled
                ' Euro/1001. Its IsoValuta then differs from IsoValutaR, so the next statement
                ' turns it into Tasso = that rate, which is the rate applied to euro entries.
                sql = " UPDATE " & "CambiaDiretto" & NomePc & " SET TassoBase =tasso, Tasso = 1 ,IdValuta = 1001, IsoValuta = 'Euro', Dividi =0"
                ' The filter picks the reporting currency's own row, written by the second pass
                ' with IsoValuta and IsoValutaR both equal to IsoC and IdValuta equal to IdDest.
                ' For modes 1 and 2 that row exists only when the project has entries in the
                ' reporting currency, because those inserts join the ledger.
                sql = sql & vbCrLf & " WHERE IdProgetto =" & C_Progetto
                sql = sql & vbCrLf & " AND ("
                sql = sql & " inizio between " & StringaData(MyData) & " and " & StringaData(DataFine)
                sql = sql & vbCrLf & " ) "
                sql = sql & vbCrLf & " AND (IsoValuta= IsoValutaR)"
                sql = sql & vbCrLf & " AND (IdValuta= " & IdDest & ")"
                ' After this the relabelled row no longer satisfies IsoValuta = IsoValutaR. The
                ' final self-conversion update, which sets Tasso to 1 for such rows, therefore
                ' leaves its rate alone.
                cn.Execute(sql)

                ' This turns each euro-based rate into a cross rate toward the reporting
                ' currency. Example: a ledger currency with Tasso 4 and a reporting currency
                ' with TassoBase 2 gives Tasso 2/4 = 0.5 and TassoBase 1. With Dividi 0, an
                ' entry of 100 then becomes 50. A row whose TassoBase is still 0 ends with
                ' Tasso 0.
                sql = " UPDATE " & "CambiaDiretto" & NomePc & " SET tasso= TassoBase/tasso, TassoBase = 1  , Dividi =0"
                sql = sql & vbCrLf & " WHERE IdProgetto =" & C_Progetto
                sql = sql & vbCrLf & " AND ("
                sql = sql & " inizio between " & StringaData(MyData) & " and " & StringaData(DataFine)
                sql = sql & vbCrLf & " ) "
                ' Example for the relabelled row: TassoBase 2 and Tasso 1 give Tasso 2/1 = 2 and
                ' TassoBase 1. A euro entry of 100 then becomes 200, because Dividi 0 makes the
                ' ledger step multiply.
                sql = sql & vbCrLf & " AND NOT (IsoValuta= IsoValutaR)"
                sql = sql & vbCrLf & " AND IsoValutaR Like '" & IsoC & "'"
                cn.Execute(sql)
            End If
        End If
        ' Mode 5 uses CambiUN. Ledger currencies other than USD and IdDest get rows toward
        ' IdDest with TassoBase 0. Every row is filed under C_Progetto, because neither the
        ' select nor the group by carries the entry's own project.
        If QualeUsoD = 5 Then
            sql = " INSERT INTO " & " CambiaDiretto" & NomePc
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
            sql = sql & vbCrLf & " SELECT"
            ' The project id is written as a literal, which is why the group by below can leave
            ' the project out.
            sql = sql & vbCrLf & " " & C_Progetto & ""
            sql = sql & vbCrLf & " , CIE.Inizio"
            sql = sql & vbCrLf & " , CIE.Fine"
            sql = sql & vbCrLf & " , CIE.IsoValuta"
            sql = sql & vbCrLf & " , '" & IsoC & "' AS Expr1"
            sql = sql & vbCrLf & " , V.Id"
            sql = sql & vbCrLf & " , " & IdDest & " AS Expr2"
            sql = sql & vbCrLf & " , CIE.Tasso"
            sql = sql & vbCrLf & " , 0 AS Expr3"
            sql = sql & vbCrLf & " , 1"
            sql = sql & vbCrLf & " FROM  "
            sql = sql & " CambiUN  "
            sql = sql & vbCrLf & " AS CIE "
            sql = sql & vbCrLf & " INNER JOIN  valute AS V ON CIE.IsoValuta = V.Descrizione "
            sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P ON V.Id = P.IdValuta"
            sql = sql & vbCrLf & " where ("
            ' As with modes 1 and 2, CambiUN rows are matched by ISO code and must start inside
            ' the month-aligned range.
            sql = sql & " CIE.inizio between " & StringaData(MyData) & " and " & StringaData(DataFine)
            sql = sql & ") "
            sql = sql & vbCrLf & "  AND  (idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If

            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND Not  P.IdValuta = (SELECT Id FROM Valute V WHERE V.Descrizione LIKE 'Usd')"
            ' Entries already in the reporting currency get no rate row. The ledger step copies
            ' them 1:1 instead.
            sql = sql & vbCrLf & " AND Not  P.IdValuta = " & IdDest
            sql = sql & vbCrLf & " And Not EXISTS( select Inizio from " & "CambiaDiretto" & NomePc & " CD"
            sql = sql & vbCrLf & " WHERE IdProgetto = P.IdProgettorendiconto"
            sql = sql & vbCrLf & " And Inizio = CIE.Inizio"
            sql = sql & vbCrLf & " And  CD.IdValutaR =" & IdDest & " "
            sql = sql & vbCrLf & " And  CD.IsoValuta =CIE.IsoValuta)"
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " CIE.Inizio"
            sql = sql & vbCrLf & " , CIE.Fine"
            sql = sql & vbCrLf & " , CIE.IsoValuta"
            sql = sql & vbCrLf & " , V.Id"
            sql = sql & vbCrLf & " , CIE.Tasso"
            cn.Execute(sql)

            ' This insert writes rows for the project's USD entries. Here the project column comes
            ' from the entry, so with S_Unione it follows each joined project, unlike the first
            ' mode 5 insert.
            sql = " INSERT INTO " & " CambiaDiretto" & NomePc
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
            sql = sql & vbCrLf & "  P.IdProgettoRendiconto"
            sql = sql & vbCrLf & "  , CIE.Inizio"
            sql = sql & vbCrLf & "  , CIE.Fine"
            ' The USD row takes the reporting currency's own CambiUN rate as Tasso, with
            ' IsoValutaR limited to IsoC by the filter. It is added only for months where
            ' CambiUN holds IsoC and the ledger has USD entries.
            sql = sql & vbCrLf & "  , 'USD' AS Expr1"
            sql = sql & vbCrLf & "  , CIE.IsoValuta"
            ' The USD id is read by a subquery both here and in the join. valute must therefore
            ' hold exactly one currency whose Descrizione matches 'usd', or the statement fails.
            sql = sql & vbCrLf & "  , (SELECT Id FROM Valute where Descrizione like 'usd')"
            sql = sql & vbCrLf & "  , " & IdDest & " AS Expr2"
            sql = sql & vbCrLf & "  , CIE.Tasso"
            sql = sql & vbCrLf & "  , 0 AS Expr3"
            sql = sql & vbCrLf & "  , 1"
            sql = sql & vbCrLf & "  FROM   CambiUN   AS CIE  "
            ' The join yields one row per USD ledger entry for each CambiUN row. Grouping by
            ' month, rate and project below folds them into one row per month and project.
            sql = sql & vbCrLf & "  INNER JOIN " & NomeContabilità & " P ON P.IdValuta = (SELECT Id FROM Valute V WHERE V.Descrizione LIKE 'Usd')"
            sql = sql & vbCrLf & " where ("
            sql = sql & " CIE.inizio between " & StringaData(MyData) & " and " & StringaData(DataFine)
            sql = sql & ") "
            sql = sql & vbCrLf & "AND (  idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & ")"
            ' Only the CambiUN row of the reporting currency is read, so the month's Tasso written
            ' here is that currency's own rate.
            sql = sql & vbCrLf & " AND (CIE.IsoValuta like '" & IsoC & "' )"
            sql = sql & vbCrLf & "  And Not EXISTS( select Inizio from " & "CambiaDiretto" & NomePc & " CD"
            sql = sql & vbCrLf & "  WHERE IdProgetto = P.IdProgettorendiconto"
            sql = sql & vbCrLf & "  And Inizio = CIE.Inizio"
            sql = sql & vbCrLf & " And  CD.IdValutaR =" & IdDest & " "
            sql = sql & vbCrLf & "  And  CD.IsoValuta =CIE.IsoValuta)"
            sql = sql & vbCrLf & "  GROUP BY "
            sql = sql & vbCrLf & "  CIE.Inizio"
            sql = sql & vbCrLf & "  , CIE.Fine"
            sql = sql & vbCrLf & "  , CIE.IsoValuta"
            sql = sql & vbCrLf & "  , CIE.Tasso"
            sql = sql & vbCrLf & "  , P.idprogettorendiconto"
            cn.Execute(sql)
        Else
            If QualeUsoD = 7 Then
                ' Fixed-rate months with Tasso 0 are removed, so entries in those months find
                ' no row.
                sql = " DELETE FROM " & "CambiaDiretto" & NomePc & " WHERE Tasso =0"
                ' This delete is limited to the project and the range, unlike the earlier delete
                ' of reversed periods.
                sql = sql & vbCrLf & " And IdProgetto =" & C_Progetto
                sql = sql & vbCrLf & " And ("
                sql = sql & " inizio between " & StringaData(MyData) & " And " & StringaData(DataFine)
                sql = sql & vbCrLf & " ) "
                cn.Execute(sql)
            End If
        End If

        ' For a non-USD target, non-USD rows get the target's CambiUN rate for the same month
        ' as TassoBase. Months without that rate keep 0.
        If Not LCase(IsoC) Like "usd" And QualeUsoD = 5 Then
            sql = " UPDATE " & "CambiaDiretto" & NomePc & " Set TassoBase ="
            sql = sql & vbCrLf & "(Select Tasso FROM"
            sql = sql & " CambiUn  "
            sql = sql & vbCrLf & " Where Inizio = " & "CambiaDiretto" & NomePc & ".Inizio"
            ' The target's rate is found by code: CambiUN's IsoValuta is compared with the row's
            ' IsoValutaR, which both mode 5 inserts set to IsoC.
            sql = sql & vbCrLf & " And IsoValuta= " & "CambiaDiretto" & NomePc & ".IsoValutaR"
            sql = sql & vbCrLf & " )"

            sql = sql & vbCrLf & " WHERE IdProgetto =" & C_Progetto
            sql = sql & vbCrLf & " And ("
            sql = sql & " inizio between " & StringaData(MyData) & " And " & StringaData(DataFine)
            sql = sql & vbCrLf & " ) "
            ' USD rows are excluded, so their TassoBase stays 0 until the update after the
            ' cross-rate step sets it to 1. Their Tasso is already the target's rate.
            sql = sql & vbCrLf & " And NOT IsoValuta  Like 'Usd'"
            sql = sql & vbCrLf & " And IsoValutaR  Like '" & IsoC & "'"
            sql = sql & vbCrLf & "AND NOT (Select Tasso FROM"
            sql = sql & " CambiUn  "
            sql = sql & vbCrLf & " Where Inizio = " & "CambiaDiretto" & NomePc & ".Inizio"
            sql = sql & vbCrLf & " AND IsoValuta= " & "CambiaDiretto" & NomePc & ".IsoValutaR"
            sql = sql & vbCrLf & " ) IS NULL"
            cn.Execute(sql)
        Else

            ' With a USD target the CambiUN rates are used as they are, and Dividi stays 1
            ' from the insert. Entries are therefore divided by the rate: 100 at 4 gives 25.
            If LCase(IsoC) Like "usd" And QualeUsoD = 5 Then
                ' With a USD target, every mode 5 row in range gets TassoBase 1. The ledger ratio
                ' Tasso/TassoBase is then the plain CambiUN rate.
                sql = " UPDATE " & "CambiaDiretto" & NomePc & " SET TassoBase =1"
                sql = sql & vbCrLf & " WHERE IdProgetto =" & C_Progetto
                sql = sql & vbCrLf & " AND ("
                sql = sql & " inizio between " & StringaData(MyData) & " and " & StringaData(DataFine)
                sql = sql & vbCrLf & " ) "
                cn.Execute(sql)
            End If
        End If

        Dim IdU As Double = F_Valuta("usd")
        ' Cross rate for non-USD rows, with the same arithmetic as the other sources: Tasso 4
        ' against a target rate of 2 gives 0.5. USD rows keep their Tasso, the target's own
        ' rate, and are multiplied: 100 USD at 2 gives 200.
        If Not LCase(IsoC) Like "usd" And QualeUsoD = 5 Then
            sql = " UPDATE " & "CambiaDiretto" & NomePc & " "
            sql = sql & vbCrLf & "SET "
            sql = sql & vbCrLf & " TassoBase = 1  "
            sql = sql & vbCrLf & ", Dividi =0"
            sql = sql & vbCrLf & ", tasso= TassoBase/tasso"

            sql = sql & vbCrLf & " WHERE IdProgetto =" & C_Progetto
            sql = sql & vbCrLf & " AND ("
            sql = sql & " inizio between " & StringaData(MyData) & " and " & StringaData(DataFine)
            sql = sql & vbCrLf & " ) "
            sql = sql & vbCrLf & " AND NOT (IsoValuta Like 'Usd')"
            sql = sql & vbCrLf & " AND IsoValutaR Like '" & IsoC & "'"
            cn.Execute(sql)

            ' For USD rows only TassoBase and Dividi change. TassoBase 1 makes the ledger ratio
            ' equal to this row's Tasso.
            sql = " UPDATE " & "CambiaDiretto" & NomePc & " "
            sql = sql & vbCrLf & "SET "
            sql = sql & vbCrLf & " TassoBase = 1  "
            sql = sql & vbCrLf & ", Dividi =0"

            sql = sql & vbCrLf & " WHERE IdProgetto =" & C_Progetto
            sql = sql & vbCrLf & " AND ("
            sql = sql & " inizio between " & StringaData(MyData) & " and " & StringaData(DataFine)
            sql = sql & vbCrLf & " ) "
            sql = sql & vbCrLf & " AND (IsoValuta Like 'Usd')"
            sql = sql & vbCrLf & " AND IsoValutaR Like '" & IsoC & "'"
            cn.Execute(sql)

        End If

        ' A currency converted into itself always gets 1 both ways, whatever the source held.
        sql = " UPDATE " & "CambiaDiretto" & NomePc & " SET TassoBase =1, Tasso = 1  , Dividi =0"
        sql = sql & vbCrLf & " WHERE IdProgetto =" & C_Progetto
        sql = sql & vbCrLf & " AND ("
        sql = sql & " inizio between " & StringaData(MyData) & " and " & StringaData(DataFine)
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " AND (IsoValuta= IsoValutaR)"
        cn.Execute(sql)
        ' Any row still without a base rate gets TassoBase 1. This keeps the Tasso/TassoBase
        ' read by the ledger update from dividing by zero or null.
        sql = " UPDATE " & "CambiaDiretto" & NomePc & " SET TassoBase =1"
        sql = sql & vbCrLf & " WHERE IdProgetto =" & C_Progetto
        sql = sql & vbCrLf & " AND ("
        sql = sql & " inizio between " & StringaData(MyData) & " and " & StringaData(DataFine)
        sql = sql & vbCrLf & " ) "

        sql = sql & vbCrLf & " AND (TassoBase IS NULL or TassoBase=0)"
        cn.Execute(sql)
        Dim DataB As Date = F_DataBilancio()
        ' Euro target with modes 1-4 and 6: report amounts come from EuroPrelievi and
        ' EuroDepositi, rounded to 2 decimals, not from the rate table. TassoCambio and Dividi
        ' are only recorded.
        If IdDest = 1001 And (QualeUsoD = 1 Or QualeUsoD = 2 Or QualeUsoD = 3 Or QualeUsoD = 4 Or QualeUsoD = 6) Then

            ' Every unlocked entry in range is relabelled 'Euro' in IsoValuta, whatever its
            ' currency. The ledger currency itself stays in IdValuta, which is what the rate
            ' lookups use.
            sql = " UPDATE " & NomeContabilità & " Set IsoValuta = 'Euro'  "
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            ' This lock filter repeats in every ledger update. ReportLocked must be 0 or null,
            ' and the entry's date must lie in the range and after the project's
            ' DateReportLocked when one is set. DataRep chooses DataReport over
            ' DataTransazione for this test.
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                ' The comparison is strict, so an entry dated exactly on the project's
                ' DateReportLocked counts as locked. Between includes both ends, so entries dated
                ' on MyData or DataFine are in range.
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            End If
            cn.Execute(sql)
            ' Example: an EuroPrelievi of 10.004 becomes an AvereRendiconto of 10. Prelievi map to
            ' AvereRendiconto and Depositi to DareRendiconto, the same pairing the non-euro path
            ' uses.
            sql = " UPDATE " & NomeContabilità & " Set AvereRendiconto = Round(EuroPrelievi,2) "
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            End If
            cn.Execute(sql)
            ' The filters match the AvereRendiconto update, so both sides of an entry are
            ' refreshed together.
            sql = " UPDATE " & NomeContabilità & " Set DareRendiconto = Round(EuroDepositi,2) "
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            End If
            cn.Execute(sql)
            ' Max folds overlapping rows into one value for the scalar subquery. With no
            ' matching row the subquery yields null, and TassoCambio is set to null.
            sql = " UPDATE " & NomeContabilità & ""
            ' Example: a dollar entry in a month whose first-pass row holds Tasso 1.1 gets
            ' TassoCambio 1.1. The report amounts set just before are not derived from it.
            sql = sql & vbCrLf & " SET TassoCambio = "
            sql = sql & vbCrLf & " (Select Max(Tasso) From CambiaDiretto" & NomePc
            ' The date that picks the month is DataFattura when DataFat is set, otherwise
            ' DataReport or DataTransazione as DataRep says. It can differ from the date used
            ' by the lock filter.
            If DataFat = True Then
                ' The chosen entry date must fall between the row's Inizio and Fine, both ends
                ' included.
                sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataFattura"
                sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataFattura"
            Else
                If DataRep = False Then
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".datatransazione"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".datatransazione"
                Else
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataReport"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataReport"
                End If
            End If
            ' The row must belong to the entry's own project. Entries of joined projects therefore
            ' read the rows written under their own project id.
            sql = sql & vbCrLf & " AND IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
            sql = sql & vbCrLf & " AND IdValuta = " & NomeContabilità & ".IdValuta"
            ' IdValutaR 1001 selects the first-pass rows, so rows aimed at any other target never
            ' feed this lookup.
            sql = sql & vbCrLf & " AND IdValutaR = 1001"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            ' Euro entries are skipped here. The update after the Dividi step sets them to 1.
            sql = sql & vbCrLf & " AND NOT (IdValuta =1001)"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            End If
            cn.Execute(sql)
            ' Dividi is copied only where the table holds a non-null value for the entry's
            ' month and currency.
            sql = " UPDATE " & NomeContabilità & ""
            sql = sql & vbCrLf & " SET Dividi = "
            ' The first-pass rows of modes 1 to 4 and 6 all carry Dividi 1, so entries in other
            ' currencies record 1 here whenever a row matches.
            sql = sql & vbCrLf & " (Select Dividi From CambiaDiretto" & NomePc
            If DataFat = True Then
                sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataFattura"
                sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataFattura"
            Else
                If DataRep = False Then
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".datatransazione"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".datatransazione"
                Else
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataReport"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataReport"
                End If
            End If
            sql = sql & vbCrLf & " AND IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
            sql = sql & vbCrLf & " AND IdValuta = " & NomeContabilità & ".IdValuta"
            sql = sql & vbCrLf & " AND IdValutaR = 1001"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND NOT (IdValuta =1001)"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            sql = sql & vbCrLf & " AND NOT (Select Dividi From CambiaDiretto" & NomePc
            If DataFat = True Then
                sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataFattura"
                sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataFattura"
            Else
                If DataRep = False Then
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".datatransazione"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".datatransazione"
                Else
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataReport"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataReport"
                End If
            End If
            sql = sql & vbCrLf & " AND IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
            sql = sql & vbCrLf & " AND IdValuta = " & NomeContabilità & ".IdValuta"
            sql = sql & vbCrLf & " AND IdValutaR = 1001"
            sql = sql & vbCrLf & " ) IS NULL"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            End If
            cn.Execute(sql)
            ' Euro entries need no conversion, so they get rate 1 and Dividi 0.
            sql = " UPDATE " & NomeContabilità & ""
            sql = sql & vbCrLf & " SET TassoCambio = 1, Dividi =0"
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (IdValuta =1001)"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            End If
            cn.Execute(sql)
            ' Unit price comes from the report total. Example: Dare 0, Avere 150 and Quantita
            ' 3 give Prezzo 50. Zero or null quantities are skipped to avoid dividing by zero.
            sql = "Update " & NomeContabilità & " Set Prezzo = ((DareRendiconto+AvereRendiconto) / Quantita)"
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            ' This update checks the range and DateReportLocked but not ReportLocked. An entry
            ' flagged ReportLocked still gets a new Prezzo when its date qualifies.
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            End If

            ' On this path, entries with a zero or null Quantita keep whatever Prezzo they already
            ' had. Only the other path clears it.
            sql = sql & vbCrLf & " and not (Quantita = 0 or Quantita is null)"
            cn.Execute(sql)
            ' The euro path ends here, so ControllaArrotondamento runs only on the other path.
            Exit Sub
        Else
            ' Path for every other case: a non-euro target, mode 5 or mode 7. Entries already
            ' in IdDest are excluded from the rate lookup and copied unchanged further down.
            sql = " UPDATE " & NomeContabilità & ""
            sql = sql & vbCrLf & " SET TassoCambio = "
            ' Max over Tasso/TassoBase picks one ratio when several rows cover the date. Example:
            ' a mode 7 row with Tasso 1.5 and TassoBase 1 gives 1.5, and a cross-rate row with
            ' Tasso 0.5 and TassoBase 1 gives 0.5.
            sql = sql & vbCrLf & " (Select  Max(Tasso/TassoBase)  From CambiaDiretto" & NomePc
            If DataFat = True Then
                sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataFattura"
                sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataFattura"
            Else
                If DataRep = False Then
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".datatransazione"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".datatransazione"
                Else
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataReport"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataReport"
                End If
            End If
            sql = sql & vbCrLf & " AND IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
            sql = sql & vbCrLf & " AND IdValuta = " & NomeContabilità & ".IdValuta"
            ' Only rows aimed at IdDest are read. For modes 1 to 4 and 6 with a non-euro target
            ' these are the second-pass rows. For mode 5 or 7 with IdDest 1001 they are the rows
            ' aimed at euro.
            sql = sql & vbCrLf & " AND IdValutaR = " & IdDest
            sql = sql & vbCrLf & " )"
            ' Only entries with a matching, non-zero Tasso/TassoBase are updated. Others keep
            ' their current TassoCambio, and a null or zero value is set to 1 further down.
            sql = sql & vbCrLf & " WHERE  NOT"
            sql = sql & vbCrLf & " (Select  Max(Tasso/TassoBase)  From CambiaDiretto" & NomePc
            If DataFat = True Then
                sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataFattura"
                sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataFattura"
            Else
                If DataRep = False Then
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".datatransazione"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".datatransazione"
                Else
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataReport"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataReport"
                End If
            End If
            sql = sql & vbCrLf & " AND IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
            sql = sql & vbCrLf & " AND IdValuta = " & NomeContabilità & ".IdValuta"
            sql = sql & vbCrLf & " AND IdValutaR = " & IdDest
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " IS NULL"
            sql = sql & vbCrLf & " AND NOT "
            sql = sql & vbCrLf & " (Select  Max(Tasso/TassoBase)  From CambiaDiretto" & NomePc
            If DataFat = True Then
                sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataFattura"
                sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataFattura"
            Else
                If DataRep = False Then
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".datatransazione"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".datatransazione"
                Else
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataReport"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataReport"
                End If
            End If
            sql = sql & vbCrLf & " AND IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
            sql = sql & vbCrLf & " AND IdValuta = " & NomeContabilità & ".IdValuta"
            sql = sql & vbCrLf & " AND IdValutaR = " & IdDest
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " =0"
            sql = sql & vbCrLf & " AND (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"

            sql = sql & vbCrLf & " AND NOT (IdValuta = " & IdDest & ")"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti where id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            End If
            cn.Execute(sql)
            sql = " UPDATE " & NomeContabilità & ""
            sql = sql & vbCrLf & " Set Dividi = "
            ' Dividi is read without Max. Each entry's month, currency and target must therefore
            ' match at most one rate row, or the scalar subquery fails.
            sql = sql & vbCrLf & " (Select  Dividi  From CambiaDiretto" & NomePc
            If DataFat = True Then
                sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataFattura"
                sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataFattura"
            Else
                If DataRep = False Then
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".datatransazione"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".datatransazione"
                Else
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataReport"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataReport"
                End If
            End If
            sql = sql & vbCrLf & " AND IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
            sql = sql & vbCrLf & " AND IdValuta = " & NomeContabilità & ".IdValuta"
            sql = sql & vbCrLf & " AND IdValutaR = " & IdDest
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " WHERE  NOT"
            sql = sql & vbCrLf & " (Select  Dividi  From CambiaDiretto" & NomePc
            If DataFat = True Then
                sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataFattura"
                sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataFattura"
            Else
                If DataRep = False Then
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".datatransazione"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".datatransazione"
                Else
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataReport"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataReport"
                End If
            End If
            sql = sql & vbCrLf & " AND IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
            sql = sql & vbCrLf & " AND IdValuta = " & NomeContabilità & ".IdValuta"
            sql = sql & vbCrLf & " AND IdValutaR = " & IdDest
            sql = sql & vbCrLf & " )"
            ' Entries without a matching row keep their previous Dividi, which then decides
            ' between dividing and multiplying. With a TassoCambio of 1, both choices leave the
            ' ledger amount unchanged.
            sql = sql & vbCrLf & " IS NULL"
            sql = sql & vbCrLf & " AND (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND NOT (IdValuta = " & IdDest & ")"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti where id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            End If
            cn.Execute(sql)
            ' Fallback so the divisions below never meet a zero or null rate.
            sql = " UPDATE " & NomeContabilità & ""
            sql = sql & vbCrLf & " Set  TassoCambio = 1"
            sql = sql & vbCrLf & " WHERE "
            ' This also reaches entries already in IdDest. Those are set to 1 again when they are
            ' copied 1:1 further down.
            sql = sql & vbCrLf & " (TassoCambio  IS NULL OR TassoCambio =0)"
            sql = sql & vbCrLf & " AND (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            End If
            cn.Execute(sql)
            ' Dividi 1 means divide the ledger amount by the rate; any other value multiplies
            ' it. Example: 100 at TassoCambio 4 gives 25 when Dividi is 1 and 400 otherwise.
            sql = " UPDATE " & NomeContabilità & vbCrLf & " Set DareRendiconto = Importodepositi / TassoCambio"
            sql = sql & vbCrLf & " WHERE  NOT"
            sql = sql & vbCrLf & " TassoCambio IS NULL"
            sql = sql & vbCrLf & " AND NOT TassoCambio =0"
            sql = sql & vbCrLf & " AND (Dividi = 1)"
            sql = sql & vbCrLf & " AND (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            End If
            cn.Execute(sql)
            sql = " UPDATE " & NomeContabilità & vbCrLf & " Set AvereRendiconto = ImportoPrelievi / TassoCambio"
            sql = sql & vbCrLf & " WHERE  NOT"
            sql = sql & vbCrLf & " TassoCambio IS NULL"
            sql = sql & vbCrLf & " AND (Dividi = 1)"
            sql = sql & vbCrLf & " AND NOT TassoCambio =0"
            sql = sql & vbCrLf & " AND (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            End If
            cn.Execute(sql)
            ' An entry with a null Dividi fails both "Dividi = 1" and "NOT (Dividi = 1)" under
            ' SQL null logic. Neither the dividing nor the multiplying updates touch its
            ' report amounts.
            sql = " UPDATE " & NomeContabilità & vbCrLf & " Set DareRendiconto = Importodepositi * TassoCambio"
            sql = sql & vbCrLf & " WHERE  NOT"
            sql = sql & vbCrLf & " TassoCambio IS NULL"
            sql = sql & vbCrLf & " AND NOT TassoCambio =0"
            sql = sql & vbCrLf & " AND NOT (Dividi = 1)"
            sql = sql & vbCrLf & " AND (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            End If
            cn.Execute(sql)
            sql = " UPDATE " & NomeContabilità & vbCrLf & " Set AvereRendiconto = ImportoPrelievi * TassoCambio"
            sql = sql & vbCrLf & " WHERE  NOT"
            sql = sql & vbCrLf & " TassoCambio IS NULL"
            sql = sql & vbCrLf & " AND NOT (Dividi = 1)"
            sql = sql & vbCrLf & " AND NOT TassoCambio =0"
            sql = sql & vbCrLf & " AND (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            End If
            cn.Execute(sql)
            ' Rounding follows the conversion, so Prezzo is computed from the rounded amounts.
            sql = " UPDATE " & NomeContabilità & " Set DareRendiconto = Round(DareRendiconto,2) "
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            End If
            cn.Execute(sql)
            ' AvereRendiconto is rounded under the same filters, so both sides of every converted
            ' entry end at 2 decimals.
            sql = " UPDATE " & NomeContabilità & " Set AvereRendiconto = Round(AvereRendiconto,2) "
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            End If
            cn.Execute(sql)
            DataB = F_DataEsercizio()
            ' Entries in range are relabelled with the reporting currency code before the 1:1
            ' copy.
            sql = " UPDATE " & NomeContabilità & " Set IsoValuta = '" & IsoC & "'  "
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            End If
            cn.Execute(sql)
            ' Entries already in IdDest are copied 1:1. This must follow the converting
            ' updates, which also reach these rows and would otherwise win. It also comes
            ' after the rounding step, so these amounts keep the ledger's own precision.
            sql = " UPDATE " & NomeContabilità & " Set DareRendiconto = ImportoDepositi, AvereRendiconto= ImportoPrelievi, TassoCambio = 1 "
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (IdValuta = " & IdDest & " )"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            End If
            cn.Execute(sql)
            sql = " UPDATE " & NomeContabilità & " SET TassoCambio = 1  "
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (IdValuta = " & IdDest & " )"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(MyData) & " AND " & StringaData(DataFine)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"

            End If
            cn.Execute(sql)
            ' Unlike the updates above, these two Prezzo updates have no lock or date filter.
            ' They rewrite every entry of the project, including locked ones and ones outside
            ' the range.
            sql = "Update " & NomeContabilità & " SET  Prezzo = ((DareRendiconto+AvereRendiconto) / Quantita)"
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " and not (Quantita = 0 or Quantita is null)"
            cn.Execute(sql)
            ' Unlike the euro path, entries without a usable quantity have their Prezzo cleared to
            ' null rather than keeping an old value.
            sql = "Update " & NomeContabilità & " Set Prezzo = NULL"
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " and (Quantita = 0 or Quantita is null)"
            cn.Execute(sql)
        End If
        ' This runs only on the non-euro path, after Prezzo is set.
        ControllaArrotondamento(MyData, DataFine, C_Progetto, DataRep)

        ' Exit Sub stops a successful run from falling into the error handler below.
        Exit Sub
' The error is shown and the failing SQL is written out through SalvaInTxtComando. Resume Next
' then carries on with the following statement, so later steps still run after a failed one and
' work on whatever the earlier steps left.
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Module
