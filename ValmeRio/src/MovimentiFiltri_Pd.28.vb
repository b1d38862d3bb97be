' Loads a filtered list of ledger movements into DataGrid1 and shapes the grid for viewing and
' editing. RidimensionaErr assembles a SQL string piece by piece from the form's checkboxes and
' then runs it on cs1 through Apri_Cs1. It binds the resulting DataTable to the grid and then
' styles the grid: colors, localized headers, read-only ranges, visibility, number formats and
' optional widths. Nearly all of that styling addresses columns by position, so the SELECT list
' order and the index ranges further down must change together. Shared form state read here
' includes NomeContabilità, Id_DataBilancio, C_SedeErr, C_Badge, ResGrid, PosStart1 and PosDgv1.
Imports System.Data.SqlClient
Partial Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the query from the current filter checkboxes and reloads DataGrid1, keeping the
    ''' user's scroll position where possible; any error before the grid is bound shows a message
    ''' box instead.
    ''' </summary>
    Private Sub RidimensionaErr()

        ' When none of these thirteen filter boxes is checked the method returns at once, leaving
        ' the grid and its data exactly as they were.
        If CheckErrT.CheckState = CheckState.Unchecked And CheckPartners.CheckState = CheckState.Unchecked And CheckErr1.CheckState = CheckState.Unchecked And CheckErr2.CheckState = CheckState.Unchecked And CheckErr3.CheckState = CheckState.Unchecked And CheckErr4.CheckState = CheckState.Unchecked And CheckErr5.CheckState = CheckState.Unchecked And CheckErr6.CheckState = CheckState.Unchecked And CheckErr7.CheckState = CheckState.Unchecked And CheckErr8.CheckState = CheckState.Unchecked And CheckErr9.CheckState = CheckState.Unchecked And CheckErr11.CheckState = CheckState.Unchecked And CheckErr10.CheckState = CheckState.Unchecked Then
            '
            Exit Sub
            '
        End If
        Check13.CheckState = CheckState.Unchecked
        '
        Elenco = New DataTable
        '
        sql = ""

        ' The SELECT list fixes every grid column index used below, so a column added or removed
        ' here shifts all later positional formatting.
        sql += vbCrLf + " SELECT "
        sql += vbCrLf + " P.IDTransazione,"
        sql += vbCrLf + " P.DataTransazione, "
        sql += vbCrLf + " P.Datareport,"
        sql += vbCrLf + " P.NumeroTransazione, "
        sql += vbCrLf + " E.Città, "
        ' Both 1 and -1 count as set, and the result is cast to BIT so the grid can show a
        ' checkbox; Definito further down follows the same rule.
        sql += vbCrLf + " CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta, "


        ' Account mode (Check15, CheckPdC or CheckPartners) reads the report code and name from
        ' conti as C; otherwise it reads them from Gruppicoge as G, and the joins below must
        ' supply whichever alias is chosen.
        If Check15.CheckState = CheckState.Checked Or CheckPdC.CheckState = CheckState.Checked Or CheckPartners.CheckState = CheckState.Checked Then
            '
            sql += vbCrLf + " C.contoreport, "
            ' A movement tied to a contact shows the contact's company name instead; with
            ' IdContatto 0 or NULL the test is not true, so the account name is used.
            sql += vbCrLf + " case when P.idcontatto > 0 then CC.nomesocietà else C.nomeconto end as nomeconto, "
            '
        Else
            '
            sql += vbCrLf + " G.BudgetItem, "
            sql += vbCrLf + " case when P.idcontatto > 0 then CC.nomesocietà else G.Dettagli end as nomeconto, "

            '
        End If
        sql += vbCrLf + " P.badge  As Badge,  "
        '
        If CheckBox1.CheckState = CheckState.Checked Or CheckPartners.CheckState = CheckState.Checked Then
            ' The C1 join that feeds this column is added only under the same condition, further
            ' down.
            sql += vbCrLf + " C1.Nomesocietà As name,  "
        Else
            ' The empty placeholder keeps the column count unchanged, so Name stays at index 9
            ' whether or not C1 is joined.
            sql += vbCrLf + " '' As name,  "
        End If
        '
        sql += vbCrLf + " P.Description,"
        sql += vbCrLf + " P.Ref_Nr, "
        sql += vbCrLf + " V.Descrizione As Curr , "
        sql += vbCrLf + " P.ImportoDepositi , "
        sql += vbCrLf + " P.ImportoPrelievi, "
        '
        sql += vbCrLf + " P.EuroDepositi, "
        ' Next comes Tasso, the amount total divided by the Euro total. For example, 1200 over
        ' 1000 gives 1.2000. Any Euro total below 0.02, including zero and negative totals, yields
        ' 1, which also avoids a division by zero.
        sql += vbCrLf + " P.EuroPrelievi, "
        '
        sql += vbCrLf + " case when (P.EuroDepositi+P.EuroPrelievi) <0.02 then 1 else Cast(((P.ImportoDepositi+ P.ImportoPrelievi)/ (P.EuroDepositi+P.EuroPrelievi))as Decimal(18,4)) end as Tasso, "
        '
        sql += vbCrLf + " Progetti.TitoloBreve as Progetto, "

        ' Real reporting values are loaded only with CheckBox2; otherwise constant placeholders
        ' keep indexes 19 to 22 in place, and those columns are hidden later.
        If CheckBox2.CheckState = CheckState.Checked Then
            '
            sql += vbCrLf + " P.IsoValuta, "
            sql += vbCrLf + " P.DareRendiconto, "
            sql += vbCrLf + " P.AvereRendiconto, "
            sql += vbCrLf + " P.TassoCambio, "
            '
        Else
            '
            sql += vbCrLf + " '' as IsoValuta, "
            sql += vbCrLf + " 0 as DareRendiconto, "
            sql += vbCrLf + " 0 as AvereRendiconto, "
            sql += vbCrLf + " 0 as TassoCambio, "
            '
        End If

        sql += vbCrLf + " EE.Città As Comp, "
        sql += vbCrLf + " EEE.Città As Amm, "

        '
        sql += vbCrLf + " CAST(CASE WHEN P.Definito=1 or P.Definito=-1   THEN 1 ELSE 0 END AS BIT) as Definito, "
        sql += vbCrLf + " P.DataFattura, "
        sql += vbCrLf + " P.tipoiva, "
        sql += vbCrLf + " P.seziva, "
        sql += vbCrLf + " P.NumeroFatturaAcquisto, "
        sql += vbCrLf + " P.NrPr, "


        ' This second badge column follows NrPr and moves every later Id column one place right,
        ' so the ranges that start at 32 then cover one column fewer of the Id fields.
        If CheckPartners.CheckState = CheckState.Checked Then
            sql += vbCrLf + " P.badge,  "
        Else
            If CheckBox1.CheckState <> CheckState.Checked And Not IsNt(C_Badge) Then
                sql += vbCrLf + " P.badge,  "
            End If
        End If
        '
        sql += vbCrLf + " P.IdProgettorendiconto, "
        sql += vbCrLf + " P.IdSede, "
        sql += vbCrLf + " P.IdSedeCompetenza, "
        sql += vbCrLf + " P.IdSedeAmm, "
        sql += vbCrLf + " P.IdGruppo, "
        sql += vbCrLf + " P.IdConto, "
        sql += vbCrLf + " P.IdValuta, "
        ' The last fixed column has no trailing comma; any optional column after it has to begin
        ' with one, as the PdC pair does.
        sql += vbCrLf + " P.IdContatto  "

        ' These two extra columns always come last, which is why the PdC visibility loops stop at
        ' ColumnCount - 3 and leave them visible.
        If CheckPdC.CheckState = CheckState.Checked Then
            sql += vbCrLf + ", G.BudgetItem "
            sql += vbCrLf + ", G.Dettagli as nomeconto"
        End If

        sql += vbCrLf + " FROM "
        ' The source table name comes from NomeContabilità, so the same query runs against
        ' whichever ledger table that field names.
        sql += vbCrLf + " " + NomeContabilità + "  AS P "


        sql += vbCrLf + " LEFT JOIN Valute AS V ON P.IdValuta = V.Id "
        '
        sql += vbCrLf + " LEFT JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID "
        '
        sql += vbCrLf + " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql += vbCrLf + " LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        sql += vbCrLf + " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeamm = EEE.IdSede "

        ' Both C and G are joined here, because PdC selects from C and appends G columns, and the
        ' Partners filter and ordering use C.ContoReport.
        If CheckPdC.CheckState = CheckState.Checked Or CheckPartners.CheckState = CheckState.Checked Then

            sql += vbCrLf + " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
            sql += vbCrLf + " LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
        Else
            ' With Check15 the SELECT uses C, so conti must be joined; G is added only when one of
            ' the cost-type boxes is checked.
            If Check15.CheckState = CheckState.Checked Then
                sql += vbCrLf + " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
                If CheckCDir.CheckState = CheckState.Checked Or CheckInDir.CheckState = CheckState.Checked Or CheckOH.CheckState = CheckState.Checked Then
                    sql += vbCrLf + " LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
                End If
            Else

                ' Both branches append the same Gruppicoge join, so G is always present for the
                ' BudgetItem and Dettagli columns chosen above.
                If CheckCDir.CheckState = CheckState.Checked Or CheckInDir.CheckState = CheckState.Checked Or CheckOH.CheckState = CheckState.Checked Then
                    sql += vbCrLf + " LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
                Else
                    sql += vbCrLf + " LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
                End If

            End If

        End If

        ' Contacts are joined twice, by IdContatto for the name switch above and, as C1, by badge
        ' for the Name column.
        sql += vbCrLf + " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto "
        If CheckBox1.CheckState = CheckState.Checked Or CheckPartners.CheckState = CheckState.Checked Then
            sql += vbCrLf + " LEFT JOIN contatti C1 ON P.badge = C1.badge "

        End If

        ' Normal mode filters by date after Id_DataBilancio, then optionally by site, then by the
        ' extra conditions from StringaFErr; Partners mode replaces all of these with fixed
        ' account rules.
        If CheckPartners.CheckState = CheckState.Unchecked Then

            sql += vbCrLf + "WHERE DataTransazione > " + StringaData(Id_DataBilancio)

            ' The site condition is added only when C_SedeErr holds a value; otherwise every site
            ' is listed.
            If Not IsNt(C_SedeErr) Then
                sql += vbCrLf + "AND "
                sql += vbCrLf + " ("
                sql += vbCrLf + " P.IdSede = " + CStr(C_SedeErr)
                sql += vbCrLf + " )"
            End If

            ' Whatever StringaFErr returns is appended directly after the conditions above, so its
            ' text has to fit as a continuation of this WHERE clause.
            sql = sql + vbCrLf + StringaFErr()
        Else
            ' The Partners filter keeps rows on a fixed report account code that either have no
            ' contact or carry a badge, plus every row on one fixed account id.
            sql += vbCrLf + "WHERE (C.ContoReport = N'B05.01.0015' AND  NOT P.IdContatto >0 ) "
            sql += vbCrLf + "OR (C.ContoReport = N'B05.01.0015' AND NOT P.Badge Is NULL) "
            sql += vbCrLf + "OR (P.IDConto = 10025816)"

        End If

        'ORDINA PER
        sql += vbCrLf + " ORDER BY "
        '

        If CheckPartners.CheckState = CheckState.Checked Then

            ' Partners mode groups rows by badge first and then by report account, so each badge's
            ' movements appear together.
            sql += vbCrLf + " P.badge,  "
            sql += vbCrLf + " C.ContoReport,  "
            sql += vbCrLf + " P.DataTransazione, "
            sql += vbCrLf + " P.NumeroTransazione,"
            sql += vbCrLf + " P.Datareport"

        Else

            ' Check2 chooses whether transaction date or report date leads the sort; the other two
            ' keys follow as tie-breakers.
            If Check2.CheckState = CheckState.Checked Then
                '
                sql += vbCrLf + " DataTransazione, "
                sql += vbCrLf + " NumeroTransazione,"
                sql += vbCrLf + " Datareport"
                '
            Else
                '
                sql += vbCrLf + " Datareport,"
                sql += vbCrLf + " DataTransazione, "
                sql += vbCrLf + " NumeroTransazione"
                '
            End If

        End If
        '
        '-----------------------------------------------------
        '
        'selezione di tutto '
        '
        On Error GoTo L1
        '
        Apri_Cs1()
        '
        Dim cmd1 As New SqlCommand
        '
        Dim ElencoProgetti As New DataTable
        '
        cmd1 = cs1.CreateCommand
        ' From here until the grid is bound, any failure (connection, SQL or load) jumps to L1,
        ' which shows the error text and re-enables the form.
        cmd1.CommandText = sql
        '
        ElencoProgetti.Clear()
        ' Load reads the whole result set into the table, so the connection can be closed right
        ' after binding without losing rows.
        ElencoProgetti.Load(cmd1.ExecuteReader())
        cmd1.Dispose()
        '
        DataGrid1.InitializeLifetimeService()
        ' The row template is set before DataSource is assigned, so the rows generated by binding
        ' take its height and editable state.
        DataGrid1.ReadOnly = False
        DataGrid1.RowTemplate.ReadOnly = False

        '
        DataGrid1.RowTemplate.Height = 19
        DataGrid1.RowTemplate.ReadOnly = False
        '
        Dim bs_Passaggi As BindingSource = New BindingSource(ElencoProgetti, Nothing)
        DataGrid1.DataSource = bs_Passaggi
        '


        On Error Resume Next
        '
        Cs_close(cs1, cmd1)
        '
        With DataGrid1
            '
            For i = 0 To .ColumnCount - 1

                ' Every column starts light yellow and only the editable ones are turned white; a
                ' second pass further down repaints with slightly different indexes, and that
                ' later pass decides the final colors.
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow

            Next i
            For i = 10 To 11
                .Columns(i).DefaultCellStyle.BackColor = Color.White
                '
            Next i
            '
            For i = 27 To 27
                .Columns(i).DefaultCellStyle.BackColor = Color.White
                '
            Next i
            For i = 30 To 31
                .Columns(i).DefaultCellStyle.BackColor = Color.White
                '
            Next i

        End With

        Dim CC As Integer = 0

        Select Case Id_LinguaClient
            Case "EN"
                ' Headers follow the SELECT order one by one. Index 9 is the C1 company name,
                ' and column 30 gets none, so it shows its field name.
                DataGrid1.Columns(0).HeaderText = "IDTransazione"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Date"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Report Date"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "R.Nr."
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Branch"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Check"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "B.Line"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "SubAccount or Name"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Badge"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Name"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Description"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Ref nr"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Curr"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Debit"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Credit"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Debit €"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Credit €"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Rate"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Project"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Iso "
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Debit Report"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Credit Report"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Exch. R."
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Comp"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Field"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Locked"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Doc Date"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "VAT Kind"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Vat Jour."
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Doc. Nr."
            ' The Italian headers follow the same column order as the English ones, so both lists
            ' must change together with the SELECT.
            Case Else
                DataGrid1.Columns(0).HeaderText = "IDTransazione"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Data"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Data report"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "R.Nr."
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Sede"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Spunta"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "B.Line"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "SottoConto Oppure Nome"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Badge"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Nome"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Descrizione"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Ref nr"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Val"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Dare"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Avere"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Dare €"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Avere €"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Tasso"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Progetto"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Iso Valuta"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Dare Rendiconto"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Avere Rendiconto"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Tasso Cambio"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Comp"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Amm"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Bloccato"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Data Fattura"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Tipo Iva"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "Sez Iva"
                CC += 1
                DataGrid1.Columns(CC).HeaderText = "N. Fatt."

        End Select
        '
L0:


        ' Read-only ranges follow the SELECT order: only 10 to 11 (description and reference), 26
        ' (invoice date) and 29 to 31 are left editable, while index 9 keeps the grid's default.
        DataGrid1.ReadOnly = False

        On Error Resume Next
        DataGrid1.ReadOnly = False

        '
        With DataGrid1
            ' Errors are ignored from here on, so an index beyond ColumnCount simply skips that
            ' setting instead of stopping the layout.
            For i = 0 To 8

                .Columns(i).ReadOnly = True
            Next i
            '
            For i = 10 To 11

                .Columns(i).ReadOnly = False

            Next i
            '
            For i = 12 To 25

                .Columns(i).ReadOnly = True

            Next i
            '
            For i = 26 To 26
                .Columns(i).ReadOnly = False

            Next i
            '
            For i = 27 To 28

                .Columns(i).ReadOnly = True
            Next i
            '
            For i = 29 To 31
                .Columns(i).ReadOnly = False
            Next i
            '
            For i = 32 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next i
            '
        End With

        '
        'elimina colonna immissione
        '
        'questa parte serve per la pdc
        '


        If CheckPdC.CheckState = CheckState.Unchecked Then
            With DataGrid1
                ' Without PdC, every column from 32 on (the Id fields and, when present, the extra
                ' badge) is hidden.
                For i = 32 To .ColumnCount - 1
                    .Columns(i).Visible = False
                Next i
            End With
        Else
            With DataGrid1
                ' With PdC, the last two columns (BudgetItem and its name) stay visible and only
                ' the Id block before them is hidden.
                For i = 32 To .ColumnCount - 3
                    .Columns(i).Visible = False
                Next i
            End With
        End If

        With DataGrid1
            For i = 0 To .ColumnCount - 1

                ' This repaint is the one the user sees: white marks 10 to 11, 26 and 29 to 30 and
                ' matches the editable ranges set just above.
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow

            Next i
            For i = 10 To 11
                .Columns(i).DefaultCellStyle.BackColor = Color.White
                '
            Next i
            For i = 26 To 26
                .Columns(i).DefaultCellStyle.BackColor = Color.White
                '
            Next i
            For i = 29 To 30
                .Columns(i).DefaultCellStyle.BackColor = Color.White
                '
            Next i

        End With

        ' The transaction id and the Spunta flag are loaded but hidden; the id remains available
        ' to code that reads the row.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(5).Visible = False
        '
        If CheckPdC.CheckState = CheckState.Unchecked Then
            ' Visibility from 32 on is applied a second time with the same rule as above.
            With DataGrid1
                For i = 32 To .ColumnCount - 1
                    .Columns(i).Visible = False
                Next i
            End With
        Else
            With DataGrid1
                For i = 32 To .ColumnCount - 3
                    .Columns(i).Visible = False
                Next i
            End With
        End If
        '
        '
        If CheckBox2.CheckState <> CheckState.Checked Then
            ' Reporting columns 19 to 22 are shown only when CheckBox2 loaded real values into
            ' them; otherwise they hold the placeholders.
            For i = 19 To 22
                DataGrid1.Columns(i).Visible = False
            Next i
        Else
            For i = 19 To 22
                DataGrid1.Columns(i).Visible = True
            Next i
        End If
        '
        '
        For i = 1 To 2
            ' Columns 1 and 2 are the transaction and report dates, shown in the short date
            ' pattern of the current culture.
            DataGrid1.Columns(i).DefaultCellStyle.Format = "d"
        Next i
        '
        On Error Resume Next
        ' The invoice date is found by name, so this format still applies if positional indexes
        ' shift.
        DataGrid1.Columns("dataFattura").DefaultCellStyle.Format = "d"
        '
        For i = 13 To 14
            '
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Original-currency debit and credit use two decimals with thousands grouping, for
            ' example 1234.5 shows as 1,234.50 in a culture with comma grouping.
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            '

        Next i
        '
        For i = 15 To 16
            '
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            '
        Next i
        '
        For i = 17 To 17
            '
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' The rate keeps four decimals, matching the Decimal(18,4) cast in the SELECT.
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            '
        Next i

        For i = 20 To 21
            '
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Reporting debit and credit use the same two-decimal pattern as the amount columns.
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            '
        Next i
        '
        For i = 22 To 22
            '
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' The reporting exchange rate uses four decimals, like Tasso.
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            '
        Next i
        '
        If ResGrid = True Then
            '
            DataGrid1.Columns(1).Width = 70
            ' Fixed widths are applied only while ResGrid is True, and ResGrid is cleared at the
            ' end of this block, so later reloads leave widths alone until it is set again.
            DataGrid1.Columns(2).Width = 70
            DataGrid1.Columns(3).Width = 65
            DataGrid1.Columns(4).Width = 60
            DataGrid1.Columns(5).Width = 50
            DataGrid1.Columns(6).Width = 80
            DataGrid1.Columns(7).Width = 210
            DataGrid1.Columns(8).Width = 80
            DataGrid1.Columns(9).Width = 130
            DataGrid1.Columns(10).Width = 260
            DataGrid1.Columns(11).Width = 100
            DataGrid1.Columns(12).Width = 70
            DataGrid1.Columns(13).Width = 70
            DataGrid1.Columns(14).Width = 50
            DataGrid1.Columns(15).Width = 70
            DataGrid1.Columns(16).Width = 65
            DataGrid1.Columns(17).Width = 50
            DataGrid1.Columns(18).Width = 150
            DataGrid1.Columns(19).Width = 65
            DataGrid1.Columns(20).Width = 65
            DataGrid1.Columns(23).Width = 100
            DataGrid1.Columns(24).Width = 50
            DataGrid1.Columns(24).Width = 90
            DataGrid1.Columns(25).Width = 50
            DataGrid1.Columns(26).Width = 50
            DataGrid1.Columns(27).Width = 70
            DataGrid1.Columns(28).Width = 55
            DataGrid1.Columns(29).Width = 65
            '
            DataGrid1.Columns(30).Visible = True
            '
            DataGrid1.Columns(31).Width = 80


            ' The amount formats are set again inside the width block together with the new
            ' widths.
            For i = 13 To 14
                '
                DataGrid1.Columns(i).Width = 100
                DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
                '

            Next i
            '
            For i = 15 To 16
                '
                DataGrid1.Columns(i).Width = 90
                DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
                '
            Next i
            '
            For i = 17 To 17
                '
                DataGrid1.Columns(i).Width = 60
                DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
                '
            Next i

            For i = 20 To 21
                '
                DataGrid1.Columns(i).Width = 100
                DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
                '
            Next i
            '
            For i = 22 To 22
                '
                DataGrid1.Columns(i).Width = 65
                DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
                '
            Next i

            ' Clearing ResGrid here keeps the width block from running on the next call unless
            ' ResGrid is set to True again.
            Me.Cursor = Cursors.Default
            ResGrid = False
        End If
        '
        If F_UsaBadge(0) = True Then
        Else
            ' When F_UsaBadge(0) is not True, the badge and its contact name are hidden.
            DataGrid1.Columns(8).Visible = False
            DataGrid1.Columns(9).Visible = False
        End If

        '
        'momentaneo
        '
        On Error Resume Next


        ' The scroll position saved in PosStart1 is restored; if the new result has fewer rows the
        ' assignment fails and is skipped under Resume Next.
        DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1


        ' Binding can leave a row selected, so the first visible row and the row at PosDgv1 are
        ' both deselected.
        DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False


        DataGrid1.Rows(PosDgv1).Selected = False
        '
        Exit Sub
        '
L1:
        ' The error path shows only the message; the grid keeps whatever it had before the
        ' failure, and Me.Enabled is set back to True.
        MsgBox(Err.Description)
        Me.Enabled = True

    End Sub

End Class
