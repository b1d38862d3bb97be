' Loads a spreadsheet of exchange rates into a scratch table named with NomePc, lets the user
' choose which columns hold the date, the currency code and the rate, and then writes each usable
' row into the cambiun table. Load creates the scratch table, fills it through Importa_UnExcelNew,
' removes blank and header rows and shows it in DataGrid2. The user confirms Text1, Text2 and
' Text3 in turn, which set ColDate, ColCurr and ColRate; confirming Text3 runs Elabora, which
' removes rows that are empty in those columns. Command1 then parses each row, inserts or updates
' the matching cambiun row and deletes the handled row, so the grid that Ridimensiona reloads
' lists only the rows that were skipped. The sql string, the recordsets rrcd0 and rrcd1 and the
' connections cn and cs are shared by these steps.
#Region "Imports"

Imports System.IO
Imports System.Resources
Imports System.ComponentModel
Imports ADODB
Imports System.Data.SqlClient
Imports System.Data
Imports Microsoft.Office.Interop

#End Region

Friend Class ImportaTassiUn
    Inherits System.Windows.Forms.Form

#Region "Declarations"
    ''' <summary>
    ''' Progress-bar increment per source record, set in Command1_Click to ProgressBar1.Maximum
    ''' divided by the record count; with a maximum of 100 and 40 rows it is 2.5.
    ''' </summary>
    Dim Passi As Double
    ''' <summary>
    ''' Running progress value; it is not reset between clicks and wraps to 0 when the next step
    ''' would reach the maximum.
    ''' </summary>
    Dim Passo_attuale As Double
    Dim i As Integer
    ''' <summary>
    ''' Command reused by every grid reload; each reload replaces it with a new command from cs and
    ''' disposes it after reading.
    ''' </summary>
    Dim Command02 As SqlCommand = New SqlCommand
    Dim PosDgv2 As Integer
    Dim PosStart2 As Integer
    ''' <summary>
    ''' Holds the text of the last query used to fill DataGrid2; each reload overwrites it.
    ''' </summary>
    Dim StringaExportDataGrid2 As String
    Dim Pos As Double
    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")
#End Region

#Region "Functions"

    ''' <summary>
    ''' Opens the workbook named in txtFileZippato through GetExcel, adds a worksheet, renames sheet
    ''' Foglio1 to ErroriImportazione and sets all its cells to Times New Roman size 8; nothing
    ''' happens when the path is empty.
    ''' </summary>
    Public Sub Apri_Excel()

        If IsNt(txtFileZippato.Text) Then Exit Sub

        Call GetExcel(txtFileZippato.Text)

        ' From here on any error jumps to the end label, so a missing Foglio1 or a failed rename
        ' stops the formatting without a message.
        On Error GoTo ehhhhho

        Call AddWorksheet()

        Call FocusSheet("Foglio1")
        Call ChangeName("ErroriImportazione")
        ' Selecting all cells makes Selection.Font below apply to the whole sheet rather than to
        ' one cell.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' This block repeats the previous one and also sets the size, so the font ends at size 8.
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

ehhhhho:

    End Sub

#End Region


#Region "Click"

    ''' <summary>
    ''' Runs the import: reads each scratch row through the chosen columns, turns the date text into
    ''' a Date, then inserts or updates the matching cambiun row and deletes the source row. Skipped
    ''' rows stay in the scratch table and are shown again by Ridimensiona at the end.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        If IsNt(ColCurr) Then Exit Sub
        If IsNt(ColRate) Then Exit Sub
        If IsNt(ColDate) Then Exit Sub

        ProgressBar1.Visible = True
        ' Errors before the loop are ignored; inside the loop the handler at ehh shows the error
        ' text and resumes at the statement after the failing one, so one bad row does not stop
        ' the run.
        On Error Resume Next
        Dim Isovaluta As String
        Dim ValoreCambio, Inizio As String

        ' The chosen column numbers become names such as col3; with ColDate = 1, ColCurr = 2 and
        ' ColRate = 5 the query reads col1 as Inizio, col2 as isoValuta and col5 as Tasso and
        ' leaves out rows with no code.
        sql = "Select "
        sql = sql & vbCrLf & " col" & Int(ColDate) & " as Inizio,"
        sql = sql & vbCrLf & " col" & Int(ColCurr) & " as isoValuta ,"
        sql = sql & vbCrLf & " col" & Int(ColRate) & " as Tasso"
        sql = sql & vbCrLf & " from TmpCambiUN" & NomePc & " where not col" & ColCurr & " is null"

        Dim mese As Integer
        Dim posizione1 As Integer

        With rrcd0
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' The cursor goes to the end and back so RecordCount covers the full set before the
            ' loop starts at the first row; with no rows this block is skipped and Passi keeps its
            ' previous value.
            If Not rrcd0.EOF Then
                .MoveLast()
                Passi = rrcd0.RecordCount
                Passi = ProgressBar1.Maximum / Passi
                .MoveFirst()
            End If

            Do Until rrcd0.EOF
                On Error GoTo ehh

                Isovaluta = ""

                ' Skips an empty code or a header cell equal to "code" in any letter case. The
                ' row is left in the scratch table and the loop moves on to the next record.
                If IsNt(rrcd0.Fields("IsoValuta").Value) Or LCase(rrcd0.Fields("IsoValuta").Value) Like "code" Then
                    GoTo ELTASSO
                End If

                ' Any code starting with eur, in any letter case, is stored as Euro; every other
                ' code is kept as read.
                If Not LCase(rrcd0.Fields("IsoValuta").Value) Like "eur*" Then
                    Isovaluta = rrcd0.Fields("IsoValuta").Value
                Else
                    Isovaluta = "Euro"
                End If

                Stringa = rrcd0.Fields("IsoValuta").Value

                If IsNt(Isovaluta) Then GoTo ELTASSO

                ' Rows whose rate cell is not numeric are skipped and remain in the scratch table.
                If Not IsNumeric(rrcd0.Fields("Tasso").Value) Then GoTo ELTASSO

                Dim aggiungianno As Boolean = False
                Inizio = rrcd0.Fields("Inizio").Value
                ' This direct conversion is the date used when the text contains none of the month
                ' abbreviations tested below; if it fails, the ehh handler reports it and
                ' execution resumes at the next line.
                Dim ValoreCambioDate As Date = rrcd0.Fields("Inizio").Value

                ' The cell text has the form "dd Mon yyyy", for example "01 Jan 2023", which
                ' becomes "01/01/2023". Then mese = 2 (the length of the part before the first
                ' "/"), posizione1 = 6, and the year is Mid(s, 7, 4) = "2023". The number before
                ' the month name goes into the day argument of DateSerial and the month number
                ' into the month argument, so here DateSerial(2023, 1, 1).
                If Inizio Like "*Jan*" Then
                    Inizio = Replace(Inizio, " Jan ", "/01/")
                    mese = 0
                    posizione1 = 0
                    mese = InStr(1, Inizio, "/") - 1
                    posizione1 = InStr(mese + 2, Inizio, "/")


                    ValoreCambioDate = DateSerial(CInt(Mid(Inizio, posizione1 + 1, 4)), CInt(Mid(Inizio, mese + 2, posizione1 - (mese + 1) - 1)), CInt(Strings.Left(Inizio, mese)))

                End If

                ' Each block repeats the same parsing for one month: a text such as 1 Feb 2023
                ' becomes 1/02/2023, giving mese = 1, posizione1 = 5, year Mid(s, 6, 4) = 2023,
                ' month Mid(s, 3, 2) = 02 and day 1. Each block replaces only its own abbreviation
                ' when it has a space on both sides.
                If Inizio Like "*Feb*" Then
                    Inizio = Replace(Inizio, " Feb ", "/02/")
                    mese = 0
                    posizione1 = 0

                    mese = InStr(1, Inizio, "/") - 1
                    posizione1 = InStr(mese + 2, Inizio, "/")

                    ValoreCambioDate = DateSerial(CInt(Mid(Inizio, posizione1 + 1, 4)), CInt(Mid(Inizio, mese + 2, posizione1 - (mese + 1) - 1)), CInt(Strings.Left(Inizio, mese)))
                End If

                If Inizio Like "*Mar*" Then
                    Inizio = Replace(Inizio, " Mar ", "/03/")
                    mese = 0
                    posizione1 = 0

                    mese = InStr(1, Inizio, "/") - 1
                    posizione1 = InStr(mese + 2, Inizio, "/")

                    ValoreCambioDate = DateSerial(CInt(Mid(Inizio, posizione1 + 1, 4)), CInt(Mid(Inizio, mese + 2, posizione1 - (mese + 1) - 1)), CInt(Strings.Left(Inizio, mese)))
                End If

                If Inizio Like "*Apr*" Then
                    Inizio = Replace(Inizio, " Apr ", "/04/")
                    mese = 0
                    posizione1 = 0

                    mese = InStr(1, Inizio, "/") - 1
                    posizione1 = InStr(mese + 2, Inizio, "/")

                    ValoreCambioDate = DateSerial(CInt(Mid(Inizio, posizione1 + 1, 4)), CInt(Mid(Inizio, mese + 2, posizione1 - (mese + 1) - 1)), CInt(Strings.Left(Inizio, mese)))
                End If

                If Inizio Like "*May*" Then
                    Inizio = Replace(Inizio, " May ", "/05/")
                    mese = 0
                    posizione1 = 0

                    mese = InStr(1, Inizio, "/") - 1
                    posizione1 = InStr(mese + 2, Inizio, "/")

                    ValoreCambioDate = DateSerial(CInt(Mid(Inizio, posizione1 + 1, 4)), CInt(Mid(Inizio, mese + 2, posizione1 - (mese + 1) - 1)), CInt(Strings.Left(Inizio, mese)))
                End If

                If Inizio Like "*Jun*" Then
                    Inizio = Replace(Inizio, " Jun ", "/06/")
                    mese = 0
                    posizione1 = 0

                    mese = InStr(1, Inizio, "/") - 1
                    posizione1 = InStr(mese + 2, Inizio, "/")

                    ValoreCambioDate = DateSerial(CInt(Mid(Inizio, posizione1 + 1, 4)), CInt(Mid(Inizio, mese + 2, posizione1 - (mese + 1) - 1)), CInt(Strings.Left(Inizio, mese)))
                End If

                If Inizio Like "*Jul*" Then
                    Inizio = Replace(Inizio, " Jul ", "/07/")
                    mese = 0
                    posizione1 = 0

                    mese = InStr(1, Inizio, "/") - 1
                    posizione1 = InStr(mese + 2, Inizio, "/")

                    ValoreCambioDate = DateSerial(CInt(Mid(Inizio, posizione1 + 1, 4)), CInt(Mid(Inizio, mese + 2, posizione1 - (mese + 1) - 1)), CInt(Strings.Left(Inizio, mese)))
                End If

                If Inizio Like "*Ago*" Then
                    Inizio = Replace(Inizio, " Ago ", "/08/")
                    mese = 0
                    posizione1 = 0

                    mese = InStr(1, Inizio, "/") - 1
                    posizione1 = InStr(mese + 2, Inizio, "/")

                    ValoreCambioDate = DateSerial(CInt(Mid(Inizio, posizione1 + 1, 4)), CInt(Mid(Inizio, mese + 2, posizione1 - (mese + 1) - 1)), CInt(Strings.Left(Inizio, mese)))
                End If

                If Inizio Like "*Sep*" Then
                    Inizio = Replace(Inizio, " Sep ", "/09/")
                    mese = 0
                    posizione1 = 0

                    mese = InStr(1, Inizio, "/") - 1
                    posizione1 = InStr(mese + 2, Inizio, "/")

                    ValoreCambioDate = DateSerial(CInt(Mid(Inizio, posizione1 + 1, 4)), CInt(Mid(Inizio, mese + 2, posizione1 - (mese + 1) - 1)), CInt(Strings.Left(Inizio, mese)))
                End If

                If Inizio Like "*Oct*" Then
                    Inizio = Replace(Inizio, " Oct ", "/10/")
                    mese = 0
                    posizione1 = 0

                    mese = InStr(1, Inizio, "/") - 1
                    posizione1 = InStr(mese + 2, Inizio, "/")

                    ValoreCambioDate = DateSerial(CInt(Mid(Inizio, posizione1 + 1, 4)), CInt(Mid(Inizio, mese + 2, posizione1 - (mese + 1) - 1)), CInt(Strings.Left(Inizio, mese)))
                End If

                If Inizio Like "*Nov*" Then
                    Inizio = Replace(Inizio, " Nov ", "/11/")
                    mese = 0
                    posizione1 = 0

                    mese = InStr(1, Inizio, "/") - 1
                    posizione1 = InStr(mese + 2, Inizio, "/")

                    ValoreCambioDate = DateSerial(CInt(Mid(Inizio, posizione1 + 1, 4)), CInt(Mid(Inizio, mese + 2, posizione1 - (mese + 1) - 1)), CInt(Strings.Left(Inizio, mese)))
                End If

                If Inizio Like "*Dec*" Then
                    Inizio = Replace(Inizio, " Dec ", "/12/")
                    mese = 0
                    posizione1 = 0

                    mese = InStr(1, Inizio, "/") - 1
                    posizione1 = InStr(mese + 2, Inizio, "/")

                    ValoreCambioDate = DateSerial(CInt(Mid(Inizio, posizione1 + 1, 4)), CInt(Mid(Inizio, mese + 2, posizione1 - (mese + 1) - 1)), CInt(Strings.Left(Inizio, mese)))
                End If


                ' Looks for an existing rate with the same code and start date; the code is
                ' trimmed and its single quotes are doubled so a quote in the cell cannot end the
                ' literal early, and StringaData supplies the date literal.
                sql = "select * from cambiun where"
                sql = sql & vbCrLf & " isoValuta like '" & Replace(Trim(Isovaluta), "'", "''") & "'"
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " (inizio =" & StringaData(ValoreCambioDate) & vbCrLf & ")"
                sql = sql & vbCrLf & " order by" & vbCrLf & " inizio "
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' With no match a new row is added; with a match the first row found is
                ' overwritten, so importing the same month again updates the rate instead of
                ' adding a second row.
                If rrcd1.EOF And Not IsNt(rrcd0.Fields("Tasso").Value) Then
                    rrcd1.AddNew()
                End If

                If Not IsNt(rrcd0.Fields("Tasso").Value) Then
                    rrcd1.Fields("Inizio").Value = ValoreCambioDate
                    ' Day 0 of the next month is the last day of this month: a start of 15 Feb
                    ' 2024 gives DateSerial(2024, 3, 0) = 29 Feb 2024.
                    rrcd1.Fields("Fine").Value = DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value) + 1, 0)
                    rrcd1.Fields("IdValuta").Value = F_Valuta(Isovaluta)
                    rrcd1.Fields("IsoValuta").Value = Trim(Isovaluta)

                    ' A failed read of the rate is passed over here without a message, and the ehh
                    ' handler is restored before the value is written.
                    On Error Resume Next
                    ValoreCambio = rrcd0.Fields("Tasso").Value
                    On Error GoTo ehh
                    rrcd1.Fields("Tasso").Value = ValoreCambio

                    rrcd1.Update()
                End If

                rrcd1.Close()
                ' Deleting the handled row from the scratch table is what makes the grid shown
                ' afterwards list only rows that were not imported.
                rrcd0.Delete(ADODB.AffectEnum.adAffectCurrent)

                On Error GoTo ehh

ELTASSO:

                ' Advances the bar by Passi and wraps to 0 instead of passing the maximum; with
                ' Passi = 2.5 and a maximum of 100, the fortieth step would reach 100 and so sets
                ' the bar back to 0.
                If Passo_attuale + Passi < ProgressBar1.Maximum Then
                    Passo_attuale = Passo_attuale + Passi
                Else
                    Passo_attuale = 0
                End If


                ProgressBar1.Value = Passo_attuale

                .MoveNext()

            Loop

            .Close()

        End With

        ' Reloads the grid from the scratch table so the user sees the rows left over.
        Call Ridimensiona()

        Exit Sub

ehh:
        MsgBox(Err.Description)

        Resume Next

    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub
#End Region

#Region "Resize"

    ''' <summary>
    ''' Keeps the grid 29 pixels narrower than the form and stretches the title label across the
    ''' top; height is not in BoundsSpecified, so the 0 passed for it is ignored.
    ''' </summary>
    Private Sub ImportaTassiUn_Resize(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Resize
        On Error Resume Next
        DataGrid2.Width = Me.Width - 29
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
    End Sub

#End Region

#Region "Load"

    ''' <summary>
    ''' Creates a scratch table named with NomePc, asks for the Excel file, fills the table from it
    ''' and shows it in DataGrid2; cancelling the file dialog closes the form.
    ''' </summary>
    Private Sub ImportaTassiUn_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Call TraduciFormImportaTassiUn()

        Dim i As Int16

        On Error Resume Next

        ' The drop fails when the table does not exist yet; On Error Resume Next lets the load go
        ' on.
        sql = "drop table TmpCambiUN" & NomePc
        Call EseguiSqlComm(sql)

        ' The table has an identity key followed by eight nullable text columns, Col1 to Col8, of
        ' up to 18 characters, so the column numbers the user types map straight onto these names.
        sql = "create table TmpCambiUN" & NomePc & "("
        sql = sql & vbCrLf & " idAutonumber int NOT NULL identity(1,1),"

        For i = 1 To 7

            sql = sql & vbCrLf & " Col" & i & " NvarChar(18) NULL,"

        Next

        sql = sql & vbCrLf & " Col8 NvarChar(18) NULL,"

        sql = sql & vbCrLf & " )"

        Call EseguiSqlComm(sql)

        If IsLd("frmbrowserun") Then FrmBrowserUn.Close()

        ColCurr = 0
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient


        On Error Resume Next

        Dim CurFileZippato As String = ""

        txtFileOrigine.Text = "Excel"

        ' ApriFileExcel returns the chosen path through CurFileZippato; a False result or an empty
        ' path closes the form and ends the load.
        If ApriFileExcel(OpenFileDialog1, CurFileZippato) Then

            txtFileOrigine.Text = CurFileZippato

            txtFileZippato.Text = CurFileZippato

        Else

            Me.Close()
            Exit Sub

        End If

        If IsNt(CurFileZippato) Then
            Me.Close()
            Exit Sub
        End If

        On Error Resume Next
        Dim trovato As Boolean
        ' The parentheses pass a copy of the text, so the text box keeps its value even if the
        ' called routine changes its argument.
        Call Importa_UnExcelNew((txtFileZippato.Text), trovato)


        ' Removes rows whose first four columns are all empty, then any row where one of those
        ' columns starts with Country, which drops the sheet's header lines.
        sql = " delete from  TmpCambiUN" & NomePc & " where col1 is null "
        For i = 2 To 4
            sql = sql & vbCrLf & " and Col" & i & " is null"
        Next
        Call EseguiSqlComm(sql)

        sql = " delete from  TmpCambiUN" & NomePc & " where col1 like 'Country%' "
        For i = 2 To 4
            sql = sql & vbCrLf & " or Col" & i & " like 'Country%' "
        Next
        Call EseguiSqlComm(sql)


        On Error Resume Next
        Call Apri_Cs()
        ' The grid is filled from a new DataTable read through cs; it is writable only while the
        ' binding source is set and is made read-only again afterwards.
        Dim DS2 As New DataTable


        Command02 = cs.CreateCommand

        Command02.CommandText = "SELECT * from TmpCambiUN" & NomePc

        StringaExportDataGrid2 = Command02.CommandText


        DS2.Clear()

        DS2.Load(Command02.ExecuteReader)

        Command02.Dispose()

        DataGrid2.InitializeLifetimeService()

        Dim bs As BindingSource = New BindingSource(DS2, Nothing)

        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bs
        DataGrid2.RowTemplate.Height = 19
        Call Cs_close(cs, Command02)
        DataGrid2.ReadOnly = True


        ColCurr = 0

        ' This prompt starts the column selection that continues through Text1, Text2 and Text3.
        MsgBox(S_QSelColDate())
    End Sub

#End Region

#Region "Closing"

    ''' <summary>
    ''' Cancel is only a local copy of eventArgs.Cancel, so changing it would not stop the form from
    ''' closing.
    ''' </summary>
    Private Sub ImportaTassiUn_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason

        On Error Resume Next

        If IsNt(txtFileZippato.Text) Then Exit Sub

        Exit Sub

    End Sub

#End Region

#Region "Closed"

    ''' <summary>
    ''' Closes cn_temp and hands control back through Back_Form; errors from either call are
    ''' skipped.
    ''' </summary>
    Private Sub ImportaTassiUn_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        cn_temp.Close()
        Call Back_Form()
    End Sub

#End Region

#Region "Change"

    ''' <summary>
    ''' An empty selection is ignored; otherwise the combo is hidden and the labels are set again
    ''' from Id_LinguaClient.
    ''' </summary>
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ComboLingua.SelectedIndexChanged

        If ComboLingua.Text = "" Then Exit Sub

        ComboLingua.Visible = False
        Call TraduciFormImportaTassiUn()

    End Sub

#End Region

#Region "keyUp"

    ''' <summary>
    ''' F12 resets the row template and every existing row to 19 pixels, the height used when the
    ''' grid is loaded.
    ''' </summary>
    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp

        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        On Error Resume Next

        If DataGrid2 Is Nothing Then Exit Sub
        If KeyCode = Keys.F12 Then

            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next

        Else

        End If

    End Sub

#End Region

#Region "Procedure"
    ''' <summary>
    ''' Scratch-table column number holding the currency code, set from Text2 and used to build
    ''' names such as col2.
    ''' </summary>
    Dim ColCurr As Double
    ''' <summary>
    ''' Runs once all three columns are known: deletes scratch rows that are empty in any chosen
    ''' column, so Command1 only meets rows with a date, a code and a rate, then reloads the grid
    ''' with filterable headers and enables the buttons.
    ''' </summary>
    Private Sub Elabora()

        If IsNt(ColRate) Then Exit Sub
        If IsNt(ColCurr) Then Exit Sub
        If IsNt(ColDate) Then Exit Sub

        Command1.Enabled = True

        cn.Execute("delete from TmpCambiUN" & NomePc & " where col" & ColCurr & " is null")
        cn.Execute("delete from TmpCambiUN" & NomePc & " where col" & ColDate & " is null")
        cn.Execute("delete from TmpCambiUN" & NomePc & " where col" & ColRate & " is null")

        On Error Resume Next
        Call Apri_Cs()

        Dim DS2 As New DataTable


        Command02 = cs.CreateCommand

        Command02.CommandText = "SELECT * from TmpCambiUN" & NomePc

        StringaExportDataGrid2 = Command02.CommandText

        DS2.Clear()

        DS2.Load(Command02.ExecuteReader)

        Command02.Dispose()

        DataGrid2.InitializeLifetimeService()

        Dim bs As BindingSource = New BindingSource(DS2, Nothing)

        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bs

        If Not DataGrid2.DataSource Is Nothing Then

            For Each column As DataGridViewColumn In DataGrid2.Columns

                ' Each header is wrapped in an auto-filter header cell and each column gets a
                ' 10.2-pixel font; this is repeated on every reload because a new DataSource
                ' produces new columns.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

            Next

        End If

        DataGrid2.RowTemplate.Height = 19
        Call Cs_close(cs, Command02)
        DataGrid2.ReadOnly = True

        Command1.Enabled = True
        Command4.Enabled = True

        On Error Resume Next

    End Sub
    ''' <summary>
    ''' Does the same reload as Elabora without the deletes; it runs after the import to show the
    ''' rows still in the scratch table.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next

        Call Apri_Cs()
        Dim DS2 As New DataTable


        Command02 = cs.CreateCommand

        Command02.CommandText = "SELECT * from TmpCambiUN" & NomePc

        StringaExportDataGrid2 = Command02.CommandText


        DS2.Clear()

        DS2.Load(Command02.ExecuteReader)

        Command02.Dispose()

        DataGrid2.InitializeLifetimeService()

        Dim bs As BindingSource = New BindingSource(DS2, Nothing)

        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bs

        If Not DataGrid2.DataSource Is Nothing Then

            For Each column As DataGridViewColumn In DataGrid2.Columns

                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

            Next

        End If

        DataGrid2.RowTemplate.Height = 19
        Call Cs_close(cs, Command02)
        DataGrid2.ReadOnly = True

        Command1.Enabled = True
        Command4.Enabled = True

        On Error Resume Next
    End Sub
#End Region

    ''' <summary>
    ''' Column numbers for the date and the rate, set from Text1 and Text3.
    ''' </summary>
    Dim ColDate As Double
    Dim ColRate As Double
    Dim ColT As Double
    ''' <summary>
    ''' Date taken from the first non-empty value of the date column when Text1 is confirmed.
    ''' </summary>
    Dim DataComodo As Date


    ''' <summary>
    ''' Enter or Tab confirms the date column: a numeric entry is stored in ColDate, the first
    ''' non-empty value of that column is read as a date, and focus moves to Text2.
    ''' </summary>
    Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(Text1.Text) Then
                ColDate = Text1.Text
                With rrcd1
                    .Open("select * from TmpCambiUN" & NomePc & " where not col" & ColDate & " is null", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    Try

                    ' Fields is indexed from 0 and field 0 is idAutonumber, so index 3 is Col3;
                    ' the value sits in sql only until it is split into year, month and day.
                    sql = .Fields(ColDate).Value

                    DataComodo = DateSerial(Year(sql), Month(sql), Day(sql))


                    Finally
                    ' Finally closes rrcd1 even when the value is not a date, so the recordset can
                    ' be opened again later.
                    .Close()
                    End Try
                End With
                Text2.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Confirms the currency column in the same way and moves on to Text3.
    ''' </summary>
    Private Sub Text2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(Text2.Text) Then
                ColCurr = Text2.Text
                Text3.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Confirming the rate column is the last step and runs Elabora, which cleans the scratch table
    ''' and enables the import button.
    ''' </summary>
    Private Sub Text3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(Text3.Text) Then
                ColRate = Text3.Text
                Call Elabora()
                Command1.Enabled = True
                Command4.Enabled = True
            End If
        End If
    End Sub

#Region "Traduzione"

    ''' <summary>
    ''' Sets the label texts from Id_LinguaClient; EN, ES, PO and FR have their own texts and any
    ''' other code gets the Italian ones.
    ''' </summary>
    Private Sub TraduciFormImportaTassiUn()

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Col. Dates"
                Label2.Text = "Col. Iso"
                Label21.Text = "Import UN Rate"
                Label3.Text = "XLS files"
                Label4.Text = "Col. Rate"

            Case "ES"
                Label1.Text = "Cor. Fechas"
                Label2.Text = "coronel iso"
                Label21.Text = "Importación Tasa ONU"
                Label3.Text = "Archivos XLS"
                Label4.Text = "Coronel - Cambio"

            Case "PO"
                Label1.Text = "Coronel Datas"
                Label2.Text = "Coronel Iso"
                Label21.Text = "Importação Taxa UN"
                Label3.Text = "Arquivos XLS"
                Label4.Text = "Coronel - Cambio"

            Case "FR"
                Label1.Text = "Dates des colonels"
                Label2.Text = "Colonel Iso"
                Label21.Text = "Importer Taux UN"
                Label3.Text = "Fichiers XLS"
                Label4.Text = "Tarif col."


            Case Else
                Label1.Text = "Col. Date"
                Label2.Text = "Col. Iso"
                Label21.Text = "Importa Tassi UN"
                Label3.Text = "File XLS"
                Label4.Text = "Col. Rate"
        End Select
    End Sub

#End Region

End Class
