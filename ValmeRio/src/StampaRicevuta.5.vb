' Computes project totals from the accounting table named by NomeContabilità. Each function builds
' a SQL SUM into the shared Ssql string, runs it on the shared recordset rc over connection cn,
' reads the Totale column and closes rc again, returning 0 when nothing is summed. The cost
' functions sum DareRendiconto minus AvereRendiconto filtered on idprogetto. The income and fund
' functions sum AvereRendiconto minus DareRendiconto filtered on idprogettorendiconto, restricted
' to one account, a pair of accounts or an account group. When S_Unione is set, a fragment from
' Stringa_UnioneP or Stringa_Unione is appended inside the project test, and most functions drop
' every transaction touching the closing or opening accounts. Because Ssql and rc are
' module-level, calls must not overlap and rc must be closed on entry.
Partial Module StampaRicevuta
    ''' <summary>
    ''' Returns the Dare-minus-Avere balance of project C_Progetto for the single year Anno, or for
    ''' all dates when IsNothing.IsNt flags Anno, excluding closing and opening transactions. Both
    ''' parameters are ByRef, but neither is changed here.
    ''' </summary>
    Public Function F_OneriAnno(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double

        ' This default is kept when the project id is empty, the query returns no row, or the
        ' total is NULL.
        F_OneriAnno = 0

        ' A project id flagged by IsNothing.IsNt returns 0 without touching rc or the database.
        If IsNothing.IsNt(C_Progetto) Then Exit Function
        ' This writes the module-level NomeContabilità, so the default table name sticks for any
        ' later code that reads that variable.
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        With rc
            Ssql = "SELECT "
            ' The correlated subquery below refers back to the alias M, so renaming it would break
            ' the NOT EXISTS match.
            Ssql = Ssql & vbCrLf & " SUM(DareRendiconto-AvereRendiconto) as Totale from " & NomeContabilità & " M"
            Ssql = Ssql & vbCrLf & " WHERE  "

            Ssql = Ssql & vbCrLf & " ("
            ' The Double id is concatenated as text; a whole id such as 12 renders as "idprogetto
            ' = 12".
            Ssql = Ssql & " idprogetto = " & C_Progetto
            ' Stringa_UnioneP is appended before the closing parenthesis, so whatever condition it
            ' adds stays grouped with the project test, ahead of the AND clauses that follow.
            If S_Unione Then Ssql = Ssql & Stringa_UnioneP
            Ssql = Ssql & vbCrLf & " )"


            ' The year filter applies only when Anno is not flagged; with Anno = 2021 the clause
            ' becomes "and year(datatransazione) = 2021".
            If Not IsNothing.IsNt(Anno) Then
                Ssql = Ssql & "  and year(datatransazione) = " & Anno
            End If
            Ssql = Ssql & vbCrLf & " and     "
            ' This is a correlated exclusion: a row survives only if no row of the same
            ' transaction (same numerotransazione and idsede) sits on any of the three accounts.
            ' For example, if transaction 57 at sede 2 has one row on an expense account and one
            ' on Id_contoApertura(), both rows are left out, not just the opening one.
            Ssql = Ssql & vbCrLf & " (NOT EXISTS"
            Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
            ' Both the outer query and the subquery read NomeContabilità.
            Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
            Ssql = Ssql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
            Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()

            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & " Z.idconto = " & Id_contoApertura()
            ' The three closing parentheses end, in order, the account OR list, the subquery and
            ' the NOT EXISTS group.
            Ssql = Ssql & vbCrLf & " ))) "

            ' The cursor is keyset and read-only. rc must be closed at this point, because ADO
            ' refuses to open a recordset that is already open.
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                ' SUM over zero matching rows still yields one row with a NULL Totale, so EOF
                ' alone does not catch the empty case; the value is copied only when
                ' IsNothing.IsNt does not flag it.
                If Not IsNothing.IsNt(.Fields("Totale").Value) Then
                    F_OneriAnno = .Fields("Totale").Value
                End If
            End If
            ' Closing rc frees it for the next function in this module that reuses it.
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns the cumulative cost balance of the project from its earliest rows up to and
    ''' including year Anno, with the same exclusions as F_OneriAnno.
    ''' </summary>
    Public Function F_SpesoSinoAnno(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double

        F_SpesoSinoAnno = 0

        If IsNothing.IsNt(C_Progetto) Then Exit Function
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        With rc
            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM(DareRendiconto-AvereRendiconto) as Totale from " & NomeContabilità & " M"
            Ssql = Ssql & vbCrLf & " WHERE  "

            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogetto = " & C_Progetto
            If S_Unione Then Ssql = Ssql & Stringa_UnioneP
            Ssql = Ssql & vbCrLf & " )"


            If Not IsNothing.IsNt(Anno) Then
                ' VB evaluates + before &, so Anno = 2020 produces "year(datatransazione)< 2021",
                ' which keeps every year up to and including 2020.
                Ssql = Ssql & "  and year(datatransazione)< " & Anno + 1
            End If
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

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("Totale").Value) Then
                    F_SpesoSinoAnno = .Fields("Totale").Value
                End If
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns the cost balance of the project for all years strictly before Anno. Since the three
    ''' cost functions share every other filter, adding F_OneriAnno for the same year gives what
    ''' F_SpesoSinoAnno returns.
    ''' </summary>
    Public Function F_OneriPrima(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double

        F_OneriPrima = 0

        If IsNothing.IsNt(C_Progetto) Then Exit Function
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        With rc
            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM(DareRendiconto-AvereRendiconto) as Totale from " & NomeContabilità & " M"
            Ssql = Ssql & vbCrLf & " WHERE  "

            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogetto = " & C_Progetto
            If S_Unione Then Ssql = Ssql & Stringa_UnioneP
            Ssql = Ssql & vbCrLf & " )"


            If Not IsNothing.IsNt(Anno) Then
                ' The comparison is strict: Anno = 2020 keeps 2019 and earlier and leaves 2020
                ' out.
                Ssql = Ssql & "  and year(datatransazione) < " & Anno
            End If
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

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("Totale").Value) Then
                    F_OneriPrima = .Fields("Totale").Value
                End If
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns an income total: credit minus debit on the single account
    ''' Id_ContoProventiOngValorizzati(), for rows attributed through idprogettorendiconto rather
    ''' than idprogetto.
    ''' </summary>
    Public Function F_ProventiOngValorizzati(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double

        F_ProventiOngValorizzati = 0

        If IsNothing.IsNt(C_Progetto) Then Exit Function
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        With rc

            Ssql = "SELECT "
            ' The sign is reversed against the cost functions, so credit balances come out
            ' positive: Avere 500 and Dare 100 give 400.
            Ssql = Ssql & vbCrLf & " SUM( AvereRendiconto-DareRendiconto) as Totale from " & NomeContabilità & " M"
            Ssql = Ssql & vbCrLf & " WHERE  "


            Ssql = Ssql & " (idconto= " & Id_ContoProventiOngValorizzati() & ")"
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
            ' The income functions append Stringa_Unione, not the Stringa_UnioneP used with
            ' idprogetto in the cost functions.
            If S_Unione Then Ssql = Ssql & Stringa_Unione
            Ssql = Ssql & vbCrLf & " )"

            If Not IsNothing.IsNt(Anno) Then
                Ssql = Ssql & "  and year(datatransazione) = " & Anno
            End If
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

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("Totale").Value) Then
                    F_ProventiOngValorizzati = .Fields("Totale").Value
                End If
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Builds the same query as F_ProventiOngValorizzati, but on account Id_ContoProventiTerzi().
    ''' </summary>
    Public Function F_ProventiAltri(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double

        F_ProventiAltri = 0

        If IsNothing.IsNt(C_Progetto) Then Exit Function
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        With rc

            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM( AvereRendiconto-DareRendiconto) as Totale from " & NomeContabilità & " M"
            Ssql = Ssql & vbCrLf & " WHERE  "


            Ssql = Ssql & " (idconto= " & Id_ContoProventiTerzi() & ")"
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
            If S_Unione Then Ssql = Ssql & Stringa_Unione
            Ssql = Ssql & vbCrLf & " )"

            If Not IsNothing.IsNt(Anno) Then
                Ssql = Ssql & "  and year(datatransazione) = " & Anno
            End If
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

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("Totale").Value) Then
                    F_ProventiAltri = .Fields("Totale").Value
                End If
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns the total income of every account in conti with idmastro 1 and an idgruppi code
    ''' starting with A, for the project and year.
    ''' </summary>
    Public Function F_ProventiAnno(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double

        F_ProventiAnno = 0

        If IsNothing.IsNt(C_Progetto) Then Exit Function
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        With rc
            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM( AvereRendiconto-DareRendiconto) as Totale from " & NomeContabilità & " M"
            ' The join on conti supplies idmastro and idgruppi for the group filter; ledger rows
            ' whose idconto has no conti entry drop out.
            Ssql = Ssql & vbCrLf & " inner join conti C on C.idconto= m.idconto"
            Ssql = Ssql & vbCrLf & " WHERE  "

            ' LIKE 'A%' matches any code beginning with A, for example 'A.1.2' and 'A.3'.
            Ssql = Ssql & vbCrLf & " (c.idmastro = 1 and c.idgruppi like 'A%')"

            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
            If S_Unione Then Ssql = Ssql & Stringa_Unione
            Ssql = Ssql & vbCrLf & " )"

            If Not IsNothing.IsNt(Anno) Then
                Ssql = Ssql & "  and year(datatransazione) = " & Anno
            End If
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

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("Totale").Value) Then
                    F_ProventiAnno = .Fields("Totale").Value
                End If
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns the income of group A.1 without the five accounts whose ids come from the Id_Conto
    ''' functions listed below.
    ''' </summary>
    Public Function F_AltriProventi(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double

        F_AltriProventi = 0

        If IsNothing.IsNt(C_Progetto) Then Exit Function
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        With rc
            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM( AvereRendiconto-DareRendiconto) as Totale from " & NomeContabilità & " M"
            Ssql = Ssql & vbCrLf & "  inner join conti C on c.idconto = M.idconto"
            Ssql = Ssql & vbCrLf & " WHERE  "

            ' LIKE compares characters only, so 'A.1%' matches codes such as 'A.10' as well as
            ' 'A.1.2'.
            Ssql = Ssql & vbCrLf & " (c.idmastro = 1 and c.idgruppi like 'A.1%')"

            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
            If S_Unione Then Ssql = Ssql & Stringa_Unione
            Ssql = Ssql & vbCrLf & " )"
            ' Each exclusion is a separate AND, so a row is kept only when its idconto differs
            ' from all five ids.
            Ssql = Ssql & " and not m.idconto = " & Id_ContoProventiOng()
            Ssql = Ssql & " and not m.idconto = " & Id_ContoProventiOngValorizzati()
            Ssql = Ssql & " and not m.idconto = " & Id_ContoProventiCParte()
            Ssql = Ssql & " and not m.idconto = " & Id_ContoProventiTerzi()
            Ssql = Ssql & " and not m.idconto = " & Id_ContoProventi()
            If Not IsNothing.IsNt(Anno) Then
                Ssql = Ssql & "  and year(datatransazione) = " & Anno
            End If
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

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("Totale").Value) Then
                    F_AltriProventi = .Fields("Totale").Value
                End If
            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Returns income on account Id_ContoProventiCParte() for the project and year, with the usual
    ''' closing and opening exclusion.
    ''' </summary>
    Public Function F_ProventiCParte(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double

        F_ProventiCParte = 0

        If IsNothing.IsNt(C_Progetto) Then Exit Function
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        With rc
            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM( AvereRendiconto-DareRendiconto) as Totale from " & NomeContabilità & " M"
            Ssql = Ssql & vbCrLf & " WHERE  "

            Ssql = Ssql & " (idconto= " & Id_ContoProventiCParte() & ")"
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
            If S_Unione Then Ssql = Ssql & Stringa_Unione
            Ssql = Ssql & vbCrLf & " )"

            If Not IsNothing.IsNt(Anno) Then
                Ssql = Ssql & "  and year(datatransazione) = " & Anno
            End If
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

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("Totale").Value) Then
                    F_ProventiCParte = .Fields("Totale").Value
                End If
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns the credit-minus-debit movement on Id_PatrApportoCParte() for the project, excluding
    ''' closing and opening transactions whether or not a year is given.
    ''' </summary>
    Public Function F_IncrementoFondoCParte(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double

        F_IncrementoFondoCParte = 0

        If IsNothing.IsNt(C_Progetto) Then Exit Function
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        With rc
            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM( AvereRendiconto-DareRendiconto) as Totale from " & NomeContabilità & " M"
            Ssql = Ssql & vbCrLf & " WHERE  "

            Ssql = Ssql & " (idconto= " & Id_PatrApportoCParte() & ")"
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
            If S_Unione Then Ssql = Ssql & Stringa_Unione
            Ssql = Ssql & vbCrLf & " )"

            If Not IsNothing.IsNt(Anno) Then
                Ssql = Ssql & "  and year(datatransazione) = " & Anno
            End If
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

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("Totale").Value) Then
                    F_IncrementoFondoCParte = .Fields("Totale").Value
                End If
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Reads the same account as F_IncrementoFondoCParte, but applies the transaction exclusion
    ''' only inside the year branch.
    ''' </summary>
    Public Function F_FondoCParte(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double

        F_FondoCParte = 0

        If IsNothing.IsNt(C_Progetto) Then Exit Function
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        With rc
            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM( AvereRendiconto-DareRendiconto) as Totale from " & NomeContabilità & " M"
            Ssql = Ssql & vbCrLf & " WHERE  "

            Ssql = Ssql & " (idconto= " & Id_PatrApportoCParte() & ")"
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
            If S_Unione Then Ssql = Ssql & Stringa_Unione
            Ssql = Ssql & vbCrLf & " )"

            ' Without a year, no NOT EXISTS clause is added, so closing and opening transactions
            ' are summed too. With a year, only the two closing accounts exclude, so rows of
            ' opening transactions in that year still count.
            If Not IsNothing.IsNt(Anno) Then
                Ssql = Ssql & "  and year(datatransazione) = " & Anno
                Ssql = Ssql & vbCrLf & " and     "
                Ssql = Ssql & vbCrLf & " (NOT EXISTS"
                Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
                Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
                Ssql = Ssql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
                Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
                Ssql = Ssql & vbCrLf & " or"
                Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
                Ssql = Ssql & vbCrLf & " ))) "
            End If
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("Totale").Value) Then
                    F_FondoCParte = .Fields("Totale").Value
                End If
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns a fund total over two accounts at once, Id_PatrApportoONG() and
    ''' Id_PatrApportoPrivati(), with the year-dependent exclusion of F_FondoCParte.
    ''' </summary>
    Public Function F_FondoONG(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double

        F_FondoONG = 0

        If IsNothing.IsNt(C_Progetto) Then Exit Function
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        With rc
            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM( AvereRendiconto-DareRendiconto) as Totale from " & NomeContabilità & " M"
            Ssql = Ssql & vbCrLf & " WHERE  "

            ' The OR pair sits in its own parentheses so it is evaluated before the AND with the
            ' project test; without them a row on the first account would match for any project.
            Ssql = Ssql & " (idconto= " & Id_PatrApportoONG() & " or idconto = " & Id_PatrApportoPrivati() & ")"
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
            If S_Unione Then Ssql = Ssql & Stringa_Unione
            Ssql = Ssql & vbCrLf & " )"

            ' The branch layout matches F_FondoCParte: no year means no exclusion, and a year
            ' excludes only the two closing accounts.
            If Not IsNothing.IsNt(Anno) Then
                Ssql = Ssql & "  and year(datatransazione) = " & Anno
                Ssql = Ssql & vbCrLf & " and     "
                Ssql = Ssql & vbCrLf & " (NOT EXISTS"
                Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
                Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
                Ssql = Ssql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
                Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
                Ssql = Ssql & vbCrLf & " or"
                Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
                Ssql = Ssql & vbCrLf & " ))) "
            End If
            ' rc is reopened with the same cursor settings as the other functions, and the same
            ' closed-on-entry rule applies.
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("Totale").Value) Then
                    F_FondoONG = .Fields("Totale").Value
                End If
            End If
            .Close()
        End With
    End Function
End Module
