' Builds and runs the movement-list query behind DataGrid1, then lays out the grid. Ridimensiona
' first decides whether a carry-forward prefix from F_Riporti or F_RiportiBis goes in front of the
' main SELECT. It then appends the joins chosen by the check boxes, the shared filters from
' F_Filtra and F_FiltraDate, the account-class conditions and an ORDER BY. The query text is kept
' in the sql field, which the error handler also saves through SalvaInTxtComando. All grid
' formatting is done by column position, so the SELECT column order, the optional columns and the
' prefix's column list must stay aligned.
Imports System.Data.SqlClient
Partial Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the grid from scratch on each call. It resets the shared state, builds one SQL
    ''' string and loads it into a DataTable bound to DataGrid1. It then sets labels, editability,
    ''' colors, formats and widths by column index, and finally calls Calcola_totali.
    ''' </summary>
    Private Sub Ridimensiona()
        ' Until the sqlaa handler is armed further down, any error while the text is being built
        ' is skipped and the next statement runs.
        On Error Resume Next
        DataGrid1.Visible = True
        DataGrid2.Visible = False
        DataGrid3.Visible = False
        DataGridAICS.Visible = False
        DataGridAC.Visible = False
        ' sql is a shared field that every step below appends to, so it must start empty;
        ' otherwise the previous query would end up in front of the new one.
        Elenco = New DataTable
        sql = ""
        'capisce se filtrare solo sul tipo di conto, quindi economico o patrimoniale
        If Not (CheckBER.CheckState = 1) Then
            'caso diverso dal riporto del budgetExposure: va presa la data dalla maschera
            If Not IsNothing.IsNt(C_Conto) Then
                ' A carry-forward prefix is considered only when CheckBER is unchecked. With an
                ' account set, F_Riporti is added only if F_Economico reports the account as
                ' non-economic; an economic account gets no prefix.
                If Not Funzioni_leggi_conto_fornitori.F_Economico(C_Conto) Then
                    'conto Pe-tipo di conto "Patrimoniale"
                    sql = (F_Riporti() & vbCrLf)
                End If
            Else
                ' Without an account, the group decides. A value is read from Conti through
                ' CaricaValore, keyed on C_gruppoMastro, and tested with F_Economico in the same
                ' way. With neither account nor group, F_RiportiBis builds the prefix, which may
                ' itself come back empty.
                If Not IsNothing.IsNt(C_gruppoMastro) Then
                    If Not Funzioni_leggi_conto_fornitori.F_Economico(CDbl(CaricaValoriControlli.CaricaValore("Conti", "idconto", "idgruppocoge", C_gruppoMastro))) Then
                        'conto Pe-tipo di conto "Patrimoniale"
                        sql = (F_Riporti() & vbCrLf)
                    End If
                Else
                    'caso in cui non ci sono nel filtro impostato nè conto nè gruppo
                    sql = (F_RiportiBis() & vbCrLf)
                End If
            End If
        End If
        ' The prefix, when present, sits directly before this SELECT. It must therefore be empty
        ' or end in UNION, and it must list the same columns in the same order as below.
        sql = (sql & vbCrLf & " SELECT ")
        sql = (sql & vbCrLf & " P.IDTransazione,")
        sql = (sql & vbCrLf & " P.DataTransazione, ")
        sql = (sql & vbCrLf & " P.Datareport,")
        sql = (sql & vbCrLf & " P.NumeroTransazione, ")
        sql = (sql & vbCrLf & " E.Città, ")
        ' Both 1 and -1 in P.Spunta become bit 1, and any other value, including 0, becomes bit 0.
        sql = (sql & vbCrLf & " CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta, ")
        ' The C alias read here is always joined below, because conti is added whenever Check15 or
        ' CheckPdC is checked. In the else branch G is needed, and Gruppicoge is always joined
        ' when neither box is checked.
        If Check15.CheckState = 1 Or CheckPdC.CheckState = 1 Then
            sql = (sql & vbCrLf & " C.contoreport, ")
            sql = (sql & vbCrLf & " case when P.idcontatto > 0 then CC.nomesocietà else C.nomeconto end as nomeconto, ")
        Else
            sql = (sql & vbCrLf & " G.BudgetItem, ")
            sql = (sql & vbCrLf & " case when P.idcontatto > 0 then CC.nomesocietà else G.Dettagli end as nomeconto, ")
        End If

        ' With CheckBox1 checked, the Badge column shows the contact name from C1 instead of the
        ' raw code. The C1 join below is added under exactly the same condition.
        If Not (CheckBox1.CheckState = 1) Then
            'caso in cui viene estratto il Badge
            sql = (sql & vbCrLf & " P.badge  As Badge,  ")
        Else
            'caso in cui viene estratto il badge e, poi, l'intestazione della connessione (solo associata al badge ovviamente) presente in Anagrafe
            sql = (sql & vbCrLf & " C1.Nomesocietà As Badge,  ")
        End If
        sql = (sql & vbCrLf & " P.Description,")
        sql = (sql & vbCrLf & " P.Ref_Nr, ")
        sql = (sql & vbCrLf & " V.Descrizione As Curr , ")
        sql = (sql & vbCrLf & " P.ImportoDepositi , ")
        sql = (sql & vbCrLf & " P.ImportoPrelievi, ")
        sql = (sql & vbCrLf & " P.EuroDepositi, ")
        sql = (sql & vbCrLf & " P.EuroPrelievi, ")
        ' The rate is the original amount over the euro amount: 150 over 100 gives 1.500000. When
        ' the euro sum is below 0.02, which includes zero and negative sums, the rate is set to 1,
        ' so the division never meets a zero divisor.
        sql = (sql & vbCrLf & " case when (P.EuroDepositi+P.EuroPrelievi) <0.02 then 1 else Cast(((P.ImportoDepositi+ P.ImportoPrelievi)/ (P.EuroDepositi+P.EuroPrelievi)) as Decimal(18,6)) end as Tasso, ")
        sql = (sql & vbCrLf & " Progetti.TitoloBreve as Progetto, ")
        ' Without CheckBox2 the four report columns are constants, so the column count and
        ' positions 18 to 21 stay the same in both modes.
        If CheckBox2.CheckState = 1 Then
            sql = (sql & vbCrLf & " P.IsoValuta, ")
            sql = (sql & vbCrLf & " P.DareRendiconto, ")
            sql = (sql & vbCrLf & " P.AvereRendiconto, ")
            sql = (sql & vbCrLf & " P.TassoCambio, ")
        Else
            sql = (sql & vbCrLf & " '' as IsoValuta, ")
            sql = (sql & vbCrLf & " 0 as DareRendiconto, ")
            sql = (sql & vbCrLf & " 0 as AvereRendiconto, ")
            sql = (sql & vbCrLf & " 0 as TassoCambio, ")
        End If
        sql = (sql & vbCrLf & " EE.Città As Comp, ")
        sql = (sql & vbCrLf & " EEE.Città As Amm, ")
        ' Definito is normalised the same way as Spunta: 1 or -1 become bit 1.
        sql = (sql & vbCrLf & " CAST(CASE WHEN P.Definito=1 or P.Definito=-1   THEN 1 ELSE 0 END AS BIT) as Definito, ")
        sql = (sql & vbCrLf & " P.DataFattura, ")
        sql = (sql & vbCrLf & " P.tipoiva, ")
        sql = (sql & vbCrLf & " P.seziva, ")
        sql = (sql & vbCrLf & " P.NumeroFatturaAcquisto, ")
        sql = (sql & vbCrLf & " P.NrPr, ")
        ' This uses the same condition as the P.badge column in F_RiportiBis, at the same position
        ' after NrPr, so both halves of the UNION keep equal column counts.
        If Not (CheckBox1.CheckState = 1) And Not IsNothing.IsNt(C_Badge) Then
            'caso in cui viene estratto il Badge
            sql = (sql & vbCrLf & " P.badge,  ")
        Else

        End If
        ' From here on the columns are ids that the layout code hides by counting from position 30
        ' or 31. A column added before this point would shift every index used below.
        sql = (sql & vbCrLf & " P.IdProgettorendiconto, ")
        sql = (sql & vbCrLf & " P.IdSede, ")
        sql = (sql & vbCrLf & " P.IdSedeCompetenza, ")
        sql = (sql & vbCrLf & " P.IdSedeAmm, ")
        sql = (sql & vbCrLf & " P.IdGruppo, ")
        sql = (sql & vbCrLf & " P.IdConto, ")
        sql = (sql & vbCrLf & " P.IdValuta, ")
        sql = (sql & vbCrLf & " P.IdContatto  ")

        ' These two columns go last so that the layout can leave exactly the final two columns
        ' visible under CheckPdC. F_RiportiBis adds matching placeholders under the same check.
        If CheckPdC.CheckState = 1 Then
            sql = (sql & vbCrLf & ", G.BudgetItem ")
            sql = (sql & vbCrLf & ", G.Dettagli as nomeconto")
        End If

        sql = (sql & vbCrLf & " FROM ")
        sql = (sql & vbCrLf & " " & NomeContabilità & "  AS P ")
        sql = (sql & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id ")
        sql = (sql & vbCrLf & " LEFT JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID ")
        sql = (sql & vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede ")
        sql = (sql & vbCrLf & " LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede ")
        sql = (sql & vbCrLf & " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeamm = EEE.IdSede ")
        ' With Check15 and CheckPdC both checked, both tables are joined. With Check15 alone,
        ' conti is joined, and Gruppicoge is added only when CheckCDir, CheckInDir or CheckOH is
        ' checked. Otherwise Gruppicoge is always joined, and conti only for CheckPdC.
        If Check15.CheckState = 1 And CheckPdC.CheckState = 1 Then
            sql = (sql & vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto ")
            sql = (sql & vbCrLf & " LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo ")
        ElseIf Check15.CheckState = 1 Then
            sql = (sql & vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto ")
            If CheckCDir.CheckState = 1 Or CheckInDir.CheckState = 1 Or CheckOH.CheckState = 1 Then
                sql = (sql & vbCrLf & " LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo ")
            End If
        Else
            If CheckPdC.CheckState = 1 Then
                sql = (sql & vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto ")
            End If
            If CheckCDir.CheckState = 1 Or CheckInDir.CheckState = 1 Or CheckOH.CheckState = 1 Then
                sql = (sql & vbCrLf & " LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo ")
            Else
                sql = (sql & vbCrLf & " LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo ")
            End If
        End If
        ' An area filter needs alias C. The text is searched for the conti join so it is not added
        ' twice, and the INNER JOIN then keeps only accounts that have a row in AreaBilOng.
        If Not IsNothing.IsNt(C_Area) Then
            Dim i As Integer
            i = InStr(1, sql, "LEFT JOIN conti AS C ON P.Idconto = C.idconto")
            If i <= 0 Then
                sql = (sql & vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto ")
            End If
            sql = (sql & vbCrLf & " INNER JOIN AreaBilOng ON C.IdConto = AreaBilOng.IdConto ")
        End If
        ' CC is always joined because the nomeconto column reads CC.nomesocietà whenever
        ' P.idcontatto is above 0.
        sql = (sql & vbCrLf & " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto ")
        If CheckBox1.CheckState = 1 Then
            sql = (sql & vbCrLf & " LEFT JOIN contatti C1 ON P.badge = C1.badge ")
        End If

        ' F_Filtra and F_FiltraDate supply the WHERE text, and the area and class conditions
        ' appended after them build on it.
        sql = (sql & F_Filtra())
        sql = (sql & F_FiltraDate())
        Dim tpln As String
        tpln = ""
        ' The class conditions are collected in tpln and appended last. Each one starts with "and"
        ' if "where" already appears in sql, and with "where" otherwise. CheckP keeps classes 2
        ' and 3, and CheckE keeps classes 1 and 4. The class is read from C.IDMastro under
        ' Check15, and otherwise from G.idmacro, only when Check17 is also checked.
        If Check15.CheckState = 1 Then
            If CheckP.CheckState = 1 Then
                If InStr(1, sql, "where") Then
                    tpln = (tpln & vbCrLf & " and ")
                Else
                    tpln = (tpln & vbCrLf & " where ")
                End If
                tpln = (tpln & " (C.IDMastro between 2 and 3 )")
            End If
            If CheckE.CheckState = 1 Then
                If InStr(1, sql, "where") Then
                    tpln = (tpln & vbCrLf & " and ")
                Else
                    tpln = (tpln & vbCrLf & " where ")
                End If
                tpln = (tpln & " (C.IDMastro = 1 OR C.IDMastro =4 )")
            End If
        Else
            If CheckP.CheckState = 1 And (Check17.CheckState = 1) Then
                If InStr(1, sql, "where") Then
                    tpln = (tpln & vbCrLf & " and ")
                Else
                    tpln = (tpln & vbCrLf & " where ")
                End If
                tpln = (tpln & " (G.idmacro between 2 and 3 )")
            End If

            If CheckE.CheckState = 1 And Check17.CheckState = 1 Then
                If InStr(1, sql, "where") Then
                    tpln = (tpln & vbCrLf & " and ")
                Else
                    tpln = (tpln & vbCrLf & " where ")
                End If
                tpln = (tpln & " (G.idmacro = 1 OR G.idmacro =4) ")
            ElseIf CheckE.CheckState = 1 And Check15.CheckState = 1 Then
                If InStr(1, sql, "where") Then
                    tpln = (tpln & vbCrLf & " and ")
                Else
                    tpln = (tpln & vbCrLf & " where ")
                End If
                tpln = (tpln & " (G.idmastro = 1 OR G.idmastro =4) ")
            End If
        End If
        ' This condition begins with AND, so it depends on the filter text above having already
        ' opened a WHERE. It is placed before the tpln conditions.
        If Not IsNothing.IsNt(C_Area) Then
            sql = (sql & vbCrLf & "AND ( AreaBilOng.IdAreaBil = " & C_Area & ") ")
        End If
        sql = (sql & vbCrLf & tpln)
        ' ORDER BY sorts the whole UNION result. The carry-forward row has both dates equal to the
        ' start date and NumeroTransazione 0, so it sorts ahead of rows on the same date that have
        ' a higher number. Check2 puts the transaction date first; otherwise the report date
        ' leads.
        sql = (sql & vbCrLf & " ORDER BY ")
        If Check2.CheckState = 1 Then
            sql = (sql & vbCrLf & " DataTransazione, ")
            sql = (sql & vbCrLf & " NumeroTransazione,")
            sql = (sql & vbCrLf & " Datareport")
        Else
            sql = (sql & vbCrLf & " Datareport,")
            sql = (sql & vbCrLf & " DataTransazione, ")
            sql = (sql & vbCrLf & " NumeroTransazione")
        End If

        'apro il datagrid
        On Error GoTo sqlaa
        ' From here a failure jumps to sqlaa, which saves the SQL text and resumes at the
        ' statement after the one that failed.
        Dim tsql As DataTable
        tsql = New DataTable
        ' Apri_Cs1 must run first because the command is created from cs1. The same connection is
        ' closed through Cs_close once the rows are loaded.
        Apri_Cs1()
        Dim sqlc As New SqlCommand
        sqlc = cs1.CreateCommand
        sqlc.CommandText = sql
        ' The exact text that filled the grid is kept in StringaExportDataGrid1.
        StringaExportDataGrid1 = sqlc.CommandText
        tsql.Clear()
        ' The whole result is loaded into the DataTable before binding, and the grid is then bound
        ' through a BindingSource over that table.
        tsql.Load(sqlc.ExecuteReader)
        sqlc.Dispose()
        DataGrid1.InitializeLifetimeService()
        DataGrid1.ReadOnly = False
        DataGrid1.RowTemplate.ReadOnly = False
        DataGrid1.RowTemplate.Height = 19
        DataGrid1.RowTemplate.ReadOnly = False
        Dim Dt As BindingSource
        Dt = New BindingSource(tsql, Nothing)
        DataGrid1.DataSource = Dt
        ' This replaces the sqlaa handler, so errors in all the layout code below are skipped
        ' rather than saved.
        On Error Resume Next
        Cs_close(cs1, sqlc)

        'imposto il colore di default delle colonne modificabili
        With DataGrid1
            ' Columns 2, 5, 9, 10, 26 and 29 to 31 are painted white over a light yellow base only
            ' when the start date equals C_DataEsercizio or CheckBER is checked. The block further
            ' down repaints every column on every call.
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.LightYellow
            Next
            If CDate(DataInizio.Text) = C_DataEsercizio Or CheckBER.CheckState = 1 Then
                For i = 2 To 2
                    .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.White
                Next
                For i = 5 To 5
                    .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.White
                Next
                For i = 9 To 10
                    .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.White
                Next
                For i = 26 To 26
                    .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.White
                Next
                For i = 29 To 31
                    .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.White
                Next
            End If
        End With
        'imposto il nome delle colonne
        Dim j As Integer
        ' j is incremented before each label, so the labels land on columns 1 to 28 in SELECT
        ' order. NrPr and later columns keep their field names, and any column inserted in the
        ' SELECT before position 28 would shift every label after it.
        j = 0

        ' "EN" gets English labels, and any other value of Id_LinguaClient gets the Italian set.
        Select Case Id_LinguaClient
            Case "EN"
                DataGrid1.Columns(0).HeaderText = "IDTransazione"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Date"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Report Date"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "R.Nr."
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Branch"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Check"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "B.Line"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "SubAccount or Name"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Badge"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Description"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Ref nr"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Curr"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Debit"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Credit"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Debit €"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Credit €"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Rate"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Project"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Iso "
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Debit Report"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Credit Report"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Exch. R."
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Comp"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Field"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Locked"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Doc Date"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "VAT Kind"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Vat Jour."
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Doc. Nr."

            Case Else
                DataGrid1.Columns(0).HeaderText = "IDTransazione"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Data"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Data report"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "R.Nr."
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Sede"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Spunta"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "B.Line"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "SottoConto Oppure Nome"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Badge"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Descrizione"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Ref nr"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Val"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Dare"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Avere"

                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Dare €"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Avere €"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Tasso"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Progetto"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Iso Valuta"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Dare Rendiconto"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Avere Rendiconto"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Tasso Cambio"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Comp"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Amm"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Bloccato"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Data Fattura"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Tipo Iva"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "Sez Iva"
                j = j + 1
                DataGrid1.Columns(j).HeaderText = "N. Fatt."
        End Select
        DataGrid1.ReadOnly = False
        'sono diventate non modificabili e grigie, le colonne sottostanti
        On Error Resume Next

        'imposto il nome delle colonne modificabili
        DataGrid1.ReadOnly = False
        ' With the default column order, only Datareport (2), Description and Ref_Nr (9 and 10),
        ' tipoiva (26) and positions 29 and 30 stay editable; every other column is locked.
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
            For i = 29 To 30
                DataGrid1.Columns(i).ReadOnly = False
            Next
            For i = 31 To .ColumnCount - 1
                DataGrid1.Columns(i).ReadOnly = True
            Next
            ' Without CheckPdC, every column from 30 on is hidden. With CheckPdC, the loop stops
            ' two columns short, leaving BudgetItem and nomeconto visible because they were
            ' appended last.
            If CheckPdC.CheckState = 0 Then
                For i = 30 To .ColumnCount - 1
                    DataGrid1.Columns(i).Visible = False
                Next i
            Else
                For i = 30 To .ColumnCount - 3
                    DataGrid1.Columns(i).Visible = False
                Next i
            End If
        End With

        'imposto il colore di default delle colonne modificabili
        With DataGrid1
            ' This pass paints columns 2, 5, 9, 10, 26, 29 and 30 white on every call, whatever
            ' the conditional pass above did.
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.LightYellow
            Next
            For i = 2 To 2
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.White
            Next
            For i = 5 To 5
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.White
            Next
            For i = 9 To 10
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.White
            Next
            For i = 26 To 26
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.White
            Next
            For i = 29 To 30
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.White
            Next
        End With
        'abbassato il grigio, dello sfondo, delle colonne non modificabili

        'si nasconde l'ID transazione
        DataGrid1.Columns(0).Visible = False
        ' This repeats the hiding from column 31 on; column 30 is already hidden by the loop
        ' above.
        If CheckPdC.CheckState = 0 Then
            'si nasconde l'indice
            For i = 31 To DataGrid1.ColumnCount - 1
                DataGrid1.Columns(i).Visible = False
            Next i
        Else
            'si nasconde l'indice
            For i = 31 To DataGrid1.ColumnCount - 3
                DataGrid1.Columns(i).Visible = False
            Next i
        End If

        'se si hanno le valute originarie i corrispondenti filtri in display vengono nascosti
        If Not CheckBox2.CheckState = 1 Then
            ' Columns 18 to 21 are IsoValuta, DareRendiconto, AvereRendiconto and TassoCambio.
            ' They carry data only when CheckBox2 is checked, so they are shown only then.
            For i = 18 To 21
                DataGrid1.Columns(i).Visible = False
            Next
        Else
            For i = 18 To 21
                DataGrid1.Columns(i).Visible = True
            Next
        End If

        'impostato il formato della data
        For i = 1 To 2
            ' Columns 1 and 2 are the two dates, shown in the short date pattern.
            DataGrid1.Columns(i).DefaultCellStyle.Format = "d"
        Next
        On Error Resume Next
        ' DataFattura is found by name, so its format holds even when the optional P.badge column
        ' shifts positions.
        DataGrid1.Columns("dataFattura").DefaultCellStyle.Format = "d" '20120307
        ' Amounts get two decimals with group separators: 1234.5 shows as 1,234.50 under an
        ' English culture. The rate columns 16 and 21 get four decimals, so 1.5 shows as 1.5000.
        For i = 12 To 13
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight '20120228 modifica allineamento a destra
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        For i = 14 To 15
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight '20120228 modifica allineamento a destra
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        For i = 16 To 16
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight '20120228 modifica allineamento a destra
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
        Next
        For i = 19 To 20
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight '20120228 modifica allineamento a destra
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next i
        For i = 21 To 21
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight '20120228 modifica allineamento a destra
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
        Next


        ' Widths are set only while ResGrid is True, and the flag is then cleared. Later calls
        ' leave the current widths alone until ResGrid is raised again, for example by the sqlaa
        ' handler.
        If ResGrid = True Then
            DataGrid1.Columns(1).Width = 70
            DataGrid1.Columns(2).Width = 70
            DataGrid1.Columns(3).Width = 65
            DataGrid1.Columns(4).Width = 60
            DataGrid1.Columns(5).Width = 50
            DataGrid1.Columns(6).Width = 80
            DataGrid1.Columns(7).Width = 210
            DataGrid1.Columns(8).Width = 80
            ' Column 8 is widened for the contact name that replaces the badge code under
            ' CheckBox1.
            If CheckBox1.CheckState = 1 Then
                DataGrid1.Columns(8).Width = 130
            End If
            DataGrid1.Columns(9).Width = 260
            DataGrid1.Columns(10).Width = 100
            DataGrid1.Columns(11).Width = 70
            DataGrid1.Columns(12).Width = 70
            DataGrid1.Columns(13).Width = 50
            DataGrid1.Columns(14).Width = 70
            DataGrid1.Columns(15).Width = 65
            DataGrid1.Columns(16).Width = 50
            DataGrid1.Columns(17).Width = 150
            DataGrid1.Columns(18).Width = 65
            DataGrid1.Columns(19).Width = 65
            DataGrid1.Columns(22).Width = 100
            DataGrid1.Columns(23).Width = 50
            ' Column 23 ends at width 90, because this assignment comes after the one setting 50.
            DataGrid1.Columns(23).Width = 90
            DataGrid1.Columns(24).Width = 50
            DataGrid1.Columns(25).Width = 50
            DataGrid1.Columns(26).Width = 70
            DataGrid1.Columns(27).Width = 55
            DataGrid1.Columns(28).Width = 65
            DataGrid1.Columns(29).Visible = True
            DataGrid1.Columns(30).Width = 80

            ' The same formats as above are applied again here, together with the widths of the
            ' amount and rate columns.
            For i = 12 To 13
                DataGrid1.Columns(i).Width = 100
                DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight '20120228 modifica allineamento a destra
                DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            Next
            For i = 14 To 15
                DataGrid1.Columns(i).Width = 90
                DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight '20120228 modifica allineamento a destra
                DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            Next
            For i = 16 To 16
                DataGrid1.Columns(i).Width = 60
                DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight '20120228 modifica allineamento a destra
                DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            Next
            For i = 19 To 20
                DataGrid1.Columns(i).Width = 100
                DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight '20120228 modifica allineamento a destra
                DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            Next i
            For i = 21 To 21
                DataGrid1.Columns(i).Width = 65
                DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight '20120228 modifica allineamento a destra
                DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            Next

            Cursor = Cursors.Default
            ResGrid = False
        End If

        ' When F_UsaBadge(0) returns False, the Badge column is hidden whatever the query
        ' returned.
        If F_UsaBadge(0) = False Then
            DataGrid1.Columns(8).Visible = False
        End If

        On Error Resume Next
        ' Restores the scroll position from PosStart1 and clears the selection on the first
        ' visible row and on row PosDgv1. A failure here, such as an index beyond the loaded rows,
        ' is skipped.
        DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
        DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid1.Rows(PosDgv1).Selected = False
        ' Calcola_totali runs after binding and layout, as the last step before returning.
        Calcola_totali()
        Exit Sub

' The handler saves the SQL text through SalvaInTxtComando and raises ResGrid so that the width
' block runs. It then resumes at the next statement, so the layout code still runs on whatever the
' grid holds.
sqlaa:
        SalvaInTxtComando(sql)
        ResGrid = True
        Resume Next
    End Sub

End Class
