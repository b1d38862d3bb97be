' Loads accounting movements into the DataGridAICS grid and opens a correction routine when a
' movement in DataGrid1 is double-clicked. RidimensionaAICS builds one SELECT over the ledger
' table named in NomeContabilità. It appends the text returned by F_Filtra and F_FiltraDate, adds
' account-class and area conditions from the form's check boxes and C_Area, then binds the result
' and styles, labels and locks the columns by position. Because the layout code uses column
' indexes, adding or moving a field in the SELECT shifts every index used later. The double-click
' handler stores the clicked row's position and transaction data in shared fields, calls
' Correggi_Contabilità, and hides the form when that call succeeds.
Imports System.Data.SqlClient

Partial Friend Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    Private Sub RidimensionaAICS()
        ' Errors while the query is being built are ignored until On Error GoTo Errore further
        ' down.
        On Error Resume Next
        DataGridAICS.Visible = True
        DataGrid1.Visible = False
        DataGrid2.Visible = False
        DataGrid3.Visible = False
        DataGridAC.Visible = False
        ' Elenco is replaced by an empty table; the query result goes into a local table instead.
        Elenco = New DataTable

        sql = " SELECT "
        sql += vbCrLf & " P.IDTransazione,"
        sql += vbCrLf & " P.DataTransazione, "
        sql += vbCrLf & " P.Datareport,"
        sql += vbCrLf & " P.NumeroTransazione, "
        sql += vbCrLf & " E.Città, "
        ' Both 1 and -1 count as set, so a value stored as VB True (-1) or as 1 shows as a ticked
        ' box; NULL and any other value become 0.
        sql += vbCrLf & " CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta, "
        sql += vbCrLf & " C.contoreport, "
        ' A movement with a contact (IdContatto above 0) shows the contact's company name; a zero,
        ' negative or NULL IdContatto falls back to the account name.
        sql += vbCrLf & " case when P.idcontatto > 0 then CC.nomesocietà else C.nomeconto end as nomeconto, "
        sql += vbCrLf & " P.badge,  "
        sql += vbCrLf & " P.NrRes,"
        sql += vbCrLf & " P.Description,"
        sql += vbCrLf & " P.Ref_Nr, "
        sql += vbCrLf & " V.Descrizione As Curr , "
        sql += vbCrLf & " P.ImportoDepositi , "
        sql += vbCrLf & " P.ImportoPrelievi, "
        sql += vbCrLf & " P.EuroDepositi, "
        sql += vbCrLf & " P.EuroPrelievi, "
        ' The rate is the original-currency total divided by the euro total, cast to four
        ' decimals. Example: ImportoDepositi 110 and EuroDepositi 100, with both withdrawals 0,
        ' give 1.1000. Any euro total below 0.02, including zero and negative totals, yields 1,
        ' which also avoids a division by zero.
        sql += vbCrLf & " case when (P.EuroDepositi+P.EuroPrelievi) <0.02 then 1 else Cast(((P.ImportoDepositi+ P.ImportoPrelievi)/ (P.EuroDepositi+P.EuroPrelievi))as Decimal(18,4)) end as Tasso, "
        sql += vbCrLf & " Progetti.TitoloBreve as Progetto, "
        sql += vbCrLf & " P.IsoValuta, "
        sql += vbCrLf & " P.DareRendiconto, "
        sql += vbCrLf & " P.AvereRendiconto, "
        sql += vbCrLf & " P.TassoCambio, "
        sql += vbCrLf & " EE.Città As Comp, "
        sql += vbCrLf & " EEE.Città As Amm, "
        sql += vbCrLf & " CAST(CASE WHEN P.Definito=1 or P.Definito=-1 THEN 1 ELSE 0 END AS BIT) as Definito, "
        sql += vbCrLf & " P.DataFattura, "
        sql += vbCrLf & " P.tipoiva, "
        sql += vbCrLf & " P.seziva, "
        sql += vbCrLf & " P.NumeroFatturaAcquisto, "
        sql += vbCrLf & " P.NrPr, "
        sql += vbCrLf & " P.IdProgettorendiconto, "
        sql += vbCrLf & " P.IdSede, "
        sql += vbCrLf & " P.IdSedeCompetenza, "
        sql += vbCrLf & " P.IdSedeAmm, "
        sql += vbCrLf & " P.IdGruppo, "
        sql += vbCrLf & " P.IdConto, "
        sql += vbCrLf & " P.IdValuta, "
        sql += vbCrLf & " P.IdContatto "
        sql += vbCrLf & " FROM "
        ' The ledger table name is spliced in as text, so NomeContabilità must hold a valid table
        ' name before this runs.
        sql += vbCrLf & " " & NomeContabilità & "  AS P "
        sql += vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id "
        sql += vbCrLf & " LEFT JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID "
        sql += vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql += vbCrLf & " LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        sql += vbCrLf & " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeamm = EEE.IdSede "
        sql += vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
        ' Inner join, so movements whose account has no AreaBilOng row are dropped. With no area
        ' selected each account is joined once, even when it is listed in several areas.
        If IsNt(C_Area) Then
            sql += vbCrLf & " INNER JOIN (SELECT DISTINCT IdConto FROM AreaBilOng) AS AreaBilOng ON C.IdConto = AreaBilOng.IdConto "
        Else
            sql += vbCrLf & " INNER JOIN AreaBilOng ON C.IdConto = AreaBilOng.IdConto "
        End If
        sql += vbCrLf & " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto "
        If CheckBox1.CheckState = CheckState.Checked Then


            ' C1 matches contacts by badge, so a badge shared by several contacts repeats the
            ' movement once per match.
            sql += vbCrLf & " LEFT JOIN contatti C1 ON P.badge = C1.badge "

        End If
        ' The filter text is appended directly after the joins, so whether a WHERE already exists
        ' depends on what these two functions return; the checks below look for one before adding
        ' conditions.
        sql += F_Filtra()
        sql += F_FiltraDate()

        ' Temp collects the account-class conditions and is appended before the area condition.
        Dim Temp$ = ""
        ' Check15 chooses the field that classifies accounts: C.IDMastro when ticked, otherwise
        ' G.idmacro, which also needs Check17. CheckP selects classes 2 and 3, and CheckE selects
        ' classes 1 and 4.
        If Check15.CheckState = CheckState.Checked Then
            If CheckP.CheckState = CheckState.Checked And Check15.CheckState = CheckState.Checked Then
                ' InStr with a binary compare matches only a lowercase "where". When none is
                ' found, the condition opens a WHERE and the GoTo skips the " and " line;
                ' otherwise the condition is joined with AND.
                If InStr(1, sql, "where", CompareMethod.Binary) <> 0 Then
                Else
                    Temp$ += vbCrLf + " where "
                    GoTo ToBeDef
                End If
                Temp$ += vbCrLf + " and "
ToBeDef:
                Temp += " (C.IDMastro between 2 and 3 )"

            End If
            If CheckE.CheckState = CheckState.Checked And Check15.CheckState = CheckState.Checked Then
                ' The search covers sql and Temp together, so a WHERE just opened by the CheckP
                ' branch is found. Example: with no where in sql and both boxes ticked, Temp
                ' becomes " where (C.IDMastro between 2 and 3 ) and (C.IDMastro = 1 OR C.IDMastro
                ' =4 )".
                If InStr(1, sql & Temp$, "where", CompareMethod.Binary) <> 0 Then
                Else
                    Temp$ += vbCrLf + " where "
                    GoTo ToBeDef3

                End If
                Temp$ += vbCrLf + " and "
ToBeDef3:
                Temp$ += " (C.IDMastro = 1 OR C.IDMastro =4 )"

            End If
        Else
            ' This branch follows the same where-or-and pattern on G.idmacro and runs only when
            ' Check15 is clear.
            If CheckP.CheckState = CheckState.Checked And Check17.CheckState = CheckState.Checked Then
                If InStr(1, sql, "where", CompareMethod.Binary) <> 0 Then
                Else
                    Temp$ += vbCrLf + " where "
                    GoTo ToBeDef2
                End If
                Temp$ += vbCrLf + " and "
ToBeDef2:
                Temp += " (G.idmacro between 2 and 3 )"
            End If
            If CheckE.CheckState = CheckState.Checked And Check17.CheckState = CheckState.Checked Then
                If InStr(1, sql & Temp$, "where", CompareMethod.Binary) <> 0 Then
                Else
                    Temp$ += vbCrLf + " where "
                    GoTo ToBeDef4
                End If
                Temp$ += vbCrLf + " and "
ToBeDef4:
                Temp$ += " (G.idmacro = 1 OR G.idmacro =4) "
            End If
        End If


        ' Temp is appended before the area check below, so that check sees any WHERE opened here.
        sql += vbCrLf & Temp
        ' With an area chosen, only rows whose joined AreaBilOng row has that IdAreaBil are kept;
        ' C_Area is placed into the text unchanged.
        If Not IsNt(C_Area) Then
            If InStr(1, sql, "where", CompareMethod.Binary) <> 0 Then
                sql += vbCrLf & "AND ( AreaBilOng.IdAreaBil = " & C_Area & ") "
            Else
                sql += vbCrLf & " where ( AreaBilOng.IdAreaBil = " & C_Area & ") "
            End If
        End If

        ' With Check2 ticked, rows sort by transaction date first; otherwise by report date first.
        ' NumeroTransazione breaks ties in both cases.
        sql += vbCrLf & " ORDER BY "
        If Check2.CheckState = CheckState.Checked Then
            sql += vbCrLf & " DataTransazione, "
            sql += vbCrLf & " Datareport,"
        Else
            sql += vbCrLf & " Datareport,"
            sql += vbCrLf & " DataTransazione, "
        End If
        sql += vbCrLf & " NumeroTransazione"
        ' From here on, a runtime error saves the query text through SalvaInTxtComando and resumes
        ' at the statement after the failing one. If the reader fails, the grid is bound to the
        ' empty dtfatture.
        On Error GoTo Errore

        Apri_Cs1()
        Dim cmdMyTr As New SqlClient.SqlCommand
        Dim dtfatture As New DataTable
        cmdMyTr = cs1.CreateCommand
        cmdMyTr.CommandText = sql
        dtfatture.Clear()
        ' Load reads every row into memory, so the grid keeps its data after the command and
        ' connection are closed below.
        dtfatture.Load(cmdMyTr.ExecuteReader)
        cmdMyTr.Dispose()
        DataGridAICS.InitializeLifetimeService()
        DataGridAICS.ReadOnly = False
        DataGridAICS.RowTemplate.ReadOnly = False
        DataGridAICS.RowTemplate.Height = 19
        DataGridAICS.RowTemplate.ReadOnly = False
        ' The grid is bound through a BindingSource over the local table, so edits in the grid
        ' change that table.
        Dim Bs As New BindingSource(dtfatture, Nothing)
        DataGridAICS.DataSource = Bs
        Cs_close(cs1, cmdMyTr)
        DataGridAICS.RowTemplate.Height = 19
        ' Every column starts light yellow. The green ones are 2, 5, 8 to 11, 26, 29 and 30, which
        ' are the columns left editable further down plus column 5.
        With DataGridAICS
            For i = 0 To DataGridAICS.ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            For i = 2 To 2
                .Columns(i).DefaultCellStyle.BackColor = Color.LightGreen
            Next
            For i = 5 To 5
                .Columns(i).DefaultCellStyle.BackColor = Color.LightGreen
            Next
            For i = 8 To 11
                .Columns(i).DefaultCellStyle.BackColor = Color.LightGreen
            Next
            For i = 26 To 26
                .Columns(i).DefaultCellStyle.BackColor = Color.LightGreen
            Next
            For i = 29 To 30
                .Columns(i).DefaultCellStyle.BackColor = Color.LightGreen
            Next

        End With
        ' From here errors are skipped again, so a missing column index or name is passed over
        ' silently.
        On Error Resume Next
        Dim x As Integer = 0
        ' Headers are set by position to match the SELECT order. Column 0 and column 30 keep their
        ' field names as headers.
        Select Case Id_LinguaClient
            Case "EN"
                DataGridAICS.Columns(1).HeaderText = "Date"
                DataGridAICS.Columns(2).HeaderText = "Report Date"
                DataGridAICS.Columns(3).HeaderText = "R.Nr."
                DataGridAICS.Columns(4).HeaderText = "Branch"
                DataGridAICS.Columns(5).HeaderText = "Check"
                DataGridAICS.Columns(6).HeaderText = "B.Line"
                DataGridAICS.Columns(7).HeaderText = "SubAccount or Name"
                DataGridAICS.Columns(8).HeaderText = "Badge"
                DataGridAICS.Columns(9).HeaderText = "Res.Nr."
                DataGridAICS.Columns(10).HeaderText = "Description"
                DataGridAICS.Columns(11).HeaderText = "Ref nr"
                DataGridAICS.Columns(12).HeaderText = "Curr"
                DataGridAICS.Columns(13).HeaderText = "Debit"
                DataGridAICS.Columns(14).HeaderText = "Credit"
                DataGridAICS.Columns(15).HeaderText = "Debit €"
                DataGridAICS.Columns(16).HeaderText = "Credit €"
                DataGridAICS.Columns(17).HeaderText = "Rate"
                DataGridAICS.Columns(18).HeaderText = "Project"
                DataGridAICS.Columns(19).HeaderText = "Iso "
                DataGridAICS.Columns(20).HeaderText = "Debit Report"
                DataGridAICS.Columns(21).HeaderText = "Credit Report"
                DataGridAICS.Columns(22).HeaderText = "Exch. R."
                DataGridAICS.Columns(23).HeaderText = "Comp"
                DataGridAICS.Columns(24).HeaderText = "Field"
                DataGridAICS.Columns(25).HeaderText = "Locked"
                DataGridAICS.Columns(26).HeaderText = "Doc Date"

                DataGridAICS.Columns(27).HeaderText = "VAT Kind"
                DataGridAICS.Columns(28).HeaderText = "Vat Jour."
                DataGridAICS.Columns(29).HeaderText = "Doc. Nr."

            Case Else
                DataGridAICS.Columns(1).HeaderText = "Data"
                DataGridAICS.Columns(2).HeaderText = "Data report"
                DataGridAICS.Columns(3).HeaderText = "R.Nr."
                DataGridAICS.Columns(4).HeaderText = "Sede"
                DataGridAICS.Columns(5).HeaderText = "Spunta"
                DataGridAICS.Columns(6).HeaderText = "B.Line"
                DataGridAICS.Columns(7).HeaderText = "SottoConto Oppure Nome"
                DataGridAICS.Columns(8).HeaderText = "Badge"
                DataGridAICS.Columns(9).HeaderText = "Nr.Ris."
                DataGridAICS.Columns(10).HeaderText = "Descrizione"
                DataGridAICS.Columns(11).HeaderText = "Ref nr"
                DataGridAICS.Columns(12).HeaderText = "Val"
                DataGridAICS.Columns(13).HeaderText = "Dare"
                DataGridAICS.Columns(14).HeaderText = "Avere"
                DataGridAICS.Columns(15).HeaderText = "Dare €"
                DataGridAICS.Columns(16).HeaderText = "Avere €"
                DataGridAICS.Columns(17).HeaderText = "Tasso"
                DataGridAICS.Columns(18).HeaderText = "Progetto"
                DataGridAICS.Columns(19).HeaderText = "Iso Valuta"
                DataGridAICS.Columns(20).HeaderText = "Dare Rendiconto"
                DataGridAICS.Columns(21).HeaderText = "Avere Rendiconto"
                DataGridAICS.Columns(22).HeaderText = "Tasso Cambio"
                DataGridAICS.Columns(23).HeaderText = "Comp"
                DataGridAICS.Columns(24).HeaderText = "Amm"
                DataGridAICS.Columns(25).HeaderText = "Bloccato"
                DataGridAICS.Columns(26).HeaderText = "Data Fattura"
                DataGridAICS.Columns(27).HeaderText = "Tipo Iva"
                DataGridAICS.Columns(28).HeaderText = "Sez Iva"
                DataGridAICS.Columns(29).HeaderText = "N. Fatt."
        End Select

        On Error Resume Next
        DataGridAICS.ReadOnly = False
        With DataGridAICS
            ' The editable columns are 2 (Datareport), 8 to 11 (badge, NrRes, Description,
            ' Ref_Nr), 26 (DataFattura), and 29 to 30 (NumeroFatturaAcquisto, NrPr). Column 5 is
            ' coloured green but stays read-only.
            For i = 0 To 1
                .Columns(i).ReadOnly = True
            Next
            For i = 2 To 2
                .Columns(i).ReadOnly = False
            Next
            For i = 3 To 7
                .Columns(i).ReadOnly = True
            Next

            For i = 8 To 11
                .Columns(i).ReadOnly = False
            Next
            For i = 12 To 25
                .Columns(i).ReadOnly = True
            Next

            For i = 26 To 26
                .Columns(i).ReadOnly = False
            Next
            For i = 27 To 28
                .Columns(i).ReadOnly = True
            Next

            For i = 29 To 30
                .Columns(i).ReadOnly = False
            Next

            ' Columns from 31 onward hold the Id fields. They stay in the data but are hidden and
            ' locked.
            For i = 31 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
                .Columns(i).Visible = False
            Next

        End With
        ' Widths and formats are applied only while ResGridAICS is True, and the flag is cleared
        ' at the end, so this block runs once until other code sets the flag again.
        If ResGridAICS = True Then
            ' Column 0 is IDTransazione.
            DataGridAICS.Columns(0).Visible = False

            DataGridAICS.Columns(1).Width = 75
            DataGridAICS.Columns(2).Width = 75
            DataGridAICS.Columns(3).Width = 65 'NumeroTransazione
            DataGridAICS.Columns(4).Width = 70
            DataGridAICS.Columns(5).Width = 50
            DataGridAICS.Columns(6).Width = 80
            DataGridAICS.Columns(7).Width = 190
            DataGridAICS.Columns(8).Width = 80
            DataGridAICS.Columns(9).Width = 60
            DataGridAICS.Columns(10).Width = 260

            DataGridAICS.Columns(11).Width = 100
            DataGridAICS.Columns(12).Width = 60
            DataGridAICS.Columns(17).Width = 50
            DataGridAICS.Columns(18).Width = 150
            DataGridAICS.Columns(19).Width = 65
            DataGridAICS.Columns(23).Width = 90
            DataGridAICS.Columns(24).Width = 90
            DataGridAICS.Columns(25).Width = 50
            DataGridAICS.Columns(26).Width = 50
            DataGridAICS.Columns(27).Width = 75
            DataGridAICS.Columns(28).Width = 55
            DataGridAICS.Columns(29).Width = 65
            DataGridAICS.Columns(30).Width = 90
            ' Columns 1 and 2 are the two dates, shown in short date format.
            For i = 1 To 2
                DataGridAICS.Columns(i).DefaultCellStyle.Format = "d"
            Next
            On Error Resume Next
            ' DataFattura is looked up by name; if the lookup fails, the error is skipped.
            DataGridAICS.Columns("dataFattura").DefaultCellStyle.Format = "d"

            ' Columns 13 to 16 are the currency and euro amounts, right-aligned with two decimals.
            ' The rates in columns 17 and 22 get four decimals, and the report amounts in columns
            ' 20 and 21 get two.
            For i = 13 To 16

                DataGridAICS.Columns(i).Width = 100

                DataGridAICS.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DataGridAICS.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            Next
            For i = 17 To 17

                DataGridAICS.Columns(i).Width = 60

                DataGridAICS.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DataGridAICS.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            Next
            For i = 20 To 21

                DataGridAICS.Columns(i).Width = 100

                DataGridAICS.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DataGridAICS.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            Next
            For i = 22 To 22

                DataGridAICS.Columns(i).Width = 65

                DataGridAICS.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DataGridAICS.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            Next
            ResGridAICS = False
        End If
        Me.Cursor = Cursors.Default
        ' When F_UsaBadge(0) returns False, the Badge column (8) is hidden on every load, not only
        ' the first.
        If F_UsaBadge(0) = False Then
            DataGridAICS.Columns(8).Visible = False
        End If
        On Error Resume Next
        ' This restores the scroll position saved in PosStartAICS and clears the selection. If the
        ' reloaded grid has fewer rows, the index error is skipped.
        DataGridAICS.FirstDisplayedScrollingRowIndex = PosStartAICS
        DataGridAICS.Rows(DataGridAICS.FirstDisplayedScrollingRowIndex).Selected = False
        DataGridAICS.Rows(PosDgvAICS).Selected = False
        ' Totals are computed only after the grid holds the new rows.
        Calcola_totali()
        DataGridAICS.ReadOnly = False
        Exit Sub
Errore:
        ' Resume Next returns to the statement after the one that failed, so the rest of the
        ' method still runs.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens the correction for the clicked movement in the double-entry ledger. An empty
    ''' NomeContabilità defaults to "partitadoppia", and any other ledger name, in any letter case,
    ''' ends the handler. Only rows with a non-negative transaction number and an empty SezIva go on
    ''' to Correggi_Contabilità.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick

        On Error Resume Next
        Me.Cursor = Cursors.Default

        If IsNt(NomeContabilità) Then
            NomeContabilità = "partitadoppia"

        End If
        If LCase(NomeContabilità) <> "partitadoppia" Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next
        ' The scroll position and row index are stored in form fields (PosStart1, PosDgv1, C_rig)
        ' that outlive this handler.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        C_rig = PosDgv1


        ' NULL and negative transaction numbers are skipped.
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) Then
            If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value >= 0 Then
                ' N_transizione and Sede_Passaggio are set from the clicked row before
                ' Correggi_Contabilità is called.
                N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
                Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
                ' Rows that have a SezIva value stop here, so nothing further happens for them.
                If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("SezIva").Value) Then

                    ' Errore is cleared before the call so a value left from an earlier run does
                    ' not end the handler. If Correggi_Contabilità sets it or fails with an error,
                    ' the form stays visible and Ripeti is reset.
                    Errore = False
                    Err.Clear()

                    Ripeti = True
                    Correggi_Contabilità()

                    If Errore = True Or Err.Number <> 0 Then
                        Ripeti = False
                        Exit Sub
                    Else
                        Ripeti = True
                        ' On success the form is hidden rather than closed, so its fields and grid
                        ' contents remain available.
                        Me.Hide()
                    End If
                End If
            End If

        End If



    End Sub
End Class
