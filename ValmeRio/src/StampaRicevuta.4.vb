' Computes single money totals by building a SQL SUM query over the ledger table named in
' NomeContabilità and reading the Totale column from the one row it returns. Each function filters
' by an area or by a project code (C_Progetto), by year (one year or all years up to one), and by
' account, account group or membership in ContiForfait. Every query drops movements whose
' transaction also touches an account returned by Id_contoChiusuraE, Id_contoChiusuraP or
' Id_contoApertura. Some functions sum DareRendiconto minus AvereRendiconto and others the
' reverse, so each result is positive when its own side prevails. All of them reuse Ssql, rc and
' cn, which none declares, rebuilding Ssql from scratch and closing rc before a normal return.
Imports ADODB

Partial Module StampaRicevuta

    ''' <summary>
    ''' Sums DareRendiconto minus AvereRendiconto over movements whose account is linked to Area
    ''' through AreaBilOng, has idmastro 4, and belongs to a project above 10000001 whose
    ''' AreaBilProgetti row has a nonzero, non-null cofin. Example: qualifying rows Dare 300/Avere 0
    ''' and Dare 0/Avere 50 give 250. Area and Anno are ByRef but only read.
    ''' </summary>
    Function F_OneriAreaAttivitàCofin(ByRef Area As Double, Optional ByRef Anno As Integer = 0) As Double
        F_OneriAreaAttivitàCofin = 0
        If IsNt(Area) Then Exit Function
        ' The table name is concatenated into the FROM, the joins and the subquery, so it must be
        ' a bare table name; it is defaulted here when unset.
        If IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"

        Ssql = "select sum (DareRendiconto-AvereRendiconto) as Totale from " & NomeContabilità & ""
        Ssql = Ssql & " inner join conti on " & NomeContabilità & ".idconto = conti.idconto"
        Ssql = Ssql & vbCrLf & " inner join AreaBilOng on AreaBilOng.idconto = conti.idconto"
        ' AreaBilProgetti is joined on the account's project only to test cofin, while the area
        ' filter uses AreaBilOng.idareabil, so the account's area decides membership. With inner
        ' joins, a movement is summed once for each matching AreaBilOng and AreaBilProgetti row
        ' pair.
        Ssql = Ssql & vbCrLf & " inner join AreaBilProgetti on AreaBilProgetti.idprogetto = conti.idprogetto"
        Ssql = Ssql & " where AreaBilOng.idareabil =" & Area
        Ssql = Ssql & vbCrLf & " and conti.idmastro = 4 and not (AreaBilProgetti.cofin =0 or AreaBilProgetti.cofin is null) and conti.idprogetto > 10000001"
        ' The year clause is added only when IsNt does not flag Anno; otherwise every year is
        ' summed.
        If IsNt(Anno) = False Then
            Ssql = Ssql & " and year(" & NomeContabilità & ".datatransazione) =  " & Anno
        End If

        ' Correlated on numerotransazione and idsede: a movement is dropped when any line of the
        ' same transaction at the same site, itself included, is on one of the three accounts, so
        ' whole transactions are excluded, not just those lines.
        Ssql = Ssql & vbCrLf & " and     "
        Ssql = Ssql & vbCrLf & " (NOT EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
        Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
        Ssql = Ssql & " WHERE      (Z.numerotransazione = " & NomeContabilità & ".numerotransazione AND Z.idsede = " & NomeContabilità & ".idsede) AND ("
        Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & " Z.idconto = " & Id_contoApertura()
        Ssql = Ssql & vbCrLf & " ))) "


        With rc
            ' The handler is armed only after Ssql is built, so an error raised by the Id_ calls
            ' above reaches the caller instead of the message box.
            On Error GoTo Errore
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly, -1)
            ' SUM without GROUP BY returns one row even when nothing matches, with Totale null;
            ' the value is assigned only when IsNt does not flag it, otherwise the 0 set at entry
            ' stands.
            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then F_OneriAreaAttivitàCofin = .Fields("Totale").Value
            End If
            .Close()
        End With
        Exit Function
' An error shows its message and closes the shared recordset when it is open. The result keeps
' the value already assigned, 0 unless Totale was read.
Errore:
        MsgBox(Err.Description)
        If (rc.State And ObjectStateEnum.adStateOpen) <> 0 Then rc.Close()
    End Function

    ''' <summary>
    ''' Sums AvereRendiconto minus DareRendiconto over idmastro 1 accounts. Here the area comes from
    ''' the project recorded on the movement (idprogettorendiconto) through AreaBilProgetti, not
    ''' from AreaBilOng as in F_OneriAreaAttivitàCofin. Example: Avere 500 and Dare 120 across
    ''' matching rows give 380.
    ''' </summary>
    Function F_ProventiAreaAttività(ByRef Area As Double, Optional ByRef Anno As Integer = 0) As Double
        F_ProventiAreaAttività = 0
        If IsNt(Area) Then Exit Function
        If IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"
        Ssql = "select sum (AvereRendiconto-DareRendiconto) as Totale from " & NomeContabilità & ""
        Ssql = Ssql & " inner join conti on " & NomeContabilità & ".idconto = conti.idconto"
        ' The join uses the movement's idprogettorendiconto, not the account's idprogetto. A
        ' project with several AreaBilProgetti rows in the same area would count its movements
        ' once per row.
        Ssql = Ssql & " inner join AreaBilProgetti on AreaBilProgetti.idprogetto = " & NomeContabilità & ".idprogettorendiconto"
        Ssql = Ssql & " where AreaBilProgetti.idareabil =" & Area
        Ssql = Ssql & vbCrLf & " and conti.idmastro = 1 "
        If IsNt(Anno) = False Then
            Ssql = Ssql & " and year(" & NomeContabilità & ".datatransazione) =  " & Anno
        End If
        ' Same whole-transaction exclusion as in F_OneriAreaAttivitàCofin.
        Ssql = Ssql & vbCrLf & " and     "
        Ssql = Ssql & vbCrLf & " (NOT EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
        Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
        Ssql = Ssql & " WHERE      (Z.numerotransazione = " & NomeContabilità & ".numerotransazione AND Z.idsede = " & NomeContabilità & ".idsede) AND ("
        Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & " Z.idconto = " & Id_contoApertura()
        Ssql = Ssql & vbCrLf & " ))) "

        With rc
            On Error GoTo Errore
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly, -1)
            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then F_ProventiAreaAttività = .Fields("Totale").Value
            End If
            .Close()
        End With
        Exit Function
Errore:
        ' Same error path as F_OneriAreaAttivitàCofin: message, close when open, return whatever
        ' was assigned.
        MsgBox(Err.Description)
        If (rc.State And ObjectStateEnum.adStateOpen) <> 0 Then rc.Close()
    End Function

    ''' <summary>
    ''' Narrows F_ProventiAreaAttività to accounts whose idgruppi begins with 'A.1', minus six
    ''' specific accounts. Area, year and transaction filters are identical, so this result is a
    ''' part of that total.
    ''' </summary>
    Function F_ProventiAreaAttivitàPrivati(ByRef Area As Double, Optional ByRef Anno As Integer = 0) As Double
        F_ProventiAreaAttivitàPrivati = 0
        If IsNt(Area) Then Exit Function
        If IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"
        Ssql = "select sum (AvereRendiconto-DareRendiconto) as Totale from " & NomeContabilità & ""
        Ssql = Ssql & " inner join conti on " & NomeContabilità & ".idconto = conti.idconto"
        Ssql = Ssql & " inner join AreaBilProgetti on AreaBilProgetti.idprogetto = " & NomeContabilità & ".idprogettorendiconto"
        Ssql = Ssql & " where AreaBilProgetti.idareabil =" & Area
        ' LIKE 'A.1%' is a prefix match, so codes such as 'A.1', 'A.1.3' and 'A.12' all qualify.
        Ssql = Ssql & vbCrLf & " and conti.idmastro = 1 and conti.idgruppi like 'A.1%'"
        ' Each of the six excluded ids is fetched at every call, so the excluded set follows
        ' whatever those functions return at that moment.
        Ssql = Ssql & " and NOT conti.idConto = " & Id_ContoProventiDonor()
        Ssql = Ssql & " and NOT conti.idConto = " & Id_ContoProventiCParte()
        Ssql = Ssql & " and NOT conti.idConto = " & Id_ContoProventiOng()
        Ssql = Ssql & " and NOT conti.idConto = " & Id_ContoProventiTerzi()
        Ssql = Ssql & " and NOT conti.idConto = " & Id_ContoProventiOngValorizzati()
        Ssql = Ssql & " and NOT conti.idConto = " & Id_ContoProventi()


        If IsNt(Anno) = False Then
            Ssql = Ssql & " and year(" & NomeContabilità & ".datatransazione) =  " & Anno
        End If
        Ssql = Ssql & vbCrLf & " and     "
        Ssql = Ssql & vbCrLf & " (NOT EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
        Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
        Ssql = Ssql & " WHERE      (Z.numerotransazione = " & NomeContabilità & ".numerotransazione AND Z.idsede = " & NomeContabilità & ".idsede) AND ("
        Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & " Z.idconto = " & Id_contoApertura()
        Ssql = Ssql & vbCrLf & " ))) "

        With rc
            On Error GoTo Errore
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly, -1)
            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then F_ProventiAreaAttivitàPrivati = .Fields("Totale").Value
            End If
            .Close()
        End With
        Exit Function
Errore:
        MsgBox(Err.Description)
        If (rc.State And ObjectStateEnum.adStateOpen) <> 0 Then rc.Close()
    End Function


    ''' <summary>
    ''' Sums DareRendiconto minus AvereRendiconto for project C_Progetto (matched on idprogetto)
    ''' over accounts not listed in ContiForfait. Apart from that membership test, its filters match
    ''' F_ImportiForfait's, so the two split a project's movements between them. NomeContabilità is
    ''' not defaulted here and must already hold the table name.
    ''' </summary>
    Function F_ImponibileForfait(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double
        F_ImponibileForfait = 0
        If IsNt(C_Progetto) Then Exit Function

        With rc
            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM(M.DareRendiconto-M.AvereRendiconto) "
            Ssql = Ssql & vbCrLf & " AS Totale"
            Ssql = Ssql & " FROM         " & NomeContabilità & " M"
            ' NOT EXISTS keeps only accounts absent from ContiForfait; F_ImportiForfait uses
            ' EXISTS for the listed ones.
            Ssql = Ssql & vbCrLf & " WHERE     (NOT EXISTS"
            Ssql = Ssql & vbCrLf & " (SELECT    C.idconto"
            Ssql = Ssql & vbCrLf & " FROM          ContiForfait AS C"
            Ssql = Ssql & vbCrLf & " WHERE      c.idconto = M.idconto))"
            Ssql = Ssql & vbCrLf & " and     "
            Ssql = Ssql & vbCrLf & " (NOT EXISTS"
            Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
            Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
            Ssql = Ssql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
            Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & " Z.idconto = " & Id_contoApertura()
            Ssql = Ssql & vbCrLf & " ))) "
            Ssql = Ssql & vbCrLf & " AND "
            Ssql = Ssql & vbCrLf & " ("
            ' The project test is wrapped in parentheses so that text appended from
            ' Stringa_UnioneP stays grouped with it and apart from the AND clauses around it; that
            ' text must continue the condition as valid SQL.
            Ssql = Ssql & " Idprogetto = " & C_Progetto
            If S_Unione = True Then
                Ssql = Ssql & Stringa_UnioneP
            End If
            Ssql = Ssql & vbCrLf & " )"
            ' The unqualified datatransazione refers to M, the only table in the outer query.
            If IsNt(Anno) = False Then Ssql = Ssql & "  and year(datatransazione)  = " & Anno

            ' Resume Next carries on with the statement after the one that failed rather than
            ' exiting, so the function returns whatever value was assigned by then.
            On Error GoTo Errore
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then F_ImponibileForfait = .Fields("Totale").Value
            End If
            .Close()
        End With
        Exit Function
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Sums DareRendiconto minus AvereRendiconto for project C_Progetto over accounts listed in
    ''' ContiForfait, for year Anno when given. It is the counterpart of F_ImponibileForfait.
    ''' </summary>
    Function F_ImportiForfait(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double
        F_ImportiForfait = 0
        If IsNt(C_Progetto) Then Exit Function

        If IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"
        Ssql = "select sum (DareRendiconto-AvereRendiconto) as Totale from " & NomeContabilità & ""
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ("
        Ssql = Ssql & " Idprogetto = " & C_Progetto
        If S_Unione = True Then
            Ssql = Ssql & Stringa_UnioneP
        End If
        Ssql = Ssql & vbCrLf & " )"
        If IsNt(Anno) = False Then
            ' The outer table has no alias, so its columns are qualified with the full table name
            ' to keep them apart from the Z and zz subqueries.
            Ssql = Ssql & " and year(" & NomeContabilità & ".datatransazione) =  " & Anno
        End If
        Ssql = Ssql & vbCrLf & " and     "
        Ssql = Ssql & vbCrLf & " (NOT EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
        Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
        Ssql = Ssql & " WHERE      (Z.numerotransazione = " & NomeContabilità & ".numerotransazione AND Z.idsede = " & NomeContabilità & ".idsede) AND ("
        Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & " Z.idconto = " & Id_contoApertura()
        Ssql = Ssql & vbCrLf & " ))) "
        ' EXISTS keeps a movement only when its account appears in ContiForfait; one listing or
        ' several give the same single count.
        Ssql = Ssql & vbCrLf & " and     "
        Ssql = Ssql & vbCrLf & " ( EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT    Zz.idconto"
        Ssql = Ssql & vbCrLf & " FROM          ContiForfait zz "
        Ssql = Ssql & " WHERE      Zz.idconto = " & NomeContabilità & ".idconto  "
        Ssql = Ssql & vbCrLf & "   )) "


        With rc
            On Error GoTo Errore
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly, -1)
            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then F_ImportiForfait = .Fields("Totale").Value
            End If
            .Close()
        End With
        Exit Function
Errore:
        MsgBox(Err.Description)
        If (rc.State And ObjectStateEnum.adStateOpen) <> 0 Then rc.Close()
    End Function

    ''' <summary>
    ''' Cumulative version of F_ImportiForfait: Anno is required and the sum covers every year up to
    ''' and including Anno, with no lower bound. It returns 0 at once when IsNt flags either
    ''' argument.
    ''' </summary>
    Function F_ImportiForfaitTotaleSinoA(ByRef C_Progetto As Double, ByRef Anno As Integer) As Double
        F_ImportiForfaitTotaleSinoA = 0
        If IsNt(C_Progetto) Then Exit Function
        If IsNt(Anno) Then Exit Function
        If IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"
        Ssql = "SELECT "
        Ssql = Ssql & vbCrLf & " SUM(M.DareRendiconto-M.AvereRendiconto) "
        Ssql = Ssql & vbCrLf & " AS Totale"
        Ssql = Ssql & " FROM         " & NomeContabilità & " M"
        Ssql = Ssql & vbCrLf & " WHERE     "
        Ssql = Ssql & vbCrLf & " ( EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT    Zz.idconto"
        Ssql = Ssql & vbCrLf & " FROM          ContiForfait zz "
        Ssql = Ssql & vbCrLf & " WHERE      Zz.idconto = M.idconto  "
        Ssql = Ssql & vbCrLf & "   )) "
        Ssql = Ssql & vbCrLf & " and     "
        Ssql = Ssql & vbCrLf & " (NOT EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
        Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
        Ssql = Ssql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & " Z.idconto = " & Id_contoApertura()
        Ssql = Ssql & vbCrLf & " ))) "
        Ssql = Ssql & vbCrLf & " AND "
        Ssql = Ssql & vbCrLf & " ("
        Ssql = Ssql & " idprogetto  = " & C_Progetto
        If S_Unione = True Then
            Ssql = Ssql & Stringa_UnioneP
        End If
        Ssql = Ssql & vbCrLf & " )"
        ' year < Anno + 1 is the same as year <= Anno. Example: 100 booked in the year before Anno
        ' and 40 in Anno give 140.
        If IsNt(Anno) = False Then Ssql = Ssql & "  and year(datatransazione) < " & (Anno + 1)

        With rc
            On Error GoTo Errore
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly, -1)
            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then F_ImportiForfaitTotaleSinoA = .Fields("Totale").Value
            End If
            .Close()
        End With
        Exit Function
Errore:
        MsgBox(Err.Description)
        If (rc.State And ObjectStateEnum.adStateOpen) <> 0 Then rc.Close()
    End Function
    ''' <summary>
    ''' Sums AvereRendiconto minus DareRendiconto on the single account from Id_ContoProventiOng for
    ''' project C_Progetto, matched on idprogettorendiconto. It has no error handler, so a failure
    ''' while building or opening the query goes to the caller.
    ''' </summary>
    Function F_ProventiOngCash(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double
        F_ProventiOngCash = 0
        If IsNt(C_Progetto) Then Exit Function


        With rc
            Ssql = "SELECT "
            ' Both the outer FROM and the subquery use NomeContabilità.
            If IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"
            Ssql = Ssql & vbCrLf & " SUM( AvereRendiconto-DareRendiconto) as Totale from " & NomeContabilità & " M"

            Ssql = Ssql & vbCrLf & " WHERE  "

            Ssql = Ssql & " (idconto= " & Id_ContoProventiOng() & ")"
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & "  idprogettorendiconto = " & C_Progetto
            ' Every function in this file that matches on idprogettorendiconto appends
            ' Stringa_Unione, and every one that matches on idprogetto appends Stringa_UnioneP.
            If S_Unione = True Then Ssql = Ssql & Stringa_Unione
            Ssql = Ssql & vbCrLf & " )"
            ' The year clause sits after the closing parenthesis, so it applies to the appended
            ' projects as well.
            If IsNt(Anno) = False Then Ssql = Ssql & "  and year(datatransazione) = " & Anno
            Ssql = Ssql & vbCrLf & " and     "
            Ssql = Ssql & vbCrLf & " (NOT EXISTS"
            Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
            Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
            Ssql = Ssql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
            Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & " Z.idconto = " & Id_contoApertura()
            Ssql = Ssql & vbCrLf & " ))) "

            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly, -1)
            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then F_ProventiOngCash = .Fields("Totale").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Same shape as F_ProventiOngCash but on the account from Id_ContoProventi, with
    ''' NomeContabilità defaulted before Ssql is started. Errors also go to the caller here.
    ''' </summary>
    Function F_ProventiProgettiRealizzati(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double
        F_ProventiProgettiRealizzati = 0
        If IsNt(C_Progetto) Then Exit Function
        If IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"
        With rc
            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM( AvereRendiconto-DareRendiconto) as Totale from " & NomeContabilità & " M"
            Ssql = Ssql & vbCrLf & " WHERE  "
            Ssql = Ssql & " m.idconto= " & Id_ContoProventi()
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then Ssql = Ssql & Stringa_Unione
            Ssql = Ssql & vbCrLf & " )"
            If IsNt(Anno) = False Then Ssql = Ssql & "  and year(datatransazione) = " & Anno
            Ssql = Ssql & vbCrLf & " and     "
            Ssql = Ssql & vbCrLf & " (NOT EXISTS"
            Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
            Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
            Ssql = Ssql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
            Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & " Z.idconto = " & Id_contoApertura()
            Ssql = Ssql & vbCrLf & " ))) "

            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly, -1)
            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then F_ProventiProgettiRealizzati = .Fields("Totale").Value
            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Sums movements on the account from Id_CreditiProgettiRealizzati for project C_Progetto
    ''' (idprogettorendiconto), in year Anno when given. The side summed depends on the company
    ''' name, as below.
    ''' </summary>
    Function F_CreditiAnno(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double
        F_CreditiAnno = 0
        If IsNt(C_Progetto) Then Exit Function
        If IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"
        With rc
            Ssql = "SELECT "
            ' When the lower-cased Nome_Azienda contains the fixed marker anywhere, only
            ' DareRendiconto is summed; otherwise the net Dare minus Avere is used. Example: Dare
            ' 1000 and Avere 400 give 1000 on the first branch and 600 on the second.
            If LCase(Nome_Azienda) Like "*evdarex*" Then
                Ssql = Ssql & vbCrLf & " SUM(DareRendiconto) as Totale from " & NomeContabilità & " M"
            Else
                Ssql = Ssql & vbCrLf & " SUM(DareRendiconto-AvereRendiconto) as Totale from " & NomeContabilità & " M"
            End If
            Ssql = Ssql & vbCrLf & " WHERE  "
            Ssql = Ssql & " m.idconto= " & Id_CreditiProgettiRealizzati()
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then Ssql = Ssql & Stringa_Unione
            Ssql = Ssql & vbCrLf & " )"
            If IsNt(Anno) = False Then Ssql = Ssql & "  and year(datatransazione) = " & Anno
            Ssql = Ssql & vbCrLf & " and     "
            Ssql = Ssql & vbCrLf & " (NOT EXISTS"
            Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
            Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
            Ssql = Ssql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
            Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & " Z.idconto = " & Id_contoApertura()
            Ssql = Ssql & vbCrLf & " ))) "

            ' No handler is armed, so an error while opening or reading reaches the caller before
            ' Close runs.
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly, -1)
            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then F_CreditiAnno = .Fields("Totale").Value
            End If
            .Close()
        End With
    End Function
End Module
