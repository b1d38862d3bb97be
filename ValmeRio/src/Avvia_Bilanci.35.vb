' Builds the SQL text for two balance queries and handles the buttons and tab that produce balance
' reports on this form. Both query builders write step by step into the shared VariabiliComuni.sql
' and return its final value, so two builds must not overlap. Their filters come from form-level
' values (C_Sede, C_Coord, C_Stato, C_Progetto, Id_Area, C_Donor, Escluso) and from check boxes
' that add grouping columns. StringaQueryCPNCTab also reads the current record of rrcd1, so the
' caller must position that recordset first. Each click handler checks the date boxes, sets
' default values, fills data through a Stampa routine, calls RefreshLinks and opens an Access
' report.
Option Strict Off
Option Explicit On

Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Produces one grouped row per reclassified account by joining gruppicoge (G) to
    ''' GruppiCogeRiclCee (GC) and to the postings table named by NomeContabilità (P), then summing
    ''' six amount columns. Check8, Check5 and Check6 each add the same columns in three places
    ''' (SELECT, GROUP BY, ORDER BY), and those three places must stay identical: a grouped query
    ''' rejects any selected column that is not aggregated and not grouped.
    ''' </summary>
    Private Function StringaQueryCashFinaleTab() As String

        VariabiliComuni.sql = " SELECT     "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " G.IdGruppi, "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " GC.Conto"
        ' When Check8 is checked, the group's own id, budget item and details become extra output
        ' and grouping columns, so each result row covers one G row instead of one reclassified
        ' account line.
        Select Case Check8.CheckState
            Case CheckState.Checked
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.IDGruppo "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.BudgetItem "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.Dettagli "
            Case CheckState.Unchecked
        End Select

        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", SUM(P.Eurodepositi) AS EuroIncassi "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", SUM(P.Europrelievi) AS EuroPagamenti "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", SUM(P.ImportoDepositi) AS ValutaIncassi "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", SUM(P.ImportoPrelievi) AS ValutaPagamenti "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", SUM(P.DareBLoco) AS Incassi "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", SUM(P.AvereBLoco) AS Pagamenti "
        ' Case 1 matches CheckState.Checked, whose enum value is 1. An Indeterminate box (value 2)
        ' falls to Case Else, so its columns are not added.
        Select Case Check5.CheckState
            Case 1
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdSedeCompetenza "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdSedeAmm "
            Case Else
        End Select

        Select Case Check6.CheckState
            Case 1
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.idprogettorendiconto"
            Case Else
        End Select


        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM         "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " gruppicoge AS G "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        ' The postings table name is inserted as raw text. Each posting row joins the account
        ' group through idgruppo.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN  " & NomeContabilità & "  P ON G.IDGruppo = P.idgruppo"
        ' The AreeGeografiche join is needed by the C_Coord filter below, which tests
        ' AreeGeografiche.IdSedePrincipale. It is added whenever C_Coord is set, even when C_Sede
        ' takes priority in that filter. As an inner join it then still drops postings whose
        ' IdSedeAmm has no AreeGeografiche row.
        If IsNothing.IsNt(C_Coord) = False Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE     "
        ' BETWEEN includes both end dates. CDate raises a conversion error when a box does not
        ' hold a date, so both boxes must be valid before this runs. StringaData turns each date
        ' into the literal placed in the SQL.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (P.DataTransazione BETWEEN "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  " & StringaData(CDate(DataInizio.Text))
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " AND "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " " & StringaData(CDate(DataFine.Text))
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " )"
        ' Both branches keep only idmacro 3. With Escluso, the pattern 'C.IV%.2' also requires the
        ' code to end in ".2". For example, 'C.IV.1.2' matches and 'C.IV.1' does not. Otherwise
        ' every code starting with 'C.IV' is kept.
        If Escluso = True Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and (G.idmacro = 3) and (G.idgruppi like 'C.IV%.2') "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and (G.idmacro = 3) and (G.idgruppi like 'C.IV%') "
        End If
        ' Drops whole transactions, not only single lines. A posting is excluded when any row with
        ' the same NumeroTransazione and idsede is on one of the two accounts returned by
        ' Id_contoChiusuraP and Id_contoChiusuraE. Both ids are concatenated as text.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and (NOT EXISTS"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  WHERE"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and B.idsede = P.idsede"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and ("
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " or"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " )))  "
        ' Only one site filter applies, in priority order C_Sede, then C_Coord, then C_Stato. For
        ' example, with C_Sede = 5 and C_Coord = 2, only idsedecompetenza = 5 is tested. The
        ' C_Coord branch accepts a posting that matches on competence site, on the main site of
        ' its administrative area, or on its administrative site.
        If IsNothing.IsNt(C_Sede) = False Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and ("
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   )"
        ElseIf IsNothing.IsNt(C_Coord) = False Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and ("
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  Or "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.idsedeamm= " & C_Coord
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   )"
        ElseIf IsNothing.IsNt(C_Stato) = False Then
            ' Check7 chooses which StringheSedi helper builds the condition for alias "P". The
            ' returned fragment is appended after " and " without parentheses, so its own grouping
            ' decides how it combines with the other conditions.
            If Check7.CheckState = CheckState.Unchecked Then
                If IsNothing.IsNt(C_Stato) = False Then
                    StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                    VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and "
                    VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & StringaUtile
                End If
            Else
                If IsNothing.IsNt(C_Stato) = False Then
                    StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                    VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and "
                    VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & StringaUtile
                End If
            End If
        End If
        ' The ESoloLocoRifatta fragment is added whenever Escluso is set, whichever site branch
        ' ran above. It is concatenated with no line break, so whatever separator it needs must
        ' come from the fragment itself.
        If Escluso = True Then
            VariabiliComuni.sql = VariabiliComuni.sql & ESoloLocoRifatta(C_Sede)
        End If


        ' The project id is appended raw, so it must be a numeric value that SQL can read.
        If IsNothing.IsNt(C_Progetto) = False Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and ("
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   )"
        End If
        ' Keeps only postings whose reporting project is listed in AreaBilProgetti under the
        ' chosen area id.
        If IsNothing.IsNt(Id_Area) = False Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where IdAreaBil =" & Id_Area
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  ) "
        End If

        ' Keeps postings whose project's funder name matches C_Donor with LIKE. Single quotes are
        ' doubled first, so Fund's becomes 'Fund''s'. Any % or _ in C_Donor still acts as a
        ' wildcard.
        If Not IsNothing.IsNt(C_Donor) Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and ( EXISTS"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    WHERE"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       and ("
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   )))  "
        End If
        ' The grouping list repeats the SELECT's non-aggregated columns in the same order,
        ' including the optional blocks below.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " GROUP BY "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " G.IdGruppi, "


        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " GC.Conto"
        Select Case Check8.CheckState
            Case CheckState.Checked
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.IDGruppo "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.BudgetItem "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.Dettagli "
            Case CheckState.Unchecked
        End Select
        Select Case Check5.CheckState
            Case 1
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdSedeCompetenza "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdSedeAmm "
            Case Else
        End Select

        Select Case Check6.CheckState
            Case 1
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.idprogettorendiconto"
            Case Else
        End Select
        ' Drops groups whose net DareBLoco minus AvereBLoco is zero. For example, sums of 100 and
        ' 100 are dropped, while 100 and 40 are kept with a net of 60. If either sum is NULL, the
        ' comparison is unknown and the group is dropped too.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " HAVING  not SUM(P.DareBLoco) - SUM(P.AvereBLoco)=0 "
        ' Ordering matches the grouping, so rows come out in GC.Ordine sequence with the optional
        ' detail keys last.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Order BY "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " G.IdGruppi, "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " GC.Conto"
        Select Case Check8.CheckState
            Case CheckState.Checked
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.IDGruppo "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.BudgetItem "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", G.Dettagli "
            Case CheckState.Unchecked
        End Select
        Select Case Check5.CheckState
            Case 1
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdSedeCompetenza "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdSedeAmm "
            Case Else
        End Select

        Select Case Check6.CheckState
            Case 1
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.idprogettorendiconto"
            Case Else
        End Select
        ' Strings are immutable, so the returned value does not change when VariabiliComuni.sql is
        ' overwritten later.
        StringaQueryCashFinaleTab = VariabiliComuni.sql

    End Function
    ''' <summary>
    ''' Lists individual postings, with no grouping, for one account group taken from rrcd1's
    ''' current record. Unlike the cash query, it excludes transactions that touch any C.IV.%
    ''' account with idmastro 3, and its closing filter also excludes the opening account. Site and
    ''' project limits are copied from rrcd1 only when Check5 or Check6 is checked.
    ''' </summary>
    Private Function StringaQueryCPNCTab() As String


        VariabiliComuni.sql = " SELECT     "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.dataTransazione"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.numerotransazione"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.idsede"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdGruppo"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.idconto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.idContatto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.Description"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.ref_nr"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdValuta"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.importodepositi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.importoprelievi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.eurodepositi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.europrelievi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.DareBLoco"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.AvereBLoco"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.NumerofatturaAcquisto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.DataFattura"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.idsedecompetenza"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.idsedeamm"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.idprogettorendiconto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM         "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " gruppicoge AS G "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN  " & NomeContabilità & "  P ON G.IDGruppo = P.idgruppo"
        If IsNothing.IsNt(C_Coord) = False Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE     "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (P.DataTransazione BETWEEN "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  " & StringaData(CDate(DataInizio.Text))
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " AND "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " " & StringaData(CDate(DataFine.Text))
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " )"

        ' When Check5 is checked, the competence and administrative site values of rrcd1's current
        ' row are pasted in as literals. Those fields must exist in rrcd1, or reading them raises
        ' an error. Case 0 adds nothing. An Indeterminate box matches neither case and also adds
        ' no site limit.
        Select Case Check5.CheckState
            Case 1
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and (P.IdSedeCompetenza =" & rrcd1.Fields("idsedecompetenza").Value & ")"

                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and (P.IdSedeAmm =" & rrcd1.Fields("idsedeamm").Value & ")"

            Case 0

        End Select

        ' Same rule for the project: only a checked Check6 reads rrcd1's idprogettorendiconto and
        ' limits the rows to it.
        Select Case Check6.CheckState
            Case 1

                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and (P.idprogettorendiconto =" & rrcd1.Fields("idprogettorendiconto").Value & ")"

            Case 0

        End Select

        ' Removes every posting whose transaction (same number and idsede) has any line on a Conti
        ' account with idmastro 3 and idgruppi like 'C.IV.%'. This pattern needs a dot after "IV",
        ' so 'C.IV.1' matches but a bare 'C.IV' does not.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and (  NOT EXISTS"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "     INNER JOIN Conti C on C.idconto = B.idconto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "     WHERE"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "     B.NumeroTransazione = P.NumeroTransazione"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "     and B.idsede = P.idsede"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  and  (C.idgruppi like 'C.IV.%' and C.idmastro =3)"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  ))  "
        ' The group id from rrcd1 limits the listing to the group of the current record.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  and (P.idgruppo= " & rrcd1.Fields("IdGruppo").Value & ")"
        If IsNothing.IsNt(C_Sede) = False Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and ("
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   )"
        ElseIf IsNothing.IsNt(C_Coord) = False Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and ("
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  Or "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.idsedeamm= " & C_Coord
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   )"
        ElseIf IsNothing.IsNt(C_Stato) = False Then
            ' Here Escluso also affects the choice of helper. SediBilAmm is used only when Check7
            ' is unchecked and Escluso is False. Any other combination uses SediBilSoloAmm. This
            ' differs from the cash query, where only Check7 decides.
            If Check7.CheckState = CheckState.Unchecked And Escluso = False Then
                If IsNothing.IsNt(C_Stato) = False Then
                    StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                    VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and "
                    VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & StringaUtile
                End If
            Else
                If IsNothing.IsNt(C_Stato) = False Then
                    StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                    VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and "
                    VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & StringaUtile
                End If
            End If
        End If
        If Escluso = True Then
            VariabiliComuni.sql = VariabiliComuni.sql & ESoloLocoRifatta(C_Sede)
        End If


        If IsNothing.IsNt(C_Progetto) = False Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and ("
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   )"
        End If
        If IsNothing.IsNt(Id_Area) = False Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where IdAreaBil =" & Id_Area
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  ) "
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and ( EXISTS"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "    WHERE"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       and ("
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "   )))  "
        End If

        ' This second NOT EXISTS adds the opening account from Id_contoApertura to the two closing
        ' accounts. A transaction containing any of the three is left out entirely.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and (NOT EXISTS"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  WHERE"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and B.idsede = P.idsede"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and ("
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " or"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " or"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " )))  "

        ' Sorts by group, account and contact, then by the optional project and site keys, then by
        ' date, transaction number, site and currency. Lines of one transaction stay next to each
        ' other within each account and contact.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Order BY "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  P.IdGruppo"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.idconto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.idContatto"
        Select Case Check6.CheckState
            Case 1
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.idprogettorendiconto"
            Case Else
        End Select

        Select Case Check5.CheckState
            Case 1
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdSedeCompetenza "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdSedeAmm "
            Case Else
        End Select
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.dataTransazione"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.numerotransazione"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.idsede"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", P.IdValuta"

        StringaQueryCPNCTab = VariabiliComuni.sql

    End Function
    ''' <summary>
    ''' Checks that both date boxes are filled and hold dates. Only the empty case shows
    ''' S_NonCompleto; a date that cannot be parsed just moves focus back to its box. After that, it
    ''' fills the project balance data and opens one of five reports.
    ''' </summary>
    Private Sub Command93_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command93.Click
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If

        If Not IsDate(DataInizio.Text) Then
            DataInizio.Focus()
            Exit Sub
        End If
        If Not IsDate(DataFine.Text) Then
            DataFine.Focus()
            Exit Sub
        End If

        Dim DallaData As Date
        Dim AllaData As Date
        ' With Option Strict Off, the text converts to Date implicitly. The IsDate checks above
        ' have already accepted both values.
        DallaData = DataInizio.Text
        AllaData = DataFine.Text
        If IsNothing.IsNt(C_Sede) = True Then C_Sede = 0
        If IsNothing.IsNt(C_Progetto) = True Then C_Progetto = 0
        ' Any state other than Checked, including Indeterminate, is reset to Unchecked, so the
        ' routine receives only 0 or 1 for Check3.
        If Check3.CheckState <> 1 Then
            Check3.CheckState = 0
        End If
        ' The wait cursor is restored only after the report call returns. An error raised before
        ' that point leaves it showing.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        If IsNothing.IsNt(C_Sede) = True Then C_Sede = 0
        If IsNothing.IsNt(C_Progetto) = True Then C_Progetto = 0
        ' The data must be filled, and RefreshLinks called, before AccessReport opens a report
        ' that reads it.
        StampaBilancioPdCPro(DallaData, AllaData, C_Progetto, "Euro", C_Sede, Check3.CheckState, C_Stato, C_Donor, Check1.CheckState, 1, Check7.CheckState)
        RefreshLinks()
        ' The report follows the first filter that is set, in the order C_Sede, C_Stato, C_Donor,
        ' Id_Area. If none is set, the general BilancioPdCPro report opens.
        If IsNothing.IsNt(C_Sede) = False Then
            AccessReport(Percorso_db, "BilancioPdCProHq", 2)
        ElseIf IsNothing.IsNt(C_Stato) = False Then
            AccessReport(Percorso_db, "BilancioPdCProSt", 2)
        ElseIf IsNothing.IsNt(C_Donor) = False Then
            AccessReport(Percorso_db, "BilancioPdCProDo", 2)
        ElseIf IsNothing.IsNt(Id_Area) = False Then
            AccessReport(Percorso_db, "BilancioPdCProIA", 2)
        Else
            AccessReport(Percorso_db, "BilancioPdCPro", 2)
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    ''' <summary>
    ''' Uses the same date checks and defaults as Command93_Click, then fills the debtor and
    ''' creditor data with -1 and False as the last fixed arguments. It always opens the single
    ''' BilancioDebitoriCreditori report, whichever filters are set.
    ''' </summary>
    Private Sub Command94_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command94.Click
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If

        If Not IsDate(DataInizio.Text) Then
            DataInizio.Focus()
            Exit Sub
        End If
        If Not IsDate(DataFine.Text) Then
            DataFine.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_Sede) = True Then C_Sede = 0
        If IsNothing.IsNt(C_Progetto) = True Then C_Progetto = 0
        If Check3.CheckState <> 1 Then
            Check3.CheckState = 0
        End If
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim DallaData As Date
        Dim AllaData As Date
        DallaData = DataInizio.Text
        AllaData = DataFine.Text

        StampaDebitoriCreditori(DallaData, AllaData, C_Progetto, "Euro", C_Sede, Check3.CheckState, C_Stato, C_Donor, Check1.CheckState, -1, Check7.CheckState, False)
        RefreshLinks()
        AccessReport(Percorso_db, "BilancioDebitoriCreditori", 2)
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    ''' <summary>
    ''' Each time the first tab page is entered, the project analysis tables and spending view are
    ''' rebuilt with argument 0. On Error Resume Next lets an error in either call pass silently, so
    ''' the cursor is still reset to Default.
    ''' </summary>
    Private Sub SSTab1_TabPage1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _SSTab1_TabPage1.Enter
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Hand
        CreaTabelleAnalisiProgetti(0)
        CreaVistaSpesoProgetti(0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
End Class
