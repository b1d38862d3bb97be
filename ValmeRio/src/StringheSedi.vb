' Builds SQL filter fragments that limit queries to groups of sede IDs. It reads AreeGeografiche,
' elencosedi, ElencoSediDipendenze and related tables through the shared ADO connection cn. Most
' builders start from the global Id_sede: they look up its IdAreaGeo row, fetch the member sedi of
' that area (or those whose IdSedePrincipale is Id_sede) plus their dependencies, and join one '
' or column = id' or ' and not column = id' piece per row. The caller splices that text after an
' existing condition. Many builders use ApriDbSede.Stringa as a scratch buffer for both the lookup
' SQL and the result, so each call overwrites it and the returned text must be taken before the
' next builder runs.
Imports ADODB

Module StringheSedi
    ''' <summary>
    ''' Module-wide flags that none of these functions assign; where one is read, it changes what a
    ''' builder returns, as noted at that point.
    ''' </summary>
    Public ExportField As Boolean
    Public ExportBranch As Boolean
    ''' <summary>
    ''' When True, StringaAndNotSede, StringaOrSede and StringaSede throw away their area-based list
    ''' and rebuild it from every elencosedi row whose IdStato equals Id_Stato.
    ''' </summary>
    Public ExportCountry As Boolean
    ''' <summary>
    ''' When True, StringaProgettiSedi still runs its queries but returns an empty string instead of
    ''' the list it built.
    ''' </summary>
    Public ExportArea As Boolean
    Public ExportPSlip As Boolean
    Public I_NonExportBuste As Boolean
    Public EliminoPd As Boolean

    ''' <summary>
    ''' Looks up the AreeGeografiche row whose idareageo equals the argument and returns its
    ''' idsedeprincipale. It returns 0 when there is no row.
    ''' </summary>
    Public Function F_IdSedeAreaGeo(ByRef C_Sede As Double) As Double
        Dim rs As Recordset
        Dim k As String
        F_IdSedeAreaGeo = 0
        ' If IsNothing.IsNt(C_Sede) holds, the 0 preset just above is returned and no recordset is
        ' opened.
        If IsNothing.IsNt(C_Sede) Then Exit Function
        rs = New Recordset
        ' The argument is concatenated straight into the SQL text, so 12 becomes 'where idareageo
        ' = 12'; this helper uses its own local string and leaves ApriDbSede.Stringa alone.
        k = "select * from AreeGeografiche where idareageo = " & C_Sede
        rs.Open(k, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            ' Only the first row is read; if several rows shared the idareageo, whichever the
            ' cursor returns first decides the result.
            F_IdSedeAreaGeo = rs.Fields("idsedeprincipale").Value
        End If
        rs.Close()
        rs = Nothing

    End Function
    ''' <summary>
    ''' Returns an OR list of C.idgruppo tests for every gruppicoge row with IDMacro 3 and an
    ''' IDgruppi matching 'C.IV.%.2', or an empty string when none match; the fragment names the
    ''' alias C, so the caller's query must expose a table under that alias.
    ''' </summary>
    Public Function ComponiStringaContiLoco() As String


        ComponiStringaContiLoco = ""
        ' The query is assembled in the shared ApriDbSede.Stringa, so whatever another builder
        ' left there is lost from here on.
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " idgruppo"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " gruppicoge"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IDMacro =3"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " and"
        ' In LIKE the % matches any run of characters and the dots are literal, so both 'C.IV.1.2'
        ' and 'C.IV.10.2' qualify while 'C.IV.1.3' does not.
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IDgruppi like 'C.IV.%.2'"

        Dim rs As Recordset = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            ComponiStringaContiLoco = ""
            rs.Close()
        Else
            ComponiStringaContiLoco = ""
            ' Seeds the result with one space so the first test is preceded by a separator like
            ' the others.
            ComponiStringaContiLoco = " "
            Do While Not rs.EOF
                ' Every row appends ' C.idgruppo = <id> or', so after the loop the string always
                ' ends in ' or'.
                ComponiStringaContiLoco = ComponiStringaContiLoco & " C.idgruppo = " & rs.Fields("IdGruppo").Value & " or"
                rs.MoveNext()
            Loop
            rs.Close()
            ' Mid keeps everything but the last three characters, dropping the final ' or', then
            ' adds a space; groups 10 and 11 give '  C.idgruppo = 10 or C.idgruppo = 11 '.
            ComponiStringaContiLoco = Mid(ComponiStringaContiLoco, 1, Len(ComponiStringaContiLoco) - 3) & " "
        End If
    End Function

    ''' <summary>
    ''' Returns a parenthesised OR list of partitadoppia.idsede tests for the state held in
    ''' Id_Stato, or an empty string when F_Coordinamento rejects Id_sede or neither query finds a
    ''' sede.
    ''' </summary>
    Public Function ComponiStringaPSede() As String
        Dim rs As Recordset
        ComponiStringaPSede = ""
        ' The whole builder is skipped unless F_Coordinamento accepts the current Id_sede; the
        ' buffer is then left as it was.
        If Not F_Coordinamento(Id_sede) Then Exit Function
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & "  E.IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & "  FROM "
        ApriDbSede.Stringa = ApriDbSede.Stringa & "  areegeografiche AS E "
        ' The join pairs each area row with the elencosedi row of its principal sede, so areas are
        ' chosen by their principal's state and E.IdSede supplies the member IDs.
        ApriDbSede.Stringa = ApriDbSede.Stringa & "  inner join elencosedi on E.idsedeprincipale = elencosedi.idsede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & "  where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & "  elencosedi.Idstato =" & Id_Stato
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' When no area has a principal of that state, the query text is replaced by a plain
        ' elencosedi list for Id_Stato; if that is empty too, the function returns the empty
        ' string.
        If rs.EOF Then
            ComponiStringaPSede = ""
            rs.Close()
            ApriDbSede.Stringa = "Select "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " elencosedi"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " Idstato =" & Id_Stato
            ' The fallback SQL stays in ApriDbSede.Stringa, which is what the reopen further down
            ' relies on.
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rs.EOF Then
                rs.Close()
                Exit Function
            End If
        End If
        ' Closing and reopening re-runs whichever SQL the buffer now holds, the area query or the
        ' fallback, so the loop always reads the last query built.
        rs.Close()
        ComponiStringaPSede = ""
        ' Seeds the opening parenthesis; each row then appends ' partitadoppia.idsede = <id> or'.
        ComponiStringaPSede = "  ("
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While Not rs.EOF
            ComponiStringaPSede = ComponiStringaPSede & " partitadoppia.idsede = " & rs.Fields("idsede").Value & " or"
            rs.MoveNext()
        Loop
        rs.Close()
        ' Dropping three characters removes the final ' or' before the closing parenthesis; sedi 4
        ' and 7 give '  ( partitadoppia.idsede = 4 or partitadoppia.idsede = 7 )'.
        ComponiStringaPSede = Mid(ComponiStringaPSede, 1, Len(ComponiStringaPSede) - 3) & " )"
    End Function

    ''' <summary>
    ''' Assembles, without touching the database, a correlated condition on the table or alias
    ''' NomeTab: its IdSedeAmm or IdSedeCompetenza must be an elencosedi sede of state C_Stato, and
    ''' a partitadoppia row with the same NumeroTransazione and IdSede must post to a conti account
    ''' whose idgruppi and IdMastro pair appears in BilancioLoco.
    ''' </summary>
    Public Function SediBilAmm(ByRef NomeTab As String, ByRef C_Stato As Double) As String
        SediBilAmm = ""

        Dim St As String
        St = "  ( EXISTS"
        St = St & vbCrLf & "  (SELECT     IdSede"
        St = St & vbCrLf & "    FROM      elencosedi AS ES"
        ' NomeTab is used verbatim as a column prefix, so it must match the name or alias in the
        ' outer FROM; 'PD' gives 'PD.IdSedeAmm'.
        St = St & vbCrLf & "    WHERE      (IdSede = " & NomeTab & ".IdSedeAmm) "
        St = St & vbCrLf & "    AND (IdStato = " & C_Stato & ")) "
        St = St & vbCrLf & "  "
        ' The OR sits inside the parenthesis opened before the first EXISTS, so matching either
        ' the administrative or the competence sede satisfies this half.
        St = St & vbCrLf & "  OR"
        St = St & vbCrLf & "    EXISTS"
        St = St & vbCrLf & "  (SELECT     IdSede"
        St = St & vbCrLf & "    FROM      elencosedi AS ES"
        St = St & vbCrLf & "    WHERE     (IdSede = " & NomeTab & ".IdSedeCompetenza) "
        St = St & vbCrLf & "      AND (IdStato = " & C_Stato & ") "
        St = St & vbCrLf & "  )"
        St = St & vbCrLf & "  )"
        ' The AND makes the bookkeeping test below mandatory whichever sede test matched.
        St = St & vbCrLf & " and "
        St = St & vbCrLf & " ("
        St = St & vbCrLf & "    EXISTS "
        St = St & vbCrLf & "        (SELECT BB.NumeroTransazione"
        St = St & vbCrLf & "        FROM   partitadoppia AS BB "
        St = St & vbCrLf & "        INNER JOIN conti AS COT ON COT.IdConto = BB.IDConto"
        ' Correlating on both NumeroTransazione and IdSede ties the check to the same transaction
        ' of the same sede, not to any transaction that happens to share the number.
        St = St & vbCrLf & "        WHERE (BB.NumeroTransazione = " & NomeTab & ".NumeroTransazione) AND (BB.IdSede = " & NomeTab & ".IdSede) "
        St = St & vbCrLf & "        AND EXISTS  (SELECT IdGruppi"
        St = St & vbCrLf & "                    FROM BilancioLoco "
        ' After the IdMastro test closes its own parenthesis, the remaining three close the inner
        ' EXISTS, the outer EXISTS and the group opened after AND; any change to the nesting above
        ' means recounting them.
        St = St & vbCrLf & "                    WHERE (IdGruppi = COT.idgruppi) AND (IdMastro = COT.IdMastro))))  "

        SediBilAmm = St
    End Function

    ''' <summary>
    ''' Same condition as SediBilAmm except that only IdSedeAmm is checked against the state;
    ''' IdSedeCompetenza plays no part.
    ''' </summary>
    Public Function SediBilSoloAmm(ByRef NomeTab As String, ByRef C_Stato As Double) As String
        SediBilSoloAmm = ""

        Dim St As String
        St = "  ( EXISTS"
        St = St & vbCrLf & "  (SELECT     IdSede"
        St = St & vbCrLf & "    FROM      elencosedi AS ES"
        St = St & vbCrLf & "    WHERE      (IdSede = " & NomeTab & ".IdSedeAmm) "
        St = St & vbCrLf & "    AND (IdStato = " & C_Stato & ")) "
        ' This parenthesis closes the group opened by '( EXISTS', leaving a single
        ' administrative-sede test before the AND.
        St = St & vbCrLf & "  )"
        St = St & vbCrLf & " and "
        St = St & vbCrLf & " ("
        St = St & vbCrLf & "    EXISTS "
        St = St & vbCrLf & "        (SELECT BB.NumeroTransazione"
        St = St & vbCrLf & "        FROM   partitadoppia AS BB "
        St = St & vbCrLf & "        INNER JOIN conti AS COT ON COT.IdConto = BB.IDConto"
        St = St & vbCrLf & "        WHERE (BB.NumeroTransazione = " & NomeTab & ".NumeroTransazione) AND (BB.IdSede = " & NomeTab & ".IdSede) "
        St = St & vbCrLf & "        AND EXISTS  (SELECT IdGruppi"
        St = St & vbCrLf & "                    FROM BilancioLoco "
        St = St & vbCrLf & "                    WHERE (IdGruppi = COT.idgruppi) AND (IdMastro = COT.IdMastro))))  "

        SediBilSoloAmm = St
    End Function
    ''' <summary>
    ''' Returns ' or idsede1 = &lt;id&gt;' for every sede in Id_sede's area and for each dependency
    ''' of those sedi, or an empty string when Id_sede has no AreeGeografiche row.
    ''' </summary>
    Public Function StringaSede1() As String
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaSede1 = ""
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo, IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Without an area row nothing is listed and the preset empty string is returned.
        If rs.EOF Then
            'forse la sede manipolata è una dipendenze
            rs.Close()
        Else
            C_AreaGeografica = 0
            ' Only the first lookup row is read, so a sede listed in several areas takes whichever
            ' row the cursor returns first.
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            ApriDbSede.Stringa = "SELECT     "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdSede,"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze.IdDipendenza"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " FROM        "
            ApriDbSede.Stringa = ApriDbSede.Stringa & "  AreeGeografiche "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " INNER JOIN"
            ' The inner join drops area members that have no elencosedi row, so they never reach
            ' the list.
            ApriDbSede.Stringa = ApriDbSede.Stringa & " elencosedi ON AreeGeografiche.IdSede = elencosedi.IdSede "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " LEFT OUTER JOIN"
            ' The left join yields one row per dependency and repeats the sede's IdSede on each,
            ' so the sede's own test is appended once per dependency; the OR list tolerates the
            ' repeats.
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze ON elencosedi.IdSede = ElencoSediDipendenze.IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdAreaGeo =" & C_AreaGeografica
            ' Ordering by description and IdSede only fixes the order of the tests in the result,
            ' not which IDs appear.
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ORDER BY AreeGeografiche.Descrizione, AreeGeografiche.IdSede"
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' From here the buffer stops holding SQL and accumulates the result.
            ApriDbSede.Stringa = ""
            Do While Not rs.EOF
                ApriDbSede.Stringa = ApriDbSede.Stringa & " or idsede1 = " & rs.Fields("idsede").Value
                ' The left join leaves IdDipendenza null for sedi without dependencies; the
                ' IsNothing.IsNt test on it decides whether a dependency test is added.
                If Not IsNothing.IsNt(rs.Fields("iddipendenza").Value) Then
                    ApriDbSede.Stringa = ApriDbSede.Stringa & " or idsede1 = " & rs.Fields("iddipendenza").Value
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            ' The return value is the buffer's text, so ApriDbSede.Stringa and the result match
            ' until another builder runs.
            StringaSede1 = ApriDbSede.Stringa
        End If


    End Function

    ''' <summary>
    ''' Returns ' and not idsede = &lt;id&gt;' exclusions: the members of Id_sede's area followed by
    ''' a dependency list, or, with ExportCountry set, only the sedi of state Id_Stato; empty when
    ''' Id_sede has no area row.
    ''' </summary>
    Public Function StringaAndNotSede() As String
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaAndNotSede = ""
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo, IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenze
            rs.Close()
        Else
            C_AreaGeografica = 0
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            ApriDbSede.Stringa = ""
            ApriDbSede.Stringa = "Select "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo, IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            ' This second query reads AreeGeografiche alone, so area members lacking elencosedi
            ' rows are excluded too.
            ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo =" & C_AreaGeografica
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ApriDbSede.Stringa = ""
            Do While Not rs.EOF
                ' Sedi 3 and 8 give ' and not idsede = 3 and not idsede = 8'; an area with no rows
                ' leaves an empty string that excludes nothing.
                ApriDbSede.Stringa = ApriDbSede.Stringa & " and not idsede = " & rs.Fields("idsede").Value
                rs.MoveNext()
            Loop
            rs.Close()
            ' A DBNull state is turned into 0 before being written into the SQL text of the
            ' queries that follow.
            If IsDBNull(Id_Stato) Then Id_Stato = 0
            If ExportCountry = True Then
                ' Clearing the buffer discards the area exclusions built above, so in this mode
                ' only the state's sedi are excluded.
                ApriDbSede.Stringa = ""
                ApriDbSede.Stringa = "Select "
                ApriDbSede.Stringa = ApriDbSede.Stringa & "  IdSede"
                ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
                ApriDbSede.Stringa = ApriDbSede.Stringa & " Elencosedi"
                ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
                ApriDbSede.Stringa = ApriDbSede.Stringa & " IdStato =" & Id_Stato
                rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' Cleared again once the SQL has been handed to the recordset, so the loop below
                ' starts from an empty list.
                ApriDbSede.Stringa = ""
                Do While Not rs.EOF
                    ApriDbSede.Stringa = ApriDbSede.Stringa & " and not idsede = " & rs.Fields("idsede").Value
                    rs.MoveNext()
                Loop
                rs.Close()
            Else
                ' The other dependency lists depend on F_Coordinamento; both variants append to
                ' the area exclusions already in the buffer.
                If F_Coordinamento(Id_sede) Then
                    ' The module-level sql variable holds this query instead of the buffer, so
                    ' ApriDbSede.Stringa keeps the exclusions built so far.
                    sql = "SELECT   DIP.IdSede"
                    sql = sql & vbCrLf & " FROM        elencosedi AS ES "
                    sql = sql & vbCrLf & "             INNER JOIN          ElencoSediDipendenze AS DIP ON ES.IdStato = DIP.IdStato "
                    sql = sql & vbCrLf & "             INNER JOIN          AreeGeografiche AS COO ON ES.IdSede = COO.IdSede"
                    ' Picks dependency rows sharing the IdStato of any sede whose area has Id_sede
                    ' as principal; GROUP BY lists each dependency IdSede once.
                    sql = sql & vbCrLf & " WHERE     (COO.IdSedePrincipale = " & Id_sede & ")"
                    sql = sql & vbCrLf & " GROUP BY DIP.IdSede"
                    rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    Do While Not rs.EOF
                        ApriDbSede.Stringa = ApriDbSede.Stringa & " and not idsede = " & rs.Fields("idsede").Value
                        rs.MoveNext()
                    Loop
                    rs.Close()
                Else
                    sql = "SELECT     DIP.IdSede"
                    sql = sql & vbCrLf & " FROM  ElencoSedi ES "
                    sql = sql & vbCrLf & " INNER JOIN   ElencoSediDipendenze AS DIP ON ES.IdStato = DIP.IdStato"
                    ' Here dependencies are those sharing the IdStato of Id_sede's own elencosedi
                    ' row; with no GROUP BY, repeated IdSede values give repeated exclusions.
                    sql = sql & vbCrLf & " where ES.idsede = " & Id_sede
                    rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    Do While Not rs.EOF
                        ApriDbSede.Stringa = ApriDbSede.Stringa & " and not idsede = " & rs.Fields("idsede").Value
                        rs.MoveNext()
                    Loop
                    rs.Close()
                End If
            End If
            StringaAndNotSede = ApriDbSede.Stringa
        End If


    End Function
    ''' <summary>
    ''' Same three-stage logic as StringaAndNotSede, producing ' OR idsede = &lt;id&gt;' inclusions
    ''' in place of exclusions.
    ''' </summary>
    Public Function StringaOrSede() As String
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaOrSede = ""
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo, IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenze
            rs.Close()
        Else
            C_AreaGeografica = 0
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            ApriDbSede.Stringa = ""
            ApriDbSede.Stringa = "Select "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo, IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo =" & C_AreaGeografica
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ApriDbSede.Stringa = ""
            Do While Not rs.EOF
                ' Each piece starts with ' OR ', so the result must follow an existing condition;
                ' sedi 3 and 8 give ' OR idsede = 3 OR idsede = 8'.
                ApriDbSede.Stringa = ApriDbSede.Stringa & " OR idsede = " & rs.Fields("idsede").Value
                rs.MoveNext()
            Loop
            rs.Close()
            If IsDBNull(Id_Stato) Then Id_Stato = 0
            If ExportCountry = True Then
                ' As in the exclusion variant, the area list is dropped and replaced by every sede
                ' of the state.
                ApriDbSede.Stringa = ""
                ApriDbSede.Stringa = "Select "
                ApriDbSede.Stringa = ApriDbSede.Stringa & "  IdSede"
                ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
                ApriDbSede.Stringa = ApriDbSede.Stringa & " Elencosedi"
                ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
                ApriDbSede.Stringa = ApriDbSede.Stringa & " IdStato =" & Id_Stato
                rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ApriDbSede.Stringa = ""
                Do While Not rs.EOF
                    ApriDbSede.Stringa = ApriDbSede.Stringa & " OR idsede = " & rs.Fields("idsede").Value
                    rs.MoveNext()
                Loop
                rs.Close()
            Else
                If F_Coordinamento(Id_sede) Then
                    ' Both dependency queries use the module-level sql variable, so the area list
                    ' in the buffer stays intact while rows are appended.
                    sql = "SELECT   DIP.IdSede"
                    sql = sql & vbCrLf & " FROM        elencosedi AS ES "
                    sql = sql & vbCrLf & "             INNER JOIN          ElencoSediDipendenze AS DIP ON ES.IdStato = DIP.IdStato "
                    sql = sql & vbCrLf & "             INNER JOIN          AreeGeografiche AS COO ON ES.IdSede = COO.IdSede"
                    sql = sql & vbCrLf & " WHERE     (COO.IdSedePrincipale = " & Id_sede & ")"
                    sql = sql & vbCrLf & " GROUP BY DIP.IdSede"
                    rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    Do While Not rs.EOF
                        ApriDbSede.Stringa = ApriDbSede.Stringa & " OR idsede = " & rs.Fields("idsede").Value
                        rs.MoveNext()
                    Loop
                    rs.Close()
                Else
                    ' Without coordination only dependencies sharing Id_sede's IdStato are added,
                    ' one test per returned row.
                    sql = "SELECT     DIP.IdSede"
                    sql = sql & vbCrLf & " FROM  ElencoSedi ES "
                    sql = sql & vbCrLf & " INNER JOIN   ElencoSediDipendenze AS DIP ON ES.IdStato = DIP.IdStato"
                    sql = sql & vbCrLf & " where ES.idsede = " & Id_sede
                    rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    Do While Not rs.EOF
                        ApriDbSede.Stringa = ApriDbSede.Stringa & " OR idsede = " & rs.Fields("idsede").Value
                        rs.MoveNext()
                    Loop
                    rs.Close()
                End If
            End If
            StringaOrSede = ApriDbSede.Stringa
        End If


    End Function
    ''' <summary>
    ''' Returns ' or idsedeamm = &lt;id&gt;' for every sede whose area has Id_sede as principal,
    ''' plus their dependencies, provided Id_sede itself has an AreeGeografiche row.
    ''' </summary>
    Public Function StringaSedeAmmin() As String
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaSedeAmmin = ""
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & "  IdAreaGeo, IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenza
            rs.Close()
        Else
            C_AreaGeografica = 0
            ' The area ID read here does not filter the next query; this lookup only decides
            ' whether the list is built at all.
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            ApriDbSede.Stringa = "SELECT     "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdSede,"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze.IdDipendenza"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " FROM        "
            ApriDbSede.Stringa = ApriDbSede.Stringa & "  AreeGeografiche "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " INNER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " elencosedi ON AreeGeografiche.IdSede = elencosedi.IdSede "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " LEFT OUTER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze ON elencosedi.IdSede = ElencoSediDipendenze.IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            ' Selecting by Idsedeprincipale lists the sedi coordinated by Id_sede, which can span
            ' several areas.
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.Idsedeprincipale =" & Id_sede
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ORDER BY AreeGeografiche.Descrizione, AreeGeografiche.IdSede"
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ApriDbSede.Stringa = ""
            Do While Not rs.EOF
                ' A sede with several dependencies repeats its own test once per dependency row.
                ApriDbSede.Stringa = ApriDbSede.Stringa & " or idsedeamm = " & rs.Fields("idsede").Value
                If Not IsNothing.IsNt(rs.Fields("iddipendenza").Value) Then
                    ApriDbSede.Stringa = ApriDbSede.Stringa & " or idsedeamm = " & rs.Fields("iddipendenza").Value
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            StringaSedeAmmin = ApriDbSede.Stringa
        End If


    End Function
    ''' <summary>
    ''' Returns IdSedePrincipale of the AreeGeografiche row for the given sede, or the sede's own ID
    ''' when there is no row; the parameter named Id_sede hides the module-level one inside this
    ''' function, and the lookup SQL is left in ApriDbSede.Stringa.
    ''' </summary>
    Public Function F_IdCoordinamento(ByRef Id_sede As Double) As Double
        Dim rs As Recordset
        F_IdCoordinamento = 0

        ' Presetting the argument makes an unmatched sede its own coordinator; the 0 assigned just
        ' before is always overwritten.
        F_IdCoordinamento = Id_sede
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " *"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            rs.Close()
            Exit Function
        Else
            ' Only the first row is read if the sede appears in several areas.
            F_IdCoordinamento = rs.Fields("IdSedePrincipale").Value
            rs.Close()
        End If
    End Function
    ''' <summary>
    ''' Returns a bare list such as ' idsede = a or idsede = b ' with no leading operator, so it can
    ''' stand alone or be wrapped in parentheses; a sede without an area row yields ' idsede =
    ''' &lt;Id_sede&gt;'.
    ''' </summary>
    Public Function StringaSedeBilancio() As String
        'va poiche vedi bilancio come coordinamento principale e mostra bilancio_new le dip e cooordinamento
        'altre filiale.
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaSedeBilancio = ""
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo, IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenza
            StringaSedeBilancio = " idsede = " & Id_sede
            rs.Close()
        Else
            C_AreaGeografica = 0
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            ApriDbSede.Stringa = "SELECT     "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdSede,"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze.IdDipendenza"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " FROM        "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " elencosedi  "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " INNER JOIN"
            ' Same member-and-dependency query as the other builders, written with elencosedi
            ' first; with the inner join the row set is the same.
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche ON AreeGeografiche.IdSede = elencosedi.IdSede "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " LEFT OUTER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze ON elencosedi.IdSede = ElencoSediDipendenze.IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.Idsedeprincipale =" & Id_sede
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ORDER BY AreeGeografiche.Descrizione, AreeGeografiche.IdSede"
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ApriDbSede.Stringa = ""
            ' When Id_sede coordinates nothing, the sede itself is listed so the final trim still
            ' has an ' or ' to cut and the result is never empty.
            If rs.EOF Then ApriDbSede.Stringa = ApriDbSede.Stringa & " idsede = " & Id_sede & " or "
            Do While Not rs.EOF
                ' Here the separator follows each test instead of preceding it, so the string
                ' always ends in ' or '.
                ApriDbSede.Stringa = ApriDbSede.Stringa & " idsede = " & rs.Fields("idsede").Value & " or "
                If Not IsNothing.IsNt(rs.Fields("iddipendenza").Value) Then
                    ApriDbSede.Stringa = ApriDbSede.Stringa & " idsede = " & rs.Fields("iddipendenza").Value & " or "
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            ' Cutting three characters strips 'or ' and keeps one trailing space: ' idsede = 5 or
            ' idsede = 9 or ' becomes ' idsede = 5 or  idsede = 9 '.
            StringaSedeBilancio = Left(ApriDbSede.Stringa, Len(ApriDbSede.Stringa) - 3)

        End If
    End Function

    ''' <summary>
    ''' Returns an EXISTS test comparing the argument with elencosedi.idStato; it never refers to
    ''' the outer query, so it is true for every row or for none, depending only on whether any sede
    ''' has that state.
    ''' </summary>
    Public Function StringaStatoExport(ByRef C_Sede As Double) As String
        StringaStatoExport = "EXISTS (Select idsede from elencosedi where  idStato = " & C_Sede & ")"
    End Function

    ''' <summary>
    ''' Returns a line break plus ' OR exists(...)' that matches outer rows whose NomeCampo, in
    ''' table Nome_Tabella of database ApriDbSede.Nome_Db, equals the IdSedePrincipale or the IdSede
    ''' of an area row that itself has C_Sede as principal or as member.
    ''' </summary>
    Public Function StringaSedeExport(ByRef Nome_Tabella As String, ByRef NomeCampo As String, ByRef C_Sede As Double) As String
        Dim st, sf As String
        StringaSedeExport = ""
        sf = ""
        ' The bracketed three-part names [db].[dbo].[table] name the outer table explicitly, so
        ' the outer query must expose that table under the same name for the correlation to bind.
        sf = " OR exists(Select IdSede FROM [" & ApriDbSede.Nome_Db & "].[dbo].[areegeografiche] A"
        sf = sf & vbCrLf & " where  (("
        sf = sf & vbCrLf & " (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[" & Nome_Tabella & "]." & NomeCampo & ")"
        sf = sf & vbCrLf & " OR (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[" & Nome_Tabella & "]." & NomeCampo & "))"
        ' With C_Sede 12, area rows whose IdSedePrincipale or IdSede is 12 qualify, and an outer
        ' row passes if its field equals either ID of such a row.
        sf = sf & vbCrLf & " and  (a.IdSedePrincipale=" & C_Sede & " OR a.IdSede=" & C_Sede & ")))"
        ' The leading line break and OR let the fragment widen a WHERE clause that already ends on
        ' a condition.
        st = vbCrLf & sf
        StringaSedeExport = st
    End Function
    ''' <summary>
    ''' Same correlated OR EXISTS as StringaSedeExport, but area rows are chosen by IdAreaGeo equal
    ''' to the module-level Id_Area rather than by a sede argument.
    ''' </summary>
    Public Function StringaSedeExportAreaGeo(ByRef Nome_Tabella As String, ByRef NomeCampo As String) As String
        Dim st, sf As String
        StringaSedeExportAreaGeo = ""
        sf = ""
        sf = " OR exists(Select IdSede FROM [" & ApriDbSede.Nome_Db & "].[dbo].[areegeografiche] A"
        sf = sf & vbCrLf & " where  (("
        sf = sf & vbCrLf & " (A.IdSedePrincipale = [" & ApriDbSede.Nome_Db & "].[dbo].[" & Nome_Tabella & "]." & NomeCampo & ")"
        sf = sf & vbCrLf & " OR (A.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[" & Nome_Tabella & "]." & NomeCampo & "))"
        sf = sf & vbCrLf & " and  (a.IdAreaGeo=" & Id_Area & ")))"
        st = vbCrLf & sf
        StringaSedeExportAreaGeo = st
    End Function
    ''' <summary>
    ''' Returns ' or idsede = &lt;id&gt;' for the sedi coordinated by Id_sede and their
    ''' dependencies, each ID at most once; without an area row it returns just Id_sede, and with
    ''' ExportCountry set the list becomes every sede of Id_Stato.
    ''' </summary>
    Public Function StringaSede() As String
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaSede = ""
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo, IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenza
            StringaSede = " or idsede = " & Id_sede
            rs.Close()
        Else
            C_AreaGeografica = 0
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            ApriDbSede.Stringa = "SELECT     "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdSede,"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze.IdDipendenza"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " FROM        "
            ApriDbSede.Stringa = ApriDbSede.Stringa & "  AreeGeografiche "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " INNER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " elencosedi ON AreeGeografiche.IdSede = elencosedi.IdSede "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " LEFT OUTER JOIN  ElencoSediDipendenze ON elencosedi.IdSede = ElencoSediDipendenze.IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.Idsedeprincipale =" & Id_sede
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ORDER BY AreeGeografiche.Descrizione, AreeGeografiche.IdSede"
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ApriDbSede.Stringa = ""
            Do While Not rs.EOF
                If Not IsNothing.IsNt(rs.Fields("idsede").Value) Then
                    ' InStr searches the list so far, with a space appended, for ' = <id> '; the
                    ' spaces on both sides make it a whole-number match, so ' = 5 ' is found in '
                    ' or idsede = 5' but not in ' or idsede = 15'; the IsNothing.IsNt test on that
                    ' position gates the append.
                    If IsNothing.IsNt(InStr(1, ApriDbSede.Stringa & " ", " = " & rs.Fields("idsede").Value & " ")) Then
                        ApriDbSede.Stringa = ApriDbSede.Stringa & " or idsede = " & rs.Fields("idsede").Value
                    End If
                End If
                ' Dependencies go through the same search, so an ID that is both a member and a
                ' dependency appears only once.
                If Not IsNothing.IsNt(rs.Fields("iddipendenza").Value) Then
                    If IsNothing.IsNt(InStr(1, ApriDbSede.Stringa & " ", " = " & rs.Fields("iddipendenza").Value & " ")) Then
                        ApriDbSede.Stringa = ApriDbSede.Stringa & " or idsede = " & rs.Fields("iddipendenza").Value
                    End If
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            If IsDBNull(Id_Stato) Then Id_Stato = 0
            ' In country mode the deduplicated list is thrown away and rebuilt from elencosedi by
            ' state, without the duplicate search.
            If ExportCountry = True Then
                ApriDbSede.Stringa = ""
                ApriDbSede.Stringa = "Select "
                ApriDbSede.Stringa = ApriDbSede.Stringa & "  IdSede"
                ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
                ApriDbSede.Stringa = ApriDbSede.Stringa & " Elencosedi"
                ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
                ApriDbSede.Stringa = ApriDbSede.Stringa & " IdStato =" & Id_Stato
                rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ApriDbSede.Stringa = ""
                Do While Not rs.EOF
                    ApriDbSede.Stringa = ApriDbSede.Stringa & " or idsede = " & rs.Fields("idsede").Value
                    rs.MoveNext()
                Loop
                rs.Close()
            End If
            StringaSede = ApriDbSede.Stringa
        End If


    End Function
    ''' <summary>
    ''' Like StringaSede, but each ID adds two tests, on partitadoppia.idsedecompetenza and
    ''' partitadoppia.idsedeamm, so a posting matches when either sede field is in the group; there
    ''' is no country mode.
    ''' </summary>
    Public Function StringaCompSede() As String
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaCompSede = ""
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo, IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenza
            StringaCompSede = " or partitadoppia.idsedecompetenza = " & Id_sede
            StringaCompSede = StringaCompSede & " or partitadoppia.idsedeamm = " & Id_sede
            rs.Close()
        Else
            C_AreaGeografica = 0
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            ApriDbSede.Stringa = "SELECT     "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdSede,"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze.IdDipendenza"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " FROM        "
            ApriDbSede.Stringa = ApriDbSede.Stringa & "  AreeGeografiche "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " INNER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " elencosedi ON AreeGeografiche.IdSede = elencosedi.IdSede "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " LEFT OUTER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze ON elencosedi.IdSede = ElencoSediDipendenze.IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.Idsedeprincipale =" & Id_sede
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ORDER BY AreeGeografiche.Descrizione, AreeGeografiche.IdSede"
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ApriDbSede.Stringa = ""
            Do While Not rs.EOF
                If Not IsNothing.IsNt(rs.Fields("idsede").Value) Then
                    ' The ' = <id> ' search hits either test appended earlier for that ID, the
                    ' last one thanks to the added space, so an ID already seen adds nothing.
                    If IsNothing.IsNt(InStr(1, ApriDbSede.Stringa & " ", " = " & rs.Fields("idsede").Value & " ")) Then
                        ApriDbSede.Stringa = ApriDbSede.Stringa & " or partitadoppia.idsedecompetenza = " & rs.Fields("idsede").Value
                        ApriDbSede.Stringa = ApriDbSede.Stringa & " or partitadoppia.idsedeamm = " & rs.Fields("idsede").Value
                    End If
                End If
                If Not IsNothing.IsNt(rs.Fields("iddipendenza").Value) Then
                    If IsNothing.IsNt(InStr(1, ApriDbSede.Stringa & " ", " = " & rs.Fields("iddipendenza").Value & " ")) Then
                        ApriDbSede.Stringa = ApriDbSede.Stringa & " or partitadoppia.idsedecompetenza = " & rs.Fields("iddipendenza").Value
                        ApriDbSede.Stringa = ApriDbSede.Stringa & " or partitadoppia.idsedeamm = " & rs.Fields("iddipendenza").Value
                    End If
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            StringaCompSede = ApriDbSede.Stringa
        End If
    End Function
    ''' <summary>
    ''' Returns ' or idsede = &lt;id&gt;' for the IdSede of every area that AreeGeograficheSede
    ''' links to Id_sede; the SQL is built in a local variable, so ApriDbSede.Stringa is left
    ''' untouched.
    ''' </summary>
    Public Function StringaSediAreaGeo() As String
        Dim k As String
        Dim rs As Recordset
        StringaSediAreaGeo = ""

        k = "Select "
        k = k & " areegeografiche.*"
        k = k & " from "
        ' The link table lets one sede belong to several areas; every linked area contributes its
        ' own IdSede.
        k = k & " AreeGeografiche inner join AreeGeograficheSede on AreeGeograficheSede.idareageo=AreeGeografiche.idareageo"
        k = k & " where"
        k = k & " AreeGeograficheSede.idsede =" & Id_sede
        rs = New Recordset
        rs.Open(k, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenza
            rs.Close()
        Else
            k = ""
            Do While Not rs.EOF
                If Not IsNothing.IsNt(rs.Fields("idsede").Value) Then
                    k = k & " or idsede = " & rs.Fields("idsede").Value
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            ' The list is copied to the result only when IsNothing.IsNt(k) is false; otherwise the
            ' empty preset is returned.
            If Not IsNothing.IsNt(k) Then
                StringaSediAreaGeo = k
            End If
        End If


    End Function
    ''' <summary>
    ''' Returns IdSedePrincipale of C_Sede's AreeGeografiche row or 0 when there is none; unlike
    ''' F_IdCoordinamento it never falls back to the argument and does not use ApriDbSede.Stringa.
    ''' </summary>
    Public Function F_SedePrincipale(ByRef C_Sede As Double) As Double
        Dim rs As Recordset
        F_SedePrincipale = 0
        rs = New Recordset
        With rs
            .Open("select * from areegeografiche where idsede = " & C_Sede, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' If the sede appears in several areas, only the first row the cursor returns counts.
            If Not .EOF Then F_SedePrincipale = .Fields("IdSedePrincipale").Value
            .Close()
        End With
        rs = Nothing

    End Function

    ''' <summary>
    ''' Returns ' or idsedecompetenza = &lt;id&gt;' for every area row sharing C_Sede's principal,
    ''' found through F_SedePrincipale, using only a local query string.
    ''' </summary>
    Public Function StringaSediAreaTrasf(ByRef C_Sede As Double) As String
        Dim k As String
        Dim rs As Recordset
        StringaSediAreaTrasf = ""
        ' If IsNothing.IsNt(C_Sede) holds, the empty preset is returned without any query.
        If IsNothing.IsNt(C_Sede) Then Exit Function
        k = "Select "
        k = k & " areegeografiche.*"
        k = k & " from "
        k = k & " AreeGeografiche"
        k = k & " where"
        ' When C_Sede has no area row F_SedePrincipale gives 0, so this selects rows whose
        ' principal is 0.
        k = k & " AreeGeografiche.idsedeprincipale =" & F_SedePrincipale(C_Sede)
        rs = New Recordset
        rs.Open(k, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenza
            rs.Close()
        Else
            k = ""
            Do While Not rs.EOF
                If Not IsNothing.IsNt(rs.Fields("idsede").Value) Then
                    ' Principal 4 with member rows 4, 6 and 9 gives ' or idsedecompetenza = 4 or
                    ' idsedecompetenza = 6 or idsedecompetenza = 9'.
                    k = k & " or idsedecompetenza = " & rs.Fields("idsede").Value
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            If Not IsNothing.IsNt(k) Then
                StringaSediAreaTrasf = k
            End If
        End If


    End Function
    ''' <summary>
    ''' Returns a list with no leading operator, 'progettisedi.idsede = &lt;Id_sede&gt;' followed by
    ''' ' or progettisedi.idsede = &lt;id&gt;' for each coordinated sede and dependency; it returns
    ''' an empty string when ExportArea is set.
    ''' </summary>
    Public Function StringaProgettiSedi() As String
        'abbiamo ipotizzato che Progettisedi è obbliginonm interessa verifi tipolog
        On Error GoTo Errore
        StringaProgettiSedi = ""
        Dim k As String
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        Dim P_Sede As String
        P_Sede = ""
        ' The current sede is always the first test, so the list holds at least one condition even
        ' without an area row.
        P_Sede = "progettisedi.idsede = " & Id_sede
        k = "Select "
        k = k & " IdAreaGeo, IdSede"
        k = k & " from "
        k = k & " AreeGeografiche"
        k = k & " where"
        k = k & " IdSede =" & Id_sede
        rs = New Recordset
        rs.Open(k, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Only when Id_sede has an area row are coordinated sedi added; otherwise the list stays
        ' the single current-sede test.
        If Not rs.EOF Then
            C_AreaGeografica = 0
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            k = "SELECT     "
            k = k & " AreeGeografiche.IdSede,"
            k = k & " ElencoSediDipendenze.IdDipendenza"
            k = k & " FROM        "
            k = k & "  AreeGeografiche "
            k = k & " INNER JOIN"
            k = k & " elencosedi ON AreeGeografiche.IdSede = elencosedi.IdSede "
            k = k & " LEFT OUTER JOIN"
            k = k & " ElencoSediDipendenze ON elencosedi.IdSede = ElencoSediDipendenze.IdSede"
            k = k & " where"
            ' Members are chosen by Idsedeprincipale = Id_sede, not by the area ID read above.
            k = k & " AreeGeografiche.Idsedeprincipale =" & Id_sede
            k = k & " ORDER BY AreeGeografiche.Descrizione, AreeGeografiche.IdSede"
            rs.Open(k, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do While Not rs.EOF
                ' A member with n dependencies repeats its own test n times, once per joined row.
                P_Sede = P_Sede & " or progettisedi.idsede = " & rs.Fields("idsede").Value
                If Not IsNothing.IsNt(rs.Fields("iddipendenza").Value) Then
                    P_Sede = P_Sede & " or progettisedi.idsede = " & rs.Fields("iddipendenza").Value
                End If
                rs.MoveNext()
            Loop
        End If
        ' This one Close serves both paths: the lookup recordset when no area row was found, or
        ' the member query when it was.
        rs.Close()
        k = ""
        ' With ExportArea set the function returns before the list is assigned, leaving the empty
        ' string.
        If ExportArea = True Then
            Exit Function
        End If
        StringaProgettiSedi = ""
        If Not IsNothing.IsNt(P_Sede) Then
            StringaProgettiSedi = P_Sede
            ' Keeps all but the last five characters and removes any 'or' from those five; the
            ' list ends with an ID, so a tail such as ' = 27' contains no 'or' and the text comes
            ' back unchanged.
            StringaProgettiSedi = Left(P_Sede, Len(P_Sede) - 5) & Replace(Right(StringaProgettiSedi, 5), "or", "")
        End If
        Exit Function
Errore:
        ' The message box appears for each error before execution continues.
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Returns 'contattisedi.idsede = &lt;Id_sede&gt;' followed by ' or ContattiSedi.idsede =
    ''' &lt;id&gt;' for each sede coordinated by Id_sede and each dependency; empty unless
    ''' F_Coordinamento accepts Id_sede.
    ''' </summary>
    Public Function StringaContattiSedi() As String
        Dim K1 As String
        Dim K2 As String
        Dim rs As Recordset
        'usata eliminazione coordinamento
        StringaContattiSedi = ""
        If Not F_Coordinamento(Id_sede) Then Exit Function
        ' The handler is armed only after the F_Coordinamento check, so an error raised by that
        ' check is not caught by Errore.
        On Error GoTo Errore
        rs = New Recordset
        K2 = "SELECT     "
        K2 = K2 & " AreeGeografiche.IdSede"
        K2 = K2 & ", ElencoSediDipendenze.IdDipendenza"
        K2 = K2 & " FROM        "
        K2 = K2 & "  AreeGeografiche "
        ' A left join keeps area members with no elencosedi row, unlike the inner join used by the
        ' other builders; such members simply bring no dependency.
        K2 = K2 & " left JOIN"
        K2 = K2 & " elencosedi ON AreeGeografiche.IdSede = elencosedi.IdSede "
        K2 = K2 & " LEFT OUTER JOIN"
        K2 = K2 & " ElencoSediDipendenze ON elencosedi.IdSede = ElencoSediDipendenze.IdSede"
        K2 = K2 & " where"
        K2 = K2 & " AreeGeografiche.Idsedeprincipale =" & Id_sede
        rs.Open(K2, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Seeding with Id_sede includes the coordinating sede even when no area lists it as a
        ' member.
        K1 = "contattisedi.idsede = " & Id_sede
        Do While Not rs.EOF
            K1 = K1 & " or ContattiSedi.idsede = " & rs.Fields("idsede").Value
            If Not IsNothing.IsNt(rs.Fields("iddipendenza").Value) Then
                K1 = K1 & " or ContattiSedi.idsede = " & rs.Fields("iddipendenza").Value
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        StringaContattiSedi = ""
        If Not IsNothing.IsNt(K1) Then
            StringaContattiSedi = K1
            ' Same five-character tail cleanup as StringaProgettiSedi; a list ending in ' = 31'
            ' comes back unchanged.
            StringaContattiSedi = Left(K1, Len(K1) - 5) & Replace(Right(StringaContattiSedi, 5), "or", "")
        End If
        Exit Function
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Builds the member-and-dependency query for sedi coordinated by Id_sede and leaves it in
    ''' ApriDbSede.Stringa; the function's own result stays an empty string and no recordset is
    ''' opened.
    ''' </summary>
    Public Function StringaEstraiCoordinamento() As String
        Dim k As String
        StringaEstraiCoordinamento = ""
        k = "SELECT     "
        k = k & " AreeGeografiche.IdSede,"
        k = k & " ElencoSediDipendenze.IdDipendenza"
        k = k & " FROM        "
        k = k & "  AreeGeografiche "
        k = k & " INNER JOIN"
        k = k & " elencosedi ON AreeGeografiche.IdSede = elencosedi.IdSede "
        k = k & " LEFT OUTER JOIN"
        k = k & " ElencoSediDipendenze ON elencosedi.IdSede = ElencoSediDipendenze.IdSede"
        k = k & " where"
        k = k & " AreeGeografiche.Idsedeprincipale =" & Id_sede
        k = k & " ORDER BY AreeGeografiche.Descrizione, AreeGeografiche.IdSede"
        ApriDbSede.Stringa = k
    End Function
    ''' <summary>
    ''' Returns ' or contatti.idsede = &lt;id&gt;' for every member of the area found for Id_sede,
    ''' with their dependencies; empty when the lookup finds no row.
    ''' </summary>
    Public Function StringaContattiSede() As String
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaContattiSede = ""
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " A.IdAreaGeo, A.IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche A"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " A.IdSede =" & Id_sede
        ApriDbSede.Stringa = ApriDbSede.Stringa & " or"
        'aggiunto altrimenti non cercava la sede principale
        ApriDbSede.Stringa = ApriDbSede.Stringa & " A.IdSedeprincipale =" & F_IdeSedePrincipale(Id_sede)
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenza
            rs.Close()
        Else
            C_AreaGeografica = 0
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            ApriDbSede.Stringa = "SELECT     "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdSede,"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze.IdDipendenza"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " FROM        "
            ApriDbSede.Stringa = ApriDbSede.Stringa & "  AreeGeografiche "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " INNER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " elencosedi ON AreeGeografiche.IdSede = elencosedi.IdSede "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " LEFT OUTER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze ON elencosedi.IdSede = ElencoSediDipendenze.IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            ' Members are chosen by area, not by principal, so every sede of that area and each of
            ' its dependencies joins the list.
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdAreaGeo =" & C_AreaGeografica
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ORDER BY AreeGeografiche.Descrizione, AreeGeografiche.IdSede"
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ApriDbSede.Stringa = ""
            Do While Not rs.EOF
                ApriDbSede.Stringa = ApriDbSede.Stringa & " or contatti.idsede = " & rs.Fields("idsede").Value
                If Not IsNothing.IsNt(rs.Fields("iddipendenza").Value) Then
                    ApriDbSede.Stringa = ApriDbSede.Stringa & " or contatti.idsede = " & rs.Fields("iddipendenza").Value
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            StringaContattiSede = ApriDbSede.Stringa
        End If
    End Function
    ''' <summary>
    ''' Same widened lookup and area query as StringaContattiSede, emitting ' or
    ''' PartitaDoppia.idsede = &lt;id&gt;' pieces for member sedi and dependencies.
    ''' </summary>
    Public Function StringaPartitaDoppiaSede() As String
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaPartitaDoppiaSede = ""
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo, IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        ApriDbSede.Stringa = ApriDbSede.Stringa & " or"
        ' The OR lets the lookup find a row through the principal value even when Id_sede has no
        ' row of its own.
        ApriDbSede.Stringa = ApriDbSede.Stringa & " idsedeprincipale =" & F_IdeSedePrincipale(Id_sede)
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenza
            rs.Close()
        Else
            C_AreaGeografica = 0
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            ApriDbSede.Stringa = "SELECT     "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdSede,"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze.IdDipendenza"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " FROM        "
            ApriDbSede.Stringa = ApriDbSede.Stringa & "  AreeGeografiche "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " INNER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " elencosedi ON AreeGeografiche.IdSede = elencosedi.IdSede "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " LEFT OUTER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze ON elencosedi.IdSede = ElencoSediDipendenze.IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdAreaGeo =" & C_AreaGeografica
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ORDER BY AreeGeografiche.Descrizione, AreeGeografiche.IdSede"
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ApriDbSede.Stringa = ""
            Do While Not rs.EOF
                ApriDbSede.Stringa = ApriDbSede.Stringa & " or PartitaDoppia.idsede = " & rs.Fields("idsede").Value
                If Not IsNothing.IsNt(rs.Fields("iddipendenza").Value) Then
                    ApriDbSede.Stringa = ApriDbSede.Stringa & " or partitadoppia.idsede= " & rs.Fields("iddipendenza").Value
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            StringaPartitaDoppiaSede = ApriDbSede.Stringa
        End If

    End Function
    ''' <summary>
    ''' Same as StringaPartitaDoppiaSede, but every piece tests PartitaDoppia.idsedecompetenza.
    ''' </summary>
    Public Function StringaPartitaDoppiaSedeComp() As String
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaPartitaDoppiaSedeComp = ""
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo, IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        ApriDbSede.Stringa = ApriDbSede.Stringa & " or"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " idsedeprincipale =" & F_IdeSedePrincipale(Id_sede)
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenza
            rs.Close()
        Else
            C_AreaGeografica = 0
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            ApriDbSede.Stringa = "SELECT     "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdSede,"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze.IdDipendenza"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " FROM        "
            ApriDbSede.Stringa = ApriDbSede.Stringa & "  AreeGeografiche "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " INNER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " elencosedi ON AreeGeografiche.IdSede = elencosedi.IdSede "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " LEFT OUTER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze ON elencosedi.IdSede = ElencoSediDipendenze.IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdAreaGeo =" & C_AreaGeografica
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ORDER BY AreeGeografiche.Descrizione, AreeGeografiche.IdSede"
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ApriDbSede.Stringa = ""
            Do While Not rs.EOF
                ApriDbSede.Stringa = ApriDbSede.Stringa & " or PartitaDoppia.idsedecompetenza = " & rs.Fields("idsede").Value
                If Not IsNothing.IsNt(rs.Fields("iddipendenza").Value) Then
                    ApriDbSede.Stringa = ApriDbSede.Stringa & " or partitadoppia.idsedecompetenza = " & rs.Fields("iddipendenza").Value
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            StringaPartitaDoppiaSedeComp = ApriDbSede.Stringa
        End If

    End Function
    ''' <summary>
    ''' Same as StringaPartitaDoppiaSede, but every piece tests PartitaDoppia.idsedeamm.
    ''' </summary>
    Public Function StringaPartitaDoppiaSedeAmm() As String
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaPartitaDoppiaSedeAmm = ""
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo, IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        ApriDbSede.Stringa = ApriDbSede.Stringa & " or"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " idsedeprincipale =" & F_IdeSedePrincipale(Id_sede)
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenza
            rs.Close()
        Else
            C_AreaGeografica = 0
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            ApriDbSede.Stringa = "SELECT     "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdSede,"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze.IdDipendenza"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " FROM        "
            ApriDbSede.Stringa = ApriDbSede.Stringa & "  AreeGeografiche "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " INNER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " elencosedi ON AreeGeografiche.IdSede = elencosedi.IdSede "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " LEFT OUTER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze ON elencosedi.IdSede = ElencoSediDipendenze.IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdAreaGeo =" & C_AreaGeografica
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ORDER BY AreeGeografiche.Descrizione, AreeGeografiche.IdSede"
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ApriDbSede.Stringa = ""
            Do While Not rs.EOF
                ApriDbSede.Stringa = ApriDbSede.Stringa & " or PartitaDoppia.idsedeamm = " & rs.Fields("idsede").Value
                If Not IsNothing.IsNt(rs.Fields("iddipendenza").Value) Then
                    ApriDbSede.Stringa = ApriDbSede.Stringa & " or partitadoppia.idsedeamm = " & rs.Fields("iddipendenza").Value
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            StringaPartitaDoppiaSedeAmm = ApriDbSede.Stringa
        End If


    End Function
    ''' <summary>
    ''' Same widened lookup and area query, producing ' or progetti.idsede = &lt;id&gt;' pieces;
    ''' unlike StringaProgettiSedi it has no error handler and every piece carries a leading ' or '.
    ''' </summary>
    Public Function StringaProgettiSede() As String
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaProgettiSede = ""
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo, IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        ApriDbSede.Stringa = ApriDbSede.Stringa & " or"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSedeprincipale =" & F_IdeSedePrincipale(Id_sede)
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenza
            rs.Close()
        Else
            C_AreaGeografica = 0
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            ApriDbSede.Stringa = "SELECT     "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdSede,"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze.IdDipendenza"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " FROM        "
            ApriDbSede.Stringa = ApriDbSede.Stringa & "  AreeGeografiche "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " INNER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " elencosedi ON AreeGeografiche.IdSede = elencosedi.IdSede "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " LEFT OUTER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze ON elencosedi.IdSede = ElencoSediDipendenze.IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdAreaGeo =" & C_AreaGeografica
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ORDER BY AreeGeografiche.Descrizione, AreeGeografiche.IdSede"
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ApriDbSede.Stringa = ""
            Do While Not rs.EOF
                ApriDbSede.Stringa = ApriDbSede.Stringa & " or progetti.idsede = " & rs.Fields("idsede").Value
                If Not IsNothing.IsNt(rs.Fields("iddipendenza").Value) Then
                    ApriDbSede.Stringa = ApriDbSede.Stringa & " or progetti.idsede= " & rs.Fields("iddipendenza").Value
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            StringaProgettiSede = ApriDbSede.Stringa
        End If


    End Function
    ''' <summary>
    ''' Area-based list of ' or ValuteLoco.idsede = &lt;id&gt;' for members and dependencies, built
    ''' in the local k so ApriDbSede.Stringa keeps whatever it held before the call.
    ''' </summary>
    Public Function StringaSedeValutaLoco() As String
        Dim k As String
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaSedeValutaLoco = ""
        k = "Select "
        k = k & " IdAreaGeo, IdSede"
        k = k & " from "
        k = k & " AreeGeografiche"
        k = k & " where"
        k = k & " IdSede =" & Id_sede
        rs = New Recordset
        rs.Open(k, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenza
            rs.Close()
        Else
            C_AreaGeografica = 0
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            k = "SELECT     "
            k = k & " AreeGeografiche.IdSede,"
            k = k & " ElencoSediDipendenze.IdDipendenza"
            k = k & " FROM        "
            k = k & "  AreeGeografiche "
            k = k & " INNER JOIN"
            k = k & " elencosedi ON AreeGeografiche.IdSede = elencosedi.IdSede "
            k = k & " LEFT OUTER JOIN"
            k = k & " ElencoSediDipendenze ON elencosedi.IdSede = ElencoSediDipendenze.IdSede"
            k = k & " where"
            k = k & " AreeGeografiche.IdAreaGeo =" & C_AreaGeografica
            k = k & " ORDER BY AreeGeografiche.Descrizione, AreeGeografiche.IdSede"
            rs.Open(k, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            k = ""
            Do While Not rs.EOF
                ' Members 3 and 7, with dependency 12 on sede 7, give ' or ValuteLoco.idsede = 3
                ' or ValuteLoco.idsede = 7 or valuteloco.idsede = 12'.
                k = k & " or ValuteLoco.idsede = " & rs.Fields("idsede").Value
                If Not IsNothing.IsNt(rs.Fields("iddipendenza").Value) Then
                    k = k & " or valuteloco.idsede = " & rs.Fields("iddipendenza").Value
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            StringaSedeValutaLoco = k
        End If


    End Function
    ''' <summary>
    ''' Returns a single piece ' or idsede = &lt;principal&gt;' naming the IdSedePrincipale of
    ''' Id_sede's area row, or an empty string when Id_sede has no row.
    ''' </summary>
    Public Function StringaSedePrincipale() As String
        Dim rs As Recordset
        StringaSedePrincipale = ""
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSedePrincipale, IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' The buffer is cleared before the EOF check, so after an unmatched call
        ' ApriDbSede.Stringa is empty as well.
        ApriDbSede.Stringa = ""
        If rs.EOF Then
            rs.Close()
            Exit Function
        Else
            ' A row with IdSedePrincipale 4 gives ' or idsede = 4'.
            ApriDbSede.Stringa = ApriDbSede.Stringa & " or idsede = " & rs.Fields("IdSedePrincipale").Value
            rs.Close()
            StringaSedePrincipale = ApriDbSede.Stringa
        End If


    End Function
    ''' <summary>
    ''' Area-based ' or ContiDipendenze.idsede = &lt;id&gt;' list for every member of Id_sede's area
    ''' and each of their dependencies.
    ''' </summary>
    Public Function StringaContiSede() As String
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaContiSede = ""
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo, IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenza
            rs.Close()
        Else
            C_AreaGeografica = 0
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            ApriDbSede.Stringa = "SELECT     "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdSede,"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze.IdDipendenza"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " FROM        "
            ApriDbSede.Stringa = ApriDbSede.Stringa & "  AreeGeografiche "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " INNER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " elencosedi ON AreeGeografiche.IdSede = elencosedi.IdSede "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " LEFT OUTER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze ON elencosedi.IdSede = ElencoSediDipendenze.IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdAreaGeo =" & C_AreaGeografica
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ORDER BY AreeGeografiche.Descrizione, AreeGeografiche.IdSede"
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ApriDbSede.Stringa = ""
            Do While Not rs.EOF
                ApriDbSede.Stringa = ApriDbSede.Stringa & " or ContiDipendenze.idsede = " & rs.Fields("idsede").Value
                If Not IsNothing.IsNt(rs.Fields("iddipendenza").Value) Then
                    ApriDbSede.Stringa = ApriDbSede.Stringa & " or contidipendenze.idsede = " & rs.Fields("iddipendenza").Value
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            StringaContiSede = ApriDbSede.Stringa
        End If


    End Function
    ''' <summary>
    ''' Lists ' or idsedeamm = &lt;id&gt;' for every AreeGeografiche row in Id_sede's area, with no
    ''' dependencies and no elencosedi join.
    ''' </summary>
    Public Function StringaSedeCompetenzaAmmin() As String
        'come sotto ma idsede ameministratva
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaSedeCompetenzaAmmin = ""
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & "  IdAreaGeo, IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenza
            rs.Close()
        Else
            C_AreaGeografica = 0
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            ApriDbSede.Stringa = ""
            ApriDbSede.Stringa = "Select "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo, IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            ' Reading AreeGeografiche alone keeps area members that lack elencosedi rows, unlike
            ' the joined queries elsewhere.
            ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo =" & C_AreaGeografica
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ApriDbSede.Stringa = ""
            Do While Not rs.EOF
                ApriDbSede.Stringa = ApriDbSede.Stringa & " or idsedeamm = " & rs.Fields("idsede").Value
                rs.MoveNext()
            Loop
            rs.Close()
            StringaSedeCompetenzaAmmin = ApriDbSede.Stringa
        End If


    End Function
    ''' <summary>
    ''' Same area list as StringaSedeCompetenzaAmmin, but each piece tests idsedecompetenza.
    ''' </summary>
    Public Function StringaSedeCompe() As String
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaSedeCompe = ""
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & "  IdAreaGeo, IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        'giu 42 questa select serve a dirci se la sede e principale o dipendenza
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenza
            rs.Close()
        Else
            C_AreaGeografica = 0
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            ApriDbSede.Stringa = ""
            ApriDbSede.Stringa = "Select "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo, IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            'contrario ritorna le dipendenze
            ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo =" & C_AreaGeografica
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ApriDbSede.Stringa = ""
            Do While Not rs.EOF
                ' Area members 2 and 5 yield ' or idsedecompetenza = 2 or idsedecompetenza = 5'.
                ApriDbSede.Stringa = ApriDbSede.Stringa & " or idsedecompetenza = " & rs.Fields("idsede").Value
                rs.MoveNext()
            Loop
            rs.Close()
            StringaSedeCompe = ApriDbSede.Stringa
        End If


    End Function

    ''' <summary>
    ''' Subject to F_Coordinamento, lists ' or partitadoppia.idsedecompetenza = &lt;id&gt;' for the
    ''' members of Id_sede's area and their dependencies.
    ''' </summary>
    Public Function StringaCompArea() As String
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaCompArea = ""
        If Not F_Coordinamento(Id_sede) Then Exit Function
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & "  IdAreaGeo, IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        'giu 42 questa select serve a dirci se la sede e principale o dipendenza
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenza
            rs.Close()
        Else
            C_AreaGeografica = 0
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            ApriDbSede.Stringa = ""
            ApriDbSede.Stringa = "Select "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo, IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            'contrario ritorna le dipendenze
            ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo =" & C_AreaGeografica
            ' Assigning afresh replaces the plain area query put together just above, so only this
            ' joined query is opened.
            ApriDbSede.Stringa = "SELECT     "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdSede,"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze.IdDipendenza"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " FROM        "
            ApriDbSede.Stringa = ApriDbSede.Stringa & "  AreeGeografiche "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " INNER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " elencosedi ON AreeGeografiche.IdSede = elencosedi.IdSede "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " LEFT OUTER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze ON elencosedi.IdSede = ElencoSediDipendenze.IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdAreaGeo =" & C_AreaGeografica
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ORDER BY AreeGeografiche.Descrizione, AreeGeografiche.IdSede"
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ApriDbSede.Stringa = ""
            Do While Not rs.EOF
                ApriDbSede.Stringa = ApriDbSede.Stringa & " or partitadoppia.idsedecompetenza = " & rs.Fields("idsede").Value
                If Not IsNothing.IsNt(rs.Fields("iddipendenza").Value) Then
                    ApriDbSede.Stringa = ApriDbSede.Stringa & " or partitadoppia.idsedecompetenza = " & rs.Fields("iddipendenza").Value
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            StringaCompArea = ApriDbSede.Stringa
        End If
    End Function
    ''' <summary>
    ''' Same list as StringaCompArea without the F_Coordinamento gate, so any sede with an area row
    ''' gets it.
    ''' </summary>
    Public Function StringaSedeCompetenza() As String
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaSedeCompetenza = ""
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & "  IdAreaGeo, IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        'giu 42 questa select serve a dirci se la sede e principale o dipendenza
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenza
            rs.Close()
        Else
            C_AreaGeografica = 0
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            ApriDbSede.Stringa = "SELECT     "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdSede,"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze.IdDipendenza"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " FROM        "
            ApriDbSede.Stringa = ApriDbSede.Stringa & "  AreeGeografiche "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " INNER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " elencosedi ON AreeGeografiche.IdSede = elencosedi.IdSede "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " LEFT OUTER JOIN"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ElencoSediDipendenze ON elencosedi.IdSede = ElencoSediDipendenze.IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche.IdAreaGeo =" & C_AreaGeografica
            ApriDbSede.Stringa = ApriDbSede.Stringa & " ORDER BY AreeGeografiche.Descrizione, AreeGeografiche.IdSede"
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ApriDbSede.Stringa = ""
            Do While Not rs.EOF
                ApriDbSede.Stringa = ApriDbSede.Stringa & " or partitadoppia.idsedecompetenza = " & rs.Fields("idsede").Value
                If Not IsNothing.IsNt(rs.Fields("iddipendenza").Value) Then
                    ApriDbSede.Stringa = ApriDbSede.Stringa & " or partitadoppia.idsedecompetenza = " & rs.Fields("iddipendenza").Value
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            StringaSedeCompetenza = ApriDbSede.Stringa
        End If


    End Function
    ''' <summary>
    ''' Builds ' and not idsedecompetenza = &lt;id&gt;' for every member of Id_sede's area, to be
    ''' appended after an existing condition.
    ''' </summary>
    Public Function StringaSedeCompetenzaDiverso() As String
        'estraiamo le sedi di una area geografica DIVERSE da quella in competenza

        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaSedeCompetenzaDiverso = ""
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & "  IdAreaGeo, IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenza
            rs.Close()
        Else
            C_AreaGeografica = 0
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()

            ApriDbSede.Stringa = ""
            ApriDbSede.Stringa = "Select "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo, IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo =" & C_AreaGeografica
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ApriDbSede.Stringa = ""
            Do While Not rs.EOF
                ' Members 2 and 5 give ' and not idsedecompetenza = 2 and not idsedecompetenza =
                ' 5'; an empty area yields an empty string that excludes nothing.
                ApriDbSede.Stringa = ApriDbSede.Stringa & " and not idsedecompetenza = " & rs.Fields("idsede").Value
                rs.MoveNext()
            Loop
            rs.Close()
            StringaSedeCompetenzaDiverso = ApriDbSede.Stringa
        End If

    End Function
    ''' <summary>
    ''' Lists ' or idsedelocale = &lt;id&gt;' for every AreeGeografiche row of Id_sede's area,
    ''' without dependencies; empty when Id_sede has no area row.
    ''' </summary>
    Public Function StringaLocaleSede() As String
        Dim rs As Recordset
        Dim C_AreaGeografica As Integer
        StringaLocaleSede = ""
        ApriDbSede.Stringa = "Select "
        ApriDbSede.Stringa = ApriDbSede.Stringa & "  IdAreaGeo, IdSede"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
        ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
        ApriDbSede.Stringa = ApriDbSede.Stringa & " IdSede =" & Id_sede
        rs = New Recordset
        rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            'forse la sede manipolata è una dipendenza
            rs.Close()
        Else
            C_AreaGeografica = 0
            C_AreaGeografica = rs.Fields("IdAreaGeo").Value
            rs.Close()
            'ora tutte le sedi e dipendenze n a area geg
            ApriDbSede.Stringa = ""
            ApriDbSede.Stringa = "Select "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo, IdSede"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " from "
            ApriDbSede.Stringa = ApriDbSede.Stringa & " AreeGeografiche"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " where"
            ApriDbSede.Stringa = ApriDbSede.Stringa & " IdAreaGeo =" & C_AreaGeografica
            rs.Open(ApriDbSede.Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ApriDbSede.Stringa = ""
            Do While Not rs.EOF
                ' Each member adds one test, e.g. area members 3 and 4 give ' or idsedelocale = 3
                ' or idsedelocale = 4'.
                ApriDbSede.Stringa = ApriDbSede.Stringa & " or idsedelocale = " & rs.Fields("idsede").Value
                rs.MoveNext()
            Loop
            rs.Close()
            StringaLocaleSede = ApriDbSede.Stringa
        End If


    End Function

End Module
