' Four functions total the partitadoppia ledger for a site or a project, each returning a Double.
' Each one builds a SQL string in the shared ssq variable, opens it with an ADODB Recordset on the
' shared cn connection, and reads the single summed column RiportoCassa. The Prima and Dopo flags
' pick the same three date windows in every function: before the date, after the date's year, or
' the date's month. Each function rewrites ssq and DComodo from scratch, so concurrent or nested
' calls would overwrite each other's query text.
Imports System.Data.OleDb
Imports ADODB
Imports System.Management
Imports System.Data.SqlClient
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Reflection

Partial Module FunzioniBudget
    ''' <summary>
    ''' Sums credit minus debit on accounts whose group code starts with "D." and on rows with a
    ''' positive idcontatto. Transactions that also touch any listed transfer, donor-credit or send
    ''' account are left out. When Prima is false, transactions that touch the closing or opening
    ''' accounts are also left out. The project filter is tested before the site filter. The result
    ''' stays 0 on an invalid date or a query error.
    ''' </summary>
    Public Function F_DebitiCrediti(ByRef data As Date, ByRef C_Sede As Double, ByRef Prima As Boolean, ByRef Dopo As Boolean, Optional ByRef C_Progetto As Double = 0) As Double
        Dim rsc As Recordset
        F_DebitiCrediti = 0
        ' Both guards exit before any SQL is built, so the function returns the 0 assigned just
        ' above.
        If IsNt(data) Then Exit Function
        If Not IsDate(data) Then Exit Function
        ssq = " SELECT     "
        ' The sign is credit minus debit, so a row with AvereRendiconto 100 and DareRendiconto 30
        ' adds 70. The FondiRicevuti functions below use the opposite sign.
        ssq = ssq & "  SUM(C.Avererendiconto - C.DareRendiconto) AS RiportoCassa"
        ssq = ssq & "  FROM partitadoppia AS C "
        ssq = ssq & "  INNER join conti on conti.idconto= C.idconto"
        ' A project filter replaces the site filter instead of adding to it. In that case only
        ' rows with idsedeamm greater than 1 count, and C_Sede is used only inside the
        ' PrevisionaleAnno subquery further down.
        If Not IsNt(C_Progetto) Then
            ssq = ssq & " where "
            ssq = ssq & "    (C.idprogettorendiconto = " & C_Progetto & ")"
            ssq = ssq & " and  "
            ssq = ssq & "    (conti.idgruppi like 'D.%')"
            ssq = ssq & " and  "
            ssq = ssq & "    (C.idsedeamm >1)"
        ElseIf Not IsNt(C_Sede) Then
            ssq = ssq & " where "
            ssq = ssq & "    (C.idsedeamm = " & C_Sede & ")"
            ssq = ssq & " and  "
            ssq = ssq & "    (conti.idgruppi like 'D.%')"
        End If
        ' Prima takes everything before the date, as formatted by MinoreStringaData. Dopo takes
        ' every year after the date's year. Otherwise the window runs up to the last day of the
        ' date's month.
        If Prima Then
            Dim Inizio As Integer
            ' When neither a project nor a site filter was added, ssq has no WHERE yet and one is
            ' opened here. Otherwise the date condition is joined with AND. The query starts with
            ' " SELECT", so a found "where" is always past position 1.
            Inizio = InStr(1, LCase(ssq), "where")
            If Inizio > 1 Then
                ssq = ssq & " and  "
            Else
                ssq = ssq & " Where "
            End If
            ssq = ssq & "  C.DataTransazione< " & MinoreStringaData(data)
        ElseIf Dopo Then
            Dim Inizio As Integer
            Inizio = InStr(1, LCase(ssq), "where")
            If Inizio > 1 Then
                ssq = ssq & " and  "
            Else
                ssq = ssq & " Where "
            End If
            ssq = ssq & "   year(C.DataTransazione) > " & Year(data)
        Else
            Dim Inizio As Integer
            Inizio = InStr(1, LCase(ssq), "where")
            If Inizio > 1 Then
                ssq = ssq & " and  "
            Else
                ssq = ssq & " Where "
            End If
            ssq = ssq & "   C.DataTransazione < "
            ' Day 0 of the next month rolls back to the last day of the given month. For any day
            ' in month 2, DateSerial(y, 3, 0) gives day 28 or 29 of month 2. Month 12 + 1 rolls
            ' into the next year, so December works too.
            DComodo = DateSerial(Year(data), Month(data) + 1, 0)
            ssq = ssq & MinoreStringaData(DComodo)
        End If
        ' Only rows with a contact are counted, and rows whose contact has idtipoanagrafica 6 are
        ' dropped.
        ssq = ssq & " and C.idcontatto > 0"
        ssq = ssq & " and not exists "
        ssq = ssq & " (select idcontatto FROM         "
        ssq = ssq & "  contatti AS A"
        ssq = ssq & " where"
        ssq = ssq & " a.idcontatto = c.idcontatto"
        ssq = ssq & " and"
        ssq = ssq & " a.idtipoanagrafica = 6"
        ssq = ssq & ")"
        ' With a project filter, the project must also have a PrevisionaleAnno row for the date's
        ' year. When C_Sede is set, that row must also belong to that site.
        If Not IsNt(C_Progetto) Then
            ssq = ssq & " and exists "
            ssq = ssq & " (select idproposta FROM         "
            ssq = ssq & "  PrevisionaleAnno AS A"
            ssq = ssq & " where"
            ssq = ssq & " a.anno = " & Year(data)
            ssq = ssq & " and"
            ssq = ssq & " a.idproposta = C.idprogettorendiconto"
            If Not IsNt(C_Sede) Then
                ssq = ssq & " and"
                ssq = ssq & " a.idsedecompetenza = " & C_Sede
            End If
            ssq = ssq & ")"
        End If
        ' A transaction is matched by numerotransazione and idsede in the table named by
        ' NomeContabilità. If any of its rows hits a listed account, every partitadoppia row of
        ' that transaction is excluded.
        ssq = ssq & " and     "
        ssq = ssq & " (NOT EXISTS"
        ssq = ssq & " (SELECT    Z.idconto"
        ssq = ssq & " FROM          " & NomeContabilità & " AS Z"
        ssq = ssq & " WHERE      (Z.numerotransazione = C.numerotransazione AND Z.idsede = C.idsede) "
        ssq = ssq & " and ("
        ' The closing and opening accounts are excluded only for the month and later-year windows.
        ' The Prima window keeps them, so a running balance before the date includes opening
        ' entries.
        If Not Prima Then
            ssq = ssq & " z.idconto = " & Id_contoChiusuraP()
            ssq = ssq & " or"
            ssq = ssq & " z.idconto = " & Id_contoChiusuraE()
            ssq = ssq & " or"
            ssq = ssq & " z.idconto = " & Id_contoApertura()
            ssq = ssq & " or"
        End If
        ssq = ssq & " z.idconto = " & Id_ContoCreditiDonor()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & Id_ContoCreditiDonorLoco()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & Id_ContoCreditiTerziMM()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & Id_ContoCreditiOng()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & F_ContoTransfers()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & F_ContoTransfersDaLoco()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & F_ContoInviiDaloco()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & F_ContoInviiTraloco()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & F_ContoInvii()
        ssq = ssq & " ))) "

        ' On a failed Open, L1 shows the error together with the full SQL text and returns the
        ' value already held, which is 0 unless the assignment had run.
        rsc = New Recordset
        On Error GoTo L1
L0:
        With rsc
            .Open(ssq, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdUnspecified)
            ' SQL SUM gives NULL, not 0, when no rows match. The value is taken only when IsNt
            ' rejects it, so the result otherwise stays 0.
            If Not .EOF Then
                If Not IsNt(.Fields("RiportoCassa").Value) Then
                    F_DebitiCrediti = .Fields("RiportoCassa").Value
                End If
            End If
            .Close()
        End With
        Exit Function
L1:
        MsgBox(Err.Description & vbCrLf & ssq)
        Exit Function
    End Function

    ''' <summary>
    ''' Sums debit minus credit on the send accounts for one site, by idsedecompetenza, and only for
    ''' projects with a PrevisionaleAnno row in the date's year. Transactions that touch the income
    ''' account are excluded, and so are the closing and opening accounts when Prima is false.
    ''' Unlike the other functions, the non-Prima, non-Dopo window is bounded at both ends to the
    ''' date's month.
    ''' </summary>
    Public Function F_FondiRicevutiSede(ByRef data As Date, ByRef C_Sede As Double, ByRef Prima As Boolean, ByRef Dopo As Boolean) As Double
        Dim rsc As Recordset
        F_FondiRicevutiSede = 0
        If IsNt(data) Then Exit Function
        If Not IsDate(data) Then Exit Function
        ssq = " SELECT     "
        ' Debit minus credit: a row with DareRendiconto 100 and AvereRendiconto 30 adds 70.
        ssq = ssq & "  SUM(C.DareRendiconto - C.AvereRendiconto) AS RiportoCassa"
        ssq = ssq & "  FROM partitadoppia AS C "
        ' The WHERE clause is always opened here, so the later InStr checks in this function
        ' always take the AND branch.
        ssq = ssq & " where ("
        ssq = ssq & " C.idconto = " & F_ContoInvii()
        ' The two extra send accounts are added only when their functions return a value that IsNt
        ' accepts. F_ContoInvii is always included.
        If Not IsNt(F_ContoInviiDaloco()) Then
            ssq = ssq & " or C.idconto = " & F_ContoInviiDaloco()
        End If
        If Not IsNt(F_ContoInviiTraloco()) Then
            ssq = ssq & " or C.idconto = " & F_ContoInviiTraloco()
        End If
        ssq = ssq & " )"
        If Not IsNt(C_Sede) Then
            ssq = ssq & " and   (C.idsedecompetenza = " & C_Sede & ")"
        End If
        If Prima Then
            Dim Inizio As Integer
            Inizio = InStr(1, LCase(ssq), "where")
            If Inizio > 1 Then
                ssq = ssq & " and  "
            Else
                ssq = ssq & " Where "
            End If
            ssq = ssq & "  C.DataTransazione< " & MinoreStringaData(data)
        ElseIf Dopo Then
            Dim Inizio As Integer
            Inizio = InStr(1, LCase(ssq), "where")
            If Inizio > 1 Then
                ssq = ssq & " and  "
            Else
                ssq = ssq & " Where "
            End If
            ssq = ssq & "   year(C.DataTransazione) > " & Year(data)
        Else
            Dim Inizio As Integer
            Inizio = InStr(1, LCase(ssq), "where")
            If Inizio > 1 Then
                ssq = ssq & " and  "
            Else
                ssq = ssq & " Where "
            End If
            ' BETWEEN is inclusive at both ends, so this takes the first through the last day of
            ' the date's month, formatted by StringaData, not MinoreStringaData.
            ssq = ssq & "   C.DataTransazione between "
            DComodo = DateSerial(Year(data), Month(data), 1)
            ssq = ssq & StringaData(DComodo)
            DComodo = DateSerial(Year(data), Month(data) + 1, 0)
            ssq = ssq & "  AND "
            ssq = ssq & StringaData(DComodo)
        End If
        ssq = ssq & " and not exists "
        ssq = ssq & " (select idcontatto FROM         "
        ssq = ssq & "  contatti AS A"
        ssq = ssq & " where"
        ssq = ssq & " a.idcontatto = c.idcontatto"
        ssq = ssq & " and"
        ssq = ssq & " a.idtipoanagrafica = 6"
        ssq = ssq & ")"
        ' Unlike F_DebitiCrediti, this project-year check is always applied, with no project
        ' argument. When C_Sede is also set, the project must be assigned to that site for the
        ' year.
        ssq = ssq & " and exists "
        ssq = ssq & " (select idproposta FROM         "
        ssq = ssq & "  PrevisionaleAnno AS A"
        ssq = ssq & " where"
        ssq = ssq & " a.anno = " & Year(data)
        ssq = ssq & " and"
        ssq = ssq & " a.idproposta = C.idprogettorendiconto"
        If Not IsNt(C_Sede) Then
            ssq = ssq & " and"
            ssq = ssq & " a.idsedecompetenza = " & C_Sede
        End If
        ssq = ssq & ")"
        ssq = ssq & " and     "
        ssq = ssq & " (NOT EXISTS"
        ssq = ssq & " (SELECT    Z.idconto"
        ssq = ssq & " FROM          " & NomeContabilità & " AS Z"
        ssq = ssq & " WHERE      (Z.numerotransazione = C.numerotransazione AND Z.idsede = C.idsede) "
        ssq = ssq & " and ("
        If Not Prima Then
            ssq = ssq & " z.idconto = " & Id_contoChiusuraP()
            ssq = ssq & " or"
            ssq = ssq & " z.idconto = " & Id_contoChiusuraE()
            ssq = ssq & " or"
            ssq = ssq & " z.idconto = " & Id_contoApertura()
            ssq = ssq & " or"
        End If
        ' The income account is always excluded, whatever the Prima flag is.
        ssq = ssq & " z.idconto = " & Id_ContoIntroiti()
        ssq = ssq & " ))) "
        rsc = New Recordset
        On Error GoTo L1
L0:
        With rsc
            .Open(ssq, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdUnspecified)
            If Not .EOF Then
                If Not IsNt(.Fields("RiportoCassa").Value) Then
                    F_FondiRicevutiSede = .Fields("RiportoCassa").Value
                End If
            End If
            .Close()
        End With
        Exit Function
' Errors are swallowed here without a message, and the function returns the value already held.
L1:
        Exit Function
    End Function

    ''' <summary>
    ''' Follows the same steps as F_FondiRicevutiSede, but filters by idprogettorendiconto and uses
    ''' only the F_ContoInvii account. There is no PrevisionaleAnno condition, so the project does
    ''' not need a budget row for the year.
    ''' </summary>
    Public Function F_FondiRicevutiProgetto(ByRef data As Date, ByRef C_Progetto As Double, ByRef Prima As Boolean, ByRef Dopo As Boolean) As Double
        Dim rsc As Recordset
        F_FondiRicevutiProgetto = 0
        If IsNt(data) Then Exit Function
        If Not IsDate(data) Then Exit Function
        ssq = " SELECT     "
        ssq = ssq & "  SUM(C.DareRendiconto - C.AvereRendiconto) AS RiportoCassa"
        ssq = ssq & "  FROM partitadoppia AS C "
        ssq = ssq & " where ("
        ' Only one account is in this OR group, unlike the site version, which may add two more.
        ssq = ssq & " C.idconto = " & F_ContoInvii()
        ssq = ssq & " )"
        If Not IsNt(C_Progetto) Then
            ssq = ssq & " and   (C.idprogettorendiconto = " & C_Progetto & ")"
        End If
        If Prima Then
            Dim Inizio As Integer
            Inizio = InStr(1, LCase(ssq), "where")
            If Inizio > 1 Then
                ssq = ssq & " and  "
            Else
                ssq = ssq & " Where "
            End If
            ssq = ssq & "  C.DataTransazione< " & MinoreStringaData(data)
        ElseIf Dopo Then
            Dim Inizio As Integer
            Inizio = InStr(1, LCase(ssq), "where")
            If Inizio > 1 Then
                ssq = ssq & " and  "
            Else
                ssq = ssq & " Where "
            End If
            ssq = ssq & "   year(C.DataTransazione) > " & Year(data)
        Else
            Dim Inizio As Integer
            Inizio = InStr(1, LCase(ssq), "where")
            If Inizio > 1 Then
                ssq = ssq & " and  "
            Else
                ssq = ssq & " Where "
            End If
            ssq = ssq & "   C.DataTransazione between "
            DComodo = DateSerial(Year(data), Month(data), 1)
            ssq = ssq & StringaData(DComodo)
            DComodo = DateSerial(Year(data), Month(data) + 1, 0)
            ssq = ssq & "  AND "
            ssq = ssq & StringaData(DComodo)
        End If
        ssq = ssq & " and not exists "
        ssq = ssq & " (select idcontatto FROM         "
        ssq = ssq & "  contatti AS A"
        ssq = ssq & " where"
        ssq = ssq & " a.idcontatto = c.idcontatto"
        ssq = ssq & " and"
        ssq = ssq & " a.idtipoanagrafica = 6"
        ssq = ssq & ")"
        ' The closing and opening accounts are excluded only when Prima is false. The income
        ' account is always excluded.
        ssq = ssq & " and     "
        ssq = ssq & " (NOT EXISTS"
        ssq = ssq & " (SELECT    Z.idconto"
        ssq = ssq & " FROM          " & NomeContabilità & " AS Z"
        ssq = ssq & " WHERE      (Z.numerotransazione = C.numerotransazione AND Z.idsede = C.idsede) "
        ssq = ssq & " and ("
        If Not Prima Then
            ssq = ssq & " z.idconto = " & Id_contoChiusuraP()
            ssq = ssq & " or"
            ssq = ssq & " z.idconto = " & Id_contoChiusuraE()
            ssq = ssq & " or"
            ssq = ssq & " z.idconto = " & Id_contoApertura()
            ssq = ssq & " or"
        End If
        ssq = ssq & " z.idconto = " & Id_ContoIntroiti()
        ssq = ssq & " ))) "
        rsc = New Recordset
        On Error GoTo L1
L0:
        With rsc
            .Open(ssq, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdUnspecified)
            If Not .EOF Then
                If Not IsNt(.Fields("RiportoCassa").Value) Then
                    F_FondiRicevutiProgetto = .Fields("RiportoCassa").Value
                End If
            End If
            .Close()
        End With
        Exit Function
L1:
        Exit Function
    End Function

    ''' <summary>
    ''' Sums debit minus credit on send accounts, filtered by project if given, otherwise by site. A
    ''' PrevisionaleAnno row for the date's year is always required. Unlike the other functions, no
    ''' account-based exclusion applies when Prima is true. Only closing and opening transactions
    ''' are excluded, and only for the other windows; income transactions are never excluded.
    ''' </summary>
    Public Function F_FondiRicevutiSaldoSede(ByRef data As Date, ByRef C_Sede As Double, ByRef Prima As Boolean, ByRef Dopo As Boolean, Optional ByRef C_Progetto As Double = 0) As Double
        Dim rsc As Recordset
        F_FondiRicevutiSaldoSede = 0
        If IsNt(data) Then Exit Function
        If Not IsDate(data) Then Exit Function
        ssq = " SELECT     "
        ssq = ssq & "  SUM(C.DareRendiconto - C.AvereRendiconto) AS RiportoCassa"
        ssq = ssq & "  FROM partitadoppia AS C "
        ssq = ssq & " where ("
        ssq = ssq & " C.idconto = " & F_ContoInvii()
        ' With Prima, the transfer accounts and the two extra send accounts are counted too, so
        ' the balance before the date covers more accounts than the monthly or later-year figure.
        If Prima Then
            ssq = ssq & " or C.idconto = " & F_ContoTransfers()
            ssq = ssq & " or C.idconto = " & F_ContoInviiDaloco()
            ssq = ssq & " or C.idconto = " & F_ContoInviiTraloco()
        End If
        ssq = ssq & " )"
        ' The project filter is tested before the site filter. C_Sede still restricts the
        ' PrevisionaleAnno subquery below even when a project is given.
        If Not IsNt(C_Progetto) Then
            ssq = ssq & " and   (C.idprogettorendiconto = " & C_Progetto & ")"
        ElseIf Not IsNt(C_Sede) Then
            ssq = ssq & " and   (C.idsedecompetenza = " & C_Sede & ")"
        End If
        If Prima Then
            Dim Inizio As Integer
            Inizio = InStr(1, LCase(ssq), "where")
            If Inizio > 1 Then
                ssq = ssq & " and  "
            Else
                ssq = ssq & " Where "
            End If
            ssq = ssq & "  C.DataTransazione< " & MinoreStringaData(data)
        ElseIf Dopo Then
            Dim Inizio As Integer
            Inizio = InStr(1, LCase(ssq), "where")
            If Inizio > 1 Then
                ssq = ssq & " and  "
            Else
                ssq = ssq & " Where "
            End If
            ssq = ssq & "   year(C.DataTransazione) > " & Year(data)
        Else
            Dim Inizio As Integer
            Inizio = InStr(1, LCase(ssq), "where")
            If Inizio > 1 Then
                ssq = ssq & " and  "
            Else
                ssq = ssq & " Where "
            End If
            ssq = ssq & "   C.DataTransazione between "
            DComodo = DateSerial(Year(data), Month(data), 1)
            ssq = ssq & StringaData(DComodo)
            DComodo = DateSerial(Year(data), Month(data) + 1, 0)
            ssq = ssq & "  AND "
            ssq = ssq & StringaData(DComodo)
        End If
        ssq = ssq & " and not exists "
        ssq = ssq & " (select idcontatto FROM         "
        ssq = ssq & "  contatti AS A"
        ssq = ssq & " where"
        ssq = ssq & " a.idcontatto = c.idcontatto"
        ssq = ssq & " and"
        ssq = ssq & " a.idtipoanagrafica = 6"
        ssq = ssq & ")"
        ssq = ssq & " and exists "
        ssq = ssq & " (select idproposta FROM         "
        ssq = ssq & "  PrevisionaleAnno AS A"
        ssq = ssq & " where"
        ssq = ssq & " a.anno = " & Year(data)
        ssq = ssq & " and"
        ssq = ssq & " a.idproposta = C.idprogettorendiconto"
        If Not IsNt(C_Sede) Then
            ssq = ssq & " and"
            ssq = ssq & " a.idsedecompetenza = " & C_Sede
        End If
        ssq = ssq & ")"
        ' The whole NOT EXISTS block is skipped for Prima, so that window keeps opening and
        ' closing transactions.
        If Not Prima Then
            ssq = ssq & " and     "
            ssq = ssq & " (NOT EXISTS"
            ssq = ssq & " (SELECT    Z.idconto"
            ssq = ssq & " FROM          " & NomeContabilità & " AS Z"
            ssq = ssq & " WHERE      (Z.numerotransazione = C.numerotransazione AND Z.idsede = C.idsede) "
            ssq = ssq & " and ("
            ssq = ssq & " z.idconto = " & Id_contoChiusuraP()
            ssq = ssq & " or"
            ssq = ssq & " z.idconto = " & Id_contoChiusuraE()
            ssq = ssq & " or"
            ssq = ssq & " z.idconto = " & Id_contoApertura()
            ssq = ssq & " ))) "
        End If
        rsc = New Recordset
        On Error GoTo L1
L0:
        With rsc
            .Open(ssq, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdUnspecified)
            If Not .EOF Then
                If Not IsNt(.Fields("RiportoCassa").Value) Then
                    F_FondiRicevutiSaldoSede = .Fields("RiportoCassa").Value
                End If
            End If
            .Close()
        End With
        Exit Function
' As in the other FondiRicevuti functions, an error returns silently with the value already held.
L1:
        Exit Function
    End Function
End Module
