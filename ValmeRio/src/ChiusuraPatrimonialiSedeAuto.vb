' Re-posts, site by site, the balances of mastro 2 and 3 accounts whose administrative site
' differs from their site of competence. CaricaChiusure sums partitadoppia lines up to the chosen
' date into a work table for this PC, which the Load handler creates. Ridimensiona shows that
' table in DataGrid1, and CalcolaTotali puts matching euro totals, for project 10000001 and for
' all other projects, into two labels. The user ticks rows with the mouse or Ctrl shortcuts.
' Command3 then walks the ticked rows, calls ChiudiSaldi to write two linked two-line transactions
' for each through a transit account, and deletes the row from the work table. Form fields carry
' state between these steps: NomeTabella, the site filter C_Sede, the current row's amounts and
' target dimensions, and the grid position restored after each reload.
Imports System.Data.SqlClient
Friend Class ChiusuraPatrimonialiSedeAuto
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set by Formatta_data to say whether the typed date could be normalized; the date KeyPress
    ''' handlers read it straight after the call.
    ''' </summary>
    Dim valida As Boolean
    ''' <summary>
    ''' Used by Ridimensiona for the grid query; it is replaced by a new command from cs on each
    ''' reload and disposed once the rows are loaded.
    ''' </summary>
    Dim Command01 As SqlCommand = New SqlCommand
    ''' <summary>
    ''' Index of the selected row and of the first visible row, saved by the grid handlers before a
    ''' reload and restored at the end of Ridimensiona so the user keeps their place.
    ''' </summary>
    Dim PosDgv1, PosStart1 As Integer
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Scratch date used to build the period bounds in CaricaChiusure and CalcolaTotali.
    ''' </summary>
    Dim DataComodo As Date, Risposta As Boolean
    ''' <summary>
    ''' Name of the work table for this PC, built from nomepc in the Load handler and again in
    ''' Ridimensiona.
    ''' </summary>
    Dim NomeTabella As String
    ''' <summary>
    ''' C_Valuta, C_Progetto, C_Comp and C_Amm take the currency, project and sites of the current
    ''' ticked row for the second posting. C_Sede is the site filter for loading and totals and is
    ''' set to 0 when that filter is cleared. iii carries each transaction number during
    ''' ChiudiSaldi.
    ''' </summary>
    Dim C_Comp As Double, C_Valuta As Double, C_Progetto As Double, C_Conto As Double, C_Amm As Double, C_Sede As Double, iii As Double
    ''' <summary>
    ''' N_TransL1 and N_TransL2 keep the numbers of the two transactions written for one row so they
    ''' can be linked in partitadoppiaCollegate; N_riga holds the IDTransazione of the last row
    ''' clicked in the grid.
    ''' </summary>
    Dim N_riga As Integer, N_TransL1 As Double, N_TransL2 As Double
    ''' <summary>
    ''' Progress step per record and current bar position, worked out in Command3.
    ''' </summary>
    Dim PassiBarra As Double
    Dim PosizioneBarra As Decimal
    ''' <summary>
    ''' Signed amounts that close the current row. Command3 sets them to withdrawals minus deposits
    ''' (and AValuta minus DValuta), so posting them on the deposit side brings the account to zero.
    ''' </summary>
    Dim Euro As Double, importo As Double, DValuta As Double _
        , ImportoD As Double, EuroD As Double
    ''' <summary>
    ''' Inizio and Fine collect the first and last transaction numbers posted in one Command3 run,
    ''' for the closing message.
    ''' </summary>
    Dim SalvaSA As Boolean, SalvaSC As Boolean, Inizio As Integer, Fine As Integer
    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Reloads DataGrid1 from the work table: builds the query, binds the result, then lays out the
    ''' columns by position, so the column order in the SELECT and the indexes used below must stay
    ''' in step. It does not change the work table; callers run CaricaChiusure first when the data
    ''' must be rebuilt.
    ''' </summary>
    Private Sub Ridimensiona()
        Dim i As Integer
        ' The name is rebuilt from nomepc exactly as in the Load handler, so each PC reads its own
        ' table.
        NomeTabella = "ChiusuraAutoOng" & nomepc
        sql = "select TOP 100 PERCENT IDTransazione,"
        sql = sql & vbCrLf & "  conti.contoreport ,"
        sql = sql & vbCrLf & "  conti.nomeconto ,"
        sql = sql & vbCrLf & "  Contatti.NomeSocietà ,"
        sql = sql & vbCrLf & "" & NomeTabella & ".Spunta ,"
        sql = sql & vbCrLf & "  valute.descrizione as Curr,"
        sql = sql & vbCrLf & "  ImportoDepositi  ,"
        sql = sql & vbCrLf & "  ImportoPrelievi  ,"
        sql = sql & vbCrLf & "  EuroDepositi ,"
        sql = sql & vbCrLf & "  EuroPrelievi , "
        ' Saldo is a correlated subquery: the euro balance of the row's account over every
        ' partitadoppia line dated from Id_DataEsercizio to the date in Data, across all sites and
        ' projects, not just the grouped slice stored in the row.
        sql = sql & vbCrLf & "  (Select sum(Eurodepositi-Europrelievi) as somma from Partitadoppia where idconto =" & NomeTabella & ".idconto"
        sql = sql & vbCrLf & "   and datatransazione between " & StringaData(Id_DataEsercizio) & " and " & StringaData(Data.Text) & ") as Saldo  ,"
        sql = sql & vbCrLf & "  AValuta , "
        sql = sql & vbCrLf & "" & NomeTabella & ".IdProgetto  ,"
        sql = sql & vbCrLf & "" & NomeTabella & ".idgruppo ,"
        sql = sql & vbCrLf & "" & NomeTabella & ".IDConto,"
        sql = sql & vbCrLf & "" & NomeTabella & ".IDContatto ,"
        sql = sql & vbCrLf & "" & NomeTabella & ".IdValuta,"
        sql = sql & vbCrLf & "" & NomeTabella & ".idprogettorendiconto ,"
        sql = sql & vbCrLf & "" & NomeTabella & ".IdSedeCompetenza,"
        sql = sql & vbCrLf & "" & NomeTabella & ".IdSedeAmm"
        sql = sql & vbCrLf & ", progetti.titolobreve"
        sql = sql & vbCrLf & ", E.Città as Competenza"
        sql = sql & vbCrLf & ", EE.Città as Field,"
        sql = sql & vbCrLf & "  C_Valuta ,"
        sql = sql & vbCrLf & "  C_Progetto ,"
        sql = sql & vbCrLf & "  C_Amm,"
        sql = sql & vbCrLf & "  C_Comp,"
        sql = sql & vbCrLf & "  Min_Valuta ,"
        sql = sql & vbCrLf & "  Min_Progetto ,"
        sql = sql & vbCrLf & "  Min_Comp,"
        sql = sql & vbCrLf & "  Min_Amm,"
        sql = sql & vbCrLf & "" & NomeTabella & ".badge"
        sql = sql & vbCrLf & " from "
        sql = sql & NomeTabella
        ' Inner joins drop any row whose account, group, currency or reporting project has no
        ' match. Contacts and both sites are left joins, so a row with no contact or site still
        ' appears, with empty names.
        sql = sql & vbCrLf & "  inner join conti         on " & NomeTabella & ".idconto = conti.idconto"
        sql = sql & vbCrLf & "  left join contatti       on " & NomeTabella & ".idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & "  inner join gruppicoge    on " & NomeTabella & ".idgruppo = gruppicoge.idgruppo"
        sql = sql & vbCrLf & "  inner join valute        on " & NomeTabella & ".idValuta = valute.id"
        sql = sql & vbCrLf & "  inner join progetti      on " & NomeTabella & ".idprogettorendiconto = progetti.id"
        ' elencosedi is joined twice: E names the site of competence (column Competenza) and EE
        ' the administrative site (column Field).
        sql = sql & vbCrLf & "  left join elencosedi E   on " & NomeTabella & ".idsedecompetenza = E.idsede"
        sql = sql & vbCrLf & "  left join elencosedi EE  on " & NomeTabella & ".idsedeamm = EE.idsede"
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & "  conti.nomeconto ,"
        sql = sql & vbCrLf & "  contatti.NomeSocietà ,"
        sql = sql & vbCrLf & "" & NomeTabella & ".Spunta ,"
        sql = sql & vbCrLf & " progetti.titolobreve"
        sql = sql & vbCrLf & ", E.Città"
        sql = sql & vbCrLf & ", EE.Città ,"
        sql = sql & vbCrLf & "" & NomeTabella & ".badge"

        ' Apri_Cs opens the shared connection cs for this read; Cs_close below releases it once
        ' the grid is bound.
        Apri_Cs()
        Dim tbl As DataTable = New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        StringaExportDataGrid1 = Command01.CommandText
        tbl.Clear()
        ' Loading every row into a DataTable lets the reader be released before the grid is bound.
        tbl.Load(Command01.ExecuteReader)
        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim dtSource = New BindingSource(tbl, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = dtSource
        If Not (DataGrid1.DataSource Is Nothing) Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Each header cell is replaced with an auto-filter cell that wraps the original
                ' one, and the cell font is set in pixels to suit the fixed 19-pixel row height.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        With DataGrid1
            .RowTemplate.Height = 19 '  sono in pixel
        End With

        Cs_close(cs, Command01)
        DataGrid1.ReadOnly = True

        ' From here on, errors are skipped. If the query returns fewer columns than the fixed
        ' indexes below expect, those lines are passed over instead of stopping the form.
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns.Item(i).ReadOnly = True
        Next i

        ' Column positions follow the SELECT: 0 IDTransazione and 1 contoreport are hidden, 2 is
        ' the account name, 3 the contact, 4 Spunta, 5 the currency, 6 to 9 the four amounts, 10
        ' Saldo, 11 AValuta, 12 to 19 the ids, 20 the project title, 21 and 22 the two site names,
        ' 23 to 30 the C_ and Min_ columns, and 31 the badge.
        DataGrid1.Columns.Item(0).Visible = False
        DataGrid1.Columns.Item(1).Visible = False
        ' contoreport, spunta, saldo, codiceprogetto,titolobreve
        ' valuta
        DataGrid1.Columns.Item(2).Width = 220
        DataGrid1.Columns.Item(3).Width = 200
        ' Spunta is the tick that selects a row for Command3. Since every column is read-only, it
        ' changes only through the mouse and key handlers below, not by editing.
        DataGrid1.Columns.Item(4).HeaderText = "Chiudi"
        DataGrid1.Columns.Item(4).Width = 70
        DataGrid1.Columns.Item(5).Width = 70
        ' saldo
        DataGrid1.Columns.Item(6).Width = 100
        DataGrid1.Columns.Item(7).Width = 100
        DataGrid1.Columns.Item(8).Width = 100
        DataGrid1.Columns.Item(9).Width = 100
        DataGrid1.Columns.Item(6).HeaderText = "Saldo D Val"
        DataGrid1.Columns.Item(7).HeaderText = "Saldo A Val"
        DataGrid1.Columns.Item(8).HeaderText = "Saldo D €"
        DataGrid1.Columns.Item(9).HeaderText = "Saldo A €"
        ' campi nascosti fino a progetto
        ' idproggruppo,idconto,IDContatto,Idprogetto
        For i = 11 To 11
            ' Position 11 is AValuta, kept in the table but not shown.
            DataGrid1.Columns.Item(i).Visible = False
        Next i
        ' campi nascosti
        For i = 12 To DataGrid1.Columns.Count - 13
            ' With the 32 columns the query returns, Count - 13 is 19, so this hides positions 12
            ' to 19, the id columns from IdProgetto to IdSedeAmm.
            DataGrid1.Columns.Item(i).Visible = False
        Next i
        '  campi nascosti solo i tilitob
        For i = 23 To DataGrid1.Columns.Count - 2
            ' Count - 2 is 30 here, which hides the C_ and Min_ columns at 23 to 30 and leaves the
            ' badge at 31 visible.
            DataGrid1.Columns.Item(i).Visible = False
        Next i
        ' campi visibili con nomi
        DataGrid1.Columns.Item(20).HeaderText = "Progetto"
        ' Column 20 is progetti.titolobreve; 21 and 22 are the names of the site of competence and
        ' the administrative site.
        DataGrid1.Columns.Item(20).Width = 200
        DataGrid1.Columns.Item(21).Width = 150
        DataGrid1.Columns.Item(22).Width = 150
        DataGrid1.Columns.Item(31).Width = 80
        ' campi formattati
        For i = 6 To 12
            ' Formats positions 6 to 12 as two-decimal numbers. That covers the four amounts and
            ' Saldo, and also the hidden AValuta and IdProgetto.
            DataGrid1.Columns.Item(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns.Item(i).Width = 100
            DataGrid1.Columns.Item(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i
        On Error Resume Next
        ' Restores the saved place: scroll back to PosStart1 and select PosDgv1, unless IsNt
        ' treats PosDgv1 as unset. Row 0 is deselected first so that only the saved row stays
        ' selected.
        DataGrid1.Rows(0).Selected = False
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
    End Sub
    ''' <summary>
    ''' Posts the closing of the current rrcd0 row as two transactions. The first takes the balance
    ''' off the account under the row's own project, sites and currency and parks it on a transit
    ''' account. The second takes it off the transit account and puts it back on the account under
    ''' the dimensions passed in. The parameters C_Progetto, C_Valuta and C_Sede hide the form
    ''' fields of the same name. The caller must open rrcd4 on partitadoppia and set importo, Euro
    ''' and DValuta first.
    ''' </summary>
    Private Sub ChiudiSaldi(ByRef C_Progetto As Double, ByRef C_Sede As Double _
        , ByRef C_SedeAmm As Double, ByRef C_Valuta As Double)
        ' Nothing is posted when IsNt treats both the euro amount and the currency amount as
        ' empty.
        If IsNt(Euro) And IsNt(importo) Then Exit Sub
        ' A failing step shows its message and execution resumes at the next statement, so later
        ' lines are still written after one fails.
        On Error GoTo Errore
        ' iii is passed to AggiornaProgressivoPrimaNota and then used as the first transaction's
        ' number and shown in Nr_Record.
        Call AggiornaProgressivoPrimaNota(iii)
        Nr_Record.Text = iii
        Sede_Passaggio = Id_SedeGlobale
        ' Command3 resets Inizio to 0 before its loop, so Inizio keeps the first number of the run
        ' while Fine moves on to each new number.
        If IsNt(Inizio) Then Inizio = iii
        N_TransL1 = iii

        Fine = iii
        With rrcd4
            Call .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = DataReg.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            ' First line of the first transaction: the row's own account and dimensions, with the
            ' closing amounts on the deposit side.
            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
            .Fields("idContatto").Value = 0
            ' The contact is carried over only for accounts that F_Anagrafica accepts and
            ' otherwise stays 0; the badge is copied only where F_UsaBadge asks for it.
            If Not IsNt(rrcd0.Fields("idContatto").Value) Then
                If F_Anagrafica(.Fields("idconto").Value) Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            End If
            ' Registra badge se richiesto :
            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value

            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            ' idprogetto comes from Progetto_Collegato for the account, not from the work-table
            ' row.
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)

            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            ' Worked example: a row with deposits 500 and withdrawals 200 gives importo = 200 -
            ' 500 = -300. This line first gets deposits -300, and the sign step below turns that
            ' into withdrawals 300, leaving 500 - 200 - 300 = 0 on the account.
            .Fields("importodepositi").Value = importo
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = DValuta
            .Fields("AValuta").Value = 0
            ' For each pair (currency, euro, DValuta/AValuta), a negative figure is moved to the
            ' opposite column as a positive value and its own column is set to 0, so both columns
            ' of a pair end up zero or positive.
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            ' For currency id 1001, the currency amounts are overwritten with the euro amounts so
            ' the two match exactly.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            ' IsoValuta comes from F_ValutaIso applied to F_ValutaReport of the line's reporting
            ' project, and TassoCambio is set to 1 on each of the four lines.
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1

        End With
        Call Cn_rcd1Update(rrcd4)

        With rrcd4
            Call .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = DataReg.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("idContatto").Value = 0

            ' Second line of the first transaction: same dimensions and amounts on the opposite
            ' side. It is booked to F_IdContoTransitorioE when Check2 is ticked and to
            ' F_IdContoTransitorio otherwise. In the example it receives deposits 300.
            If (Check2.CheckState = System.Windows.Forms.CheckState.Checked) Then
                .Fields("idconto").Value = F_IdContoTransitorioE()
            Else
                .Fields("idconto").Value = F_IdContoTransitorio()
            End If
            ' The transit account's group comes from Conto_Collegato, since no work-table row
            ' describes that account.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            ' Registra badge se richiesto :
            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value

            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)

            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = importo
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = Euro
            .Fields("AValuta").Value = DValuta

            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If

            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0

            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With
        Call Cn_rcd1Update(rrcd4)

        rrcd4.Close()

        ' P_AggiornaLoco is called for the finished first transaction; a second call to
        ' AggiornaProgressivoPrimaNota then gives the number of the transaction that re-opens the
        ' balance.
        Call P_AggiornaLoco(iii, Id_SedeGlobale)
        Call AggiornaProgressivoPrimaNota(iii)
        Nr_Record.Text = iii
        Sede_Passaggio = Id_SedeGlobale
        If IsNt(Inizio) Then Inizio = iii
        Fine = iii
        N_TransL2 = iii

        ' rrcd4 is reopened on an empty selection (idtransazione = 0) only to add the next two
        ' records.
        sql = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(sql, cn, 1, 2)
        With rrcd4
            Call .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = DataReg.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            If (Check2.CheckState = System.Windows.Forms.CheckState.Checked) Then
                .Fields("idconto").Value = F_IdContoTransitorioE()
            Else
                .Fields("idconto").Value = F_IdContoTransitorio()
            End If

            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = 0
            ' Registra badge se richiesto :
            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value

            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            ' From here the lines use the dimensions passed in instead of the row's. Command3
            ' passes the row's reporting project, currency and site of competence, with the site
            ' of competence also given as administrative site.
            .Fields("idprogettorendiconto").Value = C_Progetto
            .Fields("IdSedeCompetenza").Value = C_Sede
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("IdValuta").Value = C_Valuta
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            ' Transit line of the second transaction, with the same sign as the account line of
            ' the first. In the example it gets withdrawals 300, so the transit account nets to
            ' zero over both transactions.
            .Fields("importodepositi").Value = importo
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = DValuta
            .Fields("AValuta").Value = 0
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If

            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With

        Call Cn_rcd1Update(rrcd4)

        With rrcd4
            Call .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = DataReg.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            ' Account line of the second transaction. Withdrawals of -300 in the example become
            ' deposits 300, so the balance of 300 reappears on the account with administrative
            ' site equal to site of competence.
            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            .Fields("IdGruppo").Value = Conto_Collegato(rrcd0.Fields("idconto").Value)
            .Fields("idContatto").Value = 0
            If Not IsNt(rrcd0.Fields("idContatto").Value) Then
                If F_Anagrafica(.Fields("idconto").Value) Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            End If
            ' Registra badge se richiesto :
            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value

            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettorendiconto").Value = C_Progetto
            .Fields("IdSedeCompetenza").Value = C_Sede
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("IdValuta").Value = C_Valuta
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = importo
            .Fields("europrelievi").Value = Euro
            .Fields("AValuta").Value = DValuta
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With

        Call Cn_rcd1Update(rrcd4)
        rrcd4.Close()

        ' One partitadoppiaCollegate record then ties the two transactions together. It is looked
        ' up by the first number and the current site and added with the form name if missing. The
        ' first number goes into numerotransazione and the second into NumeroTransazione1, and the
        ' other two link columns are set to 0.
        Call P_AggiornaLoco(iii, Id_SedeGlobale)
        With rrcd1
            sql = "select * from partitadoppiaCollegate"
            sql = sql & vbCrLf & " where numerotransazione = " & N_TransL1
            sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale
            .Open(sql, cn, 1, 2)
            If .EOF Then
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("Form").Value = Strings.Left(Me.Name, 100)
            End If
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0
            ' A number is written only when IsNt does not treat it as empty; otherwise the 0 set
            ' just above stays.
            If Not IsNt(N_TransL1) Then
                .Fields("numerotransazione").Value = N_TransL1
            End If
            If Not IsNt(N_TransL2) Then
                .Fields("NumeroTransazione1").Value = N_TransL2
            End If

            .Update()
            .Close()
        End With
        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Resets N_riga unless the shared Errore flag is on; Command3 sets that flag when it rejects
    ''' the input.
    ''' </summary>
    Private Sub Prepara_inserimento()
        If Errore Then Exit Sub
        N_riga = 0
    End Sub

    ''' <summary>
    ''' Check1 changes the project filter, so the work table is rebuilt (after confirmation in
    ''' CaricaChiusure) and then totals and grid are reloaded; the other filter handlers use the
    ''' same order of calls.
    ''' </summary>
    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
        Call CaricaChiusure()
        Call CalcolaTotali()
        Call Ridimensiona()
    End Sub

    ''' <summary>
    ''' Posts the closing for every ticked row. It checks the input, then walks the ticked
    ''' work-table rows in account order. Rows already under the same administrative site and site
    ''' of competence are skipped; for the others, the signed amounts are computed and ChiudiSaldi
    ''' posts them. Each visited row is deleted from the work table before totals and grid are
    ''' refreshed.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        If IsNt(Descrizione.Text) Then
            Errore = True
            Descrizione.Focus()
            Exit Sub
        End If
        ' The description and both dates must be present and valid; each failure sets Errore,
        ' which Prepara_inserimento checks.
        If IsNt(Data.Text) Or Not IsDate(Data.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If
        If IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If
        If IsNt(Data.Text) Or Not IsDate(Data.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If
        If IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If
        ' From here on, errors are skipped, so a failure inside the loop does not stop the
        ' remaining rows.
        On Error Resume Next
        On Error Resume Next
        ' ControllaDate gets DataReg as both bounds, 10000001 and the current site; a False result
        ' ends the run without a message.
        If Not ControllaDate(DataReg.Text, DataReg.Text, 10000001, Id_SedeGlobale) Then
            Exit Sub
        End If
        SalvaSC = True : SalvaSA = False
        ' Inizio is cleared so that ChiudiSaldi records the first number of this run.
        Inizio = 0
        ProgressBar1.Visible = True
        ' rrcd0 is opened with ADO arguments 1 and 2 (keyset cursor, pessimistic lock), an
        ' updatable recordset, which the Delete inside the loop needs.
        sql = "select * from " & NomeTabella & " where spunta = 1 order by idConto"
        rrcd0.Open(sql, cn, 1, 2)
        ' With nothing ticked, the recordsets are closed and the method ends before any progress
        ' bar work.
        If rrcd0.EOF Then Call Close_rrcd() : Call Prepara_inserimento() : Exit Sub
        ' Moving to the last record before reading RecordCount makes the count available for
        ' working out the progress step.
        rrcd0.MoveLast()
        ' Example: a bar maximum of 100 with 8 ticked rows gives a step of 12.5.
        PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
        PosizioneBarra = 0
        rrcd0.MoveFirst()
        While Not rrcd0.EOF
            ' C_Valuta, C_Progetto and C_Comp take the row's values and C_Amm copies C_Comp, so
            ' the second posting places the balance with administrative site equal to site of
            ' competence.
            C_Valuta = rrcd0.Fields("IdValuta").Value
            C_Progetto = rrcd0.Fields("idprogettorendiconto").Value
            C_Comp = rrcd0.Fields("IdSedeCompetenza").Value
            C_Amm = C_Comp
            ' The first three tests compare the row with values just copied from it, so they hold.
            ' The outcome rests on IdSedeAmm equalling IdSedeCompetenza, in which case nothing is
            ' posted and the loop jumps to colgo.
            If rrcd0.Fields("idprogettorendiconto").Value = C_Progetto Then
                If rrcd0.Fields("IdValuta").Value = C_Valuta Then
                    If rrcd0.Fields("IdSedeCompetenza").Value = C_Comp Then
                        If rrcd0.Fields("IdSedeAmm").Value = C_Comp Then
                            GoTo colgo
                        End If
                    End If
                End If
            End If


            ' Withdrawals minus deposits, the reverse of the balance, so posting it as a deposit
            ' clears the account (see the example in ChiudiSaldi).
            importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
            Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
            DValuta = rrcd0.Fields("AValuta").Value - rrcd0.Fields("DValuta").Value

            ' rrcd4 is opened on an empty selection of partitadoppia before each call, because
            ' ChiudiSaldi adds its first two lines to it without opening it.
            Tbloutput1 = "select * from partitadoppia where idtransazione =0"
            rrcd4.Open(Tbloutput1, cn, 1, 2)
            Call ChiudiSaldi(C_Progetto, C_Comp, C_Amm, C_Valuta)
colgo:
            ' The bar advances by PassiBarra and wraps to 0 when the next step would reach the
            ' maximum. With 100 and 12.5, the eighth row finds 87.5 + 12.5 = 100, which is not
            ' below 100, so the bar resets.
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra = PosizioneBarra + PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            ' Each visited row, posted or skipped, is removed from the work table, so ticked rows
            ' drop out of the reloaded grid.
            rrcd0.Delete()
            rrcd0.MoveNext()
        End While
        Call Close_rrcd()
        ' The message shows the range from Inizio to Fine as ChiudiSaldi left them.
        MsgBox(S_InfoRegTra & Inizio & S_InfoAnd & Fine)
        Sede_Passaggio = 0
        ProgressBar1.Visible = False
        ' The grid is reloaded without rebuilding the work table, so the confirmation that
        ' CaricaChiusure asks for does not appear here.
        Call Prepara_inserimento()
        Call CalcolaTotali()
        Call Ridimensiona()
    End Sub

    ''' <summary>
    ''' Clears the site and account filters and rebuilds the work table for all sites.
    ''' </summary>
    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
        C_Sede = 0
        C_Conto = 0
        Call CaricaChiusure()
        Call CalcolaTotali()
        Call Ridimensiona()
    End Sub

    Private Sub DataCombo2_KeyUp(ByRef KeyCode As Short, ByRef Shift As Short)
        If KeyCode = 46 And Shift = 0 Then
            C_Conto = 0
            Call CaricaChiusure()
            Call CalcolaTotali()
            Call Ridimensiona()
        End If
    End Sub

    ''' <summary>
    ''' Choosing a site needs both dates. The site id is stored in C_Sede as the filter for
    ''' CaricaChiusure and CalcolaTotali, and the view is rebuilt.
    ''' </summary>
    Private Sub DcSedi_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcSedi.SelectionChangeCommitted
        If DcSedi.SelectedValue Is Nothing Then Exit Sub
        If IsNt(Data.Text) Then Data.Focus() : Exit Sub
        If IsNt(DataReg.Text) Then DataReg.Focus() : Exit Sub

        Me.Cursor = System.Windows.Forms.Cursors.Default
        C_Sede = DcSedi.SelectedValue
        DcSedi.Text = DcSedi.GetItemText(DcSedi.SelectedItem)

        Call CaricaChiusure()
        Call CalcolaTotali()
        Call Ridimensiona()

    End Sub

    ''' <summary>
    ''' Entering the combo clears C_Sede and shows the text CaricaValore returns for it, selected so
    ''' that typing replaces it; nothing reloads until a site is committed or Delete is pressed.
    ''' </summary>
    Private Sub DcSedi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSedi.Enter
        C_Sede = 0
        DcSedi.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        DcSedi.Select(0, Len(DcSedi.Text))

    End Sub

    ''' <summary>
    ''' Sede_Passaggio is also reset at the end of Command3; ChiudiSaldi sets it to the current site
    ''' while posting.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        N_transizione = 0
        Sede_Passaggio = 0
        N_riga = 0
        Close()
    End Sub

    ''' <summary>
    ''' Exports the grid to Excel. The ExpForm workbook in the temp folder is opened, every grid
    ''' cell is copied through the clipboard and pasted at A1, rows and columns are autofitted,
    ''' column A is removed with the rest shifted left, and the sheet is saved under the form name.
    ''' </summary>
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        If DataGrid1 Is Nothing Then Exit Sub
        Call GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        Call FocusSheet("ExpForm")
        DataGrid1.SelectAll()
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent)
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)

        Call SalvaXls(Me.Name)

    End Sub

    ''' <summary>
    ''' An empty date defaults to 31 December of the year after F_DataBilancio, the same default the
    ''' Load handler sets.
    ''' </summary>
    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter

        Me.Cursor = System.Windows.Forms.Cursors.Default
        If IsNt(Data.Text) Then Data.Text = DateSerial(Year(F_DataBilancio) + 1, 12, 31)
        With Data
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter normalizes the date with Formatta_data. A valid date is copied into DataReg and passed
    ''' to CreaViewConta, with 1 January of the year after F_DataBilancio as start, and focus moves
    ''' on; an invalid one is selected for retyping.
    ''' </summary>
    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then

            If Not IsNt(Data.Text) Then
                Val_Data = Data.Text
                Formatta_data(Val_Data, valida)
                If Not valida Then
                    Data.SelectionStart = 0
                    Data.SelectionLength = Len(Data.Text)
                    Data.Focus()
                Else
                    Data.Text = Val_Data
                    DataReg.Text = Val_Data
                    CreaViewConta(DateSerial(Year(F_DataBilancio) + 1, 1, 1), Data.Text, 0)
                    DataReg.Focus()

                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Double-click remembers the scroll position and row and puts the row's idconto into C_Conto.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        C_Conto = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("idconto").Value

    End Sub
    ''' <summary>
    ''' A click on Spunta toggles that one row. ControllaCheckCell gives the value to store, rows
    ''' whose two sites are equal are purged from the work table, the row is updated by its
    ''' IDTransazione, and totals and grid are reloaded at the saved position. Clicks on other
    ''' columns do nothing.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        Dim Colonna As String = DataGrid1.Columns.Item(e.ColumnIndex).Name
        If LCase(Colonna) <> "spunta" Then Exit Sub
        Dim ss As Integer = ControllaCheckCell(DataGrid1, e.ColumnIndex)
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        sql = "delete from " & NomeTabella
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  idsedeamm  = idsedecompetenza"
        Call EseguiSqlComm(sql)
        N_riga = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
        ' solo conti non patrimoniali
        sql = "update " & NomeTabella & " set spunta = " & ss
        ' IDTransazione is the identity key of the work table, so this update changes just the
        ' clicked row.
        sql = sql & vbCrLf & " where idtransazione = " & N_riga
        Call EseguiSqlComm(sql)
        Call CalcolaTotali()
        Call Ridimensiona()

    End Sub
    ''' <summary>
    ''' Key shortcuts on the grid: Ctrl+A and Ctrl+B untick or tick every work-table row of the
    ''' current row's account; Ctrl+X unticks and Ctrl+Z ticks all rows after confirmation; F3 or
    ''' Ctrl+[ lists the shortcuts; F12 resets the row height template.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        If eventArgs.KeyCode = Windows.Forms.Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19 '  sono in pixel
        Else
            On Error Resume Next
            If IsNt(DataGrid1.Rows.Count) Then Exit Sub
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = 0
            PosDgv1 = DataGrid1.CurrentRow.Index
            ' And binds tighter than Or, so F3 alone shows the help, as does Ctrl with the
            ' open-bracket key.
            If eventArgs.Control = True And eventArgs.KeyCode = Keys.OemOpenBrackets Or eventArgs.KeyCode = Keys.F3 Then
                MsgBox("<Ctrl> + A - Togli il conto" & vbCrLf & "<Ctrl> + B - Aggiungi il conto" & vbCrLf _
                    & S_InfoCtrlX_UnSelectAll() & vbCrLf _
                    & S_InfoCtrlZ_SelectAll() & vbCrLf)
            Else
                If eventArgs.Control = True And eventArgs.KeyCode = Keys.A Then ' solo conti non patrimoniali
                    sql = "delete from " & NomeTabella
                    sql = sql & vbCrLf & "  where"
                    sql = sql & vbCrLf & "  idsedeamm  = idsedecompetenza"
                    Call EseguiSqlComm(sql)
                    ' solo conti non patrimoniali
                    N_riga = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
                    ' The update matches on idConto, so every line of that account changes,
                    ' whatever its project or site, not just the selected row.
                    sql = "update " & NomeTabella & " set spunta = 0 " _
                                & "where idConto = " & DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("idconto").Value
                    Call EseguiSqlComm(sql)
                    Call CalcolaTotali()
                    Call Ridimensiona()
                End If
                If eventArgs.Control = True And eventArgs.KeyCode = Keys.B Then ' solo conti non patrimoniali
                    sql = "delete from " & NomeTabella
                    sql = sql & vbCrLf & "  where"
                    sql = sql & vbCrLf & "  idsedeamm  = idsedecompetenza"
                    Call EseguiSqlComm(sql)
                    N_riga = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
                    sql = "update " & NomeTabella & " set spunta = 1 " _
                                & "where idConto = " & DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("idconto").Value
                    Call EseguiSqlComm(sql)
                    Call CalcolaTotali()
                    Call Ridimensiona()
                End If
                If eventArgs.Control = True And eventArgs.KeyCode = Keys.X Then ' solo conti non patrimoniali
                    If MsgBox(S_Ask_UnFlagtAll, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = vbNo Then Exit Sub
                    sql = "update " & NomeTabella & " set spunta = 0 "
                    Call EseguiSqlComm(sql)
                    Call CalcolaTotali()
                    Call Ridimensiona()
                End If
                ' Before ticking everything, rows whose two sites are equal are purged so they are
                ' not ticked along with the rest.
                If eventArgs.Control = True And eventArgs.KeyCode = Keys.Z Then ' solo conti non patrimoniali
                    If MsgBox(S_Ask_FlagAll, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = vbNo Then Exit Sub
                    sql = "delete from " & NomeTabella
                    sql = sql & vbCrLf & "  where"
                    sql = sql & vbCrLf & "  idsedeamm  = idsedecompetenza"
                    Call EseguiSqlComm(sql)
                    sql = "update " & NomeTabella & " set spunta = 1 "
                    Call EseguiSqlComm(sql)
                    Call CalcolaTotali()
                    Call Ridimensiona()
                End If
            End If
        End If
        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' DataReg needs Data first; when empty it takes the same date.
    ''' </summary>
    Private Sub Datareg_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataReg.Enter

        If IsNt(Data.Text) Then Data.Focus() : Exit Sub
        If IsNt(DataReg.Text) Then DataReg.Text = Data.Text

        With DataReg
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter normalizes DataReg. When ControllaDate refuses it, a message is shown and the jump to
    ''' vado skips the reload; otherwise the work table, totals and grid are rebuilt and focus moves
    ''' to the site combo.
    ''' </summary>
    Private Sub Datareg_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReg.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If Not IsNt(DataReg.Text) Then

                Val_Data = DataReg.Text
                Formatta_data(Val_Data, valida)
                If Not valida Then
                    DataReg.SelectionStart = 0
                    DataReg.SelectionLength = Len(DataReg.Text)
                    DataReg.Focus()
                Else
                    DataReg.Text = Val_Data
                    If Not ControllaDate(DataReg.Text, DataReg.Text, 10000001, Id_SedeGlobale) Then
                        MsgBox(S_WrongDate)
                        DataReg.Focus()
                        GoTo vado
                    End If
                End If
                Call CaricaChiusure()
                Call CalcolaTotali()
                Call Ridimensiona()
                DcSedi.Focus()
            End If
        End If
vado:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) in the site combo checks that a site and Data are set, validates
    ''' DataReg as its own KeyPress handler does, and moves focus to Command3 without reloading.
    ''' </summary>
    Private Sub DcSedi_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSedi.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNt(C_Sede) Then DcSedi.Focus() : Exit Sub
            If IsNt(Data.Text) Then Data.Focus() : Exit Sub
            If Not IsNt(DataReg.Text) Then
                Val_Data = DataReg.Text
                Formatta_data(Val_Data, valida)
                If Not valida Then
                    DataReg.SelectionStart = 0
                    DataReg.SelectionLength = Len(DataReg.Text)
                    DataReg.Focus()
                Else
                    DataReg.Text = Val_Data
                    If IsNt(C_Sede) Then Exit Sub
                    If Not ControllaDate(DataReg.Text, DataReg.Text, 10000001, Id_SedeGlobale) Then
                        MsgBox(S_WrongDate)
                        DataReg.Focus()
                        Exit Sub
                    End If
                End If
                Command3.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Delete with no Shift clears the site filter and rebuilds the view for all sites.
    ''' </summary>
    Private Sub DcSedi_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcSedi.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Sede = 0
            Call CaricaChiusure()
            Call CalcolaTotali()
            Call Ridimensiona()
        End If
    End Sub

    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            On Error Resume Next
            Command3.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the site combo, recreates the work table for this PC, sets the default date, checks
    ''' both transit accounts and shows the freshly created table with its totals.
    ''' </summary>
    Private Sub ChiusuraPatrimonialiSedeAuto_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        C_Sede = 0
        Call TraduciFormChiusuraPatrimonialiSedeAuto()
        On Error Resume Next
        ' Only sites that appear as site of competence on a partitadoppia line dated after
        ' LaDataDef are listed.
        sql = "SELECT  "
        sql = sql & vbCrLf & " E.Idsede, "
        sql = sql & vbCrLf & " E.città "
        sql = sql & vbCrLf & " From elencosedi E inner join partitadoppia P on P.idsedecompetenza= e.idsede"
        sql = sql & vbCrLf & " where p.datatransazione > " & StringaData(LaDataDef)
        sql = sql & vbCrLf & " GROUP BY E.Idsede,E.città"
        sql = sql & vbCrLf & " ORDER BY E.città"

        Call CaricaCB(DcSedi, sql, "città", "idsede")

        ' The next assignment ticks Check2 whatever F_UsaCaEconomico returns, so postings default
        ' to F_IdContoTransitorioE.
        If F_UsaCaEconomico() Then Check2.CheckState = System.Windows.Forms.CheckState.Checked
        Check2.CheckState = System.Windows.Forms.CheckState.Checked
        NomeTabella = "ChiusuraAutoOng" & nomepc
        ' The table is dropped and recreated on every load, so each session starts with an empty
        ' table named after the PC.
        sql = "drop TABLE [" & NomeTabella & "] "
        Call EseguiSqlComm(sql)

        sql = "CREATE TABLE [" & NomeTabella & "] ("

        ' IDTransazione is an identity column and the key the grid handlers use to update one row;
        ' Spunta defaults to 0, so inserted rows start unticked.
        sql = sql & vbCrLf & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"
        sql = sql & vbCrLf & "  [idgruppo] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDConto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDContatto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IdValuta] [int] NULL ,"
        sql = sql & vbCrLf & "  [ImportoDepositi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [ImportoPrelievi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [EuroDepositi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [EuroPrelievi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [DValuta] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [AValuta] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [IdProgetto] [int] NULL ,"
        sql = sql & vbCrLf & "  [Spunta] [Bit] not NULL default '0' ,"
        sql = sql & vbCrLf & "  [idprogettorendiconto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IdSedeAmm] [int] NULL,"
        sql = sql & vbCrLf & "  [IdSedeCompetenza] [int] NULL,"
        sql = sql & vbCrLf & "  [C_Valuta] [int] NULL ,"
        sql = sql & vbCrLf & "  [C_Progetto] [int] NULL ,"
        sql = sql & vbCrLf & "  [C_Amm] [int] NULL,"
        sql = sql & vbCrLf & "  [C_Comp] [int] NULL,"
        sql = sql & vbCrLf & "  [Min_Valuta] [int] NULL ,"
        sql = sql & vbCrLf & "  [Min_Progetto] [int] NULL ,"
        sql = sql & vbCrLf & "  [Min_Comp] [int] NULL,"
        sql = sql & vbCrLf & "  [Min_Amm] [int] NULL, "
        sql = sql & vbCrLf & "  [Badge] nvarchar(20) NULL"
        sql = sql & vbCrLf & ") "
        Call EseguiSqlComm(sql)

        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        C_Sede = 0
        If IsNt(Data.Text) Then Data.Text = DateSerial(Year(F_DataBilancio) + 1, 12, 31)
        ' The form closes at once if either transit account is missing, since ChiudiSaldi posts to
        ' one of them.
        If IsNt(F_IdContoTransitorioE) Then MsgBox(S_WarnTransitorioEco) : Close() : Exit Sub
        If IsNt(F_IdContoTransitorio) Then MsgBox(S_WarnTransitorioPatr) : Close() : Exit Sub
        Call Ridimensiona()
        Call CalcolaTotali()
        Data.Focus()

        Exit Sub
Errore:
        MsgBox(Err.Description)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Stretches the grid and progress bar to the form width minus 29 pixels and the title label to
    ''' the full width, and extends the grid down to 40 pixels above the bottom edge.
    ''' </summary>
    Private Sub ChiusuraPatrimonialiSedeAuto_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

        On Error Resume Next
        DataGrid1.Width = Me.Width - 29
        ProgressBar1.Width = Me.Width - 29
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
        DataGrid1.Height = Me.Height - DataGrid1.Top - 40

    End Sub
    Private Sub ChiusuraPatrimonialiSedeAuto_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Call Back_Form()

    End Sub

    ''' <summary>
    ''' Fills SaldoOng and saldoProgetti with euro balances (deposits minus withdrawals) from
    ''' partitadoppia, using the period, site and account filters that CaricaChiusure applies. The
    ''' first total covers reporting project 10000001 and the second all other projects. Both run on
    ''' rrcd30 opened static and optimistic (ADO arguments 3 and 3) and fall back to 0.00 when there
    ''' is no sum.
    ''' </summary>
    Private Sub CalcolaTotali()
        On Error Resume Next
        sql = " SELECT"
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)AS [SaldoEuro]"
        sql = sql & vbCrLf & " from partitadoppia  inner join conti C on c.idconto= partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        ' solo partita doppia senza proggruppo
        ' data
        DataComodo = DateSerial(Year(Data.Text), 1, 1)
        ' The period runs from 1 January of the year in Data to the date in Data itself.
        sql = sql & vbCrLf & " datatransazione between " & StringaData(DataComodo)
        DataComodo = DateSerial(Year(Data.Text), Month(Data.Text), Day(Data.Text))
        sql = sql & vbCrLf & " and " & StringaData(DataComodo)
        ' sede
        If Not IsNt(C_Sede) Then
            ' When C_Sede is set, only lines whose site of competence is that site are counted.
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idsedecompetenza = "
            sql = sql & C_Sede
        End If

        ' conti
        sql = sql & vbCrLf & " and c.idmastro between 2 and 3"
        ' Only mastro 2 and 3 lines whose administrative site differs from their site of
        ' competence count. Further down, mastro 3 groups matching 'C.IV%.3' are excluded: codes
        ' that start with C.IV and end with .3.
        sql = sql & vbCrLf & " and not idsedeamm = Idsedecompetenza "
        ' When Check1 is ticked, this query also gets the condition opposite to its final one, so
        ' no line matches and SaldoOng shows 0.00.
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " and not partitadoppia.IdProgettorendiconto = 10000001"
        End If
        ' non devo chiudere i saldi dei conti della chiusura perche li devo usare per prendere il risultato di periodo
        sql = sql & vbCrLf & " and not ( idmastro = 3 and idgruppi like 'C.IV%.3')"
        ' For a date before F_DataBilancio, any transaction with a line on Id_contoChiusuraP or
        ' Id_contoChiusuraE (same number and site) is left out entirely.
        If CDate(Data.Text) < F_DataBilancio() Then
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
        End If

        ' progetto sede
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " idprogettorendiconto = 10000001"
        SaldoOng.Text = FormatNumber(0, 2)
        Dim rs As ADODB.Recordset
        rs = rrcd30
        rs.Open(sql, cn, 3, 3)
        If Not rs.EOF Then
            Dim tot As Double = 0
            ' A SUM over no rows gives NULL, which the IsNt check turns into 0.
            If Not IsNt(rs.Fields("saldoeuro").Value) Then tot = rs.Fields("saldoeuro").Value
            SaldoOng.Text = FormatNumber(tot, 2)
        End If
        rs.Close()
        rs = Nothing

        sql = " SELECT"
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)AS [SaldoEuro]"
        sql = sql & vbCrLf & " from partitadoppia  inner join conti C on c.idconto= partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        ' solo partita doppia senza proggruppo
        ' data
        DataComodo = DateSerial(Year(Data.Text), 1, 1)
        sql = sql & vbCrLf & " datatransazione between " & StringaData(DataComodo)
        DataComodo = DateSerial(Year(Data.Text), Month(Data.Text), Day(Data.Text))
        sql = sql & vbCrLf & " and " & StringaData(DataComodo)
        ' sede
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idsedecompetenza = "
            sql = sql & C_Sede
        End If

        ' conti
        sql = sql & vbCrLf & " and c.idmastro between 2 and 3"
        ' Same filters as the first total, but here the group pattern is 'C.IV.3%' (codes starting
        ' with C.IV.3), as in CaricaChiusure.
        sql = sql & vbCrLf & " and not idsedeamm = Idsedecompetenza "
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " and not partitadoppia.IdProgettorendiconto = 10000001"
        End If
        sql = sql & vbCrLf & " and not ( idmastro = 3 and idgruppi like 'C.IV.3%')"
        If CDate(Data.Text) < F_DataBilancio() Then
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
        End If

        ' progetti sede
        sql = sql & vbCrLf & " and not "
        ' The complement of the first total: every reporting project except 10000001.
        sql = sql & vbCrLf & " idprogettorendiconto = 10000001"
        saldoProgetti.Text = FormatNumber(0, 2)
        rs = rrcd30
        rs.Open(sql, cn, 3, 3)
        If Not rs.EOF Then
            Dim tot As Double = 0
            If Not IsNt(rs.Fields("saldoeuro").Value) Then tot = rs.Fields("saldoeuro").Value
            saldoProgetti.Text = FormatNumber(tot, 2)
        End If
        rs.Close()
        rs = Nothing
    End Sub
    ''' <summary>
    ''' Rebuilds the work table once the user confirms. It empties the table and inserts one row per
    ''' combination of badge, contact, account, group, project, reporting project, administrative
    ''' site, site of competence and currency, with the period's summed amounts. It then removes
    ''' rows whose sites are equal or whose balances are zero, and ticks rows whose account has a
    ''' zero euro balance. Callers run Ridimensiona afterwards, which shows the table after these
    ''' deletions.
    ''' </summary>
    Private Sub CaricaChiusure()
        If IsNt(Data.Text) Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' Answering No leaves the work table as it was.
        If MsgBox(S_Ricalcolo, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = vbNo Then Exit Sub
        sql = " INSERT INTO " & NomeTabella & "("
        sql = sql & vbCrLf & "AValuta ,"
        sql = sql & vbCrLf & "Badge ,"
        sql = sql & vbCrLf & "C_Amm ,"
        sql = sql & vbCrLf & "C_Comp ,"
        sql = sql & vbCrLf & "C_Progetto ,"
        sql = sql & vbCrLf & "C_Valuta ,"
        sql = sql & vbCrLf & "DValuta ,"
        sql = sql & vbCrLf & "eurodepositi ,"
        sql = sql & vbCrLf & "europrelievi ,"
        sql = sql & vbCrLf & "idContatto ,"
        sql = sql & vbCrLf & "idconto ,"
        sql = sql & vbCrLf & "IdGruppo ,"
        sql = sql & vbCrLf & "idprogetto ,"
        sql = sql & vbCrLf & "idprogettorendiconto ,"
        sql = sql & vbCrLf & "idsedeamm ,"
        sql = sql & vbCrLf & "Idsedecompetenza ,"
        sql = sql & vbCrLf & "IdValuta ,"
        sql = sql & vbCrLf & "importodepositi ,"
        sql = sql & vbCrLf & "importoprelievi ,"
        sql = sql & vbCrLf & "Min_Amm ,"
        sql = sql & vbCrLf & "min_comp ,"
        sql = sql & vbCrLf & "min_progetto ,"
        sql = sql & vbCrLf & "min_Valuta ,"
        sql = sql & vbCrLf & "Spunta"
        sql = sql & vbCrLf & ")        "
        sql = sql & vbCrLf & " SELECT        "
        ' The two column lists pair by position: the C_ columns and Min_Amm get 0; Min_Comp,
        ' Min_Progetto and Min_Valuta copy the site of competence, reporting project and currency;
        ' Spunta starts at 0.
        sql = sql & vbCrLf & "Sum(AValuta) as AValuta ,"
        sql = sql & vbCrLf & "partitadoppia.Badge ,"
        sql = sql & vbCrLf & "0 ,"
        sql = sql & vbCrLf & "0 ,"
        sql = sql & vbCrLf & "0 ,"
        sql = sql & vbCrLf & "0 ,"
        sql = sql & vbCrLf & "Sum(DValuta) as DValuta ,"
        sql = sql & vbCrLf & "Sum(eurodepositi) as eurodepositi ,"
        sql = sql & vbCrLf & "Sum(europrelievi) as europrelievi ,"
        sql = sql & vbCrLf & "idContatto ,"
        sql = sql & vbCrLf & "partitadoppia.idconto ,"
        sql = sql & vbCrLf & "partitadoppia.IdGruppo ,"
        sql = sql & vbCrLf & "partitadoppia.idprogetto ,"
        sql = sql & vbCrLf & "idprogettorendiconto ,"
        sql = sql & vbCrLf & "idsedeamm ,"
        sql = sql & vbCrLf & "Idsedecompetenza ,"
        sql = sql & vbCrLf & "partitadoppia.IdValuta ,"
        sql = sql & vbCrLf & "Sum(importodepositi) as importodepositi,"
        sql = sql & vbCrLf & "Sum(importoprelievi) as importoprelievi ,"
        sql = sql & vbCrLf & "0 ,"
        sql = sql & vbCrLf & "Idsedecompetenza  ,"
        sql = sql & vbCrLf & "idprogettorendiconto ,"
        sql = sql & vbCrLf & "IdValuta ,"
        sql = sql & vbCrLf & "0"
        sql = sql & vbCrLf & " from partitadoppia  inner join conti C on c.idconto= partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        ' solo partita doppia senza proggruppo
        ' data
        DataComodo = DateSerial(Year(Data.Text), 1, 1)
        ' The period runs from 1 January of Data's year up to Data; with C_Sede set, only that
        ' site of competence is included.
        sql = sql & vbCrLf & " datatransazione between " & StringaData(DataComodo)
        DataComodo = DateSerial(Year(Data.Text), Month(Data.Text), Day(Data.Text))
        sql = sql & vbCrLf & " and " & StringaData(DataComodo)
        ' sede
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idsedecompetenza = "
            sql = sql & C_Sede
        End If
        ' conti
        sql = sql & vbCrLf & " and c.idmastro between 2 and 3"
        ' Lines whose administrative site already equals the site of competence are excluded. So
        ' are lines of project 10000001 when Check1 is ticked, and mastro 3 groups whose code
        ' starts with C.IV.3.
        sql = sql & vbCrLf & " and not idsedeamm = Idsedecompetenza "
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " and not partitadoppia.IdProgettorendiconto = 10000001"
        End If
        sql = sql & vbCrLf & " and not ( idmastro = 3 and idgruppi like 'C.IV.3%')"
        ' non devo chiudere i saldi dei conti della chiusura che ho
        ' prelevato dalla pagina E
        ' esamino la data
        If CDate(Data.Text) < F_DataBilancio() Then
            ' Before F_DataBilancio, whole transactions touching either closing account are left
            ' out, as in CalcolaTotali.
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
        End If
        ' The grouping matches the columns of the SELECT that are not summed, so each work-table
        ' row holds one slice of an account balance.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & "Badge ,"
        sql = sql & vbCrLf & "idContatto ,"
        sql = sql & vbCrLf & "partitadoppia.idconto ,"
        sql = sql & vbCrLf & "IdGruppo ,"
        sql = sql & vbCrLf & "partitadoppia.idprogetto ,"
        sql = sql & vbCrLf & "idprogettorendiconto ,"
        sql = sql & vbCrLf & "idsedeamm ,"
        sql = sql & vbCrLf & "Idsedecompetenza ,"
        sql = sql & vbCrLf & "IdValuta "

        On Error Resume Next
        ' If emptying the table raises an error, control jumps to Prima and the insert still runs.
        On Error GoTo Prima
        Call EseguiSqlComm("delete from " & NomeTabella)

Prima:

        Call EseguiSqlComm(sql)

        Me.Cursor = System.Windows.Forms.Cursors.Default

        On Error GoTo Errore
        ' The grid is bound here, before the clean-up deletes below; the caller's later
        ' Ridimensiona shows the final table.
        Call Ridimensiona()

        ' Purges rows whose two sites are equal; the insert's WHERE already leaves them out, and
        ' the grid handlers run the same purge before ticking.
        sql = "delete from " & NomeTabella
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  idsedeamm  = idsedecompetenza"
        Call EseguiSqlComm(sql)

        ' Removes rows with nothing to move, zero in both currency and euro; a row with, for
        ' example, 100 in currency and 0 in euro stays.
        sql = "delete from " & NomeTabella
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  (ImportoDepositi -  ImportoPrelievi) =0"
        sql = sql & vbCrLf & " and  (EuroDepositi - EuroPrelievi) =0"
        Call EseguiSqlComm(sql)

        On Error GoTo Errore
        ' Saldo is the account's euro balance that Ridimensiona shows; the work table has no such
        ' column, so it is worked out here the same way.
        sql = "Update " & NomeTabella
        ' A row is ticked when that balance is exactly 0. A NULL sum, for an account with no lines
        ' in the range, compares as unknown and leaves the row unticked.
        sql = sql & vbCrLf & " set spunta = 1 where (Select sum(Eurodepositi-Europrelievi) from Partitadoppia where idconto =" & NomeTabella & ".idconto"
        sql = sql & vbCrLf & "   and datatransazione between " & StringaData(Id_DataEsercizio) & " and " & StringaData(Data.Text) & ") =0 "
        Call EseguiSqlComm(sql)


        Me.Cursor = System.Windows.Forms.Cursors.Default


        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Sets the captions and the default posting description for the client language, with the
    ''' Italian texts for any code other than EN, ES, PO or FR. Unless the user changes it, the text
    ''' put into Descrizione becomes the Description of every line Command3 posts.
    ''' </summary>
    Private Sub TraduciFormChiusuraPatrimonialiSedeAuto()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Me.Descrizione.Text = "Diversion Closing Field"
                Me.Label1.Text = "Record Date"
                Me.Label18.Text = "Exclude NGO Quote"
                Me.Label2.Text = "Description"
                Me.Label21.Text = "Closing Balances by Field"
                Me.Label3.Text = "NGO Balance"
                Me.Label4.Text = "Balance projects"
                Me.Label5.Text = "Branch"
                Me.Label6.Text = "Use P and L C/Account"
                Me.Label7.Text = "Date"
                Me.Label9.Text = "Last Rcd. Number"

            Case "ES"
                Me.Descrizione.Text = "Desvio cierre de cuenta Local"
                Me.Label1.Text = "Fecha de Registro"
                Me.Label18.Text = "Excluir ONG Cita"
                Me.Label2.Text = "Descripción"
                Me.Label21.Text = "Entrar cierre de officina"
                Me.Label3.Text = "Balance ONG"
                Me.Label4.Text = "Balance Proyectos"
                Me.Label5.Text = "Rama"
                Me.Label6.Text = "Utilice C/transitoria Económico"
                Me.Label7.Text = "Fecha"
                Me.Label9.Text = "Último Número de inscripción."

            Case "PO"
                Me.Descrizione.Text = "Desvio Encerramento de conta"
                Me.Label1.Text = "Data de Entrada"
                Me.Label18.Text = "Excluir ONGs"
                Me.Label2.Text = "Descrição"
                Me.Label21.Text = "Fechando contas de Rama"
                Me.Label3.Text = "ONGs Balanza"
                Me.Label4.Text = "Saldo projetos"
                Me.Label5.Text = "Filial"
                Me.Label6.Text = "Use C/transitória Economic"
                Me.Label7.Text = "Data"
                Me.Label9.Text = "Último Número Reg."

            Case "FR"
                Me.Descrizione.Text = "Clôture du compte Local"
                Me.Label1.Text = "Date d'inscription"
                Me.Label18.Text = "Exclure les ONG"
                Me.Label2.Text = "Description"
                Me.Label21.Text = "Clôture des comptes du bureaux"
                Me.Label3.Text = "Solde ONG"
                Me.Label4.Text = "Solde Projets"
                Me.Label5.Text = "Branche"
                Me.Label6.Text = "Utilisez C/transitoire économique"
                Me.Label7.Text = "Date"
                Me.Label9.Text = "Dernière Nombre Reg."

            Case Else
                Me.Descrizione.Text = "G/Conto Chiusura Field"
                Me.Label1.Text = "Data Registrazione"
                Me.Label18.Text = "Escludi ONG"
                Me.Label2.Text = "Descrizione"
                Me.Label21.Text = "Chiusura Conti Patrimoniali dei Field"
                Me.Label3.Text = "Saldo Ong"
                Me.Label4.Text = "Saldo progetti"
                Me.Label5.Text = "Sede"
                Me.Label6.Text = "Usa C/transitorio Economico"
                Me.Label7.Text = "Data"
                Me.Label9.Text = "Ultimo Numero Reg."

        End Select


    End Sub


End Class
