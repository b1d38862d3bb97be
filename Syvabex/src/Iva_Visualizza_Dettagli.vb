' Shows VAT-relevant double-entry records in a read-only, filterable grid. On load, the form
' translates its title and sets its caption, then Ridimensiona runs one query and lays out the
' grid. That query merges the rows of PartitaDoppia and PartitaDoppiaIntra that have a VAT section
' and are dated after LaDataDef(). The rows are loaded into the shared Elenco table, bound through
' a BindingSource and shaped column by column by index. Resizing keeps the title and grid fitted
' to the form, F12 resets row heights, and closing calls Back_Form.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient

Friend Class Iva_Visualizza_Dettagli
	Inherits System.Windows.Forms.Form
	Dim Pagato_euro As Object
	Dim Ricevuto_euro As Object
	Dim Saldo_euro As Object
    Dim StringaCs As String
    Dim NumeroFatturaAcquisto As String
    Dim Command02 As SqlClient.SqlCommand = New SqlClient.SqlCommand
	Dim PosDgv2 As Integer
	Dim PosStart2 As Integer
	Dim StringaExportDataGrid2 As String

	''' <summary>
	''' Command that runs the grid query in Ridimensiona; it is replaced by cs.CreateCommand on each
	''' load.
	''' </summary>
	Dim Command01 As SqlClient.SqlCommand = New SqlClient.SqlCommand
	''' <summary>
	''' Row index to select and first row to scroll to once the grid has been filled.
	''' </summary>
	Dim PosDgv1 As Integer
	Dim PosStart1 As Integer
	''' <summary>
	''' Holds the SQL text of the last grid load.
	''' </summary>
	Dim StringaExportDataGrid1 As String

    Dim Command03 As SqlClient.SqlCommand = New SqlClient.SqlCommand

    Dim PosDgv3 As Integer
	Dim PosStart3 As Integer
	Dim StringaExportDataGrid3 As String

    Dim C_Contatto As Double
	Dim Saldo_locale As Object
	Dim Ricevuto_locale As Object
	Dim Pagato_locale As Object
    Dim C_Progetto As Object
	Dim C_Valuta As Double
    Dim DataDefinitiva As Date

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Reads the first cell of the current row and hands it to the next form through
        ' Id_Transazione. The form is hidden rather than closed, so FormClosed and its Back_Form
        ' call do not run here.
        If Not IsNt(Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells(0).Value) Then
            Id_Transazione = Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells(0).Value
            LoadForm("M_Partitadoppia_Ripartisci", True)
            Me.Hide()
        End If
    End Sub

    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
        Me.Close()
    End Sub

    Private Sub Iva_Visualizza_Dettagli_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        ' Errors here are skipped, so a failed size change leaves the old layout in place.
        On Error Resume Next
        Label21.Width = Me.Width
        ' BoundsSpecified.X changes only the left edge, so the label starts at 0 and keeps its
        ' width and height.
        Label21.SetBounds(0, 0, 0, 0, BoundsSpecified.X)
        ' The grid fills the form minus margins. For example, an 800×600 form with the grid's top
        ' at 60 gives a grid 773 wide and 492 high.
        DataGrid1.Width = Me.Width - 27
        DataGrid1.Height = Me.Height - 48 - DataGrid1.Top
    End Sub

    Private Sub Iva_Visualizza_Dettagli_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormIva_visualizza_Dettagli()
        Text = ApriDbSede.F_Versione()
		' Ridimensiona has its own error handler, so failures while loading show a message instead
		' of being skipped silently.
		On Error Resume Next
		Ridimensiona()
	End Sub

    Private Sub Ridimensiona()
        ' Any failure, including the query, stops the grid set-up and is reported to the user.
        On Error GoTo ErroreCaricamento

        sql = " SELECT "
        sql = sql & vbCrLf & " ISE.id AS IDSez"
        sql = sql & vbCrLf & " , PD.TipoIva"
        sql = sql & vbCrLf & " , ISE.descrizione"
        sql = sql & vbCrLf & " , ISE.Intra"
        sql = sql & vbCrLf & " , PD.NumeroFattura"
        sql = sql & vbCrLf & " , PD.numerotransazione  "
        sql = sql & vbCrLf & " , PD.DataTransazione"
        sql = sql & vbCrLf & " , PD.DataFattura"
        sql = sql & vbCrLf & " , contatti.NomeSocietà"
        sql = sql & vbCrLf & " , PD.NumeroFatturaAcquisto "
        sql = sql & vbCrLf & " , Gruppicoge.budgetitem"
        sql = sql & vbCrLf & " , Gruppicoge.Dettagli"
        sql = sql & vbCrLf & " , PD.Description"
        sql = sql & vbCrLf & " , PD.Ref_Nr"
        sql = sql & vbCrLf & " , PD.IdValuta"
        sql = sql & vbCrLf & " , V.Descrizione"
        ' Net amount is deposits minus withdrawals. For example, 100 in and 30 out gives 70; more
        ' out than in gives a negative value.
        sql = sql & vbCrLf & " , EuroDepositi-europrelievi  AS Importo "
        sql = sql & vbCrLf & " , Progetti.TitoloBreve as Progetto"
        sql = sql & vbCrLf & " , (PD.spunta) as Spunta"
        sql = sql & vbCrLf & " , PD.IdSede"
        sql = sql & vbCrLf & " , E.Città"
        sql = sql & vbCrLf & " , PD.idcontatto "
        sql = sql & vbCrLf & " , PD.IdProgettorendiconto"
        sql = sql & vbCrLf & " , PD.TraIva"

        sql = sql & vbCrLf & " FROM  PartitaDoppia AS PD "
        sql = sql & vbCrLf & " INNER JOIN IvaSezionale ISE ON PD.SezIva = ISE.id"
        sql = sql & vbCrLf & "  LEFT JOIN Valute AS V ON PD.IdValuta = V.Id  "
        sql = sql & vbCrLf & "  LEFT JOIN gruppicoge ON gruppicoge.idgruppo = PD.Idgruppo  "
        sql = sql & vbCrLf & "  LEFT JOIN Progetti  ON PD.IdProgettorendiconto = Progetti.ID  "
        sql = sql & vbCrLf & "  LEFT JOIN ElencoSedi AS E ON PD.IdSede = E.IdSede   "
        sql = sql & vbCrLf & "  left JOIN contatti ON PD.IDContatto = contatti.IdContatto  "

        sql = sql & vbCrLf & "  where "

        sql = sql & vbCrLf & "  not PD.seziva is null "
        ' The comparison is strict, so transactions dated exactly on LaDataDef() are left out.
        sql = sql & vbCrLf & " And dataTransazione > " & StringaData(LaDataDef())

        ' The second SELECT must list the same columns in the same order as the first. UNION also
        ' drops rows that are identical in both parts.
        sql = sql & vbCrLf & " UNION SELECT "
        sql = sql & vbCrLf & " ISE.id AS IDSez"
        sql = sql & vbCrLf & " ,  PI.TipoIva"
        sql = sql & vbCrLf & " , ISE.descrizione"
        sql = sql & vbCrLf & " , ISE.Intra"
        sql = sql & vbCrLf & " , PI.NumeroFattura"
        sql = sql & vbCrLf & " , PI.numerotransazione  "
        sql = sql & vbCrLf & " , PI.DataTransazione"
        sql = sql & vbCrLf & " , PI.DataFattura"
        sql = sql & vbCrLf & " , contatti.NomeSocietà"
        sql = sql & vbCrLf & " , PI.NumeroFatturaAcquisto "
        sql = sql & vbCrLf & " , Gruppicoge.budgetitem"
        sql = sql & vbCrLf & " , Gruppicoge.Dettagli"
        sql = sql & vbCrLf & " , PI.Description"
        sql = sql & vbCrLf & " , PI.Ref_Nr"
        sql = sql & vbCrLf & " , PI.IdValuta"
        sql = sql & vbCrLf & " , V.Descrizione"
        sql = sql & vbCrLf & " , EuroDepositi-europrelievi  AS Importo "
        sql = sql & vbCrLf & " , Progetti.TitoloBreve as Progetto"
        sql = sql & vbCrLf & " , (PI.spunta) as Spunta"
        sql = sql & vbCrLf & " , PI.IdSede"
        sql = sql & vbCrLf & " , E.Città"
        sql = sql & vbCrLf & " , PI.idcontatto "
        sql = sql & vbCrLf & " , PI.IdProgettorendiconto"
        sql = sql & vbCrLf & " , PI.TraIva"

        sql = sql & vbCrLf & " FROM  PartitaDoppiaIntra AS PI "
        sql = sql & vbCrLf & " INNER JOIN IvaSezionale ISE ON PI.SezIva = ISE.id"
        sql = sql & vbCrLf & "  LEFT JOIN Valute AS V ON PI.IdValuta = V.Id  "
        sql = sql & vbCrLf & "  LEFT JOIN gruppicoge ON gruppicoge.idgruppo = PI.Idgruppo  "
        sql = sql & vbCrLf & "  LEFT JOIN Progetti  ON PI.IdProgettorendiconto = Progetti.ID  "
        sql = sql & vbCrLf & "  LEFT JOIN ElencoSedi AS E ON PI.IdSede = E.IdSede   "
        sql = sql & vbCrLf & "  left JOIN contatti ON PI.IDContatto = contatti.IdContatto  "

        sql = sql & vbCrLf & "  where "

        sql = sql & vbCrLf & "  not PI.seziva is null "
        sql = sql & vbCrLf & " And dataTransazione > " & StringaData(LaDataDef())
        ' ORDER BY applies to the whole union and uses the column names of the first SELECT.
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " IdSez"
        sql = sql & vbCrLf & " , TipoIva"
        sql = sql & vbCrLf & " , NumeroFattura"
        sql = sql & vbCrLf & " , TraIva"

        Apri_Cs()

        Elenco = New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        StringaExportDataGrid1 = Command01.CommandText
        Elenco.Clear()
        ' All rows are copied into Elenco, so the grid keeps working after the connection is
        ' closed further down.
        Elenco.Load(Command01.ExecuteReader)
        Command01.Dispose()
        Me.DataGrid1.InitializeLifetimeService()
        ' The auto-filter header cells added below filter through the grid's BindingSource, which
        ' is why the table is wrapped in one.
        Dim Valuta_1 As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        Me.DataGrid1.DataSource = Valuta_1

        If Not (DataGrid1.DataSource Is Nothing) Then
            Dim column As DataGridViewColumn
            For Each column In DataGrid1.Columns
                ' Each header becomes an auto-filter cell, which lets the user filter rows by that
                ' column's values.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        ' The template height affects rows created later; F12 also resizes the rows already shown.
        DataGrid1.RowTemplate.Height = 19



        Cs_close(cs, Command01)
        ' Editing is turned on only while binding and turned off here, so the grid stays read-only
        ' for the user.
        DataGrid1.ReadOnly = True
        Cursor = Cursors.AppStarting

        ' All layout below addresses columns by position, following the SELECT order (0 IDSez … 16
        ' Importo … 23 TraIva). Reordering or adding SELECT columns shifts every width, header and
        ' visibility setting.
        DataGrid1.Columns(0).Width = 50
        DataGrid1.Columns(1).Width = 50
        DataGrid1.Columns(2).Width = 120
        DataGrid1.Columns(3).Width = 50
        DataGrid1.Columns(4).Width = 70
        DataGrid1.Columns(5).Width = 70
        DataGrid1.Columns(6).Width = 80
        DataGrid1.Columns(7).Width = 80
        DataGrid1.Columns(8).Width = 150
        DataGrid1.Columns(9).Width = 70
        DataGrid1.Columns(10).Width = 60
        DataGrid1.Columns(11).Width = 200
        DataGrid1.Columns(12).Width = 200
        DataGrid1.Columns(13).Width = 50
        DataGrid1.Columns(14).Visible = False
        DataGrid1.Columns(15).Width = 50
        DataGrid1.Columns(17).Width = 120
        DataGrid1.Columns(18).Width = 50
        DataGrid1.Columns(19).Visible = False
        DataGrid1.Columns(20).Visible = False
        DataGrid1.Columns(21).Visible = False
        DataGrid1.Columns(22).Visible = False
        ' Hides every column from index 17 on, which includes Progetto and Spunta. Of the 24
        ' columns, only 0–13, 15 and 16 stay visible.
        For i = 17 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next

        ' Runs once, for the Importo column only. With the format #,##0.0000, 1234.5 shows as
        ' 1,234.5000, using the current culture's separators.
        For i = 16 To 16
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).Width = 95
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
        Next

        DataGrid1.Columns(0).HeaderText = "Sez"
        DataGrid1.Columns(1).HeaderText = "Reg."
        DataGrid1.Columns(2).HeaderText = "Registro"
        DataGrid1.Columns(3).HeaderText = "Intra"
        DataGrid1.Columns(4).HeaderText = "Rep.Iva"
        DataGrid1.Columns(5).HeaderText = "Nr Reg."
        DataGrid1.Columns(6).HeaderText = "Data Reg."
        DataGrid1.Columns(7).HeaderText = "Data Iva"
        DataGrid1.Columns(8).HeaderText = "Azienda"
        DataGrid1.Columns(9).HeaderText = "Nr. Fatt."
        DataGrid1.Columns(10).HeaderText = "Conto"
        ' Columns 10 and 11 share the "Conto" header, as do 14 and 15 with "Valuta"; column 14 is
        ' hidden.
        DataGrid1.Columns(11).HeaderText = "Conto"
        DataGrid1.Columns(12).HeaderText = "Descrizione"
        DataGrid1.Columns(13).HeaderText = "Ref.Nr."
        DataGrid1.Columns(14).HeaderText = "Valuta"
        DataGrid1.Columns(15).HeaderText = "Valuta"
        DataGrid1.Columns(16).HeaderText = "Importo"
        DataGrid1.Columns(17).HeaderText = "Progetto"
        DataGrid1.Columns(18).HeaderText = "Spunta"

        Cursor = Cursors.Default

        ' From here on errors are skipped, so a failed selection, for example on an empty grid,
        ' does not reach the error message.
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
        On Error Resume Next
        ' Leaves before the handler label so that a successful load does not show a message.
        Exit Sub
ErroreCaricamento:
        ' Puts back the cursor changed during layout, since the normal reset would have been
        ' skipped.
        Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
    End Sub

    Private Sub Iva_Visualizza_Dettagli_FormClosed(ByVal eventSender As System.Object, ByVal Modalita As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        ' Errors are skipped so the form still closes if Back_Form fails.
        Back_Form()
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        ' Any key other than F12 does nothing.
        If DataGrid1 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else

        End If
    End Sub

    Private Sub TraduciFormIva_visualizza_Dettagli()
        On Error Resume Next
        ' Any language code not listed, Italian included, falls back to the Italian title.
        Select Case Id_LinguaClient
            Case "EN"
                Label21.Text = "VAT Accounting records"
            Case "ES"
                Label21.Text = "TVA Registros contables"
            Case "PO"
                Label21.Text = "TVA Transacções contábeis"
            Case "FR"
                Label21.Text = "Mouvements Comptables"
            Case Else
                Label21.Text = "Movimenti Contabili IVA"
        End Select
    End Sub
End Class
