' Builds two read-only grid views on this form: a list of journal movements in DataGrid1 and a
' table of balances by project, currency and site in DataGrid3. Each routine builds a SQL Server
' query as text from checkbox states and form-level values and runs it on the SqlClient connection
' cs. It loads the rows into a DataTable, binds that through a BindingSource, then sizes, formats
' and hides grid columns by position. Because the layout works by index, the SELECT column order
' and the column formatting must be changed together. The balance view then reads two ADODB
' recordsets over cn to set the headers of its variable number of balance columns.
Imports ADODB
Imports System.Data
Imports System.Data.SqlClient
Partial Friend Class MovimentiFiltri_PdExtra
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Grid used only by the balance view; the movement view hides it so that a single grid is
    ''' visible at a time.
    ''' </summary>
    Public WithEvents DataGrid3 As DataGridView

    ''' <summary>
    ''' Lists movements in DataGrid1. The query's table, joins, filters and sort order depend on the
    ''' form's checkboxes. It restores the scroll position and selected row, then recalculates
    ''' totals. Any error while the query is built or the grid is laid out is skipped, because
    ''' Resume Next is in effect.
    ''' </summary>
    Private Sub RidimensionaLoco()
        On Error Resume Next
        DataGrid1.Visible = True
        DataGrid2.Visible = False
        DataGrid3.Visible = False

        Elenco = New DataTable
        sql = ""
        sql = sql + vbCrLf + " SELECT "
        sql = sql + vbCrLf + " P.IDTransazione,"
        sql = sql + vbCrLf + " P.DataTransazione, "
        sql = sql + vbCrLf + " P.Datareport,"
        sql = sql + vbCrLf + " P.NumeroTransazione, "
        sql = sql + vbCrLf + " E.Città, "
        ' Spunta is counted as ticked when stored as either 1 or VB's True (-1), and is returned
        ' as a SQL bit so the grid shows a checkbox.
        sql = sql + vbCrLf + " CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta, "
        ' With Check15 ticked, the account columns come from conti, joined on IdConto. Otherwise
        ' they come from Gruppicoge, joined on IdGruppo. In both cases, a row with a contact shows
        ' the contact's company name instead.
        If Check15.CheckState = CheckState.Checked Then
            sql = sql + vbCrLf + " C.contoreport, "
            sql = sql + vbCrLf + " case when P.idcontatto > 0 then CC.nomesocietà else C.nomeconto end as nomeconto, "
        Else
            sql = sql + vbCrLf + " C.BudgetItem, "
            sql = sql + vbCrLf + " case when P.idcontatto > 0 then CC.nomesocietà else C.Dettagli end as nomeconto, "
        End If
        ' With CheckBox1 ticked, the badge column shows the name of the contact whose badge
        ' matches. The matching join is added further down.
        If CheckBox1.CheckState <> CheckState.Checked Then
            sql = sql + vbCrLf + " P.badge,  "
        Else
            sql = sql + vbCrLf + " C1.Nomesocietà As Badge,  "
        End If
        sql = sql + vbCrLf + " P.Description,"
        sql = sql + vbCrLf + " P.Ref_Nr, "
        sql = sql + vbCrLf + " V.Descrizione , "
        sql = sql + vbCrLf + " P.ImportoDepositi , "
        sql = sql + vbCrLf + " P.ImportoPrelievi, "
        sql = sql + vbCrLf + " P.EuroDepositi, "
        sql = sql + vbCrLf + " P.EuroPrelievi, "
        ' Rate of original amount to euro amount. For example, ImportoDepositi 150 against
        ' EuroDepositi 100 gives 1.5. A zero euro total returns 1, which avoids a division by
        ' zero.
        sql = sql + vbCrLf + " case when (P.EuroDepositi+P.EuroPrelievi) =0 then 1 else (P.ImportoDepositi+ P.ImportoPrelievi)/ (P.EuroDepositi+P.EuroPrelievi) end as Tasso, "
        ' Without CheckBox2, constant placeholder columns keep the same column count and
        ' positions. This lets the index-based layout below work for both states.
        If CheckBox2.CheckState = CheckState.Checked Then
            sql = sql + vbCrLf + " P.IsoValuta, "
            sql = sql + vbCrLf + " P.DareRendiconto, "
            sql = sql + vbCrLf + " P.AvereRendiconto, "
            sql = sql + vbCrLf + " P.TassoCambio, "
        Else
            sql = sql + vbCrLf + " '' as IsoValuta, "
            sql = sql + vbCrLf + " 0 as DareRendiconto, "
            sql = sql + vbCrLf + " 0 as AvereRendiconto, "
            sql = sql + vbCrLf + " 0 as TassoCambio, "
        End If
        sql = sql + vbCrLf + " CAST(CASE WHEN P.Definito=1 or P.Definito=-1 THEN 1 ELSE 0 END AS BIT) as Definito, "
        sql = sql + vbCrLf + " P.tipoiva, "
        sql = sql + vbCrLf + " P.seziva, "
        sql = sql + vbCrLf + " P.NumeroFatturaAcquisto, "
        sql = sql + vbCrLf + " P.DataFattura, "
        sql = sql + vbCrLf + " Progetti.TitoloBreve as Progetto, "
        sql = sql + vbCrLf + " EE.Città As Comp, "
        sql = sql + vbCrLf + " EEE.Città As Amm, "

        ' When the raw badge is shown it appears a second time here, at position 29, which is then
        ' hidden. Otherwise position 29 is IdProgettorendiconto.
        If CheckBox1.CheckState <> CheckState.Checked Then
            sql = sql + vbCrLf + " P.badge,  "
        End If
        sql = sql + vbCrLf + " P.IdProgettorendiconto, "
        sql = sql + vbCrLf + " P.IdSede, "
        sql = sql + vbCrLf + " P.IdSedeCompetenza, "
        sql = sql + vbCrLf + " P.IdSedeAmm, "

        sql = sql + vbCrLf + " P.IdGruppo, "
        sql = sql + vbCrLf + " P.IdConto, "
        sql = sql + vbCrLf + " P.IdValuta, "
        sql = sql + vbCrLf + " P.IdContatto "
        sql = sql + vbCrLf + " FROM "
        ' CheckBox5 takes priority over CheckBox6. If neither is ticked, the source is
        ' partitadoppiaExtra.
        If CheckBox5.CheckState = CheckState.Checked Then
            sql = sql + vbCrLf + " PN_LocoExtra "
        Else
            If CheckBox6.CheckState = CheckState.Checked Then
                sql = sql + vbCrLf + " PN_HQExtra  "
            Else
                sql = sql + vbCrLf + " " & " partitadoppiaExtra"
            End If
        End If
        sql = sql + vbCrLf + "  " & " AS P "
        sql = sql + vbCrLf + " LEFT JOIN Valute AS V ON P.IdValuta = V.Id "
        sql = sql + vbCrLf + " LEFT JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID "
        sql = sql + vbCrLf + " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql = sql + vbCrLf + " LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        sql = sql + vbCrLf + " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeamm = EEE.IdSede "
        If Check15.CheckState = CheckState.Checked Then
            sql = sql + vbCrLf + " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
        Else
            sql = sql + vbCrLf + " LEFT JOIN Gruppicoge AS C ON P.IdGruppo = C.idGruppo "
        End If
        sql = sql + vbCrLf + " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto "
        If CheckBox1.CheckState = CheckState.Checked Then
            sql = sql + vbCrLf + " LEFT JOIN contatti C1 ON P.badge = C1.badge "
        End If
        ' F_Filtra adds the user's filter conditions, which may or may not start a WHERE clause.
        sql = sql + F_Filtra()

        ' At this point the text contains "where" only if F_Filtra added one. If not, WHERE is
        ' opened here and the jump skips the leading "and", so the account filter follows WHERE
        ' directly.
        If InStr(1, sql, "where") <> 0 Then

        Else
            sql = sql + vbCrLf + " where "
            GoTo saltoX1
        End If


        sql = sql + vbCrLf + " and "
saltoX1:

        ' Account category filter on idmastro (conti) or idmacro (Gruppicoge). CheckBox8 (value 4)
        ' wins over CheckBox10 (value 1). With neither ticked, the range 1 to 4 is allowed.
        If CheckBox8.CheckState = CheckState.Checked Then
            If Check15.CheckState = CheckState.Checked Then
                sql = sql + vbCrLf + " (C.idmastro = " & "4" & ")   "
            Else
                sql = sql + vbCrLf + " (C.idmacro =" & "4" & ")   "
            End If
        Else
            If CheckBox10.CheckState = CheckState.Checked Then
                If Check15.CheckState = CheckState.Checked Then
                    sql = sql + vbCrLf + " (C.idmastro = " & "1" & ")   "
                Else
                    sql = sql + vbCrLf + " (C.idmacro =" & "1" & ")   "
                End If
            Else
                If Check15.CheckState = CheckState.Checked Then
                    sql = sql + vbCrLf + " (C.idmastro between 1 and 4)   "
                Else
                    sql = sql + vbCrLf + " (C.idmacro between 1 and 4)   "
                End If
            End If
        End If
        ' The date range is applied only when both dates are filled in. A single date adds no date
        ' filter.
        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            sql = sql + vbCrLf + " " & " and "
            sql = sql + vbCrLf + " ( P.DataTransazione Between " + StringaData(DataInizio.Text) + " And " + StringaData(DataFine.Text) + ")"
        End If
        ' Keeps rows whose competence site matches, except those administered by site 1, and also
        ' rows whose administrative site matches.
        If IsNt(C_SedeCompetenza) = False And Escluso = True Then
            sql = sql + vbCrLf + " and ("
            sql = sql + vbCrLf + " (P.idsedecompetenza= " & C_SedeCompetenza & " and not p.idsedeamm = 1)"
            sql = sql + vbCrLf + " " & " Or  " & "(" & " P.idsedeamm= " & C_SedeCompetenza & ")"
            sql = sql + vbCrLf + "  " & ")"
        End If

        'se esistono chiusura dell'esercizio precedente non li visualizzo
        sql = sql + vbCrLf + " and (NOT EXISTS"
        ' Correlated on NumeroTransazione and idsede against the table named in NomeContabilità. A
        ' movement is dropped if any line of the same transaction uses either of the two closing
        ' account ids.
        sql = sql + vbCrLf + " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql + vbCrLf + " " & " WHERE"
        sql = sql + vbCrLf + " B.NumeroTransazione = P.NumeroTransazione"
        sql = sql + vbCrLf + " and B.idsede = P.idsede"
        sql = sql + vbCrLf + " and ("
        sql = sql + vbCrLf + " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP()
        sql = sql + vbCrLf + " or"
        sql = sql + vbCrLf + " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE()
        sql = sql + vbCrLf + " " & ")))  "

        sql = sql + vbCrLf + " ORDER BY "

        ' Check2 chooses whether the transaction date or the report date sorts first.
        ' NumeroTransazione breaks ties.
        If Check2.CheckState = CheckState.Checked Then
            sql = sql + vbCrLf + " DataTransazione, "
            sql = sql + vbCrLf + " Datareport,"
        Else
            sql = sql + vbCrLf + " Datareport,"
            sql = sql + vbCrLf + " DataTransazione, "
        End If

        sql = sql + vbCrLf + " NumeroTransazione"
        ' From here on, a failed query jumps to L1.
        On Error GoTo L1
        Apri_Cs()
        Dim comd As New SqlCommand
        Dim DT As New DataTable
        comd = cs.CreateCommand
        comd.CommandText = sql
        ' The exact query text is kept in StringaExportDataGrid1.
        StringaExportDataGrid1 = comd.CommandText
        DT.Clear()
        ' Load reads the whole reader into the table, so the connection can be closed once the
        ' grid is bound.
        DT.Load(comd.ExecuteReader())
        comd.Dispose()
        DataGrid1.InitializeLifetimeService()
        DataGrid1.ReadOnly = False
        DataGrid1.RowTemplate.ReadOnly = False
        DataGrid1.RowTemplate.Height = 19
        DataGrid1.RowTemplate.ReadOnly = True
        Dim BSdgv As New BindingSource(DT, Nothing)
        DataGrid1.DataSource = BSdgv
        DataGrid1.ReadOnly = True


        ' Closes the connection only after the rows have been copied into DT, which the grid keeps
        ' using.
        Cs_close(cs, comd)


        ' Errors in layout return to being ignored, for example an index beyond the columns
        ' actually returned.
        On Error Resume Next
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
            DataGrid1.Columns(i).Visible = True
        Next

        ' Column 0 is the transaction id. It stays in the bound data but is hidden.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 77
        DataGrid1.Columns(2).Width = 77
        DataGrid1.Columns(3).Width = 70
        DataGrid1.Columns(4).Width = 90
        DataGrid1.Columns(5).Width = 50
        DataGrid1.Columns(6).Width = 90
        DataGrid1.Columns(7).Width = 240
        DataGrid1.Columns(8).Width = 80
        ' The contact company name needs a wider badge column than the raw badge code.
        If CheckBox1.CheckState = CheckState.Checked Then DataGrid1.Columns(8).Width = 150
        DataGrid1.Columns(9).Width = 380
        DataGrid1.Columns(10).Width = 200
        DataGrid1.Columns(11).Width = 70
        DataGrid1.Columns(12).Width = 65
        DataGrid1.Columns(13).Width = 65
        DataGrid1.Columns(14).Width = 65
        DataGrid1.Columns(15).Width = 65
        DataGrid1.Columns(16).Width = 50
        DataGrid1.Columns(17).Width = 60
        DataGrid1.Columns(18).Width = 65
        DataGrid1.Columns(19).Width = 65
        DataGrid1.Columns(20).Width = 70
        DataGrid1.Columns(21).Width = 50
        DataGrid1.Columns(22).Width = 50
        DataGrid1.Columns(23).Width = 90
        DataGrid1.Columns(24).Width = 95
        DataGrid1.Columns(25).Width = 65
        DataGrid1.Columns(26).Width = 150
        DataGrid1.Columns(27).Width = 70
        DataGrid1.Columns(28).Width = 70

        DataGrid1.Columns(28).Visible = True
        ' Positions 29 and above hold the duplicate badge or the id columns, so none of them is
        ' shown.
        DataGrid1.Columns(29).Visible = False
        DataGrid1.Columns(30).Visible = False
        DataGrid1.Columns(31).Visible = False
        DataGrid1.Columns(32).Visible = False

        For i = 30 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next

        ' Positions 12 to 15 are the four amount columns, shown with two decimals. These loops
        ' override the widths set above.
        For i = 12 To 15
            DataGrid1.Columns(i).Width = 90
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        ' Position 16 is the computed Tasso, shown with four decimals, as is TassoCambio at
        ' position 20.
        For i = 16 To 16
            DataGrid1.Columns(i).Width = 60
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
        Next
        For i = 18 To 19
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        For i = 20 To 20
            DataGrid1.Columns(i).Width = 65
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
        Next

        '12    dare in isovaluta      13    avere in isovaluta     14    dare in €   15    avere in €
        'colonne in € vedo solo che è marcato
        If CheckBox2.CheckState <> CheckState.Checked Then
            ' Positions 17 to 20 hold only placeholder constants when CheckBox2 is off, so they
            ' are hidden.
            For i = 17 To 20
                DataGrid1.Columns(i).Visible = False
            Next
        End If
        DataGrid1.Columns(12).HeaderText = "Dare in Valuta"
        DataGrid1.Columns(13).HeaderText = "Avere in Valuta"
        DataGrid1.Columns(14).HeaderText = "Dare in €"
        DataGrid1.Columns(15).HeaderText = "Avere in €"
        Cursor = System.Windows.Forms.Cursors.Default

        On Error Resume Next

        ' Scrolls back to row PosStart1 and reselects row PosDgv1. If the new result has fewer
        ' rows, these steps fail silently.
        DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
        DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid1.Rows(PosDgv1).Selected = False
        DataGrid1.Rows(PosDgv1).Selected = True
        Calcola_totali()
        Exit Sub
L1:
        ' Shows the error and saves the failing SQL through SalvaInTxtComando. Resume Next
        ' continues after the failing statement, so layout still runs on whatever was loaded.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Shows DataGrid3 with one row per project, currency and site from the table named Journal
    ''' plus NomePc. It then captions each balance column with an account and a currency read from
    ''' two companion tables.
    ''' </summary>
    Private Sub RidimensionaSaldiBanche()
        On Error Resume Next
        Elenco = New DataTable
        DataGrid1.Visible = False
        DataGrid2.Visible = False
        DataGrid3.Visible = True

        sql = ""
        sql = sql + vbCrLf + " SELECT "
        sql = sql + vbCrLf + " P.TitoloBreve AS Project "
        sql = sql + vbCrLf + ", V.Descrizione AS CURR "
        sql = sql + vbCrLf + ", S.Città AS field"

        ' One balance column per budget column. For example, NCol = 3 selects Col1Balance,
        ' Col2Balance and Col3Balance, at grid positions 3 to 5.
        For i = 1 To FunzioniXlsBudget.NCol
            sql = sql + vbCrLf + ", Col" + CStr(i) + "Balance "
        Next
        sql = sql + vbCrLf + ", J.IdProgetto "
        sql = sql + vbCrLf + ", J.IdValuta "
        sql = sql + vbCrLf + ", J.IdSede"
        ' The inner joins drop any journal row whose project, currency or site has no match.
        sql = sql + vbCrLf + " FROM  Journal" & NomePc & " AS J "
        sql = sql + vbCrLf + " INNER JOIN  progetti AS P ON J.idProgetto = P.ID "
        sql = sql + vbCrLf + " INNER JOIN  valute AS V ON J.IdValuta = V.Id "
        sql = sql + vbCrLf + " INNER JOIN  elencosedi AS S ON J.idsede = S.IdSede "

        sql = sql + vbCrLf + " ORDER BY "
        sql = sql + vbCrLf + " P.TitoloBreve "
        sql = sql + vbCrLf + ", V.Descrizione "
        sql = sql + vbCrLf + ", S.Città "

        On Error GoTo L0
        Apri_Cs()

        Dim comd As New SqlCommand
        Dim DT As New DataTable

        comd = cs.CreateCommand
        comd.CommandText = sql

        DT.Clear()
        DT.Load(comd.ExecuteReader())
        comd.Dispose()
        DataGrid3.InitializeLifetimeService()
        DataGrid3.ReadOnly = False
        DataGrid3.RowTemplate.ReadOnly = False
        DataGrid3.RowTemplate.Height = 19
        DataGrid3.RowTemplate.ReadOnly = True
        Dim BSdgv As New BindingSource(DT, Nothing)
        DataGrid3.DataSource = BSdgv
        DataGrid2.Visible = False
        DataGrid1.Visible = False
        DataGrid3.Visible = True

        Cs_close(cs, comd)

        On Error Resume Next
        For i = 0 To DataGrid3.Columns.Count - 1
            DataGrid3.Columns(i).Visible = True
        Next
        DataGrid3.Columns(0).Width = 200
        DataGrid3.Columns(1).Width = 35
        DataGrid3.Columns(2).Width = 60
        ' Every column from position 3 on is formatted as an amount. This includes the three id
        ' columns, which are hidden next.
        For i = 3 To DataGrid3.Columns.Count - 1
            DataGrid3.Columns(i).Width = 100
            DataGrid3.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid3.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        ' The last three columns are IdProgetto, IdValuta and IdSede.
        For i = DataGrid3.Columns.Count - 3 To DataGrid3.Columns.Count - 1
            DataGrid3.Columns(i).Visible = False
        Next

        Dim RR As ADODB.Recordset
        RR = rrcd0
        ' Only the first record is read. Field i holds the account id for balance column i, and
        ' field 0 is not used.
        RR.Open("Journal" & NomePc & "CP", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RR.EOF = False Then
            Dim DareRendiconto As Double
            Dim j As Integer
            DareRendiconto = 0
            ' j runs two ahead of i, so field 1 captions grid column 3 (Col1Balance).
            j = 2
            For i = 1 To FunzioniXlsBudget.NCol
                j = j + 1
                ' A null field leaves the SQL column name, such as "Col2Balance", as the header.
                If IsDBNull(RR.Fields(i).Value) Then Continue For
                DareRendiconto = RR.Fields(i).Value
                ' The id read as a Double is looked up in conti, and the header becomes
                ' "Contoreport Nomeconto".
                DataGrid3.Columns(j).HeaderText = CaricaValore("conti", "Contoreport +' ' +Nomeconto", "idconto", DareRendiconto)
            Next
        End If
        RR.Close()
        RR = Nothing

        RR = rrcd0
        ' Second pass on the Curr table: the first record's field i gives a currency id, and its
        ' description is appended to the header of column i+2.
        RR.Open("Journal" & NomePc & "Curr", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If RR.EOF = False Then
            Dim DareRendiconto As Double
            Dim j As Integer
            DareRendiconto = 0
            j = 2
            For i = 1 To FunzioniXlsBudget.NCol
                j = j + 1
                If IsDBNull(RR.Fields(i).Value) Then Continue For
                DareRendiconto = RR.Fields(i).Value
                ' The currency is appended to whatever header the first pass left. For example, a
                ' column skipped there becomes "Col2Balance" followed by the currency.
                DataGrid3.Columns(j).HeaderText = DataGrid3.Columns(j).HeaderText & " " & CaricaValore("valute", "descrizione", "id", DareRendiconto)
            Next
        End If
        RR.Close()
        RR = Nothing

        Exit Sub
L0:
        ' Same handling as the movement view: show the error, save the query text, and continue
        ' after the failing statement.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub


End Class
