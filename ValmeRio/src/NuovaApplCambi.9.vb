' Converts the amounts of a ledger table, whose name is held in NomeContabilità, into a target
' currency over a date range, using a monthly rate table built on the fly. Applica_NewTassiBilLoco
' first purges malformed and duplicate rows from CambiInfoEuro, CambiUIC and CambiUN. It then
' refills the CambiaDiretto table suffixed with NomePc from one source chosen by QualeUsoD: 1
' reads CambiInfoEuro, 2 reads CambiUIC and 5 reads CambiUN. Later updates set each row's
' TassoBase so that Tasso/TassoBase becomes the ledger's TassoBil, and DareBLoco and AvereBLoco
' are the deposit and withdrawal amounts divided by it and rounded. Every statement is SQL text
' run on the shared cn connection, and the steps must run in this order: rows inserted, then
' TassoBase set and made non-zero, then the division.
Partial Module NuovaApplCambi


    ''' <summary>
    ''' InizioP and FineP arrive as text and are parsed only after the source tables are cleaned, so
    ''' a call with unparsable dates still purges them. IsoC is the target code written into
    ''' IsoValutaR, and IdDest is its id. The three Double filters are exclusive: each WHERE builder
    ''' takes only the first one that IsNothing.IsNt does not flag, in the order C_sede, C_Coord,
    ''' C_Progetto.
    ''' </summary>
    Public Sub Applica_NewTassiBilLoco(C_Progetto As Double, C_sede As Double, C_Coord As Double, InizioP As String, FineP As String, QualeUsoD As Integer, IsoC As String, IdDest As Double)

        Dim Inizio As Date, Fine As Date
        If IsNothing.IsNt(QualeUsoD) Then Exit Sub
        ' NomeContabilità is not declared in this method, so the default table name set here stays
        ' in place for later calls as well.
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "PartitaDoppia"

        ' The method does nothing unless at least one filter is set, so the filtered statements
        ' below never run without a project or site restriction.
        If IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_sede) And IsNothing.IsNt(C_Coord) Then Exit Sub
        ' IdDest defaults to 1001, the id that the mode 1 and 2 inserts write beside the literal
        ' 'Euro'. With that value, sections C and E are skipped and TassoBase is forced to 1
        ' instead.
        If IsNothing.IsNt(IdDest) Then IdDest = 1001
        ' Single quotes are doubled so IsoC can sit inside the quoted SQL literals built below;
        ' the escaped form is also what the later LCase comparisons with "usd" see.
        IsoC = Replace(IsoC, "'", "''")

        'trovare le date con dati non mensilizzati
        sql = "delete from  CambiInfoEuro WHERE IsoValuta IS NULL or not (Month( Inizio)= Month(Fine))"
        ' This cleanup runs on every call, before any date check. It deletes rows with no currency
        ' code, and rows whose Inizio and Fine have different month numbers. Only the month number
        ' is compared, so a row running from one January to the next January survives.
        cn.Execute(sql)
        sql = "delete from  CambiUIC WHERE IsoValuta IS NULL or not (Month( Inizio)= Month(Fine))"
        cn.Execute(sql)
        sql = "delete from  CambiInfoEuro WHERE  NOT IsoValuta > ''"
        ' NOT IsoValuta > '' removes blank codes, which the IS NULL test above does not catch.
        cn.Execute(sql)
        sql = "delete from  CambiUIC WHERE NOT IsoValuta > ''"
        cn.Execute(sql)
        ' CambiUN gets only the code checks; its month spans are not tested, and its duplicates
        ' are handled by the next statement.
        sql = "delete from  CambiUN WHERE IsoValuta IS NULL OR NOT IsoValuta > ''"
        cn.Execute(sql)

        ' Deletes a CambiUN row when more than one row shares its IsoValuta and Inizio, and its Id
        ' is the smallest Id among those rows whose Fine is not later than its own. Example: for
        ' Ids 7, 9 and 12 with equal Fine, the minimum is 7 for each, so only row 7 meets the
        ' condition against the table as it stands. When Fine values differ, a later row with an
        ' earlier Fine can be its own minimum and match too.
        sql = "delete From CambiUN"
        sql += vbCrLf & " Where ((Select COUNT(Inizio) As Expr1"
        sql += vbCrLf & "          From  CambiUn AS CIF"
        sql += vbCrLf & "              Where (IsoValuta =  CambiUn.IsoValuta) "
        sql += vbCrLf & "              And (Inizio =  CambiUn.Inizio)) > 1)"

        sql += vbCrLf & " And Id  =   (SELECT      Min(Id) AS Expr1"
        sql += vbCrLf & "              From  CambiUn AS CIF"
        sql += vbCrLf & "               Where (IsoValuta =  CambiUn.IsoValuta) "
        sql += vbCrLf & "              And (Inizio =  CambiUn.Inizio) "
        sql += vbCrLf & "              And (Fine <=  CambiUn.Fine)"
        sql += vbCrLf & "              ) "

        cn.Execute(sql)
        ' Modes above 5 stop here, once the source tables are cleaned, without touching
        ' CambiaDiretto or the ledger.
        If QualeUsoD > 5 Then Exit Sub 'usd

        ' This call comes before On Error GoTo L0, so an error that reaches this method from it is
        ' not handled by L0.
        CreaNewTabellaCambi()

        ' From here, any runtime error jumps to L0, which shows the message, passes the current
        ' sql text to SalvaInTxtComando and resumes after the failing statement. A failed step
        ' therefore does not stop the steps that follow it.
        On Error GoTo L0
        ' Inizio and Fine are set only when the text parses. The checks below then leave, without
        ' any CambiaDiretto or ledger statement, if either one fails to parse.
        If IsDate(InizioP) Then Inizio = CDate(InizioP)
        If IsDate(FineP) Then Fine = CDate(FineP)

        If Not IsDate(InizioP) Then
            Exit Sub
        Else
            If Not IsDate(FineP) Then Exit Sub
        End If
        ' The start is moved back to the first of its month, so that monthly rows starting on day
        ' 1 fall inside BETWEEN. For example, the 15th of March becomes the 1st of March. The
        ' entries are still taken from the start given (InizioMov).
        Dim InizioMov As Date = Inizio
        Inizio = DateSerial(Year(Inizio), Month(Inizio), 1)

        'azzero il contenuto della tabella CambiaDiretto in base all'inizio Fine del range
        sql = " DELETE FROM  CambiaDiretto" & NomePc 'PEr una Prova
        ' Clears the CambiaDiretto rows for the month range and target IdDest before refilling
        ' them. Because the table name ends with NomePc, each NomePc value works on its own table.
        ' Here both C_sede and C_Coord are matched against idsede, as in the TassoBase updates
        ' later.
        sql += vbCrLf & " WHERE Inizio between " & StringaData(Inizio) & " And " & StringaData(Fine)
        sql += vbCrLf & " And (IdValutaR =" & IdDest & " )"
        If Not IsNothing.IsNt(C_sede) Then
            sql += vbCrLf & " and (idsede = " & C_sede
            sql += vbCrLf & " ) "
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                sql += vbCrLf & " and (idsede  = " & C_Coord
                sql += vbCrLf & " ) "
            Else
                If Not IsNothing.IsNt(C_Progetto) Then
                    sql += vbCrLf & " and IdProgetto =" & C_Progetto
                End If
            End If
        End If
        cn.Execute(sql)

        'ORA CARICO IL CAMBIO DIRETTO MANUALE
        'A)SU VALUTE NON EURO 
        If QualeUsoD = 1 Or QualeUsoD = 2 Or QualeUsoD = 5 Then
            ' Only modes 1, 2 and 5 load rows. Other values below 5 insert nothing here or in
            ' section B, so later steps work only on rows already stored. The mode 5 branch
            ' reassigns sql with its own header, so the column list started here serves only modes
            ' 1 and 2.
            sql = " INSERT INTO  CambiaDiretto" & NomePc 'PEr una Prova
            sql += vbCrLf & "            (IdProgetto"
            sql += vbCrLf & "            ,IdSede"
            sql += vbCrLf & "            ,Inizio"
            sql += vbCrLf & "            ,Fine"
            sql += vbCrLf & "            ,IsoValuta"
            sql += vbCrLf & "            ,IsoValutaR"
            sql += vbCrLf & "            ,IdValuta"
            sql += vbCrLf & "            ,IdValutaR"
            sql += vbCrLf & "            ,Tasso"
            sql += vbCrLf & "            ,TassoBase"
            sql += vbCrLf & "            ,Dividi)"
            If QualeUsoD = 1 Or QualeUsoD = 2 Then
                ' Modes 1 and 2 write one row per project, site, month start and source currency,
                ' always with IdValutaR 1001 and IsoValutaR 'Euro', whatever IdDest is. Tasso and
                ' TassoBase both take the source rate, and Dividi is 1. With IdDest 1001, section
                ' D sets TassoBase to 1, so Tasso/TassoBase becomes the plain source rate.
                sql += vbCrLf & " Select"
                sql += vbCrLf & " P.IdProgettoRendiconto"
                sql += vbCrLf & " ,P.IdSedeCompetenza"
                sql += vbCrLf & " , CIE.Inizio"
                sql += vbCrLf & " , CIE.Fine"
                sql += vbCrLf & " , CIE.IsoValuta"
                sql += vbCrLf & " , 'Euro' AS Expr1"
                sql += vbCrLf & " , V.Id"
                sql += vbCrLf & " , 1001 AS Expr2"
                sql += vbCrLf & " , CIE.Tasso"
                sql += vbCrLf & " , CIE.Tasso AS Expr3"
                sql += vbCrLf & " , 1"
                sql += vbCrLf & " FROM  "
                ' Only modes 1 and 2 reach this line, so the source is CambiInfoEuro for mode 1
                ' and CambiUIC for mode 2.
                If QualeUsoD = 1 Then sql += " CambiInfoEuro  " Else If QualeUsoD = 2 Then sql += " CambiUIC  "
                sql += vbCrLf & " AS CIE "
                ' Joining valute on Descrizione and then the ledger on IdValuta keeps only
                ' currencies that ledger entries actually use, and gives each rate the project and
                ' site of those entries. The GROUP BY below collapses the many matching entries to
                ' one row per project, site, period, currency and rate.
                sql += vbCrLf & " INNER JOIN  valute AS V ON CIE.IsoValuta = V.Descrizione "
                sql += vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P ON V.Id = P.IdValuta"
                sql += vbCrLf & " where (  CIE.inizio between " & StringaData(Inizio) & " and " & StringaData(Fine) & ") "
                ' Rows starting on day 31 are left out in modes 1 and 2.
                sql += vbCrLf & " and Not ( Day(CIE.inizio) = 31)"
                If Not IsNothing.IsNt(C_sede) Then
                    sql += vbCrLf & " and (idsedecompetenza = " & C_sede
                    sql += vbCrLf & " ) "
                Else
                    If Not IsNothing.IsNt(C_Coord) Then
                        sql += vbCrLf & " and (idsedecompetenza = " & C_Coord
                        sql += vbCrLf & " ) "
                    Else
                        If Not IsNothing.IsNt(C_Progetto) Then
                            sql += vbCrLf & " and IdProgettoRendiconto =" & C_Progetto
                        End If
                    End If
                End If
                ' The NOT EXISTS test skips a project and start date that already has a row for
                ' IdDest. It does not look at site or currency, so one stored row blocks every
                ' currency of that project for that start.
                sql += vbCrLf & " And Not EXISTS ( select Inizio from CambiaDiretto" & NomePc & " CD"
                sql += vbCrLf & " WHERE IdProgetto = P.IdProgettoRendiconto"
                sql += vbCrLf & " And Inizio = CIE.Inizio"
                sql += vbCrLf & " AND  CD.IdValutaR =" & IdDest & " )"

                sql += vbCrLf & " GROUP BY "
                sql += vbCrLf & " P.IdProgettoRendiconto"
                sql += vbCrLf & " ,P.IdSedeCompetenza"
                sql += vbCrLf & " , CIE.Inizio"
                sql += vbCrLf & " , CIE.Fine"
                sql += vbCrLf & " , CIE.IsoValuta"
                sql += vbCrLf & " , V.Id"
                sql += vbCrLf & " , CIE.Tasso"
            ElseIf QualeUsoD = 5 Then
                sql = " INSERT INTO  CambiaDiretto" & NomePc 'PEr una Prova
                sql += vbCrLf & "            (IdProgetto"
                sql += vbCrLf & "            ,P.IdSede"
                sql += vbCrLf & "            ,Inizio"
                sql += vbCrLf & "            ,Fine"
                sql += vbCrLf & "            ,IsoValuta"
                sql += vbCrLf & "            ,IsoValutaR"
                sql += vbCrLf & "            ,IdValuta"
                sql += vbCrLf & "            ,IdValutaR"
                sql += vbCrLf & "            ,Tasso"
                sql += vbCrLf & "            ,TassoBase"
                sql += vbCrLf & "            ,Dividi)"
                sql += vbCrLf & " SELECT"
                sql += vbCrLf & "  P.IdProgettoRendiconto"
                sql += vbCrLf & " ,P.IdSedeCompetenza"
                sql += vbCrLf & " , CIE.Inizio"
                sql += vbCrLf & " , CIE.Fine"
                sql += vbCrLf & " , CIE.IsoValuta"
                sql += vbCrLf & " , '" & IsoC & "' AS Expr1"
                sql += vbCrLf & " , V.Id"
                sql += vbCrLf & " , " & IdDest & " AS Expr2"
                sql += vbCrLf & " , CIE.Tasso"
                sql += vbCrLf & " , 0 AS Expr3"
                sql += vbCrLf & " , 1"
                sql += vbCrLf & " FROM  "
                ' Mode 5 reads CambiUN, which was de-duplicated on IsoValuta and Inizio above, and
                ' applies no day 31 filter.
                sql += " CambiUN  "
                sql += vbCrLf & " AS CIE "
                sql += vbCrLf & " INNER JOIN  valute AS V ON CIE.IsoValuta = V.Descrizione "
                sql += vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P ON V.Id = P.IdValuta"
                sql += vbCrLf & " where (  CIE.inizio between " & StringaData(Inizio) & " and " & StringaData(Fine) & ") "
                If Not IsNothing.IsNt(C_sede) Then
                    sql += vbCrLf & " and (idsedecompetenza = " & C_sede
                    sql += vbCrLf & " ) "
                Else
                    If Not IsNothing.IsNt(C_Coord) Then
                        sql += vbCrLf & " and (idsedecompetenza = " & C_Coord
                        sql += vbCrLf & " ) "
                    Else
                        If Not IsNothing.IsNt(C_Progetto) Then
                            sql += vbCrLf & " and IdProgettoRendiconto =" & C_Progetto
                        End If
                    End If
                End If
                sql += vbCrLf & " And Not EXISTS ( select Inizio from CambiaDiretto" & NomePc & " CD"
                sql += vbCrLf & " WHERE IdProgetto = P.IdProgettoRendiconto"
                sql += vbCrLf & " And Inizio = CIE.Inizio"
                sql += vbCrLf & " AND  CD.IdValutaR =" & IdDest & " )"
                sql += vbCrLf & " GROUP BY "
                sql += vbCrLf & "  P.IdProgettoRendiconto"
                sql += vbCrLf & " ,P.IdSedeCompetenza"
                sql += vbCrLf & " , CIE.Inizio"
                sql += vbCrLf & " , CIE.Fine"
                sql += vbCrLf & " , CIE.IsoValuta"
                sql += vbCrLf & " , V.Id"
                sql += vbCrLf & " , CIE.Tasso"
            End If

            cn.Execute(sql)
        End If
        'elimino gli appoggi con date sbagliate
        TblInput3 = "Delete FROM CambiaDiretto" & NomePc & " WHERE Fine < Inizio"

        ' Drops rows whose Fine precedes Inizio before any TassoBase is computed. This goes
        ' through EseguiSqlComm rather than cn.Execute, and sql still holds the last INSERT text,
        ' so if an error here reaches L0, that older text is what SalvaInTxtComando receives.
        EseguiSqlComm(TblInput3)

        ' Sections B to D run only for modes below 5. For a target other than 1001, B adds a
        ' second set of rows from the same source that point to IdDest and IsoC, with TassoBase 0,
        ' guarded by the same NOT EXISTS test.
        If QualeUsoD < 5 Then
            If IdDest <> 1001 Then
                'B)SU EURO  IN USCITA DEVEC ESCLUDERE USD PER NON APPICCICA EURO A all'USD AMERICANO CON STESSO NOME-SIGLA
                sql = " INSERT INTO  CambiaDiretto" & NomePc 'PEr una Prova
                sql += vbCrLf & "            (IdProgetto"
                sql += vbCrLf & "            ,P.IdSede"
                sql += vbCrLf & "            ,Inizio"
                sql += vbCrLf & "            ,Fine"
                sql += vbCrLf & "            ,IsoValuta"
                sql += vbCrLf & "            ,IsoValutaR"
                sql += vbCrLf & "            ,IdValuta"
                sql += vbCrLf & "            ,IdValutaR"
                sql += vbCrLf & "            ,Tasso"
                sql += vbCrLf & "            ,TassoBase"
                sql += vbCrLf & "            ,Dividi)"
                ' Only modes 1 and 2 complete and run the B insert; for modes 3 and 4, the header
                ' assembled above is not executed.
                If QualeUsoD = 1 Or QualeUsoD = 2 Then
                    sql += vbCrLf & " SELECT"
                    sql += vbCrLf & " P.IdProgettoRendiconto"
                    sql += vbCrLf & " ,P.IdSedeCompetenza"
                    sql += vbCrLf & " , CIE.Inizio"
                    sql += vbCrLf & " , CIE.Fine"
                    sql += vbCrLf & " , CIE.IsoValuta"
                    sql += vbCrLf & " , '" & IsoC & "' AS Expr1"
                    sql += vbCrLf & " , V.Id"
                    sql += vbCrLf & " , " & IdDest & " AS Expr2"
                    sql += vbCrLf & " , CIE.Tasso"
                    sql += vbCrLf & " , 0 AS Expr3"
                    sql += vbCrLf & " , 1"
                    sql += vbCrLf & " FROM  "
                    If QualeUsoD = 1 Then sql += " CambiInfoEuro  " Else If QualeUsoD = 2 Then sql += " CambiUIC  "
                    sql += vbCrLf & " AS CIE "
                    sql += vbCrLf & " INNER JOIN  valute AS V ON CIE.IsoValuta = V.Descrizione "
                    sql += vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P ON V.Id = P.IdValuta"
                    sql += " where ( CIE.inizio between " & StringaData(Inizio) & " and " & StringaData(Fine) & ") "
                    If QualeUsoD <> 5 Then sql += vbCrLf & " and Not ( Day(CIE.inizio) = 31)"
                    If Not IsNothing.IsNt(C_sede) Then
                        sql += vbCrLf & " and (idsedecompetenza = " & C_sede
                        sql += vbCrLf & " ) "
                    Else
                        If Not IsNothing.IsNt(C_Coord) Then
                            sql += vbCrLf & " and (idsedecompetenza = " & C_Coord
                            sql += vbCrLf & " ) "
                        Else
                            If Not IsNothing.IsNt(C_Progetto) Then
                                sql += vbCrLf & " and IdProgettoRendiconto =" & C_Progetto
                            End If
                        End If
                    End If
                    If QualeUsoD = 5 Then
                        sql += " AND NOT CIE.IsoValuta like 'USD' "
                    End If

                    sql += vbCrLf & " And Not EXISTS ( select Inizio from CambiaDiretto" & NomePc & " CD"
                    sql += vbCrLf & " WHERE IdProgetto = P.IdProgettoRendiconto"
                    sql += vbCrLf & " And Inizio = CIE.Inizio"
                    sql += vbCrLf & " AND  CD.IdValutaR =" & IdDest & " )"
                    sql += vbCrLf & " GROUP BY "
                    sql += vbCrLf & " P.IdProgettoRendiconto"
                    sql += vbCrLf & " ,P.IdSedeCompetenza"
                    sql += vbCrLf & " , CIE.Inizio"
                    sql += vbCrLf & " , CIE.Fine"
                    sql += vbCrLf & " , CIE.IsoValuta"
                    sql += vbCrLf & " , V.Id"
                    sql += vbCrLf & " , CIE.Tasso"
                    cn.Execute(sql)
                End If

            End If
            '_______________________________________________________________________COMUNI

            'C)GLI SPORCHI NON COPERTI METTO IL TassoBase delle lire tasso non euro
            If IdDest <> 1001 And (QualeUsoD = 1 Or QualeUsoD = 2) Then
                sql = " UPDATE CambiaDiretto" & NomePc & " SET TassoBase ="
                sql += vbCrLf & "(Select Tasso FROM"
                If QualeUsoD = 1 Then
                    sql += " CambiInfoEuro  "
                Else
                    If QualeUsoD = 2 Then sql += " CambiUIC  "
                End If
                sql += vbCrLf & " Where Inizio = CambiaDiretto" & NomePc & ".Inizio"
                If QualeUsoD = 1 Or QualeUsoD = 2 Then
                    sql += vbCrLf & " AND IsoValuta= CambiaDiretto" & NomePc & ".IsoValutaR"
                End If
                sql += vbCrLf & " )"
                sql += vbCrLf & " WHERE (inizio between " & StringaData(Inizio) & " And " & StringaData(Fine) & " ) "
                sql += vbCrLf & " And  IsoValutaR= '" & IsoC & "'"

                If Not IsNothing.IsNt(C_sede) Then
                    sql += vbCrLf & " and (idsede = " & C_sede & " ) "
                Else
                    If Not IsNothing.IsNt(C_Coord) Then
                        sql += vbCrLf & " and (idsede  = " & C_Coord & " ) "
                    Else
                        If Not IsNothing.IsNt(C_Progetto) Then
                            sql += vbCrLf & " and idprogetto =" & C_Progetto
                        End If
                    End If
                End If

                sql += vbCrLf & " AND NOT (Select Tasso FROM"
                If QualeUsoD = 1 Then
                    sql += " CambiInfoEuro  "
                Else
                    If QualeUsoD = 2 Then sql += " CambiUIC  "
                End If

                sql += vbCrLf & " Where Inizio = CambiaDiretto" & NomePc & ".Inizio"
                If QualeUsoD = 1 Or QualeUsoD = 2 Then
                    sql += vbCrLf & " AND IsoValuta= CambiaDiretto" & NomePc & ".IsoValutaR"
                End If
                sql += vbCrLf & " ) IS NULL "
                cn.Execute(sql)
                'D)L'EURO   NON SERVE METTO IL TassoBase =1 QUANDO SI TRATTA DI UMA IN USCITA ALLO USD
            Else
                ' In section D, with target 1001, every row in the range and filter gets TassoBase
                ' 1, so Tasso/TassoBase is the source rate itself, with no cross rate.
                If IdDest = 1001 And (QualeUsoD = 1 Or QualeUsoD = 2) Then
                    sql = " UPDATE CambiaDiretto" & NomePc & " SET TassoBase =1"
                    sql += vbCrLf & " WHERE (inizio between " & StringaData(Inizio) & " And " & StringaData(Fine) & " ) "
                    If Not IsNothing.IsNt(C_sede) Then
                        sql += vbCrLf & " and (idsede = " & C_sede & " ) "
                    Else
                        If Not IsNothing.IsNt(C_Coord) Then
                            sql += vbCrLf & " and (idsede  = " & C_Coord & " ) "
                        Else
                            If Not IsNothing.IsNt(C_Progetto) Then
                                sql += vbCrLf & " and idprogetto =" & C_Progetto
                            End If
                        End If
                    End If

                    cn.Execute(sql)
                End If
            End If
        End If

        'E)QUÍ SE HO IdProgettoRendiconto DOLLARI da una parte e DOLLARI dall'altra azzero e prendo daal strato nazionale
        If IdDest <> 1001 And (QualeUsoD = 1 Or QualeUsoD = 2) Then
            ' E runs after the block for modes below 5, under the same condition as C. It sets
            ' TassoBase from the IsoC rate on rows whose IsoValutaR is IsoC, and the IS NULL guard
            ' keeps a missing rate from overwriting the stored value with NULL.
            sql = " UPDATE CambiaDiretto" & NomePc & " SET TassoBase ="
            sql += vbCrLf & "(Select Tasso FROM"
            If QualeUsoD = 1 Then
                sql += " CambiInfoEuro  "
            Else
                If QualeUsoD = 2 Then sql += " CambiUIC  "
            End If

            sql += vbCrLf & " Where Inizio = CambiaDiretto" & NomePc & ".Inizio"
            If QualeUsoD = 1 Or QualeUsoD = 2 Then
                sql += vbCrLf & " AND IsoValuta= CambiaDiretto" & NomePc & ".IsoValutaR"
            End If
            sql += vbCrLf & " )"
            sql += vbCrLf & " WHERE (inizio between " & StringaData(Inizio) & " And " & StringaData(Fine) & " ) "

            If Not IsNothing.IsNt(C_sede) Then
                sql += vbCrLf & " and (idsede = " & C_sede & " ) "
            Else
                If Not IsNothing.IsNt(C_Coord) Then
                    sql += vbCrLf & " and (idsede  = " & C_Coord & " ) "
                Else
                    If Not IsNothing.IsNt(C_Progetto) Then
                        sql += vbCrLf & " and idprogetto =" & C_Progetto
                    End If
                End If
            End If
            sql += vbCrLf & " AND  IsoValutaR= '" & IsoC & "'"
            sql += vbCrLf & " AND NOT (Select Tasso FROM"
            If QualeUsoD = 1 Then
                sql += " CambiInfoEuro  "
            Else
                If QualeUsoD = 2 Then sql += " CambiUIC  "
            End If
            sql += vbCrLf & " Where Inizio = CambiaDiretto" & NomePc & ".Inizio"
            If QualeUsoD = 1 Or QualeUsoD = 2 Then
                sql += vbCrLf & " AND IsoValuta= CambiaDiretto" & NomePc & ".IsoValutaR"
            End If
            sql += vbCrLf & " ) IS NULL"
            cn.Execute(sql)

            'F IN USCITA TASSO BASE DELL'EURO NON SERVE E TASSO base =1
        End If


        If IdDest = 1001 And (QualeUsoD = 1 Or QualeUsoD = 2) Then
            sql = " UPDATE CambiaDiretto" & NomePc & " SET TassoBase =1"
            sql += vbCrLf & " WHERE (inizio between " & StringaData(Inizio) & " And " & StringaData(Fine) & " ) "
            If Not IsNothing.IsNt(C_sede) Then
                sql += vbCrLf & " and (idsede = " & C_sede & " ) "
            Else
                If Not IsNothing.IsNt(C_Coord) Then
                    sql += vbCrLf & " and (idsede  = " & C_Coord & " ) "
                Else
                    If Not IsNothing.IsNt(C_Progetto) Then
                        sql += vbCrLf & " and idprogetto =" & C_Progetto
                    End If
                End If
            End If
            cn.Execute(sql)
        End If
        ' In section H, a row whose source currency is the target itself is rewritten as a 1001
        ' 'Euro' row, with Tasso 1 and the old rate moved into TassoBase. Example: a rate of 1.10
        ' becomes Tasso 1 and TassoBase 1.10, so ledger entries whose IdValuta is 1001 later get a
        ' TassoBil of 1 / 1.10, about 0.909, from this row.
        If IdDest <> 1001 And (QualeUsoD = 1 Or QualeUsoD = 2) Then
            'H) QUI CONTROLLO SE TROVO I DOLLARI O DOLLARI PER IL BILOCO  E METTO TASSO = 1 E IMPORTO DTRASF USD in dollari
            sql = " UPDATE CambiaDiretto" & NomePc & " SET TassoBase =tasso, Tasso = 1 ,IdValuta = 1001, IsoValuta = 'Euro'"
            sql += vbCrLf & " WHERE (inizio between " & StringaData(Inizio) & " And " & StringaData(Fine) & " ) "
            If Not IsNothing.IsNt(C_sede) Then
                sql += vbCrLf & " and (idsede = " & C_sede & " ) "
            Else
                If Not IsNothing.IsNt(C_Coord) Then
                    sql += vbCrLf & " and (idsede  = " & C_Coord & " ) "
                Else
                    If Not IsNothing.IsNt(C_Progetto) Then
                        sql += vbCrLf & " and idprogetto =" & C_Progetto
                    End If
                End If
            End If
            sql += vbCrLf & " AND (IsoValuta= IsoValutaR)"
            sql += vbCrLf & " AND (IdValuta= " & IdDest & ")"
            cn.Execute(sql)
        End If
        'I)QUI CONTROLLO SEL  DOLLARIGLI USDUNO DELLACACCHIO  TASSO = 1 E IMPORTO DTRASF USD in dollari
        If Not LCase(IsoC) Like "usd" And QualeUsoD = 5 Then
            sql = " UPDATE CambiaDiretto" & NomePc & " SET TassoBase ="
            sql += vbCrLf & "(Select Tasso FROM"
            If QualeUsoD = 5 Then
                sql += " CambiUn  "
            End If
            sql += vbCrLf & " Where Inizio = CambiaDiretto" & NomePc & ".Inizio"
            If QualeUsoD = 5 Then
                sql += vbCrLf & " AND IsoValuta= CambiaDiretto" & NomePc & ".IsoValutaR"
            End If

            sql += vbCrLf & " )"
            sql += vbCrLf & " WHERE (inizio between " & StringaData(Inizio) & " And " & StringaData(Fine) & " ) "
            If Not IsNothing.IsNt(C_sede) Then
                sql += vbCrLf & " and (idsede = " & C_sede & " ) "
            Else
                If Not IsNothing.IsNt(C_Coord) Then
                    sql += vbCrLf & " and (idsede  = " & C_Coord & " ) "
                Else
                    If Not IsNothing.IsNt(C_Progetto) Then
                        sql += vbCrLf & " and idprogetto =" & C_Progetto
                    End If
                End If
            End If

            sql += vbCrLf & " AND IsoValutaR  Like '" & IsoC & "'"
            sql += vbCrLf & "AND NOT (Select Tasso FROM"
            If QualeUsoD = 5 Then
                sql += " CambiUn  "
            End If

            sql += vbCrLf & " Where Inizio = CambiaDiretto" & NomePc & ".Inizio"
            If QualeUsoD = 5 Then
                sql += vbCrLf & " AND IsoValuta= CambiaDiretto" & NomePc & ".IsoValutaR"
            End If

            sql += vbCrLf & " ) IS NULL"
            cn.Execute(sql)
        Else
            If LCase(IsoC) Like "usd" And QualeUsoD = 5 Then
                sql = " UPDATE CambiaDiretto" & NomePc & " SET TassoBase =1"
                sql += vbCrLf & " WHERE (inizio between " & StringaData(Inizio) & " And " & StringaData(Fine) & " ) "
                If Not IsNothing.IsNt(C_sede) Then
                    sql += vbCrLf & " and (idsede = " & C_sede & " ) "
                Else
                    If Not IsNothing.IsNt(C_Coord) Then
                        sql += vbCrLf & " and (idsede  = " & C_Coord & " ) "
                    Else
                        If Not IsNothing.IsNt(C_Progetto) Then
                            sql += vbCrLf & " and idprogetto =" & C_Progetto
                        End If
                    End If
                End If

                cn.Execute(sql)
            End If
        End If

        ' IdUsd is used only by the next update. That update rewrites mode 5 rows whose source
        ' currency equals IsoC as 'Usd' rows with Tasso 1, IdValutaR IdDest and the old rate kept
        ' in TassoBase, the same reshaping that H applies in modes 1 and 2.
        Dim IdUsd As Double = F_Valuta("usd")
        If Not LCase(IsoC) Like "usd" And QualeUsoD = 5 Then
            sql = " UPDATE CambiaDiretto" & NomePc & " SET TassoBase =tasso, Tasso = 1 , IdValuta  = " & IdUsd & ", IdValutaR = " & IdDest & ", IsoValuta = 'Usd'"
            sql += vbCrLf & " WHERE (inizio between " & StringaData(Inizio) & " And " & StringaData(Fine) & " ) "
            If Not IsNothing.IsNt(C_sede) Then
                sql += vbCrLf & " and (idsede = " & C_sede & " ) "
            Else
                If Not IsNothing.IsNt(C_Coord) Then
                    sql += vbCrLf & " and (idsede  = " & C_Coord & " ) "
                Else
                    If Not IsNothing.IsNt(C_Progetto) Then
                        sql += vbCrLf & " and idprogetto =" & C_Progetto
                    End If
                End If
            End If
            sql += vbCrLf & " AND (IsoValuta= IsoValutaR)"
            sql += vbCrLf & " AND IsoValuta Like '" & IsoC & "'"
            cn.Execute(sql)
        End If

        ' This fallback runs for every mode: any row in the range and filter still holding
        ' TassoBase NULL or 0 gets 1, so those rows reach the division below with a non-zero
        ' divisor. Example: a mode 5 row whose target rate is missing from CambiUn keeps its
        ' starting 0, ends with TassoBase 1, and gives TassoBil equal to Tasso.
        sql = " UPDATE CambiaDiretto" & NomePc & " SET TassoBase =1"
        sql += vbCrLf & " WHERE (inizio between " & StringaData(Inizio) & " And " & StringaData(Fine) & " ) "
        If Not IsNothing.IsNt(C_sede) Then
            sql += vbCrLf & " and (idsede = " & C_sede & " ) "
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                sql += vbCrLf & " and (idsede  = " & C_Coord & " ) "
            Else
                If Not IsNothing.IsNt(C_Progetto) Then
                    sql += vbCrLf & " and idprogetto =" & C_Progetto
                End If
            End If
        End If
        sql += vbCrLf & " AND (TassoBase IS NULL or TassoBase=0)"
        cn.Execute(sql)

        '2)ORA CON LO STRATO INTERMEDIO COPRO I CAMBI NON PIU' COPERTI
        sql = " UPDATE " & NomeContabilità & ""
        ' TassoBil becomes Tasso/TassoBase from the CambiaDiretto row whose Inizio-to-Fine span
        ' contains the entry's DataFattura and whose project, site, currency and IdValutaR all
        ' match. Entries are chosen by DataTransazione from InizioMov but matched by DataFattura.
        ' The subquery is repeated in the WHERE, so entries with no match or a zero result keep
        ' their TassoBil. If it finds several rows, the statement fails and L0 takes over.
        sql += vbCrLf & " Set TassoBil = "
        sql += vbCrLf & " (Select  Tasso/TassoBase  From CambiaDiretto" & NomePc
        sql += vbCrLf & " where Inizio <= " & NomeContabilità & ".DataFattura"
        sql += vbCrLf & " And Fine >= " & NomeContabilità & ".DataFattura"
        sql += vbCrLf & " AND IdProgetto = " & NomeContabilità & ".IdProgettoRendiconto"
        sql += vbCrLf & " AND (IdSede = " & NomeContabilità & ".IdSedeCompetenza)"
        sql += vbCrLf & " AND IdValuta = " & NomeContabilità & ".IdValuta"
        sql += vbCrLf & " AND IdValutaR = " & IdDest
        sql += vbCrLf & " )"
        sql += vbCrLf & " WHERE  NOT"
        sql += vbCrLf & " (Select  Tasso/TassoBase  From CambiaDiretto" & NomePc
        sql += vbCrLf & " where Inizio <= " & NomeContabilità & ".DataFattura"
        sql += vbCrLf & " And Fine >= " & NomeContabilità & ".DataFattura"
        sql += vbCrLf & " AND IdProgetto = " & NomeContabilità & ".IdProgettoRendiconto"
        sql += vbCrLf & " AND (IdSede = " & NomeContabilità & ".IdSedeCompetenza)"
        sql += vbCrLf & " AND IdValuta = " & NomeContabilità & ".IdValuta"
        sql += vbCrLf & " AND IdValutaR = " & IdDest
        sql += vbCrLf & " )"
        sql += vbCrLf & " IS NULL"
        sql += vbCrLf & " AND NOT "
        sql += vbCrLf & " (Select  Tasso/TassoBase  From CambiaDiretto" & NomePc
        sql += vbCrLf & " where Inizio <= " & NomeContabilità & ".DataFattura"
        sql += vbCrLf & " And Fine >= " & NomeContabilità & ".DataFattura"
        sql += vbCrLf & " AND IdProgetto = " & NomeContabilità & ".IdProgettoRendiconto"
        sql += vbCrLf & " AND (IdSede = " & NomeContabilità & ".IdSedeCompetenza)"
        sql += vbCrLf & " AND IdValuta = " & NomeContabilità & ".IdValuta"
        sql += vbCrLf & " AND IdValutaR = " & IdDest
        sql += vbCrLf & " )"
        sql += vbCrLf & " =0"
        sql += vbCrLf & " AND (DataTransazione between " & StringaData(InizioMov) & " And " & StringaData(Fine) & " ) "
        ' Ledger filters also match a site on idsedeamm, so entries whose IdSedeCompetenza is
        ' another site are included too, but they find a rate only if CambiaDiretto has a row for
        ' their own IdSedeCompetenza.
        If Not IsNothing.IsNt(C_sede) Then
            sql += vbCrLf & " and (idsedecompetenza = " & C_sede
            sql += vbCrLf & " Or idsedeamm = " & C_sede
            sql += vbCrLf & " ) "
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                sql += vbCrLf & " and (idsedecompetenza = " & C_Coord
                sql += vbCrLf & " Or idsedeamm = " & C_Coord
                sql += vbCrLf & " ) "
            Else
                If Not IsNothing.IsNt(C_Progetto) Then
                    sql += vbCrLf & " and IdProgettoRendiconto =" & C_Progetto
                End If
            End If
        End If
        ' Entries already in IdDest are left to the two final updates, which copy their amounts
        ' unchanged.
        sql += vbCrLf & " AND NOT (IdValuta = " & IdDest & ")" 'QUESTO RISOLVE I PROBLEMI CON TASSO IDEALE EURO NEL BILOCO
        cn.Execute(sql)

        'Se in bilancio ho partita doppia uso tasso bil=1   (0 e Null) 
        sql = " UPDATE " & NomeContabilità & ""
        ' Entries in the range still without a usable TassoBil, including those skipped above, get
        ' 1, so the divisions below copy their amounts unchanged.
        sql += vbCrLf & " Set   TassoBil = 1"
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " (TassoBil  IS NULL OR TassoBil =0)"
        If Not IsNothing.IsNt(C_sede) Then
            sql += vbCrLf & " and (idsedecompetenza = " & C_sede
            sql += vbCrLf & " Or idsedeamm = " & C_sede
            sql += vbCrLf & " ) "
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                sql += vbCrLf & " and (idsedecompetenza = " & C_Coord
                sql += vbCrLf & " Or idsedeamm = " & C_Coord
                sql += vbCrLf & " ) "
            Else
                If Not IsNothing.IsNt(C_Progetto) Then
                    sql += vbCrLf & " and IdProgettoRendiconto =" & C_Progetto
                End If
            End If
        End If

        sql += vbCrLf & " AND DataTransazione between " & StringaData(InizioMov) & " AND " & StringaData(Fine)
        cn.Execute(sql)


        'a)QUI DARE da intero a ibidi
        sql = " UPDATE " & NomeContabilità & ""
        ' DareBLoco is the deposit divided by TassoBil. Example: Importodepositi 1000 with
        ' TassoBil 118.18 gives about 8.46 after the rounding below. The NULL and zero guard
        ' repeats the condition, so the division stays defined if the update above failed and L0
        ' resumed here.
        sql += vbCrLf & " Set DareBLoco = Importodepositi / TassoBil"
        sql += vbCrLf & " WHERE  NOT"
        sql += vbCrLf & " TassoBil IS NULL"
        sql += vbCrLf & " AND NOT TassoBil =0"
        If Not IsNothing.IsNt(C_sede) Then
            sql += vbCrLf & " and (idsedecompetenza = " & C_sede
            sql += vbCrLf & " Or idsedeamm = " & C_sede
            sql += vbCrLf & " ) "
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                sql += vbCrLf & " and (idsedecompetenza = " & C_Coord
                sql += vbCrLf & " Or idsedeamm = " & C_Coord
                sql += vbCrLf & " ) "
            Else
                If Not IsNothing.IsNt(C_Progetto) Then
                    sql += vbCrLf & " and IdProgettoRendiconto =" & C_Progetto
                End If
            End If
        End If

        sql += vbCrLf & " AND DataTransazione between " & StringaData(InizioMov) & " AND " & StringaData(Fine)
        cn.Execute(sql)

        'aa)QUI AVERE da intero a ibidi
        sql = " UPDATE " & NomeContabilità & ""
        ' AvereBLoco follows the same rule for ImportoPrelievi under the same filter, so both
        ' sides of an entry use one TassoBil.
        sql += vbCrLf & " Set AvereBLoco = ImportoPrelievi / TassoBil"
        sql += vbCrLf & " WHERE  NOT"
        sql += vbCrLf & " TassoBil IS NULL"
        sql += vbCrLf & " AND NOT TassoBil =0"
        If Not IsNothing.IsNt(C_sede) Then
            sql += vbCrLf & " and (idsedecompetenza = " & C_sede
            sql += vbCrLf & " Or idsedeamm = " & C_sede
            sql += vbCrLf & " ) "
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                sql += vbCrLf & " and (idsedecompetenza = " & C_Coord
                sql += vbCrLf & " Or idsedeamm = " & C_Coord
                sql += vbCrLf & " ) "
            Else
                If Not IsNothing.IsNt(C_Progetto) Then
                    sql += vbCrLf & " and IdProgettoRendiconto =" & C_Progetto
                End If
            End If
        End If

        sql += vbCrLf & " AND DataTransazione between " & StringaData(InizioMov) & " AND " & StringaData(Fine)
        cn.Execute(sql)

        ' Rounding to two decimals covers every entry in the range and filter, not only those just
        ' divided, so existing DareBLoco values there are rounded too.
        sql = " UPDATE " & NomeContabilità & " Set DareBLoco = Round(DareBLoco,2) "
        sql += vbCrLf & " WHERE   DataTransazione between " & StringaData(InizioMov) & " AND " & StringaData(Fine)
        If Not IsNothing.IsNt(C_sede) Then
            sql += vbCrLf & " and (idsedecompetenza = " & C_sede
            sql += vbCrLf & " Or idsedeamm = " & C_sede
            sql += vbCrLf & " ) "
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                sql += vbCrLf & " and (idsedecompetenza = " & C_Coord
                sql += vbCrLf & " Or idsedeamm = " & C_Coord
                sql += vbCrLf & " ) "
            Else
                If Not IsNothing.IsNt(C_Progetto) Then
                    sql += vbCrLf & " and IdProgettoRendiconto =" & C_Progetto
                End If
            End If
        End If
        cn.Execute(sql)

        ' AvereBLoco gets the same rounding. Entries in IdDest are overwritten afterwards and keep
        ' unrounded source amounts.
        sql = " UPDATE " & NomeContabilità & " Set AvereBLoco = Round(AvereBLoco,2) "
        sql += vbCrLf & " WHERE  DataTransazione between " & StringaData(InizioMov) & " AND " & StringaData(Fine)
        If Not IsNothing.IsNt(C_sede) Then
            sql += vbCrLf & " and (idsedecompetenza = " & C_sede
            sql += vbCrLf & " Or idsedeamm = " & C_sede
            sql += vbCrLf & " ) "
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                sql += vbCrLf & " and (idsedecompetenza = " & C_Coord
                sql += vbCrLf & " Or idsedeamm = " & C_Coord
                sql += vbCrLf & " ) "
            Else
                If Not IsNothing.IsNt(C_Progetto) Then
                    sql += vbCrLf & " and IdProgettoRendiconto =" & C_Progetto
                End If
            End If
        End If
        cn.Execute(sql)
        'qui giro gli inserimenti di  PrimaNota in Euro nella stessa valuta di Primanota
        sql = " UPDATE " & NomeContabilità & " Set DareBLoco = ImportoDepositi, AvereBLoco= ImportoPrelievi, TassoBil = 1 "
        sql += vbCrLf & " WHERE DataTransazione between " & StringaData(InizioMov) & " AND " & StringaData(Fine)
        If Not IsNothing.IsNt(C_sede) Then
            sql += vbCrLf & " and (idsedecompetenza = " & C_sede
            sql += vbCrLf & " Or idsedeamm = " & C_sede
            sql += vbCrLf & " ) "
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                sql += vbCrLf & " and (idsedecompetenza = " & C_Coord
                sql += vbCrLf & " Or idsedeamm = " & C_Coord
                sql += vbCrLf & " ) "
            Else
                If Not IsNothing.IsNt(C_Progetto) Then
                    sql += vbCrLf & " and IdProgettoRendiconto =" & C_Progetto
                End If
            End If
        End If
        sql += vbCrLf & " AND (IdValuta = " & IdDest & " )"
        cn.Execute(sql)


        'qui allineo circolo virtuoso di scambi
        sql = " UPDATE " & NomeContabilità & " Set TassoBil = 1  "
        sql += vbCrLf & " WHERE   DataTransazione between " & StringaData(InizioMov) & " AND " & StringaData(Fine)
        If Not IsNothing.IsNt(C_sede) Then
            sql += vbCrLf & " and (idsedecompetenza = " & C_sede
            sql += vbCrLf & " Or idsedeamm = " & C_sede
            sql += vbCrLf & " ) "
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                sql += vbCrLf & " and (idsedecompetenza = " & C_Coord
                sql += vbCrLf & " Or idsedeamm = " & C_Coord
                sql += vbCrLf & " ) "
            Else
                If Not IsNothing.IsNt(C_Progetto) Then
                    sql += vbCrLf & " and IdProgettoRendiconto =" & C_Progetto
                End If
            End If
        End If

        sql += vbCrLf & " AND (IdValuta = " & IdDest & " )"
        cn.Execute(sql)

        ' ControllaArrotondamentoBilLoco gets the month-start Inizio, not InizioMov, with Fine and
        ' 0. Exit Sub keeps the success path from falling into the L0 handler.
        Call ControllaArrotondamentoBilLoco(Inizio, Fine, 0)
        Exit Sub
L0:
        'se non esiste il database Access di transito.
        MsgBox(Err.Description)
        ' sql holds the last statement built, which is the failing one for cn.Execute steps.
        ' Resume Next then continues with the line after the failure, so later updates still run.
        SalvaInTxtComando(sql)
        Resume Next

    End Sub


End Module
