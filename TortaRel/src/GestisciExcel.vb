' Drives Excel through COM interop for the rest of the program. GetExcel or CreateExcel start an
' Excel.Application and a workbook and store them in the shared fields MyXl, xlBook and xlSheet,
' which the export, formatting, save and close routines read. FocusSheet picks the target sheet,
' the ExportRsetInXls routines run a query on the shared connection cn and paste the rows at a
' cell, and SalvaXls or CloseExcel end the session. GetExcel notes whether Excel was already
' running and the Id of the newest Excel process, so CloseExcel can kill that one process.
' GetExcel must run first, a sheet must be chosen before sheet-level work, and CloseExcel comes
' last.
Imports System
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports Microsoft
Imports System.Management
Imports Microsoft.Office.Interop

Imports System.Runtime.InteropServices

Module GestisciExcel
    Public TestXls As String
    Private hWnd As Integer
    Private Const WM_USER As Short = &H400s
    Public NomeTabExc As String
    ''' <summary>
    ''' Shared Excel instance, set by GetExcel or CreateExcel and quit and released by CloseExcel;
    ''' most routines below fail under their error handlers if it is Nothing.
    ''' </summary>
    Public MyXl As Excel.Application
    Public xlBook As Excel.Workbook
    ''' <summary>
    ''' Target sheet: CreateExcel sets it to the first sheet and FocusSheet to the chosen one; the
    ''' export and column-sizing routines rely on it.
    ''' </summary>
    Public xlSheet As Excel.Worksheet

    ''' <summary>
    ''' Filled by FocusSheet with each sheet as it is offered to the user.
    ''' </summary>
    Public wksSheetByIndex As Excel.Worksheet
    Public wksSheetByName As Excel.Worksheet

    Public wkbNew As Excel.Workbook
    Public wkbCurrent As Excel.Workbook

    Public wksNewSheet As Excel.Worksheet
    Public wksNewSheets As Excel.Worksheet

    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' lpWindowName is declared as Integer, so only a numeric value such as 0 (no title filter) can
    ''' be passed, not a window title.
    ''' </summary>
    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" _
        (ByVal lpClassName As String, ByVal lpWindowName As Integer) As Integer

    ''' <summary>
    ''' One dialog shared by every SalvaXls call, so the last chosen file name stays in it between
    ''' calls.
    ''' </summary>
    Dim CommonDialog1 As New SaveFileDialog

    ''' <summary>
    ''' Sets two ACE OLEDB provider options on the server behind cn, which SQL Server needs to open
    ''' Excel files with that provider. Errors are ignored, so a refused setting gives no message.
    ''' </summary>
    Public Sub ConfiguraXlsPerSQL()
        On Error Resume Next

        SQL = "EXEC sp_MSset_oledb_prop N'Microsoft.ACE.OLEDB.12.0', N'AllowInProcess', 1"
        ' Both EXEC statements are sent in one batch, separated by a line break.
        SQL = SQL & vbCrLf & "EXEC sp_MSset_oledb_prop N'Microsoft.ACE.OLEDB.12.0', N'DynamicParameters', 1"


        cn.Execute(SQL)

    End Sub

    Public Sub AccessProcessKill()
        ' A process that ends while the list is read has no name any more: it is skipped.
        On Error Resume Next
        For Each p As Process In Process.GetProcesses()
            ' SQL is used only as a scratch variable here and is cleared at the end, so callers
            ' find it empty afterwards.
            SQL = p.ProcessName.ToString
            If SQL Like "MSACCESS*" Then p.Kill()
        Next
        SQL = ""
    End Sub

    ''' <summary>
    ''' Set by DetectExcel before GetExcel starts its own instance, so it reflects only Excel
    ''' instances that were already open; CloseExcel reads it to decide whether to kill a process.
    ''' </summary>
    Dim XlsIsRunning As Boolean
    Dim AccessIsRunning As Boolean

    Private Sub DetectExcel()
        XlsIsRunning = False
        ' The snapshot has to be taken before New Excel.Application, or the new instance would
        ' always be counted.
        MyXlProcesses = Process.GetProcessesByName("Excel")
        If Not IsNt(MyXlProcesses.Length) Then XlsIsRunning = True
    End Sub

    Dim MyXlProcesses() As Process
    ''' <summary>
    ''' Id of the Excel process taken as the one GetExcel started; 0 when none was found.
    ''' </summary>
    Dim MyXlProcessesId As Integer

    ''' <summary>
    ''' Called at the end of GetExcel, once the new instance exists; the last entry in the process
    ''' list is taken as that instance. On any exception the Id stays 0, and since no Excel process
    ''' has Id 0, the later kill finds nothing.
    ''' </summary>
    Private Sub ExcelProcessInit()

        Try

            MyXlProcesses = System.Diagnostics.Process.GetProcessesByName("Excel")
            MyXlProcessesId = 0

            Dim nProcess() As System.Diagnostics.Process = Process.GetProcessesByName("Excel")
            If nProcess.Length > 0 Then MyXlProcessesId = nProcess(nProcess.Length - 1).Id

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' If no Excel was running before GetExcel, the process with the remembered Id is killed. Otherwise
    ''' only the remembered Id is killed, so the user's other instances stay open.
    ''' </summary>
    Private Sub ExcelProcessKill()

        If XlsIsRunning = False Then
            Dim MyXlProcesses() As Process
            MyXlProcesses = System.Diagnostics.Process.GetProcessesByName("Excel")
            For Each p As Process In MyXlProcesses
                If p.Id = MyXlProcessesId Then p.Kill()
            Next
            ' The first loop is outside the Try, so an exception from Kill, such as a process that
            ' has already ended, goes to the caller; CloseExcel's handler resumes past it.
            GoTo ProcessKilled
        End If

        Try

            Dim MyXlProcesses() As Process
            MyXlProcesses = System.Diagnostics.Process.GetProcessesByName("Excel")

            For i As Integer = 0 To MyXlProcesses.Length - 1
                If MyXlProcesses(i).Id = MyXlProcessesId Then MyXlProcesses(i).Kill()
            Next

        Catch ex As Exception

        End Try


ProcessKilled:

    End Sub

    ''' <summary>
    ''' Kills every process whose upper-cased name starts with EXCEL, so "excel" matches as well,
    ''' including instances this module did not start. No error handling, and SQL is left holding
    ''' the last process name.
    ''' </summary>
    Public Sub ExcelProcessStop()
        For Each p As Process In Process.GetProcesses()
            SQL = p.ProcessName.ToString
            If UCase(SQL) Like "EXCEL*" Then p.Kill()
        Next
    End Sub

    ''' <summary>
    ''' Selects row Riga and then inserts a blank row above row 1 of the active sheet, pushing every
    ''' existing row down by one.
    ''' </summary>
    Public Sub AddRowExcel(ByVal Riga As Integer)

        Dim Str As String = """A" & Riga & ":Z" & Riga & """"

        MyXl.Application.Rows(Riga).Select()

        MyXl.Application.Rows(1).Insert()

    End Sub

    ''' <summary>
    ''' Opens a new workbook from the ExpForm.xlsx template in the temp folder and writes 1 to 99 in
    ''' column A, filling each cell with the palette colour of the same index. Excel's palette has
    ''' indexes 1 to 56, so from row 57 the assignment fails; Resume Next leaves the number without
    ''' a fill.
    ''' </summary>
    Private Sub EsportaColoriExcel()

        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")

        For i = 1 To 99
            MyXl.Application.Cells(i, 1).Select()
            MyXl.Application.Cells(i, 1).Value = i
            With MyXl.Application.Selection.Interior
                On Error Resume Next
                .ColorIndex = i
            End With
        Next

    End Sub

    ''' <summary>
    ''' Works through the Selection, so xlSheet must be the active sheet. Columns B:AJ are set to a
    ''' fixed width, then autofitted, and finally every row height is autofitted to the wrapped
    ''' content.
    ''' </summary>
    Public Sub AutoDimensionaColonne()

        xlSheet.Columns("B:AJ").Select()
        MyXl.Selection.ColumnWidth = 56.89
        xlSheet.Columns("B:AJ").EntireColumn.AutoFit()
        xlSheet.Cells.Select()
        xlSheet.Cells.EntireRow.AutoFit()

    End Sub


    Public Sub SalvaXls(ByVal NomeFile As String)


        ' Excel is hidden while the dialog is open; after Cancel it is never shown again here.
        MyXl.Application.Visible = False

        On Error Resume Next

        ' Replace removes every ".xlsx" in the name before one is appended, so "Report.xlsx" stays
        ' "Report.xlsx" and "a.xlsx.b" becomes "a.b.xlsx".
        NomeFile = Replace(NomeFile, ".xlsx", "")

        CommonDialog1.FileName = NomeFile & ".xlsx"
        CommonDialog1.Filter = "xls files(*.xlsx)|*.xlsx|xls files(*.xls)|*.xls|tutti i files(*.*)|*.*"
        CommonDialog1.FilterIndex = 0

        CommonDialog1.DefaultExt = "xlsx"


        On Error GoTo Errore

        If CommonDialog1.ShowDialog() = DialogResult.OK Then

            ' SaveCopyAs writes the chosen file while xlBook keeps its own name; Excel is then
            ' closed.
            xlBook.SaveCopyAs(CommonDialog1.FileName)
            CloseExcel()

        End If

        Exit Sub

Errore:

        MsgBox(Err.Description)
        ' After the message, execution resumes on the next statement, so a failed SaveCopyAs still
        ' leads to CloseExcel.
        Resume Next

    End Sub

    ''' <summary>
    ''' Same flow as ExportRsetInXls but without autofit and without a message box: on error the
    ''' query is passed to SalvaInTxtComando and execution resumes. N_RigheRset and N_ColRset stay 0
    ''' for an empty result or a failed open.
    ''' </summary>
    Public Sub ExportRsetInXlsNF(ByVal Cella As String, ByVal TestoQuery As String)

        N_RigheRset = 0
        N_ColRset = 0

        On Error Resume Next
        MyXl.Application.Visible = True

        MyXl.Application.Range(Cella).Select()

        On Error Resume Next
        ' The cell is both selected on the application and activated on xlSheet, and errors are
        ' ignored in case that sheet is not the active one.
        xlSheet.Range(Cella).Activate()

        On Error GoTo ErroreEseguiSql

        Dim RS As New ADODB.Recordset
        RS.Open(TestoQuery, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not RS.EOF Then
            ' With a keyset cursor, MoveLast then MoveFirst makes RecordCount report the full row
            ' count, e.g. 250, before copying starts.
            RS.MoveLast()
            RS.MoveFirst()
            N_RigheRset = RS.RecordCount
            N_ColRset = RS.Fields.Count

            ' CopyFromRecordset writes only the data rows, no field names, starting at Cella and
            ' spreading right and down.
            MyXl.Application.Range(Cella).CopyFromRecordset(RS)

        Else

        End If

        RS.Close()

        Exit Sub

ErroreEseguiSql:

        SalvaInTxtComando(TestoQuery)
        Resume Next

    End Sub

    ''' <summary>
    ''' Runs TestoQuery on cn and pastes the rows at Cella, recording the row and column counts in
    ''' N_RigheRset and N_ColRset, then autofits every column and row of the active sheet.
    ''' </summary>
    Public Sub ExportRsetInXls(ByVal Cella As String, ByVal TestoQuery As String)

        N_RigheRset = 0
        N_ColRset = 0
        On Error Resume Next
        MyXl.Application.Visible = True

        MyXl.Application.Range(Cella).Select()

        On Error Resume Next
        xlSheet.Range(Cella).Activate()

        On Error GoTo ErroreEseguiSql


        Dim RS As New ADODB.Recordset
        RS.Open(TestoQuery, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not RS.EOF Then
            RS.MoveLast()
            RS.MoveFirst()
            N_RigheRset = RS.RecordCount
            N_ColRset = RS.Fields.Count

            MyXl.Application.Range(Cella).CopyFromRecordset(RS)
            MyXl.Cells.Select()
            MyXl.Cells.EntireColumn.AutoFit()
            MyXl.Cells.EntireRow.AutoFit()

        Else

        End If

        RS.Close()

        Exit Sub

ErroreEseguiSql:
        MsgBox(Err.Description) : SalvaInTxtComando(TestoQuery)
        ' If the recordset never opened, the routine stops after the message instead of resuming
        ' into the copy and Close calls.
        If RS.State = ADODB.ObjectStateEnum.adStateClosed Then Exit Sub
        Resume Next


    End Sub

    ''' <summary>
    ''' Starts a new Excel instance and creates xlBook with Workbooks.Add(NomeFile), which treats
    ''' the file as a template, so the file on disk is not changed. DetectExcel must come before the
    ''' new instance and ExcelProcessInit after it, so that only the new process's Id is recorded.
    ''' </summary>
    Public Sub GetExcel(ByRef NomeFile As String)

        On Error Resume Next

        On Error GoTo NoExcel

        Err.Clear()

        DetectExcel()

        MyXl = New Excel.Application
        xlBook = MyXl.Workbooks.Add(NomeFile)

        MyXl.Visible = False

        xlBook.Activate()

        MyXl.Application.Visible = True

        ExcelProcessInit()

        Exit Sub

NoExcel:

        MsgBox(Err.Description)
        ' The handler is armed again after each Resume Next, so one failed Add can produce several
        ' messages as the following lines fail too.
        Resume Next

    End Sub

    ''' <summary>
    ''' CreateObject("Excel.Sheet") returns a Workbook, and MyXl is taken from its Application.
    ''' NomeFile is not used, and DetectExcel and ExcelProcessInit are not called, so CloseExcel
    ''' works from whatever values earlier calls left.
    ''' </summary>
    Public Sub CreateExcel(Optional ByRef NomeFile As String = "")


        On Error Resume Next
        Err.Clear()
        xlBook = CreateObject("Excel.Sheet")

        xlSheet = xlBook.Worksheets(1)
        MyXl = xlBook.Application

        MyXl.Application.Visible = True
        MyXl.Parent.Windows(1).Visible = True

        Exit Sub
        Resume Next

    End Sub

    ''' <summary>
    ''' When IsNt(Tabella) holds, offers each sheet in turn and writes the chosen name back into the
    ''' ByRef Tabella; otherwise it selects the named sheet directly. Every successful path jumps to
    ''' ErroreConferma, which shows Excel again. If the user goes through every sheet without
    ''' choosing one, Errore is set and Excel is closed.
    ''' </summary>
    Public Sub FocusSheet(Optional ByRef Tabella As String = "")

        On Error GoTo ErroreFocusSheet

        MyXl.Application.Visible = False

        If IsNt(Tabella) Then

            Dim Ris As Integer

            For i = 1 To MyXl.Application.Worksheets.Count

                With MyXl.Application.ActiveWorkbook
                    wksSheetByIndex = MyXl.Application.Worksheets(i)
                End With

                ' These texts are filled before S_Ask() is called in the prompt below.
                ITA = "' è il Foglio di Lavoro che cerchi?"
                ENG = "' is the sheet you are looking for?"
                ESP = "' es la hoja que está buscando?"
                POR = "' é a folha que você está procurando?"
                FRA = "' est la feuille que vous cherchez?"

                ' OkCancel (1) plus AbortRetryIgnore (2) adds up to 3, the Yes/No/Cancel set. Yes
                ' returns 6 and picks the sheet, Cancel returns 2 and clears Tabella, and No moves
                ' on to the next sheet.
                Ris = MsgBox("'" & MyXl.Application.Worksheets(i).NAME & S_Ask(), MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2)
                If Ris = 6 Then
                    Tabella = MyXl.Application.Worksheets(i).NAME
                    MyXl.Application.Worksheets(Tabella).select()
                    xlSheet = MyXl.Application.Sheets(Tabella)
                    ' This assignment replaces the one above, so xlSheet always ends up being the
                    ' sheet of that name in xlBook.
                    xlSheet = xlBook.WorkSheets(Tabella)
                    GoTo ErroreConferma
                ElseIf Ris = 2 Then
                    Tabella = ""
                    GoTo ErroreConferma
                End If

            Next

        Else

            MyXl.Application.Visible = True
            MyXl.Application.Worksheets(Tabella).select()
            xlSheet = MyXl.Application.Sheets(Tabella)
            xlSheet = xlBook.WorkSheets(Tabella)
            GoTo ErroreConferma

        End If

        Errore = True
        CloseExcel()

        Exit Sub

ErroreConferma:

        MyXl.Application.Visible = True

        Exit Sub

ErroreFocusSheet:
        ' An unknown sheet name fails quietly here, so xlSheet keeps its previous value and Excel
        ' is still made visible.
        Resume Next
    End Sub


    ''' <summary>
    ''' The COM reference is released and GC.Collect runs whether or not the release throws. obj is
    ''' ByVal, so setting it to Nothing clears only the local copy; the callers' fields keep their
    ''' references.
    ''' </summary>
    Private Sub ReleaseObject(ByVal obj As Object)

        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing

        Catch excep As Exception
            obj = Nothing

        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Hides the window, closes xlBook without saving, quits Excel and releases sheet, book and
    ''' application. When Excel was not running before GetExcel, it then kills the recorded process
    ''' so no instance is left behind. Every error resumes at the next step.
    ''' </summary>
    Public Sub CloseExcel()

        On Error Resume Next
        MyXl.Application.Parent.Windows(1).Visible = False

        On Error GoTo ErrCloseExcel
        xlBook.Close(SaveChanges:=False)

        Stringa = Err.Number

        MyXl.Application.Quit()


        MyXl.Quit()

        ReleaseObject(xlSheet)
        ReleaseObject(xlBook)
        ReleaseObject(MyXl)

        If XlsIsRunning = False Then ExcelProcessKill()
        Exit Sub

ErrCloseExcel:
        Resume Next

    End Sub

    ''' <summary>
    ''' Alerts are turned off so Delete does not ask for confirmation, and Resume Next makes sure
    ''' they are turned back on even after a failure. The result is True when no error occurred; a
    ''' sheet name that does not exist gives False.
    ''' </summary>
    Function DeleteWorksheet(ByRef strSheetName As String) As Boolean

        On Error Resume Next
        MyXl.Application.DisplayAlerts = False

        MyXl.ActiveWorkbook.Worksheets(strSheetName).Delete()
        MyXl.Application.DisplayAlerts = True

        Return Not CBool(Err.Number)

    End Function

    ''' <summary>
    ''' Adds a sheet to the active workbook, reports its generated name, then deletes it through
    ''' DeleteWorksheet and reports the result.
    ''' </summary>
    Sub TestDeleteWorksheet()
        Dim xlSheetD As Excel.Worksheet
        Dim strName As String

        xlSheetD = MyXl.Worksheets.Add()

        strName = xlSheetD.Name
        MsgBox("'" & strName & "' has been added to the Worksheets collection.")

        If DeleteWorksheet(strName) Then
            MsgBox("'" & strName & "' has been deleted from the Worksheets collection.")
        Else
            MsgBox("An error occurred while trying to delete '" & strName & "' from the Worksheets collection.")
        End If
    End Sub

    Sub PrintRangeInfo(ByRef rngCurrent As Excel.Range)
        Dim rngCell As Excel.Range
        Dim strCellText As String
        Dim strCellAddress As String
        Dim strRangeName As String

        strCellText = ""
        On Error Resume Next
        ' An unnamed range raises an error on Name.Name; Resume Next leaves strRangeName empty,
        ' which prints "Range not named".
        strRangeName = rngCurrent.Name.NAME & " (" & rngCurrent.Name.RefersTo & ")"
        strCellAddress = rngCurrent.Address

        For Each rngCell In rngCurrent.Cells
            If IsNt(rngCell) Then
                strCellText = strCellText & "Cell(" & rngCell.Address & ") Is empty." & vbCrLf
            Else
                strCellText = strCellText & "Cell(" & rngCell.Address & ") = " & rngCell.Value & " Formula " & rngCell.Formula & vbCrLf
            End If
        Next rngCell

        Debug.Print(IIf(Len(strRangeName) > 0, "Range Name = " & strRangeName, "Range not named") & vbCrLf & "Address = " & strCellAddress & vbCrLf & strCellText)

        Debug.Print("**********************************")
        Debug.Print("")

        ' The error is cleared so the caller does not see errors skipped inside this routine.
        If Err.Number > 0 Then Err.Clear()

    End Sub


    ''' <summary>
    ''' Checks only numeric cells, compares them with the two bounds inclusively, and marks every
    ''' failing cell rather than stopping at the first one. With bounds 1 and 10, a cell holding 12
    ''' is coloured and the result is True, while a text cell is skipped. Low greater than high
    ''' raises an error.
    ''' </summary>
    Function OutOfBounds(ByRef rngToCheck As Excel.Range, ByRef lngLowValue As Integer, ByRef lngHighValue As Integer, Optional ByRef lngHighlightColor As Integer = &HFF) As Boolean
        Dim rngCell As Excel.Range
        Dim intHorizontalCounter As Integer
        Dim intVerticalCounter As Integer

        If lngLowValue > lngHighValue Then Err.Raise(-2147220991, "OutOfBounds Procedure", "Invalid bounds parameters submitted: Low value must be lower than high value.") : Exit Function

        For intVerticalCounter = 1 To rngToCheck.Rows.Count
            For intHorizontalCounter = 1 To rngToCheck.Columns.Count
                rngCell = rngToCheck.Cells(intVerticalCounter, intHorizontalCounter)
                If IsNumeric(rngCell.Value) Then
                    If rngCell.Value < lngLowValue Or rngCell.Value > lngHighValue Then
                        'Make the failing cell's text red. 
                        rngCell.Font.Color = lngHighlightColor
                        OutOfBounds = True
                    End If
                End If
            Next intHorizontalCounter
        Next intVerticalCounter
    End Function

    ''' <summary>
    ''' Gives the current region around the active cell the name strNewName. If an existing name
    ''' already covers that region under the same name, compared without case ("Data" equals
    ''' "DATA"), it returns True with no change. With bOverWrite left False, both confirmation
    ''' prompts are skipped and the name is assigned directly.
    ''' </summary>
    Function NameCurrentRegion(ByRef strNewName As String) As Boolean

        On Error Resume Next
        Dim bOverWrite As Boolean = False
        Dim rgnCurrent As Excel.Range
        Dim nameCurrent As Excel.Name

        rgnCurrent = MyXl.ActiveCell.CurrentRegion
        On Error GoTo UnableToName
        Dim bWorkBookRangeExists As Boolean

        For Each nameCurrent In MyXl.ActiveWorkbook.Names
            ' A workbook name that refers to a constant rather than a range fails on RefersToRange
            ' and goes to UnableToName, which returns False.
            If nameCurrent.RefersToRange.Address = rgnCurrent.Address Then
                bWorkBookRangeExists = True
                If UCase(nameCurrent.NameLocal) = UCase(strNewName) Then
                    NameCurrentRegion = True
                    Exit Function
                ElseIf bOverWrite Then
                    If MsgBox("The current region is already a named as '" & nameCurrent.NameLocal & "'." & vbCrLf & " and the range '" & strNewName & _
                                  "' already exists elsewhere in this workbook. Do you want to delete the existing named range definition " & _
                                  " and redefine it as '" & strNewName & "'?", vbYesNo, "Redefine existing range name?") = vbYes Then
                        MyXl.ActiveWorkbook.Names(nameCurrent.NameLocal).Delete()
                        rgnCurrent.Name = strNewName
                        NameCurrentRegion = True
                        Exit Function
                    Else
                        NameCurrentRegion = False
                        Exit Function
                    End If
                End If
            End If
        Next

        If bOverWrite Then
            If MsgBox("'" & strNewName & "' already exists in this workbook and defines a different range. Do you want to delete the existing range name and redefine it to cover the range: " & vbCrLf & _
            rgnCurrent.Address, vbYesNo, "Redefine Range '" & strNewName & "'?") = vbNo Then
                NameCurrentRegion = False : Exit Function
            Else
                MyXl.ActiveWorkbook.Names(strNewName).Delete()
            End If
        End If

        rgnCurrent.Name = strNewName
        NameCurrentRegion = True
ExitNameCurrentRegion:
        Exit Function

UnableToName:
        MsgBox("Error #" & Err.Number & " - " & Err.Description & "(Name = '" & strNewName & "')")
        NameCurrentRegion = False
        Resume ExitNameCurrentRegion
    End Function

    Sub TestNameCurrentRegion(ByRef NomeFile As String)
        NameCurrentRegion(NomeFile)
    End Sub


    Function FormulasRange() As Excel.Range
        On Error Resume Next
        ' SpecialCells raises an error when the used range has no formula cells, so Nothing is
        ' returned in that case.
        FormulasRange = MyXl.ActiveSheet.UsedRange.SpecialCells(Excel.XlCellType.xlCellTypeFormulas)
        If Err.Number Then FormulasRange = Nothing
    End Function

    Sub TestFormulasRange()
        Dim rngTest As Excel.Range

        rngTest = FormulasRange()
        If rngTest Is Nothing Then
            MsgBox("The active sheet contains no formulas.")
        Else
            MsgBox("There are " & rngTest.Cells.Count & " cells that contain formulas in the active sheet.")
        End If

    End Sub


    ''' <summary>
    ''' Returns the active cell's address, e.g. "$B$5", when it lies in B3:B11 of the active sheet;
    ''' otherwise it returns the text "Cell not in list.".
    ''' </summary>
    Function CellAddress() As String
        Dim rngCells As Excel.Range
        Dim rngCell As Excel.Range

        rngCells = MyXl.Range("B3:B11")
        For Each rngCell In MyXl.Range("B3:B11").Cells
            If MyXl.ActiveCell.Address = rngCell.Address Then
                Return MyXl.ActiveCell.Address
            End If
        Next
        Return "Cell not in list."
    End Function

    ''' <summary>
    ''' There is no error handler, so a failed SaveCopyAs goes to the caller; the function only ever
    ''' returns True.
    ''' </summary>
    Function SaveBookAs(ByRef strFileName As String) As Boolean

        MyXl.ActiveWorkbook.SaveCopyAs(strFileName)
        Return True

    End Function

    ''' <summary>
    ''' The return value is left at its default False. A name Excel rejects, such as one longer than
    ''' 31 characters, is dropped silently by Resume Next.
    ''' </summary>
    Function ChangeName(ByRef strNewName As String) As Boolean
        On Error Resume Next
        MyXl.ActiveSheet.NAME = strNewName

    End Function

    ''' <summary>
    ''' If a workbook with the same file name is already open (compared without case), it is
    ''' activated and the result stays False, so True means the file was freshly opened. A path for
    ''' which NameFromPath returns "" is not opened.
    ''' </summary>
    Function OpenBook(ByRef strFilePath As String) As Boolean
        On Error GoTo ErrOpenBook

        Dim wkbBookToOpen As Excel.Workbook
        Dim strBookName As String

        strBookName = NameFromPath(strFilePath)

        If Len(strBookName) = 0 Then
            Exit Function
        End If

        If MyXl.Workbooks.Count > 0 Then
            For Each wkbBookToOpen In MyXl.Workbooks
                If UCase(wkbBookToOpen.Name) = UCase(strBookName) Then
                    wkbBookToOpen.Activate()
                    Exit Function
                End If
            Next
        End If

        MyXl.Workbooks.Open(strFilePath)
        OpenBook = True
        Exit Function

ExitOpenBook:
        Exit Function

ErrOpenBook:
        OpenBook = False
        Resume ExitOpenBook
    End Function

    ''' <summary>
    ''' Returns the part after the last backslash, but only when a period follows that backslash.
    ''' "C:\dati\a.xlsx" gives "a.xlsx". "C:\dir.x\file" gives "" because the last period (position
    ''' 7) comes before the backslash (position 9), and "a.xlsx" with no backslash also gives "".
    ''' </summary>
    Function NameFromPath(ByRef strPath As String) As String
        Dim intLastBackslash As Integer

        Dim bLastBackslashBeforeLastPeriod As Boolean

        intLastBackslash = InStrRev(strPath, "\")
        bLastBackslashBeforeLastPeriod = (InStrRev(strPath, ".") > intLastBackslash)
        NameFromPath = ""

        If intLastBackslash > 0 Then
            If bLastBackslashBeforeLastPeriod Then
                NameFromPath = Right(strPath, Len(strPath) - intLastBackslash)
            End If
        End If
    End Function


    ''' <summary>
    ''' Passing "False" as strBookName creates the workbook, closes it at once and returns Nothing.
    ''' SheetsInNewWorkbook is restored to its previous value.
    ''' </summary>
    Function CreateNewWorkbook(Optional ByRef strBookName As String = "", Optional ByRef intNumSheets As Short = 3) As Excel.Workbook
        On Error Resume Next

        Dim intCurrentSheets As Short

        intCurrentSheets = MyXl.Application.SheetsInNewWorkbook

        If Not intCurrentSheets = intNumSheets Then
            MyXl.Application.SheetsInNewWorkbook = intNumSheets
        End If

        ' The new workbook is also kept in the shared wkbNew field, which is cleared again on the
        ' "False" path.
        wkbNew = MyXl.Workbooks.Add()

        If strBookName <> "False" Then
            CreateNewWorkbook = wkbNew
            MyXl.Application.SheetsInNewWorkbook = intCurrentSheets
        Else
            MyXl.Application.SheetsInNewWorkbook = intCurrentSheets
            wkbNew.Close(False)
            wkbNew = Nothing
        End If
    End Function


    ''' <summary>
    ''' Adds two sheets to the active workbook, each inserted before the active sheet, and keeps
    ''' them in wksNewSheet and wksNewSheets. The local xlBook hides the shared field, so the shared
    ''' one is not changed.
    ''' </summary>
    Sub AddWorksheet()
        Dim xlBook As Excel.Workbook

        xlBook = MyXl.Application.ActiveWorkbook

        wksNewSheet = MyXl.Application.Worksheets.Add()

        wksNewSheets = MyXl.Application.Worksheets.Add(Count:=1)

        xlBook = Nothing
    End Sub

    ''' <summary>
    ''' Replaces spaces and listed punctuation with underscores, e.g. "Rep (A).b" becomes
    ''' "Rep__A__b". Letters, digits and unlisted characters such as a backslash pass through
    ''' unchanged. Stringa is ByRef, so the caller's variable changes as well.
    ''' </summary>
    Function Controlla_stringaSalva(ByRef Stringa As String) As String


        Stringa = Replace(Stringa, " ", "_")
        Stringa = Replace(Stringa, ",", "_")
        Stringa = Replace(Stringa, "°", "_")
        Stringa = Replace(Stringa, "/", "_")
        Stringa = Replace(Stringa, "'", "_")
        Stringa = Replace(Stringa, "&", "_")
        Stringa = Replace(Stringa, "@", "_")
        Stringa = Replace(Stringa, "'", "_")
        Stringa = Replace(Stringa, Chr(34), "_")
        Stringa = Replace(Stringa, "-", "_")
        Stringa = Replace(Stringa, ".", "_")
        Stringa = Replace(Stringa, "+", "_")
        Stringa = Replace(Stringa, "_", "_")
        Stringa = Replace(Stringa, "!", "_")
        Stringa = Replace(Stringa, "=", "_")
        Stringa = Replace(Stringa, "?", "_")
        Stringa = Replace(Stringa, "^", "_")
        Stringa = Replace(Stringa, "$", "_")
        Stringa = Replace(Stringa, "#", "_")
        Stringa = Replace(Stringa, "(", "_")
        Stringa = Replace(Stringa, ")", "_")
        Stringa = Replace(Stringa, "[", "_")
        Stringa = Replace(Stringa, "]", "_")
        Stringa = Replace(Stringa, "*", "_")

        Return Stringa

    End Function


    Function ApriFileExcel(ByRef CD As OpenFileDialog, ByRef Filename As String) As Boolean

        On Error Resume Next
        CD.Filter = "xls files(*.xls)|*.xls|xls files(*.xlsx)|*.xlsx|tutti i files(*.*)|*.*"

        ' FilterIndex is one-based, so 2 preselects the *.xlsx filter.
        CD.FilterIndex = 2
        CD.DefaultExt = "xlsx"

        On Error GoTo ErroreXls

        ' Filename is set and True returned only on OK; on Cancel the caller's Filename is left as
        ' it was and the result is False.
        If CD.ShowDialog() = DialogResult.OK Then
            Filename = CD.FileName
            ApriFileExcel = True
        Else
        End If

        Exit Function

ErroreXls:
        ApriFileExcel = False

    End Function

    ''' <summary>
    ''' Selects the range given as an address such as "B2:D5" on the active sheet, removes any
    ''' diagonal lines and draws a medium automatic-colour border on its four outer edges; inner
    ''' borders are not touched.
    ''' </summary>
    Sub RiQuadra(ByRef Stringa As String)

        With MyXl.Application
            .Range(Stringa).Select()
            .Selection.Borders(Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Excel.Constants.xlNone
            .Selection.Borders(Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Excel.Constants.xlNone
        End With

        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeLeft)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlMedium
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeTop)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlMedium
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeBottom)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlMedium
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeRight)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlMedium
            .ColorIndex = Excel.Constants.xlAutomatic
        End With

    End Sub




End Module
