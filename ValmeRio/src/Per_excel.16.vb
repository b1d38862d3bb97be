' Loads staff cost rows from an Excel workbook into the personale table in two passes. The first
' pass rebuilds a staging table named after NomePc and fills it from the Expat and LocalStaff
' sheets. Both sheets share one column layout, and a yearly total is added to each row. The second
' pass clears the target year's rows, drops empty staging rows, and turns each staging row of the
' current site whose badge matches a contact into a personale row, resolving ids through lookup
' helpers. Work flows through module-level state: sql, the rrcd1 and rrcd2 recordsets, the cn
' connection and the MyXl Excel instance, which is opened first and closed at the end.
Partial Module Per_excel

    ''' <summary>
    ''' Runs the whole import in one call: staging build, sheet reads, then the write into
    ''' personale. Errors are routed by labels. L0 handles workbook opening. L3 shows the error text
    ''' and resumes at the next statement, so one bad cell loses only the statement that failed, not
    ''' the whole row.
    ''' </summary>
    Public Sub Importa_Personale(ByRef txtFile As String, ByRef C_Progetto As Double, ByRef verofalso As Boolean)
        ' Any error raised while dropping or re-creating the staging table is passed over, and
        ' execution goes on to the next statement.
        On Error Resume Next

        ' The staging table name carries NomePc, so each machine works in its own table. The table
        ' is dropped and rebuilt on every import, so its columns match the layout below.
        sql = "DROP TABLE [tempPersonale" & NomePc & "] "
        EseguiSqlComm(sql)

        sql = "CREATE TABLE [tempPersonale" & NomePc & "] ("
        sql = sql & vbCrLf & " [id] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & " [Badge] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [Cognome] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [Funzione] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [TipoCosto] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [TitoloBreve] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [Contoreport] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [Sede] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [Curr] [nvarchar](255) NULL,"
        ' Salario, Diaria and the twelve month columns are NOT NULL DEFAULT 0, which keeps the SQL
        ' sums in the pruning DELETE further down from turning NULL.
        sql = sql & vbCrLf & " [Salario] [decimal](18,2) not  NULL default 0,"
        sql = sql & vbCrLf & " [Diaria] [decimal](18,2)  not  NULL default 0,"
        sql = sql & vbCrLf & " [DataInizio] [smalldatetime] NULL,"
        sql = sql & vbCrLf & " [DataFine] [smalldatetime] NULL,"

        sql = sql & vbCrLf & " [Anno] [INT] NULL,"
        sql = sql & vbCrLf & " [Descrizione] [nvarchar](50) NULL,"
        sql = sql & vbCrLf & " [Importo] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [Mese1] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " [Mese2] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " [Mese3] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " [Mese4] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " [Mese5] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " [Mese6] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " [Mese7] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " [Mese8] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " [Mese9] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " [Mese10] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " [Mese11] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " [Mese12] decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " [Chiuso] [bit] NULL"
        sql = sql & vbCrLf & " )"

        EseguiSqlComm(sql)
        ' Righe_saltate counts the rows skipped on a sheet; it is reset again before the second
        ' sheet is read.
        Righe_saltate = 0

        verofalso = True
        On Error GoTo L3
        iTries = 0
        ' The L3 handler set just above is replaced at once, so errors from opening the workbook
        ' and selecting the Expat sheet go to L0.
        On Error GoTo L0
        GetExcel(txtFile)
        FocusSheet("Expat")
        GoTo L1
L0:
        Stringa = Err.Number
        ' Error 440 is retried by reopening the workbook. Any other number, 361 included, falls
        ' through to Resume L1, and the import carries on at the sheet selection.
        Select Case Err.Number
            Case 440
                iTries = iTries + 1
                ' iTries counts 440 errors across retries. On the 1st to 24th the workbook is
                ' reopened and Resume returns to the statement that failed. The 25th shows a
                ' message, closes Excel, clears both references and leaves the sub before anything
                ' is written.
                If iTries < 25 Then
                    On Error Resume Next
                    xlBook = MyXl.Workbooks.Open(txtFile)
                    Resume
                Else
                    On Error Resume Next
                    MsgBox("File locked ???")
                    CloseExcel()
                    xlBook = Nothing
                    MyXl = Nothing
                    Exit Sub
                End If
            Case 361
        End Select
        Resume L1
L1:
        ' From here on, errors show their description through L3 and execution resumes after the
        ' failing statement.
        On Error GoTo L3
        FocusSheet("Expat")
        NomeTabExc = "Expat"

        Dim inn As Short
        Dim rg As Short
        ' Empties the staging table before the Expat sheet is read, so rows never carry over from
        ' an earlier run even if the drop above did not take place.
        EseguiSqlComm("Delete  From tempPersonale" & NomePc)

        inn = 1

        ' Cursor type 1 and lock type 2 are the ADO keyset and pessimistic values, giving an
        ' updatable recordset for AddNew.
        rrcd1.Open("select * from tempPersonale" & NomePc, cn, 1, 2)

        ' Data starts at row 3, and no row past 2000 is read. A row is skipped when column A or
        ' column B is a single space or flagged by IsNt. A good row does not reset Righe_saltate,
        ' so the limit is on total skips: 300 blanks scattered among data plus 201 later make the
        ' 501st skip, which ends the sheet even if data follows.
        For rg = 3 To 2000
            If MyXl.Application.Cells(rg, 1).Value = " " Or IsNt(MyXl.Application.Cells(rg, 1).Value) Then
                Righe_saltate = Righe_saltate + 1
                If Righe_saltate > 500 Then
                    Exit For
                End If
            Else
                If MyXl.Application.Cells(rg, 2).Value = " " Or IsNt(MyXl.Application.Cells(rg, 2).Value) Then
                    Righe_saltate = Righe_saltate + 1
                    If Righe_saltate > 500 Then
                        Exit For
                    End If
                Else

                    On Error GoTo L3
                    ' If reading a month later fails, L3 resumes past that assignment and the
                    ' month keeps this 0.
                    rrcd1.AddNew()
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

                    MyXl.Application.Cells(rg, 1).Select()
                    ' Columns 1 to 8 are copied as trimmed text in this order: Badge, Cognome,
                    ' Funzione, TipoCosto, TitoloBreve, ContoReport, Sede, Curr. inn is advanced
                    ' by one after each.
                    inn = 1
                    rrcd1.Fields("Badge").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("cognome").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("Funzione").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("tipocosto").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("titolobreve").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("ContoReport").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("sede").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("Curr").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    ' Salario (column 9) and Diaria (column 10) start at 0 and take the cell value
                    ' only when IsNt does not flag the trimmed text.
                    rrcd1.Fields("salario").Value = 0
                    If Not IsNothing.IsNt(Trim(MyXl.Application.Cells(rg, inn).Value)) Then
                        rrcd1.Fields("salario").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    End If
                    inn = inn + 1
                    rrcd1.Fields("Diaria").Value = 0
                    If Not IsNothing.IsNt(Trim(MyXl.Application.Cells(rg, inn).Value)) Then
                        rrcd1.Fields("Diaria").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    End If
                    inn = inn + 1
                    ' Columns 11, 12 and 13 give DataInizio, DataFine and Anno, passed to the
                    ' fields as trimmed text.
                    rrcd1.Fields("DataInizio").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("DataFine").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("Anno").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    ' Column 14 marks the row closed. chiuso becomes 1 when the trimmed text
                    ' matches Y, TRUE or VERO under Like, which without wildcards compares the
                    ' whole value; any other text leaves 0.
                    rrcd1.Fields("chiuso").Value = 0
                    If Trim(MyXl.Application.Cells(rg, inn).Value) Like "Y" Then rrcd1.Fields("chiuso").Value = 1
                    If Trim(MyXl.Application.Cells(rg, inn).Value) Like "TRUE" Then rrcd1.Fields("chiuso").Value = 1
                    If Trim(MyXl.Application.Cells(rg, inn).Value) Like "VERO" Then rrcd1.Fields("chiuso").Value = 1

                    inn = inn + 1

                    ' Months sit in every other column from 15: mese n is read from column 15 +
                    ' 2(n-1). So mese1 is column 15, mese2 is 17 and mese12 is 37, and columns 16,
                    ' 18 and so on up to 36 are never read.
                    rrcd1.Fields("mese1").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("mese2").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("mese3").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("mese4").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("Mese5").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("Mese6").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("Mese7").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("Mese8").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("Mese9").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("Mese10").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("Mese11").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("Mese12").Value = Trim(MyXl.Application.Cells(rg, inn).Value)

                    ' Months that IsNt flags are reset to 0 before summing, so the total adds
                    ' numbers only.
                    If IsNothing.IsNt(rrcd1.Fields("mese1").Value) Then rrcd1.Fields("mese1").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("mese2").Value) Then rrcd1.Fields("mese2").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("mese3").Value) Then rrcd1.Fields("mese3").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("mese4").Value) Then rrcd1.Fields("mese4").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("Mese5").Value) Then rrcd1.Fields("Mese5").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("Mese6").Value) Then rrcd1.Fields("Mese6").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("Mese7").Value) Then rrcd1.Fields("Mese7").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("Mese8").Value) Then rrcd1.Fields("Mese8").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("Mese9").Value) Then rrcd1.Fields("Mese9").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("Mese10").Value) Then rrcd1.Fields("Mese10").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("Mese11").Value) Then rrcd1.Fields("Mese11").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("Mese12").Value) Then rrcd1.Fields("Mese12").Value = 0
                    ' kc accumulates the twelve months as a Double and is stored in importo. For
                    ' example, 100 in each of the first six months and 0 after gives importo 600.
                    Dim kc As Double
                    kc = rrcd1.Fields("mese1").Value
                    kc = kc + rrcd1.Fields("mese2").Value
                    kc = kc + rrcd1.Fields("mese3").Value
                    kc = kc + rrcd1.Fields("mese4").Value
                    kc = kc + rrcd1.Fields("Mese5").Value
                    kc = kc + rrcd1.Fields("Mese6").Value
                    kc = kc + rrcd1.Fields("Mese7").Value
                    kc = kc + rrcd1.Fields("Mese8").Value
                    kc = kc + rrcd1.Fields("Mese9").Value
                    kc = kc + rrcd1.Fields("Mese10").Value
                    kc = kc + rrcd1.Fields("Mese11").Value
                    kc = kc + rrcd1.Fields("Mese12").Value
                    rrcd1.Fields("importo").Value = kc


                    MyXl.Application.Cells(rg, 1).Select()

                    ' Saves the new staging row; this runs once per accepted sheet row.
                    Cn_rcd1Update(rrcd1)

                End If

            End If

        Next

        '**************************************
        'seconda
        '**************************************

        FocusSheet("LocalStaff")
        ' LocalStaff is read with the same column layout into the same staging table after the
        ' Expat rows, so both groups go through the single write step below.
        NomeTabExc = "LocalStaff"
        Righe_saltate = 0
        inn = 1


        ' The recordset is closed and reopened on the same query, so the second loop starts from
        ' the table as saved after the Expat rows.
        Close_rrcd()
        rrcd1.Open("select * from tempPersonale" & NomePc, cn, 1, 2)

        For rg = 3 To 2000
            If MyXl.Application.Cells(rg, 1).Value = " " Or IsNothing.IsNt(MyXl.Application.Cells(rg, 1).Value) Then
                Righe_saltate = Righe_saltate + 1
                If Righe_saltate > 500 Then
                    Exit For
                End If
            Else
                If MyXl.Application.Cells(rg, 2).Value = " " Or IsNt(MyXl.Application.Cells(rg, 2).Value) Then
                    Righe_saltate = Righe_saltate + 1
                    If Righe_saltate > 500 Then
                        Exit For
                    End If
                Else


                    On Error GoTo L3

                    ' Unlike the Expat loop, months are not zeroed before reading here, so a month
                    ' whose assignment fails keeps the new record's initial value until the IsNt
                    ' checks below.
                    rrcd1.AddNew()
                    MyXl.Application.Cells(rg, 1).Select()

                    inn = 1
                    rrcd1.Fields("Badge").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("cognome").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("Funzione").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("tipocosto").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("titolobreve").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("ContoReport").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("sede").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("Curr").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("salario").Value = 0
                    If Not IsNothing.IsNt(Trim(MyXl.Application.Cells(rg, inn).Value)) Then rrcd1.Fields("salario").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("Diaria").Value = 0
                    If Not IsNothing.IsNt(Trim(MyXl.Application.Cells(rg, inn).Value)) Then rrcd1.Fields("Diaria").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("DataInizio").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("DataFine").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("Anno").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    rrcd1.Fields("chiuso").Value = 0
                    If Trim(MyXl.Application.Cells(rg, inn).Value) Like "Y" Then rrcd1.Fields("chiuso").Value = 1
                    If Trim(MyXl.Application.Cells(rg, inn).Value) Like "TRUE" Then rrcd1.Fields("chiuso").Value = 1
                    If Trim(MyXl.Application.Cells(rg, inn).Value) Like "VERO" Then rrcd1.Fields("chiuso").Value = 1

                    inn = inn + 1

                    MyXl.Application.Cells(rg, inn).Select()
                    rrcd1.Fields("mese1").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("mese2").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("mese3").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("mese4").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("Mese5").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("Mese6").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("Mese7").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("Mese8").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("Mese9").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("Mese10").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("Mese11").Value = Trim(MyXl.Application.Cells(rg, inn).Value)
                    inn = inn + 1
                    inn = inn + 1

                    rrcd1.Fields("Mese12").Value = Trim(MyXl.Application.Cells(rg, inn).Value)

                    If IsNothing.IsNt(rrcd1.Fields("mese1").Value) Then rrcd1.Fields("mese1").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("mese2").Value) Then rrcd1.Fields("mese2").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("mese3").Value) Then rrcd1.Fields("mese3").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("mese4").Value) Then rrcd1.Fields("mese4").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("Mese5").Value) Then rrcd1.Fields("Mese5").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("Mese6").Value) Then rrcd1.Fields("Mese6").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("Mese7").Value) Then rrcd1.Fields("Mese7").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("Mese8").Value) Then rrcd1.Fields("Mese8").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("Mese9").Value) Then rrcd1.Fields("Mese9").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("Mese10").Value) Then rrcd1.Fields("Mese10").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("Mese11").Value) Then rrcd1.Fields("Mese11").Value = 0
                    If IsNothing.IsNt(rrcd1.Fields("Mese12").Value) Then rrcd1.Fields("Mese12").Value = 0
                    ' Same yearly total as the Expat loop, here summed in one expression with CDbl
                    ' applied to each month.
                    rrcd1.Fields("importo").Value = CDbl(rrcd1.Fields("mese1").Value) + CDbl(rrcd1.Fields("mese2").Value) + CDbl(rrcd1.Fields("mese3").Value) + CDbl(rrcd1.Fields("mese4").Value) + CDbl(rrcd1.Fields("Mese5").Value) + CDbl(rrcd1.Fields("Mese6").Value) + CDbl(rrcd1.Fields("Mese7").Value) + CDbl(rrcd1.Fields("Mese8").Value) + CDbl(rrcd1.Fields("Mese9").Value) + CDbl(rrcd1.Fields("Mese10").Value) + CDbl(rrcd1.Fields("Mese11").Value) + CDbl(rrcd1.Fields("Mese12").Value)
                    MyXl.Application.Cells(rg, 1).Select()




                    Cn_rcd1Update(rrcd1)

                End If
            End If
        Next

        On Error GoTo L3
        ' Closing rrcd1 ends the sheet reading; after this point the workbook is only closed,
        ' never read.
        Close_rrcd()


        ' Existing personale rows for AnnoPrev are removed, limited to Id_sede when it is set,
        ' before any new row is written. The year is therefore rebuilt rather than merged.
        sql = "delete from personale where (anno = " & AnnoPrev & ") "
        If Not IsNothing.IsNt(Id_sede) Then
            sql = sql & vbCrLf & " and  (idsede= " & Id_sede & ")"
        End If
        EseguiSqlComm(sql)

        ' Removes staging rows that carry nothing: no TitoloBreve or Sede above '0', no positive
        ' month total and no positive salario plus diaria. All four conditions must hold. A NULL
        ' TitoloBreve or Sede makes its test NULL, so that row is kept.
        sql = "delete from tempPersonale" & NomePc & " where "

        sql = sql & vbCrLf & " not titolobreve > '0'"
        sql = sql & vbCrLf & " and  not sede > '0'"
        sql = sql & vbCrLf & " and not  (mese1+mese2+mese3+mese4+mese5+Mese6+mese7+mese8+mese9+Mese10+mese11+mese12) > 0 "
        sql = sql & vbCrLf & " and not  (salario+diaria)>0 "

        EseguiSqlComm(sql)

        With rrcd1
            ' Only staging rows with a badge and a Sede LIKE the city of the current Id_sede are
            ' imported. The city is fetched through CaricaValore, and its quotes are doubled for
            ' the SQL literal.
            .Open("select * from tempPersonale" & NomePc & "  where not badge is null and sede like '" & Replace(CaricaValore("elencosedi", "città", "idsede", Id_sede), "'", "''") & "'", cn, 1, 2)

            Do Until .EOF
                ' A staging row is used only if its badge matches a contatti row; otherwise the
                ' recordset is closed and the row is passed over.
                sql = "select * from contatti where badge like '" & Replace(.Fields("Badge").Value, "'", "''") & "'"
                rrcd2.Open(sql, cn, 1, 2)
                If rrcd2.EOF Then
                    rrcd2.Close()
                Else
                    rrcd2.Close()
                    ' The personale query for this contact and AnnoPrev is opened only to get an
                    ' updatable recordset for AddNew.
                    sql = "select * from personale where anno = " & AnnoPrev & " and  idcontatto= " & CaricaLikeValore("contatti", "idcontatto", "badge", .Fields("Badge").Value)
                    rrcd2.Open(sql, cn, 1, 2)
                    rrcd2.AddNew()
                    ' From here, failures in any lookup or assignment are skipped silently, and L3
                    ' no longer reports them. This stays in force for the rest of the loop and for
                    ' later rows, until the On Error GoTo L2 after it.
                    On Error Resume Next
                    rrcd2.Fields("idContatto").Value = CaricaLikeValore("contatti", "idcontatto", "badge", .Fields("Badge").Value)
                    rrcd2.Fields("idTipoContatto").Value = F_IdTipoAnagrafica(rrcd2.Fields("idContatto").Value)
                    ' idprogetto defaults to 0 and is replaced by the project whose titolobreve
                    ' matches, when the staging row has one.
                    rrcd2.Fields("idprogetto").Value = 0
                    If Not IsNt(.Fields("titolobreve").Value) Then
                        rrcd2.Fields("idprogetto").Value = CaricaLikeValore("progetti", "id", "titolobreve", .Fields("titolobreve").Value)
                    End If
                    If Not IsNt(rrcd2.Fields("idprogetto").Value) And Not IsNt(.Fields("ContoReport").Value) Then
                        ' The column argument passed here puts an idprogetto condition with the
                        ' project id just set ahead of contoreport.
                        rrcd2.Fields("idconto").Value = CaricaLikeValore("conti", "idconto", " idprogetto = " & rrcd2.Fields("idprogetto").Value & " and contoreport", .Fields("ContoReport").Value)
                    End If
                    rrcd2.Fields("IdValuta").Value = F_Valuta(.Fields("Curr").Value)
                    rrcd2.Fields("idsede").Value = CaricaLikeValore("elencosedi", "idsede", "città", .Fields("sede").Value)
                    rrcd2.Fields("IdTipoContributo").Value = CaricaLikeValore("tipocontributo", "idtipocontributo", "tipocontributo", .Fields("tipocosto").Value)
                    rrcd2.Fields("IdFunzione").Value = CaricaLikeValore("funzione", "IdFunzione", "DescrizioneFunzione", .Fields("Funzione").Value)
                    rrcd2.Fields("cognome").Value = .Fields("cognome").Value
                    rrcd2.Fields("DataStart").Value = .Fields("DataInizio").Value
                    ' DataFine is copied only when it is not earlier than DataStart; otherwise the
                    ' field is left unset.
                    If Not CDate(.Fields("DataFine").Value) < CDate(rrcd2.Fields("DataStart").Value) Then
                        rrcd2.Fields("DataFine").Value = .Fields("DataFine").Value
                    End If
                    rrcd2.Fields("Diaria").Value = .Fields("Diaria").Value
                    rrcd2.Fields("DiariaMax").Value = .Fields("Diaria").Value
                    ' Giorni is fixed at 26, and ImportoNetto is 26 times Diaria plus salario: a
                    ' Diaria of 40 and a salario of 1000 give 26 × 40 + 1000 = 2040.
                    rrcd2.Fields("Giorni").Value = 26
                    rrcd2.Fields("salario").Value = .Fields("salario").Value
                    rrcd2.Fields("ImportoNetto").Value = rrcd2.Fields("Giorni").Value * rrcd2.Fields("Diaria").Value + rrcd2.Fields("salario").Value
                    rrcd2.Fields("ContrMae").Value = 0
                    rrcd2.Fields("Donazione").Value = 0
                    rrcd2.Fields("Annullamento").Value = 0
                    ' Annullamento becomes True only for staging rows whose chiuso is present and
                    ' true; otherwise it keeps 0.
                    If Not IsNothing.IsNt(.Fields("chiuso").Value) AndAlso CBool(.Fields("chiuso").Value) Then
                        rrcd2.Fields("Annullamento").Value = True
                    End If
                    ' Anno comes from the staging row, while AnnoPrev shapes only the deletion and
                    ' the personale query above.
                    rrcd2.Fields("Anno").Value = .Fields("Anno").Value
                    ' Tasso comes from F_TassoMedioRendiconto, given the currency's ISO code, the
                    ' date built as 31/12/ plus Anno, and the project id. Because that text is
                    ' day/month/year, CDate needs a culture that reads dates day-first.
                    rrcd2.Fields("Tasso").Value = F_TassoMedioRendiconto(F_ValutaIso(rrcd2.Fields("IdValuta").Value), CDate("31/12/" & rrcd2.Fields("Anno").Value), rrcd2.Fields("idprogetto").Value)
                    rrcd2.Fields("importo").Value = .Fields("importo").Value
                    rrcd2.Fields("mese1").Value = .Fields("mese1").Value
                    rrcd2.Fields("mese2").Value = .Fields("mese2").Value
                    rrcd2.Fields("mese3").Value = .Fields("mese3").Value
                    rrcd2.Fields("mese4").Value = .Fields("mese4").Value
                    rrcd2.Fields("Mese5").Value = .Fields("Mese5").Value
                    rrcd2.Fields("Mese6").Value = .Fields("Mese6").Value
                    rrcd2.Fields("Mese7").Value = .Fields("Mese7").Value
                    rrcd2.Fields("Mese8").Value = .Fields("Mese8").Value
                    rrcd2.Fields("Mese9").Value = .Fields("Mese9").Value
                    rrcd2.Fields("Mese10").Value = .Fields("Mese10").Value
                    rrcd2.Fields("Mese11").Value = .Fields("Mese11").Value
                    rrcd2.Fields("Mese12").Value = .Fields("Mese12").Value
                    ' The row is saved before the Min and Max lookups over personale below, so
                    ' those lookups run only after it exists in the table.
                    rrcd2.Update()

                    ' DataFunzione and CessateFunzioni take the contact's earliest DataStart and
                    ' latest datafine across personale. When this row's DataFine is later than
                    ' that maximum, it replaces it, and the row is saved again.
                    rrcd2.Fields("DataFunzione").Value = CaricaLikeValore("personale", "Min(DataStart)", "idcontatto", rrcd2.Fields("idContatto").Value)
                    rrcd2.Fields("CessateFunzioni").Value = CaricaLikeValore("personale", "Max(datafine)", "idcontatto", rrcd2.Fields("idContatto").Value)
                    If Not IsNt(rrcd2.Fields("DataFine").Value) AndAlso CDate(rrcd2.Fields("DataFine").Value) > CDate(rrcd2.Fields("CessateFunzioni").Value) Then
                        rrcd2.Fields("CessateFunzioni").Value = rrcd2.Fields("DataFine").Value
                    End If
                    rrcd2.Update()

                    rrcd2.Close()

                End If
                ' Moves to the next staging row; each badge matched in contatti yields one new
                ' personale row.
                .MoveNext()
            Loop
            .Close()
        End With

        ' ***************************aggiunto il 18-10-19 non si sa perchè?

        On Error GoTo L2

' Normal completion falls through into this cleanup, which closes open recordsets, hides the Excel
' window and closes the workbook.
L2:
        Close_rrcd()
        MyXl.Application.Visible = False
        CloseExcel()

        ' A second Close_rrcd runs with errors ignored before the sub returns.
        On Error Resume Next
        Close_rrcd()
        Exit Sub
' L3 shows the error description and resumes at the statement after the one that failed. The
' import then continues with that field or value left as it was.
L3:
        MsgBox(Err.Description)
        Resume Next
        Resume Next
    End Sub

End Module
