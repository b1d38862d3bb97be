' Builds a per-project summary table of money sent and received through two accounts, covering the
' period from Id_DataEsercizio to the date in DataFine. The results can be narrowed to one project
' (C_Progetto) and one office (C_Sede). CaricaChiusureNew does this in set-based SQL: it recreates
' the table, inserts the sends totals, fills the receipts totals with a correlated update, then
' clears nulls, removes empty rows and ticks balanced ones. CaricaChiusureOLD reads totals grouped
' by account and project into rrcd0 and merges each row into the table through rrcd1 while
' stepping ProgressBar1. Both share the sql, cn and table-name fields and return at once when
' DataFine does not hold a date.
Imports System.Windows.Forms
Imports ADODB

Partial Class ChiusuraTrasfFondi
    Inherits Form

    Private Sub CaricaChiusureNew()

        If Not IsDate(DataFine.Text) Then
            Exit Sub
        End If
        If IsNt(DataFine.Text) Then Exit Sub
        ' From here on, a failing statement shows its message and execution resumes at the next
        ' statement, so the later steps still run after an earlier one fails.
        On Error GoTo errore

        Cursor = Cursors.AppStarting

        ''creo la tabella delle trasf improprio piena di zeri
        sql = "DROP TABLE [" & NomeTabellaC_Trasf & "] "
        ' The table is rebuilt on every run, so its rows reflect only the current date range and
        ' filters.
        EseguiSqlComm(sql)

        sql = "CREATE TABLE [" & NomeTabellaC_Trasf & "] ("
        sql = sql & vbCrLf & "  [ID] [int] IDENTITY (1, 1) NOT NULL ,"
        sql = sql & vbCrLf & "  [Inviato] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [Ricevuto] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [IdProgetto] [int] NULL ,"
        sql = sql & vbCrLf & "  [Spunta] [Bit] not NULL default '0' "
        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)

        ' Projects with entries on either account get a row here; Inviato sums the sends
        ' account only.
        sql = "INSERT INTO  " & NomeTabellaC_Trasf & "("
        sql = sql & vbCrLf & "  IdProgetto"
        sql = sql & vbCrLf & " ,  Inviato"
        sql = sql & vbCrLf & "  , Ricevuto"
        sql = sql & vbCrLf & "  , Spunta"
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & " p.IdProgettorendiconto"
        ' Rows from the transfers account add 0 here, so a project with only transfer entries
        ' still gets a row, with Inviato 0.
        sql = sql & vbCrLf & ",  SUM(CASE WHEN p.idconto = " & F_ContoInvii() & " THEN p.EuroDepositi - p.EuroPrelievi ELSE 0 END) AS [SaldoEuro]"
        sql = sql & vbCrLf & ",  0"
        sql = sql & vbCrLf & ",  0"
        sql = sql & vbCrLf & " from partitadoppia P inner join conti on conti.idconto = P.idconto "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " datatransazione between " & StringaData(Id_DataEsercizio)
        sql = sql & vbCrLf & " and " & StringaData(CDate(Me.DataFine.Text))

        'solo x il progetto
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = " & C_Progetto
        End If

        'ed x la sede
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idsedecompetenza = " & C_Sede
        End If

        sql = sql & vbCrLf & " and   ("
        sql = sql & vbCrLf & "  p.idconto = " & F_ContoInvii()
        sql = sql & vbCrLf & "  OR p.idconto = " & F_ContoTransfers()
        sql = sql & vbCrLf & ")"

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " p.IdProgettorendiconto"


        cn.Execute(sql)

        ' Ricevuto is withdrawals minus deposits, the opposite sign to Inviato, so matching sends
        ' and receipts give equal values. It correlates on IdProgetto and applies the office
        ' filter, and projects with no transfer entries get NULL.
        sql = "UPDATE " & NomeTabellaC_Trasf & " SET  Ricevuto ="
        sql = sql & vbCrLf & " ( SELECT"
        sql = sql & vbCrLf & "  SUM(p.EuroPrelievi - p.EuroDepositi) AS [SaldoEuro]"
        sql = sql & vbCrLf & " from partitadoppia P inner join conti on conti.idconto = P.idconto "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " datatransazione between " & StringaData(Id_DataEsercizio)
        sql = sql & vbCrLf & " and " & StringaData(CDate(Me.DataFine.Text))

        sql = sql & vbCrLf & " and "
        ' Correlating on the table's own IdProgetto limits this sum to projects already inserted,
        ' which is why the project filter is not repeated here.
        sql = sql & vbCrLf & " idprogettorendiconto =" & NomeTabellaC_Trasf & ".IdProgetto"

        'ed x la sede
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idsedecompetenza = " & C_Sede
        End If

        sql = sql & vbCrLf & " and p.idconto = " & F_ContoTransfers()

        sql = sql & vbCrLf & " GROUP BY "
        ' Under the correlation the grouping yields at most one row, as a scalar subquery in SET
        ' requires.
        sql = sql & vbCrLf & " p.IdProgettorendiconto"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' A NULL would fail both the zero test in the delete and the equality test below, so
        ' missing totals become 0 first.
        sql = "UPDATE " & NomeTabellaC_Trasf & " SET  Ricevuto = 0 where Ricevuto IS NULL"
        cn.Execute(sql)

        sql = "UPDATE " & NomeTabellaC_Trasf & " SET  Inviato = 0 where Inviato IS NULL"
        cn.Execute(sql)

        ' Drops projects whose movements cancel out on both accounts, for example a 300 deposit
        ' and a 300 withdrawal on the sends account with nothing on the transfers account.
        sql = "DELETE FROM " & NomeTabellaC_Trasf & "  where Ricevuto= 0 AND  Inviato=0"
        cn.Execute(sql)

        ' Marks projects whose sends and receipts match, for example Inviato 1200.00 and Ricevuto
        ' 1200.00; only project ids above 10000001 are marked.
        sql = "UPDATE " & NomeTabellaC_Trasf & " SET Spunta = 1 where Ricevuto = Inviato and Idprogetto  > 10000001"
        cn.Execute(sql)


        Cursor = Cursors.Default
        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' The result has one row per account and project, so each project contributes up to two rows
    ''' that are merged into the same table row.
    ''' </summary>
    Private Sub CaricaChiusureOLD()

        If Not IsDate(DataFine.Text) Then
            Exit Sub
        End If
        If IsNt(DataFine.Text) Then Exit Sub

        Cursor = Cursors.AppStarting

        sql = " SELECT"
        sql = sql & vbCrLf & " p.IDConto, "
        sql = sql & vbCrLf & " p.IdProgettorendiconto, "

        sql = sql & vbCrLf & " SUM(p.EuroDepositi - p.EuroPrelievi) AS [SaldoEuro]"
        sql = sql & vbCrLf & " from partitadoppia P inner join conti on conti.idconto = P.idconto "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " datatransazione between " & StringaData(Id_DataEsercizio)
        sql = sql & vbCrLf & " and " & StringaData(CDate(Me.DataFine.Text))

        'solo x il progetto
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = " & C_Progetto
        End If

        'ed x la sede
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idsedecompetenza = " & C_Sede
        End If

        sql = sql & vbCrLf & " and   ("
        sql = sql & vbCrLf & " p.idconto = " & F_ContoTransfers()
        sql = sql & vbCrLf & "  OR p.idconto = " & F_ContoInvii()
        sql = sql & vbCrLf & ")"

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " p.IDConto, "
        sql = sql & vbCrLf & " p.IdProgettorendiconto "

        Cursor = Cursors.AppStarting

        ' The grouped totals are read before the table is emptied; the table is only cleared, not
        ' recreated, so it must already exist.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        EseguiSqlComm("delete from " & NomeTabellaC_Trasf)

        ProgressBar1.Visible = True
        If Not rrcd0.EOF Then
            ' Moving to the last record before reading RecordCount makes the count available. For
            ' example, with a Maximum of 100 and 8 records, each record advances the bar by 12.5.
            rrcd0.MoveLast()
            PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
            PosizioneBarra = 0
            rrcd0.MoveFirst()
        Else
            ' With no matching entries, the table stays empty and the method tidies up through
            ' RidimensionaC_Trasf and Close_rrcd before leaving.
            Cursor = Cursors.Default
            RidimensionaC_Trasf()
            Close_rrcd()
            Exit Sub
        End If

        ' Errors inside the loop are skipped silently, so a failing record leaves its table row
        ' unchanged and the loop goes on.
        On Error Resume Next

        Do While Not rrcd0.EOF
            'trovo il progetto
            Dim RecSetC_Trasf = rrcd1
            sql = "select * from " & NomeTabellaC_Trasf & " where idprogetto = " & rrcd0.Fields("idprogettorendiconto").Value

            RecSetC_Trasf.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' A project seen for the first time gets a new row with zero totals, so its second row
            ' (for the other account) adds onto that row instead of starting over.
            If RecSetC_Trasf.EOF Then
                RecSetC_Trasf.AddNew()
                RecSetC_Trasf.Fields("inviato").Value = 0
                RecSetC_Trasf.Fields("Ricevuto").Value = 0
            End If

            RecSetC_Trasf.Fields("idprogetto").Value = rrcd0.Fields("idprogettorendiconto").Value
            If rrcd0.Fields("idconto").Value = F_ContoInvii() Then
                RecSetC_Trasf.Fields("inviato").Value = RecSetC_Trasf.Fields("inviato").Value + rrcd0.Fields("saldoeuro").Value
            ElseIf rrcd0.Fields("idconto").Value = F_ContoTransfers() Then
                ' Subtracting deposits minus withdrawals stores withdrawals minus deposits, the
                ' same sign that CaricaChiusureNew uses for Ricevuto.
                RecSetC_Trasf.Fields("Ricevuto").Value = RecSetC_Trasf.Fields("Ricevuto").Value - rrcd0.Fields("saldoeuro").Value
            End If
            ' This path always clears Spunta and never checks whether the two totals match.
            RecSetC_Trasf.Fields("Spunta").Value = 0
            RecSetC_Trasf.Update()
            RecSetC_Trasf.Close()
            RecSetC_Trasf = Nothing

            ' The bar wraps back to 0 when the next step would reach Maximum, so rounding in
            ' PassiBarra cannot push Value past the limit.
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        Cursor = Cursors.Default
    End Sub


End Class
