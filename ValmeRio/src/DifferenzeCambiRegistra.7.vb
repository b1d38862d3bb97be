' Recomputes the exchange-difference figures in a table whose name ends with ApriDbSede.NomePc,
' and loads that table and the one named by NomeTabella into two grids on the form.
' AggiornaValoriDC runs its UPDATE statements in a fixed order, because later steps read the
' definito flag and the columns set by earlier ones. DCRidimensiona and DGARidimensiona each build
' a query and keep its text in a String field. They load the query into an in-memory DataTable,
' bind it, fit auto-filter headers and set 19-pixel rows, which F12 restores. The two option
' handlers keep Option1 and Option4 mutually exclusive.
Imports System.Data.SqlClient
Partial Friend Class DifferenzeCambiRegistra
    Inherits System.Windows.Forms.Form

    Private Sub AggiornaValoriDC()

Inizio:
        ' Each Inizio label installs its own handler, so a failing statement shows its error and
        ' ends the sub, and every later update is skipped.
        On Error GoTo errori
        ' There is no WHERE clause, so every row gets EuroCont, e.g. eurodepositi 100 and
        ' europrelievi 30 give 70.
        sql = "update PartitaDoppiaDiffCambi" & ApriDbSede.NomePc & " set EuroCont = eurodepositi-europrelievi"
        cn.Execute(sql)

        ' Clearing every flag first means only rows matching the next statement end up at -1,
        ' rather than keeping flags from an earlier run.
        sql = "update PartitaDoppiaDiffCambi" & ApriDbSede.NomePc & " set definito = 0 "
        cn.Execute(sql)
        sql = "update PartitaDoppiaDiffCambi" & ApriDbSede.NomePc & " set definito = -1 where "
        ' A row is flagged if its account is either id returned by Funzioni_leggi_conto_fornitori,
        ' or if its idValuta is 1001.
        sql = sql & " (idconto =" & Funzioni_leggi_conto_fornitori.Id_contoDiffCambioA() &
               " or " &
                " idconto =" & Funzioni_leggi_conto_fornitori.Id_contoDiffCambioP() &
                ") "

        sql = sql & " OR idValuta = 1001"
        cn.Execute(sql)
Inizio1:
        On Error GoTo errori1
        sql = "update PartitaDoppiaDiffCambi" & ApriDbSede.NomePc & " set"
        sql = sql & " europrelieviUic = europrelievi,"
        sql = sql & " eurodepositiUic = eurodepositi"
        sql = sql & " where "
        sql = sql & " (Definito =-1) "
        ' Flagged rows with idValuta exactly 1001 are excluded here, so their Uic columns are left
        ' as they were.
        sql = sql & " and idValuta > 1001"

        cn.Execute(sql)

Inizio2:
        On Error GoTo errori2
        ' For the same subset, e.g. eurodepositi 150 and europrelievi 40 give Euroreport 110.
        sql = "update PartitaDoppiaDiffCambi" & ApriDbSede.NomePc & " set Euroreport = eurodepositi-europrelievi "
        sql = sql & " where definito = -1 "
        sql = sql & " and idValuta > 1001"
        cn.Execute(sql)
Inizio3:
        On Error GoTo errori3
        ' This runs last, so it overrides the previous step: a row with both importo amounts at
        ' zero reports 0 even when flagged.
        sql = "update PartitaDoppiaDiffCambi" & ApriDbSede.NomePc & " set Euroreport = 0 where importodepositi=0 and importoprelievi =0 "
        cn.Execute(sql)
        Exit Sub
errori:
        MsgBox(Err.Number & " " & Err.Description)
        Err.Clear()
        ' Each handler shows the error and leaves.
        Exit Sub
errori1:
        MsgBox(Err.Number & " " & Err.Description)
        Err.Clear()
        Exit Sub
errori2:
        MsgBox(Err.Number & " " & Err.Description)
        Err.Clear()
        Exit Sub
errori3:
        MsgBox(Err.Number & " " & Err.Description)
        Err.Clear()
        Exit Sub
    End Sub
    Private Sub DCRidimensiona()
        ' A failure, such as a date text CDate cannot convert, moves on to the next statement
        ' instead of stopping the load.
        On Error Resume Next
        sql = "SELECT     "
        sql = sql & vbCrLf & " D.IdValuta, "
        sql = sql & vbCrLf & " V.Descrizione AS Manca"
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " PartitaDoppiaDiffCambi" & ApriDbSede.NomePc & " AS D "
        sql = sql & vbCrLf & " LEFT OUTER JOIN "
        sql = sql & " valute AS V ON D.IdValuta = V.Id"
        ' The date filter is added only when IsNt is false for both date boxes; otherwise every
        ' currency in the table is listed.
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " WHERE     "
            sql = sql & vbCrLf & " D.DataTransazione BETWEEN " & StringaData(CDate(DataInizio.Text)) & " AND " & StringaData(CDate(DataFine.Text))
            sql = sql & vbCrLf & " AND"
            ' This keeps rows in the date range whose currency has no CambiInfoEuro entry starting
            ' on the end date. A currency with no valute match has a NULL description, and
            ' equality with NULL is never true, so that currency is always kept.
            sql = sql & vbCrLf & "       (NOT EXISTS"
            sql = sql & vbCrLf & "           (SELECT     IsoValuta"
            sql = sql & vbCrLf & "           FROM    CambiInfoEuro AS CC"
            sql = sql & vbCrLf & "           WHERE      (IsoValuta = V.Descrizione) AND (Inizio = " & StringaData(CDate(DataFine.Text)) & ")))"
        End If
        ' Grouping leaves one row per currency, whatever the number of transactions.
        sql = sql & vbCrLf & " GROUP BY D.IdValuta, V.Descrizione"
        Apri_Cs4()
        Dim tabella As New DataTable
        Command4 = cs4.CreateCommand
        Command4.CommandText = sql

        StringaExportDCDataGrid1 = Command4.CommandText

        tabella.Clear()
        tabella.Load(Command4.ExecuteReader)
        Command4.Dispose()
        DCDataGrid1.InitializeLifetimeService()
        Dim origine As New BindingSource(tabella, Nothing)
        DCDataGrid1.ReadOnly = False
        DCDataGrid1.DataSource = origine
        If DCDataGrid1.DataSource IsNot Nothing Then
            For Each clm As DataGridViewColumn In DCDataGrid1.Columns
                ' The new auto-filter header cell is built from the existing header cell, which it
                ' replaces.
                clm.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(clm.HeaderCell)
                clm.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If

        DCDataGrid1.RowTemplate.Height = 19
        ' The rows are already in the DataTable, so the connection can close while the grid stays
        ' bound.
        cs4.Close()
        DCDataGrid1.ReadOnly = True
        On Error Resume Next
        ' This hides IdValuta, leaving only the Manca description visible.
        DCDataGrid1.Columns(0).Visible = False
        DCDataGrid1.Columns(1).Width = 80

    End Sub


    Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged
        ' Only the control that became checked acts. Clearing Option4 fires its own handler with
        ' Checked false, which does nothing, so the two handlers cannot retrigger each other.
        If eventSender.Checked Then
            If Option1.Checked Then
                Option4.Checked = False
            Else
                Option4.Checked = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' Mirrors Option1_CheckedChanged: checking Option4 clears Option1.
    ''' </summary>
    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option4.CheckedChanged
        If eventSender.Checked Then
            If Option4.Checked Then
                Option1.Checked = False
            Else
                Option1.Checked = True
            End If
        End If
    End Sub


    Private Sub DCDataGrid1_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DCDataGrid1.KeyUp

        On Error Resume Next
        If DCDataGrid1 Is Nothing Then Exit Sub
        If e.KeyCode = Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DCDataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DCDataGrid1.Rows
                r.Height = 19
            Next
        Else
        End If

    End Sub
    Private Sub DGARidimensiona()
        On Error Resume Next
        sql = "select TOP 100 PERCENT "
        sql = sql & NomeTabella & ".ID"
        sql = sql & vbCrLf & ",   conti.contoreport "
        sql = sql & vbCrLf & ",   conti.nomeconto "
        sql = sql & vbCrLf & ",   Contatti.NomeSocietà "
        sql = sql & ", " & NomeTabella & ".Badge  "
        sql = sql & ", " & NomeTabella & ".Sel "
        sql = sql & vbCrLf & ", valute.descrizione as Curr"
        sql = sql & ", " & NomeTabella & ".Curr  "
        sql = sql & ", " & NomeTabella & ".Euro  "
        sql = sql & ", " & NomeTabella & ".Saldo  "
        sql = sql & vbCrLf & ", progetti.titolobreve"
        sql = sql & vbCrLf & ", E.Città as Competenza"
        sql = sql & vbCrLf & ", EE.Città as Field"
        sql = sql & ", " & NomeTabella & ".IdProgettoRendiconto  "
        sql = sql & ", " & NomeTabella & ".idgruppo "
        sql = sql & ", " & NomeTabella & ".IDConto"
        sql = sql & ", " & NomeTabella & ".IDContatto "
        sql = sql & ", " & NomeTabella & ".IdValuta"
        sql = sql & ", " & NomeTabella & ".idprogettorendiconto "
        sql = sql & ", " & NomeTabella & ".IdSedeCompetenza"
        sql = sql & ", " & NomeTabella & ".IdSedeamm"


        sql = sql & vbCrLf & " from "
        sql = sql & NomeTabella
        ' The inner joins drop rows with no matching account, group, currency or project. The left
        ' joins keep rows with no contact or site, leaving those names empty.
        sql = sql & vbCrLf & "  inner join conti         on " & NomeTabella & ".idconto = conti.idconto"
        sql = sql & vbCrLf & "  left join contatti       on " & NomeTabella & ".idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & "  inner join gruppicoge    on " & NomeTabella & ".idgruppo = gruppicoge.idgruppo"
        sql = sql & vbCrLf & "  inner join valute        on " & NomeTabella & ".idValuta = valute.id"
        sql = sql & vbCrLf & "  inner join progetti      on " & NomeTabella & ".idprogettorendiconto = progetti.id"
        sql = sql & vbCrLf & "  left join elencosedi E   on " & NomeTabella & ".idsedecompetenza = E.idsede"
        sql = sql & vbCrLf & "  left join elencosedi EE  on " & NomeTabella & ".idsedeamm = EE.idsede"
        ' The checkbox switches between rows whose Curr is zero and rows whose Curr is non-zero,
        ' so a row with Curr 0 appears only while it is checked.
        If DGACheck4.Checked Then
            sql = sql & " Where  " & NomeTabella & ".Curr  =0 "
        Else
            sql = sql & " Where  NOT " & NomeTabella & ".Curr  =0 "
        End If
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & "  conti.nomeconto ,"
        sql = sql & vbCrLf & "  contatti.NomeSocietà ,"
        sql = sql & NomeTabella & ".badge,"
        sql = sql & NomeTabella & ".Sel ,"
        sql = sql & vbCrLf & " progetti.titolobreve"
        sql = sql & vbCrLf & ", E.Città"
        sql = sql & vbCrLf & ", EE.Città "

        Apri_Cs5()
        Dim TabellaDg As New DataTable
        Command05 = cs5.CreateCommand
        Command05.CommandText = sql

        StringaExportDGADataGrid1 = Command05.CommandText
        TabellaDg.Clear()
        TabellaDg.Load(Command05.ExecuteReader)
        Command05.Dispose()
        DGADataGrid1.InitializeLifetimeService()
        Dim origine As New BindingSource(TabellaDg, Nothing)
        DGADataGrid1.ReadOnly = False
        DGADataGrid1.DataSource = origine

        If DGADataGrid1.DataSource IsNot Nothing Then
            For Each clm As DataGridViewColumn In DGADataGrid1.Columns
                clm.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(clm.HeaderCell)
                clm.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If

        DGADataGrid1.RowTemplate.Height = 19
        Cs_close(cs5, Command05)
        DGADataGrid1.ReadOnly = True
        On Error Resume Next
        For i = 0 To DGADataGrid1.Columns.Count - 1
            DGADataGrid1.Columns(i).ReadOnly = True
        Next

        ' Column positions follow the SELECT list: 0 ID, 1 contoreport, 2 nomeconto, 3
        ' NomeSocietà, 4 Badge, 5 Sel, 6 currency description, 7 Curr, 8 Euro, 9 Saldo, 10
        ' titolobreve, 11 Competenza, 12 Field.
        DGADataGrid1.Columns(0).Visible = False
        DGADataGrid1.Columns(1).Visible = True

        DGADataGrid1.Columns(2).Width = 300

        DGADataGrid1.Columns(3).Width = 200

        DGADataGrid1.Columns(4).Width = 70
        DGADataGrid1.Columns(5).HeaderText = "Chiudi"
        DGADataGrid1.Columns(5).Width = 50

        DGADataGrid1.Columns(6).Width = 100

        DGADataGrid1.Columns(7).Width = 100
        DGADataGrid1.Columns(7).HeaderText = "Saldo Val"
        DGADataGrid1.Columns(8).HeaderText = "Saldo  €"
        DGADataGrid1.Columns(9).Width = 200
        DGADataGrid1.Columns(10).Width = 150
        DGADataGrid1.Columns(11).Width = 150

        ' Columns 7 to 9 get two-decimal grouping and right alignment. This loop also overrides
        ' the 200 width given to column 9 above, setting it to 100.
        For i = 7 To 9
            DGADataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DGADataGrid1.Columns(i).Width = 100
            DGADataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' Columns 13 onward are the raw id columns, used only as data and kept hidden.
        For i = 13 To DGADataGrid1.Columns.Count - 1
            DGADataGrid1.Columns(i).Visible = False
        Next

        On Error Resume Next
        ' The saved position is restored when PosDgv1 is set: the grid scrolls to PosStart1 and
        ' selects row PosDgv1. An out-of-range index is passed over by On Error Resume Next.
        DGADataGrid1.Rows(0).Selected = False
        If Not IsNt(PosDgv1) Then
            DGADataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DGADataGrid1.Rows(DGADataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DGADataGrid1.Rows(0).Selected = False
            DGADataGrid1.Rows(PosDgv1).Selected = True
        End If
    End Sub

End Class
