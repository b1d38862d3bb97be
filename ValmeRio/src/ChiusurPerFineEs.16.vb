' Builds and fills a work table of account groups whose original-currency balance nets to zero
' while their euro balance does not, over the range from Id_DataEsercizio to DataFine. It drops
' and recreates the table, then inserts those groups from partitadoppia. It then fills the balance
' columns in one of two ways: per account, project, contact and badge group when C_Sede is set,
' otherwise per office and badge pair. Afterwards it fills SaldoBadge for badged rows, turns null
' balances into zero, copies SaldoBadge into a zero Saldo and marks rows with Sel. The SQL is
' built by string concatenation and runs on the shared connection cn. From the INSERT onward, a
' failing statement shows its error, saves its text through SalvaInTxtComando and lets the run go
' on.
Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    Private Sub DGACaricaChiusure1()
        ' The run needs an upper date bound, because every date filter below uses DataFine, so it
        ' stops at once if IsNt holds for that text.
        If IsNt(DataFine.Text) Then Exit Sub
        ' The normal cursor is restored while the confirmation dialog is open, and the busy cursor
        ' is set only once the user answers yes.
        Me.Cursor = Cursors.Default
        Dim A = MsgBox(S_Ricalcolo, MsgBoxStyle.Question + vbYesNo)
        If A = vbNo Then Exit Sub
        Me.Cursor = Cursors.AppStarting

        ' While this handler is active, a failed drop (for example when the table does not exist
        ' yet) or a failed create is skipped silently, so each run starts from a freshly built
        ' table.
        On Error Resume Next
        sql = "drop TABLE [" & NomeTabellaArrDC & "] "
        EseguiSqlComm(sql)

        sql = "Create TABLE [" & NomeTabellaArrDC & "]"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " Id int NOT NULL IDENTITY (1, 1)"
        sql = sql & vbCrLf & " , idgruppo Int NULL"
        sql = sql & vbCrLf & " , IDConto Int NULL"
        sql = sql & vbCrLf & " , IDContatto Int NULL"
        sql = sql & vbCrLf & " , Badge Nvarchar(25) NULL"
        sql = sql & vbCrLf & " , idprogettorendiconto Int NULL"
        sql = sql & vbCrLf & " , IdSedeCompetenza INT Null"
        sql = sql & vbCrLf & " , IdSedeAmm Int NULL"
        sql = sql & vbCrLf & " , IdValuta Int NULL"
        sql = sql & vbCrLf & " , Curr Decimal (18,2) NULL "
        sql = sql & vbCrLf & " , Euro Decimal (18,2) NULL "
        sql = sql & vbCrLf & " , CurrG Decimal (18,2) NULL "
        sql = sql & vbCrLf & " , EuroG Decimal (18,2) NULL "
        sql = sql & vbCrLf & " , Saldo Decimal (18,2) NULL "
        sql = sql & vbCrLf & " , SaldoG Decimal (18,2) NULL "
        sql = sql & vbCrLf & " , SaldoBadge Decimal (18,2) NULL "
        ' Sel starts at 0 for every inserted row and is set to 1 later, either for all rows or
        ' only for rows whose Saldo is zero.
        sql = sql & vbCrLf & " , Sel Bit Not NULL default '0'"
        sql = sql & vbCrLf & " ) "
        EseguiSqlComm(sql)

        sql = " INSERT INTO " & NomeTabellaArrDC & "("
        sql = sql & vbCrLf & "    idgruppo"
        sql = sql & vbCrLf & " , IDConto"
        sql = sql & vbCrLf & " , IDContatto"
        sql = sql & vbCrLf & " , Badge"
        sql = sql & vbCrLf & " , idprogettorendiconto"
        sql = sql & vbCrLf & " , IdSedeCompetenza"
        sql = sql & vbCrLf & " , IdSedeAmm"
        sql = sql & vbCrLf & " , IdValuta"
        sql = sql & vbCrLf & " , Curr"
        sql = sql & vbCrLf & " , Euro"
        sql = sql & vbCrLf & " , CurrG"
        sql = sql & vbCrLf & " , EuroG"
        sql = sql & vbCrLf & " , Saldo"
        sql = sql & vbCrLf & " , SaldoBadge"
        sql = sql & vbCrLf & " , Sel"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & "  idgruppo"
        sql = sql & vbCrLf & " , IDConto"
        sql = sql & vbCrLf & " , IDContatto"
        sql = sql & vbCrLf & " , Badge"
        sql = sql & vbCrLf & " , idprogettorendiconto"
        sql = sql & vbCrLf & " , IdSedeCompetenza"
        ' IdSedeAmm is filled from the administrative office of the movements.
        sql = sql & vbCrLf & " , IdSedeAmm"
        sql = sql & vbCrLf & " , IdValuta"
        sql = sql & vbCrLf & " , Sum(ImportoDepositi - ImportoPrelievi) AS Curr"
        sql = sql & vbCrLf & " , Sum(EuroDepositi - EuroPrelievi) AS Euro"
        ' CurrG and EuroG start at 0 rather than null, because the EuroG update below adds to the
        ' current value. SaldoG is not in the column list, so it stays null.
        sql = sql & vbCrLf & " , 0 "
        sql = sql & vbCrLf & " , 0 "
        sql = sql & vbCrLf & " , 0 as saldo "
        sql = sql & vbCrLf & " , 0 as saldoBadge "
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " FROM  partitadoppia"
        ' Only movements on accounts whose conti.idMastro lies between 2 and 3 inclusive are
        ' considered.
        sql = sql & vbCrLf & " Where exists(select IdMastro from conti where conti.idconto = partitadoppia.idconto and conti.idMastro between 2 and 3)"
        sql = sql & vbCrLf & " AND (DataTransazione Between " & StringaData(Id_DataEsercizio) & " AND " & StringaData(DataFine.Text) & ") "
        ' Each optional filter is added only when its C_ value is set, and its value is
        ' concatenated unquoted into the statement.
        If Not IsNt(C_Sede) Then sql = sql & vbCrLf & " and  idsedecompetenza = " & C_Sede
        If Not IsNt(C_Progetto) Then sql = sql & vbCrLf & " and  idprogettorendiconto = " & C_Progetto
        If Not IsNt(C_valuta) Then sql = sql & vbCrLf & " and  idValuta = " & C_valuta
        If Not IsNt(C_ContoF) Then sql = sql & vbCrLf & " and (PartitaDoppia.idConto=" & C_ContoF & " )"
        ' Four accounts, given by these functions, are always excluded, whatever the optional
        ' filters are.
        sql = sql & vbCrLf & "  and not (PartitaDoppia.idconto = " & F_ContoInvii() & ")"
        sql = sql & vbCrLf & "  and not (PartitaDoppia.idconto = " & F_ContoTransfers() & ")"
        sql = sql & vbCrLf & "  and not (PartitaDoppia.idconto = " & Id_contoRischiCambioNReal() & ")"
        sql = sql & vbCrLf & "  and not (PartitaDoppia.idconto = " & Id_contoFdoRischiCambioP() & ")"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & "idgruppo"
        sql = sql & vbCrLf & ", IDConto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", Badge"
        sql = sql & vbCrLf & ", idprogettorendiconto"
        sql = sql & vbCrLf & ", IdSedeCompetenza"
        sql = sql & vbCrLf & ", IdSedeAmm"
        sql = sql & vbCrLf & ", IdValuta"
        ' A group is kept only if its currency sum is zero and its euro sum is not. For example,
        ' currency deposits 100 and withdrawals 100 with euro 91 and 90 give Curr 0 and Euro 1, so
        ' the group is kept. If the euro amounts were also equal, the group would be dropped.
        sql = sql & vbCrLf & " HAVING (SUM(ImportoDepositi - ImportoPrelievi) =0) And (Not (SUM(EuroDepositi - EuroPrelievi) = 0)) "

        ' From here on, an error jumps to Ah, which reports it and then resumes at the statement
        ' after the one that failed.
        On Error GoTo Ah
        cn.Execute(sql)
        ' The branch depends on C_Sede: with an office filter, balances are rebuilt per account,
        ' project, contact and badge group; without one, they are rebuilt per office and badge
        ' pair.
        If Not IsNt(C_Sede) Then


            ' Saldo is zeroed first because the loop adds to it rather than assigning it.
            sql = " UPDATE " & NomeTabellaArrDC & " SET Saldo =0"
            cn.Execute(sql)
            Dim rvRs22 As ADODB.Recordset = rrcd1
            rvRs22.Open("Select idConto, idprogettorendiconto, IDContatto, Badge from " & NomeTabellaArrDC & " Group by IdConto,  idprogettorendiconto, IDContatto, Badge", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not rvRs22.EOF Then
                ' MoveLast before reading RecordCount makes sure the count covers every group.
                ' MoveFirst then rewinds for the loop.
                rvRs22.MoveLast()
                Me.ProgressBar1.Visible = True
                PassiBarra = 0
                PosizioneBarra = 0
                ' The step is the bar maximum divided by the number of groups. For example, a
                ' maximum of 100 with 8 groups gives a step of 12.5.
                PassiBarra = (Me.ProgressBar1.Maximum) / rvRs22.RecordCount
                rvRs22.MoveFirst()
            End If

            While Not rvRs22.EOF

                ' The subquery is correlated to the outer row. Contact and badge are matched only
                ' when the group has a value, so for a null contact the sum covers movements of
                ' every contact. A sum that finds no movement yields null, which is turned into 0
                ' further down.
                sql = " UPDATE " & NomeTabellaArrDC & " SET Saldo =Saldo+"
                sql = sql & vbCrLf & " (SELECT        SUM(EuroDepositi - EuroPrelievi) AS Expr1"
                sql = sql & vbCrLf & "      FROM           partitadoppia AS P"
                sql = sql & vbCrLf & "       WHERE     (DataTransazione Between " & StringaData(Id_DataEsercizio) & " AND " & StringaData(DataFine.Text) & ") "
                sql = sql & vbCrLf & "      AND (IDConto = " & NomeTabellaArrDC & ".IDConto) "
                If Not IsNt(rvRs22.Fields("IDContatto").Value) Then sql = sql & vbCrLf & "      AND (IDContatto = " & NomeTabellaArrDC & ".IDContatto)"
                If Not IsNt(rvRs22.Fields("Badge").Value) Then sql = sql & vbCrLf & "      AND (Badge = " & NomeTabellaArrDC & ".Badge)"
                sql = sql & vbCrLf & "      AND (idprogettorendiconto = " & NomeTabellaArrDC & ".idprogettorendiconto) "

                sql = sql & vbCrLf & "      AND (IDSedeCompetenza = " & NomeTabellaArrDC & ".IDSedeCompetenza) "
                sql = sql & vbCrLf & "      AND (IdValuta = " & NomeTabellaArrDC & ".IdValuta) "


                sql = sql & vbCrLf & "      )  "
                sql = sql & vbCrLf & "     WHERE "
                ' Project, contact and badge are matched on the group's value, or on null when the
                ' group's value is null, so each row is reached only by its own group.
                sql = sql & vbCrLf & "     (IdConto=" & rvRs22.Fields("idconto").Value & ")"
                If Not IsDBNull(rvRs22.Fields("idprogettorendiconto").Value) Then sql = sql & vbCrLf & "     AND (idprogettorendiconto=" & rvRs22.Fields("idprogettorendiconto").Value & ")" Else sql = sql & vbCrLf & "     AND (idprogettorendiconto IS NULL)"
                If Not IsDBNull(rvRs22.Fields("IDContatto").Value) Then sql = sql & vbCrLf & "     AND (IDContatto=" & rvRs22.Fields("IDContatto").Value & ")" Else sql = sql & vbCrLf & "     AND (IDContatto IS NULL)"
                ' The badge is written as a string literal, with single quotes doubled. The
                ' numeric ids are concatenated as they are.
                If Not IsDBNull(rvRs22.Fields("badge").Value) Then sql = sql & vbCrLf & "     AND (Badge='" & Replace(CStr(rvRs22.Fields("Badge").Value), "'", "''") & "')" Else sql = sql & vbCrLf & "     AND (Badge IS NULL)"

                cn.Execute(sql)




                sql = " UPDATE " & NomeTabellaArrDC & " "
                ' CurrG is assigned, not accumulated. Unlike the Saldo subquery, this one filters
                ' project on the group's literal value or on IS NULL, instead of correlating it to
                ' the outer row.
                sql = sql & vbCrLf & " SET CurrG = "
                sql = sql & vbCrLf & " (SELECT Sum(ImportoDepositi - ImportoPrelievi) AS Curr"
                sql = sql & vbCrLf & "      FROM  partitadoppia"
                sql = sql & vbCrLf & "       WHERE     (DataTransazione Between " & StringaData(Id_DataEsercizio) & " AND " & StringaData(DataFine.Text) & ") "
                sql = sql & vbCrLf & "      AND (IDConto= " & NomeTabellaArrDC & ".IdConto)"
                If Not IsDBNull(rvRs22.Fields("idprogettorendiconto").Value) Then sql = sql & vbCrLf & "      AND (idprogettorendiconto=" & rvRs22.Fields("idprogettorendiconto").Value & ")" Else sql = sql & vbCrLf & "      AND (idprogettorendiconto IS NULL)"
                If Not IsNt(rvRs22.Fields("IDContatto").Value) Then sql = sql & vbCrLf & "      AND (IDContatto= " & NomeTabellaArrDC & ".IDContatto)"
                If Not IsNt(rvRs22.Fields("badge").Value) Then sql = sql & vbCrLf & "      AND (Badge = " & NomeTabellaArrDC & ".Badge)"
                sql = sql & vbCrLf & "      And (IdSedeCompetenza = " & NomeTabellaArrDC & ".IdSedeCompetenza)"
                sql = sql & vbCrLf & "      AND (IdValuta= " & NomeTabellaArrDC & ".IdValuta))"

                sql = sql & vbCrLf & "     WHERE "
                sql = sql & vbCrLf & "      (IdConto=" & rvRs22.Fields("idconto").Value & ")"
                If Not IsDBNull(rvRs22.Fields("idprogettorendiconto").Value) Then sql = sql & vbCrLf & "     AND (idprogettorendiconto=" & rvRs22.Fields("idprogettorendiconto").Value & ")" Else sql = sql & vbCrLf & "     AND (idprogettorendiconto IS NULL)"
                If Not IsDBNull(rvRs22.Fields("IDContatto").Value) Then sql = sql & vbCrLf & "     AND (IDContatto=" & rvRs22.Fields("IDContatto").Value & ")" Else sql = sql & vbCrLf & "     AND (IDContatto IS NULL)"
                If Not IsDBNull(rvRs22.Fields("Badge").Value) Then sql = sql & vbCrLf & "     AND (Badge='" & Replace(CStr(rvRs22.Fields("Badge").Value), "'", "''") & "')" Else sql = sql & vbCrLf & "     AND (Badge IS NULL)"

                cn.Execute(sql)


                sql = " UPDATE " & NomeTabellaArrDC & " "
                ' EuroG accumulates onto the 0 set at insert. Its subquery matches account, office
                ' and currency, plus contact and badge only when they are non-null; it has no
                ' project condition.
                sql = sql & vbCrLf & " SET EuroG = EuroG+"
                sql = sql & vbCrLf & " (SELECT Sum(EuroDepositi - EuroPrelievi) AS Euro"
                sql = sql & vbCrLf & "      FROM  partitadoppia"
                sql = sql & vbCrLf & "       WHERE     (DataTransazione Between " & StringaData(Id_DataEsercizio) & " AND " & StringaData(DataFine.Text) & ") "
                sql = sql & vbCrLf & "       AND (IDConto= " & NomeTabellaArrDC & ".IdConto)"

                If Not IsNt(rvRs22.Fields("IDContatto").Value) Then sql = sql & vbCrLf & "      AND (IDContatto= " & NomeTabellaArrDC & ".IDContatto)"
                If Not IsNt(rvRs22.Fields("badge").Value) Then sql = sql & vbCrLf & "      AND (Badge = " & NomeTabellaArrDC & ".Badge)"
                sql = sql & vbCrLf & "      And (IdSedeCompetenza = " & NomeTabellaArrDC & ".IdSedeCompetenza)"
                sql = sql & vbCrLf & "      AND (IdValuta= " & NomeTabellaArrDC & ".IdValuta))"


                sql = sql & vbCrLf & "WHERE "
                sql = sql & vbCrLf & "      (IdConto=" & rvRs22.Fields("idconto").Value & ")"
                If Not IsDBNull(rvRs22.Fields("idprogettorendiconto").Value) Then sql = sql & vbCrLf & "     AND (idprogettorendiconto=" & rvRs22.Fields("idprogettorendiconto").Value & ")" Else sql = sql & vbCrLf & "     AND (idprogettorendiconto IS NULL)"
                If Not IsDBNull(rvRs22.Fields("IDContatto").Value) Then sql = sql & vbCrLf & "     AND (IDContatto=" & rvRs22.Fields("IDContatto").Value & ")" Else sql = sql & vbCrLf & "     AND (IDContatto IS NULL)"
                If Not IsDBNull(rvRs22.Fields("Badge").Value) Then sql = sql & vbCrLf & "     AND (Badge='" & Replace(CStr(rvRs22.Fields("Badge").Value), "'", "''") & "')" Else sql = sql & vbCrLf & "     AND (Badge IS NULL)"

                cn.Execute(sql)


                ' The bar advances by one step per group and wraps to 0 when the next step would
                ' reach the maximum. With a step of 12.5 and a maximum of 100, it goes 12.5, 25,
                ' …, 87.5, and then back to 0.
                If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then PosizioneBarra = PosizioneBarra + PassiBarra Else PosizioneBarra = 0
                ProgressBar1.Value = PosizioneBarra


                rvRs22.MoveNext()
            End While
            rvRs22.Close()

            ' In the office-filtered branch, every row is marked selected, whatever its balance.
            sql = "UPDATE " & NomeTabellaArrDC
            sql = sql & vbCrLf & "  SET Sel = 1  "
            EseguiSqlComm(sql)


            ProgressBar1.Visible = False
            ProgressBar2.Visible = False
            rvRs22 = Nothing
        Else

            ' Without an office filter, Saldo is rebuilt once for each distinct pair of office and
            ' badge in the work table.
            Dim rvRs As ADODB.Recordset = rrcd0
            ' One pass runs per office and badge pair, and the outer update filters on both, so
            ' every row is recomputed once, by its own pair.
            rvRs.Open("Select idsedecompetenza, Badge from " & NomeTabellaArrDC & " GROUP BY IdSedeCompetenza, Badge", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            While Not rvRs.EOF

                ' Saldo is assigned from movements matching contact, office, administrative office
                ' and currency within the date range, plus badge when the pair has one. A row with
                ' a null IDContatto matches no movement, so its Saldo comes out null and is zeroed
                ' later.
                sql = " UPDATE " & NomeTabellaArrDC & " SET Saldo ="
                sql = sql & vbCrLf & " (SELECT  SUM(EuroDepositi - EuroPrelievi) AS Expr1"
                sql = sql & vbCrLf & "      FROM           partitadoppia AS P"
                sql = sql & vbCrLf & "      WHERE      (IDConto = " & NomeTabellaArrDC & ".IDConto) "
                sql = sql & vbCrLf & "      AND (IDContatto = " & NomeTabellaArrDC & ".IDContatto)"
                sql = sql & vbCrLf & "      AND (IDSedeCompetenza = " & NomeTabellaArrDC & ".IDSedeCompetenza) "
                sql = sql & vbCrLf & "      AND (IdSedeAmm = " & NomeTabellaArrDC & ".IdSedeAmm) "
                sql = sql & vbCrLf & "      AND (IdValuta = " & NomeTabellaArrDC & ".IdValuta) "
                sql = sql & vbCrLf & "      AND DataTransazione between " & StringaData(Id_DataEsercizio) & " and  " & StringaData(DataFine.Text)
                If Not IsNt(rvRs.Fields("badge").Value) Then sql = sql & vbCrLf & "      AND (Badge = " & NomeTabellaArrDC & ".Badge)"

                sql = sql & vbCrLf & "      )  "

                sql = sql & vbCrLf & "     WHERE "
                ' Fields(0) is idsedecompetenza, the first column of the grouping query.
                sql = sql & vbCrLf & "      (IDSedeCompetenza = " & rvRs.Fields(0).Value & ") "
                If Not IsDBNull(rvRs.Fields("badge").Value) Then sql = sql & vbCrLf & "      AND (Badge='" & Replace(CStr(rvRs.Fields("Badge").Value), "'", "''") & "')" Else sql = sql & vbCrLf & "      AND (Badge IS NULL)"
                cn.Execute(sql)


                rvRs.MoveNext()
            End While
            rvRs.Close()
            rvRs = Nothing

            sql = " UPDATE " & NomeTabellaArrDC & " SET Saldo ="
            sql = sql & vbCrLf & " (SELECT        SUM(EuroDepositi - EuroPrelievi) AS Expr1"
            sql = sql & vbCrLf & "      FROM           partitadoppia AS P"
            sql = sql & vbCrLf & "       WHERE     (  Year(DataTransazione) = " & Year(DataFine.Text) & ") "
            sql = sql & vbCrLf & "      AND (idgruppo = " & NomeTabellaArrDC & ".idgruppo) "
            sql = sql & vbCrLf & "      AND (IDConto = " & NomeTabellaArrDC & ".IDConto) "
            sql = sql & vbCrLf & "      AND (IDContatto = " & NomeTabellaArrDC & ".IDContatto)"
            sql = sql & vbCrLf & "      AND (IDSedeCompetenza = " & NomeTabellaArrDC & ".IDSedeCompetenza) "
            sql = sql & vbCrLf & "      AND (IdSedeAmm = " & NomeTabellaArrDC & ".IdSedeAmm) "
            sql = sql & vbCrLf & "      AND (IdValuta = " & NomeTabellaArrDC & ".IdValuta) "
            sql = sql & vbCrLf & "      AND (Badge = " & NomeTabellaArrDC & ".Badge)"

            sql = sql & vbCrLf & "      )  "
            sql = sql & vbCrLf & "     WHERE NOT (Badge Is Null)"

        End If


        ' SaldoBadge is computed only for rows that have a badge. It sums the euro amounts over
        ' the whole calendar year of DataFine rather than over the date range, matching group,
        ' account, contact, office, currency and badge.
        sql = " UPDATE " & NomeTabellaArrDC & " SET SaldoBadge ="
        sql = sql & vbCrLf & "  (SELECT        SUM(EuroDepositi - EuroPrelievi) AS Expr1"
        sql = sql & vbCrLf & "      FROM           partitadoppia AS P"
        sql = sql & vbCrLf & "       WHERE      ( Year(DataTransazione) = " & Year(DataFine.Text) & ") "
        sql = sql & vbCrLf & "      AND (idgruppo = " & NomeTabellaArrDC & ".idgruppo) "
        sql = sql & vbCrLf & "      AND (IDConto = " & NomeTabellaArrDC & ".IDConto) "
        sql = sql & vbCrLf & "      AND (IDContatto = " & NomeTabellaArrDC & ".IDContatto)"
        sql = sql & vbCrLf & "      AND (IDSedeCompetenza = " & NomeTabellaArrDC & ".IDSedeCompetenza) "
        sql = sql & vbCrLf & "      AND (IdValuta = " & NomeTabellaArrDC & ".IdValuta) "
        sql = sql & vbCrLf & "      AND (Badge = " & NomeTabellaArrDC & ".Badge)"

        sql = sql & vbCrLf & "      )  "
        sql = sql & vbCrLf & "     WHERE NOT  (Badge Is Null)"

        cn.Execute(sql)
        ' Both balance columns are normalised from null to 0 before the copy below, because a
        ' comparison with null is never true, so rows with a null Saldo would otherwise be
        ' skipped.
        sql = " UPDATE " & NomeTabellaArrDC & " SET Saldo = 0 where  saldo IS NULL"
        cn.Execute(sql)
        sql = " UPDATE " & NomeTabellaArrDC & " SET SaldoBadge = 0 where  SaldoBadge IS NULL"
        cn.Execute(sql)

        ' sistemo badge a zero se saldo é zero pero ce moviemento in euri
        sql = " UPDATE " & NomeTabellaArrDC & " SET Saldo = saldoBadge where (saldo =0 ) and not (SaldoBadge =0 )"
        cn.Execute(sql)

        Me.Cursor = Cursors.Default

        sql = "delete from " & NomeTabellaArrDC
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  (Curr =0)"
        sql = sql & vbCrLf & " and  (Euro =0)"
        sql = sql & vbCrLf & " and  (CurrG =0)"
        sql = sql & vbCrLf & " and  (EuroG =0)"
        EseguiSqlComm(sql)

        ' Rows whose final Saldo is zero are marked selected. In the office-filtered branch every
        ' row is already marked.
        sql = "UPDATE " & NomeTabellaArrDC
        sql = sql & vbCrLf & "  SET Sel = 1 where Saldo  =0 "
        EseguiSqlComm(sql)


        Me.Cursor = Cursors.Default
        Exit Sub
' The handler shows the error text, saves the failing SQL through SalvaInTxtComando, restores the
' cursor and continues with the statement after the failing one, so later steps still run on a
' partly filled table.
Ah:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Me.Cursor = Cursors.Default
        Resume Next

    End Sub


End Class
