' Computes single money totals for a project by summing rows of the ledger table named by
' NomeContabilità over the connection cn. Each function starts at 0 and returns early when a
' required argument fails IsNt. Otherwise it rebuilds the module-level Ssql from " SELECT ", opens
' it on the recordset taken from rc, and returns the summed column if it is not null. The queries
' share one pattern: an account filter, a project clause that can be widened by Stringa_Unione, an
' optional idsedeamm filter, a date window, and a correlated EXISTS or NOT EXISTS on the rows of
' the same transaction. When Nome_Azienda matches the pattern tested in several functions, those
' functions switch between a net sum and a gross Avere sum.
Imports ADODB
Partial Module StampaRicevuta

    ''' <summary>
    ''' Sums Dare minus Avere over the two accounts returned by F_ContoInvii and
    ''' F_ContoInviiTraloco. For example, a row with DareRendiconto 100 and AvereRendiconto 30 adds
    ''' 70 to Totale. The sede filter is always applied, but the date window is applied only when
    ''' both DataI and DataF pass IsNt.
    ''' </summary>
    Public Function F_InviiMeseField(ByRef C_Progetto As Double, ByRef DataI As Date, ByRef DataF As Date, ByRef C_Sede As Double) As Double
        Dim Rf As ADODB.Recordset

        F_InviiMeseField = 0
        If IsNt(C_Progetto) = True Then
            F_InviiMeseField = 0
            Exit Function
        End If
        ' Ssql is shared module state rather than a local, so it is restarted from " SELECT " here
        ' and must be complete before the Open below.
        Rf = rc
        Ssql = " SELECT "
        Ssql = Ssql & vbCrLf & "    SUM(M.DareRendiconto  - M.AvereRendiconto) "
        Ssql = Ssql & vbCrLf & "  AS Totale"
        Ssql = Ssql & vbCrLf & "  FROM         " & NomeContabilità & " M"
        Ssql = Ssql & vbCrLf & " WHERE  ("
        Ssql = Ssql & vbCrLf & "  M.idconto = " & F_ContoInvii()
        Ssql = Ssql & vbCrLf & " or M.idconto = " & F_ContoInviiTraloco()
        Ssql = Ssql & vbCrLf & "      ) "
        If IsNt(C_Progetto) = False Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
            ' Stringa_Unione is appended inside the open parenthesis, so whatever condition it
            ' carries is grouped together with the project test before the closing ")".
            If S_Unione = True Then
                Ssql = Ssql & Stringa_Unione
            End If
            Ssql = Ssql & vbCrLf & " )"
        End If
        Ssql = Ssql & vbCrLf & "  and "
        Ssql = Ssql & vbCrLf & "  (m.idsedeamm = " & C_Sede & ")"
        ' If either bound fails IsNt, no date condition is added and the sum covers every date.
        ' BETWEEN includes both bounds, so transactions dated exactly DataI or DataF are counted.
        If (IsNt(DataI) = False) And (IsNt(DataF) = False) Then
            Ssql = Ssql & vbCrLf & "  AND (M.datatransazione between  " & StringaData(DataI) & " and " & StringaData(DataF) & ")"

        End If
        ' Keeps a row M only if its own transaction, matched on numerotransazione and idsede,
        ' contains at least one row whose account has an idgruppi starting with 'C.IV'.
        Ssql = Ssql & vbCrLf & " and ( EXISTS"
        Ssql = Ssql & vbCrLf & "  (SELECT  C.idconto FROM  " & NomeContabilità & " AS B "
        Ssql = Ssql & vbCrLf & "   inner join conti C on c.idconto=B.idconto"
        Ssql = Ssql & vbCrLf & "   WHERE"
        Ssql = Ssql & vbCrLf & "  (B.numerotransazione = M.numerotransazione"
        Ssql = Ssql & vbCrLf & "  and B.idsede = M.idsede)"
        Ssql = Ssql & vbCrLf & "  and c.idgruppi like 'C.IV%' "
        Ssql = Ssql & vbCrLf & " )) "
        ' The handler is armed only after the query text is built, so only errors from the Open
        ' and the field reads onward are caught.
        On Error GoTo erroreLettura
        Rf.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
        ' An aggregate with no matching rows still returns one row, but Totale is then null. The
        ' IsNt check leaves the result at 0 in that case.
        If Rf.EOF = False Then
            If IsNt(Rf.Fields("Totale").Value) = False Then
                F_InviiMeseField = Rf.Fields("Totale").Value
            End If
        End If
        Rf.Close()
        Rf = Nothing

        Exit Function
erroreLettura:
        MsgBox(Err.Description)
        ' After the message, Resume Next continues at the statement following the one that raised
        ' the error.
        Resume Next

    End Function

    ''' <summary>
    ''' Builds and runs the same query as F_InviiMeseField, with the same filters and the same Dare
    ''' minus Avere sign, and returns its Totale under its own name.
    ''' </summary>
    Public Function F_InviiMeseFieldE(ByRef C_Progetto As Double, ByRef DataI As Date, ByRef DataF As Date, ByRef C_Sede As Double) As Double
        Dim Rf As ADODB.Recordset

        F_InviiMeseFieldE = 0
        If IsNt(C_Progetto) = True Then
            F_InviiMeseFieldE = 0
            Exit Function
        End If
        Rf = rc
        Ssql = " SELECT "
        Ssql = Ssql & vbCrLf & "    SUM(M.DareRendiconto-M.AvereRendiconto) "
        Ssql = Ssql & vbCrLf & "  AS Totale"
        Ssql = Ssql & vbCrLf & "  FROM         " & NomeContabilità & " M"
        Ssql = Ssql & vbCrLf & " WHERE  ("
        Ssql = Ssql & vbCrLf & "  M.idconto = " & F_ContoInvii()
        Ssql = Ssql & vbCrLf & " or M.idconto = " & F_ContoInviiTraloco()
        Ssql = Ssql & vbCrLf & "      ) "
        If IsNt(C_Progetto) = False Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then
                Ssql = Ssql & Stringa_Unione
            End If
            Ssql = Ssql & vbCrLf & " )"
        End If
        Ssql = Ssql & vbCrLf & "  and "
        Ssql = Ssql & vbCrLf & "  (m.idsedeamm = " & C_Sede & ")"
        If (IsNt(DataI) = False) And (IsNt(DataF) = False) Then
            Ssql = Ssql & vbCrLf & "  AND (M.datatransazione between  " & StringaData(DataI) & " and " & StringaData(DataF) & ")"
        End If
        Ssql = Ssql & vbCrLf & " and ( EXISTS"
        Ssql = Ssql & vbCrLf & "  (SELECT  C.idconto FROM  " & NomeContabilità & " AS B "
        Ssql = Ssql & vbCrLf & "   inner join conti C on c.idconto=B.idconto"
        Ssql = Ssql & vbCrLf & "   WHERE"
        Ssql = Ssql & vbCrLf & "  (B.numerotransazione = M.numerotransazione"
        Ssql = Ssql & vbCrLf & "  and B.idsede = M.idsede)"
        Ssql = Ssql & vbCrLf & "  and c.idgruppi like 'C.IV%' "
        Ssql = Ssql & vbCrLf & " )) "
        On Error GoTo erroreLettura
        Rf.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
        If Rf.EOF = False Then
            If IsNt(Rf.Fields("Totale").Value) = False Then
                F_InviiMeseFieldE = Rf.Fields("Totale").Value
            End If
        End If
        Rf.Close()
        Rf = Nothing

        Exit Function
erroreLettura:
        MsgBox(Err.Description)
        Resume Next

    End Function


    ''' <summary>
    ''' Sums receipts on the account returned by Id_ContoIntroiti for one project within a date
    ''' window, restricted to transactions that contain a 'C.IV' group row. Unlike the Invii
    ''' functions, the sede filter here is skipped when C_Sede fails IsNt.
    ''' </summary>
    Public Function F_IntroitiMeseField(ByRef C_Progetto As Double, ByRef DataI As Date, ByRef DataF As Date, ByRef C_Sede As Double) As Double
        Dim Rf As ADODB.Recordset

        F_IntroitiMeseField = 0

        If IsNt(C_Progetto) = True Then
            F_IntroitiMeseField = 0
            Exit Function
        End If

        Rf = rc
        On Error GoTo erroreLettura
        Ssql = " SELECT "
        ' When Nome_Azienda matches this pattern, only the Avere side is summed. Otherwise Avere
        ' minus Dare is summed, so a row with Avere 30 and Dare 100 contributes -70 instead of 30.
        If LCase(Nome_Azienda) Like "*evdarex*" Then
            Ssql = Ssql & vbCrLf & " SUM(AvereRendiconto) AS PagamentiVal, "
            Ssql = Ssql & vbCrLf & " SUM(AvereRendiconto) AS Pagamenti "
        Else
            Ssql = Ssql & vbCrLf & " SUM(AvereRendiconto-DareRendiconto) AS PagamentiVal, "
            Ssql = Ssql & vbCrLf & " SUM(AvereRendiconto-DareRendiconto) AS Pagamenti "
        End If
        Ssql = Ssql & " FROM         " & NomeContabilità & " M"
        Ssql = Ssql & vbCrLf & " WHERE  "
        Ssql = Ssql & vbCrLf & " ("
        Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then
            Ssql = Ssql & Stringa_Unione
        End If
        Ssql = Ssql & vbCrLf & " )"
        ' This account filter comes after the project clause without a line break. That is
        ' harmless in SQL because the string starts with a space.
        Ssql = Ssql & " and (M.idconto = " & Id_ContoIntroiti() & ") "

        If IsNt(C_Sede) = False Then
            Ssql = Ssql & vbCrLf & " and "

            Ssql = Ssql & " m.idsedeamm = " & C_Sede
        End If
        If (IsNt(DataI) = False) And (IsNt(DataF) = False) Then
            Ssql = Ssql & " AND (M.datatransazione between  " & StringaData(DataI) & " and " & StringaData(DataF) & ")"
        End If
        Ssql = Ssql & vbCrLf & " and ( EXISTS"
        Ssql = Ssql & " (SELECT  C.idconto FROM  " & NomeContabilità & " AS B "
        Ssql = Ssql & vbCrLf & "  inner join conti C on c.idconto=B.idconto"
        Ssql = Ssql & vbCrLf & "  WHERE"
        Ssql = Ssql & vbCrLf & " (B.numerotransazione = M.numerotransazione"
        Ssql = Ssql & vbCrLf & " and B.idsede = M.idsede)"
        Ssql = Ssql & vbCrLf & " and (c.idgruppi like 'C.IV%') "
        Ssql = Ssql & vbCrLf & ")) "


        Rf.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)

        If Rf.EOF = False Then
            ' The column read depends on F_ValutaReport(C_Progetto): values above 1001 read
            ' PagamentiVal, and all others read Pagamenti.
            If F_ValutaReport(C_Progetto) > 1001 Then
                If IsNt(Rf.Fields("PagamentiVal").Value) = False Then
                    F_IntroitiMeseField = Rf.Fields("PagamentiVal").Value
                End If
            Else
                If IsNt(Rf.Fields("Pagamenti").Value) = False Then
                    F_IntroitiMeseField = Rf.Fields("Pagamenti").Value
                End If
            End If
        End If
        Rf.Close()
        Rf = Nothing

        Exit Function
erroreLettura:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Returns cumulative receipts on the Id_ContoIntroiti account from the earliest transaction up
    ''' to the end of year Anno. There is no lower date bound, and when Anno fails IsNt there is no
    ''' date bound at all.
    ''' </summary>
    Public Function F_Introiti(ByRef C_Sede As Double, ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double
        Dim Rf As ADODB.Recordset

        F_Introiti = 0
        If IsNt(C_Progetto) = True Then
            F_Introiti = 0
            Exit Function
        End If



        Rf = rc
        Ssql = " SELECT "
        If LCase(Nome_Azienda) Like "*evdarex*" Then
            Ssql = Ssql & vbCrLf & "   SUM(M.AvereRendiconto)  "
        Else
            Ssql = Ssql & vbCrLf & "   SUM(M.AvereRendiconto - M.DareRendiconto) "
        End If
        Ssql = Ssql & vbCrLf & " AS Totale"
        Ssql = Ssql & " FROM         " & NomeContabilità & " M "
        Ssql = Ssql & vbCrLf & " WHERE  "
        Ssql = Ssql & "  (M.idconto = " & Id_ContoIntroiti() & ") "
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " ("
        ' The idprogettorendiconto column has no M. prefix. Inside the EXISTS, B would also have
        ' this column, but here the clause sits in the outer WHERE, so it resolves to M.
        Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then
            Ssql = Ssql & Stringa_Unione
        End If
        Ssql = Ssql & vbCrLf & " )"
        If IsNt(C_Sede) = False Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & " m.idsedeamm = " & C_Sede
        End If
        If IsNt(Anno) = False Then
            ' The + operator binds tighter than &, so Anno + 1 is added as a number before it is
            ' concatenated. For example, Anno = 7 produces "< 8", which keeps every year up to and
            ' including 7.
            Ssql = Ssql & " AND Year(M.datatransazione) < " & Anno + 1 & ""
        End If
        If LCase(Nome_Azienda) Like "*evdarex*" Then
            Ssql = Ssql & vbCrLf & " and EXISTS"
            Ssql = Ssql & " (SELECT  C.idconto FROM  " & NomeContabilità & " AS B "
            Ssql = Ssql & vbCrLf & "  inner join conti C on c.idconto=b.idconto"
            Ssql = Ssql & vbCrLf & "  WHERE"
            Ssql = Ssql & vbCrLf & " (B.numerotransazione = M.numerotransazione"
            Ssql = Ssql & vbCrLf & " and B.idsede = M.idsede)"
            Ssql = Ssql & vbCrLf & " and (c.idgruppi like 'C.IV%') "
            Ssql = Ssql & vbCrLf & ") "
        End If

        ' Any error from here on is shown to the user, the recordset is closed if it is open, and
        ' the result stays 0.
        On Error GoTo erroreLettura
TornaQuiRA:
        Rf.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)

        If Rf.EOF = False Then
            If IsNt(Rf.Fields("Totale").Value) = False Then
                F_Introiti = Rf.Fields("Totale").Value
            End If
        End If
        Rf.Close()
        Rf = Nothing

        Exit Function
erroreLettura:
        MsgBox(Err.Description)
        ' The recordset is closed only if it was opened, so an error raised by Open itself does
        ' not trigger a second error on Close. No Resume follows, so the function ends here with
        ' its current value.
        If Rf.State <> ObjectStateEnum.adStateClosed Then Rf.Close()
        Rf = Nothing

    End Function

    ''' <summary>
    ''' Sums one given account, C_Conto, for a project from the date returned by F_DataEsercizio
    ''' through Data inclusive. It returns 0 without querying if the project, the account or the
    ''' date fails IsNt.
    ''' </summary>
    Public Function F_IntroitiData(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByVal Data As Date, ByVal C_Conto As Double) As Double
        Dim Rf As ADODB.Recordset

        F_IntroitiData = 0
        If IsNt(C_Progetto) = True Then
            F_IntroitiData = 0
            Exit Function
        End If

        If IsNt(C_Conto) = True Then
            F_IntroitiData = 0
            Exit Function
        End If
        If IsNt(Data) = True Then
            F_IntroitiData = 0
            Exit Function
        End If


        Rf = rc
        Ssql = " SELECT "
        If LCase(Nome_Azienda) Like "*evdarex*" Then
            Ssql = Ssql & vbCrLf & "   SUM(M.AvereRendiconto)  "
        Else
            Ssql = Ssql & vbCrLf & "   SUM(M.AvereRendiconto - M.DareRendiconto) "
        End If
        Ssql = Ssql & vbCrLf & " AS Totale"
        Ssql = Ssql & " FROM         " & NomeContabilità & " M "
        Ssql = Ssql & vbCrLf & " WHERE  "
        Ssql = Ssql & "  (M.idconto = " & C_Conto & ") "
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " ("
        Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then
            Ssql = Ssql & Stringa_Unione
        End If
        Ssql = Ssql & vbCrLf & " )"
        If IsNt(C_Sede) = False Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & " m.idsedeamm = " & C_Sede
        End If
        ' The lower bound is taken from F_DataEsercizio at call time, not from an argument.
        ' Callers therefore get a running total from that start date up to Data.
        Ssql = Ssql & " AND M.datatransazione between  " & StringaData(F_DataEsercizio()) & " AND " & StringaData(Data)
        ' Only one of two transaction filters is added. Companies matching the pattern keep only
        ' transactions that have a 'C.IV' row. All other companies drop any transaction that has a
        ' row on the account returned by Id_contoChiusuraP.
        If LCase(Nome_Azienda) Like "*evdarex*" Then
            Ssql = Ssql & vbCrLf & " and EXISTS"
            Ssql = Ssql & " (SELECT  C.idconto FROM  " & NomeContabilità & " AS B "
            Ssql = Ssql & vbCrLf & "  inner join conti C on c.idconto=b.idconto"
            Ssql = Ssql & vbCrLf & "  WHERE"
            Ssql = Ssql & vbCrLf & " (B.numerotransazione = M.numerotransazione"
            Ssql = Ssql & vbCrLf & " and B.idsede = M.idsede)"
            Ssql = Ssql & vbCrLf & " and (c.idgruppi like 'C.IV%') "
            Ssql = Ssql & vbCrLf & ") "
        Else
            ' The NOT EXISTS is correlated on numerotransazione and idsede. A single row on the
            ' closing account therefore removes every row of that transaction from the sum, not
            ' just the closing row.
            Ssql = Ssql & vbCrLf & " and     "
            Ssql = Ssql & vbCrLf & " (NOT EXISTS"
            Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
            Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
            Ssql = Ssql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
            Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
            Ssql = Ssql & vbCrLf & " ))) "
        End If
        ' Errors are shown to the user, the recordset is closed if it is open, and the result stays 0.
        On Error GoTo erroreLettura
TornaQuiRA:
        ' This Open and the one in F_FondoData use adLockPessimistic, while the other functions
        ' open the same kind of SUM query read-only.
        Rf.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Rf.EOF = False Then
            If IsNt(Rf.Fields("Totale").Value) = False Then
                F_IntroitiData = Rf.Fields("Totale").Value
            End If
        End If
        Rf.Close()
        Rf = Nothing

        Exit Function
erroreLettura:
        MsgBox(Err.Description)
        If Rf.State <> ObjectStateEnum.adStateClosed Then Rf.Close()
        Rf = Nothing

    End Function


    ''' <summary>
    ''' Works like the non-pattern branch of F_IntroitiData: it sums Avere minus Dare on C_Conto
    ''' from F_DataEsercizio through Data and excludes transactions that touch the Id_contoChiusuraP
    ''' account. It has no Nome_Azienda switch and no Stringa_Unione widening.
    ''' </summary>
    Public Function F_FondoData(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByVal Data As Date, ByVal C_Conto As Double) As Double
        Dim Rf As ADODB.Recordset

        F_FondoData = 0
        If IsNt(C_Progetto) = True Then
            F_FondoData = 0
            Exit Function
        End If

        If IsNt(C_Conto) = True Then
            F_FondoData = 0
            Exit Function
        End If
        If IsNt(Data) = True Then
            F_FondoData = 0
            Exit Function
        End If


        Rf = rc
        Ssql = " SELECT "
        ' Always uses the net Avere minus Dare sum, so a row with Dare 50 and Avere 0 lowers the
        ' total by 50.
        Ssql = Ssql & vbCrLf & "   SUM(M.AvereRendiconto - M.DareRendiconto) "
        Ssql = Ssql & vbCrLf & " AS Totale"
        Ssql = Ssql & " FROM         " & NomeContabilità & " M "
        Ssql = Ssql & vbCrLf & " WHERE  "
        Ssql = Ssql & "  (M.idconto = " & C_Conto & ") "
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " ("
        ' The project clause is wrapped in parentheses like in the other functions, but nothing is
        ' appended inside them here.
        Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
        Ssql = Ssql & vbCrLf & " )"
        If IsNt(C_Sede) = False Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & " m.idsedeamm = " & C_Sede
        End If

        ' The window starts at the date from F_DataEsercizio, so a Data earlier than that start
        ' gives an empty range and a result of 0.
        Ssql = Ssql & " AND M.datatransazione between  " & StringaData(F_DataEsercizio()) & " AND " & StringaData(Data)

        Ssql = Ssql & vbCrLf & " and     "
        Ssql = Ssql & vbCrLf & " (NOT EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
        Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
        Ssql = Ssql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
        Ssql = Ssql & vbCrLf & " ))) "

        ' The query text is passed to SalvaInTxtComando before it is opened. Errors are shown to
        ' the user and the result stays 0.
        On Error GoTo erroreLettura
TornaQui:
        SalvaInTxtComando(Ssql)
        Rf.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Rf.EOF = False Then
            If IsNt(Rf.Fields("Totale").Value) = False Then
                F_FondoData = Rf.Fields("Totale").Value
            End If
        End If
        Rf.Close()
        Rf = Nothing

        Exit Function
erroreLettura:
        MsgBox(Err.Description)
        If Rf.State <> ObjectStateEnum.adStateClosed Then Rf.Close()
        Rf = Nothing

    End Function


    ''' <summary>
    ''' Sums receipts on the Id_ContoIntroiti account for a calendar month and year, with each part
    ''' applied only when Mese or Anno passes IsNt. C_Valuta is accepted but not used in the query;
    ''' the column choice depends on F_ValutaReport instead.
    ''' </summary>
    Public Function F_IntroitiMese(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef C_Valuta As Double, ByRef Mese As Integer, ByRef Anno As Integer) As Double
        Dim Rf As ADODB.Recordset

        F_IntroitiMese = 0
        If IsNt(C_Progetto) = True Then
            F_IntroitiMese = 0
            Exit Function
        End If

        Rf = rc

        On Error GoTo erroreLettura

        Ssql = " SELECT "
        ' This uses the same gross-or-net switch as F_IntroitiMeseField, and both output columns
        ' are built in the same branch.
        If LCase(Nome_Azienda) Like "*evdarex*" Then
            Ssql = Ssql & vbCrLf & " SUM(AvereRendiconto) AS PagamentiVal, "
            Ssql = Ssql & vbCrLf & " SUM(AvereRendiconto) AS Pagamenti "
        Else
            Ssql = Ssql & vbCrLf & " SUM(AvereRendiconto-DareRendiconto) AS PagamentiVal, "
            Ssql = Ssql & vbCrLf & " SUM(AvereRendiconto-DareRendiconto) AS Pagamenti "
        End If
        Ssql = Ssql & " FROM         " & NomeContabilità & " M"
        Ssql = Ssql & vbCrLf & " WHERE  "
        Ssql = Ssql & "(M.idconto = " & Id_ContoIntroiti() & ") "
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " ("
        Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then
            Ssql = Ssql & Stringa_Unione
        End If
        Ssql = Ssql & vbCrLf & " )"
        If IsNt(C_Sede) = False Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & " (m.idsedeamm = " & C_Sede & ")"
        End If
        ' Month and year are tested separately with month() and year(). With Mese set and Anno
        ' failing IsNt, the same month of every year is summed.
        If IsNt(Mese) = False Then
            Ssql = Ssql & " AND (month(M.datatransazione) =  " & Mese & ")"
        End If
        If IsNt(Anno) = False Then
            Ssql = Ssql & " AND (year(M.datatransazione) =  " & Anno & ")"
        End If
        Ssql = Ssql & vbCrLf & " and ( EXISTS"
        Ssql = Ssql & " (SELECT  C.idconto FROM  " & NomeContabilità & " AS B "
        Ssql = Ssql & vbCrLf & "  inner join conti C on c.idconto=B.idconto"
        Ssql = Ssql & vbCrLf & "  WHERE"
        Ssql = Ssql & vbCrLf & " (B.numerotransazione = M.numerotransazione"
        Ssql = Ssql & vbCrLf & " and B.idsede = M.idsede)"
        Ssql = Ssql & vbCrLf & " and  (c.idgruppi like 'C.IV%' )"
        Ssql = Ssql & vbCrLf & ")) "

        ' A failing Open goes to the erroreLettura handler and is shown to the user.
        On Error GoTo erroreLettura
tornaQua:
        Rf.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)

        If Rf.EOF = False Then
            ' As in F_IntroitiMeseField, a F_ValutaReport value above 1001 selects PagamentiVal,
            ' and any other value selects Pagamenti.
            If F_ValutaReport(C_Progetto) > 1001 Then
                If IsNt(Rf.Fields("PagamentiVal").Value) = False Then
                    F_IntroitiMese = Rf.Fields("PagamentiVal").Value
                End If
            Else
                If IsNt(Rf.Fields("Pagamenti").Value) = False Then
                    F_IntroitiMese = Rf.Fields("Pagamenti").Value
                End If
            End If

        End If
        Rf.Close()
        Rf = Nothing

        Exit Function
erroreLettura:
        MsgBox(Err.Description)
        ' Execution continues after the failing statement, so the result keeps whatever value it
        ' had when the error occurred.
        Resume Next

    End Function


End Module
