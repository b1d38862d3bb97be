' Fills a drop-down of sites and two grids from the database, with both SQL texts built in the
' shared VariabiliComuni.sql buffer. Ridimensiona first loads every row of the table named by
' NomeTabella, with its account, project, site and amount columns, into DataGrid1. If an account
' is set in C_Conto, it also loads per-project, per-site, per-currency net totals for that account
' into DataGrid2. Each query opens cs through Apri_Cs and releases it through Cs_close, and the
' command text is kept in StringaExportDataGrid1 or StringaExportDataGrid2. The grid layout
' addresses columns by position, so it depends on the exact order of the SELECT lists.
Imports System.Data.SqlClient
Imports System.Linq.Expressions
Imports System.Windows.Forms


Partial Friend Class ChiusuraPatrimoniali
    Inherits System.Windows.Forms.Form

    Public WithEvents TextBox1 As System.Windows.Forms.TextBox
    Public WithEvents Label12 As System.Windows.Forms.Label
    ''' <summary>
    ''' CaricaDcSedi fills this with elencosedi rows, showing the city and carrying idsede as the
    ''' bound value.
    ''' </summary>
    Public WithEvents DCSede As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Reloads every site ordered by city name, then shows the city whose idsede equals C_Sede.
    ''' </summary>
    Private Sub CaricaDcSedi()
        ' An empty C_Sede becomes 0, so the lookup below always receives a number.
        If IsNothing.IsNt(C_Sede) Then
            C_Sede = 0
        End If
        VariabiliComuni.sql = "SELECT  " _
                 & vbCrLf & " Idsede, " _
                 & vbCrLf & " città " _
                 & vbCrLf & " From elencosedi " _
                 & vbCrLf & " ORDER BY città"
        CaricaValoriControlli.CaricaCB(DCSede, VariabiliComuni.sql, "Città", "idsede")
        ' From here on, a failing lookup is skipped and leaves the combo text as CaricaCB set it.
        On Error Resume Next
        DCSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_Sede)
    End Sub

    ''' <summary>
    ''' Rebuilds both grids from scratch. The SELECT order fixes the indices used in the layout
    ''' below: 0 IDTransazione, 1 contoreport, 2 nomeconto, 3 NomeSocietà, 4 Spunta, 5 Curr, 6–9 the
    ''' four amounts, 10–17 the id columns, 18 titolobreve, 19 Competenza, 20 Field, 21 badge.
    ''' </summary>
    Private Sub Ridimensiona()
        VariabiliComuni.sql = "select IDTransazione,"
        If IsNothing.IsNt(VariabiliComuni.Variabile_passaggio) Then
            VariabiliComuni.sql = VariabiliComuni.sql _
                        & vbCrLf & "  conti.contoreport ," _
                        & vbCrLf & "  conti.nomeconto ," _
                        & vbCrLf & "  contatti.NomeSocietà ,"
        Else
            VariabiliComuni.sql = VariabiliComuni.sql _
                        & vbCrLf & "  conti.contoreport ," _
                        & vbCrLf & "  conti.nomeconto ," _
                        & vbCrLf & "  contatti.NomeSocietà ,"
        End If
        ' The cast to Bit loads Spunta as a Boolean column, so DataGridView generates a checkbox
        ' column for it at index 4, later headed "Chiudi".
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Cast((" & NomeTabella & ".Spunta ) as Bit) as Spunta,"
        VariabiliComuni.sql = VariabiliComuni.sql _
                    & vbCrLf & "  valute.descrizione as Curr," _
                    & vbCrLf & "  ImportoDepositi  ," _
                    & vbCrLf & "  ImportoPrelievi  ," _
                    & vbCrLf & "  EuroDepositi ," _
                    & vbCrLf & "  EuroPrelievi , "
        VariabiliComuni.sql = VariabiliComuni.sql _
                    & NomeTabella & ".IdProgetto  ,"
        VariabiliComuni.sql = VariabiliComuni.sql _
                    & NomeTabella & ".idgruppo ,"
        VariabiliComuni.sql = VariabiliComuni.sql _
                    & NomeTabella & ".IDConto,"
        VariabiliComuni.sql = VariabiliComuni.sql _
                    & NomeTabella & ".IDContatto ,"
        VariabiliComuni.sql = VariabiliComuni.sql _
                    & NomeTabella & ".IdValuta,"
        VariabiliComuni.sql = VariabiliComuni.sql _
                    & NomeTabella & ".idprogettorendiconto ,"
        VariabiliComuni.sql = VariabiliComuni.sql _
                    & NomeTabella & ".IdSedeCompetenza,"
        VariabiliComuni.sql = VariabiliComuni.sql _
                    & NomeTabella & ".IdSedeamm"
        VariabiliComuni.sql = VariabiliComuni.sql _
                    & vbCrLf & ", progetti.titolobreve" _
                    & vbCrLf & ", E.Città as Competenza" _
                    & vbCrLf & ", EE.Città as Field, " _
                    & NomeTabella _
                    & vbCrLf & ".badge"

        ' There is no WHERE clause, so every row of NomeTabella is read. The inner joins drop rows
        ' that have no matching account, group, currency or project. The left joins keep rows that
        ' lack a contact or either site, returning nulls for those columns.
        VariabiliComuni.sql = VariabiliComuni.sql _
                    & vbCrLf & " from "
        VariabiliComuni.sql = VariabiliComuni.sql & NomeTabella
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  inner join conti         on " & NomeTabella & ".idconto = conti.idconto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  left join contatti       on " & NomeTabella & ".idcontatto = contatti.idcontatto"

        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  inner join gruppicoge    on " & NomeTabella & ".idgruppo = gruppicoge.idgruppo"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  inner join valute        on " & NomeTabella & ".idValuta = valute.id"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  inner join progetti      on " & NomeTabella & ".idprogettorendiconto = progetti.id"

        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  left join elencosedi E   on " & NomeTabella & ".idsedecompetenza = E.idsede"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  left join elencosedi EE  on " & NomeTabella & ".idsedeamm = EE.idsede"
        VariabiliComuni.sql = VariabiliComuni.sql _
                    & vbCrLf & " order by " _
                    & vbCrLf & "  conti.contoreport ," _
                    & vbCrLf & " progetti.titolobreve" _
                    & vbCrLf & ", E.Città" _
                    & vbCrLf & ", EE.Città"
        ' Opens cs before a command is created on it; Cs_close releases it once the reader has
        ' been loaded into the table.
        Apri_Cs()

        Dim dtbl As DataTable
        dtbl = New DataTable

        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        ' Keeps the exact query text so the grid's contents can be exported with the same SQL.
        StringaExportDataGrid1 = Command01.CommandText
        dtbl.Clear()
        dtbl.Load(Command01.ExecuteReader())
        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim bindingSource As New BindingSource(dtbl, Nothing)
        DataGrid1.ReadOnly = False
        ' The columns are generated at this point, so the header-cell and font changes that follow
        ' must come after the binding.
        DataGrid1.DataSource = bindingSource
        If Not DataGrid1.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Wraps each header in an auto-filter header cell, which lets the user filter rows
                ' by that column's values.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command01)
        DataGrid1.ReadOnly = True
        ' Stays active to the end of the procedure, so a failure in the second query, the column
        ' layout or the row restore skips only that statement.
        On Error Resume Next
        ' The totals grid is built only when an account is chosen; otherwise DataGrid2 keeps its
        ' previous contents.
        If Not IsNothing.IsNt(C_Conto) Then
            VariabiliComuni.sql = "select "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  progetti.titolobreve, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  E.Città as Competenza,"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  EE.Città as Field,"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  valute.descrizione as Curr ,"

            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  sum(ImportoDepositi  -ImportoPrelievi) as Valuta  ,"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  Sum(EuroDepositi -EuroPrelievi) as Euro  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  from partitadoppia"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  inner join conti         on partitadoppia.idconto = conti.idconto"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  left join contatti       on partitadoppia.idcontatto = contatti.idcontatto"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  inner join valute        on partitadoppia.idValuta = valute.id"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  inner join progetti      on partitadoppia.idprogettorendiconto = progetti.id"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  left join elencosedi E   on partitadoppia.idsedecompetenza = E.idsede"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  left join elencosedi EE  on partitadoppia.idsedeamm = EE.idsede"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
            ' The range runs from the value MinoreStringaData derives from F_DataBilancio() up to
            ' the date typed in Data, both spliced into the SQL as text.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " datatransazione between " & MinoreStringaData(F_DataBilancio())
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and " & StringaData(Data.Text)
            ' The project filter is optional, but the account filter after it is always applied.
            If Not IsNothing.IsNt(C_Progetto) Then
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idprogettorendiconto = "
                VariabiliComuni.sql = VariabiliComuni.sql & C_Progetto
            End If
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ( conti.idconto =" & C_Conto
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ) "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " group by "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  progetti.titolobreve, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  E.Città ,"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  EE.Città,"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  valute.descrizione "
            ' Keeps a group if either net sum is non-zero. For example, deposits of 100 and
            ' withdrawals of 100 in both currency and euro drop the group, while a currency net of
            ' 0 with a euro net of 0.50 keeps it.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " having (SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) <>0  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " or SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)<>0)"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " order by "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " progetti.titolobreve ,"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " E.Città,"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " EE.Città"
            Apri_Cs()
            Dim dtbl2 As DataTable
            dtbl2 = New DataTable
            Command02 = cs.CreateCommand
            Command02.CommandText = sql
            StringaExportDataGrid2 = Command02.CommandText
            dtbl2.Clear()
            dtbl2.Load(Command02.ExecuteReader())
            Command02.Dispose()
            DataGrid2.InitializeLifetimeService()
            Dim bindingSource1 As New BindingSource(dtbl2, Nothing)
            DataGrid2.ReadOnly = False
            DataGrid2.DataSource = bindingSource1
            If Not DataGrid2.DataSource Is Nothing Then
                For Each column As DataGridViewColumn In DataGrid2.Columns
                    column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                    column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
                Next
            End If
            DataGrid2.RowTemplate.Height = 19
            Cs_close(cs, Command02)
            DataGrid2.ReadOnly = True
            On Error Resume Next
        End If
        On Error Resume Next
        ' At column level, only the four amount columns 6–9 are marked editable, and every other
        ' column is marked read-only.
        For i = 0 To 5
            DataGrid1.Columns(i).ReadOnly = True
        Next i
        For i = 6 To 9
            DataGrid1.Columns(i).ReadOnly = False
        Next i
        For i = 10 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i
        For i = 0 To DataGrid2.Columns.Count - 1

            DataGrid2.Columns(i).ReadOnly = True
        Next i

        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 100
        DataGrid1.Columns(3).Visible = False
        DataGrid1.Columns(2).Visible = False
        DataGrid1.Columns(4).HeaderText = "Chiudi"
        DataGrid1.Columns(4).Width = 70
        DataGrid1.Columns(5).Width = 70
        DataGrid1.Columns(6).Width = 100
        DataGrid1.Columns(7).Width = 100
        DataGrid1.Columns(8).Width = 100
        DataGrid1.Columns(9).Width = 100
        DataGrid1.Columns(6).HeaderText = "Saldo D Val"
        DataGrid1.Columns(7).HeaderText = "Saldo A Val"
        DataGrid1.Columns(8).HeaderText = "Saldo D €"
        DataGrid1.Columns(9).HeaderText = "Saldo A €"
        ' With the 22 columns selected, Count - 5 is 17, so this hides the id columns 10 through
        ' 17. Badge at 21 is hidden separately, leaving project and the two site names visible.
        For i = 10 To DataGrid1.Columns.Count - 5
            DataGrid1.Columns(i).Visible = False
        Next i
        DataGrid1.Columns(21).Visible = False
        ' Columns 18–20 are titolobreve, Competenza and Field.
        DataGrid1.Columns(18).HeaderText = "Progetto"
        DataGrid1.Columns(18).Width = 230
        DataGrid1.Columns(19).Width = 130
        DataGrid1.Columns(20).Width = 130
        For i = 6 To 9
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i

        ' DataGrid2 columns follow its SELECT order: project, competence site, field site and
        ' currency, then the two net totals at 4 and 5, which are formatted as money.
        DataGrid2.Columns(0).Width = 240
        DataGrid2.Columns(1).Width = 150
        DataGrid2.Columns(2).Width = 150
        DataGrid2.Columns(3).Width = 70
        For i = 4 To 5
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(i).Width = 100
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i
        On Error Resume Next
        ' Restores the earlier scroll position and selection from PosStart1/PosDgv1 and
        ' PosStart2/PosDgv2. On an empty grid or with a stale index, the failing statement is
        ' skipped.
        DataGrid1.Rows(0).Selected = False
        If Not IsNothing.IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
        On Error Resume Next
        If Not IsNothing.IsNt(PosDgv2) Then
            DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(0).Selected = False
            DataGrid2.Rows(PosDgv2).Selected = True
        End If
        ' Runs after all header texts above have been set, so whatever it changes is applied on
        ' top of them.
        TraduciPFormsCondDG_14.TraduciFormDataGrid_ChiusuraPatrimoniali()
    End Sub


End Class
