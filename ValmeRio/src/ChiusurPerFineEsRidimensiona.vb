' Loads two period-end closing grids on the ChiusurPerFineEs form from SQL Server tables whose
' names are held in strings, then lays out their columns. RidimensionaC_Trasf reads the table
' named by NomeTabellaC_Trasf joined to progetti and binds it read-only. It then restores the
' scroll and selection kept in PosDgvC_trasf and PosStartC_trasf and fills the sent, received and
' balance totals through an ADODB recordset on cn. RidimensionaOneriaONG reads a caller-named
' table joined to accounts, projects and sites into a caller-supplied DataTable and leaves only
' the first column editable. Both open cs through Apri_Cs and close it with Cs_close.
Imports System.Data.SqlClient
Imports ClosedXML.Excel
Imports System.Drawing.Printing
Imports System.Drawing
Module ChiusurPerFineEsRidimensiona
    Public N_rigaC_Trasf As Double
    ''' <summary>
    ''' NomeTabellaC_Trasf must be set before RidimensionaC_Trasf runs, because it is concatenated
    ''' straight into both the grid query and the totals query.
    ''' </summary>
    Public NomeTabellaC_Trasf, NomeTabellaDareC_Trasf As String
    ''' <summary>
    ''' Row index to reselect and first row to scroll to when the transfer grid is rebuilt.
    ''' </summary>
    Public PosDgvC_trasf, PosStartC_trasf As Integer
    Public C_rigaCPO As Double
    Public CommandCPOA As New SqlCommand
    Dim Command01 As New SqlCommand
    ''' <summary>
    ''' Rebinds the transfer grid, formats its eight query columns by position, restores the
    ''' previous scroll and selection, and recomputes the totals boxes.
    ''' </summary>
    Public Sub RidimensionaC_Trasf(DataGridC_Trasf)
        ' With Resume Next every failing statement is skipped. For example, on an empty result
        ' Rows(0) raises an error and the method simply continues to the totals.
        On Error Resume Next
        '________________________________________________________________________________________________________________________
        Dim PosDgv As Integer = PosDgvC_trasf
        Dim PosStart As Integer = PosStartC_trasf
        '________________________________________________________________________________________________________________________
        sql = "select "
        sql += NomeTabellaC_Trasf & ".ID ,"
        sql += vbCrLf & "  titolobreve ,"
        sql += vbCrLf & "  Spunta ,"
        sql += vbCrLf & "  Inviato  ,"
        sql += vbCrLf & "  Ricevuto  ,"
        ' Balance is computed per row by the server. For example, Inviato 500 and Ricevuto 200
        ' give Saldo 300.
        sql += vbCrLf & "  Inviato-Ricevuto AS Saldo ,"
        sql += vbCrLf & "  progetti.IdDateProroga,"
        sql += NomeTabellaC_Trasf & ".IdProgetto  "
        sql += vbCrLf & " from "
        sql += NomeTabellaC_Trasf
        sql += vbCrLf & "  inner join progetti on "
        ' Inner join, so rows whose IdProgetto has no matching project do not appear in the grid.
        sql += NomeTabellaC_Trasf & ".IdProgetto = progetti.id"
        sql += vbCrLf & " order by "
        sql += vbCrLf & "  Titolobreve "
        '________________________________________________________________________
        Apri_Cs()

        Dim rst04 As New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        rst04.Clear()
        rst04.Load(Command01.ExecuteReader)

        Command01.Dispose()

        ChiusurPerFineEs.DataGridC_Trasf.InitializeLifetimeService()

        Dim bSource As New BindingSource(rst04, Nothing)
        ChiusurPerFineEs.DataGridC_Trasf.ReadOnly = False
        ChiusurPerFineEs.DataGridC_Trasf.DataSource = bSource
        ' Replaces each header with an auto-filter header cell, so every column can be filtered
        ' from the grid header.
        If DataGridC_Trasf.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGridC_Trasf.Columns
                'Set a new header cell
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                'Configures the font for each column, otherwise the header filters button won't be aligned
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGridC_Trasf.AutoResizeColumns

        DataGridC_Trasf.RowTemplate.Height = 19

        ' The SqlClient connection is closed here; the totals below use the separate ADODB
        ' connection cn.
        Cs_close(cs, Command01)

        With DataGridC_Trasf
            For i = 0 To .Columns.Count - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow

            Next
            ' Column 2 is Spunta, shaded differently from the other yellow columns.
            .Columns(2).DefaultCellStyle.BackColor = Color.LightCyan
        End With

        ChiusurPerFineEs.DataGridC_Trasf.ReadOnly = True
        '________________________________________________________________________________________________________________________
        On Error Resume Next
        On Error Resume Next

        For i = 0 To DataGridC_Trasf.Columns.Count - 1
            DataGridC_Trasf.Columns(i).ReadOnly = True
        Next
        ' Indexes follow the SELECT order: 0 ID, 1 titolobreve, 2 Spunta, 3–5 Inviato, Ricevuto
        ' and Saldo, 6 IdDateProroga, 7 IdProgetto.
        DataGridC_Trasf.Columns(0).Visible = False
        DataGridC_Trasf.Columns(1).Width = 270
        DataGridC_Trasf.Columns(2).Width = 70
        DataGridC_Trasf.Columns(7).Visible = False
        DataGridC_Trasf.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        '_________________________________________________________________________________
        For i = 3 To 5
            DataGridC_Trasf.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridC_Trasf.Columns(i).Width = 120
            DataGridC_Trasf.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        '_________________________________________________________________________________
        ChiusurPerFineEs.TDareC_Trasf.Text = FormatNumber(0, 2)
        ChiusurPerFineEs.TAvereC_Trasf.Text = FormatNumber(0, 2)
        ChiusurPerFineEs.BalanceC_Trasf.Text = FormatNumber(0, 2)

        '_________________________________________________________________________________
        On Error Resume Next
        '_________________________________________________________________________________

        DataGridC_Trasf.Rows(0).Selected = False
        PosDgvC_trasf = PosDgv
        PosStartC_trasf = PosStart
        '__________________________________________________________________________________________________________________________
        If IsNothing.IsNt(PosDgvC_trasf) = True Then GoTo EndImpostaStruttura
        DataGridC_Trasf.FirstDisplayedScrollingRowIndex = PosStartC_trasf
        DataGridC_Trasf.Rows(DataGridC_Trasf.FirstDisplayedScrollingRowIndex).Selected = False
        DataGridC_Trasf.Rows(0).Selected = False
        DataGridC_Trasf.Rows(PosDgvC_trasf).Selected = True
EndImpostaStruttura:
        Dim rs As ADODB.Recordset = rrcd3
        ' The sums run over the whole table without the progetti join, so they also count rows the
        ' grid leaves out.
        rs.Open("select sum(Inviato) as dare, sum(Ricevuto) as avere from " & NomeTabellaC_Trasf, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNothing.IsNt(rs("dare").Value) = False Then
                ChiusurPerFineEs.TDareC_Trasf.Text = FormatNumber(rs("dare").Value, 2)
            End If
            If IsNothing.IsNt(rs("avere").Value) = False Then
                ChiusurPerFineEs.TAvereC_Trasf.Text = FormatNumber(rs("avere").Value, 2)
            End If
            ' Balance is dare minus avere, read back from the formatted boxes. For example,
            ' 1,500.00 and 400.00 give 1,100.00.
            ChiusurPerFineEs.BalanceC_Trasf.Text =
                           FormatNumber(CDbl(ChiusurPerFineEs.TDareC_Trasf.Text) + 0 -
                                        (CDbl(ChiusurPerFineEs.TAvereC_Trasf.Text) + 0), 2)


        End If

        rs.Close()
        rs = Nothing
        On Error Resume Next
    End Sub

    Public StringaExportCPOA As String
    ''' <summary>
    ''' Fills RigheOaO from the table named by NomeTabellaOneriaONG and binds it to the form's
    ''' charges grid. Only the Sel column stays editable, and amounts and ID columns are shaped by
    ''' position.
    ''' </summary>
    Sub RidimensionaOneriaONG(DataGrGaOng1 As DataGridView, RigheOaO As DataTable, NomeTabellaOneriaONG As String)
        ' Until the switch to Resume Next below, an error jumps to rid. That handler shows the
        ' message, saves the SQL text and resumes at the next statement.
        On Error GoTo rid
        sql = "SELECT "
        sql += vbCrLf & " T.Sel"
        sql += vbCrLf & " ,E.Città"
        sql += vbCrLf & " ,P.TitoloBreve"
        sql += vbCrLf & " , T.IsoValuta"
        sql += vbCrLf & " , C.ContoReport"
        sql += vbCrLf & " , C.NomeConto"
        sql += vbCrLf & " , SaldoOneri"
        sql += vbCrLf & " , SaldoOneriE"
        sql += vbCrLf & " , GrandTot "
        sql += vbCrLf & " , GrandTotE"
        sql += vbCrLf & " , Badge  "
        sql += vbCrLf & " ,T.IdProgetto  "
        sql += vbCrLf & " ,T.IdSedeCompetenza "
        sql += vbCrLf & " ,T.IdConto  "
        sql += vbCrLf & " ,T.IdGruppo  "
        sql += vbCrLf & " ,T.Id as IdRiga"
        ' The table name is concatenated directly, and all three inner joins drop rows lacking a
        ' matching account, project or site.
        sql += vbCrLf & " FROM " & NomeTabellaOneriaONG & " AS T"
        sql += vbCrLf & " INNER Join Conti C on C.IdConto = T.idconto"
        sql += vbCrLf & " INNER Join Progetti P   on P.Id = T.idprogetto"
        sql += vbCrLf & " INNER Join ElencoSedi E on E.IdSede = T.IdSedeCompetenza"
        sql += vbCrLf & " ORDER BY"
        sql += vbCrLf & "  E.Città"
        sql += vbCrLf & " , P.TitoloBreve"
        sql += vbCrLf & " , T.IsoValuta"
        sql += vbCrLf & " , C.ContoReport"
        '_________________________________________________________________________________________________________________________


        Apri_Cs()
        CommandCPOA = cs.CreateCommand
        CommandCPOA.CommandText = sql

        ' Keeps the exact query text in a public field after each load.
        StringaExportCPOA = CommandCPOA.CommandText
        ' The caller's table is cleared before loading, so repeated calls replace its rows rather
        ' than appending to them.
        RigheOaO.Clear()
        RigheOaO.Load(CommandCPOA.ExecuteReader)

        CommandCPOA.Dispose()

        ChiusurPerFineEs.DataGrGaOng1.InitializeLifetimeService()
        Dim BsOneriaOng As New BindingSource(RigheOaO, Nothing)
        ChiusurPerFineEs.DataGrGaOng1.ReadOnly = False
        ChiusurPerFineEs.DataGrGaOng1.DataSource = BsOneriaOng

        If DataGrGaOng1.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrGaOng1.Columns
                'Set a new header cell
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                'Configures the font for each column, otherwise the header filters button won't be aligned
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGrGaOng1.AutoResizeColumns
        DataGrGaOng1.RowTemplate.Height = 18
        Cs_close(cs, CommandCPOA)

        '____________________________________________________________________________
        ChiusurPerFineEs.DataGrGaOng1.ReadOnly = False


        ' From here on, formatting errors such as a missing column index are skipped silently
        ' rather than reported through rid.
        On Error Resume Next
        With DataGrGaOng1
            ' Column 0 is Sel, the only one left editable, so the user can tick rows while the
            ' grid itself is not read-only.
            For i = 0 To 0
                .Columns(i).DefaultCellStyle.BackColor = Color.White
                .Columns(i).ReadOnly = False

            Next

            For i = 1 To .Columns.Count - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
                .Columns(i).ReadOnly = True

            Next
            .Refresh()
        End With
        '_______________________________________________________________________________

        DataGrGaOng1.Columns(0).HeaderText = "Sel"
        DataGrGaOng1.Columns(1).HeaderText = "Sede"
        DataGrGaOng1.Columns(2).HeaderText = "Progetto"
        DataGrGaOng1.Columns(3).HeaderText = "Val Report"

        DataGrGaOng1.Columns(4).HeaderText = "B.Line"
        DataGrGaOng1.Columns(5).HeaderText = "B.Line"
        DataGrGaOng1.Columns(6).HeaderText = "Oneri"
        DataGrGaOng1.Columns(7).HeaderText = "Oneri Euro"
        DataGrGaOng1.Columns(8).HeaderText = "Saldo"
        DataGrGaOng1.Columns(9).HeaderText = "Saldo Euro"

        DataGrGaOng1.Columns(0).Width = 50
        DataGrGaOng1.Columns(1).Width = 140
        DataGrGaOng1.Columns(2).Width = 220
        DataGrGaOng1.Columns(3).Width = 50
        DataGrGaOng1.Columns(4).Width = 90
        DataGrGaOng1.Columns(5).Width = 250

        ' Columns 6–9 are SaldoOneri, SaldoOneriE, GrandTot and GrandTotE, formatted with two
        ' decimals.
        For i = 6 To 9
            DataGrGaOng1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrGaOng1.Columns(i).Width = 120
            DataGrGaOng1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' Hides SaldoOneri and GrandTot, so only the euro amounts are shown.
        For i = 6 To 6
            DataGrGaOng1.Columns(i).Visible = False
        Next

        For i = 8 To 8
            DataGrGaOng1.Columns(i).Visible = False
        Next

        ' Hides IdProgetto, IdSedeCompetenza, IdConto, IdGruppo and IdRiga. Badge, at column 10,
        ' stays visible.
        For i = 11 To DataGrGaOng1.Columns.Count - 1
            DataGrGaOng1.Columns(i).Visible = False
        Next


        '_________________________________________________________________________________
EndRid:
        Exit Sub
rid:
        MsgBox(Err.Description)
        ' Writes the failing SQL to a text file through SalvaInTxtComando before execution
        ' resumes.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Module
