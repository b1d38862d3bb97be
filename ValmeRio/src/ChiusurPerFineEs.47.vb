' Builds and shows three views of the exchange-difference records in the table named by
' NomeTabellaUFC: one row per record with site, project and currency, totals per site and
' currency, and totals per project and currency. Each method writes its query into the shared sql
' field, loads the result into a DataTable through a command made from the form's cs connection,
' binds it to its own grid, then styles the columns by fixed index, so each SELECT's column order
' and the indexes used later must change together. Each method makes its own grid the only visible
' one of the three and restores a row selection and scroll position from PosDgvDCPO1 and
' PosStartDCPO1. Every method runs under On Error Resume Next, so a failing statement is skipped
' and the rest still runs.
Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Detail view: one grid row per record, joined to currency, project and site. Only column 17
    ''' (SaldoGiroconto, headed Totale G/C) can be edited, and the record ids from column 19 on are
    ''' loaded but hidden.
    ''' </summary>
    Private Sub RidimensionaDataGridDiffC()
        ' With On Error Resume Next, a missing column index or an empty result does not stop the
        ' method: that statement is skipped and formatting goes on.
        On Error Resume Next
        Dim r1oPre As Integer = PosDgvDCPO1 ' salva la precedente
        Dim s1oPre As Integer = PosStartDCPO1
        ' After this and the next two lines, this grid is the only one of the three that is
        ' visible.
        DataGridDiffC.Visible = True
        DataGridDiffCComp.Visible = False
        DataGridDiffCCompPr.Visible = False
        sql = sql & vbCrLf & " Cast (( " & NomeTabellaUFC & ".Spunta) as Bit) As Spunta ,"

        ' The SELECT order fixes the column indexes used below: 0 Città, 1 TitoloBreve, 2
        ' Descrizione, 3-6 credit and debit, 7-8 rates, 9-17 difference and fund amounts, 18 Sel,
        ' 19-27 ids.
        sql = " SELECT   "
        sql = sql & vbCrLf & " ES.Città"
        sql = sql & vbCrLf & " , PR.TitoloBreve"
        sql = sql & vbCrLf & " , V.Descrizione"
        ' Each record's net balance lands on one side only. Crediti 100 with Debiti 30 shows
        ' Crediti 70 and Debiti 0. Crediti 30 with Debiti 100 shows Crediti 0 and Debiti 70. Equal
        ' amounts give 0 on both sides.
        sql = sql & vbCrLf & " , CASE WHen TDC.Crediti -TDC.Debiti > 0 THEN TDC.Crediti -TDC.Debiti ELSE 0 END as Crediti"
        sql = sql & vbCrLf & " , CASE WHen TDC.CreditiE -TDC.DebitiE > 0 THEN TDC.CreditiE -TDC.DebitiE ELSE 0 END as [Crediti Euro]"
        sql = sql & vbCrLf & " , CASE WHen TDC.Debiti - TDC.Crediti   > 0 THEN TDC.Debiti - TDC.Crediti  ELSE 0 END as Debiti"
        sql = sql & vbCrLf & " , CASE WHen TDC.DebitiE - TDC.CreditiE   > 0 THEN TDC.DebitiE - TDC.CreditiE  ELSE 0 END as [Debiti Euro]"
        sql = sql & vbCrLf & " ,  TassoC  "
        sql = sql & vbCrLf & " ,  TassoRif  "
        sql = sql & vbCrLf & " , TDC.OneriDiffCambio"
        sql = sql & vbCrLf & " , TDC.ProventiDiffCambio"
        sql = sql & vbCrLf & " , TDC.DiffCambioEsercizio"
        sql = sql & vbCrLf & " , TDC.AperturaFondo"
        sql = sql & vbCrLf & " , TDC.VariazioneFondo"
        sql = sql & vbCrLf & " , TDC.FondoDiffCambio"
        sql = sql & vbCrLf & " , TDC.DiffCambiNonReal"
        sql = sql & vbCrLf & " , TDC.ProvGiroconto"
        sql = sql & vbCrLf & " , TDC.SaldoGiroconto"
        sql = sql & vbCrLf & " , TDC.Sel"
        sql = sql & vbCrLf & " , TDC.IdValuta"
        sql = sql & vbCrLf & " , TDC.IdProgetto"
        sql = sql & vbCrLf & " , TDC.IDContoO"
        sql = sql & vbCrLf & " , TDC.IDContoP"
        sql = sql & vbCrLf & " , TDC.IDContoFA"
        sql = sql & vbCrLf & " , TDC.IDContoFP"
        sql = sql & vbCrLf & " , TDC.idprogettorendiconto"
        sql = sql & vbCrLf & " , TDC.IdSedeCompetenza"
        sql = sql & vbCrLf & " , TDC.IdTransazione"

        sql = sql & vbCrLf & " FROM   "
        sql = sql & vbCrLf & " " & NomeTabellaUFC & " AS TDC "
        ' These are inner joins, so a record with no matching currency, project or site is left
        ' out of this view.
        sql = sql & vbCrLf & " INNER JOIN valute AS V ON TDC.IdValuta = V.Id "
        sql = sql & vbCrLf & " INNER JOIN progetti AS PR ON TDC.idprogettorendiconto = PR.ID "
        sql = sql & vbCrLf & " INNER JOIN elencosedi AS ES ON TDC.IdSedeCompetenza = ES.IdSede"

        sql = sql & vbCrLf & " ORDER BY ES.Città, PR.TitoloBreve, V.Descrizione"

        Apri_Cs()
        Dim da As New DataTable
        CommandDCPO = cs.CreateCommand
        CommandDCPO.CommandText = sql

        ' The executed query text is kept in StringaExportCPO1, so that field holds the query of
        ' whichever of the three views ran last.
        StringaExportCPO1 = CommandDCPO.CommandText
        da.Clear()
        ' Load reads the whole result into memory, so the grid no longer needs the connection once
        ' this returns.
        da.Load(CommandDCPO.ExecuteReader())
        ' Only this view shows a load error to the user. After the message the method carries on
        ' with whatever the table holds.
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation)
        CommandDCPO.Dispose()
        DataGridDiffC.InitializeLifetimeService()
        Dim BSource As New System.Windows.Forms.BindingSource(da, Nothing)

        ' The grid as a whole must not be read-only, or the per-column setting below could not
        ' leave column 17 editable.
        DataGridDiffC.ReadOnly = False
        DataGridDiffC.DataSource = BSource

        ' The columns are generated from the bound table, so header cells and fonts can only be
        ' replaced after DataSource is set.
        If (Not (DataGridDiffC.DataSource Is Nothing)) Then
            Dim RiepilogoView As DataGridViewColumn
            For Each RiepilogoView In DataGridDiffC.Columns
                ' Each header cell is replaced by a filtering header cell built from the existing
                ' one.
                RiepilogoView.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(RiepilogoView.HeaderCell)
                RiepilogoView.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGridDiffC.RowTemplate.Height = 18
        ' The connection and command are closed only after binding. The rows stay available
        ' because they are already in the DataTable.
        Cs_close(cs, CommandDCPO)
        DataGridDiffC.ReadOnly = False

        On Error Resume Next

        With DataGridDiffC
            ' Every column first gets a yellow background. The listed columns are then set to
            ' gray, and column 17, the editable total, to cyan.
            For i = 0 To .Columns.Count - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next

            .Columns(4).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(6).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(8).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(11).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(14).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(15).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(16).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(17).DefaultCellStyle.BackColor = Color.LightCyan

            .Refresh()
        End With

        ' Locks every column except 17, SaldoGiroconto, so that is the one value the user can type
        ' in this view.
        For i = 0 To DataGridDiffC.Columns.Count - 1
            If i <> 17 Then
                DataGridDiffC.Columns(i).ReadOnly = True
            Else
                DataGridDiffC.Columns(i).ReadOnly = False
            End If
        Next
        DataGridDiffC.Columns(0).HeaderText = "Sede"
        DataGridDiffC.Columns(1).HeaderText = "Progetto"
        DataGridDiffC.Columns(2).HeaderText = "Val"
        DataGridDiffC.Columns(9).HeaderText = "Diff Cambio Oneri Registrati"
        DataGridDiffC.Columns(10).HeaderText = "Diff Cambio Proventi Registrati"
        DataGridDiffC.Columns(11).HeaderText = "Diff Cambio Esercizio"
        DataGridDiffC.Columns(12).HeaderText = "Fdo Diff C. Apertura"
        DataGridDiffC.Columns(13).HeaderText = "Fdo Diff C. Variazioni"
        DataGridDiffC.Columns(14).HeaderText = "Fdo Diff Cambio"
        DataGridDiffC.Columns(15).HeaderText = "Diff.Cami Non Real."
        DataGridDiffC.Columns(16).HeaderText = "G/C Proventi A Fdo"
        DataGridDiffC.Columns(17).HeaderText = "Totale G/C"
        ' Column 18 holds Sel and is set narrow and centered just below.
        DataGridDiffC.Columns(18).HeaderText = "Esegui"

        DataGridDiffC.Columns(0).Width = 100
        DataGridDiffC.Columns(1).Width = 180
        DataGridDiffC.Columns(2).Width = 50
        DataGridDiffC.Columns(18).Width = 50
        DataGridDiffC.Columns(18).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        ' Amounts get two decimals and width 90. The next loop runs afterwards, so columns 7 and
        ' 8, the two rates, end up with four decimals and width 80 instead.
        For i = 3 To 17
            DataGridDiffC.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridDiffC.Columns(i).Width = 90
            DataGridDiffC.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 7 To 8
            DataGridDiffC.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            DataGridDiffC.Columns(i).Width = 80
            DataGridDiffC.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' Hides the record id columns from 19 onward, IdValuta through IdTransazione.
        For i = 19 To DataGridDiffC.Columns.Count
            DataGridDiffC.Columns(i).Visible = False
        Next

        ' Column 16, ProvGiroconto, is loaded and formatted but hidden.
        For i = 16 To 16
            DataGridDiffC.Columns(i).Visible = False 'NON VISIBILE
        Next
        On Error Resume Next

        ' Clears the selection on the first row. When there are no rows this statement fails and
        ' is skipped.
        DataGridDiffC.Rows(0).Selected = False
        PosDgvDCPO1 = x
        PosStartDCPO1 = y

        ' When a saved row index is present, the grid scrolls so that PosStartDCPO1 is the top
        ' row, and only the row at PosDgvDCPO1 is selected. An index past the last row fails
        ' silently under On Error Resume Next.
        If Not IsNothing.IsNt(PosDgvDCPO1) Then
            DataGridDiffC.FirstDisplayedScrollingRowIndex = PosStartDCPO1
            DataGridDiffC.Rows(DataGridDiffC.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridDiffC.Rows(0).Selected = False
            DataGridDiffC.Rows(PosDgvDCPO1).Selected = True
        End If

    End Sub


    ''' <summary>
    ''' Per-site view: sums the records for each site, currency and Sel value. It has no project
    ''' column and no ids, and every column is read-only.
    ''' </summary>
    Private Sub RidimensionaDataGridDiffCComp()
        On Error Resume Next
        ' The row index and first visible row are captured here and written back just before the
        ' selection is restored.
        Dim r1oPre As Integer = PosDgvDCPO1 ' salva la precedente
        Dim s1oPre As Integer = PosStartDCPO1
        DataGridDiffC.Visible = False
        DataGridDiffCComp.Visible = True
        DataGridDiffCCompPr.Visible = False
        sql = sql & vbCrLf & " Cast (( " & NomeTabellaUFC & ".Spunta) as Bit) As Spunta ,"

        ' The columns here are 0 Città, 1 Descrizione, 2-5 credit and debit, 6-7 average rates,
        ' 8-16 summed amounts, 17 Sel. From the amounts on, each index is one lower than in the
        ' detail view.
        sql = " SELECT   "
        sql = sql & vbCrLf & " ES.Città"
        sql = sql & vbCrLf & " , V.Descrizione"
        ' The sum is taken before the sign test, so credits offset debits within a group. Records
        ' netting +50 and -80 give Crediti 0 and Debiti 30.
        sql = sql & vbCrLf & " , CASE WHen Sum(TDC.Crediti -TDC.Debiti) > 0 THEN Sum(TDC.Crediti -TDC.Debiti) ELSE 0 END as Crediti"
        sql = sql & vbCrLf & " , CASE WHen Sum(TDC.CreditiE -TDC.DebitiE) > 0 THEN Sum(TDC.CreditiE -TDC.DebitiE) ELSE 0 END as [Crediti Euro]"
        sql = sql & vbCrLf & " , CASE WHen Sum(TDC.Debiti - TDC.Crediti)   > 0 THEN Sum(TDC.Debiti - TDC.Crediti)  ELSE 0 END as Debiti"
        sql = sql & vbCrLf & " , CASE WHen Sum(TDC.DebitiE - TDC.CreditiE)   > 0 THEN Sum(TDC.DebitiE - TDC.CreditiE)  ELSE 0 END as [Debiti Euro]"
        ' Rates are plain averages over the group's records and are not weighted by amount.
        sql = sql & vbCrLf & " , Avg(TassoC) As TassoC  "
        sql = sql & vbCrLf & " , Avg(TassoRif) As TassoRif  "
        sql = sql & vbCrLf & " , Sum(TDC.OneriDiffCambio) AS OneriDiffCambio"
        sql = sql & vbCrLf & " , Sum(TDC.ProventiDiffCambio) AS ProventiDiffCambio"
        sql = sql & vbCrLf & " , Sum(TDC.DiffCambioEsercizio) AS DiffCambioEsercizio"
        sql = sql & vbCrLf & " , Sum(TDC.AperturaFondo) AS AperturaFondo"
        sql = sql & vbCrLf & " , Sum(TDC.VariazioneFondo) AS VariazioneFondo"
        sql = sql & vbCrLf & " , Sum(TDC.FondoDiffCambio) AS FondoDiffCambio"
        sql = sql & vbCrLf & " , Sum(TDC.DiffCambiNonReal) AS DiffCambiNonReal"
        sql = sql & vbCrLf & " , Sum(TDC.ProvGiroconto) AS ProvGiroconto"
        sql = sql & vbCrLf & " , Sum(TDC.SaldoGiroconto) AS SaldoGiroconto"
        sql = sql & vbCrLf & " ,  TDC.Sel"


        sql = sql & vbCrLf & " FROM   "
        sql = sql & vbCrLf & " " & NomeTabellaUFC & " AS TDC "
        ' Only currency and site are joined, so this view keeps records even when they have no
        ' matching project.
        sql = sql & vbCrLf & " INNER JOIN valute AS V ON TDC.IdValuta = V.Id "
        sql = sql & vbCrLf & " INNER JOIN elencosedi AS ES ON TDC.IdSedeCompetenza = ES.IdSede"

        ' Sel is part of the grouping, so a site and currency with records of both Sel values
        ' shows as two rows.
        sql = sql & vbCrLf & " GROUP BY ES.Città,  V.Descrizione,  TDC.Sel"

        sql = sql & vbCrLf & " ORDER BY ES.Città,  V.Descrizione,   TDC.Sel"

        Apri_Cs()
        Dim da As New DataTable
        CommandDCPO = cs.CreateCommand
        CommandDCPO.CommandText = sql

        StringaExportCPO1 = CommandDCPO.CommandText
        da.Clear()
        da.Load(CommandDCPO.ExecuteReader())
        CommandDCPO.Dispose()
        DataGridDiffCComp.InitializeLifetimeService()
        Dim BSource As New System.Windows.Forms.BindingSource(da, Nothing)

        DataGridDiffCComp.ReadOnly = False
        DataGridDiffCComp.DataSource = BSource

        If (Not (DataGridDiffCComp.DataSource Is Nothing)) Then
            Dim RiepilogoView As DataGridViewColumn
            For Each RiepilogoView In DataGridDiffCComp.Columns
                RiepilogoView.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(RiepilogoView.HeaderCell)
                RiepilogoView.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGridDiffCComp.RowTemplate.Height = 18
        Cs_close(cs, CommandDCPO)
        DataGridDiffCComp.ReadOnly = False

        On Error Resume Next

        With DataGridDiffCComp
            For i = 0 To .Columns.Count - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next

            ' Gray marks columns 3, 5, 7, 10 and 12. Cyan marks 13 and 14, the fund and
            ' unrealized-difference totals.
            .Columns(3).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(5).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(7).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(10).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(12).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(13).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(14).DefaultCellStyle.BackColor = Color.LightCyan
            .Refresh()
        End With

        ' Every column is read-only, so the totals of several records cannot be edited here.
        For i = 0 To DataGridDiffCComp.Columns.Count - 1
            DataGridDiffCComp.Columns(i).ReadOnly = True
        Next
        DataGridDiffCComp.Columns(0).HeaderText = "Sede"
        DataGridDiffCComp.Columns(1).HeaderText = "Val"
        DataGridDiffCComp.Columns(8).HeaderText = "Diff Cambio Oneri Registrati"
        DataGridDiffCComp.Columns(9).HeaderText = "Diff Cambio Proventi Registrati"
        DataGridDiffCComp.Columns(10).HeaderText = "Diff Cambio Esercizio"
        DataGridDiffCComp.Columns(11).HeaderText = "Fdo Diff C. Apertura"
        DataGridDiffCComp.Columns(12).HeaderText = "Fdo Diff C. Variazioni"
        DataGridDiffCComp.Columns(13).HeaderText = "Fdo Diff Cambio"
        DataGridDiffCComp.Columns(14).HeaderText = "Diff.Cambi Non Real."
        DataGridDiffCComp.Columns(15).HeaderText = "G/C Proventi A Fdo"
        DataGridDiffCComp.Columns(16).HeaderText = "Totale G/C"
        DataGridDiffCComp.Columns(17).HeaderText = "Esegui"

        DataGridDiffCComp.Columns(0).Width = 100
        DataGridDiffCComp.Columns(1).Width = 50
        DataGridDiffCComp.Columns(17).Width = 50
        DataGridDiffCComp.Columns(17).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        ' Same order as in the detail view: two decimals on 2-16 first, then four decimals on the
        ' rates at 6 and 7.
        For i = 2 To 16
            DataGridDiffCComp.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridDiffCComp.Columns(i).Width = 90
            DataGridDiffCComp.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 6 To 7
            DataGridDiffCComp.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            DataGridDiffCComp.Columns(i).Width = 80
            DataGridDiffCComp.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next


        ' Column 15, the summed ProvGiroconto, is hidden.
        For i = 15 To 15
            DataGridDiffCComp.Columns(i).Visible = False 'NON VISIBILE
        Next
        On Error Resume Next

        DataGridDiffCComp.Rows(0).Selected = False
        PosDgvDCPO1 = r1oPre
        PosStartDCPO1 = s1oPre

        ' The position fields are shared by all three views, so the saved indexes may point past
        ' this grid's rows. Any such statement fails and is skipped.
        If Not IsNothing.IsNt(PosDgvDCPO1) Then
            DataGridDiffCComp.FirstDisplayedScrollingRowIndex = PosStartDCPO1
            DataGridDiffCComp.Rows(DataGridDiffCComp.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridDiffCComp.Rows(0).Selected = False
            DataGridDiffCComp.Rows(PosDgvDCPO1).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Per-project view: the same totals as the per-site view, grouped by project title, currency
    ''' and Sel, with the same column layout.
    ''' </summary>
    Private Sub RidimensionaDataGridDiffCCompPr()
        On Error Resume Next
        Dim r1oPre As Integer = PosDgvDCPO1 ' salva la precedente
        Dim s1oPre As Integer = PosStartDCPO1
        DataGridDiffC.Visible = False
        DataGridDiffCCompPr.Visible = True
        DataGridDiffCComp.Visible = False
        sql = sql & vbCrLf & " Cast (( " & NomeTabellaUFC & ".Spunta) as Bit) As Spunta ,"

        sql = " SELECT   "
        ' Column 0 is the project title instead of the site, so the indexes below line up with the
        ' per-site view.
        sql = sql & vbCrLf & " Pr.TitoloBreve"
        sql = sql & vbCrLf & " , V.Descrizione"
        sql = sql & vbCrLf & " , CASE WHen Sum(TDC.Crediti -TDC.Debiti) > 0 THEN Sum(TDC.Crediti -TDC.Debiti) ELSE 0 END as Crediti"
        sql = sql & vbCrLf & " , CASE WHen Sum(TDC.CreditiE -TDC.DebitiE) > 0 THEN Sum(TDC.CreditiE -TDC.DebitiE) ELSE 0 END as [Crediti Euro]"
        sql = sql & vbCrLf & " , CASE WHen Sum(TDC.Debiti - TDC.Crediti)   > 0 THEN Sum(TDC.Debiti - TDC.Crediti)  ELSE 0 END as Debiti"
        sql = sql & vbCrLf & " , CASE WHen Sum(TDC.DebitiE - TDC.CreditiE)   > 0 THEN Sum(TDC.DebitiE - TDC.CreditiE)  ELSE 0 END as [Debiti Euro]"
        sql = sql & vbCrLf & " , Avg(TassoC) As TassoC  "
        sql = sql & vbCrLf & " , Avg(TassoRif) As TassoRif  "
        sql = sql & vbCrLf & " , Sum(TDC.OneriDiffCambio) AS OneriDiffCambio"
        sql = sql & vbCrLf & " , Sum(TDC.ProventiDiffCambio) AS ProventiDiffCambio"
        sql = sql & vbCrLf & " , Sum(TDC.DiffCambioEsercizio) AS DiffCambioEsercizio"
        sql = sql & vbCrLf & " , Sum(TDC.AperturaFondo) AS AperturaFondo"
        sql = sql & vbCrLf & " , Sum(TDC.VariazioneFondo) AS VariazioneFondo"
        sql = sql & vbCrLf & " , Sum(TDC.FondoDiffCambio) AS FondoDiffCambio"
        sql = sql & vbCrLf & " , Sum(TDC.DiffCambiNonReal) AS DiffCambiNonReal"
        sql = sql & vbCrLf & " , Sum(TDC.ProvGiroconto) AS ProvGiroconto"
        sql = sql & vbCrLf & " , Sum(TDC.SaldoGiroconto) AS SaldoGiroconto"
        sql = sql & vbCrLf & " ,  TDC.Sel"

        sql = sql & vbCrLf & " FROM   "
        sql = sql & vbCrLf & " " & NomeTabellaUFC & " AS TDC "
        sql = sql & vbCrLf & " INNER JOIN valute AS V ON TDC.IdValuta = V.Id "
        ' This view joins project instead of site. Records whose site has no match still count,
        ' while records without a matching project are dropped.
        sql = sql & vbCrLf & " INNER JOIN progetti AS PR ON TDC.idprogettorendiconto = PR.ID "

        ' As in the per-site view, a project and currency with records of both Sel values gives
        ' two rows.
        sql = sql & vbCrLf & " GROUP BY  Pr.TitoloBreve,  V.Descrizione,  TDC.Sel"
        sql = sql & vbCrLf & " ORDER BY  Pr.TitoloBreve,  V.Descrizione,   TDC.Sel"

        Apri_Cs()
        Dim da As New DataTable
        CommandDCPO = cs.CreateCommand
        CommandDCPO.CommandText = sql

        StringaExportCPO1 = CommandDCPO.CommandText
        da.Clear()
        da.Load(CommandDCPO.ExecuteReader())
        CommandDCPO.Dispose()
        DataGridDiffCCompPr.InitializeLifetimeService()
        Dim BSource As New System.Windows.Forms.BindingSource(da, Nothing)

        DataGridDiffCCompPr.ReadOnly = False
        DataGridDiffCCompPr.DataSource = BSource

        If (Not (DataGridDiffCCompPr.DataSource Is Nothing)) Then
            Dim RiepilogoView As DataGridViewColumn
            For Each RiepilogoView In DataGridDiffCCompPr.Columns
                RiepilogoView.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(RiepilogoView.HeaderCell)
                RiepilogoView.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGridDiffCCompPr.RowTemplate.Height = 18
        Cs_close(cs, CommandDCPO)
        DataGridDiffCCompPr.ReadOnly = False

        On Error Resume Next

        With DataGridDiffCCompPr
            For i = 0 To .Columns.Count - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next

            .Columns(3).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(5).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(7).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(10).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(12).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(13).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(14).DefaultCellStyle.BackColor = Color.LightCyan
            .Refresh()

        End With

        ' As in the per-site view, all columns are read-only.
        For i = 0 To DataGridDiffCCompPr.Columns.Count - 1
            DataGridDiffCCompPr.Columns(i).ReadOnly = True
        Next
        DataGridDiffCCompPr.Columns(0).HeaderText = "Progetto"
        DataGridDiffCCompPr.Columns(1).HeaderText = "Val"
        DataGridDiffCCompPr.Columns(8).HeaderText = "Diff Cambio Oneri Registrati"
        DataGridDiffCCompPr.Columns(9).HeaderText = "Diff Cambio Proventi Registrati"
        DataGridDiffCCompPr.Columns(10).HeaderText = "Diff Cambio Esercizio"
        DataGridDiffCCompPr.Columns(11).HeaderText = "Fdo Diff C. Apertura"
        DataGridDiffCCompPr.Columns(12).HeaderText = "Fdo Diff C. Variazioni"
        DataGridDiffCCompPr.Columns(13).HeaderText = "Fdo Diff Cambio"
        DataGridDiffCCompPr.Columns(14).HeaderText = "Diff.Cambi Non Real."
        DataGridDiffCCompPr.Columns(15).HeaderText = "G/C Proventi A Fdo"
        DataGridDiffCCompPr.Columns(16).HeaderText = "Totale G/C"
        DataGridDiffCCompPr.Columns(17).HeaderText = "Esegui"

        ' The project column is set wider than the site column of the other views, 150 against
        ' 100.
        DataGridDiffCCompPr.Columns(0).Width = 150
        DataGridDiffCCompPr.Columns(1).Width = 50
        DataGridDiffCCompPr.Columns(17).Width = 50
        DataGridDiffCCompPr.Columns(17).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        For i = 2 To 16
            DataGridDiffCCompPr.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridDiffCCompPr.Columns(i).Width = 90
            DataGridDiffCCompPr.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 6 To 7
            DataGridDiffCCompPr.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            DataGridDiffCCompPr.Columns(i).Width = 80
            DataGridDiffCCompPr.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next


        For i = 15 To 15
            DataGridDiffCCompPr.Columns(i).Visible = False 'NON VISIBILE
        Next
        On Error Resume Next

        DataGridDiffCCompPr.Rows(0).Selected = False
        PosDgvDCPO1 = r1oPre
        PosStartDCPO1 = s1oPre

        ' This restores the position with the same rule as the per-site view. Indexes left by
        ' another view's grid may not exist here, and those statements are skipped.
        If Not IsNothing.IsNt(PosDgvDCPO1) Then
            DataGridDiffCCompPr.FirstDisplayedScrollingRowIndex = PosStartDCPO1
            DataGridDiffCCompPr.Rows(DataGridDiffCCompPr.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridDiffCCompPr.Rows(0).Selected = False
            DataGridDiffCCompPr.Rows(PosDgvDCPO1).Selected = True
        End If


    End Sub


End Class
