' Builds the FROM and WHERE parts of SQL queries over the ledger table named by NomeContabilità,
' plus small AND clauses that can be appended to such text. Each builder starts its result at "
' FROM ". It then limits rows to the DataInizio–DataFine range on DataReport or datatransazione,
' as DataRep selects. Next it limits them to a project (Id_Progetto, extended by Stringa_UnioneP
' when S_Unione is set) or to the sede passed as C_Sede. Finally it adds EXISTS and NOT EXISTS
' subqueries, matched on NumeroTransazione and IdSede, that keep or drop whole transactions. The
' builders read shared state (DataRep, Id_Progetto, S_Unione, Stringa_UnioneP, V_vellalor) and
' write NomeContabilità, and StringaLoco and StringaNonLoco also write C_Stato, so that state must
' be set before a call. The StringaAltri* builders alias the table as P and the others use its
' full name, which decides whether ESoloLocoRifatta (uses P) or ESoloLocoNonC (uses the full name)
' fits after their output.
Partial Module StampaRicevuta

    ''' <summary>
    ''' Returns text that begins at FROM, so a caller puts the select list in front of it. It keeps
    ''' the project's rows in the date range whose transaction has a loco = 1 row in mastro 2 or 3.
    ''' It drops any transaction that also has a mastro 3 row with IdGruppi like 'C.IV.%.2', a row
    ''' with idcontatto above 1, or a row on an account returned by Id_contoApertura,
    ''' Id_contoChiusuraP or Id_contoChiusuraE.
    ''' </summary>
    Function StringaAltriLoco(ByRef DataInizio As Date, ByRef DataFine As Date) As String

        ' The default is written back to the shared NomeContabilità, so it stays in force for
        ' every later builder call, not only this one.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        ' Most steps below put vbCrLf in front of the whole text built so far. SQL treats the
        ' resulting leading line breaks as whitespace, so only the order of the appended pieces
        ' matters.
        StringaAltriLoco = vbCrLf & " FROM "

        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & NomeContabilità & " AS P"
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "where "

        ' DataRep chooses the date column for the range: DataReport when True, datatransazione
        ' otherwise. Every builder here reads the same flag, so changing it changes all of them
        ' together.
        If DataRep = False Then
            StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "( P.datatransazione "
        Else
            StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "( P.DataReport"
        End If


        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "Between "
        ' StringaData renders each bound. BETWEEN includes both ends, so rows dated exactly on
        ' DataInizio or DataFine are kept.
        StringaAltriLoco = vbCrLf & StringaAltriLoco & StringaData(DataInizio)
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "And"
        StringaAltriLoco = vbCrLf & StringaAltriLoco & StringaData(DataFine)
        StringaAltriLoco = vbCrLf & StringaAltriLoco & ") "

        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "AND "


        StringaAltriLoco = StringaAltriLoco & vbCrLf & " ("
        ' The parenthesis opened just above holds the project test together with whatever
        ' Stringa_UnioneP adds. Its terms therefore stay bound to this test and do not mix with
        ' the AND chain that follows.
        StringaAltriLoco = StringaAltriLoco & " P.idprogetto = " & Id_Progetto
        If S_Unione Then
            ' The outer table is aliased P here, so each literal "Partitadoppia" in
            ' Stringa_UnioneP becomes P. For example, a fragment " or Partitadoppia.idprogetto =
            ' 9" turns into " or P.idprogetto = 9".
            StringaAltriLoco = StringaAltriLoco & Replace(Stringa_UnioneP, "Partitadoppia", "P")
        End If
        StringaAltriLoco = StringaAltriLoco & vbCrLf & " )"


        ' First transaction test: P is kept only when its transaction (same NumeroTransazione and
        ' IdSede) has a row joined to conti with IDMastro 2 or 3 (BETWEEN is inclusive) and loco =
        ' 1.
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "AND ( EXISTS"
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "("
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "SELECT  c.NumeroTransazione" &
            " FROM  " & NomeContabilità & " AS C "
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "INNER JOIN conti ON C.IDConto = conti.IdConto"

        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "where "

        StringaAltriLoco = vbCrLf & StringaAltriLoco & "("

        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "(IDMastro between 2 and 3)"
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "AND (P.NumeroTransazione = c.NumeroTransazione)"
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "AND (P.IdSede = c.IdSede )"
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " AND (C.loco = 1) "

        StringaAltriLoco = vbCrLf & StringaAltriLoco & ")"
        ' Closes the WHERE group, the subquery and the "( EXISTS" group opened above. Each NOT
        ' EXISTS block that follows opens and closes its own pairs in the same way.
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "))"
        ' Second test: drops the transaction when any of its rows is in mastro 3 with IdGruppi
        ' matching 'C.IV.%.2'. The % matches any run of characters, so 'C.IV.1.2' and 'C.IV.10.2'
        ' both match.
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "and ( NOT EXISTS ("
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "SELECT  c.NumeroTransazione" &
            " FROM  " & NomeContabilità & " AS C "
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "INNER JOIN conti ON C.IDConto = conti.IdConto"

        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "where "

        StringaAltriLoco = vbCrLf & StringaAltriLoco & "("
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "(IdGruppi like N'C.IV.%.2') AND (IDMastro = 3)"
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " AND (P.NumeroTransazione = c.NumeroTransazione)"
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " AND (P.IdSede = c.IdSede )"
        StringaAltriLoco = vbCrLf & StringaAltriLoco & ")"
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "))"

        StringaAltriLoco = vbCrLf & StringaAltriLoco & "and "

        ' Third test: drops transactions that carry any row with idcontatto greater than 1. No
        ' join to conti is made here, so every row of the transaction counts, whatever its
        ' account.
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " (  NOT EXISTS"
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "("
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "SELECT  c.NumeroTransazione" &
            " FROM  " & NomeContabilità & " AS C "

        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "where "

        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "(C.idcontatto >1 )"
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " AND (P.NumeroTransazione = c.NumeroTransazione)"
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " AND (P.IdSede = c.IdSede )"

        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "))"
        ' Fourth test: drops transactions that touch any of the three account ids from
        ' Id_contoApertura, Id_contoChiusuraP and Id_contoChiusuraE. These functions are called on
        ' every build, and their results are joined into the text as values compared with
        ' b.idconto.
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "and (NOT EXISTS"
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "(SELECT idconto" &
            " FROM  " & NomeContabilità & " AS B  "
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & " WHERE"
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " " & "B.NumeroTransazione = P.NumeroTransazione"
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " and B.idsede = P.idsede"
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " and ("
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " b.idconto = " & Id_contoApertura()
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " or"
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " b.idconto = " & Id_contoChiusuraP()
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " or"
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " b.idconto = " & Id_contoChiusuraE()
        ' The three closing parentheses end the OR group, the subquery and the "(NOT EXISTS"
        ' group. Changing any piece above means recounting them.
        StringaAltriLoco = vbCrLf & StringaAltriLoco & " )))  "


    End Function

    ''' <summary>
    ''' Builds the same query as StringaAltriLoco, except that the project and Stringa_UnioneP test
    ''' becomes a match of P.idsedecompetenza against C_Sede. Id_Progetto and S_Unione play no part
    ''' here.
    ''' </summary>
    Function StringaAltriLocoSede(ByRef DataInizio As Date, ByRef DataFine As Date, ByVal C_Sede As Double) As String

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        StringaAltriLocoSede = vbCrLf & " FROM "

        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & NomeContabilità & " AS P"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "where "

        If DataRep = False Then
            StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "( P.datatransazione "
        Else
            StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "( P.DataReport"
        End If

        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "Between "
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & StringaData(DataInizio)
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "And"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & StringaData(DataFine)
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & ") "

        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "AND "
        ' C_Sede is a Double turned into text by concatenation, so a whole value such as 4 gives
        ' "(P.idsedecompetenza = 4 )".
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " (P.idsedecompetenza = " & C_Sede & " )"


        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "AND ( EXISTS"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "("
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "SELECT  c.NumeroTransazione" &
            " FROM  " & NomeContabilità & " AS C "
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "INNER JOIN conti ON C.IDConto = conti.IdConto"

        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "where "

        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & "("

        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "(IDMastro between 2 and 3)"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "AND (P.NumeroTransazione = c.NumeroTransazione)"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "AND (P.IdSede = c.IdSede )"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " AND (C.loco = 1) "

        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & ")"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "))"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "and ( NOT EXISTS ("
        ' Apart from the extra indentation, this NOT EXISTS block matches the one in
        ' StringaAltriLoco. A change to the excluded IdGruppi pattern has to be made in both
        ' builders.
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & "    SELECT  c.NumeroTransazione" &
            " FROM  " & NomeContabilità & " AS C "
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & "    INNER JOIN conti ON C.IDConto = conti.IdConto"

        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & "    where "

        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & "    ("
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & "    (IdGruppi like N'C.IV.%.2') AND (IDMastro = 3)"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & "    AND (P.NumeroTransazione = c.NumeroTransazione)"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & "     AND (P.IdSede = c.IdSede )"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & "    )"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "))"

        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " and "

        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " (  NOT EXISTS"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "("
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "SELECT  c.NumeroTransazione" &
            " FROM  " & NomeContabilità & " AS C "

        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "where "

        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "(C.idcontatto >1 )"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " AND (P.NumeroTransazione = c.NumeroTransazione)"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " AND (P.IdSede = c.IdSede )"

        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "))"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "and (NOT EXISTS"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "(SELECT idconto" &
            " FROM  " & NomeContabilità & " AS B  "
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & " WHERE"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " " & "B.NumeroTransazione = P.NumeroTransazione"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " and B.idsede = P.idsede"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " and ("
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " b.idconto = " & Id_contoApertura()
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " or"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " b.idconto = " & Id_contoChiusuraP()
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " or"
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " b.idconto = " & Id_contoChiusuraE()
        StringaAltriLocoSede = vbCrLf & StringaAltriLocoSede & " )))  "


    End Function
    ''' <summary>
    ''' Filters the project's rows in the date range on the unaliased ledger table. A row is kept
    ''' when its transaction meets one alternative: a mastro 3 row with IdGruppi like 'C.IV.%.2'; a
    ''' mastro 2–3 row whose idsedeamm equals idsedecompetenza; or, only when the project's F_Stato
    ''' is above 1, a row linked to a contact with IdStato above 1 that is not of anagrafica type 6.
    ''' </summary>
    Function StringaLoco(ByRef DataInizio As Date, ByRef DataFine As Date) As String
        Dim stringaprogetto2 As String

        ' C_Stato is shared state, refreshed from F_Stato on every call before the clause is
        ' built. Its value decides below whether the contact-based alternative is written.
        C_Stato = F_Stato(Id_Progetto)

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        StringaLoco = " FROM "


        ' The outer table has no alias, so every match below names it in full (for example
        ' NomeContabilità.NumeroTransazione). The subqueries alias their own copy as C to keep the
        ' two apart.
        StringaLoco = vbCrLf & StringaLoco & " " & NomeContabilità & ""

        StringaLoco = vbCrLf & StringaLoco & " " & "where "


        If DataRep Then
            StringaLoco = vbCrLf & StringaLoco & " " & "( " & NomeContabilità & ".DataReport"
        Else
            StringaLoco = vbCrLf & StringaLoco & " " & "( " & NomeContabilità & ".datatransazione "
        End If

        StringaLoco = vbCrLf & StringaLoco & " " & "Between "
        StringaLoco = vbCrLf & StringaLoco & StringaData(DataInizio)
        StringaLoco = vbCrLf & StringaLoco & " " & "And"
        StringaLoco = vbCrLf & StringaLoco & StringaData(DataFine)
        StringaLoco = vbCrLf & StringaLoco & ") "


        StringaLoco = vbCrLf & StringaLoco & " " & "AND "

        StringaLoco = StringaLoco & vbCrLf & " ("

        StringaLoco = StringaLoco & "" & NomeContabilità & "" & ".IdProgetto" & "=" & Id_Progetto
        If S_Unione Then
            ' Unlike StringaAltriLoco, Stringa_UnioneP is appended unchanged, because the outer
            ' table keeps its own name here.
            StringaLoco = StringaLoco & Stringa_UnioneP
        End If
        StringaLoco = StringaLoco & vbCrLf & " ) "

        ' Opens the group of OR alternatives. The last statement of the function closes it, after
        ' the optional third alternative, so all alternatives stay inside one AND term.
        StringaLoco = vbCrLf & StringaLoco & " and ("


        ' Alternative one: the transaction has a mastro 3 row whose IdGruppi matches 'C.IV.%.2'.
        ' StringaAltriLoco and StringaNonLoco exclude this same condition, while here it admits
        ' rows.
        StringaLoco = vbCrLf & StringaLoco & " ( EXISTS ("
        StringaLoco = vbCrLf & StringaLoco & " " & "SELECT  c.NumeroTransazione" &
            " FROM  " & NomeContabilità & " AS C "
        StringaLoco = vbCrLf & StringaLoco & " " & "INNER JOIN conti ON C.IDConto = conti.IdConto"

        StringaLoco = vbCrLf & StringaLoco & " " & "where "


        StringaLoco = vbCrLf & StringaLoco & "("


        StringaLoco = vbCrLf & StringaLoco & " " & "(IdGruppi like N'C.IV.%.2') AND (IDMastro = 3)"
        StringaLoco = vbCrLf & StringaLoco & " AND (" & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione)"
        StringaLoco = vbCrLf & StringaLoco & " AND (" & NomeContabilità & ".IdSede = c.IdSede )"

        StringaLoco = vbCrLf & StringaLoco & ")"
        StringaLoco = vbCrLf & StringaLoco & " " & "))"

        StringaLoco = vbCrLf & StringaLoco & " " & "OR "


        StringaLoco = vbCrLf & StringaLoco & " " & "( "
        StringaLoco = vbCrLf & StringaLoco & "" & "EXISTS"
        StringaLoco = vbCrLf & StringaLoco & " " & "("
        StringaLoco = vbCrLf & StringaLoco & " " & "SELECT  c.NumeroTransazione" &
            " FROM  " & NomeContabilità & " AS C "
        StringaLoco = vbCrLf & StringaLoco & " " & "INNER JOIN conti ON C.IDConto = conti.IdConto"

        StringaLoco = vbCrLf & StringaLoco & " " & "where "

        StringaLoco = vbCrLf & StringaLoco & "("
        ' Alternative two: the transaction has a mastro 2 or 3 row whose idsedeamm equals its
        ' idsedecompetenza.
        StringaLoco = vbCrLf & StringaLoco & "  (idsedeamm= idsedecompetenza)"
        StringaLoco = vbCrLf & StringaLoco & " AND (IDMastro between 2 and 3)"
        StringaLoco = vbCrLf & StringaLoco & " AND (" & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione)"
        StringaLoco = vbCrLf & StringaLoco & " AND (" & NomeContabilità & ".IdSede = c.IdSede )"


        StringaLoco = vbCrLf & StringaLoco & ")"
        StringaLoco = vbCrLf & StringaLoco & " " & "))"


        ' Alternative three is written only when C_Stato is above 1. In SQL, AND binds tighter
        ' than OR, so the date range, project group and EXISTS written below form a single
        ' conjunction that is OR'd with the two alternatives above. Since the whole group already
        ' sits inside the outer AND, the repeated date and project tests match those applied
        ' earlier.
        If C_Stato > 1 Then

            StringaLoco = vbCrLf & StringaLoco & " " & "OR "


            If DataRep = False Then
                StringaLoco = vbCrLf & StringaLoco & " " & "( " & NomeContabilità & ".datatransazione "
            Else
                StringaLoco = vbCrLf & StringaLoco & " " & "( " & NomeContabilità & ".DataReport"
            End If

            StringaLoco = vbCrLf & StringaLoco & " " & "Between "
            StringaLoco = vbCrLf & StringaLoco & StringaData(DataInizio)
            StringaLoco = vbCrLf & StringaLoco & " " & "And"
            StringaLoco = vbCrLf & StringaLoco & StringaData(DataFine)
            StringaLoco = vbCrLf & StringaLoco & ") "


            StringaLoco = vbCrLf & StringaLoco & " " & "AND "

            ' Prepares the union fragment for the unaliased table: each " id" (a space, then id)
            ' becomes " <table>.id". With the default table, " or idprogetto = 9" turns into " or
            ' Partitadoppia.idprogetto = 9". An id not preceded by a space is left as it is.
            stringaprogetto2 = Replace(Stringa_UnioneP, " id", " " & NomeContabilità & ".id")

            StringaLoco = StringaLoco & vbCrLf & " ("

            StringaLoco = vbCrLf & StringaLoco & " " & NomeContabilità & "" & ".IdProgetto" & "=" & Id_Progetto
            If S_Unione Then
                StringaLoco = StringaLoco & stringaprogetto2
            End If
            StringaLoco = StringaLoco & vbCrLf & " ) "


            StringaLoco = vbCrLf & StringaLoco & "and "
            StringaLoco = vbCrLf & StringaLoco & " " & "( "

            StringaLoco = vbCrLf & StringaLoco & "" & "EXISTS"

            StringaLoco = vbCrLf & StringaLoco & " " & "("
            StringaLoco = vbCrLf & StringaLoco & " " & "SELECT  c.NumeroTransazione" &
                " FROM  " & NomeContabilità & " AS C "

            ' This is an INNER JOIN, so rows whose idcontatto has no contatti record cannot meet
            ' this alternative. The contact must also have idcontatto above 0 and IdStato above 1.
            StringaLoco = vbCrLf & StringaLoco & " " & "INNER JOIN " & " contatti "
            StringaLoco = vbCrLf & StringaLoco & " " & "ON C.IDcontatto = contatti.IDcontatto"

            StringaLoco = vbCrLf & StringaLoco & " " & "where "

            StringaLoco = vbCrLf & StringaLoco & " " & "(C.idcontatto >0 )"
            StringaLoco = vbCrLf & StringaLoco & " And"
            StringaLoco = vbCrLf & StringaLoco & " (contatti.IdStato >1)"

            ' The NOT group opens here and closes after the optional type-20 term, so adding that
            ' term changes only which types are excluded, not how the exclusion joins the
            ' surrounding AND.
            StringaLoco = StringaLoco & vbCrLf & " AND NOT("
            ' Contacts of anagrafica type 6 never qualify here. Type 20 is excluded as well only
            ' while V_vellalor is set.
            StringaLoco = StringaLoco & vbCrLf & " idtipoanagrafica = 6  "
            If V_vellalor Then
                StringaLoco = StringaLoco & vbCrLf & " or idtipoanagrafica = 20  "
            End If
            StringaLoco = StringaLoco & vbCrLf & ")"

            StringaLoco = vbCrLf & StringaLoco & " " & "AND (" & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione)"
            StringaLoco = vbCrLf & StringaLoco & " AND (" & NomeContabilità & ".IdSede = c.IdSede )"

            StringaLoco = vbCrLf & StringaLoco & " " & "))"

        End If
        ' Closes the group opened after the project test. It is added whether or not the C_Stato
        ' branch ran, so the parentheses balance in both cases.
        StringaLoco = vbCrLf & StringaLoco & ")"

    End Function


    ''' <summary>
    ''' Filters the project's rows in the date range that have loco = 1 themselves and belong to a
    ''' transaction with at least one row whose idcontatto is above 0. No account, mastro or
    ''' contact-state test is applied.
    ''' </summary>
    Function StringaFornitoriLoco(ByRef DataInizio As Date, ByRef DataFine As Date) As String


        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        StringaFornitoriLoco = vbCrLf & " FROM "


        StringaFornitoriLoco = vbCrLf & StringaFornitoriLoco & " " & NomeContabilità & ""

        StringaFornitoriLoco = vbCrLf & StringaFornitoriLoco & " " & "where "

        If DataRep = False Then
            StringaFornitoriLoco = vbCrLf & StringaFornitoriLoco & " " & "( " & NomeContabilità & ".datatransazione "
        Else
            StringaFornitoriLoco = vbCrLf & StringaFornitoriLoco & " " & "( " & NomeContabilità & ".DataReport"
        End If


        StringaFornitoriLoco = vbCrLf & StringaFornitoriLoco & " " & "Between "
        StringaFornitoriLoco = vbCrLf & StringaFornitoriLoco & StringaData(DataInizio)
        StringaFornitoriLoco = vbCrLf & StringaFornitoriLoco & " " & "And"
        StringaFornitoriLoco = vbCrLf & StringaFornitoriLoco & StringaData(DataFine)
        StringaFornitoriLoco = vbCrLf & StringaFornitoriLoco & ") "


        StringaFornitoriLoco = vbCrLf & StringaFornitoriLoco & " " & "AND "


        StringaFornitoriLoco = StringaFornitoriLoco & vbCrLf & " ("

        StringaFornitoriLoco = StringaFornitoriLoco & "" & NomeContabilità & "" & ".idprogetto = " & Id_Progetto
        If S_Unione Then
            StringaFornitoriLoco = StringaFornitoriLoco & Stringa_UnioneP
        End If
        StringaFornitoriLoco = StringaFornitoriLoco & vbCrLf & " )"


        StringaFornitoriLoco = vbCrLf & StringaFornitoriLoco & "and "

        ' The subquery looks at rows of the same transaction, matched on NumeroTransazione and
        ' IdSede. These rows include the outer row, so a row that carries the contact itself also
        ' qualifies.
        StringaFornitoriLoco = vbCrLf & StringaFornitoriLoco & " " & "( EXISTS "
        StringaFornitoriLoco = vbCrLf & StringaFornitoriLoco & "" &
            "        " & "(SELECT  c.NumeroTransazione" &
            " FROM  " & NomeContabilità & " AS C "

        StringaFornitoriLoco = vbCrLf & StringaFornitoriLoco & "" &
            "        " & "where "

        StringaFornitoriLoco = vbCrLf & StringaFornitoriLoco & "" &
            "        " & "(C.idcontatto >0 )"
        StringaFornitoriLoco = vbCrLf & StringaFornitoriLoco & "        " & "AND (" & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione)"
        StringaFornitoriLoco = vbCrLf & StringaFornitoriLoco & "        " & "AND (" & NomeContabilità & ".IdSede = c.IdSede )"

        StringaFornitoriLoco = vbCrLf & StringaFornitoriLoco & " " & "))"

        ' In StringaAltriLoco, loco = 1 is required of some mastro 2–3 row of the transaction.
        ' Here the test applies to the outer row, so each selected row must carry the flag itself.
        StringaFornitoriLoco = vbCrLf & StringaFornitoriLoco & " " & "And (" & NomeContabilità & ".loco = 1) "

    End Function
    ''' <summary>
    ''' Builds the same filter as StringaFornitoriLoco, with the project and Stringa_UnioneP test
    ''' replaced by IdSedeCompetenza = C_Sede. Id_Progetto and S_Unione are not read.
    ''' </summary>
    Function StringaFornitoriLocoSede(ByRef DataInizio As Date, ByRef DataFine As Date, ByVal C_Sede As Double) As String


        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        StringaFornitoriLocoSede = vbCrLf & " FROM "


        StringaFornitoriLocoSede = vbCrLf & StringaFornitoriLocoSede & " " & NomeContabilità & ""

        StringaFornitoriLocoSede = vbCrLf & StringaFornitoriLocoSede & " " & "where "

        If DataRep = False Then
            StringaFornitoriLocoSede = vbCrLf & StringaFornitoriLocoSede & " " & "( " & NomeContabilità & ".datatransazione "
        Else
            StringaFornitoriLocoSede = vbCrLf & StringaFornitoriLocoSede & " " & "( " & NomeContabilità & ".DataReport"
        End If


        StringaFornitoriLocoSede = vbCrLf & StringaFornitoriLocoSede & " " & "Between "
        StringaFornitoriLocoSede = vbCrLf & StringaFornitoriLocoSede & StringaData(DataInizio)
        StringaFornitoriLocoSede = vbCrLf & StringaFornitoriLocoSede & " " & "And"
        StringaFornitoriLocoSede = vbCrLf & StringaFornitoriLocoSede & StringaData(DataFine)
        StringaFornitoriLocoSede = vbCrLf & StringaFornitoriLocoSede & ") "


        StringaFornitoriLocoSede = vbCrLf & StringaFornitoriLocoSede & " " & "AND "


        ' IdSedeCompetenza is written without a table name. It stands outside any subquery, where
        ' the ledger table is the only table in scope, so it can only refer to that table.
        StringaFornitoriLocoSede = StringaFornitoriLocoSede & "" & vbCrLf & " (IdSedeCompetenza" & "=" & C_Sede & " ) "


        StringaFornitoriLocoSede = vbCrLf & StringaFornitoriLocoSede & "and "

        StringaFornitoriLocoSede = vbCrLf & StringaFornitoriLocoSede & " " & "( EXISTS "
        StringaFornitoriLocoSede = vbCrLf & StringaFornitoriLocoSede & "" &
            "        " & "(SELECT  c.NumeroTransazione" &
            " FROM  " & NomeContabilità & " AS C "

        StringaFornitoriLocoSede = vbCrLf & StringaFornitoriLocoSede & "" &
            "        " & "where "

        StringaFornitoriLocoSede = vbCrLf & StringaFornitoriLocoSede & "" &
            "        " & "(C.idcontatto >0 )"
        StringaFornitoriLocoSede = vbCrLf & StringaFornitoriLocoSede & "        " & "AND (" & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione)"
        StringaFornitoriLocoSede = vbCrLf & StringaFornitoriLocoSede & "        " & "AND (" & NomeContabilità & ".IdSede = c.IdSede )"

        StringaFornitoriLocoSede = vbCrLf & StringaFornitoriLocoSede & " " & "))"

        StringaFornitoriLocoSede = vbCrLf & StringaFornitoriLocoSede & " " & "And (" & NomeContabilità & ".loco = 1) "

    End Function

    ''' <summary>
    ''' Filters the project's rows in the date range whose transaction has none of the following: a
    ''' mastro 3 row with IdGruppi like 'C.IV.%.2'; a row on the account from Id_contoChiusuraE;
    ''' and, when the project's F_Stato is above 1, a row linked to a contact with IdStato above 1.
    ''' </summary>
    Function StringaNonLoco(ByRef DataInizio As Date, ByRef DataFine As Date) As String

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        ' C_Stato is refreshed on every call and read twice below, once for the join and once for
        ' the matching OR term. Both parts are therefore written together or not at all.
        C_Stato = F_Stato(Id_Progetto)

        StringaNonLoco = vbCrLf & " FROM "


        StringaNonLoco = vbCrLf & StringaNonLoco & " " & NomeContabilità & ""

        StringaNonLoco = vbCrLf & StringaNonLoco & " " & "where "

        If DataRep = False Then
            StringaNonLoco = vbCrLf & StringaNonLoco & " " & "( " & NomeContabilità & ".datatransazione "
        Else
            StringaNonLoco = vbCrLf & StringaNonLoco & " " & "( " & NomeContabilità & ".DataReport"
        End If


        StringaNonLoco = vbCrLf & StringaNonLoco & " " & "Between "
        StringaNonLoco = vbCrLf & StringaNonLoco & StringaData(DataInizio)
        StringaNonLoco = vbCrLf & StringaNonLoco & " " & "And"
        StringaNonLoco = vbCrLf & StringaNonLoco & StringaData(DataFine)
        StringaNonLoco = vbCrLf & StringaNonLoco & ") "


        StringaNonLoco = vbCrLf & StringaNonLoco & " " & "AND "


        StringaNonLoco = StringaNonLoco & vbCrLf & " ("

        StringaNonLoco = StringaNonLoco & " " & NomeContabilità & ".idprogetto = " & Id_Progetto
        If S_Unione Then
            StringaNonLoco = StringaNonLoco & Stringa_UnioneP
        End If
        StringaNonLoco = StringaNonLoco & vbCrLf & " )"

        StringaNonLoco = vbCrLf & StringaNonLoco & "and "
        StringaNonLoco = vbCrLf & StringaNonLoco & " " & "( "



        StringaNonLoco = vbCrLf & StringaNonLoco & " NOT EXISTS"
        StringaNonLoco = vbCrLf & StringaNonLoco & "" &
            "    " & "(SELECT  c.NumeroTransazione" &
            " FROM  " & NomeContabilità & " AS C "
        StringaNonLoco = vbCrLf & StringaNonLoco & "    " & "INNER JOIN conti ON C.IDConto = conti.IdConto"

        ' The LEFT JOIN keeps ledger rows that have no contatti record available to the first two
        ' OR terms. For those rows contatti.IdStato is NULL, so the contact term is false for them
        ' instead of removing them.
        If C_Stato > 1 Then
            StringaNonLoco = vbCrLf & StringaNonLoco & "    " & "LEFT JOIN " & " contatti "
            StringaNonLoco = vbCrLf & StringaNonLoco & "    " & "ON C.IDcontatto = contatti.IDcontatto"
        End If
        StringaNonLoco = vbCrLf & StringaNonLoco & "" &
            " where "


        ' The NOT EXISTS fails, and the outer row is dropped, when any row of the same transaction
        ' meets one of the OR'd terms. Each term repeats the NumeroTransazione and IdSede match
        ' because the OR would otherwise let an unmatched term see rows of other transactions.
        StringaNonLoco = vbCrLf & StringaNonLoco & " " & "((IdGruppi like N'C.IV.%.2') AND (IDMastro = 3)"
        StringaNonLoco = vbCrLf & StringaNonLoco & " AND (" & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione)"
        StringaNonLoco = vbCrLf & StringaNonLoco & " AND (" & NomeContabilità & ".IdSede = c.IdSede ))"


        ' Only this one closing account is excluded here. StringaAltriLoco also excludes the
        ' accounts from Id_contoApertura and Id_contoChiusuraP.
        StringaNonLoco = vbCrLf & StringaNonLoco & " " & "OR ((C.idconto = " & Id_contoChiusuraE() & ")"
        StringaNonLoco = vbCrLf & StringaNonLoco & " AND (" & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione)"
        StringaNonLoco = vbCrLf & StringaNonLoco & " AND (" & NomeContabilità & ".IdSede = c.IdSede ))"

        If C_Stato > 1 Then
            StringaNonLoco = vbCrLf & StringaNonLoco & " " & "OR ((contatti.IdStato >1)"
            StringaNonLoco = vbCrLf & StringaNonLoco & " AND (" & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione)"
            StringaNonLoco = vbCrLf & StringaNonLoco & " AND (" & NomeContabilità & ".IdSede = c.IdSede ))"
        End If

        ' These two parentheses close the subquery and the group opened before NOT EXISTS.
        StringaNonLoco = vbCrLf & StringaNonLoco & ")"
        StringaNonLoco = vbCrLf & StringaNonLoco & ")"

    End Function
    ''' <summary>
    ''' Returns an extra AND term on the alias P, so it fits only after text that aliases the table
    ''' as P, such as the StringaAltri* builders. For C_Sede = 1 it returns an empty string; for any
    ''' other value, such as 0 or 2, it returns " And P.loco = 1".
    ''' </summary>
    Function ESoloLocoRifatta(ByVal C_Sede As Double) As String
        ESoloLocoRifatta = ""
        ' The GoTo jumps past the assignment below and leaves the empty result from the line
        ' above. IsNt is checked first, so the loco filter is skipped only when C_Sede is set and
        ' equals 1.
        If Not IsNt(C_Sede) AndAlso C_Sede = 1 Then GoTo Fine

        ESoloLocoRifatta = " And P.loco = 1"


Fine:

    End Function

    ''' <summary>
    ''' Returns an AND group, starting with two spaces, that refers to the outer table by its full
    ''' NomeContabilità name. It therefore fits the unaliased builders such as StringaLoco and
    ''' StringaNonLoco. Both optional arguments default to 0 and are only read, despite being ByRef.
    ''' </summary>
    Function ESoloLocoNonC(Optional ByRef C_Progetto As Double = 0, Optional ByRef C_Sede As Double = 0) As String

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        ESoloLocoNonC = "  "

        ' A project whose F_Stato is above 1, or a C_Sede above 1, takes the first form. Otherwise
        ' a negative C_Sede takes the second form, and anything else takes the third. Or evaluates
        ' both operands, so F_Stato runs even when C_Sede alone decides.
        If (F_Stato(C_Progetto) > 1 Or C_Sede > 1) Then

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & " and ("

            ' First form: keeps rows whose transaction has a row linked to a contact with IdStato
            ' above 1, or rows whose idsedemm equals C_Sede. For example, C_Sede = 3 writes
            ' "idsedemm=3".
            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "( Exists"
            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "" &
                "     " & "(SELECT     E.IDContatto"

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "" &
                "       " & "FROM          " & NomeContabilità & " AS E INNER JOIN"
            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "" &
                "                              " & "contatti  ON E.IDContatto = contatti.IdContatto"

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "" &
                "       " & "WHERE       (( contatti.IdStato >1)"

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "" &
                "       " & "AND (" & NomeContabilità & ".NumeroTransazione = E.NumeroTransazione) AND"

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "" &
                "                              " & "(" & NomeContabilità & ".IdSede = E.IdSede))"

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & " )"

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & " or (" & NomeContabilità & ".idsedemm=" & C_Sede & ")"

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & " )"

        ElseIf (C_Sede < 0) Then

            ' Second form, for a negative C_Sede: the same contact-state test as the first form,
            ' paired with a fixed comparison of idsedemm against 1 in place of C_Sede.
            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & " and ("

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "( Exists"
            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "" &
                "     " & "(SELECT     E.IDContatto"

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "" &
                "       " & "FROM          " & NomeContabilità & " AS E INNER JOIN"
            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "" &
                "                              " & "contatti  ON E.IDContatto = contatti.IdContatto"

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "" &
                "       " & "WHERE       ( contatti.IdStato >1)"

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "" &
                "       " & "AND (" & NomeContabilità & ".NumeroTransazione = E.NumeroTransazione) AND"

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "" &
                "                              " & "(" & NomeContabilità & ".IdSede = E.IdSede))"

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & " )"

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & " or (" & NomeContabilità & ".idsedemm=>1)"

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & " )"

        Else
            ' Third form: the contact test asks for IdStato equal to 1 instead of above 1, and the
            ' alternative is idsedemm equal to 1. With both defaults and F_Stato(0) not above 1,
            ' this is the form returned.
            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & " and ("

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "( Exists"
            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "" &
                "     " & "(SELECT     E.IDContatto"


            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "" &
                "       " & "FROM          " & NomeContabilità & " AS E INNER JOIN"
            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "" &
                "                              " & "contatti  ON E.IDContatto = contatti.IdContatto"

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "" &
                "       " & "WHERE       ( contatti.IdStato =1)"

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "" &
                "       " & "AND (" & NomeContabilità & ".NumeroTransazione = E.NumeroTransazione) AND"

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & "" &
                "                              " & "(" & NomeContabilità & ".IdSede = E.IdSede))"

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & " )"

            ' The literal 1 is used whatever C_Sede holds, so C_Sede values 0 and 1 produce the
            ' same text in this form.
            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & " or (" & NomeContabilità & ".idsedemm=1)"

            ESoloLocoNonC = ESoloLocoNonC & vbCrLf & " )"
        End If
    End Function


End Module
