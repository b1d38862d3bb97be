' Builds SQL text for cash-flow and expense-detail reports; one builder also saves its query as a
' view. StringaFlow reads the Flussi table suffixed with NomePc. The two detail builders read the
' accounting table named by NomeContabilità. They filter it by date range, seat or coordinating
' seat, project, budget area and donor, and drop transactions that touch project-closing accounts.
' The module fields carry state between calls: StringaFlow stores its flags in BitSede and
' BitProject, and StringaQueryDettaglioOneri reads BitSede rather than its own XBitSede argument.
' So that query's joins depend on the last StringaFlow call, with False before any call.
Partial Module FlussiBilanci
    Private DataInizio As Date
    Private DataFine As Date
    ''' <summary>
    ''' Every StringaFlow call overwrites these flags, and StringaQueryDettaglioOneri reads BitSede
    ''' later, so the order of those two calls changes the second query.
    ''' </summary>
    Private BitSede As Boolean
    Private BitProject As Boolean
    Private BCurr As Boolean
    Private BField As Boolean
    ''' <summary>
    ''' StringaQueryDettaglioOneriEuro sets the C_ fields from its X_ arguments on entry, reads them
    ''' back while building its filters, and leaves the last call's values in place.
    ''' </summary>
    Private C_sede As Double
    Private C_Coord As Double
    Private C_Progetto As Double
    Private C_Donor As String
#Region "flussi per BVerifica Andamento" 'Creato il  2014-05-05
    ''' <summary>
    ''' Returns a SELECT over the NomePc-suffixed Flussi table, limited to rows whose Dove equals
    ''' the argument and ordered by budget item. For example, Dove = 2 with XBitSede True and
    ''' XBitProject False adds the Comp and Field columns and the two elencosedi joins, and ends
    ''' with WHERE FL.Dove = 2.
    ''' </summary>
    Public Function StringaFlow(Dove As Integer, XBitSede As Boolean, XBitProject As Boolean) As String
        ' These go into module fields rather than locals, so a later StringaQueryDettaglioOneri
        ' sees the same BitSede.
        BitSede = XBitSede
        BitProject = XBitProject
        StringaFlow = "SELECT "
        StringaFlow = StringaFlow & vbCrLf & " FL.Gruppo"
        StringaFlow = StringaFlow & vbCrLf & " , FL.Cosa"
        StringaFlow = StringaFlow & vbCrLf & " , FL.IdGruppi"
        StringaFlow = StringaFlow & vbCrLf & " , G.BudgetItem"
        StringaFlow = StringaFlow & vbCrLf & " , G.Dettagli"
        StringaFlow = StringaFlow & vbCrLf & " , FL.Incassi"
        StringaFlow = StringaFlow & vbCrLf & " , FL.Pagamenti"
        StringaFlow = StringaFlow & vbCrLf & " , FL.Saldo"
        ' Aliases C and F exist only through the joins added under the same flag further down, so
        ' these two If blocks must stay paired or the query names an unknown alias.
        If BitSede = True Then
            StringaFlow = StringaFlow & vbCrLf & " , C.Città as Comp"
            StringaFlow = StringaFlow & vbCrLf & " , F.Città AS Field"
        End If
        ' PR is joined only in the matching BitProject block below; the two must change together.
        If BitProject = True Then
            StringaFlow = StringaFlow & vbCrLf & " , PR.TitoloBreve"
        End If
        StringaFlow = StringaFlow & vbCrLf & " , FL.BudgetItemCP"
        StringaFlow = StringaFlow & vbCrLf & " , FL.dettagliCP"
        StringaFlow = StringaFlow & vbCrLf & " , FL.IncassiCP"
        StringaFlow = StringaFlow & vbCrLf & " , FL.PagamentiCP"

        StringaFlow = StringaFlow & vbCrLf & " FROM         "
        StringaFlow = StringaFlow & vbCrLf & " Flussi" & NomePc & " AS FL "
        StringaFlow = StringaFlow & vbCrLf & " INNER Join gruppicoge AS G ON FL.IdGruppo = G.IDGruppo "


        If BitSede = True Then
            ' LEFT joins keep flow rows whose seat ids have no match in elencosedi; those rows
            ' show Null cities.
            StringaFlow = StringaFlow & vbCrLf & " LEFT OUTER JOIN elencosedi AS C ON FL.idsedecompetenza = C.IdSede "
            StringaFlow = StringaFlow & vbCrLf & " LEFT OUTER JOIN elencosedi AS F ON FL.idsedeamm = F.IdSede "
        End If

        If BitProject = True Then
            StringaFlow = StringaFlow & vbCrLf & " LEFT OUTER JOIN progetti AS PR ON FL.idprogettorendiconto = PR.ID"
        End If


        ' Dove is an Integer, so concatenating it adds only digits to the text.
        StringaFlow = StringaFlow & vbCrLf & " WHERE FL.Dove = " & Dove
        StringaFlow = StringaFlow & vbCrLf & " ORDER BY "

        StringaFlow = StringaFlow & vbCrLf & " G.BudgetItem"

    End Function
#End Region

#Region "Dettaglio Oneri Euro"
    ''' <summary>
    ''' Builds, without running it, the detail query of expense lines with local and euro amounts,
    ''' one row per accounting line. Filters apply in this order: date range, seat or coordinating
    ''' seat, Escluso, project, budget area, donor, and last the exclusion of closed transactions.
    ''' </summary>
    Public Function StringaQueryDettaglioOneriEuro(XDataInizio As Date, XDataFine As Date, xCurr As Boolean, XField As Boolean, XBitSede As Boolean, XBitProject As Boolean, X_sede As Double, X_Coord As Double, X_Progetto As Double, X_Donor As String) As String
        ' The filters are copied into module fields first, and every test below reads the fields,
        ' not the arguments.
        C_sede = X_sede
        C_Coord = X_Coord
        C_Progetto = X_Progetto
        C_Donor = X_Donor
        sql = " SELECT     "
        sql = sql & vbCrLf & " ESF.Città "                      'Sede amministrativa
        sql = sql & vbCrLf & ", PR.TitoloBreve "                  'Nome Progetto di Rendiconto
        sql = sql & vbCrLf & ",  P.Datatransazione "              'Data della conversione
        sql = sql & vbCrLf & ",  P.Datafattura "
        sql = sql & vbCrLf & ",  P.numerotransazione "
        sql = sql & vbCrLf & ", ES.Città "                      'Nazione della Sede di Raccolta Fondi
        sql = sql & vbCrLf & ", G.BudgetItem "                    'budget item
        sql = sql & vbCrLf & ", G.Dettagli "                    'dettaglio
        sql = sql & vbCrLf & ",  P.Description "              'Descrizione del movimento
        sql = sql & vbCrLf & ", V.descrizione"
        sql = sql & vbCrLf & ",  P.importodepositi  "          'campo per importare IMPORTO in valuta locale
        sql = sql & vbCrLf & ",  P.importoprelievi  "           'campo per importare IMPORTO in valuta locale
        sql = sql & vbCrLf & ",  P.eurodepositi  "
        sql = sql & vbCrLf & ",  P.europrelievi "
        sql = sql & vbCrLf & ", C.ContoReport" 'conto
        sql = sql & vbCrLf & ", C.NomeConto"
        sql = sql & vbCrLf & ", ESC.Città "

        sql = sql + vbCrLf & " FROM " & NomeContabilità & " AS P  "
        sql = sql & vbCrLf & " INNER JOIN  gruppicoge AS G ON G.IDGruppo =  P.idgruppo"
        sql = sql & vbCrLf & " INNER JOIN  progetti PR  ON PR.id =  P.idprogettorendiconto"
        sql = sql & vbCrLf & " INNER JOIN  Valute V  ON V.id =  P.idValuta"
        sql = sql & vbCrLf & " INNER JOIN  ElencoSedi AS ES  ON Es.idsede =  P.idSede"
        sql = sql & vbCrLf & " INNER JOIN  ElencoSedi AS ESC  ON Esc.idsede  =  P.idsedeCompetenza"
        sql = sql & vbCrLf & " INNER JOIN  ElencoSedi AS ESF  ON EsF.idSede  =  P.idsedeamm"
        sql = sql & vbCrLf & " INNER JOIN  conti AS C  ON C.idconto  =  P.idconto"
        ' AreeGeografiche is joined only when no seat is given but a coordinating seat is, because
        ' only that case's filter reads AreeGeografiche.IdSedePrincipale. The LEFT join keeps
        ' lines whose seat has no area row.
        If IsNt(C_sede) = True And IsNt(C_Coord) = False Then
            sql = sql & vbCrLf & " LEFT JOIN  AreeGeografiche  ON P.IdSedeCompetenza =  AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE     "
        ' BETWEEN includes both bounds; StringaData turns each date into SQL text.
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN " & vbCrLf & "  " & StringaData(XDataInizio) 'approssimazione
        sql = sql & vbCrLf & " AND " & vbCrLf & " " & StringaData(XDataFine)
        sql = sql & vbCrLf & " )"
        ' The seat filter takes precedence: when both C_sede and C_Coord are set, only C_sede is
        ' applied.
        If IsNt(C_sede) = False Then
            ' With Escluso and C_sede = 5, a line with competence seat 5 administered by seat 1 is
            ' dropped. A line with competence 5 and administrative seat 3 is kept, and so is any
            ' line administered by 5.
            If IsNt(C_sede) = False And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_sede & ")"
                sql = sql & vbCrLf & "   )"
            Else
                ' Without Escluso, a line matches when the seat is either its competence seat or
                ' its administrative seat.
                If IsNt(C_sede) = False Then
                    sql = sql & vbCrLf & " AND"
                    sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR  P.idsedeamm= " & C_sede & "   )"
                End If
            End If
        ElseIf IsNt(C_Coord) = False Then
            ' A line matches when the coordinator is its competence seat, is the main seat of its
            ' competence seat's area, or is its administrative seat.
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sql = sql & vbCrLf & "  Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
            sql = sql & vbCrLf & "   )"
        End If
        ' Escluso also keeps only lines with loco = 1, on top of the seat test above.
        If Escluso = True Then
            sql = sql & vbCrLf & " AND (P.loco = 1)"
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If
        ' A correlated EXISTS limits lines to projects listed under Id_Area in AreaBilProgetti, so
        ' a project listed twice does not duplicate lines.
        If IsNt(Id_Area) = False Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area 'Filtro x area di bilancio
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If

        ' The donor is matched with LIKE, so % and _ in C_Donor act as wildcards. Doubling single
        ' quotes keeps the text inside the literal. Alias PR1 keeps the subquery apart from the
        ' outer PR.
        If IsNt(C_Donor) = False Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR1 inner join finanziatore FN on PR1.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR1.id=  P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If
        ' This drops every line of a transaction, meaning the same NumeroTransazione and idsede,
        ' when any of its lines is posted to either closing account. The closing entry and its
        ' counterpart lines therefore both stay out.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP() 'chiusure progetto per tutti i progetti
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE() 'chiusure progetto per tutti i progetti
        sql = sql & vbCrLf & " )))  "

        ' Rows are sorted by administrative seat city, project, transaction date, invoice date and
        ' transaction number.
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " ESF.Città "               'Sede amministrativa
        sql = sql & vbCrLf & ", PR.TitoloBreve "                  'Nome Progetto di Rendiconto
        sql = sql & vbCrLf & ",  P.Datatransazione "              'Data della conversione
        sql = sql & vbCrLf & ",  P.Datafattura "
        sql = sql & vbCrLf & ",  P.numerotransazione "

        StringaQueryDettaglioOneriEuro = sql


    End Function
#End Region


#Region "dettaglio oneri A Campione"
    ''' <summary>
    ''' Builds the sampled expense-detail query with donor, branch and local Incassi/Pagamenti
    ''' columns, then replaces the view EstraiMastri suffixed with NomePc with it and returns the
    ''' SQL text. It reads its X_ arguments directly and leaves the C_ fields untouched.
    ''' </summary>
    Public Function StringaQueryDettaglioOneri(XDataInizio As Date, XDataFine As Date, xCurr As Boolean, XField As Boolean, XBitSede As Boolean, XBitProject As Boolean, X_sede As Double, X_Coord As Double, X_Progetto As Double, X_Donor As String) As String

        ' TOP 100 percent keeps the ORDER BY legal once the text becomes a view body, since SQL
        ' Server rejects ORDER BY in a view without TOP.
        sql = " SELECT    TOP 100 percent "
        sql = sql & vbCrLf & " F.Finanziatore AS Donor "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        sql = sql & vbCrLf & ",  P.Datatransazione "              'Data della conversione
        sql = sql & vbCrLf & ",  P.Datafattura "
        sql = sql & vbCrLf & ",  P.numerotransazione "
        sql = sql & vbCrLf & ", ES.Città as Branch "                      'Nazione della Sede di Raccolta Fondi
        sql = sql & vbCrLf & ",  P.Description "              'Descrizione del movimento
        sql = sql & vbCrLf & ", V.descrizione"
        sql = sql & vbCrLf & ",  P.importodepositi  "          'campo per importare IMPORTO in valuta locale
        sql = sql & vbCrLf & ",  P.importoprelievi  "           'campo per importare IMPORTO in valuta locale
        sql = sql & vbCrLf & ",  P.eurodepositi  "
        sql = sql & vbCrLf & ",  P.europrelievi "
        sql = sql & vbCrLf & ",  P.DareBLoco  AS Incassi "
        sql = sql & vbCrLf & ",  P.AvereBLoco  AS Pagamenti "
        sql = sql & vbCrLf & ", PR.TitoloBreve "                  'Nome Progetto di Rendiconto
        sql = sql & vbCrLf & ", C.ContoReport" 'conto
        sql = sql & vbCrLf & ", C.NomeConto"
        sql = sql & vbCrLf & ", ESF.Città as Field"
        sql = sql & vbCrLf & ", ESC.Città as Comp "

        sql = sql + vbCrLf & " FROM " & NomeContabilità & " AS P  "
        sql = sql & vbCrLf & " INNER JOIN  gruppicoge AS G ON G.IDGruppo =  P.idgruppo"
        sql = sql & vbCrLf & " INNER JOIN  progetti PR  ON PR.id =  P.idprogettorendiconto"
        sql = sql & vbCrLf & " INNER JOIN  Valute V  ON V.id =  P.idValuta"
        sql = sql & vbCrLf & " INNER JOIN  ElencoSedi AS ES  ON Es.idsede =  P.idSede"
        sql = sql & vbCrLf & " INNER JOIN  ElencoSedi AS ESC  ON Esc.idsede  =  P.idsedeCompetenza"
        sql = sql & vbCrLf & " INNER JOIN  ElencoSedi AS ESF  ON EsF.idSede  =  P.idsedeamm"
        sql = sql & vbCrLf & " INNER JOIN  conti AS C  ON C.idconto  =  P.idconto"
        ' This inner join drops lines whose project has no matching finanziatore row.
        sql = sql & vbCrLf & " INNER JOIN  finanziatore  AS F  ON F.idFinanziatore  = PR.idFinanziatore"
        ' The join is added when BitSede from the last StringaFlow call is True, or when only a
        ' coordinating seat is given, which the coordinator filter below needs.
        If BitSede = True Or (IsNt(X_sede) = True And IsNt(X_Coord) = False) Then
            sql = sql & vbCrLf & " LEFT JOIN  AreeGeografiche  ON P.IdSedeCompetenza =  AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN " & StringaData(XDataInizio) & " AND " & StringaData(XDataFine) & " )"

        ' Same precedence as the euro query: when X_sede is set, X_Coord is ignored.
        If IsNt(X_sede) = False Then
            If IsNt(X_sede) = False And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & X_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & X_sede & ")"
                sql = sql & vbCrLf & "   )"
            Else
                If IsNt(X_sede) = False Then
                    sql = sql & vbCrLf & " AND"
                    sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & X_sede & " OR  P.idsedeamm= " & X_sede & "   )"
                End If
            End If
        Else
            If IsNt(X_Coord) = False Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & X_Coord
                sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & X_Coord
                sql = sql & vbCrLf & "  Or "
                sql = sql & vbCrLf & " P.idsedeamm= " & X_Coord
                sql = sql & vbCrLf & "   )"
            End If
        End If
        If Escluso = True Then
            sql = sql & vbCrLf & " AND (P.loco = 1)"
        End If
        If IsNt(X_Progetto) = False Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & X_Progetto
            sql = sql & vbCrLf & "   )"
        End If
        If IsNt(Id_Area) = False Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area 'Filtro x area di bilancio
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If

        ' Inside this subquery, PR names the subquery's own progetti row and hides the outer PR.
        ' The link to the outer line goes only through P.idprogettorendiconto.
        If IsNt(X_Donor) = False Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(X_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If
        ' Same exclusion as the euro query: whole transactions that touch either closing account
        ' are left out.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP() 'chiusure progetto per tutti i progetti
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE() 'chiusure progetto per tutti i progetti
        sql = sql & vbCrLf & " )))  "

        sql = sql & vbCrLf & " Order BY "
        ' Donor is the select alias of F.Finanziatore, which ORDER BY may name.
        sql = sql & vbCrLf & " Donor "
        sql = sql & vbCrLf & ", PR.TitoloBreve "
        sql = sql & vbCrLf & ",  P.Datatransazione "              'Data della conversione
        sql = sql & vbCrLf & ",  P.Datafattura "
        sql = sql & vbCrLf & ",  P.numerotransazione "
        ' The return value is set before the view is touched, so the caller gets the text even if
        ' creating the view fails.
        StringaQueryDettaglioOneri = sql

        ' The view may not exist yet, so errors from the DROP are ignored and the CREATE still
        ' runs.
        On Error Resume Next

        Dim SqlS As String
        SqlS = "DROP VIEW EstraiMastri" & NomePc
        cn.Execute(SqlS)

        On Error GoTo errore

        ' The CREATE wraps the built query in parentheses and runs it on cn.
        SqlS = "CREATE VIEW EstraiMastri" & NomePc & " as ("
        SqlS = SqlS & sql
        SqlS = SqlS & ")"
        cn.Execute(SqlS)
        Exit Function
errore:
        ' On failure the message is shown and the SQL passed to SalvaInTxtComando. Resume Next
        ' then continues after the failing statement, which reaches Exit Function.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Function
#End Region
End Module
