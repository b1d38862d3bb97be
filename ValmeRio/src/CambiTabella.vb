' Maintains the per-project table of exchange rates (cambi), each row giving a currency, a start
' and end date and a rate. DataGrid1 lists the selected project's rates, DataGrid2 lists
' spreadsheet rows that could not be imported, and DataGridMiss lists ledger dates that no rate
' covers yet. The fields are filled in the order project, currency, Inizio, Fine, Tasso, and Enter
' in Tasso saves through Salvataggio, then Azzera clears the fields and reloads the grids. The
' selected project and currency in C_Progetto and C_Valuta, and the edited row in C_cambio, drive
' every query. PosDgv1 and PosStart1 bring back the selected row and the scroll position after
' each reload.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports Microsoft
Friend Class CambiTabella
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' C_cambio is the id of the cambi row loaded for editing. Salvataggio and Azzera set it back
    ''' to 0, and Salvataggio asks IsNt whether to update that row or add a new one.
    ''' </summary>
    Dim C_cambio, C_Valuta, C_Sede As Double
    Public WithEvents Elenco As New DataTable
    Dim Command As New SqlClient.SqlCommand
    ''' <summary>
    ''' The last query text sent to DataGrid1 and to DataGridMiss, kept by Ridimensiona and
    ''' RidimensionaMiss.
    ''' </summary>
    Private StringaExportDataGrid1 As String
    Private StringaExportDataGrid2 As String
    Private C_Progetto As Double
    ''' <summary>
    ''' ImportoConVirgola carries the Tasso text through ControllaVirgolaSei. valida is passed to
    ''' Formatta_data with the date text and read straight afterwards as the verdict on that date.
    ''' </summary>
    Dim ImportoConVirgola As String, valida As Boolean
    Private Val_Data As String
    Private Salvataggio_dati As Boolean
    ''' <summary>
    ''' Salvataggio sets this on a rejected date. Tasso_KeyPress clears it before the call and
    ''' checks it afterwards to decide whether to clear the fields.
    ''' </summary>
    Private Errore As Boolean
    ''' <summary>
    ''' PosStart1 is the first row shown and PosDgv1 is the current row index. Both are captured
    ''' before a grid reload and applied again to every grid that is rebuilt.
    ''' </summary>
    Private PosStart1 As Double
    Private PosDgv1 As Double
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    ''' <summary>
    ''' Stores the chosen project id and moves on to the currency. SelectedIndexChanged reloads the
    ''' grids, so this handler does not.
    ''' </summary>
    Private Sub DcProgettoL1_SelectionChangeCommitted(sender As Object, e As System.EventArgs) Handles DcProgettoL1.SelectionChangeCommitted
        If DcProgettoL1.SelectedValue Is Nothing Then Exit Sub
        C_Progetto = DcProgettoL1.SelectedValue
        DcProgettoL1.Text = DcProgettoL1.GetItemText(DcProgettoL1.SelectedItem)
        DCValute.Focus()

    End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) moves on to the currency only once a project is set. Handled stops the
    ''' key from also reaching the combo.
    ''' </summary>
    Private Sub DcProgettoL1_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL1.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNt(C_Progetto) Then
                DCValute.Focus()
            End If
        End If

    End Sub
    ''' <summary>
    ''' On entry, a project value for which IsNt holds is set to 0 before its title is looked up.
    ''' The whole text is selected, so typing replaces it.
    ''' </summary>
    Private Sub DcProgettoL1_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL1.Enter
        Dim nt As Boolean
        nt = IsNt(C_Progetto)
        If nt Then
            C_Progetto = 0
        End If
        DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        With DcProgettoL1
            .Select(0, Len(DcProgettoL1.Text))
        End With
    End Sub
    ''' <summary>
    ''' Fills the project combo with every project sorted by short title, with id as the value. A
    ''' failing title lookup leaves the text as it is.
    ''' </summary>
    Private Sub CaricaDcProgettiL()
        If IsNt(C_Progetto) Then C_Progetto = 0

        sql = "Select id,titolobreve from progetti order by titolobreve"

        CaricaCB(DcProgettoL1, sql, "TitoloBreve", "id")

        On Error Resume Next
        On Error Resume Next
        DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)


    End Sub
    ''' <summary>
    ''' Takes the committed currency id, shows its description from valute and moves focus on to the
    ''' start date.
    ''' </summary>
    Private Sub DCValute_SelectionChangeCommitted(sender As Object, e As System.EventArgs) Handles DCValute.SelectionChangeCommitted
        If DCValute.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_Valuta = DCValute.SelectedValue
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)

        Dim nt As Boolean
        nt = IsNt(C_Valuta)
        If (Not nt) Then
            DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
            Inizio.Focus()
        End If

    End Sub
    ''' <summary>
    ''' With no currency chosen, C_Valuta starts at 1001. This is the same id that RidimensionaMiss
    ''' leaves out of its missing-rate search.
    ''' </summary>
    Private Sub CaricaDcValute()

        Dim nt2 As Boolean
        nt2 = IsNt(C_Valuta)
        If nt2 Then
            C_Valuta = 1001
        End If
        sql = "select ID, descrizione from valute order by descrizione"


        CaricaCB(DCValute, sql, "Descrizione", "ID")

        On Error Resume Next
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
    End Sub
    ''' <summary>
    ''' Falls back to 1001 as CaricaDcValute does, then selects the description so typing replaces
    ''' it.
    ''' </summary>
    Private Sub DCValute_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
        Dim nt As Boolean
        nt = IsNt(C_Valuta)
        If nt Then
            C_Valuta = 1001
        End If
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        DCValute.Select(0, Len(DCValute.Text))

    End Sub
    ''' <summary>
    ''' Enter or Tab moves on to the start date only when a currency id is set.
    ''' </summary>
    Private Sub DCValute_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True

            Dim nt As Boolean
            nt = IsNt(C_Valuta)
            If (Not nt) Then
                DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
                Inizio.Focus()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Applies the project's rates to its data. The first question cancels everything. The second
    ''' decides only whether the date choices and site settings are written to the project before
    ''' the rates are applied.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Cursor = Cursors.AppStarting

        ' DataRep and DataFat are read from the option button and the check box before the
        ' Applica_NewTassi calls, which run after these lines.
        DataRep = False
        If Option51.Checked Then
            DataRep = True
        End If

        If MsgBox(S_ApplicoCambio, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        If MsgBox(S_AskUpdateParTassi, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then


            ' The project settings are written here only when the second question is answered Yes.
            SalvaQualeCambioProgetto(C_Progetto, 3)

            SalvaDataCambiProgetto(C_Progetto, Option51, Check2)


            cn.Execute("UPDATE CambiFissi Set  idSedeLocale = " & Id_SedeGlobale & " WHERE IdProgetto=" & C_Progetto)
            ' FieldPrev records whether the current site is the one with id 1. For example,
            ' Id_SedeGlobale = 3 stores 1, and Id_SedeGlobale = 1 stores 0.
            If Id_SedeGlobale <> 1 Then
                cn.Execute("UPDATE PROGETTI Set  FieldPrev =1 WHERE Id=" & C_Progetto)
            Else
                cn.Execute("UPDATE PROGETTI Set  FieldPrev =0 WHERE Id=" & C_Progetto)
            End If

        End If
        DataFat = False
        If Check2.CheckState = CheckState.Checked Then
            DataFat = True
        End If

        ' The table rates are applied first, then the report rates with the fixed currency 1001
        ' and "Euro". The 3 also matches the value saved by SalvaQualeCambioProgetto above.
        Applica_NewTassiEuro(C_Progetto, 0, 3, "", "", False, False, False)
        Applica_NewTassiReport(C_Progetto, "", "", 3, "Euro", 1001)


        ' DataFat goes back to True after the apply, whatever the check box says. RidimensionaMiss
        ' then reads it again from Check2.
        DataFat = True

        Ridimensiona()
        RidimensionaMiss()

        Me.Cursor = Cursors.Default
        MsgBox("Done!!!!")



    End Sub
    ''' <summary>
    ''' Deletes the rate on the grid's current row after a confirmation. The row and scroll position
    ''' are kept first so the reload can return to them.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        PosDgv1 = DataGrid1.CurrentRow.Index


        Dim nt As Boolean
        nt = IsNt(DataGrid1.Rows(PosDgv1).Cells("id").Value)
        If (Not nt) Then

            On Error Resume Next

            C_cambio = DataGrid1.Rows(PosDgv1).Cells("id").Value
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = PosDgv1
        End If
        Dim nt2 As Boolean
        nt2 = IsNt(C_cambio)
        If nt2 Then Exit Sub


        If Not (MsgBox(S_Delete, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes) Then
            Exit Sub
        End If

        ' Only the one cambi row with that id is removed. C_cambio keeps the id, and Salvataggio
        ' handles a missing row by adding a new one.
        TblInput = "delete from cambi where id =" & C_cambio
        cn.Execute(TblInput)

        On Error Resume Next

        Ridimensiona()
        RidimensionaMiss()


    End Sub
    Private Sub Command35_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click
        Me.Close()

    End Sub
    Private Sub Fine_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Fine.Enter
        With Fine
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab passes the end date to Formatta_data. A valid result replaces the text with the
    ''' formatted value, and an unaccepted non-empty text is selected. Focus then goes to the rate
    ''' field.
    ''' </summary>
    Private Sub Fine_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Fine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then

            Val_Data = Fine.Text
            Formatta_data(Val_Data, valida)
            Dim nt As Boolean
            nt = IsNt(Val_Data)
            If (Not valida) And (Not nt) Then

                With Fine
                    .Select(0, Len(.Text))
                End With

                Fine.Focus()

            ElseIf valida Then

                Fine.Text = Val_Data

            End If
            eventArgs.Handled = True
            Tasso.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Startup order is translate, take the global project, fill both combos, correct the rate
    ''' data, read the project's date options, and load the grids. On Error Resume Next skips any
    ''' step that fails.
    ''' </summary>
    Private Sub CambiTabella_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        TraduciFormCambiTabella()
        If Not IsNt(Id_Progetto) Then C_Progetto = Id_Progetto

        CaricaDcValute()
        CaricaDcProgettiL()

        DataFat = True
        ' These two updates cover every project in cambi. A NULL TassoCalcolato becomes 0 and a
        ' Tasso of 0 becomes 1, so the rates read later are never missing or zero.
        TblInput3 = "update cambi set tassocalcolato = 0 where tassocalcolato is null"
        EseguiSqlComm(TblInput3)
        TblInput3 = "update cambi set tasso = 1 where tasso =0"
        EseguiSqlComm(TblInput3)

        Close_rrcd()
        DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        Me.Cursor = Cursors.AppStarting

        ' The project's UseDDoc flag sets Check2 and DataFat, and UseDReport picks Option51 over
        ' Option50 and sets DataRep. These are the same choices RidimensionaMiss reads back from
        ' the controls.
        If Not IsNt(Id_Progetto) Then
            TblOutput = "SELECT * FROM progetti"
            TblOutput = TblOutput & "  where id = "
            TblOutput = TblOutput & Id_Progetto
            rrcd0.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then
                On Error Resume Next
                If rrcd0.Fields("UseDDoc").Value Then

                    Check2.CheckState = CheckState.Checked
                    DataFat = True
                Else
                    Check2.CheckState = CheckState.Unchecked
                    DataFat = False
                End If
                If rrcd0.Fields("UseDReport").Value Then
                    Option50.Checked = False
                    Option51.Checked = True
                    DataRep = True
                Else
                    Option51.Checked = False
                    Option50.Checked = True
                    DataRep = False

                End If

            End If

            rrcd0.Close()
        End If
        Me.Cursor = Cursors.Default


        ' The grids are loaded only when a project came in from Id_Progetto. Otherwise they wait
        ' for a project to be picked.
        If Not IsNt(Id_Progetto) Then
            C_Progetto = Id_Progetto
            Ridimensiona()
            RidimensionaMiss()
        End If
    End Sub
    ''' <summary>
    ''' Loads the selected project's rates into DataGrid1, with only the Tasso column editable. The
    ''' column settings below go by position, so they depend on the order of the SELECT list:
    ''' IdValuta, Progetto, Descrizione, Inizio, Fine, Tasso, ERR, TassoCalcolato, IdProgetto,
    ''' IdValuta, id.
    ''' </summary>
    Private Sub Ridimensiona()

        On Error Resume Next
        If IsNt(C_Progetto) Then
            Exit Sub

        End If

        DataGrid1.Visible = True
        sql = "SELECT  "
        sql = sql & vbCrLf & " valute.ID as IdValuta,"
        sql = sql & vbCrLf & " Progetti.TitoloBreve as Progetto,"
        sql = sql & vbCrLf & " valute.Descrizione, "
        sql = sql & vbCrLf & " CA.Inizio, "
        sql = sql & vbCrLf & " CA.Fine, "
        sql = sql & vbCrLf & " CA.Tasso, "
        ' ERR is 1 when more than one cambi row has the same currency, project and start date. For
        ' example, two rows for one currency both starting on the same day are both flagged,
        ' whatever their rates or end dates.
        sql = sql & vbCrLf & " CAST( CASE WHEN "
        sql = sql & vbCrLf & "          (SELECT Count(Inizio) "
        sql = sql & vbCrLf & "              FROM cambi CF"
        sql = sql & vbCrLf & "              WHERE IdValuta= CA.idvaluta"
        sql = sql & vbCrLf & "              AND IdProgetto = CA.IdProgetto"
        sql = sql & vbCrLf & "              AND Inizio= CA.Inizio)"
        sql = sql & vbCrLf & " > 1 THEN 1 ELSE 0 END AS BIT) AS ERR,"
        sql = sql & vbCrLf & " CA.TassoCalcolato, "
        sql = sql & vbCrLf & " CA.IdProgetto, "
        sql = sql & vbCrLf & " CA.IdValuta, "
        sql = sql & vbCrLf & " CA.id "
        sql = sql & vbCrLf & " FROM  (cambi as CA"
        sql = sql & vbCrLf & " INNER JOIN progetti ON CA.IdProgetto = progetti.ID)"
        sql = sql & vbCrLf & " INNER JOIN valute ON CA.IdValuta = valute.Id "
        If Not IsNt(C_Progetto) Then sql = sql & vbCrLf & " where Progetti.id=" & C_Progetto
        ' The GROUP BY includes CA.id, so it never merges two rate rows. Each cambi row stays a
        ' line of its own.
        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " valute.ID,"
        sql = sql & vbCrLf & " Progetti.TitoloBreve,"
        sql = sql & vbCrLf & " valute.Descrizione, "
        sql = sql & vbCrLf & " CA.Inizio, "
        sql = sql & vbCrLf & " CA.Fine, "
        sql = sql & vbCrLf & " CA.Tasso, "
        sql = sql & vbCrLf & " CA.TassoCalcolato, "
        sql = sql & vbCrLf & " CA.IdProgetto, "
        sql = sql & vbCrLf & " CA.IdValuta, "
        sql = sql & vbCrLf & " CA.id "
        sql = sql & vbCrLf & " ORDER BY Progetti.TitoloBreve, valute.Descrizione, CA.Inizio"


        Apri_Cs()
        Dim Elenco As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql

        ' Keeps the query text before it runs, so it is there even if the load fails.
        StringaExportDataGrid1 = Command.CommandText

        Elenco.Clear()

        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()

        ' A BindingSource over the loaded table lets the auto-filter header cells filter the rows.
        ' Every column gets such a header below.
        Dim elencob As New BindingSource(Elenco, Nothing)

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = elencob

        If DataGrid1.DataSource IsNot Nothing Then
            For Each c As DataGridViewColumn In DataGrid1.Columns
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command)

        DataGrid1.ReadOnly = False
        On Error Resume Next
        ' Column 0 is the first IdValuta. Columns 7 to 10 are hidden below, so the user sees
        ' project, currency, the two dates, the rate and ERR.
        DataGrid1.Columns(0).Visible = False

        With DataGrid1
            For i = 0 To 4
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow

            Next i
            ' Column 5, the Tasso value, is the only white and writable column. CellEndEdit saves
            ' edits made to it.
            For i = 5 To 5
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next i
            For i = 6 To .Columns.Count - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next i
            For i = 0 To 4
                .Columns(i).ReadOnly = True
            Next i
            For i = 5 To 5
                .Columns(i).ReadOnly = False
            Next i
            For i = 6 To .Columns.Count - 1
                .Columns(i).ReadOnly = True

            Next i
        End With


        DataGrid1.Columns(1).HeaderText = "Project"
        DataGrid1.Columns(1).Width = 280
        DataGrid1.Columns(2).HeaderText = "Currency"
        DataGrid1.Columns(2).Width = 70
        DataGrid1.Columns(3).HeaderText = " FROM "
        DataGrid1.Columns(3).Width = 90
        DataGrid1.Columns(4).Width = 90
        DataGrid1.Columns(4).HeaderText = "Up to"
        ' Six decimal places, so a stored 1.2345 shows as 1.234500.
        DataGrid1.Columns(5).DefaultCellStyle.Format = "#,##0.000000"
        DataGrid1.Columns(5).HeaderText = "Exchange rate to be used"

        For i = 3 To 5

            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 6 To 6
            DataGrid1.Columns(i).Width = 50
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Next
        DataGrid1.Columns(7).Visible = False
        DataGrid1.Columns(8).Visible = False
        DataGrid1.Columns(9).Visible = False
        DataGrid1.Columns(10).Visible = False

        DataGrid1.Columns("Err").Visible = True


        Call TraduciFormDataGrid_CambiTabella()
        DataGrid1.Columns(6).HeaderText = "Err"
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' Restores the scroll position and the selected row saved before the reload. If that row
        ' is gone, the error is ignored.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

    End Sub
    ''' <summary>
    ''' Shows the rows left in this computer's TempCambi table after an import, which are those
    ''' missing a currency id, start, end or rate. The constants 'Missing Code', 0 and 0 fill the
    ''' eleven columns in the same order as DataGrid1, so the same column indexes and headers fit.
    ''' </summary>
    Private Sub RidimensionaErrori()

        On Error Resume Next
        If IsNt(C_Progetto) Then
            Exit Sub

        End If
        sql = "SELECT  "
        sql = sql & vbCrLf & " CA.IdValuta,"
        sql = sql & vbCrLf & " Progetti.TitoloBreve as Progetto,"
        sql = sql & vbCrLf & " CA.ColIsoValuta, "
        sql = sql & vbCrLf & " CA.ColInizio, "
        sql = sql & vbCrLf & " CA.ColFine, "
        sql = sql & vbCrLf & " CA.ColTasso, "
        sql = sql & vbCrLf & " 'Missing Code' AS ERR,"
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " CA.IdProgetto, "
        sql = sql & vbCrLf & " CA.IdValuta, "
        sql = sql & vbCrLf & " 0 "

        ' The LEFT JOIN keeps a row even when its project id matches no project, and the title is
        ' then blank. No project filter applies, so every leftover row of the table is shown.
        sql = sql & vbCrLf & " FROM  (TempCambi" & NomePc & " as CA"
        sql = sql & vbCrLf & " LEFT JOIN progetti ON CA.IdProgetto = progetti.ID)"
        sql = sql & vbCrLf & " WHERE  IdValuta is NULL"
        sql = sql & vbCrLf & " OR ColInizio is NULL"
        sql = sql & vbCrLf & " OR ColFINE is NULL"
        sql = sql & vbCrLf & " OR ColTasso is NULL"


        sql = sql & vbCrLf & " ORDER BY Progetti.TitoloBreve,  CA.ColInizio"
        Apri_Cs()


        Dim Elenco As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql

        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGrid2.InitializeLifetimeService()

        Dim elencob As New BindingSource(Elenco, Nothing)

        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = elencob

        If DataGrid2.DataSource IsNot Nothing Then
            For Each c As DataGridViewColumn In DataGrid2.Columns
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid2.RowTemplate.Height = 19

        Cs_close(cs, Command)

        ' Leftover rows are shown for reading only. Any correction has to go into the spreadsheet
        ' and be imported again.
        DataGrid2.ReadOnly = True

        On Error Resume Next
        DataGrid2.Columns(0).Visible = False

        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next i

        DataGrid2.Columns(1).HeaderText = "Project"
        DataGrid2.Columns(1).Width = 280
        DataGrid2.Columns(2).HeaderText = "Currency"
        DataGrid2.Columns(2).Width = 70
        DataGrid2.Columns(3).HeaderText = " FROM "
        DataGrid2.Columns(3).Width = 90
        DataGrid2.Columns(4).Width = 90
        DataGrid2.Columns(4).HeaderText = "Up to"
        DataGrid2.Columns(5).DefaultCellStyle.Format = "#,##0.000000"
        DataGrid2.Columns(5).HeaderText = "Exchange rate to be used"

        For i = 3 To 5

            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 6 To 6
            DataGrid2.Columns(i).Width = 50
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Next
        DataGrid2.Columns(7).Visible = False
        DataGrid2.Columns(8).Visible = False
        DataGrid2.Columns(9).Visible = False
        DataGrid2.Columns(10).Visible = False

        DataGrid2.Columns("Err").Visible = True

        Call TraduciFormDataGrid_CambiTabella()
        DataGrid2.Columns(6).HeaderText = "Err"
        On Error Resume Next
        DataGrid2.Rows(0).Selected = False
        If Not IsNt(PosDgv1) Then
            DataGrid2.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(0).Selected = False
            DataGrid2.Rows(PosDgv1).Selected = True
        End If

        Exit Sub
        Resume Next
    End Sub

    ''' <summary>
    ''' Clears the currency, the dates and the rates, and resets C_cambio so the next save adds a
    ''' new row. C_Progetto is kept, so entry goes on in the same project.
    ''' </summary>
    Private Sub Azzera()
        DCValute.Text = ""
        C_cambio = 0
        C_Sede = 0
        C_Valuta = 0


        Inizio.Text = ""

        Fine.Text = ""
        Tasso.Text = ""
        TassoCalcolato.Text = ""
        On Error Resume Next
        Ridimensiona()
        RidimensionaMiss()

    End Sub
    ''' <summary>
    ''' Writes the fields into cambi. Both dates must pass IsDate. Otherwise a message is shown,
    ''' Errore is set and nothing is saved. A non-numeric rate is saved as zero, written with a
    ''' comma as the decimal separator.
    ''' </summary>
    Private Sub Salvataggio()


        Dim nt As Boolean

        If Not IsDate(Inizio.Text) Then
            Risposta = MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Errore = True

            Exit Sub
        End If
        If Not IsDate(Fine.Text) Then
            Risposta = MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Errore = True

            Exit Sub
        End If


        If Not IsNumeric(Tasso.Text) Then
            Tasso.Text = "0,00"
        End If
        If Not IsNumeric(TassoCalcolato.Text) Then
            TassoCalcolato.Text = "0,000000"
        End If
        nt = IsNt(C_cambio)
        ' With no row loaded, the whole table is opened only to add a new record to it.
        If nt Then
            TblInput = "select * from cambi "
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
        Else
            TblInput = "select * from cambi where id=" & C_cambio
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' If the row with that id no longer exists, for example after a delete, a new row is
            ' added instead.
            If rrcd1.EOF Then rrcd1.AddNew()

        End If

        On Error Resume Next

        ' The dates and rates are given as the text-box strings, and ADO converts them to the
        ' column types. With Resume Next, a value it rejects is skipped and the other fields are
        ' still written.
        rrcd1.Fields("IdValuta").Value = C_Valuta
        rrcd1.Fields("Inizio").Value = Inizio.Text
        rrcd1.Fields("Fine").Value = Fine.Text
        rrcd1.Fields("Tasso").Value = Tasso.Text
        If Not IsNt(TassoCalcolato.Text) Then
            rrcd1.Fields("TassoCalcolato").Value = TassoCalcolato.Text
        Else
            rrcd1.Fields("TassoCalcolato").Value = 0
        End If
        rrcd1.Fields("idprogetto").Value = C_Progetto

        ' The row takes its site id from the project through Sede_progetto, not from the current
        ' site.
        rrcd1.Fields("idsede").Value = Sede_progetto(C_Progetto)
        rrcd1.Update()
        rrcd1.Close()

        ' Resetting C_cambio makes the next save add a new row, unless another grid row is loaded
        ' first.
        C_cambio = 0

        On Error Resume Next
        Ridimensiona()
        RidimensionaMiss()

        DcProgettoL1.Enabled = True
        DCValute.Enabled = True


    End Sub
    ''' <summary>
    ''' Drops this computer's CambiaDirettoReport and CambiaDiretto tables, whose names end in
    ''' NomePc. If a table does not exist, the error is ignored.
    ''' </summary>
    Private Sub CambiTabella_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next
        sql = "DROP TABLE   CambiaDirettoReport" & NomePc & ""
        cn.Execute(sql)
        sql = "DROP TABLE  CambiaDiretto" & NomePc
        cn.Execute(sql)
        Back_Form()

    End Sub


    Private Sub Inizio_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Enter
        With Inizio
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Enter or Tab formats the start date through Formatta_data, as Fine_KeyPress does, then moves
    ''' focus to the end date.
    ''' </summary>
    Private Sub Inizio_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Inizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Val_Data = Inizio.Text
            Formatta_data(Val_Data, valida)
            Dim nt As Boolean
            nt = IsNt(Val_Data)
            If (Not valida) And (Not nt) Then


                With Inizio
                    .Select(0, Len(.Text))
                End With
                Inizio.Focus()
            ElseIf valida Then
                Inizio.Text = Val_Data

            End If
            Fine.Focus()

        End If


    End Sub
    ''' <summary>
    ''' When checked, E_UpdateDataFattura runs before DataFat is set. The missing-rate list is then
    ''' rebuilt by document date.
    ''' </summary>
    Private Sub Check2_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click
        If Check2.CheckState = CheckState.Checked Then
            E_UpdateDataFattura()
        End If

        If Check2.CheckState = CheckState.Checked Then
            DataFat = True
        Else
            DataFat = False
        End If
        RidimensionaMiss()

    End Sub
    ''' <summary>
    ''' The two options are kept mutually exclusive by hand. Clearing the other one and setting
    ''' DataRep here decides which ledger date RidimensionaMiss checks.
    ''' </summary>
    Private Sub Option50_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Option50.Click
        If eventSender.Checked Then
            If Option50.Checked Then
                DataRep = False
                Option51.Checked = False

            End If
            RidimensionaMiss()

        End If

    End Sub
    Private Sub Option51_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Option51.Click
        If eventSender.Checked Then
            If Option51.Checked Then
                DataRep = True
                Option50.Checked = False
            End If
            RidimensionaMiss()

        End If

    End Sub
    ''' <summary>
    ''' Shows the rate with six decimals. A non-numeric text makes FormatNumber raise, which is
    ''' ignored, so the text stays as it was.
    ''' </summary>
    Private Sub Tasso_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Tasso.Enter
        On Error Resume Next
        Tasso.Text = FormatNumber(Tasso.Text, 6)
        With Tasso
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Every change of project reloads both grids. The height is set back to 530 because an import
    ''' shrinks DataGrid1 to make room for the error grid.
    ''' </summary>
    Private Sub DcProgettoL1_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles DcProgettoL1.SelectedIndexChanged
        Ridimensiona()
        RidimensionaMiss()
        DataGrid1.Height = 530

    End Sub
    ''' <summary>
    ''' Imports rates from an .xlsx file into the selected project. ImportaCambiTabella loads the
    ''' rows into this computer's TempCambi table, and the SQL below matches currencies, replaces
    ''' existing rates, inserts the complete rows and leaves only the failed ones behind.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        If IsNt(C_Progetto) Then
            DcProgettoL1.Focus()
            Exit Sub
        End If

        If MsgBox(S_AskImport, MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        CommonDialog1Open.Filter = "Excel files | *.xlsx"

        If CommonDialog1Open.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If

        If Not IsNt(CommonDialog1Open.FileName) Then
            ImportaCambiTabella(CommonDialog1Open.FileName, C_Progetto)
        Else
            Exit Sub
        End If

        ' Sets the currency id by matching each row's ColIsoValuta against valute.Descrizione with
        ' LIKE. A code with no match leaves IdValuta NULL, so that row is left out of the insert
        ' and shows up in DataGrid2.
        sql = "UPDATE TempCambi" & NomePc & " Set IdValuta = (Select Id from Valute where Descrizione like " & " TempCambi" & NomePc & ".ColIsoValuta)"
        cn.Execute(sql)

        ' Removes any existing rate that the file replaces, meaning one with the same start date,
        ' currency and project. For example, a stored row for currency X starting on day S is
        ' deleted when the file also has X starting on S, even if its end date and rate differ.
        sql = "DELETE FROM  Cambi where exists (Select ColInizio FROM TempCambi" & NomePc
        sql = sql & vbCrLf & " Where ColInizio = Cambi.inizio"
        sql = sql & vbCrLf & " AND IdValuta = Cambi.IdValuta"
        sql = sql & vbCrLf & " AND IdProgetto = Cambi.IdProgetto)"
        cn.Execute(sql)

        ' Inserts only complete rows. The GROUP BY collapses identical lines in the file into one,
        ' but two lines with the same start and different rates are both inserted and are then
        ' flagged by ERR in DataGrid1. TassoCalcolato starts at 0.
        sql = "INSERT INTO Cambi ("
        sql = sql & vbCrLf & "            IdValuta"
        sql = sql & vbCrLf & "            ,Inizio"
        sql = sql & vbCrLf & "            ,Fine"
        sql = sql & vbCrLf & "            ,Tasso"
        sql = sql & vbCrLf & "            ,IdProgetto"
        sql = sql & vbCrLf & "            ,IdSede"
        sql = sql & vbCrLf & "            ,TassoCalcolato"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & "            IdValuta"
        sql = sql & vbCrLf & "            ,ColInizio"
        sql = sql & vbCrLf & "            ,ColFine"
        sql = sql & vbCrLf & "            ,ColTasso"
        sql = sql & vbCrLf & "            ,IdProgetto"
        ' Every imported row gets the site of the selected project, while IdProgetto comes from
        ' each temp row.
        sql = sql & vbCrLf & "           , " & Sede_progetto(C_Progetto)
        sql = sql & vbCrLf & "           ,0"
        sql = sql & vbCrLf & " FROM"
        sql = sql & vbCrLf & " TempCambi" & NomePc
        sql = sql & vbCrLf & " WHERE NOT IdValuta is NULL"
        sql = sql & vbCrLf & " AND NOT ColInizio is NULL"
        sql = sql & vbCrLf & " AND NOT ColFINE is NULL"
        sql = sql & vbCrLf & " AND NOT ColTasso is NULL"
        sql = sql & vbCrLf & " GROUP BY"
        sql = sql & vbCrLf & "            IdValuta"
        sql = sql & vbCrLf & "            ,ColInizio"
        sql = sql & vbCrLf & "            ,ColFine"
        sql = sql & vbCrLf & "            ,ColTasso"
        sql = sql & vbCrLf & "            ,IdProgetto"

        cn.Execute(sql)

        ' Deletes from the temp table every row that now exists in cambi. What stays behind are
        ' the incomplete rows that RidimensionaErrori lists.
        sql = "DELETE FROM  TempCambi" & NomePc & " where exists (Select  Inizio FROM  Cambi"
        sql = sql & vbCrLf & " Where Inizio = TempCambi" & NomePc & ".Colinizio"
        sql = sql & vbCrLf & " AND IdValuta = TempCambi" & NomePc & ".IdValuta"
        sql = sql & vbCrLf & " AND IdProgetto = TempCambi" & NomePc & ".IdProgetto)"
        cn.Execute(sql)

        DataGrid1.Height = 328

        Ridimensiona()
        RidimensionaErrori()
        RidimensionaMiss()
        Inizio.Focus()
    End Sub
    ''' <summary>
    ''' Enter or Tab finishes a rate entry. The text is passed through ControllaVirgolaSei and
    ''' formatted with six decimals. A non-numeric rate keeps the focus without saving.
    ''' </summary>
    Private Sub Tasso_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Tasso.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNt(Tasso.Text) Then
                ImportoConVirgola = Tasso.Text
                ControllaVirgolaSei(ImportoConVirgola)
                Tasso.Text = FormatNumber(ImportoConVirgola, 6)

            End If
            If Not IsNumeric(Tasso.Text) Then
                With Tasso
                    .Select(0, Len(.Text))
                End With
                Tasso.Focus()
                Exit Sub
            End If
            ' On a successful save, Azzera clears the fields and focus returns to the start date
            ' for the next rate. A date error leaves everything in place so it can be corrected.
            Errore = False
            Salvataggio()

            If Errore Then Exit Sub

            Salvataggio_dati = True
            Azzera()
            Inizio.Focus()


        End If


    End Sub
    ''' <summary>
    ''' Copies the grid's current row into the fields and sets C_cambio to its id, so the next save
    ''' updates that row. The project and currency shown come from the hidden id columns, not from
    ''' the visible text.
    ''' </summary>
    Private Sub Visualizza()


        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        On Error Resume Next

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        Dim nt As Boolean

        nt = IsNt(DataGrid1.Rows(PosDgv1).Cells("id").Value)
        If (Not nt) Then
            C_cambio = DataGrid1.Rows(PosDgv1).Cells("id").Value
        End If

        ' Cells 1 and 2 are the visible project title and currency description. They are used only
        ' to test whether a value is present before the hidden ids are read.
        nt = IsNt(DataGrid1.Rows(PosDgv1).Cells(1).Value)
        If (Not nt) Then
            C_Progetto = DataGrid1.Rows(PosDgv1).Cells("idprogetto").Value
            DcProgettoL1.Text = DataGrid1.Rows(PosDgv1).Cells(1).Value
        Else
            C_Progetto = 0
        End If

        nt = IsNt(DataGrid1.Rows(PosDgv1).Cells(2).Value)
        If (Not nt) Then
            C_Valuta = DataGrid1.Rows(PosDgv1).Cells("IdValuta").Value
        Else
            C_Valuta = 0
        End If

        nt = IsNt(DataGrid1.Rows(PosDgv1).Cells("Inizio").Value)
        If (Not nt) Then
            Inizio.Text = DataGrid1.Rows(PosDgv1).Cells("Inizio").Value
        End If

        nt = IsNt(DataGrid1.Rows(PosDgv1).Cells("Fine").Value)
        If (Not nt) Then
            Fine.Text = DataGrid1.Rows(PosDgv1).Cells("Fine").Value
        End If

        nt = IsNt(DataGrid1.Rows(PosDgv1).Cells("Tasso").Value)
        If (Not nt) Then
            Tasso.Text = FormatNumber(DataGrid1.Rows(PosDgv1).Cells("Tasso").Value, 6)
        End If

        nt = IsNt(DataGrid1.Rows(PosDgv1).Cells("TassoCalcolato").Value)
        If (Not nt) Then
            TassoCalcolato.Text = FormatNumber(DataGrid1.Rows(PosDgv1).Cells("TassoCalcolato").Value, 6)
        End If

        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
    End Sub
    ''' <summary>
    ''' F12 sets every row back to the 19-pixel height set by the grid loaders.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else

        End If

    End Sub
    Private Sub DataGrid1_DoubleClick_1(sender As Object, e As System.EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        Visualizza()
        Inizio.Focus()
    End Sub

    Dim SalvaValore As String

    ''' <summary>
    ''' A click on the Tasso column starts editing at once, without a second click. Like with no
    ''' wildcard characters acts as an equality test on the column name.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick

        On Error Resume Next
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        Dim ColName As String

        ColName = DataGrid1.Columns(e.ColumnIndex).Name

        If ColName Like "Tasso" Then
            DataGrid1.BeginEdit(True)
        Else

        End If
    End Sub
    ''' <summary>
    ''' Records the row and scroll position and the cell's old value in SalvaValore, so CellEndEdit
    ''' can restore it. Rows without an id are skipped.
    ''' </summary>
    Private Sub DataGrid1_CellBeginEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrid1.CellBeginEdit
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        Dim nt As Boolean

        nt = IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Id").Value)
        If (nt) Then
            Exit Sub
        End If
        Dim ColName As String
        ColName = DataGrid1.Columns(e.ColumnIndex).Name
        On Error Resume Next
        SalvaValore = DataGrid1.Rows(PosDgv1).Cells(ColName).Value

    End Sub

    ''' <summary>
    ''' Saves an edited Tasso cell straight into cambi by the row's ID. A cleared cell gets its old
    ''' value back from SalvaValore and nothing is written. Other columns are ignored.
    ''' </summary>
    Private Sub DataGrid1_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid1.CellEndEdit


        Dim ColName As String
        Dim nt As Boolean
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        nt = IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ID").Value)
        If (nt) Then
            Exit Sub
        End If
        PosDgv1 = DataGrid1.CurrentRow.Index

        ColName = DataGrid1.Columns(e.ColumnIndex).Name
        Dim i = e.ColumnIndex
        If ColName Like "Tasso" Then
        Else
            Exit Sub
        End If

        If IsDBNull(DataGrid1.Rows(PosDgv1).Cells(ColName).Value) Then
            DataGrid1.Rows(PosDgv1).Cells(ColName).Value = SalvaValore
            SalvaValore = ""
        Else
            Dim newstring As String = ""


            newstring = DataGrid1.Rows(PosDgv1).Cells(ColName).Value

            ' Numeric text is converted through Double and back to a string before it is stored,
            ' so it follows the Double format of the current culture.
            If IsNumeric(newstring) Then
                Dim newvalo As Double = CDbl(newstring)
                newstring = newvalo
            End If
            If ColName Like "Tasso" Then
                With rrcd1
                    sql = "Select Tasso from cambi"
                    sql = sql & vbCrLf & " where  id=" & DataGrid1.Rows(PosDgv1).Cells("ID").Value

                    .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    .Fields(0).Value = newstring
                    .Update()
                    .Close()
                End With
            End If


            ' The reload brings the grid back to the edited row through PosDgv1 and PosStart1,
            ' which CellBeginEdit set.
            Ridimensiona()
            RidimensionaMiss()
            SalvaValore = ""

        End If

    End Sub

    ''' <summary>
    ''' Setting ThrowException to False stops the grid from raising the error, for example when
    ''' letters are typed into the numeric Tasso cell.
    ''' </summary>
    Private Sub DataGrid1_DataError(sender As Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid1.DataError
        Dim testoErrore As String

        testoErrore = e.ToString
        e.ThrowException = False

    End Sub
    ''' <summary>
    ''' Rebuilds DataGridMiss and the DInizio and DFine range from the ledger in PartitaDoppia.
    ''' DataFat chooses DataFattura. Otherwise DataRep chooses DataReport over DataTransazione.
    ''' Currency 1001 is always left out.
    ''' </summary>
    Private Sub RidimensionaMiss()

        On Error Resume Next
        If IsNt(C_Progetto) Then
            Exit Sub
        End If

        If Check2.CheckState = CheckState.Checked Then
            DataFat = True
        Else
            DataFat = False
        End If

        If Option51.Checked Then
            DataRep = True
            Option50.Checked = False
        Else
            DataRep = False
        End If
        With rrcd0
            ' The first and last chosen date of the project's ledger rows in other currencies give
            ' the period that rates must cover. Here the project is matched on
            ' IdProgettoRendiconto. A NULL result fails the text assignment, which is ignored, so
            ' the old text stays.
            sql = "SELECT Min("
            If DataFat Then sql = sql & "DataFattura"
            If Not DataFat Then
                If Not DataRep Then sql = sql & "datatransazione"
                If DataRep Then sql = sql & "DataReport"
            End If

            sql = sql & ") As Inizio"
            sql = sql & vbCrLf & ", Max("
            If DataFat Then sql = sql & "DataFattura"
            If Not DataFat Then
                If Not DataRep Then sql = sql & "datatransazione"
                If DataRep Then sql = sql & "DataReport"
            End If
            sql = sql & ") As Fine"
            sql = sql & vbCrLf & "FROM PartitaDoppia "
            sql = sql & vbCrLf & "WHERE IdProgettoRendiconto=" & C_Progetto
            sql = sql & vbCrLf & "AND Not IdValuta=1001"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                DInizio.Text = .Fields(0).Value
                DFine.Text = .Fields(1).Value

            End If
            .Close()
        End With
        ' Lists each distinct project, date and currency whose ledger rows, for projects reporting
        ' in 1001, have no cambi row of that project and currency with Inizio at or before the
        ' date and Fine at or after it. For example, a rate running from S to E covers both S and
        ' E, and a row dated the day after E is listed.
        sql = " SELECT "
        sql = sql & vbCrLf & " Pr.TitoloBreve"
        If DataFat Then sql = sql & vbCrLf & " , DataFattura"
        If Not DataFat Then
            If DataRep Then sql = sql & vbCrLf & " , DataReport"
            If Not DataRep Then sql = sql & vbCrLf & " , DataTransazione"
        End If
        sql = sql & vbCrLf & " , VR.Descrizione   AS Report"
        sql = sql & vbCrLf & " , v.Descrizione AS Curr"
        sql = sql & vbCrLf & " , PR.IdValutaReport"
        sql = sql & vbCrLf & " , P.idvaluta"
        sql = sql & vbCrLf & " , P.idProgetto"
        sql = sql & vbCrLf & " FROM partitadoppia P"
        sql = sql & vbCrLf & " INNER JOIN Progetti PR  ON PR.Id =  p.IdProgetto"
        sql = sql & vbCrLf & " INNER JOIN Valute V on V.id = p.IdValuta"
        sql = sql & vbCrLf & " INNER JOIN Valute VR on VR.id = PR.IdValutaReport"
        sql = sql & vbCrLf & " where "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " P.IdProgetto = " & C_Progetto
        Else
            If Not IsNt(Id_Progetto) Then
                sql = sql & vbCrLf & " P.IdProgetto = " & Id_Progetto
            Else
                sql = sql & vbCrLf & " EXISTS (SELECT IdProgetto From Cambi WHERE IdProgetto = p.idprogetto)"

            End If
        End If
        sql = sql & vbCrLf & " AND NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT Tasso FROM Cambi "
        sql = sql & vbCrLf & " WHERE IdValutaReport = PR.IdValutaReport"
        sql = sql & vbCrLf & " AND idprogetto = p.idprogetto"
        sql = sql & vbCrLf & " AND IdValuta = P.idValuta"
        If DataFat Then sql = sql & vbCrLf & " AND Inizio <= P.DataFattura AND Fine >= P.DataFattura)"
        If Not DataFat Then
            If DataRep Then sql = sql & vbCrLf & " AND Inizio <= P.DataReport AND Fine >= P.DataReport)"
            If Not DataRep Then sql = sql & vbCrLf & " AND Inizio <= P.DataTransazione AND Fine >= P.DataTransazione)"
        End If

        sql = sql & vbCrLf & " AND NOT P.IdValuta = 1001"
        sql = sql & vbCrLf & " AND PR.IdValutaReport = 1001"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " Pr.TitoloBreve"
        If DataFat Then sql = sql & vbCrLf & " , DataFattura"
        If Not DataFat Then
            If DataRep Then sql = sql & vbCrLf & " , DataReport"
            If Not DataRep Then sql = sql & vbCrLf & " , DataTransazione"

        End If
        sql = sql & vbCrLf & " , v.Descrizione"
        sql = sql & vbCrLf & " , VR.Descrizione "
        sql = sql & vbCrLf & " , PR.IdValutaReport"
        sql = sql & vbCrLf & " , P.idvaluta"
        sql = sql & vbCrLf & " , P.idProgetto"
        sql = sql & vbCrLf & "  ORDER BY"
        sql = sql & vbCrLf & " Pr.TitoloBreve"
        sql = sql & vbCrLf & " , v.Descrizione"
        sql = sql & vbCrLf & " , VR.Descrizione "

        If DataFat Then sql = sql & vbCrLf & " , DataFattura"
        If Not DataFat Then
            If DataRep Then sql = sql & vbCrLf & " , DataReport"
            If Not DataRep Then sql = sql & vbCrLf & " , DataTransazione"

        End If

        Apri_Cs()


        Dim Elenco As New DataTable
        Command = cs.CreateCommand
        ' From here, a failing query shows its message and the SQL is logged through
        ' SalvaInTxtComando. Resume Next then goes on with the lines after the failing one.
        On Error GoTo L0
        Command.CommandText = sql
        StringaExportDataGrid2 = Command.CommandText

        Elenco.Clear()

        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGridMiss.InitializeLifetimeService()

        Dim elencob As New BindingSource(Elenco, Nothing)

        DataGridMiss.ReadOnly = False
        DataGridMiss.DataSource = elencob

        If DataGridMiss.DataSource IsNot Nothing Then
            For Each c As DataGridViewColumn In DataGridMiss.Columns
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGridMiss.AutoResizeColumns()
        DataGridMiss.AutoResizeRows()

        Cs_close(cs, Command)

        DataGridMiss.ReadOnly = True

        On Error Resume Next
        ' Column positions follow the SELECT: title, date, report currency, row currency, then
        ' four id columns that are hidden.
        DataGridMiss.Columns(0).HeaderText = "Project"
        DataGridMiss.Columns(1).HeaderText = "Date"
        DataGridMiss.Columns(3).HeaderText = "Curr"
        DataGridMiss.Columns(2).HeaderText = "Report Curr"

        DataGridMiss.Columns(0).Width = 150
        DataGridMiss.Columns(1).Width = 70
        DataGridMiss.Columns(2).Width = 50
        DataGridMiss.Columns(3).Width = 50

        For i = 4 To 7
            DataGridMiss.Columns(i).Visible = False
        Next i
        For i = 1 To 1
            DataGridMiss.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Next

        On Error Resume Next
        DataGridMiss.Rows(0).Selected = False

        ' Reuses the DataGrid1 row and scroll position on this grid. An index beyond its rows
        ' raises an error, which is ignored.
        If Not IsNt(PosDgv1) Then

            DataGridMiss.FirstDisplayedScrollingRowIndex = PosStart1
            DataGridMiss.Rows(DataGridMiss.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridMiss.Rows(0).Selected = False
            DataGridMiss.Rows(PosDgv1).Selected = True
        End If

        Exit Sub
L0:

        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Sets the captions from Id_LinguaClient. EN, ES, PO and FR have their own texts, and any
    ''' other value falls to the Italian ones. The second block then sets Label23 again, so for ES
    ''' it ends up with the second text.
    ''' </summary>
    Private Sub TraduciFormCambiTabella()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Button1.Text = "Import"
                Command1.Text = "Apply rates"
                Label1.Text = "Project"
                Label2.Text = "Currency"
                Label23.Text = "Use Doc. Date"
                Label25.Text = "Exchange Rates"
                Label3.Text = "From"
                Label4.Text = "To"
                Label5.Text = "Rate"
                Label6.Text = "Avg Rate"
                Label7.Text = "ERRORS"
                Option50.Text = "Use Summary Date"
                Option51.Text = "Use Report Date"
            Case "ES"
                Button1.Text = "Importar"
                Command1.Text = "Aplicar cambio"
                Label1.Text = "Projeto"
                Label2.Text = "Moeda"
                Label23.Text = "Utilice Documento Fecha"
                Label25.Text = "Cambio"
                Label3.Text = "De"
                Label4.Text = "Para"
                Label5.Text = "Tasa"
                Label6.Text = "Tasa promedio"
                Label7.Text = "ERRORES"
                Option50.Text = "Uso Fecha Balance"
                Option51.Text = "Usar Fecha de informe"
            Case "PO"
                Button1.Text = "Importar"
                Command1.Text = "Aplicar cambio"
                Label1.Text = "Proyecto"
                Label2.Text = "Divisa"
                Label23.Text = "Use Document Data"
                Label25.Text = "Taxas de câmbio"
                Label3.Text = "De"
                Label4.Text = "A"
                Label5.Text = "Taxa"
                Label6.Text = "Taxa média"
                Label7.Text = "ERROS"
                Option50.Text = "Use Data Balanço"
                Option51.Text = "Use data relatório"
            Case "FR"
                Button1.Text = "Importer"
                Command1.Text = "Appliquer Echangè r"
                Label1.Text = "Projet"
                Label2.Text = "Devise"
                Label23.Text = "Utilisez Document Date"
                Label25.Text = "Taux d'échange"
                Label3.Text = "Depuis"
                Label4.Text = "À"
                Label5.Text = "Taux"
                Label6.Text = "Taux moyen"
                Label7.Text = "LES ERREURS"
                Option50.Text = "Utiliser la date Bilan"
                Option51.Text = "Utilisation date de Rapport"
            Case Else
                Button1.Text = "Importa"
                Command1.Text = "Apply rates"
                Label1.Text = "Progetto"
                Label2.Text = "Valuta"
                Label23.Text = "Usa Data Documento"
                Label25.Text = "Tassi cambio in €"
                Label3.Text = "Da"
                Label4.Text = "A"
                Label5.Text = "Tasso"
                Label6.Text = "Cambio Medio"
                Label7.Text = "ERRORI"
                Option50.Text = "Usa Data Bilancio"
                Option51.Text = "Usa Data Report"
        End Select

        Select Case Id_LinguaClient
            Case "EN"
                Label23.Text = "Use Doc. Date"

            Case "ES"
                Label23.Text = "Utilice Fecha Documento "
            Case "PO"
                Label23.Text = "Use Document Data"

            Case "FR"
                Label23.Text = "Utilisez Document Date"

            Case Else
                Label23.Text = "Usa Data Documento"
        End Select

        Select Case Id_LinguaClient
            Case "EN"
                Label10.Text = "Bookkeeping"
            Case "ES"
                Label10.Text = "Contabilidad"
            Case "PO"
                Label10.Text = "Contabilidade"
            Case "FR"
                Label10.Text = "Comptabilité"
            Case Else
                Label10.Text = "Contabilità"
        End Select
    End Sub

End Class
