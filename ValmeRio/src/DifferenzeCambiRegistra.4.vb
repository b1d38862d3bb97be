' Computes exchange-difference totals and fills the exchange-difference grid, using the date range
' in DataInizio and DataFine and the C_Progetto, C_Sede, C_Valuta and C_ContoF filters. The Valore
' functions each sum euro deposits minus withdrawals in PartitaDoppia over a fixed set of account
' ids, through ADODB on cn. RidimensionaDCambi reads the table whose name ends in NomePc through
' cs3, binds it to DataGrid1 and then calls CalcolaTotaliDCambi. Every method rebuilds the shared
' sql string from "Select ", so it ignores what a previous call left there but overwrites it. Most
' errors are skipped with On Error Resume Next, so a failing query yields 0 or a partly set up
' grid instead of an exception.
Partial Friend Class DifferenzeCambiRegistra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sums all four accounts Id_contoSpravvRischiCambioP/A and Id_contoDiffCambioP/A in one query.
    ''' With distinct ids it equals ValoreCambioP plus ValoreCambioA under the same filters: 120.50
    ''' from the P pair and -40.00 from the A pair gives 80.50. No start value is set, so a skipped
    ''' error returns the Decimal default 0.
    ''' </summary>
    Function ValoreDiffcambiP() As Decimal
        Dim RK As New ADODB.Recordset
        ' Any failing step is skipped from here on, including assigning a NULL sum when no row
        ' matches, so the function then returns 0.
        On Error Resume Next
        sql = "Select "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi "
        sql = sql & vbCrLf & " - partitadoppia.EuroPrelievi) As Contabilità"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppia "
        sql = sql & vbCrLf & "  where "
        ' The OR list is wrapped in parentheses so the AND filters below apply to all four
        ' accounts, not only to the last one.
        sql = sql & vbCrLf & " (idconto =" & Id_contoSpravvRischiCambioP()
        sql = sql & vbCrLf & " OR idconto =" & Id_contoSpravvRischiCambioA()
        sql = sql & vbCrLf & " OR idconto =" & Id_contoDiffCambioP()
        sql = sql & vbCrLf & " or idconto =" & Id_contoDiffCambioA() & ")"
        ' The date filter is added only when both dates are filled; a single date gives no date
        ' filter at all. BETWEEN includes both end dates.
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DataInizio.Text) &
                                              " and " & StringaData(DataFine.Text)
        End If
        ' Filter values are pasted into the query text as they are, each clause preceded by a
        ' space rather than a line break.
        If Not IsNt(C_Progetto) Then sql = sql & " and  idprogettorendiconto=" & C_Progetto
        If Not IsNt(C_Sede) Then sql = sql & " and  idsedecompetenza=" & C_Sede
        If Not IsNt(C_Valuta) Then sql = sql & " and  idvaluta=" & C_Valuta
        ' C_ContoF is ANDed with the account list, so if it is not one of the listed ids no row
        ' matches and the result is 0.
        If Not IsNt(C_ContoF) Then
            sql = sql & vbCrLf & " and (PartitaDoppia.idConto=" & C_ContoF & " )"
        End If
        ' An aggregate without GROUP BY returns one row even when nothing matches; in that case
        ' the value read is NULL.
        RK.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not RK.EOF Then
            ValoreDiffcambiP = RK.Fields("Contabilità").Value
        End If
        RK.Close()
    End Function
    ''' <summary>
    '''  altri rischi di cambio non realizzati
    ''' </summary>

    Function ValoreDifCambiNR() As Decimal
        ' The function returns 0 when the unrealized account is the same as the fund account,
        ' because ValoreFdoRischiCambioP already sums that account.
        ValoreDifCambiNR = 0
        If Id_contoRischiCambioNReal() = Id_contoFdoRischiCambioP() Then Exit Function

        Dim RK As New ADODB.Recordset
        On Error Resume Next
        sql = "Select "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi "
        sql = sql & vbCrLf & " - partitadoppia.EuroPrelievi) As Contabilità"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppia "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & " idconto =" & Id_contoRischiCambioNReal()
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DataInizio.Text) &
                                              " and " & StringaData(DataFine.Text)
        End If


        If Not IsNt(C_Progetto) Then sql = sql & " and  idprogettorendiconto=" & C_Progetto
        If Not IsNt(C_Sede) Then sql = sql & " and  idsedecompetenza=" & C_Sede
        If Not IsNt(C_Valuta) Then sql = sql & " and  idvaluta=" & C_Valuta
        If Not IsNt(C_ContoF) Then
            sql = sql & vbCrLf & " and (PartitaDoppia.idConto=" & C_ContoF & " )"
        End If

        RK.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not RK.EOF Then
            ValoreDifCambiNR = RK.Fields("Contabilità").Value
        End If
        RK.Close()
    End Function
    ''' <summary>
    ''' Sums only the account Id_contoFdoRischiCambioP, with the same date and C_ filters as the
    ''' other Valore functions.
    ''' </summary>
    Function ValoreFdoRischiCambioP() As Decimal
        ValoreFdoRischiCambioP = 0
        Dim RK As New ADODB.Recordset
        On Error Resume Next
        sql = "Select "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi "
        sql = sql & vbCrLf & " - partitadoppia.EuroPrelievi) As Contabilità"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppia "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & " idconto =" & Id_contoFdoRischiCambioP()
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DataInizio.Text) &
                                              " and " & StringaData(DataFine.Text)
        End If
        If Not IsNt(C_Progetto) Then sql = sql & " and  idprogettorendiconto=" & C_Progetto
        If Not IsNt(C_Sede) Then sql = sql & " and  idsedecompetenza=" & C_Sede
        If Not IsNt(C_Valuta) Then sql = sql & " and  idvaluta=" & C_Valuta
        If Not IsNt(C_ContoF) Then
            sql = sql & vbCrLf & " and (PartitaDoppia.idConto=" & C_ContoF & " )"
        End If
        RK.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not RK.EOF Then
            ValoreFdoRischiCambioP = RK.Fields("Contabilità").Value
        End If
        RK.Close()
    End Function
    ''' <summary>
    ''' Covers the P pair only: Id_contoSpravvRischiCambioP and Id_contoDiffCambioP.
    ''' </summary>
    Function ValoreCambioP() As Decimal
        ValoreCambioP = 0
        Dim RK As New ADODB.Recordset
        On Error Resume Next
        sql = "Select "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi "
        sql = sql & vbCrLf & " - partitadoppia.EuroPrelievi) As Contabilità"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppia "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & " (idconto =" & Id_contoSpravvRischiCambioP()
        sql = sql & vbCrLf & " OR idconto =" & Id_contoDiffCambioP() & ")"
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DataInizio.Text) &
                                              " and " & StringaData(DataFine.Text)
        End If

        If Not IsNt(C_Progetto) Then sql = sql & " and  idprogettorendiconto=" & C_Progetto
        If Not IsNt(C_Sede) Then sql = sql & " and  idsedecompetenza=" & C_Sede
        If Not IsNt(C_Valuta) Then sql = sql & " and  idvaluta=" & C_Valuta
        If Not IsNt(C_ContoF) Then
            sql = sql & vbCrLf & " and (PartitaDoppia.idConto=" & C_ContoF & " )"
        End If
        RK.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not RK.EOF Then
            ValoreCambioP = RK.Fields("Contabilità").Value
        End If
        RK.Close()
    End Function
    ''' <summary>
    ''' Covers the A pair only: Id_contoSpravvRischiCambioA and Id_contoDiffCambioA.
    ''' </summary>
    Function ValoreCambioA() As Decimal
        ValoreCambioA = 0
        Dim RK As New ADODB.Recordset
        On Error Resume Next
        sql = "Select "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi "
        sql = sql & vbCrLf & " - partitadoppia.EuroPrelievi) As Contabilità"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppia "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & " (idconto =" & Id_contoSpravvRischiCambioA()
        sql = sql & vbCrLf & " OR idconto =" & Id_contoDiffCambioA() & ")"
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DataInizio.Text) &
                                              " and " & StringaData(DataFine.Text)
        End If
        If Not IsNt(C_Progetto) Then sql = sql & " and  idprogettorendiconto=" & C_Progetto
        If Not IsNt(C_Sede) Then sql = sql & " and  idsedecompetenza=" & C_Sede
        If Not IsNt(C_Valuta) Then sql = sql & " and  idvaluta=" & C_Valuta
        If Not IsNt(C_ContoF) Then
            sql = sql & vbCrLf & " and (PartitaDoppia.idConto=" & C_ContoF & " )"
        End If
        RK.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not RK.EOF Then
            ValoreCambioA = RK.Fields("Contabilità").Value
        End If
        RK.Close()
    End Function
    Private Sub RidimensionaDCambi()
        ' Nothing is refreshed without an end date, even though the query below does not filter by
        ' date.
        If IsNt(DataFine.Text) Then Exit Sub
        On Error Resume Next
        sql = "Select "
        ' The table name carries the NomePc suffix, so each machine reads its own copy of the
        ' data.
        sql = sql & vbCrLf & " PartitaDoppiaDiffCambi" & NomePc & ".seleziona"
        sql = sql & vbCrLf & ", gruppicoge.IDMacro"
        sql = sql & vbCrLf & ", gruppicoge.IdGruppi"
        sql = sql & vbCrLf & ", gruppicoge.Dettagli As S_Conto"
        sql = sql & vbCrLf & ", Conti.Contoreport"
        sql = sql & vbCrLf & ", Conti.Nomeconto as BudgetLine"
        sql = sql & vbCrLf & ", Contatti.Nomesocietà"
        sql = sql & vbCrLf & ", Progetti.titolobreve as Project"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".badge "
        sql = sql & vbCrLf & ", valute.descrizione as Curr"
        ' These four sums become grid columns 10 to 13: currency amount, booked euro, euro at the
        ' InforEuro rate, and their difference.
        sql = sql & vbCrLf & ", SUM(ImportoDepositi - ImportoPrelievi) AS Currency"
        sql = sql & vbCrLf & ", SUM(EuroDepositi - EuroPrelievi) AS Contabilità"
        sql = sql & vbCrLf & ", SUM(EuroDepositiInforeuro - EuroPrelieviInforeuro)  AS Attuale"
        sql = sql & vbCrLf & ", SUM(DiffCambioInforEuro) As Diff1"
        ' elencosedi is joined twice, as E for the competence site and as E1 for the
        ' administrative site.
        sql = sql & vbCrLf & ", E.città as Comp"
        sql = sql & vbCrLf & ", E1.città as Field"

        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idContatto"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idValuta"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idsedecompetenza"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idsedeamm"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idConto"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idprogettorendiconto"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".IdTransazione"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppiaDiffCambi" & NomePc & " "
        sql = sql & vbCrLf & " INNER JOIN gruppicoge  ON PartitaDoppiaDiffCambi" & NomePc & ".idgruppo = gruppicoge.IDGruppo "
        sql = sql & vbCrLf & " INNER JOIN conti  ON PartitaDoppiaDiffCambi" & NomePc & ".idconto = conti.idconto "
        sql = sql & vbCrLf & " INNER JOIN valute ON PartitaDoppiaDiffCambi" & NomePc & ".idValuta = valute.ID "
        sql = sql & vbCrLf & " INNER JOIN elencosedi E ON PartitaDoppiaDiffCambi" & NomePc & ".idsedecompetenza = E.IDsede "
        sql = sql & vbCrLf & " INNER JOIN elencosedi E1 ON PartitaDoppiaDiffCambi" & NomePc & ".idsedeamm = E1.IDsede "
        ' The left join keeps rows that have no contact; for them Nomesocietà is NULL.
        sql = sql & vbCrLf & " left JOIN contatti ON PartitaDoppiaDiffCambi" & NomePc & ".idcontatto = contatti.IDcontatto "
        sql = sql & vbCrLf & " INNER JOIN progetti  ON progetti.id = PartitaDoppiaDiffCambi" & NomePc & ".idprogettorendiconto "
        ' The query has no WHERE clause, so these filters join the ON condition of the inner join
        ' with progetti, which drops failing rows just as a WHERE would.
        If Not IsNt(C_Valuta) Then sql = sql & vbCrLf & " and (idValuta=  " & C_Valuta & ")"
        If Not IsNt(C_ContoF) Then
            sql = sql & vbCrLf & " and (PartitaDoppiaDiffCambi" & NomePc & ".idconto=  " & C_ContoF & ")"
        End If
        ' Every non-aggregated column is repeated here, including IdTransazione, so sums are made
        ' per transaction and attribute combination.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " PartitaDoppiaDiffCambi" & NomePc & ".seleziona"
        sql = sql & vbCrLf & ", gruppicoge.IDMacro"
        sql = sql & vbCrLf & ", gruppicoge.IdGruppi"
        sql = sql & vbCrLf & ", gruppicoge.Dettagli"
        sql = sql & vbCrLf & ", Conti.Contoreport"
        sql = sql & vbCrLf & ", Conti.Nomeconto"
        sql = sql & vbCrLf & ", Contatti.Nomesocietà"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".badge "
        sql = sql & vbCrLf & ", valute.descrizione"
        sql = sql & vbCrLf & ", Progetti.titolobreve"
        sql = sql & vbCrLf & ", E.città"
        sql = sql & vbCrLf & ", E1.città"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idContatto"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idValuta"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idsedecompetenza"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idsedeamm"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idConto"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idprogettorendiconto"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".IdTransazione"

        ' Groups whose difference sums to 0 are left out; a NULL sum is also dropped, since NOT
        ' (NULL = 0) is not true.
        sql = sql & vbCrLf & " HAVING NOT"
        sql = sql & vbCrLf & "  SUM(DiffCambioInforEuro) =0"
        sql = sql & vbCrLf & " ORDER  BY "
        sql = sql & vbCrLf & " gruppicoge.IDMacro"
        sql = sql & vbCrLf & ", Conti.Contoreport"
        sql = sql & vbCrLf & ", valute.descrizione "
        sql = sql & vbCrLf & ", Progetti.titolobreve "
        sql = sql & vbCrLf & ", E.città"
        sql = sql & vbCrLf & ", E1.città"
        Apri_Cs3()
        Dim DtTemp As New DataTable
        Command01 = cs3.CreateCommand
        Command01.CommandText = sql

        On Error GoTo L0
        ' The query text is stored before it runs, so it is kept even if execution fails.
        StringaExportDataGrid1 = Command01.CommandText
        DtTemp.Clear()
        ' Load reads every row into DtTemp, so the command and the connection can be released at
        ' 234 and 246 while the grid stays bound to the table.
        DtTemp.Load(Command01.ExecuteReader)
        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim ds As New BindingSource(DtTemp, Nothing)
        ' The grid is writable while it is bound and its header cells are replaced, and becomes
        ' read-only again at 247.
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = ds
        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Each header cell is replaced by an auto-filter header built from the old one,
                ' and the cell font is set to 10.2 pixels.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs3, Command01)
        DataGrid1.ReadOnly = True
        ' Errors are skipped again, so a missing column index does not stop the rest of the
        ' layout.
        On Error Resume Next
        ' Column indexes follow the SELECT order (0 seleziona, 1 IDMacro hidden, then IdGruppi up
        ' to 9 Curr), so reordering the SELECT means updating these lines.
        DataGrid1.Columns(0).Width = 50
        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(2).Width = 52
        DataGrid1.Columns(3).Width = 220
        DataGrid1.Columns(4).Width = 70
        DataGrid1.Columns(5).Width = 200
        DataGrid1.Columns(6).Width = 250
        DataGrid1.Columns(7).Width = 110
        DataGrid1.Columns(8).Width = 60
        DataGrid1.Columns(9).Width = 50
        ' Columns 10 to 13 are the four sums, shown as amounts with two decimals and
        ' right-aligned.
        For i = 10 To 13
            DataGrid1.Columns(i).ReadOnly = True
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' Comp, Field and the id columns from 14 on are hidden but stay in the bound table.
        For i = 14 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next
        ' Totals are calculated after the grid is bound and laid out.
        CalcolaTotaliDCambi()
        DataGrid1.Rows.Item(0).Selected = False
        ' When a saved row exists, the grid scrolls back to PosStart1 and selects PosDgv1 again;
        ' an index out of range is skipped.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows.Item(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows.Item(0).Selected = False
            DataGrid1.Rows.Item(PosDgv1).Selected = True
        End If
        ' Exit Sub keeps the normal path from running into the handler.
        Exit Sub
L0:
        ' Shows the error and saves the failing query with SalvaInTxtComando. Resume Next then
        ' continues after the failing statement, so the grid setup carries on.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
End Class
