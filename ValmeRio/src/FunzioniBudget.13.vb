' Rebuilds a database view, named with the machine suffix held in NomePc, that lists each account
' of the current project with its net debit-minus-credit total over a date window.
' CreaVistaContForfait drops the earlier view, then builds the CREATE VIEW text from module-level
' settings (DataRep, S_Unione, Stringa_UnioneC, Id_Progetto, NomeContabilità) and runs it on the
' shared connection cn. Those values must be set before the call, because they are read while the
' SQL is built.
Partial Module FunzioniBudget

    Public Sub CreaVistaContForfait(ByVal DataAvvio As Date, ByVal DataClose As Date)
        ' Errors are ignored up to the create step, so a failing drop on the first run, when no
        ' view exists yet, does not stop the rebuild.
        On Error Resume Next
        ' If either date fails these checks, the sub exits before the drop, so any existing view
        ' is left as it was.
        If IsNt(DataAvvio) = True Then Exit Sub
        If IsNt(DataClose) = True Then Exit Sub
        If IsDate(DataAvvio) = False Then Exit Sub
        If IsDate(DataClose) = False Then Exit Sub

        sql = "drop view ContForfait" & NomePc
        Call EseguiSqlComm(sql)

        sql = "create view ContForfait" & NomePc
        sql = sql & vbCrLf & "  as "
        sql = sql & vbCrLf & "  (SELECT TOP 100 PERCENT  "
        sql = sql & vbCrLf & "  conti.IDConto, "
        sql = sql & vbCrLf & "  conti.IDprogetto, "
        sql = sql & vbCrLf & "  Conti.ContoReport, "
        sql = sql & vbCrLf & "  conti.NomeConto, "
        sql = sql & vbCrLf & "  CASE WHEN "
        ' The net total is computed twice: once to test for NULL, which SUM returns when no rows
        ' match, and once to cast it. An account with no rows gets 0, while debit 100 and credit
        ' 30 in range give 70.00.
        sql = sql & vbCrLf & "  (SELECT  Sum(DareRendiconto-AvereRendiconto) AS BudgetRealizzato"
        sql = sql & vbCrLf & "  FROM " & NomeContabilità
        sql = sql & vbCrLf & "  where " & NomeContabilità & ".idconto = conti.idconto "
        ' Drops every line of a transaction, matched by transaction number and site, in which any
        ' line posts to the opening account or to either closing account.
        sql = sql & vbCrLf & "  and  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT  NumeroTransazione FROM " & NomeContabilità & " AS B"
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "  (B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & "  and B.idsede = " & NomeContabilità & ".idsede)"
        sql = sql & vbCrLf & "  and ("
        sql = sql & vbCrLf & "  B.Idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & "  or B.Idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "  or B.Idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & "  and "
        ' DataRep picks the date column the window applies to; BETWEEN includes both bounds.
        If DataRep = False Then
            sql = sql & vbCrLf & "  datatransazione "
        Else
            sql = sql & vbCrLf & "  DataReport "
        End If
        sql = sql & vbCrLf & "  between " & StringaData(DataAvvio)
        sql = sql & vbCrLf & "  and " & StringaData(DataClose)
        ' Only postings whose account is listed in contiforfait are summed, so other project
        ' accounts still appear, with 0.
        sql = sql & vbCrLf & "  and  exists (select idconto from contiforfait where " & NomeContabilità & ".idconto = contiforfait.idconto)"
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & "  cast(("
        sql = sql & vbCrLf & "  SELECT  Sum(DareRendiconto-AvereRendiconto) AS BudgetRealizzato"
        sql = sql & vbCrLf & "  FROM " & NomeContabilità
        sql = sql & vbCrLf & "  where " & NomeContabilità & ".idconto = conti.idconto "
        sql = sql & vbCrLf & "  and  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT  NumeroTransazione FROM " & NomeContabilità & " AS B"
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "  (B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & "  and B.idsede = " & NomeContabilità & ".idsede)"
        sql = sql & vbCrLf & "  and ("
        sql = sql & vbCrLf & "  B.Idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & "  or B.Idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "  or B.Idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " )))  "
        ' This subquery must match the first one exactly, or the NULL test and the reported value
        ' would disagree.
        sql = sql & vbCrLf & "  and "
        If DataRep = False Then
            sql = sql & vbCrLf & "  datatransazione "
        Else
            sql = sql & vbCrLf & "  DataReport "
        End If
        sql = sql & vbCrLf & "  between " & StringaData(DataAvvio)
        sql = sql & vbCrLf & "  and " & StringaData(DataClose)
        sql = sql & vbCrLf & "  and  exists (select idconto from contiforfait where " & NomeContabilità & ".idconto = contiforfait.idconto)"
        sql = sql & vbCrLf & "  ) AS decimal(18, 2))"
        sql = sql & vbCrLf & "  END "
        sql = sql & vbCrLf & "  AS "
        sql = sql & vbCrLf & "   Eleggibile "
        sql = sql & vbCrLf & "  FROM conti "
        sql = sql & vbCrLf & "  where (conti.IDprogetto =  " & Id_Progetto
        ' The extra condition goes inside the bracket opened after the project filter, before it
        ' is closed below.
        If S_Unione = True Then
            sql = sql & vbCrLf & Stringa_UnioneC
        End If

        sql = sql & vbCrLf & " )  "
        sql = sql & vbCrLf & "  GROUP BY  "
        sql = sql & vbCrLf & "  conti.IDConto, "
        sql = sql & vbCrLf & "  conti.IDprogetto, "
        sql = sql & vbCrLf & "  Conti.ContoReport, "
        sql = sql & vbCrLf & "  conti.NomeConto"
        sql = sql & vbCrLf & "  )"
        ' From here a failed create is shown to the user, and Resume Next then reaches Exit Sub.
        On Error GoTo L0
        cn.Execute(sql)
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
