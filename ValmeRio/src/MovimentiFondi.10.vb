' Builds and runs the movement-list query behind DataGridCBL, after first checking that some
' report checkbox is ticked and whether a grouped or balance view should take over instead. The
' detail path builds one SQL string step by step in the shared sql variable. It starts with a
' fixed SELECT over PartitaDoppia and its lookup tables. Then comes a parenthesized OR group of
' account-class conditions driven by checkboxes, followed by ANDed filters for project, sites,
' currency, opening/closing transactions, dates, amount and free text. PosL marks where the WHERE
' part begins, so substring tests look only at the filter text. The result is loaded into a
' DataTable bound to the grid, columns are styled by position, the previous selection is restored,
' and Calcola_totaliCBL runs last.
Imports System.Data.Odbc
Partial Friend Class MovimentiFondi
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Hides every CBL grid, then either hands off to a grouped or balance view, or rebuilds and
    ''' shows the detail list in DataGridCBL.
    ''' </summary>
    Private Sub RidimensionaCBL()
        ' With Resume Next, a grid that was never created or a failing control read does not stop
        ' the hide-and-dispatch phase.
        On Error Resume Next
        ' All four grids are hidden first so that only the view chosen below ends up visible; if
        ' the method exits at the gate below, they all stay hidden.
        If Not DataGridCBL Is Nothing Then
            DataGridCBL.Visible = False
        End If
        If Not DataGridCBL2 Is Nothing Then
            DataGridCBL2.Visible = False
        End If
        If Not DataGridCBL3 Is Nothing Then
            DataGridCBL3.Visible = False
        End If
        If Not DataGridCBL4 Is Nothing Then
            DataGridCBL4.Visible = False
        End If

        ' The branches have no bodies, so this chain only works as a gate: if none of the listed
        ' checkboxes is checked the method exits with every grid hidden, and the order of the
        ' tests has no effect.
        If CheckCBL76.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL75.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL74.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL69.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL70.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL77.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL78.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL79.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL80.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL81.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL82.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL83.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL84.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL85.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL86.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL87.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL88.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL89.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL90.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL91.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL92.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL93.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL94.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL95.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL96.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL97.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL98.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL99.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL46.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL47.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL48.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL49.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL50.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL51.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL52.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL53.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL54.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL55.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL56.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL57.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL58.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL59.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL60.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL61.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL62.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL63.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL64.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL65.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL66.CheckState = Windows.Forms.CheckState.Checked Then
        ElseIf CheckCBL67.CheckState = Windows.Forms.CheckState.Checked Then
        Else
            Exit Sub
        End If
        ' The first of these four checked boxes wins; those views are built by their own methods,
        ' and this method then ends without running the detail query.
        If CheckCBL71.CheckState = Windows.Forms.CheckState.Checked Then
            RidimensionaCBLGroup()
        ElseIf CheckCBL72.CheckState = Windows.Forms.CheckState.Checked Then
            RidimensionaCBLGroupS()
        ElseIf CheckCBL73.CheckState = Windows.Forms.CheckState.Checked Then
            RidimensionaCBLGroupA()
        ElseIf CheckBL74.CheckState = Windows.Forms.CheckState.Checked Then
            RidimensionaCBLSaldoPr()
        Else
            ' From here on, an error in building or running the query jumps to errore and is
            ' shown, instead of being skipped.
            On Error GoTo errore
            DataGridCBL.Visible = True
            If Not DataGridCBL2 Is Nothing Then
                DataGridCBL2.Visible = False
            End If
            If Not DataGridCBL3 Is Nothing Then
                DataGridCBL3.Visible = False
            End If
            If Not DataGridCBL4 Is Nothing Then
                DataGridCBL4.Visible = False
            End If
            ' The column order of this SELECT fixes the indexes used by the layout code after
            ' loading (8–11 amounts, 12 tasso, 13–15 report values, 20–22 site cities, 24
            ' Creditore), so inserting or moving a column here shifts every one of them.
            sql = "SELECT P.IDTransazione"
            sql = sql & vbCrLf & " ,P.DataReport"
            sql = sql & vbCrLf & " ,P.NumeroTransazione"
            sql = sql & vbCrLf & " ,C.contoreport"
            sql = sql & vbCrLf & " ,P.Description"
            sql = sql & vbCrLf & " ,P.Ref_Nr"
            sql = sql & vbCrLf & " ,P.IdValuta"
            sql = sql & vbCrLf & " ,V.Descrizione"
            sql = sql & vbCrLf & " ,P.ImportoDepositi"
            sql = sql & vbCrLf & " ,P.ImportoPrelievi"
            sql = sql & vbCrLf & " ,P.EuroDepositi"
            sql = sql & vbCrLf & " ,P.EuroPrelievi"
            ' tasso is net currency over net euro, forced to 1 when the euro net is zero to avoid
            ' a division by zero; e.g. ImportoDepositi 110 and EuroDepositi 100 with no
            ' withdrawals gives 1.1.
            sql = sql & vbCrLf & " ,case when"
            sql = sql & vbCrLf & "      ( P.EuroDepositi- P.EuroPrelievi) =0 then"
            sql = sql & vbCrLf & "      1 else"
            sql = sql & vbCrLf & "      (P.ImportoDepositi-P.ImportoPrelievi)/( P.EuroDepositi- P.EuroPrelievi)"
            sql = sql & vbCrLf & "      end as tasso"
            sql = sql & vbCrLf & " ,P.DareRendiconto"
            sql = sql & vbCrLf & " ,P.AvereRendiconto"
            sql = sql & vbCrLf & " ,P.TassoCambio"
            sql = sql & vbCrLf & " ,P.IdProgettorendiconto"
            sql = sql & vbCrLf & " ,Progetti.TitoloBreve as Progetto"
            ' Spunta can be stored as 1 or -1, and both become a true bit, so the grid shows a
            ' checkbox column.
            sql = sql & vbCrLf & " ,CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta "
            sql = sql & vbCrLf & " ,P.IdSede"
            sql = sql & vbCrLf & " ,E.Città"
            sql = sql & vbCrLf & " ,EE.Città"
            sql = sql & vbCrLf & " ,EEE.Città"
            sql = sql & vbCrLf & " ,P.DataTransazione"
            sql = sql & vbCrLf & " ,CON.Badge +' ' + CON.NomeSocietà AS Creditore"
            sql = sql & vbCrLf & " ,P.seziva "
            sql = sql & vbCrLf & " FROM PartitaDoppia AS P"
            sql = sql & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id "
            sql = sql & vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID"
            ' ElencoSedi is joined three times under different aliases, for the registration,
            ' competence and administrative site of the line, giving three Città columns.
            sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
            sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
            sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
            ' Unlike the other joins this one is INNER, so lines whose IDConto has no row in conti
            ' never appear.
            sql = sql & vbCrLf & " INNER JOIN  conti C ON P.IDConto = C.IdConto"
            sql = sql & vbCrLf & " LEFT JOIN  contatti AS CON ON P.Badge = CON.Badge"
            ' PosL is the length before WHERE, and every later InStr starts from it, so the "("
            ' and "Or" tests ignore the SELECT, whose CASE and names such as contoreport would
            ' otherwise match.
            PosL = Len(sql)
            sql = sql & vbCrLf & " WHERE "
            ' Pos works as a flag: 0 means no condition yet and -1 means one exists. It is never
            ' set back to 0, so once it turns -1 every later block uses its joining word.
            Dim Pos As Double = 0
            ' Far partiree  situazione patrimoniale
            If CheckCBL70.CheckState <> Windows.Forms.CheckState.Checked Then
                ' Runs before the checkbox blocks, so anything it adds after PosL counts in their
                ' tests for an existing condition.
                For i = 0 To 44
                    CaricaCBLFiltri(PosL, i)
                Next i
                ' Each checkbox block joins the same way: if the filter text already has
                ' "P.IDConto =", "(" or "Or" it adds " Or", otherwise it opens the outer group
                ' with " (". With 76 and 75 both ticked this gives WHERE ( ( A ) Or ( B ) ),
                ' closed by the final " )".
                If CheckCBL76.CheckState = Windows.Forms.CheckState.Checked Then
                    If InStr(PosL, sql, "P.IDConto =", vbTextCompare) > 0 Then
                        Pos = -1
                    End If
                    If InStr(PosL, sql, "(", vbTextCompare) > 0 Then
                        Pos = -1
                    End If
                    If InStr(PosL, sql, "Or", vbTextCompare) > 0 Then
                        Pos = -1
                    End If
                    Select Case Pos
                        Case -1
                            sql = sql + vbCrLf & " Or"
                        Case Else
                            sql = sql + vbCrLf & " ("
                    End Select
                    sql = sql + vbCrLf & " ("
                    ' Matches accounts whose idgruppi starts with either prefix, but only under
                    ' idmastro 3.
                    sql = sql + vbCrLf & " (C.idgruppi like 'C.IV.2%' or C.idgruppi like 'C.IV.3%') and idmastro = 3 "
                    sql = sql + vbCrLf & ")"
                End If
                If CheckCBL75.CheckState = Windows.Forms.CheckState.Checked Then
                    If InStr(PosL, sql, "P.IDConto =", vbTextCompare) > 0 Then
                        Pos = -1
                    End If
                    If InStr(PosL, sql, "Or", vbTextCompare) > 0 Then
                        Pos = -1
                    End If
                    If InStr(PosL, sql, "(", vbTextCompare) > 0 Then
                        Pos = -1
                    End If
                    Select Case Pos
                        Case -1
                            sql = sql + vbCrLf & " Or"
                        Case Else
                            sql = sql + vbCrLf & " ("
                    End Select
                    sql = sql + vbCrLf & " ("
                    ' Same shape as the block above, with one idgruppi prefix and idmastro 3
                    ' inside a single parenthesis.
                    sql = sql + vbCrLf & " (C.idgruppi like 'C.IV.1%'  and idmastro = 3) "
                    sql = sql + vbCrLf & ")"
                End If
                ' Selects lines on the account returned by F_ContoInvii, then removes transactions
                ' found in partitadoppiacollegate and, when a transfers account exists, those that
                ' also touch a transfer or transit account.
                If CheckCBL74.CheckState = Windows.Forms.CheckState.Checked Then
                    If InStr(PosL, sql, "P.IDConto =", vbTextCompare) > 0 Then
                        Pos = -1
                    End If
                    If InStr(PosL, sql, "(", vbTextCompare) > 0 Then
                        Pos = -1
                    End If
                    If InStr(PosL, sql, "Or", vbTextCompare) > 0 Then
                        Pos = -1
                    End If
                    If InStr(PosL, sql, "(", vbTextCompare) > 0 Then
                        Pos = -1
                    End If
                    Select Case Pos
                        Case -1
                            sql = sql + vbCrLf & " Or"
                        Case Else
                            sql = sql + vbCrLf & " ("
                    End Select
                    sql = sql + vbCrLf & " (P.idconto = " & F_ContoInvii()
                    'prendere tutti tranne quelle gestite con il cronoprogamma
                    sql = sql + vbCrLf & " and not exists (select PP.numerotransazione from partitadoppiacollegate PP  "
                    ' A transaction counts as linked when its number is in any of the three number
                    ' columns of partitadoppiacollegate at the same site.
                    sql = sql + vbCrLf & " where (pp.numerotransazione = p.numerotransazione"
                    sql = sql + vbCrLf & " or pp.numerotransazione1 = p.numerotransazione"
                    sql = sql + vbCrLf & " or pp.numerotransazione2 = p.numerotransazione"
                    sql = sql + vbCrLf & ") and (pp.idsede = p.idsede)"
                    sql = sql + vbCrLf & ")"
                    ' The exclusion is added only when F_ContoTransfers returns a value. Inside
                    ' it, each transit account is ORed in only if its function returns one, and
                    ' the match is on transaction number and site.
                    If Not IsNothing.IsNt(F_ContoTransfers()) Then
                        sql = sql + vbCrLf & " and not exists (select PPP.idconto from partitadoppia PPP  "
                        sql = sql + vbCrLf & " where ppp.numerotransazione = p.numerotransazione"
                        sql = sql + vbCrLf & " and ppp.idsede = p.idsede"
                        sql = sql + vbCrLf & " and ("
                        If Not IsNothing.IsNt(F_ContoTransfers()) Then
                            sql = sql + vbCrLf & " " & " PPP.idconto= " & F_ContoTransfers()
                        End If
                        If Not IsNothing.IsNt(F_IdContoTransitorio()) Then
                            sql = sql + vbCrLf & " or PPP.idconto= " & F_IdContoTransitorio()
                        End If
                        If Not IsNothing.IsNt(F_IdContoTransitorioE()) Then
                            sql = sql + vbCrLf & " or PPP.idconto= " & F_IdContoTransitorioE()
                        End If
                        sql = sql + vbCrLf & ")"
                        sql = sql + vbCrLf & ")"
                    End If
                    ' Closes the "(P.idconto" group opened for this checkbox.
                    sql = sql + vbCrLf & ")"
                End If
                ' Filters on IDprogetto, the line's own project, which differs from
                ' IDprogettorendiconto used by the project filters further down.
                If CheckCBL68.CheckState = Windows.Forms.CheckState.Checked Then
                    If InStr(PosL, sql, "P.IDConto =", vbTextCompare) > 0 Then
                        Pos = -1
                    End If
                    If InStr(PosL, sql, "(", vbTextCompare) > 0 Then
                        Pos = -1
                    End If
                    If InStr(PosL, sql, "Or", vbTextCompare) > 0 Then
                        Pos = -1
                    End If
                    Select Case Pos
                        Case -1
                            sql = sql + vbCrLf & " Or"
                        Case Else
                            sql = sql + vbCrLf & " ("
                    End Select
                    sql = sql + vbCrLf & "  ("
                    sql = sql + vbCrLf & " P.IDprogetto = " & C_Progetto
                    sql = sql + vbCrLf & ")"
                End If
                If CheckCBL69.CheckState = Windows.Forms.CheckState.Checked Then
                    If InStr(PosL, sql, "P.IDConto =", vbTextCompare) > 0 Then
                        Pos = -1
                    End If
                    If InStr(PosL, sql, "(", vbTextCompare) > 0 Then
                        Pos = -1
                    End If
                    If InStr(PosL, sql, "Or", vbTextCompare) > 0 Then
                        Pos = -1
                    End If
                    Select Case Pos
                        Case -1
                            sql = sql + vbCrLf & " Or"
                        Case Else
                            sql = sql + vbCrLf & " ("
                    End Select
                    ' This condition has no parentheses of its own and sits in the OR group like
                    ' the others.
                    sql = sql + vbCrLf & " idmastro = 1"
                End If
            Else
                ' When CheckCBL70 is ticked the filter loop and checkbox blocks are skipped, and
                ' the group holds only the reporting-project condition.
                sql = sql + vbCrLf & " ("
                sql = sql + vbCrLf & " P.IDprogettorendiconto = " & C_Progetto
            End If
            ' Closes the outer group opened either by the first checkbox block or by the
            ' CheckCBL70 branch.
            sql = sql + vbCrLf & " )"
            ' From here each filter is ANDed on. " WHERE " already lies after PosL, so this test
            ' always finds it, Pos becomes -1 and " and" is chosen.
            If Not IsNothing.IsNt(C_Progetto) Then
                If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then
                    Pos = -1
                End If
                Select Case Pos
                    Case -1
                        sql = sql + vbCrLf & " and"
                    Case Else
                        sql = sql + vbCrLf & " WHERE "
                End Select
                sql = sql + vbCrLf & " ("
                sql = sql + vbCrLf & " P.IDprogettorendiconto = " & C_Progetto
                sql = sql + vbCrLf & ")"
            End If
            ' The competence and administrative site filters use the same columns as the EE and
            ' EEE joins.
            If Not IsNothing.IsNt(C_SedeComp) Then
                If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then
                    Pos = -1
                End If
                Select Case Pos
                    Case -1
                        sql = sql + vbCrLf & " and"
                    Case Else
                        sql = sql + vbCrLf & " WHERE "
                End Select
                sql = sql + vbCrLf & " ("
                sql = sql + vbCrLf & " P.IDsedecompetenza = " & C_SedeComp
                sql = sql + vbCrLf & ")"
            End If
            If Not IsNothing.IsNt(C_SedeAmm) Then
                If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then
                    Pos = -1
                End If
                Select Case Pos
                    Case -1
                        sql = sql + vbCrLf & " and"
                    Case Else
                        sql = sql + vbCrLf & " WHERE "
                End Select
                sql = sql + vbCrLf & " ("
                sql = sql + vbCrLf & " P.IDsedeamm = " & C_SedeAmm
                sql = sql + vbCrLf & ")"
            End If
            If Not IsNothing.IsNt(C_Valuta) Then
                If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then
                    Pos = -1
                End If
                Select Case Pos
                    Case -1
                        sql = sql + vbCrLf & " and"
                    Case Else
                        sql = sql + vbCrLf & " WHERE "
                End Select
                sql = sql + vbCrLf & " ("
                sql = sql + vbCrLf & " P.IDValuta = " & C_Valuta
                sql = sql + vbCrLf & ")"
            End If

            ' Removes whole transactions, matched by number and site, that have any line on the
            ' opening account or either closing account, so those entries drop out of the list.
            If CheckCBL1_45.CheckState = Windows.Forms.CheckState.Checked Then
                If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then
                    Pos = -1
                End If
                Select Case Pos
                    Case -1
                        sql = sql + vbCrLf & " and"
                    Case Else
                        sql = sql + vbCrLf & " WHERE "
                End Select
                sql = sql + vbCrLf & " (NOT EXISTS"
                sql = sql + vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
                sql = sql + vbCrLf & "  WHERE"
                sql = sql + vbCrLf & " (B.numerotransazione = P.numerotransazione"
                sql = sql + vbCrLf & " and B.idsede = P.idsede)"
                sql = sql + vbCrLf & " and ("
                sql = sql + vbCrLf & " b.idconto = " & Id_contoApertura()
                sql = sql + vbCrLf & " or"
                sql = sql + vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                sql = sql + vbCrLf & " or"
                sql = sql + vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                sql = sql + vbCrLf & ")))  "

            End If
            ' With both dates the range is a BETWEEN, inclusive at both ends. The text is built in
            ' ApriDbSede.Stringa, which is emptied first, and then appended to sql.
            If Not IsNothing.IsNt(DataInizio.Text) And Not IsNothing.IsNt(DataFine.Text) Then
                If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then
                    Pos = -1
                End If
                ApriDbSede.Stringa = ""
                Select Case Pos
                    Case -1
                        ApriDbSede.Stringa = ApriDbSede.Stringa + " and ("
                    Case Else
                        ApriDbSede.Stringa = ApriDbSede.Stringa + " WHERE ("
                End Select
                If CDate(DataInizio.Text) > F_DataBilancio() And CheckCBL10.CheckState <> Windows.Forms.CheckState.Checked Then
                Else
                End If
                ApriDbSede.Stringa = ApriDbSede.Stringa + " ((datatransazione " + "between " + StringaData(CDate(DataInizio.Text)) + " and  "
                ApriDbSede.Stringa = ApriDbSede.Stringa + StringaData(CDate(DataFine.Text)) + ") ) "
                ApriDbSede.Stringa = ApriDbSede.Stringa + ")"
                sql = sql & ApriDbSede.Stringa
            Else
                ' With only a start date given, this branch is taken and finds DataFine empty, so
                ' only the start date bounds the range, inclusive.
                If Not IsNothing.IsNt(DataFine.Text) Then
                    If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then
                        Pos = -1
                    End If
                    Select Case Pos
                        Case -1
                            sql = sql + vbCrLf & " and"
                        Case Else
                            sql = sql + vbCrLf & " WHERE "
                    End Select
                    If CDate(DataFine.Text) > F_DataBilancio() And CheckCBL10.CheckState <> Windows.Forms.CheckState.Checked Then
                        ' DateSerial rolls a day past the month's end into the next month, so a
                        ' balance date on the last day of a month yields the first day of the
                        ' following month.
                        Dim D As Date = DateSerial(Year(F_DataBilancio()), Month(F_DataBilancio()), Day(F_DataBilancio()) + 1)
                        sql = sql + vbCrLf & "  " + "(datatransazione " + "between " + StringaData(D) + " and  "
                        sql = sql + StringaData(CDate(DataFine.Text)) + ") "
                    Else
                        ' The upper bound is strict, against whatever value MinoreStringaData
                        ' builds from the end date.
                        sql = sql + vbCrLf & "  " + "(datatransazione < " + MinoreStringaData(CDate(DataFine.Text)) + ") "
                    End If
                ElseIf Not IsNothing.IsNt(DataInizio.Text) Then
                    If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then
                        Pos = -1
                    End If
                    Select Case Pos
                        Case -1
                            sql = sql + vbCrLf & " and"
                        Case Else
                            sql = sql + vbCrLf & " WHERE "
                    End Select
                    ' An open-ended range, with the start date itself included.
                    sql = sql + vbCrLf & "  " + "(datatransazione >= " + StringaData(CDate(DataInizio.Text)) + ") "
                End If
            End If
            ' Searches one amount across all four amount columns, either side, euro or currency.
            ' Both sides are scaled by 100, so an entry of 12.5 gives SVal 1250 and matches a line
            ' with EuroDepositi 12.50 or ImportoPrelievi 12.50.
            If Not IsNothing.IsNt(Europrelievi.Text) Then
                If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then
                    Pos = -1
                End If
                Select Case Pos
                    Case -1
                        sql = sql + vbCrLf & " and"
                    Case Else
                        sql = sql + vbCrLf & " WHERE "
                End Select
                SVal = (CDbl(Europrelievi.Text) + 0) * 100
                sql = sql + vbCrLf & "  (P.eurodepositi *100 = " & SVal & " or P.europrelievi  *100 = " & SVal & ""
                sql = sql + vbCrLf & "  or P.importodepositi  *100 = " & SVal & " or P.importoprelievi  *100 = " & SVal & ")"
            End If

            If Not IsNothing.IsNt(Text1.Text) Then
                If InStr(PosL, sql, "WHERE", vbTextCompare) > 0 Then
                    Pos = -1
                End If
                Select Case Pos
                    Case -1
                        sql = sql + vbCrLf & " and"
                    Case Else
                        sql = sql + vbCrLf & " WHERE "
                End Select
                ' Single quotes are doubled so the text stays inside the SQL literal. It matches
                ' as a substring of either the description or Ref_Nr.
                sql = sql + vbCrLf & "  (P.description like '%" & Replace(Text1.Text, "'", "''") & "%' or P.Ref_Nr like '%" & Replace(Text1.Text, "'", "''") & "%' )"
            End If

            ' Sorting by date and then transaction number keeps the lines of one transaction next
            ' to each other within a day.
            sql = sql + vbCrLf & " ORDER BY datatransazione, NumeroTransazione"


            On Error GoTo errore
            ' apri_Cs opens the cs connection used to create the command, and Cs_close releases
            ' both after binding.
            Call apri_Cs()
            Elenco = New DataTable
            Command01 = cs.CreateCommand
            Command01.CommandText = sql
            ' Keeps the exact query text that was run in StringaExportDataGridCBL.
            StringaExportDataGridCBL = Command01.CommandText
            Elenco.Clear()
            ' The reader is fully read into Elenco here, so the command can be disposed and the
            ' connection closed while the grid still shows the data.
            Elenco.Load(Command01.ExecuteReader)
            Command01.Dispose()
            DataGridCBL.InitializeLifetimeService()
            Dim db As BindingSource
            ' Binding goes through a BindingSource. The grid is made editable only for this step
            ' and set back to read-only once binding is done.
            db = New BindingSource(Elenco, Nothing)
            DataGridCBL.ReadOnly = False
            DataGridCBL.DataSource = db
            If Not DataGridCBL.DataSource Is Nothing Then
                For Each column As DataGridViewColumn In DataGridCBL.Columns
                    ' Each header is wrapped in an auto-filter header cell built from the
                    ' original, giving per-column filtering, and the cell font is set in pixels.
                    column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                    column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
                Next
            End If
            DataGridCBL.RowTemplate.Height = 19
            Call Cs_close(cs, Command01)
            DataGridCBL.ReadOnly = True

            ' From here errors are skipped, so a column index that does not exist cannot abort the
            ' layout or reach errore.
            On Error Resume Next
            For i = 0 To DataGridCBL.Columns.Count - 1
                DataGridCBL.Columns(i).ReadOnly = True
            Next i
            ' Indexes follow the SELECT order: 0 IDTransazione, 5 Ref_Nr and 6 IdValuta are
            ' hidden, and 4 is the description.
            DataGridCBL.Columns(0).Visible = False
            DataGridCBL.Columns(1).Width = 100
            DataGridCBL.Columns(2).Width = 70
            DataGridCBL.Columns(4).Width = 250
            DataGridCBL.Columns(5).Visible = False
            DataGridCBL.Columns(6).Visible = False
            DataGridCBL.Columns(7).Width = 70
            DataGridCBL.Columns(8).Width = 120
            DataGridCBL.Columns(9).Width = 120
            DataGridCBL.Columns(10).Width = 120
            DataGridCBL.Columns(11).Width = 120
            ' Headers 8–15 rename the SELECT's amount, tasso and report columns in their listed
            ' order.
            DataGridCBL.Columns(8).HeaderText = "Dare in Valuta"
            DataGridCBL.Columns(9).HeaderText = "Avere in Valuta"
            DataGridCBL.Columns(10).HeaderText = "Dare in €"
            DataGridCBL.Columns(11).HeaderText = "Avere in €"
            DataGridCBL.Columns(12).HeaderText = "Tasso"
            DataGridCBL.Columns(13).HeaderText = "Dare Report"
            DataGridCBL.Columns(14).HeaderText = "Avere Report"
            DataGridCBL.Columns(15).HeaderText = "Tasso R."
            DataGridCBL.Columns(16).Visible = False
            DataGridCBL.Columns(17).Width = 220
            DataGridCBL.Columns(17).Width = 150
            DataGridCBL.Columns(18).Width = 70
            DataGridCBL.Columns(19).Visible = False
            DataGridCBL.Columns(20).Width = 150
            DataGridCBL.Columns(21).Width = 150
            DataGridCBL.Columns(22).Width = 150
            ' The registration-site column gets a header but is then hidden. Competence site is
            ' shown at 70 pixels, administrative site at 150.
            DataGridCBL.Columns(20).HeaderText = "Sede Reg."
            DataGridCBL.Columns(21).HeaderText = "Sede Comp."
            DataGridCBL.Columns(22).HeaderText = "Sede Amm."
            DataGridCBL.Columns(20).Visible = False
            DataGridCBL.Columns(21).Width = 70
            DataGridCBL.Columns(24).Width = 220
            ' The 8–15 loop repeats this formatting and extends it to tasso and the report
            ' columns. Columns 12 and 15 are then narrowed back to 70.
            For i = 8 To 11
                DataGridCBL.Columns(i).DefaultCellStyle.Format = "#,##0.00"
                DataGridCBL.Columns(i).Width = 100
                DataGridCBL.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next i
            For i = 8 To 15
                DataGridCBL.Columns(i).DefaultCellStyle.Format = "#,##0.00"
                DataGridCBL.Columns(i).Width = 100
                DataGridCBL.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next i
            DataGridCBL.Columns(12).Width = 70
            DataGridCBL.Columns(12).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridCBL.Columns(15).Width = 70

            DataGridCBL.Columns(15).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            On Error Resume Next
            ' Restores the previous view: PosStart1 is scrolled to the top and row PosDgv1 is
            ' selected. If the new result is shorter, the out-of-range calls are skipped by Resume
            ' Next.
            DataGridCBL.Rows.Item(0).Selected = False
            If Not IsNothing.IsNt(PosDgv1) Then
                DataGridCBL.FirstDisplayedScrollingRowIndex = PosStart1
                DataGridCBL.Rows.Item(DataGridCBL.FirstDisplayedScrollingRowIndex).Selected = False
                DataGridCBL.Rows.Item(0).Selected = False
                DataGridCBL.Rows.Item(PosDgv1).Selected = True
            End If
            ' Totals are computed only after the grid holds the new rows.
            Calcola_totaliCBL()
            Exit Sub
errore:
            ' Only the error text is shown. DataGridCBL stays visible, since it was shown before
            ' the query ran.
            MsgBox(Err.Description)
        End If
    End Sub

End Class
