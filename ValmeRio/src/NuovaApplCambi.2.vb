' Converts foreign-currency amounts in a ledger table into the currency with id 1001 (labelled
' 'Euro') using a chosen source of exchange rates. The single routine runs in a fixed order: it
' logs the run, purges malformed rows from the source rate tables, and works out the conversion
' period. It then refills the per-workstation table CambiaDiretto plus NomePc with the rates for
' the project in scope. Finally it divides each ledger amount by the matching rate, rounds the
' results and hands the period to ControllaArrotondamento. All SQL goes through the shared
' connection cn and the shared string sql, and the module-level flags DataFat, DataRep and
' S_Unione decide which date column and project conditions the queries use.
Partial Module NuovaApplCambi
    ''' <summary>
    ''' QualeUso selects the rate source: 1 CambiInfoEuro, 2 CambiUIC, 3 cambi, 4 CambiDiretti, 6
    ''' cambiAvgIE and 7 CambiFissi, while 5 stops after the cleanup. SedeI and SedeA pick the sede
    ''' column used for filtering; SedeC only changes the log text, because IdSedeCompetenza is the
    ''' fallback column anyway. InizioP and FineP are optional date strings.
    ''' </summary>
    Public Sub Applica_NewTassiEuro(ByVal C_Progetto As Double, ByVal C_sede As Double, ByVal QualeUso As Integer, ByVal InizioP As String, ByVal FineP As String, ByVal SedeI As Boolean, ByVal SedeC As Boolean, ByVal SedeA As Boolean)
        Dim Inizio As Date
        Dim Fine As Date
        ' When IsNt flags QualeUso, the sub leaves before logging or touching any table.
        If IsNt(QualeUso) Then
            Exit Sub
        End If
        ' NomeContabilità is pasted into every query below as a table name, so it needs a value
        ' before any SQL is built.
        If IsNt(NomeContabilità) Then
            NomeContabilità = "PartitaDoppia"
        End If




        If IsNt(C_Progetto) Then
            If QualeUso > 2 Then

            End If
        End If
        ' The log text names the rate source, the user, and, when they are given, the project
        ' title, the sede city and the chosen sede flags.
        Dim Testo As String = "Applicati cambi " & QualeUso & " " & UserName
        If Not IsNt(C_Progetto) Then
            Testo = Testo & " " & CaricaValore("Progetti", "TitoloBreve", "Id", C_Progetto)
        End If
        If Not IsNt(C_sede) Then Testo = Testo & " Sede " & CaricaValore("ElencoSedi", "Città", "IdSede", C_sede)
        If SedeI Then Testo = Testo & " Ins."
        If SedeC Then Testo = Testo & " Comp."
        If SedeA Then Testo = Testo & " Field "
        ' The text is cut to 254 characters before it is handed to AggiornaSynchro along with the
        ' raw InizioP string.
        Testo = Left(Testo, 254)
        AggiornaSynchro(Id_SedeGlobale, Testo, InizioP)

        ' This cleanup runs for every QualeUso, including 5. Only the month number is compared, so
        ' a row running from 15 Jan of one year to 10 Jan of the next survives, while a row from
        ' 28 Jan to 3 Feb is deleted.
        sql = "delete from  CambiInfoEuro WHERE IsoValuta IS NULL or not (Month( Inizio)= Month(Fine))"
        cn.Execute(sql)
        sql = "delete from  CambiUIC WHERE IsoValuta IS NULL or not (Month( Inizio)= Month(Fine))"
        cn.Execute(sql)
        ' A NULL IsoValuta makes this predicate unknown, so NULL rows are left to the previous
        ' delete; this one removes only empty codes.
        sql = "delete from  CambiInfoEuro WHERE  NOT IsoValuta > ''"
        cn.Execute(sql)
        sql = "delete from  CambiUIC WHERE NOT IsoValuta > ''"
        cn.Execute(sql)
        ' CambiUN gets both checks at once but no month-span check.
        sql = "delete from  CambiUN WHERE IsoValuta IS NULL OR NOT IsoValuta > ''"
        cn.Execute(sql)
        ' Removes one of the duplicate CambiUN rows that share IsoValuta and Inizio: a row is
        ' deleted when its Id is the lowest among same-key rows whose Fine is not later than its
        ' own. With two rows, Ids 5 and 9, both ending on the same date, row 5 is deleted and row
        ' 9 is kept.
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
        If IsNt(NomeContabilità) Then
            NomeContabilità = "PartitaDoppia"
        End If
        ' With an Integer, this test matches only QualeUso 5, which thus cleans the source tables
        ' and writes the log but converts nothing.
        If QualeUso > 4 And QualeUso <= 5 Then

            Exit Sub
        End If

        ' This call comes before the error handler is set, so an error raised inside it does not
        ' reach errore.
        Call CreaNewTabellaCambi()

        ' From here on, any failure shows a message, saves the failing sql and continues with the
        ' next statement, so later updates still run.
        On Error GoTo errore
        If Not IsNt(InizioP) Then
            ' Inizio is converted implicitly from the string; if the conversion fails, the handler
            ' resumes and Inizio keeps its default value.
            Inizio = InizioP
        End If
        If Not IsNt(FineP) Then
            Fine = FineP
        End If
        Dim rqy As ADODB.Recordset
        Dim rqy1 As ADODB.Recordset
        Dim appFine As Date
        ' Missing bounds come from the project's start and extension dates. Without a project, a
        ' missing start is F_DataEsercizio and the end is the latest DataFattura, which also replaces a
        ' given end if it is later.
        If IsNt(Inizio) Or IsNt(Fine) Then
            If Not IsNt(C_Progetto) Then
                sql = " Select  IdDateStart, IdDateProroga from progetti"
                sql = sql & vbCrLf & " where id = " & C_Progetto
                rqy = rrcd3
                rqy.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rqy.EOF Then
                    If IsNt(Inizio) Then
                        Inizio = rqy.Fields("IdDateStart").Value
                    End If
                    If IsNt(Fine) Then
                        Fine = rqy.Fields("IdDateProroga").Value
                    End If

                Else
                    ' An unknown project id ends the run here, after the log and the cleanup but
                    ' before any rate or amount is changed.
                    rqy.Close()

                    Exit Sub
                End If
                rqy.Close()
                rqy = Nothing
            Else
                If IsNt(Inizio) Then Inizio = F_DataEsercizio()
                sql = " Select   MAX(DataFattura) As Fine from " & NomeContabilità & ""
                rqy1 = rrcd3
                rqy1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rqy1.EOF Then
                    ' appFine keeps the latest invoice date so that a given Fine is replaced only
                    ' when the ledger runs later.
                    appFine = rqy1.Fields("Fine").Value
                    If IsNt(Fine) Then
                        Fine = rqy1.Fields("Fine").Value
                    Else
                        If appFine > Fine Then
                            Fine = rqy1.Fields("Fine").Value
                        End If
                    End If
                End If
                rqy1.Close()
                rqy1 = Nothing

            End If
        End If
        ' This pass widens the period to the ledger's real invoice dates. The earliest DataFattura
        ' can move Inizio back only when a project is given, while the latest can push Fine
        ' forward in either case. For example, a project starting on 1 Mar with a first invoice on
        ' 15 Feb gets Inizio set to 15 Feb.
        sql = " Select MIN(DataFattura) As Inizio, MAX(DataFattura) As Fine from " & NomeContabilità & ""
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " where  "
            sql = sql & vbCrLf & "  ( idprogettorendiconto = " & C_Progetto
            ' Stringa_Unione is appended inside the same parentheses, so it extends the project
            ' condition rather than adding a separate filter.
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & " )"
        End If
        Dim rst1 As ADODB.Recordset
        rst1 = rrcd3
        rst1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Dim appData As Date
        If Not rst1.EOF Then
            ' A NULL MIN or MAX falls back to the current bound, which makes the comparison that
            ' follows a no-op.
            appData = If(IsDBNull(rst1.Fields("Inizio").Value), Inizio, rst1.Fields("Inizio").Value)
            If Not IsNt(C_Progetto) And appData < Inizio Then
                Inizio = rst1.Fields("Inizio").Value
            End If
            appData = If(IsDBNull(rst1.Fields("Fine").Value), Fine, rst1.Fields("Fine").Value)
            If appData > Fine Then
                Fine = rst1.Fields("Fine").Value
            End If
        End If
        rst1.Close()
        rst1 = Nothing
        If Not IsDate(Inizio) Then Exit Sub
        If Not IsDate(Fine) Then Exit Sub

        ' Rate rows are matched with Inizio BETWEEN the period bounds, so the rate start is moved back
        ' to the 1st of its month. A period starting on the 17th still picks up the rate row that
        ' starts on the 1st of that month.
        Dim InizioCambi As Date = DateSerial(Year(Inizio), Month(Inizio), 1)

        ' The rows in scope are cleared before the insert so that stale rates from an earlier run
        ' cannot be picked up. Without a project, the whole table is emptied.
        sql = " DELETE FROM  CambiaDiretto" & NomePc
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " where  "
            sql = sql & vbCrLf & "  ( IdProgetto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_UnioneIDProg
            End If
            sql = sql & vbCrLf & ")"
        End If
        cn.Execute(sql)
        ' Every branch below must return these ten columns in this order; IdValutaR is 1001 for
        ' sources 1 to 6, and source 7 restricts it to 1001 in its WHERE clause.
        sql = " INSERT INTO  CambiaDiretto" & NomePc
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

        ' ISO-coded monthly sources are matched to valute by description and joined to the ledger,
        ' so a rate is copied only for currencies and projects that actually have ledger rows.
        ' GROUP BY then turns the many ledger matches into one row per project, period, currency
        ' and rate.
        If QualeUso = 1 Or QualeUso = 2 Then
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
            If QualeUso = 1 Then
                sql = sql & " CambiInfoEuro  "
            ElseIf QualeUso = 2 Then
                sql = sql & " CambiUIC  "
            Else
                sql = sql & " CambiInfoEuro  "
            End If
            sql = sql & vbCrLf & " AS CIE "
            sql = sql & vbCrLf & " INNER JOIN  valute AS V ON CIE.IsoValuta = V.Descrizione "
            sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P ON V.Id = P.IdValuta"
            sql = sql & vbCrLf & "  where ("
            ' InizioCambi, not Inizio, is the lower bound here, so the rate row for the first
            ' month is included.
            sql = sql & " CIE.inizio between " & StringaData(InizioCambi) & " and " & StringaData(Fine)
            sql = sql & vbCrLf & " ) "
            ' Rate rows that start on the 31st of a month are never copied.
            sql = sql & vbCrLf & " and Not ( Day(CIE.inizio) = 31)"
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " AND  "
                sql = sql & vbCrLf & "  (IdProgettoRendiconto  = " & C_Progetto
                If S_Unione Then
                    sql = sql & Stringa_Unione
                End If
                sql = sql & vbCrLf & ")"
            End If
            ' SedeI takes precedence over SedeA; when neither is set, including when only SedeC is
            ' set, the filter falls on IdSedeCompetenza. The same choice is repeated in each
            ' update below.
            If Not IsNt(C_sede) Then
                If SedeI Then
                    sql = sql & vbCrLf & "   AND P.IdSede  = " & C_sede
                ElseIf SedeA Then
                    sql = sql & vbCrLf & "   AND P.IdSedeAmm = " & C_sede

                Else
                    sql = sql & vbCrLf & "   AND P.IdSedeCompetenza = " & C_sede

                End If
            End If

            ' NOT EXISTS skips a project, start date and ISO code already in the table; repeats
            ' within this same select are collapsed by the GROUP BY instead.
            sql = sql & vbCrLf & " And Not EXISTS ( select Inizio from CambiaDiretto" & NomePc & " CD"
            sql = sql & vbCrLf & " WHERE IdProgetto = P.IdProgettorendiconto"
            sql = sql & vbCrLf & " And Inizio = CIE.Inizio"
            sql = sql & vbCrLf & " And   CIE.IsoValuta= CD.IsoValuta)"
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " idProgettoRendiconto"
            sql = sql & vbCrLf & " ,CIE.Inizio"
            sql = sql & vbCrLf & " , CIE.Fine"
            sql = sql & vbCrLf & " , CIE.IsoValuta"
            sql = sql & vbCrLf & " , V.Id"
            sql = sql & vbCrLf & " , CIE.Tasso"

        ElseIf QualeUso = 3 Or QualeUso = 4 Or QualeUso = 6 Then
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
            If QualeUso = 3 Then
                sql = sql & vbCrLf & "  cambi "
            ElseIf QualeUso = 4 Then
                sql = sql & vbCrLf & "  CambiDiretti  "
            ElseIf QualeUso = 6 Then

                sql = sql & vbCrLf & "  cambiAvgIE  "
            End If
            sql = sql & vbCrLf & " AS CIE "
            sql = sql & vbCrLf & " INNER JOIN   valute AS V ON CIE.IdValuta = V.Id "
            sql = sql & vbCrLf & " WHERE NOT EXISTS ( select Inizio from CambiaDiretto" & NomePc & " CD"
            sql = sql & vbCrLf & "                      WHERE IdProgetto = CIE.idProgetto"
            sql = sql & vbCrLf & "                      AND Inizio =CIE.Inizio"
            sql = sql & vbCrLf & "                      AND CD.IdValuta = V.Id )"
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " AND  "
                sql = sql & vbCrLf & "  ( CIE.IdProgetto = " & C_Progetto
                If S_Unione Then
                    ' The Replace rewrites every "P." in the shared Stringa_UnionePP to "CIE.",
                    ' and the changed string stays in place after this sub returns.
                    Stringa_UnionePP = Replace(Stringa_UnionePP, "P.", "CIE.", 1, -1)
                    sql = sql & Stringa_UnionePP
                End If
                sql = sql & vbCrLf & " )"

            End If
            ' Only the cambi source (QualeUso 3) is filtered by sede, through its own IdSede
            ' column.
            If Not IsNt(C_sede) And QualeUso = 3 Then
                sql = sql & vbCrLf & " AND CIE.IdSede =" & C_sede
            End If

            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " CIE.Inizio"
            sql = sql & vbCrLf & " , CIE.Fine"
            sql = sql & vbCrLf & " , V.Descrizione"
            sql = sql & vbCrLf & " , V.Id"
            sql = sql & vbCrLf & " , CIE.Tasso"
            sql = sql & vbCrLf & " , CIE.IdProgetto"
        ElseIf QualeUso = 7 Then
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
            sql = sql & vbCrLf & " WHERE (IdProgetto =" & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_UnioneIDProg
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND  (CIE.IdValutaReport =1001  )"
            sql = sql & vbCrLf & " And ("
            sql = sql & " CIE.inizio between " & StringaData(InizioCambi) & " And " & StringaData(Fine)
            sql = sql & vbCrLf & " ) "
            sql = sql & vbCrLf & " And Not EXISTS ( Select Inizio from CambiaDiretto" & NomePc & " CD"
            sql = sql & vbCrLf & " WHERE IdProgetto = CIE.IdProgetto"
            sql = sql & vbCrLf & " And Inizio = CIE.Inizio"
            sql = sql & vbCrLf & " And  CD.IdValuta  =CIE.IdValuta  "
            sql = sql & vbCrLf & " And  CD.IdValutaR =CIE.IdValutaReport)"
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
        ' This runs the delete-then-insert refill of CambiaDiretto for the chosen source.
        cn.Execute(sql)
        Dim DataBilancio As Date
        ' Only ledger rows whose DataTransazione is later than this closing date are converted.
        DataBilancio = F_DataBilancio()
        ' Each deposit is divided by the rate whose Inizio–Fine range contains the row's reference
        ' date, for the same project and currency with target 1001. The reference date is
        ' DataFattura when DataFat is set, otherwise DataReport when DataRep is set, otherwise
        ' datatransazione. For example, 1100 at Tasso 1.1 gives 1000.
        sql = " UPDATE " & NomeContabilità & ""
        sql = sql & vbCrLf & " Set EuroDepositi = Importodepositi / "
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc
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

        sql = sql & vbCrLf & " And IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & NomeContabilità & ".IdValuta"
        sql = sql & vbCrLf & " And IdValutaR = 1001"
        sql = sql & vbCrLf & " )"
        ' The rate subquery is repeated here so that rows with no rate or a zero rate keep their
        ' old value, which also avoids division by zero. Each subquery must yield a single Tasso,
        ' so rate periods for one project and currency must not overlap.
        sql = sql & vbCrLf & " WHERE  Not"
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc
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

        sql = sql & vbCrLf & " And IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & NomeContabilità & ".IdValuta"
        sql = sql & vbCrLf & " And IdValutaR = 1001"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Is NULL"
        sql = sql & vbCrLf & " And Not "
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc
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

        sql = sql & vbCrLf & " And IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & NomeContabilità & ".IdValuta"
        sql = sql & vbCrLf & " And IdValutaR = 1001"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " =0"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & "  And  (idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & "      )"

        End If
        If Not IsNt(C_sede) Then
            If SedeI Then
                sql = sql & vbCrLf & "   And IdSede  = " & C_sede
            ElseIf SedeA Then
                sql = sql & vbCrLf & "   And IdSedeAmm = " & C_sede
            Else
                sql = sql & vbCrLf & "   And IdSedeCompetenza = " & C_sede

            End If

        End If
        ' Only currencies other than 1001 are converted, and rows marked Definito, Correzione or
        ' ReportLocked are left untouched.
        sql = sql & vbCrLf & " And (IdValuta > 1001)"
        sql = sql & vbCrLf & " And (Definito = 0 Or Definito Is NULL)"
        sql = sql & vbCrLf & " And (Correzione=0 Or Correzione Is NULL)"
        sql = sql & vbCrLf & " And (ReportLocked=0 Or ReportLocked Is NULL)"
        sql = sql & vbCrLf & " And DataTransazione > " & StringaData(DataBilancio)
        ' The period filter uses DataTransazione or DataReport, never DataFattura, even when
        ' DataFat picks the rate by invoice date.
        If DataRep = False Then
            sql = sql & vbCrLf & " And DataTransazione between " & StringaData(Inizio) & " And " & StringaData(Fine)
        Else
            sql = sql & vbCrLf & " And DataReport between " & StringaData(Inizio) & " And " & StringaData(Fine)
        End If
        cn.Execute(sql)
        ' Withdrawals follow the same rate lookup and guards as deposits, with an extra SezIva
        ' filter.
        sql = " UPDATE " & NomeContabilità & ""
        sql = sql & vbCrLf & " Set EuroPrelievi = ImportoPrelievi / "
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc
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

        sql = sql & vbCrLf & " And IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & NomeContabilità & ".IdValuta"
        sql = sql & vbCrLf & " And IdValutaR = 1001"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE  Not"
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc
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

        sql = sql & vbCrLf & " And IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & NomeContabilità & ".IdValuta"
        sql = sql & vbCrLf & " And IdValutaR = 1001"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Is NULL"
        sql = sql & vbCrLf & " And Not "
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc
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

        sql = sql & vbCrLf & " And IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & NomeContabilità & ".IdValuta"
        sql = sql & vbCrLf & " And IdValutaR = 1001"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " =0"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & "  And  (idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"

        End If
        If Not IsNt(C_sede) Then
            If SedeI Then
                sql = sql & vbCrLf & "   And IdSede  = " & C_sede
            ElseIf SedeA Then
                sql = sql & vbCrLf & "   And IdSedeAmm = " & C_sede
            Else
                sql = sql & vbCrLf & "   And IdSedeCompetenza = " & C_sede

            End If

        End If
        sql = sql & vbCrLf & " And (IdValuta > 1001)"
        sql = sql & vbCrLf & " And (Definito = 0 Or Definito Is NULL)"
        sql = sql & vbCrLf & " And (Correzione=0 Or Correzione Is NULL)"
        sql = sql & vbCrLf & " And (ReportLocked=0 Or ReportLocked Is NULL)"
        sql = sql & vbCrLf & " And DataTransazione > " & StringaData(DataBilancio)
        ' Rows with a nonzero SezIva are excluded from the withdrawal conversion but not from the
        ' deposit conversion above.
        sql = sql & vbCrLf & " And  (SezIva =0 Or SezIva Is null) "
        If DataRep = False Then
            sql = sql & vbCrLf & " And DataTransazione between " & StringaData(Inizio) & " And " & StringaData(Fine)
        Else
            sql = sql & vbCrLf & " And DataReport between " & StringaData(Inizio) & " And " & StringaData(Fine)
        End If
        cn.Execute(sql)

        ' Rounding runs as a separate pass after the divisions, so a stored 1000.456 becomes
        ' 1000.46. It uses the same scope filters, including SezIva.
        sql = " UPDATE " & NomeContabilità & " Set EuroDepositi = Round(EuroDepositi,2) "
        sql = sql & vbCrLf & " WHERE (IdValuta > 1001)"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & "  And  (idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"

        End If

        If Not IsNt(C_sede) Then
            If SedeI Then
                sql = sql & vbCrLf & "   And IdSede  = " & C_sede
            ElseIf SedeA Then
                sql = sql & vbCrLf & "   And IdSedeAmm = " & C_sede
            Else
                sql = sql & vbCrLf & "   And IdSedeCompetenza = " & C_sede

            End If

        End If
        sql = sql & vbCrLf & " And (Definito = 0 Or Definito Is NULL)"
        sql = sql & vbCrLf & " And (Correzione=0 Or Correzione Is NULL)"
        sql = sql & vbCrLf & " And (ReportLocked=0 Or ReportLocked Is NULL)"
        sql = sql & vbCrLf & " And DataTransazione > " & StringaData(DataBilancio)
        sql = sql & vbCrLf & " And  (SezIva =0 Or SezIva Is null) "
        If DataRep = False Then
            sql = sql & vbCrLf & " And DataTransazione between " & StringaData(Inizio) & " And " & StringaData(Fine)
        Else
            sql = sql & vbCrLf & " And DataReport between " & StringaData(Inizio) & " And " & StringaData(Fine)
        End If
        cn.Execute(sql)

        ' This repeats the rounding pass for withdrawals over the same scope.
        sql = " UPDATE " & NomeContabilità & " Set EuroPrelievi = Round(EuroPrelievi,2) "
        sql = sql & vbCrLf & " WHERE (IdValuta > 1001)"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & "  And  (idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"

        End If
        If Not IsNt(C_sede) Then
            If SedeI Then
                sql = sql & vbCrLf & "   And IdSede  = " & C_sede
            ElseIf SedeA Then
                sql = sql & vbCrLf & "   And IdSedeAmm = " & C_sede
            Else
                sql = sql & vbCrLf & "   And IdSedeCompetenza = " & C_sede

            End If
        End If
        sql = sql & vbCrLf & " And (Definito = 0 Or Definito Is NULL)"
        sql = sql & vbCrLf & " And (Correzione=0 Or Correzione Is NULL)"
        sql = sql & vbCrLf & " And (ReportLocked=0 Or ReportLocked Is NULL)"
        sql = sql & vbCrLf & " And DataTransazione > " & StringaData(DataBilancio)
        sql = sql & vbCrLf & " And  (SezIva =0 Or SezIva Is null) "
        If DataRep = False Then
            sql = sql & vbCrLf & " And DataTransazione between " & StringaData(Inizio) & " And " & StringaData(Fine)
        Else
            sql = sql & vbCrLf & " And DataReport between " & StringaData(Inizio) & " And " & StringaData(Fine)
        End If
        cn.Execute(sql)
        ' DataBilancio is reused here as the fiscal-year start, which becomes the lower bound
        ' passed to ControllaArrotondamento.
        DataBilancio = F_DataEsercizio()

        ' A sede-scoped run passes project 0. If Fine is still empty, it is set to 31 Dec five
        ' years after the fiscal-year start, for example 31 Dec 2027 when the year starts in 2022.
        If Not IsNt(C_sede) Then
            If IsNt(Fine) Then
                Fine = DateSerial(Year(DataBilancio) + 5, 12, 31)
            End If
            ControllaArrotondamento(DataBilancio, Fine, 0, DataRep)
        Else
            ControllaArrotondamento(DataBilancio, Fine, C_Progetto, DataRep)
        End If
        ' This exit keeps the normal path from falling into the error handler.
        Exit Sub
errore:
        MsgBox(Err.Description)
        ' The failing statement is saved via SalvaInTxtComando, and Resume Next then continues
        ' with the statement after it, so the run completes on whatever state the failure left.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Module
