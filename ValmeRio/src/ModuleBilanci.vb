''' <summary>
''' Builds a balance-sheet worksheet in the Excel instance held in MyXl from the TmpBilancio table.
''' It tags rows with a balance area, recreates summary views over TmpBilancio, writes a company
''' header, then walks the grouped rows and writes them as nested blocks. The routines share the row
''' cursor i and the remembered keys of the current quadro (Natura), area, group and subgroup. Each
''' Intesta routine opens a block and records the row where its sum range starts, and the matching
''' Totale routine writes SUM formulas from that row down to the current row. Detail amounts go in
''' columns C (current) and G (prior year), subtotals in D/H and quadro totals in E/I, so a sum over
''' a range that holds lower-level totals adds only detail amounts. The main loop closes levels
''' innermost first (subgroup, group, area, quadro) and then opens them outermost first.
''' </summary>
Module ModuleBilanci
    Dim Righe_saltate As Integer
    Dim Riga As Short
    Dim NomeTabExc As String
    Dim N As Short
    Dim rsconti As ADODB.Recordset
    Dim C_progetto_sede As Short
    Dim titolobreve As String
    Dim Passi As Decimal
    Dim Passo_attuale As Decimal
    ''' <summary>
    ''' Keys of the block each level is in, compared with each new row to decide when a block closes
    ''' and a new one opens. The Intesta routines set them. memorySottoGruppi, memoryGruppi and
    ''' memoryQuadro are cleared at the start of each run. MemoryConto only feeds the TotaleIdCodice
    ''' label.
    ''' </summary>
    Dim memorySottoGruppi, memoryIdCodice, memoryQuadro, memoryGruppi As String, MemoryConto As String
    ''' <summary>
    ''' First row of the current area's SUM range. IntestaArea sets it one row below its header row,
    ''' and TotaleArea moves it past the area total.
    ''' </summary>
    Dim RigaInizioArea As Integer
    ''' <summary>
    ''' Id of the area being written. A run starts it at 0, so the first row with a non-null area id
    ''' opens an area header.
    ''' </summary>
    Dim MemoryArea As Double
    ''' <summary>
    ''' Rows where the Proventi, Patrimonio Attivo, Patrimonio Passivo and Oneri totals were
    ''' written. TotaleQuadro and the final result row build difference formulas such as =E40-E80
    ''' from them.
    ''' </summary>
    Dim RigaProventi, RigaAttivo, RigaPassivo, RigaOneri As Double
    ''' <summary>
    ''' Start rows of the SUM ranges for the remaining levels. IntestaGruppi and IntestaSottoGruppi
    ''' set them to 0 when the current row has no group or subgroup.
    ''' </summary>
    Dim RigaInizioGruppi, RigaInizioQuadro, RigaInizioIdCodice, RigaInizioSottoGruppi As Integer
    Dim txtFile As String
    Dim C_Progetto As Double
    ''' <summary>
    ''' Prefix length that IntestaIdCodice cuts from IdCodice. IntestaGruppi declares its own local
    ''' of the same name.
    ''' </summary>
    Dim Lung As Short

    ''' <summary>
    ''' Builds the whole sheet for the period Datainizio to DataFine. It prepares TmpBilancio and
    ''' the views, writes the header through IntestaFoglio, then streams the BilancioOng rows into
    ''' the sheet. The dates are used only in the BilancioOng1 view and in the quadro titles. The
    ''' project, seat and state codes only choose the label written by IntestaFoglio.
    ''' </summary>
    Public Sub Excel_BilancioMSC(ByRef Datainizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Double, ByRef C_Stato As Double)
        ' Until the second DROP VIEW, a failing statement is passed over. Dropping a view that
        ' does not exist yet therefore does not stop the run.
        On Error Resume Next
        sql = "drop view BilancioOng1"
        EseguiSqlComm(sql)
       
        ' The area comes first from AreaBilOng, matched by account. The next update fills only
        ' rows still null, from AreaBilprogetti by the reporting project, so an account mapping
        ' takes precedence over a project mapping.
        sql = "update tmpbilancio set idareabil = (select idareabil from AreaBilOng A where a.idconto=tmpbilancio.idconto)"
        EseguiSqlComm(sql)
        sql = "update tmpbilancio set idareabil = (select idareabil from AreaBilprogetti A where a.idprogetto=tmpbilancio.idprogettorendiconto ) where  idareabil is null"
        EseguiSqlComm(sql)

        ' The view joins the ordering, reclassification and account-group tables to TmpBilancio
        ' and sums current and prior amounts per group. The period dates are embedded as quoted
        ' literals in their string form. TOP 100 PERCENT is there so the view definition may carry
        ' its ORDER BY.
        sql = " CREATE VIEW [BilancioOng1] AS "
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " TOP 100 PERCENT "
        sql = sql & vbCrLf & "'" & Datainizio & "' as DataInizio, "
        sql = sql & vbCrLf & "'" & DataFine & "' as DataFine, "
        sql = sql & vbCrLf & " tmpbilancio.idareaBil, "
        sql = sql & vbCrLf & " OrdineBilancio.ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro as idmacro, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura as natura, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice as IdCodice, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.Conto as conto,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi as gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi as sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.Dettagli as dettagli, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem as budgetitem, "
        sql = sql & vbCrLf & " SUM(TmpBilancio.ParzialeEuroConto) As Importo,"
        sql = sql & vbCrLf & " sum(TmpBilancio.AnnoPrecedente) as AnnoPrecedente"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " OrdineBilancio "
        sql = sql & vbCrLf & " INNER JOIN GruppiCogeRiclCee ON OrdineBilancio.IDMacro = GruppiCogeRiclCee.IDMacro "
        sql = sql & vbCrLf & " left outer  JOIN gruppicoge ON GruppiCogeRiclCee.IdCodice = gruppicoge.Idgruppi "
        sql = sql & vbCrLf & "                               AND"
        sql = sql & vbCrLf & "                                GruppiCogeRiclCee.IDMacroContiCoge = gruppicoge.IDMacro "
        sql = sql & vbCrLf & " INNER JOIN TmpBilancio ON gruppicoge.IDGruppo = TmpBilancio.IDgruppocoge"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " tmpbilancio.idareaBil, "
        sql = sql & vbCrLf & " OrdineBilancio.ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.Conto,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.Dettagli, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem "
        ' A group is kept when either sum is nonzero. For example, a current total of 0 with a
        ' prior-year total of 150 still gives a row. Only groups where both sums are 0 drop out.
        sql = sql & vbCrLf & " HAVING      (NOT (SUM(TmpBilancio.ParzialeEuroConto) = 0)) or (NOT (SUM(TmpBilancio.AnnoPrecedente) = 0))"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " tmpbilancio.idareaBil, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.Conto,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, "
        sql = sql & vbCrLf & " SUM(TmpBilancio.ParzialeEuroConto)  DESC"
        EseguiSqlComm(sql)

        sql = "drop view BilancioOng"
        EseguiSqlComm(sql)
        ' From here a failure goes to L2, which shows the error text and then continues with the
        ' statement after the one that failed.
        On Error GoTo L2
        
        ' One row per distinct combination of area, mastro, macro, nature, code, account, group,
        ' subgroup, detail and budget item, with the current and prior amounts summed. There is no
        ' HAVING, so combinations whose sums are both zero are still listed.
        sql = " CREATE VIEW [BilancioOng] AS "
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " TOP 100 PERCENT "
        sql = sql & vbCrLf & " tmpbilancio.idareaBil, "
        sql = sql & vbCrLf & " tmpbilancio.IDMastro, "
        sql = sql & vbCrLf & " tmpbilancio.IDMacro as idmacro, "
        sql = sql & vbCrLf & " tmpbilancio.Natura as natura, "
        sql = sql & vbCrLf & " tmpbilancio.IdCodice, "
        sql = sql & vbCrLf & " tmpbilancio.Conto,"
        sql = sql & vbCrLf & " tmpbilancio.Gruppi, "
        sql = sql & vbCrLf & " tmpbilancio.Sottogruppi, "
        sql = sql & vbCrLf & " tmpbilancio.dettagli, "
        sql = sql & vbCrLf & " tmpbilancio.BudgetItem, "
        sql = sql & vbCrLf & " SUM(TmpBilancio.ParzialeEuroConto) As Importo,"
        sql = sql & vbCrLf & " sum(TmpBilancio.AnnoPrecedente) as AnnoPrecedente"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " TmpBilancio "
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " tmpbilancio.idareaBil, "
        sql = sql & vbCrLf & " tmpbilancio.IDMastro, "
        sql = sql & vbCrLf & " tmpbilancio.IDMacro, "
        sql = sql & vbCrLf & " tmpbilancio.Natura, "
        sql = sql & vbCrLf & " tmpbilancio.IdCodice, "
        sql = sql & vbCrLf & " tmpbilancio.Conto,"
        sql = sql & vbCrLf & " tmpbilancio.Gruppi, "
        sql = sql & vbCrLf & " tmpbilancio.Sottogruppi, "
        sql = sql & vbCrLf & " tmpbilancio.dettagli, "
        sql = sql & vbCrLf & " tmpbilancio.BudgetItem"
        EseguiSqlComm(sql)
        ' IntestaFoglio uses i as its own loop counter. For that reason the row cursor is set to 6
        ' only after this call.
        IntestaFoglio(Datainizio, DataFine, C_Progetto, C_Sede, C_Stato)

        ' Break detection in the loop relies on this order. Rows of the same area, code and group
        ' must be adjacent, or a key seen again later opens a second block with its own header and
        ' total.
        sql = "select * from BilancioOng "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " IDMastro, "
        sql = sql & vbCrLf & " idareaBil, "
        sql = sql & vbCrLf & " IdCodice, "
        sql = sql & vbCrLf & " Conto,"
        sql = sql & vbCrLf & " Gruppi, "
        sql = sql & vbCrLf & " Sottogruppi, "
        sql = sql & vbCrLf & " importo  desc"

        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        MyXl.Application.Visible = True

        ' With the keys cleared, the first row opens every level.
        memorySottoGruppi = ""
        memoryGruppi = ""
        memoryQuadro = ""
        MemoryArea = 0
        If rrcd1.EOF Then
        Else


            ' Body rows start below the header block, and every header and total routine moves i
            ' forward from here. Example: with all levels opening on the first row, the quadro
            ' title lands on row 7, the area on row 9, the group on row 11, the subgroup on rows
            ' 12–13, and the first detail row on row 15, which equals RigaInizioSottoGruppi.
            i = 6
            RigaAttivo = 0
            RigaPassivo = 0

            While Not rrcd1.EOF
                With rrcd1
                    ' The remembered keys still describe the previous row here. Blocks close
                    ' innermost first, so each total row sits inside its parent block's SUM range
                    ' and before the parent's own total.
                    If Not IsNothing.IsNt(memorySottoGruppi) And
                    Not memorySottoGruppi = .Fields("sottogruppi").Value Then
                        TotaleSottoGruppi()
                    End If
                    If Not IsNothing.IsNt(memoryGruppi) And
                    Not memoryGruppi = .Fields("gruppi").Value Then
                        TotaleGruppi()
                    End If

                    ' The area closes whenever the id changes, even while the group stays the
                    ' same.
                    If Not MemoryArea = .Fields("idareabil").Value And Not IsNothing.IsNt(MemoryArea) Then
                        TotaleArea()
                    End If

                    If Not IsNothing.IsNt(memoryQuadro) And
                    Not memoryQuadro = .Fields("Natura").Value Then
                        TotaleQuadro()
                    End If

                    ' Headers open outermost first. A new quadro opens on the first row or when
                    ' Natura changes, but never for a null Natura. An area opens only for a
                    ' non-null id that differs from the current one.
                    If Not IsNothing.IsNt(.Fields("Natura").Value) And
                    (IsNothing.IsNt(memoryQuadro) Or Not memoryQuadro = .Fields("Natura").Value) Then
                        IntestaQuadro(Datainizio, DataFine)
                    End If
                    If Not IsNothing.IsNt(.Fields("idareabil").Value) And
                      Not MemoryArea = .Fields("idareabil").Value Then
                        IntestaArea()
                    End If

                    ' A group header opens whenever the group differs from the remembered one.
                    ' IntestaGruppi itself skips rows whose group is null.
                    If IsNothing.IsNt(memoryGruppi) Or
                   Not memoryGruppi = .Fields("gruppi").Value Then
                        IntestaGruppi()
                    End If
                    If IsNothing.IsNt(memorySottoGruppi) Or
                    Not memorySottoGruppi = .Fields("sottogruppi").Value Then
                        IntestaSottoGruppi()
                    End If
                    ' Each detail row gets its own row below the last header or total. Its amounts
                    ' in C and G are what every SUM above picks up.
                    i = i + 1

                    MyXl.Application.Cells.Item(i, 1).Select()

                    MyXl.Application.Cells.Item(i, 1).value = .Fields("BudgetItem").Value
                    ' Column B shows the detail text when there is one, otherwise the account
                    ' name.
                    If Not IsNothing.IsNt(.Fields("Dettagli").Value) Then
                        MyXl.Application.Cells.Item(i, 2).value = .Fields("Dettagli").Value

                    Else
                        MyXl.Application.Cells.Item(i, 2).value = .Fields("Conto").Value
                    End If

                    ' Rows with IdMacro 99 have both amounts negated before they are written. For
                    ' example, an importo of 250 is shown as -250.
                    If .Fields("IdMacro").Value = 99 Then
                        MyXl.Application.Cells.Item(i, 3).value = .Fields("importo").Value * (-1)
                        MyXl.Application.Cells.Item(i, 7).value = .Fields("AnnoPrecedente").Value * (-1)
                    Else
                        MyXl.Application.Cells.Item(i, 3).value = .Fields("importo").Value

                        MyXl.Application.Cells.Item(i, 7).value = .Fields("AnnoPrecedente").Value
                    End If
                    If .Fields("IdMacro").Value = 99 Then
                        MyXl.Application.Cells.Item(i, 3).value = .Fields("importo").Value * (-1)
                        MyXl.Application.Cells.Item(i, 7).value = .Fields("AnnoPrecedente").Value * (-1)
                    End If

                    If .Fields("IdMacro").Value = 99 Then
                        MyXl.Application.Cells.Item(i, 3).value = .Fields("importo").Value * (-1)
                        MyXl.Application.Cells.Item(i, 7).value = .Fields("AnnoPrecedente").Value * (-1)
                    End If

                End With
                rrcd1.MoveNext()

            End While

            ' After the last row every open level is closed, innermost first. This matches the
            ' order inside the loop, so each total still falls inside its parent's range.
            TotaleSottoGruppi()
            TotaleIdCodice()
            TotaleGruppi()
            TotaleArea()
            TotaleQuadro()

            ' The balance-sheet result goes one row below the last total. RigaAttivo and
            ' RigaPassivo are cleared at the start of each run, and the row is written only
            ' when both sections closed.
            If RigaAttivo > 0 And RigaPassivo > 0 Then
                Stringa = "=E" & RigaAttivo & "-E" & RigaPassivo
                MyXl.Application.Cells.Item(i + 1, 5).value = Stringa
                MyXl.Application.Cells.Item(i + 1, 2).value = "Utile (Perdita) Esercizio (Patrimoniale) "
            End If
        End If
' Cleanup is reached by falling through after the loop or after an empty result. It closes the
' recordset, reselects A1, hides Excel and clears TblInput.
L0:
        Close_rrcd()

        MyXl.Application.Cells.Item(1, 1).Select()
        MyXl.Application.Visible = False

        TblInput = ""


        ' Ends the normal path before the handler at L2.
        Exit Sub
        Resume L0
' Shows the error text, then resumes at the statement after the one that failed. A single bad
' field or cell therefore does not stop the rest of the sheet.
L2:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Runs the same sequence as Excel_BilancioMSC step for step: area tagging, the two views, the
    ''' header, the grouped walk and the closing totals. It also has the same error handling and
    ''' cleanup.
    ''' </summary>
    Public Sub Excel_Bilancio(ByRef Datainizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Double, ByRef C_Stato As Double)
        ' Errors in the view drops, the area updates and the BilancioOng1 creation are skipped.
        On Error Resume Next
        sql = "drop view BilancioOng1"
        EseguiSqlComm(sql)

        sql = "update tmpbilancio set idareabil = (select idareabil from AreaBilOng A where a.idconto=tmpbilancio.idconto)"
        EseguiSqlComm(sql)
        ' Only rows left null by the account mapping take their area from the project mapping.
        sql = "update tmpbilancio set idareabil = (select idareabil from AreaBilprogetti A where a.idprogetto=tmpbilancio.idprogettorendiconto ) where  idareabil is null"
        EseguiSqlComm(sql)

        sql = " CREATE VIEW [BilancioOng1] AS "
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " TOP 100 PERCENT "
        sql = sql & vbCrLf & "'" & Datainizio & "' as DataInizio, "
        sql = sql & vbCrLf & "'" & DataFine & "' as DataFine, "
        sql = sql & vbCrLf & " tmpbilancio.idareaBil, "
        sql = sql & vbCrLf & " OrdineBilancio.ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro as idmacro, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura as natura, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice as IdCodice, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.Conto as conto,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi as gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi as sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.Dettagli as dettagli, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem as budgetitem, "
        sql = sql & vbCrLf & " SUM(TmpBilancio.ParzialeEuroConto) As Importo,"
        sql = sql & vbCrLf & " sum(TmpBilancio.AnnoPrecedente) as AnnoPrecedente"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " OrdineBilancio "
        sql = sql & vbCrLf & " INNER JOIN GruppiCogeRiclCee ON OrdineBilancio.IDMacro = GruppiCogeRiclCee.IDMacro "
        sql = sql & vbCrLf & " left outer  JOIN gruppicoge ON GruppiCogeRiclCee.IdCodice = gruppicoge.Idgruppi "
        sql = sql & vbCrLf & "                               AND"
        sql = sql & vbCrLf & "                                GruppiCogeRiclCee.IDMacroContiCoge = gruppicoge.IDMacro "
        sql = sql & vbCrLf & " INNER JOIN TmpBilancio ON gruppicoge.IDGruppo = TmpBilancio.IDgruppocoge"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " tmpbilancio.idareaBil, "
        sql = sql & vbCrLf & " OrdineBilancio.ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.Conto,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.Dettagli, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem "
        ' Groups whose current and prior sums are both zero are left out of BilancioOng1.
        sql = sql & vbCrLf & " HAVING      (NOT (SUM(TmpBilancio.ParzialeEuroConto) = 0)) or (NOT (SUM(TmpBilancio.AnnoPrecedente) = 0))"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " tmpbilancio.idareaBil, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.Conto,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, "
        sql = sql & vbCrLf & " SUM(TmpBilancio.ParzialeEuroConto)  DESC"
        EseguiSqlComm(sql)

        sql = "drop view BilancioOng"
        EseguiSqlComm(sql)
        ' Failures from here on go to L2, which reports them and carries on with the next
        ' statement.
        On Error GoTo L2

        sql = " CREATE VIEW [BilancioOng] AS "
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " TOP 100 PERCENT "
        sql = sql & vbCrLf & " tmpbilancio.idareaBil, "
        sql = sql & vbCrLf & " tmpbilancio.IDMastro, "
        sql = sql & vbCrLf & " tmpbilancio.IDMacro as idmacro, "
        sql = sql & vbCrLf & " tmpbilancio.Natura as natura, "
        sql = sql & vbCrLf & " tmpbilancio.IdCodice, "
        sql = sql & vbCrLf & " tmpbilancio.Conto,"
        sql = sql & vbCrLf & " tmpbilancio.Gruppi, "
        sql = sql & vbCrLf & " tmpbilancio.Sottogruppi, "
        sql = sql & vbCrLf & " tmpbilancio.dettagli, "
        sql = sql & vbCrLf & " tmpbilancio.BudgetItem, "
        sql = sql & vbCrLf & " SUM(TmpBilancio.ParzialeEuroConto) As Importo,"
        sql = sql & vbCrLf & " sum(TmpBilancio.AnnoPrecedente) as AnnoPrecedente"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " TmpBilancio "
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " tmpbilancio.idareaBil, "
        sql = sql & vbCrLf & " tmpbilancio.IDMastro, "
        sql = sql & vbCrLf & " tmpbilancio.IDMacro, "
        sql = sql & vbCrLf & " tmpbilancio.Natura, "
        sql = sql & vbCrLf & " tmpbilancio.IdCodice, "
        sql = sql & vbCrLf & " tmpbilancio.Conto,"
        sql = sql & vbCrLf & " tmpbilancio.Gruppi, "
        sql = sql & vbCrLf & " tmpbilancio.Sottogruppi, "
        sql = sql & vbCrLf & " tmpbilancio.dettagli, "
        sql = sql & vbCrLf & " tmpbilancio.BudgetItem"
        EseguiSqlComm(sql)
        ' The header block fills rows 1–7, and the loop variable inside it leaves i changed. The
        ' cursor is reset below, after this call.
        IntestaFoglio(Datainizio, DataFine, C_Progetto, C_Sede, C_Stato)

        ' The order of IDMastro, area, code, account, group and subgroup keeps rows of one block
        ' adjacent, which the break tests in the loop need.
        sql = "select * from BilancioOng "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " IDMastro, "
        sql = sql & vbCrLf & " idareaBil, "
        sql = sql & vbCrLf & " IdCodice, "
        sql = sql & vbCrLf & " Conto,"
        sql = sql & vbCrLf & " Gruppi, "
        sql = sql & vbCrLf & " Sottogruppi, "
        sql = sql & vbCrLf & " importo  desc"

        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        MyXl.Application.Visible = True
        
        memorySottoGruppi = ""
        memoryGruppi = ""
        memoryQuadro = ""
        ' 0 stands for "no area yet", so the first row with an area id opens one.
        MemoryArea = 0
        If rrcd1.EOF Then
        Else

            i = 6
            RigaAttivo = 0
            RigaPassivo = 0

            ' Each pass closes the blocks the previous row belonged to when their key changes,
            ' opens new ones, then writes one detail row.
            While Not rrcd1.EOF
                With rrcd1
                    If Not IsNothing.IsNt(memorySottoGruppi) And
                 Not memorySottoGruppi = .Fields("sottogruppi").Value Then
                        TotaleSottoGruppi()
                    End If
                    If Not IsNothing.IsNt(memoryGruppi) And
                   Not memoryGruppi = .Fields("gruppi").Value Then
                        TotaleGruppi()
                    End If

                    ' An area total is written when the area id changes and an area has been
                    ' remembered.
                    If Not MemoryArea = .Fields("idareabil").Value And Not IsNothing.IsNt(MemoryArea) Then
                        TotaleArea()
                    End If

                    If Not IsNothing.IsNt(memoryQuadro) And
                     Not memoryQuadro = .Fields("Natura").Value Then
                        TotaleQuadro()
                    End If

                    If Not IsNothing.IsNt(.Fields("Natura").Value) And
                    (IsNothing.IsNt(memoryQuadro) Or Not memoryQuadro = .Fields("Natura").Value) Then
                        IntestaQuadro(Datainizio, DataFine)
                    End If
                    If Not IsNothing.IsNt(.Fields("idareabil").Value) And
                     Not MemoryArea = .Fields("idareabil").Value Then
                        IntestaArea()
                    End If

                    ' Group and subgroup headers open on the first row or when their text changes.
                    If IsNothing.IsNt(memoryGruppi) Or
                  Not memoryGruppi = .Fields("gruppi").Value Then
                        IntestaGruppi()
                    End If
                    If IsNothing.IsNt(memorySottoGruppi) Or
             Not memorySottoGruppi = .Fields("sottogruppi").Value Then
                        IntestaSottoGruppi()
                    End If
                    ' Moves to a fresh row for the detail line. Its C and G values feed every
                    ' enclosing SUM.
                    i = i + 1

                    MyXl.Application.Cells.Item(i, 1).Select()

                    MyXl.Application.Cells.Item(i, 1).value = .Fields("BudgetItem").Value
                    If Not IsNothing.IsNt(.Fields("Dettagli").Value) Then
                        MyXl.Application.Cells.Item(i, 2).value = .Fields("Dettagli").Value

                    Else
                        MyXl.Application.Cells.Item(i, 2).value = .Fields("Conto").Value
                    End If

                    ' IdMacro 99 rows are written with both amounts sign-reversed.
                    If .Fields("IdMacro").Value = 99 Then
                        MyXl.Application.Cells.Item(i, 3).value = .Fields("importo").Value * (-1)
                        MyXl.Application.Cells.Item(i, 7).value = .Fields("AnnoPrecedente").Value * (-1)
                    Else
                        MyXl.Application.Cells.Item(i, 3).value = .Fields("importo").Value

                        MyXl.Application.Cells.Item(i, 7).value = .Fields("AnnoPrecedente").Value
                    End If
                    If .Fields("IdMacro").Value = 99 Then
                        MyXl.Application.Cells.Item(i, 3).value = .Fields("importo").Value * (-1)
                        MyXl.Application.Cells.Item(i, 7).value = .Fields("AnnoPrecedente").Value * (-1)

                    End If

                    If .Fields("IdMacro").Value = 99 Then
                        MyXl.Application.Cells.Item(i, 3).value = .Fields("importo").Value * (-1)
                        MyXl.Application.Cells.Item(i, 7).value = .Fields("AnnoPrecedente").Value * (-1)
                    End If

                End With
                rrcd1.MoveNext()

            End While

            ' Closes subgroup, code, group, area and quadro in that order after the last row.
            TotaleSottoGruppi()
            TotaleIdCodice()
            TotaleGruppi()
            TotaleArea()
            TotaleQuadro()

            ' Example: with RigaAttivo 40 and RigaPassivo 80 the formula is =E40-E80. It goes in
            ' column E one row below the last total, with the label in column B.
            If RigaAttivo > 0 And RigaPassivo > 0 Then
                Stringa = "=E" & RigaAttivo & "-E" & RigaPassivo
                MyXl.Application.Cells.Item(i + 1, 5).value = Stringa
                MyXl.Application.Cells.Item(i + 1, 2).value = "Utile (Perdita) Esercizio (Patrimoniale) "
            End If
        End If
L0:
        Close_rrcd()

        MyXl.Application.Cells.Item(1, 1).Select()
        MyXl.Application.Visible = False

        TblInput = ""


        Exit Sub
        Resume L0
' Reports the error and resumes after the failing statement.
L2:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Opens a new quadro with a title row spanning columns A to I. Example: with i at 6 the title
    ''' goes on row 7 and RigaInizioQuadro becomes 8, so the quadro SUM starts below the title.
    ''' </summary>
    Private Sub IntestaQuadro(ByRef Datainizio As Date, ByRef DataFine As Date)
        memoryQuadro = rrcd1.Fields("Natura").Value
        i = i + 1
        For N = 1 To 9
            MyXl.Application.Cells.Item(i, N).Select()
            MyXl.Application.Cells.Item(i, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 18
            End With
            With MyXl.Application.Selection.Interior

                .ColorIndex = 44

            End With
        Next N
        ' The title combines the nature with the period bounds in their string form.
        MyXl.Application.Cells.Item(i, 1).value = rrcd1.Fields("Natura").Value & " dal " & Datainizio & " al " & DataFine

        MyXl.Application.Cells.Item(i, 1).Font.Bold = True
        i = i + 1
        RigaInizioQuadro = i
    End Sub
    ''' <summary>
    ''' Opens a code block headed by the prefix of IdCodice before its first dot. It records the
    ''' label used later by TotaleIdCodice, and errors here are skipped.
    ''' </summary>
    Private Sub IntestaIdCodice()
        On Error Resume Next
        Lung = 0

        ' Example: for IdCodice "12.3", InStr gives 3 and Lung becomes 2, so memoryIdCodice is
        ' "12". With no dot, InStr gives 0 and Lung becomes -1, which the next line turns into the
        ' full length.
        Lung = InStr(1, rrcd1.Fields("IdCodice").Value, ".") - 1

        If Lung < 0 Then Lung = Len(rrcd1.Fields("IdCodice").Value)
        If IsNothing.IsNt(Lung) Then
            Lung = Len(rrcd1.Fields("IdCodice").Value)
        End If

        memoryIdCodice = Mid(rrcd1.Fields("IdCodice").Value, 1, Lung)
        MemoryConto = rrcd1.Fields("Conto").Value
        i = i + 1
        For N = 1 To 9
            MyXl.Application.Cells.Item(i, N).Select()
            MyXl.Application.Cells.Item(i, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 10
            End With
            With MyXl.Application.Selection.Interior

                .ColorIndex = 36

            End With
        Next N
        MyXl.Application.Cells.Item(i, 1).value = rrcd1.Fields("IdCodice").Value
        MyXl.Application.Cells.Item(i, 2).value = rrcd1.Fields("Conto").Value


        i = i + 1
        ' The range starts two rows below the header row, because i has already moved past it
        ' before adding one.
        RigaInizioIdCodice = i + 1
    End Sub
    ''' <summary>
    ''' Like IntestaIdCodice, but it keeps the whole IdCodice as the remembered key instead of the
    ''' part before the first dot.
    ''' </summary>
    Private Sub IntestaIdCodice1()
        On Error Resume Next


        Lung = Len(rrcd1.Fields("IdCodice").Value)

        memoryIdCodice = Mid(rrcd1.Fields("IdCodice").Value, 1, Lung)
        MemoryConto = rrcd1.Fields("Conto").Value
        i = i + 1
        For N = 1 To 9
            MyXl.Application.Cells.Item(i, N).Select()
            MyXl.Application.Cells.Item(i, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 10
            End With
            With MyXl.Application.Selection.Interior

                .ColorIndex = 36

            End With
        Next N
        MyXl.Application.Cells.Item(i, 1).value = rrcd1.Fields("IdCodice").Value
        MyXl.Application.Cells.Item(i, 2).value = rrcd1.Fields("Conto").Value


        i = i + 1
        RigaInizioIdCodice = i + 1
    End Sub
    ''' <summary>
    ''' Opens an area block on the next row, remembers its id and writes a label built from the id
    ''' plus the description CaricaValore returns from areebilanci.
    ''' </summary>
    Private Sub IntestaArea()
        On Error Resume Next

        i = i + 1


        MemoryArea = rrcd1.Fields("idareabil").Value
        For N = 1 To 9
            MyXl.Application.Cells.Item(i, N).Select()
            MyXl.Application.Cells.Item(i, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 10
            End With
            With MyXl.Application.Selection.Interior

                .ColorIndex = 40

            End With
        Next N
        MyXl.Application.Cells.Item(i, 2).value = "Area attività " & rrcd1.Fields("idareabil").Value & " " & CaricaValore("areebilanci", "descrizione", "idareabil", rrcd1.Fields("idareabil").Value)

        i = i + 1
        ' The area SUM range starts one row below the row after the header.
        RigaInizioArea = i + 1
    End Sub
    ''' <summary>
    ''' Opens a group block. It writes the IdCodice prefix before the first dot in column A and the
    ''' group name in column B.
    ''' </summary>
    Private Sub IntestaGruppi()
        On Error Resume Next
        ' Both start rows are cleared before the null check. A row without a group therefore
        ' leaves no stale start row from an earlier block for the group and subgroup totals.
        RigaInizioSottoGruppi = 0
        RigaInizioGruppi = 0
        If IsNothing.IsNt(rrcd1.Fields("gruppi").Value) Then
            Exit Sub
        End If

        i = i + 1
        memoryGruppi = rrcd1.Fields("gruppi").Value
        For N = 1 To 9
            MyXl.Application.Cells.Item(i, N).Select()
            MyXl.Application.Cells.Item(i, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 10
            End With
            With MyXl.Application.Selection.Interior

                .ColorIndex = 36

            End With
        Next N
        ' Same dot-prefix rule as IntestaIdCodice. Example: "12.3" gives "12", and a code without
        ' a dot is kept whole.
        Dim Lung As Integer
        Lung = 0
        Lung = InStr(1, rrcd1.Fields("IdCodice").Value, ".") - 1
        If Lung < 0 Then
            Lung = Len(rrcd1.Fields("IdCodice").Value)
        End If
        If IsNothing.IsNt(Lung) Then
            Lung = Len(rrcd1.Fields("IdCodice").Value)
        End If

        MyXl.Application.Cells.Item(i, 1).value = Mid(rrcd1.Fields("IdCodice").Value, 1, Lung)
        MyXl.Application.Cells.Item(i, 2).value = rrcd1.Fields("gruppi").Value


        i = i + 1

        ' The group SUM range begins two rows below the header row, which is where the subgroup
        ' header lines start.
        RigaInizioGruppi = i + 1
    End Sub
    ''' <summary>
    ''' Opens a subgroup with two rows: the code on the current row, then the subgroup name on the
    ''' next. It records the first detail row as the start of the subgroup SUM range.
    ''' </summary>
    Private Sub IntestaSottoGruppi()
        On Error Resume Next
        ' Cleared first, so a row without a subgroup leaves a zero start row and writes nothing.
        RigaInizioSottoGruppi = 0
        If IsNothing.IsNt(rrcd1.Fields("sottogruppi").Value) Then
            Exit Sub

        End If
        ' This row has not been advanced past yet, so the code line reuses the row left free after
        ' the group header.
        For N = 1 To 9
            MyXl.Application.Cells.Item(i, N).Select()
            MyXl.Application.Cells.Item(i, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 10
            End With
            With MyXl.Application.Selection.Interior

                .ColorIndex = 36

            End With
        Next N


        MyXl.Application.Cells.Item(i, 1).value = rrcd1.Fields("IdCodice").Value


        i = i + 1
        memorySottoGruppi = rrcd1.Fields("sottogruppi").Value
        For N = 1 To 3
            MyXl.Application.Cells.Item(i, N).Select()
            MyXl.Application.Cells.Item(i, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 10
            End With
            With MyXl.Application.Selection.Interior

                .ColorIndex = 36

            End With
        Next N

        MyXl.Application.Cells.Item(i, 1).value = rrcd1.Fields("IdCodice").Value
        MyXl.Application.Cells.Item(i, 2).value = rrcd1.Fields("sottogruppi").Value


        i = i + 1
        ' Example: with the code line on row 12 and the name on row 13, i ends at 14 and the range
        ' starts at 15, the first detail row.
        RigaInizioSottoGruppi = i + 1
    End Sub

    ''' <summary>
    ''' Closes the current quadro on row i, which was left there by the total before it. It sums
    ''' columns C and G from RigaInizioQuadro into E and I. For Patrimonio Passivo and Oneri it also
    ''' writes a result row. Every start row is then reset below the block.
    ''' </summary>
    Private Sub TotaleQuadro()
        If IsNothing.IsNt(memoryQuadro) Then Exit Sub


        For N = 1 To 9
            MyXl.Application.Cells.Item(i, N).Select()
            MyXl.Application.Cells.Item(i, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 18
            End With
            With MyXl.Application.Selection.Interior

                .ColorIndex = 44

            End With
        Next N
        ' Example: with RigaInizioQuadro 8 and i 60 this gives =SUM(C8:C60) in E60. Subtotals in D
        ' are outside column C and are not counted again.
        Stringa = "=SUM(C" & RigaInizioQuadro & ":C" & i & ")"
        MyXl.Application.Cells.Item(i, 5).value = Stringa
        MyXl.Application.Cells.Item(i, 2).value = "Totale  " & memoryQuadro
        Stringa = "=SUM(G" & RigaInizioQuadro & ":G" & i & ")"
        MyXl.Application.Cells.Item(i, 9).value = Stringa
        ' Remembers where the assets total is, for the result row written when the liabilities
        ' close.
        If memoryQuadro = "Patrimonio Attivo" Then
            RigaAttivo = i
        End If
        ' Closing the liabilities records their row and writes assets minus liabilities on the
        ' next row. This happens only if an assets total was already written.
        If memoryQuadro = "Patrimonio Passivo" Then

            For N = 1 To 9
                MyXl.Application.Cells.Item(i, N).Select()
                MyXl.Application.Cells.Item(i, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 18
                End With
                With MyXl.Application.Selection.Interior

                    .ColorIndex = 44

                End With
            Next N
            RigaPassivo = i
            i = i + 1

            For N = 1 To 9
                MyXl.Application.Cells.Item(i, N).Select()
                MyXl.Application.Cells.Item(i, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 18
                End With
                With MyXl.Application.Selection.Interior

                    .ColorIndex = 44

                End With
            Next N
            ' Example: with assets on row 40 and liabilities on row 80, row 81 gets =E40-E80 and
            ' =I40-I80.
            If RigaAttivo > 0 Then
                Stringa = "=E" & RigaAttivo & "-E" & RigaPassivo
                MyXl.Application.Cells.Item(i, 5).value = Stringa
                Stringa = "=I" & RigaAttivo & "-I" & RigaPassivo
                MyXl.Application.Cells.Item(i, 9).value = Stringa
                MyXl.Application.Cells.Item(i, 2).value = "Utile (Perdita) Esercizio  "
            End If
        End If
        ' Remembers the income total row for the result written when Oneri closes.
        If memoryQuadro = "Proventi" Then
            RigaProventi = i

        End If
        ' Closing Oneri records its row, then writes Proventi minus Oneri for both years on the
        ' next row.
        If memoryQuadro = "Oneri" Then
            RigaOneri = i

            For N = 1 To 9
                MyXl.Application.Cells.Item(i, N).Select()
                MyXl.Application.Cells.Item(i, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 18
                End With
                With MyXl.Application.Selection.Interior

                    .ColorIndex = 44

                End With
            Next N
            i = i + 1

            For N = 1 To 9
                MyXl.Application.Cells.Item(i, N).Select()
                MyXl.Application.Cells.Item(i, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 18
                End With
                With MyXl.Application.Selection.Interior

                    .ColorIndex = 44

                End With
            Next N

            Stringa = "=E" & RigaProventi & "-E" & RigaOneri
            MyXl.Application.Cells.Item(i, 5).value = Stringa
            Stringa = "=I" & RigaProventi & "-I" & RigaOneri
            MyXl.Application.Cells.Item(i, 9).value = Stringa
            MyXl.Application.Cells.Item(i, 2).value = "Utile (Perdita) Esercizio  "


        End If

        ' Every start row moves below this block, so the next quadro's sums do not reach back into
        ' it.
        i = i + 1
        RigaInizioQuadro = i
        RigaInizioIdCodice = i
        RigaInizioSottoGruppi = i
        RigaInizioGruppi = i

    End Sub
    ''' <summary>
    ''' Writes the code total on the next row, with partial sums in D and H from RigaInizioIdCodice
    ''' down to this row. It does nothing while no code is remembered.
    ''' </summary>
    Private Sub TotaleIdCodice()
        If IsNothing.IsNt(memoryIdCodice) Then Exit Sub


        i = i + 1

        ' Bolds one cell per recordset field except the last, before the fixed nine-column
        ' formatting.
        For N = 1 To rrcd1.Fields.Count - 1
            MyXl.Application.Cells.Item(i, N).Font.Bold = True

        Next N
        For N = 1 To 9
            MyXl.Application.Cells.Item(i, N).Select()
            MyXl.Application.Cells.Item(i, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 10
            End With
            With MyXl.Application.Selection.Interior

                .ColorIndex = 36

            End With
        Next N

        MyXl.Application.Cells.Item(i, 1).value = memoryIdCodice
        ' Example: with RigaInizioIdCodice 15 and the total on row 20, D20 gets =SUM(C15:C20).
        Stringa = "=SUM(C" & RigaInizioIdCodice & ":C" & i & ")"
        MyXl.Application.Cells.Item(i, 4).value = Stringa
        Stringa = "=SUM(G" & RigaInizioIdCodice & ":G" & i & ")"
        MyXl.Application.Cells.Item(i, 8).value = Stringa
        MyXl.Application.Cells.Item(i, 2).value = "Totale  " & memoryIdCodice & " " & MemoryConto

    End Sub
    ''' <summary>
    ''' Writes on the current row, first moving down when column B of that row is already used,
    ''' then advances. The group partial totals go in columns D and H.
    ''' </summary>
    Private Sub TotaleGruppi()
        ' No total without a remembered group or a start row.
        If IsNothing.IsNt(memoryGruppi) Then Exit Sub

        If IsNothing.IsNt(RigaInizioGruppi) Then Exit Sub
        If Not IsNothing.IsNt(MyXl.Application.Cells.Item(i, 2).value) Then i = i + 1


        For N = 1 To 9
            MyXl.Application.Cells.Item(i, N).Select()
            MyXl.Application.Cells.Item(i, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 10
            End With
            With MyXl.Application.Selection.Interior

                .ColorIndex = 36

            End With
        Next N
        ' Example: with RigaInizioGruppi 13 and the total on row 19, D19 gets =SUM(C13:C19). This
        ' includes the subgroup total rows, whose sums are in D and not in C.
        Stringa = "=SUM(C" & RigaInizioGruppi & ":C" & i & ")"
        MyXl.Application.Cells.Item(i, 4).value = Stringa
        Stringa = "=SUM(G" & RigaInizioGruppi & ":G" & i & ")"
        MyXl.Application.Cells.Item(i, 8).value = Stringa
        MyXl.Application.Cells.Item(i, 2).value = "Totale  " & memoryGruppi
        ' Leaves i on the row after the total for the next block.
        i = i + 1

    End Sub
    ''' <summary>
    ''' Closes the current area one row below the cursor, with partial sums in D and H, and labels
    ''' it with the description CaricaValore returns for MemoryArea.
    ''' </summary>
    Private Sub TotaleArea()
        If IsNothing.IsNt(MemoryArea) Then Exit Sub

        If IsNothing.IsNt(RigaInizioArea) Then Exit Sub


        ' Moves down first, so one row sits between the last group total and the area total.
        i = i + 1
        For N = 1 To 9
            MyXl.Application.Cells.Item(i, N).Select()
            MyXl.Application.Cells.Item(i, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 10
            End With
            With MyXl.Application.Selection.Interior

                .ColorIndex = 40

            End With
        Next N
        ' Example: with RigaInizioArea 11 and the total on row 21, D21 gets =SUM(C11:C21).
        Stringa = "=SUM(C" & RigaInizioArea & ":C" & i & ")"
        MyXl.Application.Cells.Item(i, 4).value = Stringa
        Stringa = "=SUM(G" & RigaInizioArea & ":G" & i & ")"
        MyXl.Application.Cells.Item(i, 8).value = Stringa
        MyXl.Application.Cells.Item(i, 2).value = "Totale  " & CaricaValore("areebilanci", "descrizione", "idareabil", MemoryArea)
        i = i + 1
        ' The next area's range starts right after this total.
        RigaInizioArea = i

    End Sub
    ''' <summary>
    ''' Closes the current subgroup on the next row, with partial sums in D and H. It uses a smaller
    ''' font and no fill, unlike the other totals.
    ''' </summary>
    Private Sub TotaleSottoGruppi()
        ' A zero or empty start row means no subgroup is open, so nothing is written.
        If IsNothing.IsNt(RigaInizioSottoGruppi) Then Exit Sub


        i = i + 1
        For N = 1 To 9
            MyXl.Application.Cells.Item(i, N).Select()
            MyXl.Application.Cells.Item(i, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 8.5
            End With
        Next N

        ' Example: with detail rows 15–17, the total goes on row 18 as =SUM(C15:C18) in D18, and
        ' the next subgroup range starts at 19.
        Stringa = "=SUM(C" & RigaInizioSottoGruppi & ":C" & i & ")"
        MyXl.Application.Cells.Item(i, 4).value = Stringa
        Stringa = "=SUM(G" & RigaInizioSottoGruppi & ":G" & i & ")"
        MyXl.Application.Cells.Item(i, 8).value = Stringa
        MyXl.Application.Cells.Item(i, 2).value = "Totale  " & memorySottoGruppi
        For N = 1 To 9
            MyXl.Application.Cells.Item(i, N).Font.Bold = True
        Next N
        i = i + 1
        RigaInizioSottoGruppi = i

    End Sub

    ''' <summary>
    ''' Fills the header block. Rows 1–5 of column A hold company data from datiazienda, row 6 holds
    ''' the selection label, and rows 6–7 hold the column headings. It then freezes the panes above
    ''' and to the left of C8.
    ''' </summary>
    Sub IntestaFoglio(ByRef Datainizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Double, ByRef C_Stato As Double)
        Dim appdatiazienda As New ADODB.Recordset
        ' Only the first row of datiazienda is used. Codice fiscale and partita IVA lines are
        ' written only when present.
        TblInput = "select * from datiazienda"
        appdatiazienda.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not appdatiazienda.EOF Then
            MyXl.Application.Cells.Item(1, 1).value = appdatiazienda.Fields("nome").Value
            MyXl.Application.Cells.Item(2, 1).value = appdatiazienda.Fields("Via").Value
            MyXl.Application.Cells.Item(3, 1).value = appdatiazienda.Fields("cap").Value & " " & appdatiazienda.Fields("città").Value
            If Not IsNothing.IsNt(appdatiazienda.Fields("Codicefiscale").Value) Then
                MyXl.Application.Cells.Item(4, 1).value = "Codice Fiscale " & appdatiazienda.Fields("Codicefiscale").Value
            End If
            If Not IsNothing.IsNt(appdatiazienda.Fields("PartitaIva").Value) Then
                MyXl.Application.Cells.Item(5, 1).value = "Partita Iva " & appdatiazienda.Fields("PartitaIva").Value
            End If
        End If

        ' Only one label is written. Project takes precedence over seat, and seat over state, each
        ' looked up through CaricaValore.
        If Not IsNothing.IsNt(C_Progetto) Then
            MyXl.Application.Cells.Item(6, 2).value = "Progetto " & CaricaValore("progetti", "Titolobreve", "ID", C_Progetto)
        ElseIf Not IsNothing.IsNt(C_Sede) Then
            MyXl.Application.Cells.Item(6, 2).value = "Sede " & CaricaValore("elencosedi", "città", "IDsede", C_Sede)
        ElseIf Not IsNothing.IsNt(C_Stato) Then
            MyXl.Application.Cells.Item(6, 2).value = "Stato " & CaricaValore("stati", "Descstato", "IDstato", C_Stato)
        End If

        xlSheet.Range("A6:E9").Select()
        MyXl.Application.Selection.Interior.ColorIndex = 36
        appdatiazienda.Close()
        MyXl.Application.Visible = True

        ' Column titles for the current-year part: classification, account, amount, partial and
        ' total in columns A to E.
        MyXl.Application.Cells.Item(7, 1).value = "Class."
        MyXl.Application.Cells.Item(7, 2).value = "Conto"
        MyXl.Application.Cells.Item(7, 3).value = "Importo"
        MyXl.Application.Cells.Item(7, 4).value = "Parziale"
        MyXl.Application.Cells.Item(7, 5).value = "Totale"
        MyXl.Application.Cells.Item(7, 7).value = "Parziale"

        MyXl.Application.Cells.Item(6, 6).value = "Es.Precedente"
        MyXl.Application.Cells.Item(7, 7).value = "Importo"
        MyXl.Application.Cells.Item(7, 8).value = "Parziale"
        MyXl.Application.Cells.Item(7, 9).value = "Totale"

        ' Freezing at C8 keeps rows 1–7 and columns A–B in view while scrolling.
        MyXl.Application.Cells.Item(8, 3).Select()

        MyXl.Application.ActiveWindow.FreezePanes = True

        '===intestazione colonne=====

        xlSheet.Range("F6:I6").Select()
        With MyXl.Application.Selection.Interior
            .ColorIndex = 36
        End With
        ' The F6:I6 title cells are centred and then merged into one cell.
        With MyXl.Application.Selection
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .ShrinkToFit = False
            .MergeCells = False
        End With
        MyXl.Application.Selection.Merge()

        ' These loops use the shared row counter i and leave it at 16. The callers reset it
        ' afterwards.
        For i = 1 To 15
            MyXl.Application.Cells.Item(6, i).Font.Bold = True
        Next

        For i = 1 To 15
            MyXl.Application.Cells.Item(7, i).Font.Bold = True
        Next i

        xlSheet.Range("F7:I7").Select()
        With MyXl.Application.Selection.Interior
            .ColorIndex = 36
        End With
    End Sub


End Module
