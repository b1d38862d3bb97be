' Computes summed ledger amounts for one project (C_Progetto), each as a Double. Every function
' returns 0 at once when the project is empty. Otherwise it builds a SQL statement by string
' concatenation, opens it read-only and reads a single summed column. Most sum DareRendiconto
' minus AvereRendiconto, and the transfer functions sum the reverse sign. Filters often look at
' other rows of the same transaction, matched on NumeroTransazione and IdSede. The functions share
' the table name NomeContabilità, the flag S_Unione with its extra conditions, and (for most) the
' module-level text Ssql; any query error shows a message box and execution resumes.
Partial Module StampaRicevuta
    ''' <summary>
    ''' Sums Dare minus Avere over rows tied to the project through idprogetto. A row counts only
    ''' when its transaction also holds one of three rows: a row of a contact with Idstato above 1,
    ''' a row on a mastro 3 account of group pattern C.IV.%.2, or a row with idsedeamm above 1 on a
    ''' mastro 4 account.
    ''' </summary>
    Function F_SpesoLoco(ByRef C_Progetto As Double, _
                         Optional ByRef Anno As Integer = 0) As Double
        F_SpesoLoco = 0
        ' An empty project returns 0 without touching the database.
        If IsNothing.IsNt(C_Progetto) Then Exit Function
        Dim KsSql As String
        With rc
            KsSql = "SELECT "
            KsSql = KsSql & vbCrLf & "   SUM(C.DareRendiconto-C.AvereRendiconto) "
            KsSql = KsSql & vbCrLf & "  AS Totale "
            ' NomeContabilità is pasted in as the table name unchanged; unlike F_PagatoSede, this
            ' function does not fill it in when empty.
            KsSql = KsSql & " from " & NomeContabilità & " C "
            KsSql = KsSql & vbCrLf & " where"
            KsSql = KsSql & vbCrLf & " ("
            KsSql = KsSql & " idprogetto = " & C_Progetto
            ' Stringa_UnioneP lands inside the same parentheses, right after the project test, so
            ' its text has to continue that condition. This function and F_Ripartito pair it with
            ' idprogetto, while the others pair Stringa_Unione with idprogettorendiconto.
            If S_Unione Then
                KsSql = KsSql & Stringa_UnioneP
            End If
            KsSql = KsSql & vbCrLf & " )"

            ' The year filter is added only when IsNothing.IsNt reports Anno as set; Anno defaults
            ' to 0 when the caller omits it.
            If Not IsNothing.IsNt(Anno) Then
                KsSql = KsSql & vbCrLf & " and "
                KsSql = KsSql & vbCrLf & " year(C.DataTransazione)"
                KsSql = KsSql & vbCrLf & " <"
                ' & binds looser than +, so Anno + 1 is computed first. For Anno = N the text
                ' reads year(C.DataTransazione) < N+1, which keeps every year up to and including
                ' N, not N alone.
                KsSql = KsSql & Anno + 1
            End If
            ' The three EXISTS tests sit inside one parenthesis joined by OR, so a transaction
            ' qualifies if any one holds. Each subquery is tied to the outer row by
            ' NumeroTransazione and IdSede.
            KsSql = KsSql & vbCrLf & "  and ( "
            KsSql = KsSql & vbCrLf & "  exists "
            KsSql = KsSql & vbCrLf & "  ("
            KsSql = KsSql & "   select D.idcontatto from " & " " & NomeContabilità & " D " & " "
            KsSql = KsSql & vbCrLf & "   inner join contatti on contatti.idcontatto=D.idcontatto   "
            KsSql = KsSql & vbCrLf & "  where D.numerotransazione =C.NumeroTransazione"
            KsSql = KsSql & vbCrLf & "  and D.idsede =C.IdSede"
            KsSql = KsSql & vbCrLf & " and "
            KsSql = KsSql & vbCrLf & " (contatti.Idstato > 1 )"
            KsSql = KsSql & vbCrLf & "  )     "
            KsSql = KsSql & vbCrLf & "  or  exists "
            KsSql = KsSql & vbCrLf & "  ("
            KsSql = KsSql & "   select D.idconto from " & " " & NomeContabilità & " D " & " "
            KsSql = KsSql & vbCrLf & "   inner join conti on conti.idconto=D.idconto   "
            KsSql = KsSql & vbCrLf & "  where D.numerotransazione =C.NumeroTransazione"
            KsSql = KsSql & vbCrLf & "  and D.idsede =C.IdSede"
            KsSql = KsSql & vbCrLf & " and "
            KsSql = KsSql & vbCrLf & " (conti.IdGruppi like N'C.IV.%.2' and conti.IDMastro = 3)"
            KsSql = KsSql & vbCrLf & "  )     "
            KsSql = KsSql & vbCrLf & "  or  exists "
            KsSql = KsSql & vbCrLf & "  ("
            ' The third branch needs a row of the transaction that carries idsedeamm above 1 and
            ' is posted to a mastro 4 account.
            KsSql = KsSql & "   select idsedeamm from " & " " & NomeContabilità & " D" & " "
            KsSql = KsSql & vbCrLf & "   inner join conti on conti.idconto=D.idconto   "
            KsSql = KsSql & vbCrLf & "  where (D.numerotransazione =C.NumeroTransazione)"
            KsSql = KsSql & vbCrLf & "  and (D.idsede =C.IdSede)"
            KsSql = KsSql & vbCrLf & " and "
            KsSql = KsSql & vbCrLf & " (idsedeamm>1)"
            KsSql = KsSql & vbCrLf & " and "
            KsSql = KsSql & vbCrLf & " (Conti.idmastro=4)"
            KsSql = KsSql & vbCrLf & "  )     "
            KsSql = KsSql & vbCrLf & "  )     "

            ' On failure the handler shows the message, and Resume Next continues after the
            ' failing statement. The function then returns what it already held, which is 0 unless
            ' a total was read.
            On Error GoTo L0
            .Open(KsSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                ' SUM over no matching rows gives one row with a null Totale, so this check, not
                ' EOF, is what keeps the result at 0 in the usual empty case.
                If Not IsNothing.IsNt(.Fields!Totale.Value) Then
                    F_SpesoLoco = .Fields!Totale.Value
                End If
            End If
            .Close()
        End With
        Exit Function
L0:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Unlike F_SpesoLoco, the contact test applies to the row itself through the join on
    ''' C.idcontatto, not to any row of its transaction. The project is matched through
    ''' idprogettorendiconto.
    ''' </summary>
    Function F_FornitoriPagatoLoco(ByRef C_Progetto As Double, _
                        Optional ByRef Anno As Integer = 0) As Double
        F_FornitoriPagatoLoco = 0
        If IsNothing.IsNt(C_Progetto) Then Exit Function

        With rc
            ' Ssql is not declared here, so the text lives in a variable shared with the other
            ' functions that use it; each call rebuilds it from the start.
            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM(C.DareRendiconto-C.AvereRendiconto) "
            Ssql = Ssql & vbCrLf & " AS Totale "
            Ssql = Ssql & " from " & NomeContabilità & " C "
            Ssql = Ssql & vbCrLf & " inner join contatti on contatti.idcontatto=C.idcontatto   "

            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                Ssql = Ssql & Stringa_Unione
            End If
            Ssql = Ssql & vbCrLf & " )"

            If Not IsNothing.IsNt(Anno) Then
                ' This year filter is an exact match (= Anno), not the cumulative < Anno + 1 of
                ' F_SpesoLoco, so the two totals cover different periods for the same Anno.
                Ssql = Ssql & "  and year(datatransazione) = " & Anno
            End If

            Ssql = Ssql & vbCrLf & "  and  "
            Ssql = Ssql & vbCrLf & " (contatti.Idstato > 1 )"
            ' The inner join drops rows with no matching contact. The EXISTS further requires the
            ' same transaction to touch a mastro 3 account of group pattern C.IV.%.2.
            Ssql = Ssql & vbCrLf & " and   exists "
            Ssql = Ssql & vbCrLf & "  ("
            Ssql = Ssql & "   select D.idconto from " & " " & NomeContabilità & " D " & " inner join conti on conti.idconto=D.idconto   "
            Ssql = Ssql & vbCrLf & "  where D.numerotransazione =C.NumeroTransazione"
            Ssql = Ssql & vbCrLf & "  and D.idsede =C.IdSede"
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " (conti.IdGruppi like N'C.IV.%.2' and conti.IDMastro = 3)"
            Ssql = Ssql & vbCrLf & "  )     "

            On Error GoTo L0
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields!Totale.Value) Then
                    F_FornitoriPagatoLoco = .Fields!Totale.Value
                End If
            End If
            .Close()
        End With
        Exit Function
L0:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Sums Dare minus Avere on project rows whose contact has idstato above 1 and whose
    ''' transaction holds another row on an account of group pattern C.IV.%.1. It reads through
    ''' rrcd0 and names the sum pagatoloco.
    ''' </summary>
    Function F_PagatoSede(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double
        F_PagatoSede = 0
        If IsNothing.IsNt(C_Progetto) Then Exit Function
        ' This writes the shared NomeContabilità, so once it runs with an empty name, later calls
        ' of the other functions also query Partitadoppia.
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        With rrcd0
            Dim KsSql As String
            KsSql = "select sum(DareRendiconto-AvereRendiconto) as pagatoloco"
            KsSql = KsSql & " from " & NomeContabilità & " C inner join contatti on C.idcontatto=contatti.idcontatto"
            KsSql = KsSql & vbCrLf & " where"
            KsSql = KsSql & vbCrLf & " ("
            KsSql = KsSql & " idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                KsSql = KsSql & Stringa_Unione
            End If
            KsSql = KsSql & vbCrLf & " )"
            KsSql = KsSql & vbCrLf & " and "
            KsSql = KsSql & vbCrLf & " contatti.idstato> 1"

            KsSql = KsSql & vbCrLf & "  and  exists "
            KsSql = KsSql & vbCrLf & "  ("
            KsSql = KsSql & "   select D.idconto from " & " " & NomeContabilità & " D " & " inner join conti on conti.idconto=D.idconto   "
            KsSql = KsSql & vbCrLf & "  where D.numerotransazione =C.NumeroTransazione"
            KsSql = KsSql & vbCrLf & "  and D.idsede =C.IdSede"
            KsSql = KsSql & vbCrLf & " and "
            KsSql = KsSql & vbCrLf & " (conti.IdGruppi like N'C.IV.%.1')"

            KsSql = KsSql & vbCrLf & " and not "
            ' Leaving out the outer row itself (same idtransazione) means a row on a C.IV.%.1
            ' account cannot qualify by itself. Another row of the transaction has to supply the
            ' match.
            KsSql = KsSql & vbCrLf & " (d.idtransazione=c.idtransazione)"

            KsSql = KsSql & vbCrLf & "  )     "

            ' This is appended after the EXISTS has closed, so the cumulative limit year < Anno +
            ' 1 applies to the outer row C, not to the subquery.
            If Not IsNothing.IsNt(Anno) Then
                KsSql = KsSql & vbCrLf & " and "
                KsSql = KsSql & vbCrLf & " year(C.Datatransazione)"
                KsSql = KsSql & vbCrLf & " <"
                KsSql = KsSql & Anno + 1
            End If

            ' Of these three handler settings only the last, On Error GoTo L1, is in force when
            ' the query opens; on the normal path execution simply passes the label L0.
            On Error Resume Next
            On Error GoTo L0
            F_PagatoSede = 0
L0:
            On Error GoTo L1
            .Open(KsSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not rrcd0.EOF Then
                ' ADO looks up field names without regard to case, so PagatoLoco finds the column
                ' aliased pagatoloco.
                If Not IsNothing.IsNt(.Fields!PagatoLoco.Value) Then
                    F_PagatoSede = .Fields!PagatoLoco.Value
                End If
            End If
            .Close()
        End With
        Exit Function
L1:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Sums Dare minus Avere over the rows selected by StringaRipartizioni() for the project,
    ''' matched through idprogetto like F_SpesoLoco.
    ''' </summary>
    Function F_Ripartito(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double
        F_Ripartito = 0
        If IsNothing.IsNt(C_Progetto) Then Exit Function
        With rc
            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & "   SUM(DareRendiconto-AvereRendiconto) "
            Ssql = Ssql & vbCrLf & "  as Totale"
            ' The returned text is appended straight after the alias, and the next piece begins
            ' with and. It must therefore supply the FROM clause and leave an open WHERE
            ' condition.
            Ssql = Ssql & StringaRipartizioni()
            Ssql = Ssql & vbCrLf & " and"
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogetto = " & C_Progetto
            If S_Unione Then
                Ssql = Ssql & Stringa_UnioneP
            End If
            Ssql = Ssql & vbCrLf & " )"

            If Not IsNothing.IsNt(Anno) Then
                ' The year filter here is an exact match on datatransazione, not a cumulative
                ' limit.
                Ssql = Ssql & " AND  Year(datatransazione) = " & Anno
            End If

            On Error Resume Next
            On Error GoTo L0
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields!Totale.Value) Then
                    F_Ripartito = .Fields!Totale.Value
                End If
            End If
            .Close()
        End With
        Exit Function
L0:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Uses the fixed tables PartitaDoppiaRipartizioni and partitadoppia, not NomeContabilità. It
    ''' sums allocation rows joined to their ledger transaction, skipping the transitory account. A
    ''' row counts only when its origin transaction (NumeroTransazioneOrigine, IdSedeOrigine)
    ''' touches a mastro 3 account of group pattern C.IV.%.2.
    ''' </summary>
    Public Function F_PagatoLocoRipartito(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double
        F_PagatoLocoRipartito = 0
        If IsNothing.IsNt(C_Progetto) Then Exit Function
        ' Resume Next covers the text building, including the calls into
        ' Funzioni_leggi_conto_fornitori. A statement that fails there is skipped silently,
        ' leaving its piece out, until On Error GoTo L0 takes over for the query.
        On Error Resume Next
        With rc
            Ssql = "SELECT "

            Ssql = Ssql & vbCrLf & "   SUM(DareRendiconto-AvereRendiconto) "
            Ssql = Ssql & vbCrLf & " AS Totale"
            Ssql = Ssql & vbCrLf & "  From"
            Ssql = Ssql & vbCrLf & "  PartitaDoppiaRipartizioni"
            Ssql = Ssql & vbCrLf & "  INNER JOIN partitadoppia ON PartitaDoppiaRipartizioni.NumeroTransazione = partitadoppia.NumeroTransazione AND"
            Ssql = Ssql & vbCrLf & "  PartitaDoppiaRipartizioni.idsede = partitadoppia.idsede"
            Ssql = Ssql & vbCrLf & "  Where "


            ' The account to exclude depends on F_UsaCaEconomico: F_IdContoTransitorioE when it is
            ' true, F_IdContoTransitorio otherwise.
            If Funzioni_leggi_conto_fornitori.F_UsaCaEconomico Then
                Ssql = Ssql & "  (Not (partitadoppia.idconto = " & Funzioni_leggi_conto_fornitori.F_IdContoTransitorioE & "))"
            Else
                Ssql = Ssql & "  (Not (partitadoppia.idconto = " & Funzioni_leggi_conto_fornitori.F_IdContoTransitorio & "))"
            End If

            Ssql = Ssql & vbCrLf & "  and exists "
            Ssql = Ssql & vbCrLf & "  ("
            ' Inside the subquery the name partitadoppia means the subquery's own table. Its
            ' conditions are therefore tied only to the origin columns of
            ' PartitaDoppiaRipartizioni, not to the outer partitadoppia row.
            Ssql = Ssql & vbCrLf & "   select partitadoppia.idconto from partitadoppia   inner join conti on conti.idconto=partitadoppia.idconto   "
            Ssql = Ssql & vbCrLf & "  where partitadoppia.numerotransazione =PartitaDoppiaRipartizioni.NumeroTransazioneOrigine"
            Ssql = Ssql & vbCrLf & "  and partitadoppia.idsede =PartitaDoppiaRipartizioni.IdSedeOrigine"
            Ssql = Ssql & vbCrLf & " and (     "
            Ssql = Ssql & vbCrLf & " (conti.IdGruppi like N'C.IV.%.2' and conti.IDMastro = 3)"
            Ssql = Ssql & vbCrLf & "   )     "
            Ssql = Ssql & vbCrLf & "  )     "

            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                Ssql = Ssql & Stringa_Unione
            End If
            Ssql = Ssql & vbCrLf & " )"

            If Not IsNothing.IsNt(Anno) Then
                ' The year filter is an exact match, like F_FornitoriPagatoLoco.
                Ssql = Ssql & "  and year(datatransazione) = " & Anno
            End If

            On Error GoTo L0
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields!Totale.Value) Then
                    F_PagatoLocoRipartito = .Fields!Totale.Value
                End If
            End If
            .Close()
        End With
        Exit Function
L0:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Reads totals already prepared elsewhere: it sums the Ripartito column of
    ''' EstrazioneRipartizioniAcquistatoLoco for the project.
    ''' </summary>
    Public Function F_AcquistiLocoRipartito(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double
        F_AcquistiLocoRipartito = 0
        If IsNothing.IsNt(C_Progetto) Then Exit Function
        With rc
            Ssql = "SELECT "
            Ssql = Ssql & vbCrLf & " SUM( Ripartito) as Totale from EstrazioneRipartizioniAcquistatoLoco "
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                Ssql = Ssql & Stringa_Unione
            End If
            Ssql = Ssql & vbCrLf & " )"
            If Not IsNothing.IsNt(Anno) Then
                ' The year is compared with the source's own anno column, not derived from a
                ' transaction date.
                Ssql = Ssql & "  and anno = " & Anno
            End If
            On Error GoTo L0
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields!Totale.Value) Then
                    F_AcquistiLocoRipartito = .Fields!Totale.Value
                End If
            End If
            .Close()
        End With
        Exit Function
L0:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Sums Avere minus Dare, the reverse sign of the functions above. It covers project rows
    ''' posted to the account F_ContoTransfers, optionally limited to the administrative sede C_Sede
    ''' and to a date span. The same transaction must also touch an account whose group matches
    ''' C.IV%.
    ''' </summary>
    Function F_TransfMeseField(ByRef C_Progetto As Double, _
                                         ByRef DataI As Date, _
                                         ByRef DataF As Date, _
                                 ByRef C_Sede As Double) As Double

        F_TransfMeseField = 0
        If IsNothing.IsNt(C_Progetto) Then Exit Function
        With rc
            Ssql = " SELECT "
            Ssql = Ssql & vbCrLf & "  SUM(M.AvereRendiconto - M.DareRendiconto) "
            Ssql = Ssql & vbCrLf & "  AS Totale"
            Ssql = Ssql & vbCrLf & "  FROM         " & NomeContabilità & " M"
            Ssql = Ssql & vbCrLf & " WHERE  "

            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                Ssql = Ssql & Stringa_Unione
            End If
            Ssql = Ssql & vbCrLf & " )"


            Ssql = Ssql & vbCrLf & " and ( M.idconto = " & Funzioni_leggi_conto_fornitori.F_ContoTransfers
            Ssql = Ssql & vbCrLf & " )"

            ' An empty C_Sede adds no sede filter, so rows of every idsedeamm are summed.
            If Not IsNothing.IsNt(C_Sede) Then
                Ssql = Ssql & vbCrLf & "  and "
                Ssql = Ssql & vbCrLf & "  (m.idsedeamm = " & C_Sede & ")"
            End If

            ' Both bounds must be set for the range to apply; one bound alone adds no date filter.
            ' BETWEEN includes both ends, and StringaData renders each date as SQL text.
            If Not IsNothing.IsNt(DataI) And Not IsNothing.IsNt(DataF) Then

                Ssql = Ssql & vbCrLf & "  AND (M.datatransazione between  " & ModuliUniversali.StringaData(DataI) & " and " & ModuliUniversali.StringaData(DataF) & ")"
            End If
            Ssql = Ssql & vbCrLf & " and ( EXISTS"
            Ssql = Ssql & vbCrLf & "  (SELECT  C.idconto FROM  " & NomeContabilità & " AS B "
            Ssql = Ssql & vbCrLf & "   inner join conti C on c.idconto=B.idconto"
            Ssql = Ssql & vbCrLf & "   WHERE"
            Ssql = Ssql & vbCrLf & "  (B.numerotransazione = M.numerotransazione"
            Ssql = Ssql & vbCrLf & "  and B.idsede = M.idsede)"

            ' The pattern 'C.IV%' matches the C.IV.%.1 and C.IV.%.2 groups used above and any
            ' other group starting with C.IV.
            Ssql = Ssql & vbCrLf & " and ( c.idgruppi like 'C.IV%' )"

            Ssql = Ssql & vbCrLf & " )) "

            On Error GoTo L_ERR
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields!Totale.Value) Then
                    F_TransfMeseField = .Fields!Totale.Value
                End If
            End If
            .Close()
        End With
        Exit Function
L_ERR:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Builds exactly the same query text as F_TransfMeseField from the same inputs. With equal
    ''' arguments and shared state, the two return the same total.
    ''' </summary>
    Function F_TransfMeseFieldE(ByRef C_Progetto As Double, _
                                             ByRef DataI As Date, _
                                             ByRef DataF As Date, _
                                     ByRef C_Sede As Double) As Double

        F_TransfMeseFieldE = 0
        If IsNothing.IsNt(C_Progetto) Then Exit Function
        With rc
            Ssql = " SELECT "
            Ssql = Ssql & vbCrLf & "  SUM(M.AvereRendiconto - M.DareRendiconto) "
            Ssql = Ssql & vbCrLf & "  AS Totale"
            Ssql = Ssql & vbCrLf & "  FROM         " & NomeContabilità & " M"
            Ssql = Ssql & vbCrLf & " WHERE  "

            Ssql = Ssql & vbCrLf & " ("
            Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                Ssql = Ssql & Stringa_Unione
            End If
            Ssql = Ssql & vbCrLf & " )"


            Ssql = Ssql & vbCrLf & " and ( M.idconto = " & Funzioni_leggi_conto_fornitori.F_ContoTransfers
            Ssql = Ssql & vbCrLf & " )"

            If Not IsNothing.IsNt(C_Sede) Then
                Ssql = Ssql & vbCrLf & "  and "
                Ssql = Ssql & vbCrLf & "  (m.idsedeamm = " & C_Sede & ")"
            End If

            If Not IsNothing.IsNt(DataI) And Not IsNothing.IsNt(DataF) Then

                Ssql = Ssql & vbCrLf & "  AND (M.datatransazione between  " & ModuliUniversali.StringaData(DataI) & " and " & ModuliUniversali.StringaData(DataF) & ")"
            End If
            Ssql = Ssql & vbCrLf & " and ( EXISTS"
            Ssql = Ssql & vbCrLf & "  (SELECT  C.idconto FROM  " & NomeContabilità & " AS B "
            Ssql = Ssql & vbCrLf & "   inner join conti C on c.idconto=B.idconto"
            Ssql = Ssql & vbCrLf & "   WHERE"
            Ssql = Ssql & vbCrLf & "  (B.numerotransazione = M.numerotransazione"
            Ssql = Ssql & vbCrLf & "  and B.idsede = M.idsede)"

            Ssql = Ssql & vbCrLf & " and ( c.idgruppi like 'C.IV%' )"

            Ssql = Ssql & vbCrLf & " )) "

            On Error GoTo L_ERR
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields!Totale.Value) Then
                    F_TransfMeseFieldE = .Fields!Totale.Value
                End If
            End If
            .Close()
        End With
        Exit Function
L_ERR:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Gives the same transfer total as F_TransfMeseField, but filters by year and month numbers
    ''' instead of a date span, and takes C_Sede first. It also leaves out transactions holding any
    ''' row on Id_contoChiusuraE, Id_contoChiusuraP or Id_contoApertura.
    ''' </summary>
    Function F_TransfMeseFieldRic(ByRef C_Sede As Double, _
                                             ByRef C_Progetto As Double, _
                                            ByRef Segno As String, _
        ByRef Anno As Integer, _
                                    ByRef Mese As Integer) As Double

        F_TransfMeseFieldRic = 0
        If IsNothing.IsNt(C_Progetto) Then Exit Function

        With rc
            Ssql = " SELECT "
            Ssql = Ssql & vbCrLf & "  SUM(M.AvereRendiconto - M.DareRendiconto) "
            Ssql = Ssql & vbCrLf & "  AS Totale"
            Ssql = Ssql & vbCrLf & "  FROM         " & NomeContabilità & " M"
            ' This parenthesis stays open across all the optional filters and is closed by the
            ' double parenthesis ending the EXISTS block. The NOT EXISTS that follows is ANDed
            ' outside it.
            Ssql = Ssql & vbCrLf & " WHERE  ("

            Ssql = Ssql & vbCrLf & " ( M.idconto = " & Funzioni_leggi_conto_fornitori.F_ContoTransfers
            Ssql = Ssql & vbCrLf & " )"

            ' The project test is always appended here, because an empty project has already
            ' returned 0 above.
            If Not IsNothing.IsNt(C_Progetto) Then
                Ssql = Ssql & vbCrLf & " and   "
                Ssql = Ssql & vbCrLf & " ("
                Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
                If S_Unione Then
                    Ssql = Ssql & Stringa_Unione
                End If
                Ssql = Ssql & vbCrLf & " )"

            End If

            If Not IsNothing.IsNt(C_Sede) Then
                Ssql = Ssql & vbCrLf & "  and "
                Ssql = Ssql & vbCrLf & "  (m.idsedeamm = " & C_Sede & ")"
            End If

            If Not IsNothing.IsNt(Anno) Then
                ' Segno is checked only when a year is set. After trimming it must be one of the
                ' six comparison operators, or the function returns 0 without querying. For Segno
                ' <= and Anno N the filter reads year(M.datatransazione) <= N.
                Select Case Trim(Segno)
                    Case "=", "<", ">", "<=", ">=", "<>"
                    Case Else
                        Exit Function
                End Select
                Ssql = Ssql & vbCrLf & "  AND (year(M.datatransazione) " & Segno & "  " & Anno & ")"
            End If
            ' The month filter is independent of the year: with Anno unset and Mese = 3, the March
            ' rows of every year are summed.
            If Not IsNothing.IsNt(Mese) Then
                Ssql = Ssql & vbCrLf & "  AND (month(M.datatransazione) =  " & Mese & ")"

            End If
            Ssql = Ssql & vbCrLf & " and ( EXISTS"
            Ssql = Ssql & vbCrLf & "  (SELECT  C.idconto FROM  " & NomeContabilità & " AS B "
            Ssql = Ssql & vbCrLf & "   inner join conti C on c.idconto=B.idconto"
            Ssql = Ssql & vbCrLf & "   WHERE"
            Ssql = Ssql & vbCrLf & "  (B.numerotransazione = M.numerotransazione"
            Ssql = Ssql & vbCrLf & "    and B.idsede = M.idsede)"
            Ssql = Ssql & vbCrLf & "    and ( c.idgruppi like 'C.IV%' )"
            Ssql = Ssql & vbCrLf & "      ) "
            Ssql = Ssql & vbCrLf & " )) "
            Ssql = Ssql & vbCrLf & " and     "
            ' The NOT EXISTS rejects the whole transaction when any of its rows, not just the
            ' summed one, is posted to one of the three accounts.
            Ssql = Ssql & vbCrLf & " (NOT EXISTS"
            Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
            Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
            Ssql = Ssql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
            Ssql = Ssql & " Z.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & " Z.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & " Z.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
            Ssql = Ssql & vbCrLf & " ))) "

            On Error GoTo L_ERR

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields!Totale.Value) Then
                    F_TransfMeseFieldRic = .Fields!Totale.Value
                End If
            End If
            .Close()
        End With
        Exit Function
L_ERR:
        MsgBox(Err.Description)
        Resume Next
    End Function

End Module
