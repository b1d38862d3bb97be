' Builds the grouped account totals for a balance report and draws its subtotal rows in an Excel
' sheet. StringaQuery assembles a query in the shared sql field. The query sums incoming and
' outgoing amounts per account group over the chosen date range, narrowed by the form's site,
' project, area and donor selections. Total1 works on the open sheet through MyXl and xlSheet: it
' closes a block of rows with a shaded subtotal formula and prepares a bordered row for the next
' block. Both methods read Check8, which adds detail columns to the query and moves the subtotal
' one column to the right.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rig and rigInizio are ByRef so the caller continues from the updated values. For example,
    ''' entering with rigInizio=10 and Rig=14, row 15 is shaded and E15 gets
    ''' =SUM(C10:C15)-SUM(D10:D15). rigInizio becomes 16 and Rig ends at 16, the newly bordered row.
    ''' </summary>
    Private Sub Total1(ByRef Mem_Codice As String, ByRef rigInizio As Integer, ByRef Rig As Double)
        ' Any failing Excel call is skipped silently, so a bad range leaves the rows partly drawn
        ' instead of raising an error.
        On Error Resume Next
        Dim P As Double

        Rig = Rig + 1

        'Disegno

        xlSheet.Range("D" & Rig & ":" & Lettera(rrcd1.Fields.Count + 8) & Rig).Select()
        With MyXl.Application.Selection.Interior
            .ColorIndex = 15
            .Pattern = Excel.Constants.xlSolid
        End With
        'calcolo

        If Check8.CheckState = CheckState.Unchecked Then
            ' In the unchecked layout, columns C and D hold the two amounts and the difference
            ' goes to column 5 (E). The checked layout below shifts all three one column right, to
            ' D, E and F.
            Stringa = "=SUM(C" & rigInizio & ":C" & Rig & ")-SUM(D" & rigInizio & ":D" & Rig & ")"
            P = 5
        Else
            P = 6
            Stringa = "=SUM(D" & rigInizio & ":D" & Rig & ")-SUM(E" & rigInizio & ":E" & Rig & ")"
        End If

        MyXl.Application.Cells(Rig, P).Value = Stringa
        ' The next block starts just after the subtotal row, so the subtotal is not summed again.
        rigInizio = Rig + 1

        Rig = Rig + 1
        ' The extra parentheses pass Rig as an expression, so FormattaRiga cannot change it even
        ' if its parameter is ByRef.
        FormattaRiga((Rig))

        ' This range is five columns narrower than the shaded one (field count plus 3 instead of
        ' plus 8). Its diagonals are cleared, and every outer edge and inner line is set thin and
        ' continuous.
        xlSheet.Range("A" & Rig & ":" & Lettera(rrcd1.Fields.Count + 3) & Rig).Select()
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalDown)
            .LineStyle = Excel.Constants.xlNone
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalUp)
            .LineStyle = Excel.Constants.xlNone
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeLeft)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeTop)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeBottom)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeRight)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideVertical)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With

    End Sub
    ''' <summary>
    ''' Builds the query text in the shared sql field and also returns it. Clauses are appended in
    ''' SQL order, so a new filter must be added before the GROUP BY block.
    ''' </summary>
    Private Function StringaQuery() As String

        ' These four columns are repeated in GROUP BY and ORDER BY. Any non-aggregate column added
        ' here must be added in both places, or the database rejects the query.
        sql = " SELECT     " _
                    & vbCrLf & " GC.Ordine, GC.IDMacro, " _
                    & vbCrLf & " G.IdGruppi, " _
                    & vbCrLf & " GC.Conto"
        Select Case Check8.CheckState
            Case CheckState.Checked
                sql = sql _
                    & vbCrLf & ", G.IDGruppo " _
                    & vbCrLf & ", G.BudgetItem " _
                    & vbCrLf & ", G.Dettagli "


        End Select

        ' BCurr picks which pair of amount columns is summed as Incassi and Pagamenti; the HAVING
        ' clause tests the same pair.
        If BCurr Then
            sql = sql _
           & vbCrLf & ", SUM(P.DareBLoco) AS Incassi " _
           & vbCrLf & ", SUM(P.AvereBLoco) AS Pagamenti  "
        Else
            sql = sql _
           & vbCrLf & ", SUM(P.Eurodepositi) AS Incassi " _
           & vbCrLf & ", SUM(P.Europrelievi) AS Pagamenti  "
        End If

        sql = sql _
                    & vbCrLf & " FROM         " _
                        & vbCrLf & " gruppicoge AS G " _
                        & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice " _
                        & vbCrLf & " INNER JOIN  " & NomeContabilità & "  P ON G.IDGruppo = P.idgruppo"


        ' AreeGeografiche is joined only when C_Coord is set, since only the coordination filter
        ' below refers to it.
        If IsNt(C_Coord) Then

        Else

            sql = sql _
           & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"

        End If

        ' CDate throws if either date box holds text it cannot parse, and nothing in this method
        ' catches it.
        sql = sql _
                        & vbCrLf & " WHERE     " _
                        & vbCrLf & " (P.DataTransazione BETWEEN " _
                            & vbCrLf & "  " & StringaData(CDate(DataInizio.Text)) _
                            & vbCrLf & " AND " _
                            & vbCrLf & " " & StringaData(CDate(DataFine.Text)) _
                        & vbCrLf & " )"

        ' When checked, only transactions that have a line on the opening account are kept. When
        ' unchecked, any transaction with a line on either closing account is dropped. Both
        ' subqueries match lines on NumeroTransazione and idsede.
        If Check3.CheckState = CheckState.Checked Then
            sql = sql _
                & vbCrLf & " and ( EXISTS" _
                & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B " _
                    & vbCrLf & "  WHERE" _
                        & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione" _
                        & vbCrLf & " and B.idsede = P.idsede" _
                        & vbCrLf & " and (" _
                        & vbCrLf & " b.idconto = " & Id_contoApertura() _
                        & vbCrLf & " )))  "
        Else
            sql = sql _
                & vbCrLf & " and (NOT EXISTS" _
                & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B " _
                    & vbCrLf & "  WHERE" _
                        & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione" _
                        & vbCrLf & " and B.idsede = P.idsede" _
                        & vbCrLf & " and (" _
                        & vbCrLf & " b.idconto = " & Id_contoChiusuraP() _
                        & vbCrLf & " or" _
                        & vbCrLf & " b.idconto = " & Id_contoChiusuraE() _
                    & vbCrLf & " )))  "

        End If
        If Escluso Then
            sql = sql & " And (P.Loco = 1)"
        End If

        ' The site filters are exclusive and tried most specific first: C_Sede, else C_Coord, else
        ' C_Stato. If none is set, no site condition is added.
        If IsNt(C_Sede) Then

            If IsNt(C_Coord) Then

                If IsNt(C_Stato) Then

                Else
                    ' With Check7 unchecked and Escluso false, SediBilAmm builds the condition.
                    ' Otherwise SediBilSoloAmm does, both against alias P.
                    If Check7.CheckState = CheckState.Unchecked And Escluso = False Then
                        If IsNt(C_Stato) Then

                        Else
                            StringaUtile = SediBilAmm("P", C_Stato)
                            sql = sql _
                                    & vbCrLf & " and " _
                                    & vbCrLf & "" & StringaUtile
                        End If

                    Else
                        If IsNt(C_Stato) Then

                        Else
                            StringaUtile = SediBilSoloAmm("P", C_Stato)

                            sql = sql _
                                    & vbCrLf & " and " _
                                    & vbCrLf & "" & StringaUtile
                        End If
                    End If
                End If

            Else
                ' A row matches the coordination through its competence site, through the
                ' principal site of its administrative site's area, or directly through its
                ' administrative site.
                sql = sql _
                    & vbCrLf & " and (" _
                        & vbCrLf & " P.idsedecompetenza= " & C_Coord _
                       & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord _
                    & vbCrLf & "  Or " _
                    & vbCrLf & " P.idsedeamm= " & C_Coord _
                    & vbCrLf & "   )"

            End If

        Else

            sql = sql _
                & vbCrLf & " and (" _
                    & vbCrLf & " P.idsedecompetenza= " & C_Sede _
                & vbCrLf & "  Or P.idsedeamm= " & C_Sede _
                & vbCrLf & "   )"
        End If

        If IsNt(C_Progetto) Then
        Else
            sql = sql _
                & vbCrLf & " and (" _
                    & vbCrLf & " P.idprogettorendiconto= " & C_Progetto _
                & vbCrLf & "   )"

        End If

        ' Keeps only rows whose reporting project is linked to the chosen area in AreaBilProgetti.
        If IsNt(Id_Area) Then
        Else
            sql = sql _
                & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti " _
                    & vbCrLf & " where IdAreaBil =" & Id_Area _
                & vbCrLf & " and  " _
                & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto" _
                & vbCrLf & "  ) "


        End If

        ' Doubling single quotes keeps the donor name inside its string literal. Because the match
        ' uses LIKE, a % or _ in the name acts as a wildcard.
        If IsNt(C_Donor) Then

        Else
            sql = sql _
                & vbCrLf & " and ( EXISTS" _
                & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  " _
                    & vbCrLf & "    WHERE" _
                        & vbCrLf & "       (PR.id= P.idprogettorendiconto)" _
                        & vbCrLf & "       and (" _
                        & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'" _
                        & vbCrLf & "   )))  "

        End If

        sql = sql _
                & vbCrLf & " GROUP BY " _
                    & vbCrLf & " GC.Ordine, GC.IDMacro, " _
                    & vbCrLf & " G.IdGruppi, " _
                    & vbCrLf & " GC.Conto"
        ' These columns must match the Check8 block in SELECT, or grouping rejects the extra
        ' columns.
        Select Case Check8.CheckState
            Case CheckState.Checked
                sql = sql _
                    & vbCrLf & ", G.IDGruppo " _
                    & vbCrLf & ", G.BudgetItem " _
                    & vbCrLf & ", G.Dettagli "

        End Select
        ' This test uses the same pair that BCurr selected for the columns. Groups
        ' that net to zero in that pair are dropped.
        If BCurr Then
            sql = sql _
                & vbCrLf & " HAVING  not SUM(P.DareBLoco) - SUM(P.AvereBLoco)=0 "
        Else
            sql = sql _
                & vbCrLf & " HAVING  not SUM(P.Eurodepositi) - SUM(P.Europrelievi)=0 "
        End If

        ' Rows are ordered by the same keys used for grouping, with Ordine first, and the Check8
        ' detail columns last.
        sql = sql _
            & vbCrLf & " Order BY " _
                & vbCrLf & " GC.Ordine, GC.IDMacro, " _
                & vbCrLf & " G.IdGruppi, " _
                & vbCrLf & " GC.Conto"
        Select Case Check8.CheckState
            Case CheckState.Checked
                sql = sql _
                    & vbCrLf & ", G.IDGruppo " _
                    & vbCrLf & ", G.BudgetItem " _
                    & vbCrLf & ", G.Dettagli "

        End Select

        Select Case Check5.CheckState
            Case CheckState.Checked

            Case CheckState.Unchecked

        End Select
        Select Case Check6.CheckState
            Case CheckState.Checked

            Case CheckState.Unchecked

        End Select
        Return sql
    End Function


End Class
