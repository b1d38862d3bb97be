' Shows the rows of the table named by NomeTabellaRR in the DataGridRisc grid. The user can toggle
' its Spunta and Loco bit columns and edit its ReportRateo and Rateo amounts, and the form shows
' the sums of those amounts over rows whose Spunta is 1. Grid events store the scroll position in
' PosStart1RR, the current row in PosDRR1RR and the row's IdTransazione in N_RigaRR. After each
' database write, RidimensionaRR reloads the grid and uses those fields to restore the view, then
' CalcolaTotaliRR recomputes the totals. The other two handlers rebuild the NomeTabellaUFC table
' or open another form, chosen from C_Progetto, C_Sede and F_UsaUic.
Imports System.Windows.Forms.DataGridView
Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form


    'Variabili per Div. Cambio



    Private Sub RidimensionaRR()

        ' Any failing step, such as a column index past the end of the result set, is skipped and
        ' the method goes on with the next line.
        On Error Resume Next


        ' The saved position is copied to locals before the data source is replaced, because grid
        ' events such as CellEnter write PosDRR1RR and PosStart1RR while rebinding; the copies are
        ' written back before the view is restored.
        Dim PosDD1 As Integer
        Dim PosStart1 As Integer
        PosDD1 = PosDRR1RR
        PosStart1 = PosStart1RR


        ' Column order here fixes the grid indexes used below: 0 IdTransazione, 1 Spunta, 2 Loco,
        ' 3 to 7 descriptive fields, 8 to 17 amounts, 18 ReportRateo, 19 Rateo, 20 Badge, 21
        ' ContoReport, 22 NomeConto and 23 to 26 the ids. Adding or moving a column shifts every
        ' index-based setting.
        sql = "select "
        sql = sql & vbCrLf & "IdTransazione "
        ' Spunta and Loco are cast to Bit so the DataTable column is Boolean and the grid builds
        ' check box columns for them.
        sql = sql & vbCrLf & " ,  Cast (( " & NomeTabellaRR & ".Spunta) as Bit) As Spunta "
        sql = sql & vbCrLf & "  , Cast (( " & NomeTabellaRR & ".Loco) as Bit) As Loco "
        sql = sql & vbCrLf & "  , E.città as Comp"
        sql = sql & vbCrLf & "  , TitoloBreve "
        sql = sql & vbCrLf & "  , DataFine "
        sql = sql & vbCrLf & "  , valute.descrizione "
        sql = sql & vbCrLf & "  , IsoValuta "
        sql = sql & vbCrLf & "  , ReportOneriProgetto"
        sql = sql & vbCrLf & "  , ReportOneriProgettoTotale "
        sql = sql & vbCrLf & "  , ReportProvProgetto"
        sql = sql & vbCrLf & "  , ReportOneriSTotale   "
        sql = sql & vbCrLf & "  , ReportProvSTotale"
        sql = sql & vbCrLf & "  , EuroOneriProgetto"
        sql = sql & vbCrLf & "  , EuroOneriProgettoTotale"
        sql = sql & vbCrLf & "  , ProvProgetto"
        sql = sql & vbCrLf & "  , OneriSTotale   "
        sql = sql & vbCrLf & "  , ProvSTotale "
        sql = sql & vbCrLf & "  , ReportRateo"
        sql = sql & vbCrLf & "  , Rateo"
        sql = sql & vbCrLf & "  , Badge   "
        sql = sql & vbCrLf & "  , C.ContoReport   "
        sql = sql & vbCrLf & "  , C.NomeConto   "
        sql = sql & vbCrLf & " , " & NomeTabellaRR & ".IdProgetto  "
        sql = sql & vbCrLf & " , " & NomeTabellaRR & ".IdValuta"
        sql = sql & vbCrLf & " , " & NomeTabellaRR & ".IdSedeCompetenza"
        sql = sql & vbCrLf & " , " & NomeTabellaRR & ".IdContoProventi"
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & "" & NomeTabellaRR & ""
        ' The inner joins drop rows whose currency, site or project has no match, while the LEFT
        ' join keeps rows with no proceeds account.
        sql = sql & vbCrLf & "  inner join valute on " & NomeTabellaRR & ".idValuta = valute.id"
        sql = sql & vbCrLf & "  inner join Elencosedi E on " & NomeTabellaRR & ".idsedecompetenza = E.idsede"
        sql = sql & vbCrLf & "  inner join Progetti PR on " & NomeTabellaRR & ".idprogetto = PR.id"
        sql = sql & vbCrLf & "  LEFT  join Conti C  on " & NomeTabellaRR & ".IdContoProventi = C.idConto"
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & "E.città "
        sql = sql & vbCrLf & ",  TitoloBreve"

        Apri_Cs()
        Dim dt As New DataTable
        Command01RR = cs.CreateCommand
        Command01RR.CommandText = sql
        StringaExportDataGridRR = ""
        ' Keeps the text of the grid query in StringaExportDataGridRR.
        StringaExportDataGridRR = Command01RR.CommandText
        dt.Clear()
        ' Loads every row into the DataTable before the command is disposed, so the grid does not
        ' depend on an open reader.
        dt.Load(Command01RR.ExecuteReader())
        Command01RR.Dispose()

        DataGridRisc.InitializeLifetimeService()


        Dim bindingsRR As New BindingSource(dt, Nothing)

        DataGridRisc.ReadOnly = False

        DataGridRisc.DataSource = bindingsRR



        If DataGridRisc.DataSource IsNot Nothing Then
            ' Each column gets programmatic sorting and an auto-filter header cell; the header
            ' text is read first because the new header cell replaces the one that held it.
            For Each column As DataGridViewColumn In DataGridRisc.Columns
                column.SortMode = DataGridViewColumnSortMode.Programmatic
                Dim TestoIntestazione As String = column.HeaderText

                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell
                column.HeaderCell.Value = TestoIntestazione
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12.2, GraphicsUnit.Pixel)

            Next

        End If

        DataGridRisc.RowTemplate.Height = 18

        Cs_close(cs, Command01RR)
        DataGridRisc.ReadOnly = False

        On Error Resume Next
        On Error Resume Next

        ' Colour order matters because later loops overwrite earlier ones: column 9 stays
        ' LightSkyBlue, column 8 ends LightGray, and columns 18 and 19 end LightGray even though
        ' they are set to LightCyan by name just before.
        With DataGridRisc
            For i = 0 To .Columns.Count - 1

                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next


            For i = 7 To 12
                .Columns(i).DefaultCellStyle.BackColor = Color.LightSkyBlue
            Next
            For i = 8 To 8
                .Columns(i).DefaultCellStyle.BackColor = Color.LightGray
            Next
            For i = 10 To 10
                .Columns(i).DefaultCellStyle.BackColor = Color.LightGray
            Next
            For i = 13 To 13
                .Columns(i).DefaultCellStyle.BackColor = Color.LightGray
            Next
            For i = 15 To 15
                .Columns(i).DefaultCellStyle.BackColor = Color.LightGray
            Next
            TotaliCurrRR.BackColor = Color.LightSkyBlue
            TotaliEuroRR.BackColor = Color.LightGray

            .Columns(1).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(2).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            .Columns("ReportRateo").DefaultCellStyle.BackColor = Color.LightCyan
            .Columns("ReportRateo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            .Columns("Rateo").DefaultCellStyle.BackColor = Color.LightCyan
            .Columns("Rateo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            For i = 18 To 19
                .Columns(i).DefaultCellStyle.BackColor = Color.LightGray
            Next

            ' Only columns 1, 2, 18 and 19 (Spunta, Loco, ReportRateo, Rateo) are left editable; 3
            ' to 17 and 20 onward are read-only.
            For i = 1 To 2
                DataGridRisc.Columns(i).ReadOnly = False
            Next


            For i = 3 To 17
                DataGridRisc.Columns(i).ReadOnly = True
            Next

            For i = 18 To 19
                DataGridRisc.Columns(i).ReadOnly = False
            Next

            For i = 20 To .Columns.Count - 1
                DataGridRisc.Columns(i).ReadOnly = True
            Next

        End With

        ' IdTransazione is hidden but still read by name from the row in every grid handler.
        DataGridRisc.Columns(0).Visible = False
        'posizioni

        DataGridRisc.Columns(1).Width = 50

        DataGridRisc.Columns(2).Width = 50
        DataGridRisc.Columns(3).Width = 120
        DataGridRisc.Columns(4).Width = 200
        DataGridRisc.Columns(5).Width = 80
        DataGridRisc.Columns(6).Width = 70
        DataGridRisc.Columns(7).Width = 70

        ' Column 18 is labelled as the difference of columns K and I, and column 19 as the
        ' difference of P and N.
        DataGridRisc.Columns(4).HeaderText = "Progetto"
        DataGridRisc.Columns(5).HeaderText = "Data" & Chr(13) & Chr(10) & "Chiusura"
        DataGridRisc.Columns(6).HeaderText = "Val."
        DataGridRisc.Columns(7).HeaderText = "Val.Report"
        DataGridRisc.Columns(8).HeaderText = "I" & Chr(13) & Chr(10) & "Report" & Chr(13) & Chr(10) & "Oneri Progettto"
        DataGridRisc.Columns(9).HeaderText = "J" & Chr(13) & Chr(10) & "Report" & Chr(13) & Chr(10) & "Oneri" & Chr(13) & Chr(10) & "Prog.+ONG"
        DataGridRisc.Columns(10).HeaderText = "K" & Chr(13) & Chr(10) & "Report" & Chr(13) & Chr(10) & "Proventi"
        DataGridRisc.Columns(11).HeaderText = "L" & Chr(13) & Chr(10) & "Report" & Chr(13) & Chr(10) & "Oneri" & Chr(13) & Chr(10) & "Prog.+ONG"
        DataGridRisc.Columns(12).HeaderText = "M" & Chr(13) & Chr(10) & "Report" & Chr(13) & Chr(10) & "Proventi"
        DataGridRisc.Columns(13).HeaderText = "N" & Chr(13) & Chr(10) & "Euro" & Chr(13) & Chr(10) & "Oneri Progettto"
        DataGridRisc.Columns(14).HeaderText = "O" & Chr(13) & Chr(10) & "Euro" & Chr(13) & Chr(10) & "Oneri" & Chr(13) & Chr(10) & "Prog.+ONG"
        DataGridRisc.Columns(15).HeaderText = "P" & Chr(13) & Chr(10) & "Euro" & Chr(13) & Chr(10) & "Proventi"
        DataGridRisc.Columns(16).HeaderText = "Q" & Chr(13) & Chr(10) & "Euro" & Chr(13) & Chr(10) & "Oneri" & Chr(13) & Chr(10) & "Prog.+ONG"
        DataGridRisc.Columns(17).HeaderText = "R" & Chr(13) & Chr(10) & "Euro" & Chr(13) & Chr(10) & "Proventi Progetto"
        DataGridRisc.Columns(18).HeaderText = "K - I" & Chr(13) & Chr(10) & "Val.Report"
        DataGridRisc.Columns(19).HeaderText = "P - N" & Chr(13) & Chr(10) & "Euro"

        ' Hides NomeConto and the four id columns; the handlers still read IdProgetto from these
        ' hidden cells.
        For i = 22 To DataGridRisc.Columns.Count - 1
            DataGridRisc.Columns(i).Visible = False
        Next

        ' Amount columns 8 to 19 show two decimals with grouping in the current culture's
        ' separators; 1234.5 displays as 1,234.50 under a period-decimal culture.
        For i = 8 To 19

            DataGridRisc.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridRisc.Columns(i).Width = 90
            DataGridRisc.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next


        DataGridRisc.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter


        For i = 17 To 17
        Next




        On Error Resume Next

        ' Clears the selection that binding leaves on the first row.
        DataGridRisc.Rows(0).Selected = False

        PosDRR1RR = PosDD1

        PosStart1RR = PosStart1
        ' When IsNt rejects the saved row index, the grid keeps its default scroll and selection.
        ' Otherwise it scrolls back to PosStart1RR and selects PosDRR1RR; for example, 40 and 45
        ' put row 40 at the top with row 45 highlighted.
        If Not IsNt(PosDRR1RR) Then
            DataGridRisc.FirstDisplayedScrollingRowIndex = PosStart1RR
            DataGridRisc.Rows(DataGridRisc.FirstDisplayedScrollingRowIndex).Selected = False

            DataGridRisc.Rows(0).Selected = False
            DataGridRisc.Rows(PosDRR1RR).Selected = True
        End If


    End Sub
    ''' <summary>
    ''' Sums ReportRateo and Rateo over rows with Spunta = 1, in two separate queries on the ADODB
    ''' connection cn. Both totals are set to 0.00 first, so any error jumps to the end and leaves
    ''' zero or the first total alone.
    ''' </summary>
    Private Sub CalcolaTotaliRR()


        On Error GoTo PROSEGUI1
        TotaliEuroRR.Text = FormatNumber(0, 2)
        TotaliCurrRR.Text = FormatNumber(0, 2)


        Dim rs0 As Recordset
        rs0 = New Recordset

        Dim SommaInCurr As Double

        sql = "Select sum(ReportRateo) As Saldo from " & NomeTabellaRR
        sql = sql & vbCrLf & " WHERE Spunta = 1 "

        rs0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        SommaInCurr = 0
        If Not rs0.EOF Then
            ' SUM over no matching rows returns NULL, which leaves the total at 0. Flagged rows
            ' holding 100.5 and 20 show 120.50.
            If Not IsDBNull(rs0.Fields("Saldo").Value) Then SommaInCurr = rs0.Fields("Saldo").Value
        End If

        TotaliCurrRR.Text = FormatNumber(SommaInCurr, 2)

        rs0.Close()
        rs0 = Nothing

        Dim rs1 As Recordset
        rs1 = New Recordset

        Dim Somma As Double

        sql = "Select sum(Rateo) As Saldo from " & NomeTabellaRR
        sql = sql & vbCrLf & " WHERE Spunta = 1 "

        rs1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        Somma = 0
        If Not rs1.EOF Then
            If Not IsDBNull(rs1.Fields("Saldo").Value) Then Somma = rs1.Fields("Saldo").Value
        End If

        TotaliEuroRR.Text = FormatNumber(Somma, 2)

        rs1.Close()
        rs1 = Nothing

PROSEGUI1:
    End Sub

    ''' <summary>
    ''' Opens one of five forms, tried in order: a project form when C_Progetto passes IsNt, then
    ''' the UIC site form, then the site form, then a free UIC form or a free form. Each branch
    ''' hides this form and resets Id_Progetto and Id_sede to 0.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) _
        Handles Button13.Click
        ' C_Progetto and C_Sede are copied into Id_Progetto and Id_sede before the chosen form is
        ' loaded.
        If Not IsNt(C_Progetto) Then Id_Progetto = C_Progetto
        If Not IsNt(C_Sede) Then Id_sede = C_Sede
        If Not IsNt(Id_Progetto) Then

            TreatForms.LoadForm("CambiReportApplica", True)
            ' The date fields are copied only after LoadForm has returned the target form.
            CambiReportApplica.DataInizio.Text = DataInizio.Text
            CambiReportApplica.DataFine.Text = DataFine.Text


            Me.Hide()


            Id_Progetto = 0
            Id_sede = 0
            Exit Sub
        End If
        If F_UsaUic() And Not IsNt(C_Sede) Then
            TreatForms.LoadForm("CambiApplicaUicSedi", True)
            CambiApplicaUicSedi.Datainizio.Text = DataInizio.Text
            CambiApplicaUicSedi.Datafine.Text = DataFine.Text
            Me.Hide()


            Id_Progetto = 0
            Id_sede = 0
            Exit Sub
        End If
        If Not IsNt(C_Sede) Then
            TreatForms.LoadForm("CambiApplicaInforEuroSedi", True)
            CambiApplicaInforEuroSedi.Datainizio.Text = DataInizio.Text
            CambiApplicaInforEuroSedi.Datafine.Text = DataFine.Text
            Me.Hide()


            Id_Progetto = 0
            Id_sede = 0
            Exit Sub
        End If

        If F_UsaUic() Then
            TreatForms.LoadForm("Cambi_ApplicaUICFree", True)
            Me.Hide()

            Id_Progetto = 0
            Id_sede = 0
        Else
            TreatForms.LoadForm("Cambi_ApplicaInforEuroFree", True)
            Me.Hide()

            Id_Progetto = 0
            Id_sede = 0
        End If

    End Sub

    Private Sub Button22_Click(sender As Object, e As EventArgs) _
        Handles Button22.Click
        ' Clears the project, account and currency choices and their text boxes before the table
        ' is rebuilt.
        C_ContoF = 0
        C_Progetto = 0
        C_valuta = 0
        DcProgettoL.Text = ""
        DataBItem.Text = ""
        DataValute.Text = ""

        ' If the table does not exist, the drop fails and control jumps to PROSEGUI, so the create
        ' always runs.
        On Error GoTo PROSEGUI
        cn.Execute("drop table " & NomeTabellaUFC)


PROSEGUI:
        ' Recreates the table empty, with an identity key, amounts as Decimal(18,2), the two rates
        ' TassoC and TassoRif as Decimal(18,4) and Sel defaulting to 0.
        sql = "CREATE TABLE [" & NomeTabellaUFC & "] ("
        sql = sql & vbCrLf & "  [IdTransazione] [int] IDENTITY (1,1) Not NULL "
        sql = sql & vbCrLf & " ,  [Debiti] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [DebitiE] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [Crediti] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [CreditiE] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [TassoC] [Decimal] (18,4)  NULL "
        sql = sql & vbCrLf & " ,  [TassoRif] [Decimal] (18,4)  NULL "
        sql = sql & vbCrLf & " ,  [OneriDiffCambio] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [ProventiDiffCambio] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [DiffCambioEsercizio] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [AperturaFondo] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [VariazioneFondo] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [FondoDiffCambio] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [DiffCambiNonReal] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [ProvGiroconto] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [SaldoGiroconto] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [Sel] [Bit] Not NULL Default '0' "
        sql = sql & vbCrLf & " ,  [IdValuta] [int] NULL "
        sql = sql & vbCrLf & " ,  [IdProgetto] [int] NULL "
        sql = sql & vbCrLf & " ,  [IDContoO] [int] NULL "
        sql = sql & vbCrLf & " ,  [IDContoP] [int] NULL "
        sql = sql & vbCrLf & " ,  [IDContoFA] [int] NULL "
        sql = sql & vbCrLf & " ,  [IDContoFP] [int] NULL "
        sql = sql & vbCrLf & " ,  [idprogettorendiconto] [int] NULL "
        sql = sql & vbCrLf & " ,  [IdSedeCompetenza] [int] NULL"
        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)

        ' Reloads the grid built on the new table and recomputes its totals.
        RidimensionaDataGridDiffC()

        CalcolaTotaliGDC()

    End Sub

    Private Sub DataGridRisc_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) _
        Handles DataGridRisc.ColumnHeaderMouseClick

        ' A header click can sort or filter, so the saved row index no longer points to the same
        ' record; resetting it to 0 makes the next reload select the first row.
        PosDRR1RR = 0

    End Sub

    ''' <summary>
    ''' Toggles the Spunta or Loco flag of the clicked row in the database, then reloads the grid
    ''' and totals. Clicks on other columns and on the header row end without changes.
    ''' </summary>
    Private Sub DataGridRisc_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) _
        Handles DataGridRisc.CellMouseClick
        On Error GoTo Prosegui1

        If DataGridRisc Is Nothing Then Exit Sub
        If IsNt(DataGridRisc.Rows.Count) Then Exit Sub
        If e.RowIndex < 0 Then Exit Sub


        Dim num1 As Integer
        Dim NomeCampo As String

        NomeCampo = DataGridRisc.Columns(e.ColumnIndex).Name


        If LCase(NomeCampo) <> "spunta" And LCase(NomeCampo) <> "loco" Then GoTo PROSEGUI1
        ' ControllaCheckCell gives the value that is then negated and stored; for example, a
        ' return of -1 writes 1.
        num1 = ControllaCheckCell(DataGridRisc, e.ColumnIndex)


        ' Saves scroll position, current row and its IdTransazione so RidimensionaRR can restore
        ' the view after the reload.
        PosStart1RR = DataGridRisc.FirstDisplayedScrollingRowIndex

        PosDRR1RR = DataGridRisc.CurrentRow.Index
        N_RigaRR = 0
        N_RigaRR = DataGridRisc.Rows(DataGridRisc.CurrentRow.Index).Cells("IdTransazione").Value

        Dim IdProgettoDG As Double
        IdProgettoDG = 0
        IdProgettoDG = DataGridRisc.Rows(DataGridRisc.CurrentRow.Index).Cells("IdProgetto").Value
        num1 = num1 * -1

        ' The column name is placed directly in the statement; only spunta or loco reach this
        ' point.
        sql = "update " & NomeTabellaRR & " set " & NomeCampo & "  = " & num1
        sql = sql & vbCrLf & "  where IdTransazione = " & N_RigaRR


        EseguiSqlComm(sql)

        ' A Loco change is also written to IncLoco of the row's project, taken from the hidden
        ' IdProgetto cell.
        If LCase(NomeCampo) = "loco" Then
            sql = "update Progetti set IncLoco  = " & num1
            sql = sql & vbCrLf & "  where Id = " & IdProgettoDG

            EseguiSqlComm(sql)
        End If

        RidimensionaRR()

        CalcolaTotaliRR()


PROSEGUI1:
    End Sub

    ''' <summary>
    ''' Records the position and the cell's value before editing into SalvaValore; errors reading
    ''' the value are skipped.
    ''' </summary>
    Private Sub DataGridRisc_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) _
        Handles DataGridRisc.CellBeginEdit
        PosStart1RR = DataGridRisc.FirstDisplayedScrollingRowIndex
        PosDRR1RR = 0
        PosDRR1RR = DataGridRisc.CurrentRow.Index
        N_RigaRR = 0
        N_RigaRR = DataGridRisc.Rows(DataGridRisc.CurrentRow.Index).Cells("IdTransazione").Value
        Dim NomeCampoR As String
        NomeCampoR = DataGridRisc.Columns(e.ColumnIndex).Name
        On Error Resume Next

        SalvaValore = DataGridRisc.Rows(PosDRR1RR).Cells(NomeCampoR).Value
    End Sub

    ''' <summary>
    ''' Writes an edited ReportRateo or Rateo value to the row identified by N_RigaRR, then reloads
    ''' the grid and totals. An edit to any other column reaches the reload without a write, so the
    ''' grid shows the stored value again.
    ''' </summary>
    Private Sub DataGridRisc_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) _
        Handles DataGridRisc.CellEndEdit
        If DataGridRisc Is Nothing Then Exit Sub
        If IsNt(DataGridRisc.Rows.Count) Then Exit Sub
        PosStart1RR = DataGridRisc.FirstDisplayedScrollingRowIndex

        PosDRR1RR = DataGridRisc.CurrentRow.Index

        ' A row with no IdTransazione has no database row to update.
        If IsNt(DataGridRisc.Rows(PosDRR1RR).Cells("IdTransazione").Value) Then
            Exit Sub
        End If

        Dim NomeCampo As String
        ' Totals are computed here from the stored values and again after the write.
        CalcolaTotaliRR()

        NomeCampo = DataGridRisc.Columns(e.ColumnIndex).Name

        On Error Resume Next

        Dim ValoreEdit As String
        ValoreEdit = DataGridRisc.Rows(PosDRR1RR).Cells(NomeCampo).Value


        On Error GoTo PROSEGUI1

        ' Numeric text has its periods turned into commas before CDec; "12.5" becomes "12,5",
        ' which CDec reads as 12.5 under a comma-decimal culture, and the result is stored back as
        ' text.
        If IsNumeric(ValoreEdit) Then
            ValoreEdit = Replace(ValoreEdit, ".", ",")
            Dim NuovoValore As Double
            NuovoValore = CDec(ValoreEdit)
            ValoreEdit = NuovoValore
        End If
        sql = sql & vbCrLf & "  , ReportRateo"
        sql = sql & vbCrLf & "  , Rateo"
        ' Like without wildcards matches the whole column name, so only ReportRateo enters this
        ' branch.
        If NomeCampo Like "ReportRateo" Then
            Dim NumeroNum As Double
            NumeroNum = ValoreEdit
            Dim rs1 As Recordset
            rs1 = New Recordset
            sql = "Select  " & NomeCampo & " from " & NomeTabellaRR
            sql = sql & vbCrLf & " where  IdTransazione=" & N_RigaRR

            ' A keyset recordset on the single row lets the new value be written through Fields(0)
            ' and Update.
            rs1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rs1.Fields(0).Value = NumeroNum

            rs1.Update()

            rs1.Close()
            rs1 = Nothing
            GoTo PROSEGUI3
        End If
        If NomeCampo Like "Rateo" Then
            Dim NumeroNum As Double
            NumeroNum = ValoreEdit
            Dim rs1 As Recordset
            rs1 = New Recordset
            sql = "Select  " & NomeCampo & " from " & NomeTabellaRR
            sql = sql & vbCrLf & " where  IdTransazione=" & N_RigaRR

            rs1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rs1.Fields(0).Value = NumeroNum

            rs1.Update()

            rs1.Close()
            rs1 = Nothing
            GoTo PROSEGUI3
        End If
PROSEGUI3:

        ' After the reload the position fields are read again from the rebuilt grid.
        RidimensionaRR()

        CalcolaTotaliRR()

        PosStart1RR = DataGridRisc.FirstDisplayedScrollingRowIndex

        PosDRR1RR = 0
        PosDRR1RR = DataGridRisc.CurrentRow.Index

        Exit Sub

PROSEGUI1:
    End Sub

    ''' <summary>
    ''' Each cell entry updates the saved position, N_RigaRR and SalvaValore; a DBNull cell leaves
    ''' SalvaValore as an empty string.
    ''' </summary>
    Private Sub DataGridRisc_CellEnter(sender As Object, e As DataGridViewCellEventArgs) _
        Handles DataGridRisc.CellEnter
        If DataGridRisc Is Nothing Then Exit Sub
        If IsNt(DataGridRisc.Rows.Count) Then Exit Sub
        PosStart1RR = DataGridRisc.FirstDisplayedScrollingRowIndex
        PosDRR1RR = 0
        PosDRR1RR = DataGridRisc.CurrentRow.Index
        N_RigaRR = DataGridRisc.Rows(DataGridRisc.CurrentRow.Index).Cells("IdTransazione").Value
        Dim NomeCampoR As String

        NomeCampoR = DataGridRisc.Columns(e.ColumnIndex).Name

        SalvaValore = ""
        If Not IsDBNull(DataGridRisc.Rows(PosDRR1RR).Cells(NomeCampoR).Value) Then SalvaValore = DataGridRisc.Rows(PosDRR1RR).Cells(NomeCampoR).Value
    End Sub


End Class
