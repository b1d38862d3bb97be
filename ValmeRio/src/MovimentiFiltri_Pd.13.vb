' Loads ledger movements and per-project balance summaries from SQL Server into the form's grids.
' RidimensionaLoco builds a SELECT whose columns, source table, joins, filters and order depend on
' the form's check boxes, and appends F_Filtra's conditions. It runs the query on cs1, binds the
' result to DataGrid1, then styles, locks and positions columns by index before refreshing totals.
' RidimensionaSaldiBanche reads the per-machine Journal table, with FunzioniXlsBudget.NCol balance
' columns, into DataGrid3, then labels those columns from two companion tables read through the
' ADODB recordset rrcd0 on cn. Both methods share sql and cs1, and each hides the other grids
' while showing its own.
Imports System.Data.SqlClient
Imports ADODB

Partial Friend Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every index used after the load assumes the column order of the SELECT built here. Adding or
    ''' moving a selected column shifts all later widths, formats, colors and read-only flags.
    ''' </summary>
    Private Sub RidimensionaLoco()
        On Error Resume Next
        DataGrid1.Visible = True

        ' All grids are hidden while the query runs. DataGrid1 is shown again only near the end,
        ' so a failure that jumps to L1 leaves no grid visible.
        DataGrid2.Visible = False
        DataGrid3.Visible = False
        DataGrid1.Visible = False
        DataGridAICS.Visible = False
        DataGridAC.Visible = False

        Elenco = New DataTable
        ' From here a failure jumps to L1 instead of being skipped, so a bad query is reported and
        ' saved rather than silently giving an empty grid.
        On Error GoTo L1

        sql = ""
        sql += vbCrLf & " SELECT "
        sql &= vbCrLf & " P.IDTransazione,"
        sql &= vbCrLf & " P.DataTransazione, "
        sql &= vbCrLf & " P.Datareport,"
        sql &= vbCrLf & " P.NumeroTransazione, "
        sql &= vbCrLf & " E.Città, "
        ' Both 1 and -1 count as set, so either convention for true becomes the same bit and shows
        ' as a check box.
        sql &= vbCrLf & " CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta, "
        ' Check15 switches between the account view (conti as C) and the budget group view
        ' (Gruppicoge as G), which feeds positions 6 and 7. When the row has a contact (idcontatto
        ' above 0), the contact's company name replaces the account or group description.
        If Check15.CheckState = CheckState.Checked Then
            sql &= vbCrLf & " C.contoreport, "
            sql &= vbCrLf & " case when P.idcontatto > 0 then CC.nomesocietà else C.nomeconto end as nomeconto, "
        Else
            sql &= vbCrLf & " G.BudgetItem, "
            sql &= vbCrLf & " case when P.idcontatto > 0 then CC.nomesocietà else G.Dettagli end as nomeconto, "
        End If
        ' With CheckBox1 checked, the badge code is replaced by the name of the contact holding
        ' that badge, through the C1 join added further down.
        If Not CheckBox1.CheckState = CheckState.Checked Then
            sql &= vbCrLf & " P.badge As Badge,  "
        Else
            sql &= vbCrLf & " C1.Nomesocietà As Badge,  "
        End If

        sql &= vbCrLf & " P.Description,"
        sql &= vbCrLf & " P.Ref_Nr, "
        sql &= vbCrLf & " V.Descrizione , "
        sql &= vbCrLf & " P.ImportoDepositi , "
        sql &= vbCrLf & " P.ImportoPrelievi, "
        sql &= vbCrLf & " P.EuroDepositi, "
        sql &= vbCrLf & " P.EuroPrelievi, "
        ' Implied rate is the currency total divided by the euro total, at four decimals. Example:
        ' 1,500.00 against 1,000.00 euro gives 1.5000. Any euro total below 0.02, including zero
        ' or a negative sum, yields 1, which also avoids dividing by zero.
        sql &= vbCrLf & " case when (P.EuroDepositi+P.EuroPrelievi) <0.02 then 1 else Cast(((P.ImportoDepositi+ P.ImportoPrelievi)/ (P.EuroDepositi+P.EuroPrelievi))as Decimal(18,4)) end as Tasso, "

        ' Without CheckBox2 the same four columns are selected as constants, so positions 17 to 20
        ' exist in both cases; they are hidden further down.
        If CheckBox2.CheckState = CheckState.Checked Then
            sql &= vbCrLf & " P.IsoValuta, "
            sql &= vbCrLf & " P.DareRendiconto, "
            sql &= vbCrLf & " P.AvereRendiconto, "
            sql &= vbCrLf & " P.TassoCambio, "
        Else
            sql &= vbCrLf & " '' as IsoValuta, "
            sql &= vbCrLf & " 0 as DareRendiconto, "
            sql &= vbCrLf & " 0 as AvereRendiconto, "
            sql &= vbCrLf & " 0 as TassoCambio, "
        End If

        sql &= vbCrLf & " CAST(CASE WHEN P.Definito=1 or P.Definito=-1 THEN 1 ELSE 0 END AS BIT) as Definito, "

        sql &= vbCrLf & " P.tipoiva, "
        sql &= vbCrLf & " P.seziva, "
        sql &= vbCrLf & " P.NumeroFatturaAcquisto, "
        sql &= vbCrLf & " P.DataFattura, "

        sql &= vbCrLf & " Progetti.TitoloBreve as Progetto, "
        sql &= vbCrLf & " EE.Città As Comp, "
        sql &= vbCrLf & " EEE.Città As Amm, "

        sql &= vbCrLf & " P.NrPr, "

        ' When badge is shown as a code it is selected a second time, which adds one column before
        ' the Id block. The loops from position 30 hide that block either way.
        If Not CheckBox1.CheckState = CheckState.Checked Then
            sql &= vbCrLf & " P.badge,  "

        End If

        sql &= vbCrLf & " P.IdProgettorendiconto, "
        sql &= vbCrLf & " P.IdSede, "
        sql &= vbCrLf & " P.IdSedeCompetenza, "
        sql &= vbCrLf & " P.IdSedeAmm, "
        sql &= vbCrLf & " P.IdGruppo, "
        sql &= vbCrLf & " P.IdConto, "
        sql &= vbCrLf & " P.IdValuta, "
        sql &= vbCrLf & " P.IdContatto "

        sql &= vbCrLf & " FROM "

        ' CheckBox5 wins over CheckBox6, and Partitadoppia is the fallback. All three are aliased
        ' P, so the rest of the query is shared.
        If CheckBox5.CheckState = CheckState.Checked Then
            sql &= vbCrLf & " PN_Loco "
        Else
            If CheckBox6.CheckState = CheckState.Checked Then
                sql &= vbCrLf & " PN_HQ  "
            Else
                sql &= vbCrLf & "  Partitadoppia"
            End If
        End If

        sql &= vbCrLf & "   AS P "

        sql &= vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id "
        sql &= vbCrLf & " LEFT JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID "
        sql &= vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql &= vbCrLf & " LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        sql &= vbCrLf & " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeamm = EEE.IdSede "

        ' G is joined in every case except Check15 checked with none of CheckCDir, CheckInDir or
        ' CheckOH checked. In that case the selected columns and the group filter below use only
        ' C.
        If Check15.CheckState = CheckState.Checked Then
            sql &= vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
            If CheckCDir.CheckState = CheckState.Checked Or CheckInDir.CheckState = CheckState.Checked Or CheckOH.CheckState = CheckState.Checked Then
                sql &= vbCrLf & " LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
            End If
        Else
            If CheckCDir.CheckState = CheckState.Checked Or CheckInDir.CheckState = CheckState.Checked Or CheckOH.CheckState = CheckState.Checked Then
                sql &= vbCrLf & " LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
            Else
                sql &= vbCrLf & " LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
            End If
        End If
        sql &= vbCrLf & " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto "

        If CheckBox1.CheckState = CheckState.Checked Then
            sql &= vbCrLf & " LEFT JOIN contatti C1 ON P.badge = C1.badge "
        End If

        ' The test below looks for the text "where" anywhere in the query built so far. It decides
        ' whether to open the WHERE clause or continue it with "and".
        sql += F_Filtra()

        If InStr(1, sql, "where") = 0 Then
            sql &= vbCrLf & " where "
        Else
            sql &= vbCrLf & " and "
        End If

        ' CheckBox8 takes precedence over CheckBox10. CheckBox8 keeps group 4, CheckBox10 keeps
        ' group 1, and with neither checked groups 1 through 4 are kept. Check15 decides whether
        ' the group is the account's idmastro or the budget group's idmacro.
        If CheckBox8.CheckState = CheckState.Checked Then
            If Check15.CheckState = CheckState.Checked Then
                sql &= vbCrLf & " (C.idmastro = 4)   "
            Else
                sql &= vbCrLf & " (G.idmacro =4)   "
            End If
        Else
            If CheckBox10.CheckState = CheckState.Checked Then
                If Check15.CheckState = CheckState.Checked Then
                    sql &= vbCrLf & " (C.idmastro = 1)   "
                Else
                    sql &= vbCrLf & " (G.idmacro =1)   "
                End If
            Else
                If Check15.CheckState = CheckState.Checked Then
                    sql &= vbCrLf & " (C.idmastro between 1 and 4)   "
                Else
                    sql &= vbCrLf & " (G.idmacro between 1 and 4)   "
                End If
            End If
        End If
        ' The date range is added only when IsNt is false for both bounds. With one bound missing,
        ' no date filter is applied at all.
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            sql &= vbCrLf & "  and  "
            sql &= vbCrLf & " ( P.DataTransazione Between " & StringaData(DataInizio.Text) & " And " & StringaData(DataFine.Text) & ")"
        End If
        ' A row is kept when it belongs to the site by competence and its administrative site is
        ' not 1, or when its administrative site is the site. Example with C_SedeComp = 3:
        ' competence 3 with admin 2 is kept, competence 3 with admin 1 is dropped, and admin 3 is
        ' kept whatever the competence.
        If Not IsNt(C_SedeComp) And Escluso Then
            sql += vbCrLf & " and ("
            sql += vbCrLf & " (P.idsedecompetenza= " & C_SedeComp & " and not p.idsedeamm = 1)"
            sql += vbCrLf & " " & " Or " & " ( P.idsedeamm= " & C_SedeComp & ")"
            sql += vbCrLf & "   )"
        End If

        ' Drops every transaction that has a line in the NomeContabilità table with the same
        ' number and site, posted to either account returned by Id_contoChiusuraP or
        ' Id_contoChiusuraE. All lines of such a transaction disappear, not only those on these
        ' accounts.
        sql &= vbCrLf & " and (NOT EXISTS"
        sql &= vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql &= vbCrLf & " " & " WHERE"
        sql &= vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        sql &= vbCrLf & " and B.idsede = P.idsede"
        sql &= vbCrLf & " and ("
        sql &= vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql &= vbCrLf & " or"
        sql &= vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql &= vbCrLf & " )))  "

        sql &= vbCrLf & " ORDER BY "

        ' Check2 sorts by transaction date first, otherwise by report date first; the transaction
        ' number breaks remaining ties.
        If Check2.CheckState = CheckState.Checked Then

            sql &= vbCrLf & " DataTransazione, "
            sql &= vbCrLf & " Datareport,"

        Else

            sql &= vbCrLf & " Datareport,"
            sql &= vbCrLf & " DataTransazione, "

        End If

        sql &= vbCrLf & " NumeroTransazione"

        On Error GoTo L1
        Apri_Cs1()

        On Error GoTo L1
        Dim Cmd As New SqlCommand
        Dim Dt As New DataTable
        Cmd = cs1.CreateCommand
        Cmd.CommandText = sql
        StringaExportDataGrid1 = Cmd.CommandText
        Dt.Clear()
        ' Load consumes the whole reader, so the full result is in memory before the connection is
        ' closed below.
        Dt.Load(Cmd.ExecuteReader)
        Cmd.Dispose()

        DataGrid1.InitializeLifetimeService()
        DataGrid1.ReadOnly = False
        DataGrid1.RowTemplate.ReadOnly = False
        DataGrid1.RowTemplate.Height = 19
        DataGrid1.RowTemplate.ReadOnly = False
        Dim Bs As New BindingSource(Dt, Nothing)
        DataGrid1.DataSource = Bs
        Cs_close(cs1, Cmd)
        ' White marks positions 2 (report date), 5 (check mark), 9 and 10 (description,
        ' reference), 26 (project) and 29 (NrPr). All other columns are light yellow.
        With DataGrid1
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            For i = 2 To 2
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 5 To 5
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next

            For i = 9 To 10
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next

            For i = 26 To 26
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next

            For i = 29 To 29
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next

        End With

        ' Position 0 is the transaction Id, kept in the data but not shown.
        DataGrid1.Columns(0).Visible = False

        DataGrid1.Columns(1).Width = 77
        DataGrid1.Columns(2).Width = 77
        DataGrid1.Columns(3).Width = 70
        DataGrid1.Columns(4).Width = 90
        DataGrid1.Columns(5).Width = 50
        DataGrid1.Columns(6).Width = 90
        DataGrid1.Columns(7).Width = 240
        DataGrid1.Columns(8).Width = 80
        If CheckBox1.CheckState = CheckState.Checked Then
            DataGrid1.Columns(8).Width = 150
        End If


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

        DataGrid1.Columns(29).Visible = False
        DataGrid1.Columns(30).Visible = False
        DataGrid1.Columns(31).Visible = False
        DataGrid1.Columns(32).Visible = False

        DataGrid1.ReadOnly = False


        ' Only positions 2, 9, 10, 26 and 29 become editable. Position 5 is white but stays
        ' read-only through the 3 to 8 loop.
        With DataGrid1

            For i = 0 To 1
                DataGrid1.Columns(i).ReadOnly = True
            Next
            For i = 2 To 2
                DataGrid1.Columns(i).ReadOnly = False
            Next
            For i = 3 To 8
                DataGrid1.Columns(i).ReadOnly = True
            Next


            For i = 9 To 10
                DataGrid1.Columns(i).ReadOnly = False
            Next

            For i = 11 To 25
                DataGrid1.Columns(i).ReadOnly = True
            Next

            For i = 26 To 26
                DataGrid1.Columns(i).ReadOnly = False
            Next
            For i = 27 To 28
                DataGrid1.Columns(i).ReadOnly = True
            Next

            For i = 29 To 29
                DataGrid1.Columns(i).ReadOnly = False
            Next

            For i = 30 To DataGrid1.ColumnCount - 1
                DataGrid1.Columns(i).ReadOnly = True
                DataGrid1.Columns(i).Visible = False
            Next

        End With
        For i = 30 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next
        For i = 1 To 2
            DataGrid1.Columns(i).DefaultCellStyle.Format = "d"
        Next
        ' From here on, errors are skipped instead of going to L1. A missing column name or an
        ' out-of-range row index below does not abort the load.
        On Error Resume Next
        DataGrid1.Columns("dataFattura").DefaultCellStyle.Format = "d"


        ' Positions 12 to 15 are the four amounts, whose headers are renamed below. Positions 16
        ' and 20 are rates shown with four decimals, and 18 and 19 are report amounts with two.
        For i = 12 To 15
            DataGrid1.Columns(i).Width = 90
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next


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



        ' Hides the constant placeholders selected when CheckBox2 is off.
        If Not CheckBox2.CheckState = CheckState.Checked Then
            For i = 17 To 20
                DataGrid1.Columns(i).Visible = False
            Next
        End If

        DataGrid1.Columns(12).HeaderText = "Dare in Valuta"
        DataGrid1.Columns(13).HeaderText = "Avere in Valuta"
        DataGrid1.Columns(14).HeaderText = "Dare in €"
        DataGrid1.Columns(15).HeaderText = "Avere in €"

        Cursor = Cursors.Default
        On Error Resume Next
        ' Restores the earlier scroll position and selected row from PosStart1 and PosDgv1. If the
        ' new result has fewer rows, these lines fail silently and the grid keeps its default
        ' position.
        DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
        DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid1.Rows(PosDgv1).Selected = False
        DataGrid1.Rows(PosDgv1).Selected = True


        DataGrid1.Visible = True

        Calcola_totali()

        Exit Sub
' The handler shows the error, saves the failing query text, and leaves the procedure, so the
' later steps do not run.
L1:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Builds the balance summary in DataGrid3 from the Journal table named after NomePc, whose
    ''' width depends on FunzioniXlsBudget.NCol. The generic balance headers are then replaced with
    ''' account and currency labels from the CP and Curr companion tables.
    ''' </summary>
    Private Sub RidimensionaSaldiBanche()
        On Error Resume Next

        Elenco = New DataTable

        DataGrid1.Visible = False
        DataGrid2.Visible = False
        DataGrid3.Visible = True
        DataGridAICS.Visible = False
        DataGridAC.Visible = False

        sql = ""

        ' 1. CREA LA DATATABLE CTA
        sql &= vbCrLf & " SELECT "
        sql &= vbCrLf & " P.TitoloBreve AS Project "
        sql &= vbCrLf & ", V.Descrizione AS CURR "
        sql &= vbCrLf & ", S.Città AS field"
        ' Example with NCol = 3: Col1Balance to Col3Balance land at grid positions 3 to 5, after
        ' Project, CURR and field, and the three Id columns at 6 to 8.
        For i = 1 To FunzioniXlsBudget.NCol
            sql &= vbCrLf & ", Col" & i & "Balance "
        Next i
        sql &= vbCrLf & ", J.IdProgetto "
        sql &= vbCrLf & ", J.IdValuta "
        sql &= vbCrLf & ", J.IdSede"
        ' The inner joins drop journal rows whose project, currency or site has no match.
        sql &= vbCrLf & " FROM  Journal" & NomePc & " AS J "
        sql &= vbCrLf & " INNER JOIN  progetti AS P ON J.idProgetto = P.ID "
        sql &= vbCrLf & " INNER JOIN  valute AS V ON J.IdValuta = V.Id "
        sql &= vbCrLf & " INNER JOIN  elencosedi AS S ON J.idsede = S.IdSede "
        sql &= vbCrLf & " ORDER BY "
        sql &= vbCrLf & " P.TitoloBreve "
        sql &= vbCrLf & ", V.Descrizione "
        sql &= vbCrLf & ", S.Città "

        ' L0 covers only the read and binding below. The later On Error Resume Next replaces it
        ' before the header tables are opened.
        On Error GoTo L0
        Apri_Cs1()

        Dim Cmd As New SqlCommand
        Dim Dt As New DataTable
        Cmd = cs1.CreateCommand
        Cmd.CommandText = sql
        Dt.Clear()
        Dt.Load(Cmd.ExecuteReader)
        Cmd.Dispose()

        DataGrid3.InitializeLifetimeService()
        DataGrid3.ReadOnly = False
        DataGrid3.RowTemplate.ReadOnly = False
        DataGrid3.RowTemplate.Height = 19
        DataGrid3.RowTemplate.ReadOnly = True
        Dim Bs As New BindingSource(Dt, Nothing)
        DataGrid3.DataSource = Bs
        DataGrid2.Visible = False
        DataGrid1.Visible = False
        DataGrid3.Visible = True
        DataGridAICS.Visible = False
        DataGridAC.Visible = False
        Cs_close(cs1, Cmd)


        On Error Resume Next
        For i = 0 To DataGrid3.Columns.Count - 1
            DataGrid3.Columns(i).Visible = True
        Next

        DataGrid3.Columns.Item(0).Width = 200
        DataGrid3.Columns.Item(1).Width = 35
        DataGrid3.Columns.Item(2).Width = 60

        ' Every column from position 3 gets numeric formatting, including the trailing Id columns,
        ' which the next loop hides.
        For i = 3 To DataGrid3.Columns.Count - 1
            DataGrid3.Columns.Item(i).Width = 100
            DataGrid3.Columns.Item(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid3.Columns.Item(i).DefaultCellStyle.Format = "#,##0.00"
        Next

        For i = DataGrid3.Columns.Count - 3 To DataGrid3.Columns.Count - 1
            DataGrid3.Columns(i).Visible = False
        Next


        ' The CP table's first record maps each balance slot to an account id. Field i feeds grid
        ' column i + 2, because NI starts at 2 and is raised before use; field 0 is not read. A
        ' null field leaves the header as the query's column name. Example: field 1 holding 57
        ' labels column 3 with the conti row whose idconto is 57, report code and name joined by a
        ' space.
        With rrcd0
            .Open("Journal" & NomePc & "CP", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then

                Dim Valore As Double = 0
                Dim NI As Integer = 2

                For i = 1 To FunzioniXlsBudget.NCol
                    NI = NI + 1
                    If IsDBNull(.Fields(i).Value) Then Continue For
                    Valore = .Fields(i).Value
                    DataGrid3.Columns(NI).HeaderText = CaricaValore("conti", "Contoreport +' ' +Nomeconto", "idconto", Valore)


                Next


            End If
            .Close()
        End With

        ' The Curr table uses the same slot mapping, looked up in valute. Its description is
        ' appended to the existing header, so each balance reads account then currency, or raw
        ' column name then currency when the CP field was null.
        With rrcd0
            .Open("Journal" & NomePc & "Curr", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then

                Dim Valore As Double = 0
                Dim NI As Integer = 2

                For i = 1 To FunzioniXlsBudget.NCol
                    NI = NI + 1
                    If IsDBNull(.Fields(i).Value) Then Continue For
                    Valore = .Fields(i).Value
                    DataGrid3.Columns(NI).HeaderText = DataGrid3.Columns(NI).HeaderText & " " & CaricaValore("valute", "descrizione", "id", Valore)


                Next


            End If
            .Close()
        End With

        Exit Sub

' Unlike L1, this handler resumes at the statement after the failure. After showing the message
' and saving the query, the method carries on with whatever was loaded.
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub


End Class
