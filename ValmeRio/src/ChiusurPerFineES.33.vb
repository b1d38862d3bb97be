' Builds a per-computer working table of closing balances for the form. It recreates ChiusuraField
' plus NomePc and fills it with period sums from partitadoppia, filtered by the form's date range
' and by optional project, site, currency and account choices. It then normalises Badge and
' IDContatto, computes SaldoEuro per key group, and deletes rows that stand alone in their
' account, contact and currency group. The steps must run in this order because each UPDATE and
' DELETE reads the rows left by the one before. The finished table name is handed to
' P_AggiornaTabLoco, and errors show a message while execution continues at the next statement.
Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    Private Sub CaricaCheckField()
        ' Errors are ignored from here until the CREATE, so a missing table on the first run does
        ' not stop the load.
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        ' The second assignment replaces the first, so AppStarting is the cursor shown during the
        ' load until Default is set at the end.
        Me.Cursor = Cursors.AppStarting
        On Error Resume Next

        ' The table name carries NomePc, so each computer rebuilds only its own copy; dropping
        ' first lets CREATE TABLE below succeed on every run.
        cn.Execute("drop table ChiusuraField" & NomePc)
        ' From here any failure jumps to errore, which shows the message and resumes at the
        ' following statement, so later steps still run against whatever the table holds.
        On Error GoTo errore
        ' SaldoEuro is not in the INSERT list below, so it stays NULL until the two SaldoEuro
        ' updates fill it.
        sql = "CREATE TABLE [ChiusuraField" & NomePc & "] ("
        sql = sql & vbCrLf & "  [ID] [int] IDENTITY (1, 1) NOT NULL "
        sql = sql & vbCrLf & " , [Badge] nvarchar(20) NULL "
        sql = sql & vbCrLf & " , [ImportoDepositi] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " , [ImportoPrelievi] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " , [EuroDepositi] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " , [EuroPrelievi] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " , [SaldoEuro] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " , [IsoValuta] [NvarChar] (5)  NULL "
        sql = sql & vbCrLf & " , [DareRendiconto] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " , [AvereRendiconto] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " , [LocoPN] [Bit] not NULL default '0' "
        sql = sql & vbCrLf & " , [HQ] [Bit] not NULL default '0' "
        sql = sql & vbCrLf & " , [Loco] [Bit] not NULL default '0' "
        sql = sql & vbCrLf & " , [Mix] [Bit] not NULL default '0' "
        sql = sql & vbCrLf & " , [IdProgetto] [int] NULL "
        sql = sql & vbCrLf & " , [Sposta] [Bit] not NULL default '0' "
        sql = sql & vbCrLf & " , [idgruppo] [int] NULL "
        sql = sql & vbCrLf & " , [IDConto] [int] NULL "
        sql = sql & vbCrLf & " , [IDContatto] [int] NULL "
        sql = sql & vbCrLf & " , [IdValuta] [int] NULL "
        sql = sql & vbCrLf & " , [idprogettorendiconto] [int] NULL "
        sql = sql & vbCrLf & " , [IdSedeAmm] [int] NULL"
        sql = sql & vbCrLf & " , [IdSedeCompetenza] [int] NULL"
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)

        ' INSERT ... SELECT maps columns by position, not by the aliases ID, IP, ED and EP used in
        ' the SELECT, so the two lists must stay in the same order.
        sql = "INSERT INTO ChiusuraField" & NomePc & " ("
        sql = sql & vbCrLf & "  Badge"
        sql = sql & vbCrLf & " , ImportoDepositi"
        sql = sql & vbCrLf & " , ImportoPrelievi"
        sql = sql & vbCrLf & " , EuroDepositi"
        sql = sql & vbCrLf & " , EuroPrelievi"
        sql = sql & vbCrLf & " , IsoValuta"
        sql = sql & vbCrLf & " , DareRendiconto"
        sql = sql & vbCrLf & " , AvereRendiconto"
        sql = sql & vbCrLf & " , LocoPN"
        sql = sql & vbCrLf & " , HQ"
        sql = sql & vbCrLf & " , Loco"
        sql = sql & vbCrLf & " , Mix"
        sql = sql & vbCrLf & " , IdProgetto"
        sql = sql & vbCrLf & " , Sposta"
        sql = sql & vbCrLf & " , idgruppo"
        sql = sql & vbCrLf & " , IDConto"
        sql = sql & vbCrLf & " , IDContatto"
        sql = sql & vbCrLf & " , IdValuta"
        sql = sql & vbCrLf & " , idprogettorendiconto"
        sql = sql & vbCrLf & " , IdSedeAmm"
        sql = sql & vbCrLf & " , IdSedeCompetenza"
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & "SELECT"
        sql = sql & vbCrLf & "  Badge"
        sql = sql & vbCrLf & " , SUM(partitadoppia.ImportoDepositi) AS ID"
        sql = sql & vbCrLf & " , SUM(partitadoppia.ImportoPrelievi) AS IP"
        sql = sql & vbCrLf & " , SUM(partitadoppia.EuroDepositi) AS ED"
        sql = sql & vbCrLf & " , SUM(partitadoppia.EuroPrelievi) AS EP"
        ' An empty string goes into IsoValuta.
        sql = sql & vbCrLf & " , ''"
        sql = sql & vbCrLf & " , SUM(partitadoppia.DareRendiconto) AS DR"
        sql = sql & vbCrLf & " , SUM(partitadoppia.AvereRendiconto) AS AR"
        ' By position this source Loco value lands in LocoPN, while the next three zeros fill HQ,
        ' Loco and Mix, and the zero after IdProgetto fills Sposta.
        sql = sql & vbCrLf & " , Loco"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , partitadoppia.IdProgetto"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , partitadoppia.idgruppo"
        sql = sql & vbCrLf & " , partitadoppia.IDConto"
        sql = sql & vbCrLf & " , partitadoppia.IDContatto"
        sql = sql & vbCrLf & " , partitadoppia.IdValuta"
        sql = sql & vbCrLf & " , partitadoppia.idprogettorendiconto"
        sql = sql & vbCrLf & " , partitadoppia.IdSedeAmm"
        sql = sql & vbCrLf & " , partitadoppia.IdSedeCompetenza"
        ' The inner join drops movements whose IDConto has no row in conti.
        sql = sql & vbCrLf & " from partitadoppia inner join conti on conti.idconto = partitadoppia.idconto "
        ' BETWEEN includes both ends of the range; the dates come from the two text boxes through
        ' StringaData.
        sql = sql & vbCrLf & " where   datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        ' Only accounts whose IdMastro is 2 or 3 are loaded.
        sql = sql & vbCrLf & " and Conti.IdMastro between 2 and 3"
        ' Each optional filter is appended only when IsNt returns False for its value, and the
        ' value is spliced in as a bare number; when IsNt is True for all four, every IdMastro 2
        ' and 3 account in the period is loaded.
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " (idprogettorendiconto = " & C_Progetto & " )"

        End If
        If Not IsNt(C_Sede) Then

            sql = sql & vbCrLf & " and (idsedecompetenza=" & C_Sede & " )"

        End If
        If Not IsNt(C_valuta) Then

            sql = sql & vbCrLf & " and (idvaluta=" & C_valuta & " )"

        End If
        If Not IsNt(C_ContoF) Then

            sql = sql & vbCrLf & " and (partitadoppia.idconto=" & C_ContoF & " )"

        End If
        ' Movements on the accounts returned by these functions are left out of the totals.
        sql = sql & vbCrLf & " and NOT ("
        sql = sql & vbCrLf & " partitadoppia.IDConto =  " & F_ContoInvii()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoTransfers()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoCreditiDonor()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoCreditiDonorLoco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoProventiDonor()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoPrestitiAProgetti()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoInviiDaloco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoInviiTraloco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoIntroiti()
        sql = sql & vbCrLf & " ) "


        ' Every non-summed source column of the SELECT appears here, so one row is written per
        ' distinct combination; including IdValuta keeps amounts in different currencies in
        ' separate rows.
        sql = sql & vbCrLf & " GROUP BY"
        sql = sql & vbCrLf & "  Badge"
        sql = sql & vbCrLf & " , Loco"
        sql = sql & vbCrLf & " , partitadoppia.IdProgetto"
        sql = sql & vbCrLf & " , partitadoppia.idgruppo"
        sql = sql & vbCrLf & " , partitadoppia.IDConto"
        sql = sql & vbCrLf & " , partitadoppia.IDContatto"
        sql = sql & vbCrLf & " , partitadoppia.IdValuta"
        sql = sql & vbCrLf & " , partitadoppia.idprogettorendiconto"
        sql = sql & vbCrLf & " , partitadoppia.IdSedeAmm"
        sql = sql & vbCrLf & " , partitadoppia.IdSedeCompetenza"
        cn.Execute(sql)

        ' After this, Badge is either NULL or a value that sorts after '0', so an empty string
        ' becomes NULL and the two SaldoEuro updates split rows between badged and unbadged.
        sql = "UPDATE ChiusuraField" & NomePc
        sql = sql & vbCrLf & " Set Badge= NULL "
        sql = sql & vbCrLf & " WHERE NOT Badge > '0'"
        cn.Execute(sql)

        ' NULL never equals NULL, so without this a row with no contact would find no match for
        ' itself in the correlated subqueries below.
        sql = "UPDATE ChiusuraField" & NomePc
        sql = sql & vbCrLf & " Set IDContatto= 0 "
        sql = sql & vbCrLf & " WHERE IDContatto IS NULL"
        cn.Execute(sql)


        ' Rows sharing badge, project, group, account, contact, reporting project and site get the
        ' same SaldoEuro, the sum of their EuroDepositi minus EuroPrelievi. For example, two such
        ' rows with deposits of 100 and 0 and withdrawals of 30 and 20 both get 50. Loco, IdValuta
        ' and IdSedeAmm are not part of the match, and a row with NULL in any matched key matches
        ' nothing and gets NULL.
        sql = "UPDATE ChiusuraField" & NomePc
        sql = sql & vbCrLf & " Set SaldoEuro= "
        sql = sql & vbCrLf & " (SELECT SUM (EuroDepositi-EuroPrelievi) "
        sql = sql & vbCrLf & " FROM ChiusuraField" & NomePc & " AS P "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & "  P.Badge=ChiusuraField" & NomePc & ".Badge"
        sql = sql & vbCrLf & " AND P.IdProgetto=ChiusuraField" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & " AND P.idgruppo=ChiusuraField" & NomePc & ".idgruppo"
        sql = sql & vbCrLf & " AND P.IDConto=ChiusuraField" & NomePc & ".IDConto"
        sql = sql & vbCrLf & " AND P.IDContatto=ChiusuraField" & NomePc & ".IDContatto"
        sql = sql & vbCrLf & " AND P.idprogettorendiconto=ChiusuraField" & NomePc & ".idprogettorendiconto"
        sql = sql & vbCrLf & " AND P.IdSedeCompetenza=ChiusuraField" & NomePc & ".IdSedeCompetenza"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " NOT ChiusuraField" & NomePc & ".Badge IS NULL"
        cn.Execute(sql)

        ' For unbadged rows the same sum runs without a condition on P.Badge, so badged rows with
        ' the same other keys are included in their balance.
        sql = "UPDATE ChiusuraField" & NomePc
        sql = sql & vbCrLf & " Set SaldoEuro= "
        sql = sql & vbCrLf & " (SELECT SUM (EuroDepositi-EuroPrelievi) "
        sql = sql & vbCrLf & " FROM ChiusuraField" & NomePc & " AS P "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & "  P.IdProgetto=ChiusuraField" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & " AND P.idgruppo=ChiusuraField" & NomePc & ".idgruppo"
        sql = sql & vbCrLf & " AND P.IDConto=ChiusuraField" & NomePc & ".IDConto"
        sql = sql & vbCrLf & " AND P.IDContatto=ChiusuraField" & NomePc & ".IDContatto"
        sql = sql & vbCrLf & " AND P.idprogettorendiconto=ChiusuraField" & NomePc & ".idprogettorendiconto"
        sql = sql & vbCrLf & " AND P.IdSedeCompetenza=ChiusuraField" & NomePc & ".IdSedeCompetenza"

        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " ChiusuraField" & NomePc & ".Badge IS NULL"
        cn.Execute(sql)

        ' This DELETE and the one appended below are sent as a single batch executed once. Each
        ' removes a row when, among rows with its IDConto, IDContatto and IdValuta, exactly one
        ' has a non-NULL IdSedeAmm and exactly one has a non-NULL IdSedeCompetenza; with all
        ' values filled, that means the row is alone in its group. A row with NULL IdValuta
        ' matches nothing, counts zero and is kept.
        sql = "DELETE FROM ChiusuraField" & NomePc
        sql = sql & vbCrLf & " WHERE        (SELECT        COUNT(IdSedeAmm) AS Expr1"
        sql = sql & vbCrLf & "                           FROM            dbo.ChiusuraField" & NomePc & " AS PP"
        sql = sql & vbCrLf & "                           WHERE        (IDConto = ChiusuraField" & NomePc & ".IDConto) "
        sql = sql & vbCrLf & "                                          AND (IDContatto = ChiusuraField" & NomePc & ".IDContatto) "
        sql = sql & vbCrLf & "                                          AND  (IdValuta = ChiusuraField" & NomePc & ".IdValuta)"
        sql = sql & vbCrLf & " ) = 1 "
        sql = sql & vbCrLf & " AND"
        sql = sql & vbCrLf & "                (SELECT      COUNT(IdSedeCompetenza) AS ExP"
        sql = sql & vbCrLf & "                             FROM            dbo.ChiusuraField" & NomePc & " AS PP"
        sql = sql & vbCrLf & "                             WHERE        (IDConto = ChiusuraField" & NomePc & ".IDConto) "
        sql = sql & vbCrLf & "             AND (IDContatto = ChiusuraField" & NomePc & ".IDContatto) "
        sql = sql & vbCrLf & "     AND (IdValuta = ChiusuraField" & NomePc & ".IdValuta)"
        sql = sql & vbCrLf & " ) = 1"
        sql = sql & vbCrLf & " AND  Badge is null"


        ' This second statement sees the table after the first has run, so a badged row whose
        ' unbadged partner was just deleted can now count as alone and be removed too.
        sql = sql & vbCrLf & " DELETE FROM ChiusuraField" & NomePc
        sql = sql & vbCrLf & " WHERE        (SELECT        COUNT(IdSedeAmm) AS Expr1"
        sql = sql & vbCrLf & "                           FROM            dbo.ChiusuraField" & NomePc & " AS PP"
        sql = sql & vbCrLf & "                           WHERE        (IDConto = ChiusuraField" & NomePc & ".IDConto) "
        sql = sql & vbCrLf & " AND (IDContatto = ChiusuraField" & NomePc & ".IDContatto) "
        sql = sql & vbCrLf & " AND  (IdValuta = ChiusuraField" & NomePc & ".IdValuta)"
        sql = sql & vbCrLf & " ) = 1 "
        sql = sql & vbCrLf & " AND"
        sql = sql & vbCrLf & "                (SELECT      COUNT(IdSedeCompetenza) AS ExP"
        sql = sql & vbCrLf & "                             FROM            dbo.ChiusuraField" & NomePc & " AS PP"
        sql = sql & vbCrLf & "                             WHERE        (IDConto = ChiusuraField" & NomePc & ".IDConto) "
        sql = sql & vbCrLf & "             AND (IDContatto = ChiusuraField" & NomePc & ".IDContatto) "
        sql = sql & vbCrLf & "     AND (IdValuta = ChiusuraField" & NomePc & ".IdValuta)"
        sql = sql & vbCrLf & " ) = 1"
        sql = sql & vbCrLf & " AND  Badge is not null"


        cn.Execute(sql)

        ' The finished table is passed by name for further processing.
        P_AggiornaTabLoco("ChiusuraField" & NomePc)

        Me.Cursor = Cursors.Default
        Exit Sub
errore:
        ' Resume Next returns to the statement after the one that failed, so the user sees each
        ' error message and the remaining steps keep running.
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Class
