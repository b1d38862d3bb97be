' Imports one Excel sheet of forecast payables into a staging SQL table whose name ends with the
' computer name, one record per data row. The table is dropped and rebuilt, the workbook is opened
' through GetExcel and the "Debiti" sheet is focused, then rows are read from row 8 downward
' through the ADO recordset rrcd1 and saved with Cn_rcd1Update. The import stops after a long run
' of blank rows. Errors go to three labels: L0 retries the workbook open, L2 closes the recordset
' and Excel, and L3 shows the failing row and column and then carries on. Righe_saltate, iTries,
' ApriDbSede.Stringa, MyXl, xlBook and xlSheet are module-level state shared with the helper
' routines.
Imports System.Data.SqlClient
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Reflection
Imports Microsoft.VisualBasic
Imports Microsoft.Office
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Module PerExcel_Previsionali

    Public Sub Importa_PrevisionaleDebiti(ByRef txtFile As String, ByRef C_Progetto As Double, ByRef verofalso As Boolean)
        ' Righe_saltate counts consecutive skipped rows, so it must start at zero or a value left
        ' from an earlier call could end the loop too early.
        Righe_saltate = 0
        verofalso = True
        ' Errors are ignored here so the DROP does no harm when the table does not exist yet.
        On Error Resume Next
        ' The staging table name carries ApriDbSede.NomePc, so each computer works on its own
        ' table.
        sql = "DROP TABLE [tempPrevImportazione" & ApriDbSede.NomePc & "] "
        EseguiSqlComm(sql)
        sql = "CREATE TABLE [tempPrevImportazione" & ApriDbSede.NomePc & "] ("
        sql = sql & vbCrLf & " [IdAutonumber] int not NULL identity(1,1),"
        sql = sql & vbCrLf & " [ANNO] int  NULL,"
        sql = sql & vbCrLf & " [ContoReport] nvarchar (40) NULL,"
        sql = sql & vbCrLf & " [NomeConto] nvarchar (100) NULL, "
        sql = sql & vbCrLf & " [DescrizioneAttività] nvarchar (255) NULL,"
        sql = sql & vbCrLf & " [BudgetProposal] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [Progetto] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [Sede] nvarchar (50) NULL,"

        ' The period columns are NOT NULL with default 0. Precedente and Successivo are set to 0
        ' on every row and never filled from the sheet.
        sql = sql & vbCrLf & "     [Precedente] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & "     [Mese1] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & "     [Mese2] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & "     [Mese3] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & "     [Mese4] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & "     [Mese5] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & "     [Mese6] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & "     [Mese7] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & "     [Mese8] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & "     [Mese9] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & "     [Mese10] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & "     [Mese11] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & "     [Mese12] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & "     [Successivo] decimal(18,2) not null default 0,"

        sql = sql & vbCrLf & " [PaydBy] nvarchar(30) NULL,"
        sql = sql & vbCrLf & " [Tasso] decimal(18,6) not null default 0,"
        sql = sql & vbCrLf & " [StartDate] smalldatetime  NULL,"
        sql = sql & vbCrLf & " [EndDate] smalldatetime  NULL,"
        sql = sql & vbCrLf & " [Durata] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [IsoValuta] nvarchar (5) NULL,"
        sql = sql & vbCrLf & " [Unit] nvarchar (15) NULL,"
        sql = sql & vbCrLf & " [Quantity] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [Price] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [Kind] char(1) NULL,"

        ' The id columns stay NULL here. This method writes none of them.
        sql = sql & vbCrLf & " [IdConto] int NULL,"
        sql = sql & vbCrLf & " [IdProgetto] int NULL,"
        sql = sql & vbCrLf & " [idDonor] int NULL,"
        sql = sql & vbCrLf & " [idValuta] int NULL,"
        sql = sql & vbCrLf & " [IdSedeCompetenza] int NULL"
        sql = sql & vbCrLf & " )"

        ' If CREATE fails, L3 reports it and Resume Next carries on, so an older table that
        ' survived a failed DROP can still be used.
        On Error GoTo L3
        EseguiSqlComm(sql)

        Dim i As Short

        Dim t As Short

        ' These cursor and lock settings match the ones passed again to Open further down.
        With rrcd1
            .ActiveConnection = cn
            .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
            .LockType = ADODB.LockTypeEnum.adLockPessimistic
        End With

        On Error GoTo L3

        'Ricordate che potete lanciare dal Basic qualsiasi macro Excel usando:  Application.Run("<nome macro>", <Argomenti>)

        iTries = 0
        On Error GoTo L0
        GetExcel(txtFile)

        'apro il file col foglio giusto prima di cominciare
        FocusSheet("Debiti")
        ' On success this jumps past the L0 handler.
        GoTo L1
L0:
        ApriDbSede.Stringa = CStr(Err.Number)
        Select Case Err.Number
            ' Error 361 is ignored, and execution falls through to L1 as if the open had
            ' succeeded.
            Case 361
            Case 440
                ' Error 440 reopens the workbook and Resume runs the failing statement again, up
                ' to 24 retries. At the 25th error it gives up.
                iTries = iTries + 1
                If iTries < 25 Then
                    On Error Resume Next

                    xlBook = MyXl.Workbooks.Open(txtFile)
                    On Error GoTo L0
                    Resume

                End If

                On Error Resume Next
                MsgBox("File locked ???")
                CloseExcel()
                xlBook = Nothing 'torno a liberare l'excell 
                MyXl = Nothing 'torno a liberare l'excell 
                Exit Sub
            ' Any other error while opening shows its text, closes Excel and leaves without
            ' importing anything.
            Case Else
                MsgBox(Err.Description)
                On Error Resume Next
                CloseExcel()
                Exit Sub
        End Select
L1:
        ' From here on an unhandled error jumps to L2, which only cleans up.
        On Error GoTo L2

        FocusSheet("Debiti")
        NomeTabExc = "Debiti"

        ' Selecting every cell makes the two font blocks below apply to the whole sheet. The
        ' second block also sets size 8.
        MyXl.Application.Visible = True
        MyXl.Application.Cells.Select()

        ' carica nella tabella loro
        xlSheet.Range("A1").Activate()

        'importo intera tabella schedario
        'posiziono l'indicatore (cell sulla prima cella da copiare della tabella di excell
        ' seleziono cell e tutto il Xcell contiguo a cell ...da copiare tutto il Xcell.
        'imposto il font giusto
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With
        'imposto il font giusto
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With

        ' This clears any rows left in the table, which matters when the table survived from an
        ' earlier run instead of being newly created.
        EseguiSqlComm("Delete  From tempPrevImportazione" & ApriDbSede.NomePc)

        i = 1
        rrcd1.Open("tempPrevImportazione" & ApriDbSede.NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' Reading starts at row 8, so rows 1 to 7 are never imported. Row 10000 is the hard upper
        ' limit.
        For t = 8 To 10000


            ' A row is skipped when column A or B is empty or a single space. A good row resets
            ' the count, so only consecutive gaps add up.
            If MyXl.Application.Cells(t, 1).Value = " " Or IsNothing.IsNt(MyXl.Application.Cells(t, 1).Value) Then
                Righe_saltate = Righe_saltate + 1
            ElseIf MyXl.Application.Cells(t, 2).Value = " " Or IsNothing.IsNt(MyXl.Application.Cells(t, 2).Value) Then
                Righe_saltate = Righe_saltate + 1
            Else
                ' Inside a row, an error goes to L3 and Resume Next, so a bad cell keeps the value
                ' it already had and the row is still saved.
                On Error GoTo L3

                ' The numeric fields are zeroed first, so any cell that is not read, or fails to
                ' read, leaves 0 instead of NULL.
                rrcd1.AddNew()
                rrcd1.Fields("BudgetProposal").Value = 0
                rrcd1.Fields("Precedente").Value = 0
                rrcd1.Fields("mese1").Value = 0
                rrcd1.Fields("mese2").Value = 0
                rrcd1.Fields("mese3").Value = 0
                rrcd1.Fields("mese4").Value = 0
                rrcd1.Fields("Mese5").Value = 0
                rrcd1.Fields("Mese6").Value = 0
                rrcd1.Fields("Mese7").Value = 0
                rrcd1.Fields("Mese8").Value = 0
                rrcd1.Fields("Mese9").Value = 0
                rrcd1.Fields("Mese10").Value = 0
                rrcd1.Fields("Mese11").Value = 0
                rrcd1.Fields("Mese12").Value = 0
                rrcd1.Fields("Successivo").Value = 0
                MyXl.Application.Cells(t, 1).Select()

                ' Columns 1 to 9 map one to one to the text, rate and budget fields. Months use
                ' only the even columns: Mese n comes from column 8 + 2n. For example, column 14
                ' gives Mese3 and column 32 gives Mese12. Odd columns 11 to 31 are never read.
                For i = 1 To 32
                    Select Case i
                        Case 1
                            rrcd1.Fields("Progetto").Value = MyXl.Application.Cells(t, i).Value
                        Case 2
                            rrcd1.Fields("ContoReport").Value = MyXl.Application.Cells(t, i).Value
                        Case 3
                            rrcd1.Fields("nomeconto").Value = MyXl.Application.Cells(t, i).Value
                        Case 4
                            rrcd1.Fields("DescrizioneAttività").Value = MyXl.Application.Cells(t, i).Value
                        Case 5
                            rrcd1.Fields("sede").Value = MyXl.Application.Cells(t, i).Value
                        Case 6
                            rrcd1.Fields("PaydBy").Value = MyXl.Application.Cells(t, i).Value
                        Case 7
                            rrcd1.Fields("IsoValuta").Value = MyXl.Application.Cells(t, i).Value
                        Case 8
                            rrcd1.Fields("Tasso").Value = MyXl.Application.Cells(t, i).Value
                        Case 9
                            rrcd1.Fields("BudgetProposal").Value = MyXl.Application.Cells(t, i).Value
                        Case 10
                            rrcd1.Fields("mese1").Value = MyXl.Application.Cells(t, i).Value
                        Case 12
                            rrcd1.Fields("mese2").Value = MyXl.Application.Cells(t, i).Value
                        Case 14
                            rrcd1.Fields("mese3").Value = MyXl.Application.Cells(t, i).Value
                        Case 16
                            rrcd1.Fields("mese4").Value = MyXl.Application.Cells(t, i).Value
                        Case 18
                            rrcd1.Fields("Mese5").Value = MyXl.Application.Cells(t, i).Value
                        Case 20
                            rrcd1.Fields("Mese6").Value = MyXl.Application.Cells(t, i).Value
                        Case 22
                            rrcd1.Fields("Mese7").Value = MyXl.Application.Cells(t, i).Value
                        Case 24
                            rrcd1.Fields("Mese8").Value = MyXl.Application.Cells(t, i).Value
                        Case 26
                            rrcd1.Fields("Mese9").Value = MyXl.Application.Cells(t, i).Value
                        Case 28
                            rrcd1.Fields("Mese10").Value = MyXl.Application.Cells(t, i).Value
                        Case 30
                            rrcd1.Fields("Mese11").Value = MyXl.Application.Cells(t, i).Value
                        Case 32
                            rrcd1.Fields("Mese12").Value = MyXl.Application.Cells(t, i).Value
                    End Select
                Next

                MyXl.Application.Cells(t, 1).Select()
                ' The sede value is copied into the shared ApriDbSede.Stringa before Cn_rcd1Update
                ' writes the record.
                ApriDbSede.Stringa = rrcd1.Fields("sede").Value
                Cn_rcd1Update(rrcd1)
                ' A saved row resets the gap count to zero.
                Righe_saltate = 0
            End If

            ' The loop stops once 51 rows in a row have been skipped.
            If Righe_saltate > 50 Then
                Exit For
            End If
        Next
        ' Errors while closing are ignored. Execution then falls into L2, where the state check
        ' avoids closing the recordset a second time.
        On Error Resume Next
        rrcd1.Close()

' Both normal completion and any error after L1 end here: the recordset is closed if still open,
' Excel is hidden and closed.
L2:
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd1.Close()
        MyXl.Application.Visible = False
        CloseExcel()
        On Error Resume Next
        Exit Sub
L3:
        ' t and i hold the sheet row and column being read, or their last values, so the message
        ' points to the failing cell. Resume Next then continues after the failing statement.
        MsgBox(Err.Description & " Riga " & CStr(t) & " Colonna " & CStr(i))
        Resume Next ' Riprende
        Resume Next ' Riprende
    End Sub
End Module
