' Prepares and shows the lines held in a per-machine work table named TempLggBusta followed by
' NomePc, all through SQL built as strings and run on the shared connection cn.
' F_BP24CheckProgetto is the gate: when any line still has IdProgetto 0 after
' BP24ControllaProgetto, it runs BP24BAggiornaBLinesONG to stamp header values, reassign accounts
' and rederive project and group from Conti, then BP24Ridimensiona reloads the grid.
' BP24Aggiornariga re-derives accounts after a line changes, choosing its rules by whether
' PD_ProgR is above 10000001, and on one branch also recomputes each order-1 line's share in
' PercOneri. The form fields sql, NomePc, the PD_ values and the BP24 grid state are shared by all
' these methods.
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Normalizes and reassigns every line of the work table in a fixed order, then calls
    ''' BP24CalcolaPrezzo. Under On Error Resume Next a failing statement is skipped silently and
    ''' the following ones still run, so later steps can work on values an earlier step did not set.
    ''' </summary>
    Private Sub BP24BAggiornaBLinesONG()
        On Error Resume Next
        sql = "Update TempLggBusta" & NomePc & "  set Correzione = 0 where Correzione IS NULL"
        cn.Execute(sql)

        sql = "Update TempLggBusta" & NomePc & "  set Spunta = 0 where Spunta IS NULL"
        cn.Execute(sql)

        sql = "Update TempLggBusta" & NomePc & "  set definito = 0 where definito IS NULL"
        cn.Execute(sql)
        ' Each header value is stamped on every line, with no WHERE clause, only when it is set;
        ' an unset value leaves that column of the lines untouched.
        If Not IsNt(PD_ProgR) Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdProgettoRendiconto = " & PD_ProgR
            cn.Execute(sql)
        End If

        If Not IsNt(PD_SedeCom) Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdSedeCompetenza = " & PD_SedeCom
            cn.Execute(sql)
        End If
        If Not IsNt(PD_SedeAmm) Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdSedeAmm = " & PD_SedeAmm
            cn.Execute(sql)
        End If
        If Not IsNt(PD_Val) Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdValuta = " & PD_Val
            cn.Execute(sql)
        End If
        ' Clears the account on order-1 and order-2 lines whose project is above 10000001 and
        ' differs from PD_ProgR, so lines of the reporting project keep theirs at this step.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdConto = 0"
        sql = sql & vbCrLf & " WHERE ORDINE BETWEEN 1 and 2"
        sql = sql & vbCrLf & " AND IdProgetto > 10000001"
        sql = sql & vbCrLf & " AND NOT IdProgetto =" & PD_ProgR
        cn.Execute(sql)
        ' Order-1 lines above 10000001 are then cleared whatever their project, so among lines
        ' above 10000001 only order-2 lines of PD_ProgR still hold an account after both
        ' statements.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdConto = 0"
        sql = sql & vbCrLf & " WHERE ORDINE BETWEEN 1 and 1"
        sql = sql & vbCrLf & " AND IdProgetto > 10000001"
        cn.Execute(sql)
        ' Every order-2 line takes the lowest IdContoD listed in BustePagaStd2024 for its
        ' IdGruppo, replacing what the previous statements left; with no matching group row the
        ' subquery yields NULL.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET IdConto="
        sql = sql & vbCrLf & "  (SELECT Min(IdContoD) FROM  BustePagaStd2024 TM"
        sql = sql & vbCrLf & "              WHERE IdGruppoD =   TempLggBusta" & NomePc & ".IdGruppo"
        sql = sql & vbCrLf & "               )"
        sql = sql & vbCrLf & "Where Ordine = 2"
        cn.Execute(sql)
        ' All order-10 lines get the single account returned by F_ContoArrotondamento,
        ' concatenated into the text.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET IdConto=" & F_ContoArrotondamento()
        sql = sql & vbCrLf & "Where Ordine = 10"
        cn.Execute(sql)
        ' IdProgetto is rederived from Conti for every line; a line whose IdConto has no Conti row
        ' gets NULL.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdProgetto = (SELECT IdProgetto from Conti where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)

        ' Group follows the account's IdGruppoCoge except on order-2 lines, whose IdGruppo was the
        ' key used above to pick their account and is kept as it is.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdGruppo = (Select IdGruppoCoge from Conti where IdConto =TempLggBusta" & NomePc & ".idconto)"
        sql = sql & vbCrLf & "WHERE NOT Ordine = 2"
        cn.Execute(sql)
        BP24CalcolaPrezzo()
    End Sub
    ''' <summary>
    ''' Returns True only when no line of the work table has IdProgetto 0; otherwise it repairs the
    ''' lines, reloads the grid and returns False.
    ''' </summary>
    Private Function F_BP24CheckProgetto() As Boolean
        F_BP24CheckProgetto = False
        BP24ControllaProgetto()
        ' The handler is armed only after BP24ControllaProgetto, so errors raised inside that call
        ' are not caught here.
        On Error GoTo L0
        With rrcd0
            sql = "Select * from  TempLggBusta" & NomePc & " Where IdProgetto = 0"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Only whether a row exists matters; the recordset is closed before the repair so
            ' rrcd0 is free again.
            If .EOF = False Then
                .Close()
                BP24BAggiornaBLinesONG()
                BP24Ridimensiona()
                Exit Function
            End If
            .Close()
        End With
        F_BP24CheckProgetto = True
        Exit Function
' Shows the error, saves the failing SQL through SalvaInTxtComando and continues with the next
' statement, so the method can still reach its later lines.
L0:     MsgBox(Err.Description) : SalvaInTxtComando(sql) : Resume Next
    End Function
    ''' <summary>
    ''' Re-derives accounts and projects after a line has changed; nothing happens while BP24_Riga
    ''' is unset.
    ''' </summary>
    Private Sub BP24Aggiornariga()
        If IsNt(BP24_Riga) Then Exit Sub
        On Error GoTo L0
        ' Projects are refreshed from Conti first because both branches below select lines by
        ' IdProgetto.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdProgetto = (SELECT IdProgetto from Conti where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)
        ' Above 10000001 the order-2 and order-10 lines copy accounts from order-1 lines;
        ' otherwise the fallback rules for lines at 10000001 apply.
        If PD_ProgR > 10000001 Then
            ' Each order-2 line above 10000001 takes the account of the order-1 line with the same
            ' IdProg; the subquery must find at most one such line, otherwise the statement fails
            ' and the handler reports it.
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & "SET IdConto="
            sql = sql & vbCrLf & "  (SELECT IdConto FROM TempLggBusta" & NomePc & " TM"
            sql = sql & vbCrLf & "              WHERE Ordine = 1 "
            sql = sql & vbCrLf & "              AND  IdProg =TempLggBusta" & NomePc & ".IdProg )"
            sql = sql & vbCrLf & "Where Ordine = 2"
            sql = sql & vbCrLf & "AND IdProgetto > 10000001"
            cn.Execute(sql)

            ' Order-10 lines take the account of the order-1 line whose IdProg is 1, with no
            ' project filter.
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & "SET IdConto="
            sql = sql & vbCrLf & "  (SELECT IdConto FROM TempLggBusta" & NomePc & " TM"
            sql = sql & vbCrLf & "              WHERE Ordine = 1 "
            sql = sql & vbCrLf & "              AND  IdProg =1 )"
            sql = sql & vbCrLf & "Where Ordine =10 "
            cn.Execute(sql)
            ' Projects are refreshed again because the copied accounts may belong to other
            ' projects, and the next statement selects by IdProgetto.
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdProgetto = (SELECT IdProgetto from Conti where IdConto = TempLggBusta" & NomePc & ".IdConto)"
            cn.Execute(sql)

            ' Order-2 lines that now sit exactly at 10000001 fall back to the lowest standard
            ' account for their group.
            sql = "UPDATE TempLggBusta" & NomePc
            sql = sql & vbCrLf & "SET IdConto="
            sql = sql & vbCrLf & "  (SELECT Min(IdContoD) FROM  BustePagaStd2024 TM"
            sql = sql & vbCrLf & "              WHERE IdGruppoD =   TempLggBusta" & NomePc & ".IdGruppo"
            sql = sql & vbCrLf & "               )"
            sql = sql & vbCrLf & "Where Ordine = 2 AND IdProgetto = 10000001"
            cn.Execute(sql)
            ' Leaving here skips the PercOneri recalculation at the end, which therefore runs only
            ' on the other branch.
            Exit Sub

        Else

            ' Same group fallback as above, applied before the order-10 copy.
            sql = "UPDATE TempLggBusta" & NomePc
            sql = sql & vbCrLf & "SET IdConto="
            sql = sql & vbCrLf & "  (SELECT Min(IdContoD) FROM  BustePagaStd2024 TM"
            sql = sql & vbCrLf & "              WHERE IdGruppoD =   TempLggBusta" & NomePc & ".IdGruppo"
            sql = sql & vbCrLf & "               )"
            sql = sql & vbCrLf & "Where Ordine = 2 AND IdProgetto = 10000001"
            cn.Execute(sql)

            ' An order-10 line at 10000001 takes the account of the order-1 line with the lowest
            ' IdTransazione among those above 10000001. The Exists guard leaves order-10 lines
            ' unchanged when no such line exists, instead of setting them to NULL.
            sql = "UPDATE TempLggBusta" & NomePc
            sql = sql & vbCrLf & "SET IdConto="
            sql = sql & vbCrLf & "  (SELECT IdConto FROM TempLggBusta" & NomePc & " TM"
            sql = sql & vbCrLf & "              WHERE Ordine = 1 "
            sql = sql & vbCrLf & "              AND  IdTransazione ="
            sql = sql & vbCrLf & "              (SELECT Min(IdTransazione) FROM TempLggBusta" & NomePc & " TM1"
            sql = sql & vbCrLf & "               WHERE Ordine = 1"
            sql = sql & vbCrLf & "               AND IdProgetto > 10000001)"
            sql = sql & vbCrLf & "               )"
            sql = sql & vbCrLf & "Where "
            sql = sql & vbCrLf & "Ordine = 10 "
            sql = sql & vbCrLf & "AND IdProgetto = 10000001"
            sql = sql & vbCrLf & "AND Exists (SELECT  IdTransazione  FROM TempLggBusta" & NomePc & " TM1"
            sql = sql & vbCrLf & "               WHERE Ordine = 1"
            sql = sql & vbCrLf & "               AND IdProgetto > 10000001"
            sql = sql & vbCrLf & "               )"
            cn.Execute(sql)
        End If

        ' PercOneri on each order-1 line is its net amount, deposits minus withdrawals, over the
        ' net of all order-1 lines: with decimal amounts, nets of 300 and 100 give 0.75 and 0.25.
        ' Lines whose share is 0 are not updated and keep their previous value.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET PercOneri="
        sql = sql & vbCrLf & " (ImportoDepositi-ImportoPrelievi)/(SELECT SUM(ImportoDepositi-ImportoPrelievi) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE Ordine = 1 )"
        sql = sql & vbCrLf & "Where Ordine = 1"
        sql = sql & vbCrLf & "AND NOT  (ImportoDepositi-ImportoPrelievi)/(SELECT SUM(ImportoDepositi-ImportoPrelievi) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE Ordine = 1 ) =0"
        cn.Execute(sql)
        Exit Sub
L0:     MsgBox(Err.Description) : SalvaInTxtComando(sql) : Resume Next
    End Sub
    ''' <summary>
    ''' Reloads the grid from the work table and lays out its columns. Formatting is done by
    ''' position, so the order of the SELECT list fixes what each index below refers to: 0 to 20 are
    ''' display fields and 21 onward are the ids.
    ''' </summary>
    Private Sub BP24Ridimensiona()
        On Error GoTo L0
        ' Conti is joined twice, as CD for the line's account and CA for its counter-account
        ' IdContoCp; left joins keep lines whose account, group or currency has no match.
        sql = " SELECT"
        sql = sql & vbCrLf & "  B.DataFattura"
        sql = sql & vbCrLf & " , B.DataReport"
        sql = sql & vbCrLf & " , CD.ContoReport"
        sql = sql & vbCrLf & " , CD.NomeConto"
        sql = sql & vbCrLf & " , GC.BudgetItem"
        sql = sql & vbCrLf & " , GC.Dettagli"
        sql = sql & vbCrLf & " , B.QuotaOng"
        sql = sql & vbCrLf & " , B.Description"
        sql = sql & vbCrLf & " , B.Ref_Nr"
        sql = sql & vbCrLf & " , V.Descrizione AS Val"
        sql = sql & vbCrLf & " , B.ImportoDepositi AS Dare"
        sql = sql & vbCrLf & " , B.ImportoPrelievi AS Avere"
        sql = sql & vbCrLf & " , B.PercOneri"
        sql = sql & vbCrLf & " , B.Dare AS TotD"
        sql = sql & vbCrLf & " , B.Avere AS TotA"
        sql = sql & vbCrLf & " , B.Differenza"
        sql = sql & vbCrLf & " , B.NrRes"
        sql = sql & vbCrLf & " , B.Quantita"
        sql = sql & vbCrLf & " , B.NrPr"
        sql = sql & vbCrLf & " , CA.ContoReport AS C_Partita"
        sql = sql & vbCrLf & " , CA.NomeConto"
        sql = sql & vbCrLf & " , B.IdProg"
        sql = sql & vbCrLf & " , B.IdTipoR"
        sql = sql & vbCrLf & " , B.Ordine"
        sql = sql & vbCrLf & " , B.IDConto"
        sql = sql & vbCrLf & " , B.IdProgetto"
        sql = sql & vbCrLf & " , B.IDContatto"
        sql = sql & vbCrLf & " , B.IdProgettoRendiconto"
        sql = sql & vbCrLf & " , B.IdValuta"
        sql = sql & vbCrLf & " , B.idGruppo"
        sql = sql & vbCrLf & " , B.IdSedeCompetenza"
        sql = sql & vbCrLf & " , B.idSedeAmm"
        sql = sql & vbCrLf & " , B.idPagamento"
        sql = sql & vbCrLf & " , B.idTransazione"
        sql = sql & vbCrLf & " FROM    TempLggBusta" & NomePc & " B "
        sql = sql & vbCrLf & " LEFT JOIN conti AS CD ON B.IDConto = CD.IdConto "
        sql = sql & vbCrLf & " LEFT JOIN conti AS CA ON B.IDContoCp = CA.IdConto "
        sql = sql & vbCrLf & " LEFT JOIN GruppiCoge AS GC ON B.idGruppo = GC.IdGruppo "
        sql = sql & vbCrLf & " LEFT JOIN valute AS V ON B.IdValuta = V.Id"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " B.Ordine"
        sql = sql & vbCrLf & " , B.IdProg"
        sql = sql & vbCrLf & " , B.IdTipoR"
        Apri_Cs2()
        Dim dt4 As New DataTable
        BP24Command02 = cs2.CreateCommand
        BP24Command02.CommandText = sql
        StringaExportBP24_DGBustaPaga = BP24Command02.CommandText
        dt4.Clear()
        ' The rows go into a fresh DataTable bound through a new BindingSource, so each call
        ' replaces the grid's previous data rather than merging into it.
        dt4.Load(BP24Command02.ExecuteReader)
        BP24Command02.Dispose()
        BP24_DGBustaPaga.InitializeLifetimeService()
        Dim d39 As New BindingSource
        d39.DataSource = dt4
        BP24_DGBustaPaga.ReadOnly = False
        BP24_DGBustaPaga.DataSource = d39
        If Not BP24_DGBustaPaga.DataSource Is Nothing Then
            ' Every column's header is swapped for an auto-filter header cell wrapping the
            ' existing one, and a 10.2-pixel font is applied.
            For Each c As DataGridViewColumn In BP24_DGBustaPaga.Columns
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        BP24_DGBustaPaga.RowTemplate.Height = 19
        Cs_close(cs2, BP24Command02)
        BP24_DGBustaPaga.Refresh()
        BP24FormattaDatagrid()
        ' From here on errors are skipped, so an index beyond the column count does not stop the
        ' rest of the layout.
        On Error Resume Next
        ' Widths are set only on the first load; BP24Redim then stays True, so widths the user
        ' changes survive later reloads, except columns 10 to 15, whose widths are reset below on
        ' every call.
        If BP24Redim = False Then
            BP24Redim = True
            BP24_DGBustaPaga.Columns(0).Width = 70           '  "DataBusta"
            BP24_DGBustaPaga.Columns(1).Width = 70           '  "DataReport"
            BP24_DGBustaPaga.Columns(2).Width = 70
            BP24_DGBustaPaga.Columns(3).Width = 180
            BP24_DGBustaPaga.Columns(4).Width = 70
            BP24_DGBustaPaga.Columns(5).Width = 180
            BP24_DGBustaPaga.Columns(6).Width = 50           '  "Quota Ong"
            BP24_DGBustaPaga.Columns(7).Width = 250          '  "Descrizione"
            BP24_DGBustaPaga.Columns(8).Width = 40           '  "Ref.Nr"
            BP24_DGBustaPaga.Columns(9).Width = 50           '  "Val."
            BP24_DGBustaPaga.Columns(16).Width = 70
            BP24_DGBustaPaga.Columns(17).Width = 70
            BP24_DGBustaPaga.Columns(18).Width = 70
            BP24_DGBustaPaga.Columns(19).Width = 70
            BP24_DGBustaPaga.Columns(20).Width = 150
        End If
        ' Hides the id columns, from IdProg onward, and the totals TotD, TotA and Differenza.
        For i = 21 To BP24_DGBustaPaga.Columns.Count - 1
            BP24_DGBustaPaga.Columns(i).Visible = False
        Next
        For i = 13 To 15
            BP24_DGBustaPaga.Columns(i).Visible = False
        Next
        BP24_DGBustaPaga.Columns(0).HeaderText = "DataBusta"
        BP24_DGBustaPaga.Columns(1).HeaderText = "Data Report"
        BP24_DGBustaPaga.Columns(2).HeaderText = "Debito"
        BP24_DGBustaPaga.Columns(3).HeaderText = "Debito"
        BP24_DGBustaPaga.Columns(4).HeaderText = "PdC"
        BP24_DGBustaPaga.Columns(5).HeaderText = "PdC Bilancio CEE"
        BP24_DGBustaPaga.Columns(6).HeaderText = "Quota Ong"
        BP24_DGBustaPaga.Columns(7).HeaderText = "Descrizione"
        BP24_DGBustaPaga.Columns(8).HeaderText = "Ref. Nr."
        BP24_DGBustaPaga.Columns(9).HeaderText = "Val."
        BP24_DGBustaPaga.Columns(10).HeaderText = "Dare"
        BP24_DGBustaPaga.Columns(11).HeaderText = "Avere"
        BP24_DGBustaPaga.Columns(12).HeaderText = "Per.Oneri"
        BP24_DGBustaPaga.Columns(13).HeaderText = "Tot.Dare"
        BP24_DGBustaPaga.Columns(14).HeaderText = "Tot.Avere"
        BP24_DGBustaPaga.Columns(15).HeaderText = "Diff."
        BP24_DGBustaPaga.Columns(16).HeaderText = "Nr Ris"
        BP24_DGBustaPaga.Columns(17).HeaderText = "Quantità"
        BP24_DGBustaPaga.Columns(18).HeaderText = "Nr.Pr."
        BP24_DGBustaPaga.Columns(19).HeaderText = "C/Partita"
        BP24_DGBustaPaga.Columns(20).HeaderText = "C/Partita"

        ' Amount columns get two decimals with thousands separators, so 1234.5 shows as 1,234.50,
        ' and right alignment; columns 13 to 15 are formatted even though hidden above.
        For i = 10 To 11
            BP24_DGBustaPaga.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            BP24_DGBustaPaga.Columns(i).Width = 90
            BP24_DGBustaPaga.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 12 To 12
            BP24_DGBustaPaga.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            BP24_DGBustaPaga.Columns(i).Width = 50
            BP24_DGBustaPaga.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 13 To 13
            BP24_DGBustaPaga.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            BP24_DGBustaPaga.Columns(i).Width = 50
            BP24_DGBustaPaga.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 14 To 15
            BP24_DGBustaPaga.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            BP24_DGBustaPaga.Columns(i).Width = 90
            BP24_DGBustaPaga.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 16 To 18
            BP24_DGBustaPaga.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        BP24_DGBustaPaga.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' With V_vellalor set, NrRes and Quantita are hidden by name, which does not depend on
        ' their position.
        If V_vellalor Then
            BP24_DGBustaPaga.Columns("NrRes").Visible = False
            BP24_DGBustaPaga.Columns("Quantita").Visible = False
        End If
        On Error Resume Next
        ' When a saved position exists, the grid scrolls back to BP24PosStart1 and selection is
        ' cleared on the first visible row, row 0 and row BP24PosDgv1; an out-of-range index is
        ' skipped under On Error Resume Next.
        If IsNt(BP24PosDgv1) = False Then
            BP24_DGBustaPaga.FirstDisplayedScrollingRowIndex = BP24PosStart1
            BP24_DGBustaPaga.Rows(BP24_DGBustaPaga.FirstDisplayedScrollingRowIndex).Selected = False
            BP24_DGBustaPaga.Rows(0).Selected = False
            BP24_DGBustaPaga.Rows(BP24PosDgv1).Selected = False
        End If
        Exit Sub
' Errors before the first On Error Resume Next also just continue with the next statement, without
' any message.
L0:     Resume Next
    End Sub
End Class
