' Imports the "Introiti" sheet of a forecast workbook into project income records. GetExcel and
' FocusSheet open the workbook and select the sheet. Its rows are copied into a staging table
' named tempIntroiti plus NomePc, then grouped by project code and written into ProventiPartners,
' replacing each project's earlier rows. The module-level recordsets rrcd1, rrcd2 and rrcd3, the
' connection cn and the Excel objects MyXl and xlBook carry state between these steps, so the
' staging table is filled and Excel closed before the second pass reads the table. Failures are
' reported in a message box and signalled through verofalso.
Partial Module PerExcel_Previsionali
    ''' <summary>
    ''' txtFile is the workbook path. C_Progetto returns to the caller the project id of the last
    ''' project code processed. verofalso starts True and is set False when the workbook cannot be
    ''' opened. Errors raised after the workbook is open are shown and skipped rather than ending
    ''' the sub.
    ''' </summary>
    Public Sub Importa_Introiti(ByRef txtFile As String, ByRef C_Progetto As Double, ByRef verofalso As Boolean)

        ' Righe_saltate counts consecutive blank rows during the scan and must start at zero, so a
        ' value left by an earlier import cannot cut this one short.
        Righe_saltate = 0
        verofalso = True
        On Error GoTo L3
        iTries = 0
        On Error GoTo L0
        ' Any error while opening the workbook or selecting the Introiti sheet jumps to L0. On
        ' success, control skips the handler and goes to L1.
        GetExcel(txtFile)
        FocusSheet("Introiti")
        GoTo L1
L0:
        Stringa = Err.Number

        Select Case Err.Number
            ' Error 440 is retried up to 24 times. Before each retry the workbook is opened
            ' directly through MyXl, and Resume then runs the failed statement again.
            Case 440
                iTries = iTries + 1
                If iTries < 25 Then
                    On Error Resume Next

                    xlBook = MyXl.Workbooks.Open(txtFile)


                    Resume

                End If

                ' Once the retries run out, the file is treated as locked. Excel is closed, the
                ' workbook and Excel references are released, and the import ends with verofalso
                ' set to False.
                On Error Resume Next
                MsgBox("File locked ???")
                verofalso = False
                CloseExcel()
                xlBook = Nothing
                MyXl = Nothing
                Exit Sub

            ' Error 361 falls through to L1, so the import continues. Any code not listed ends it.
            Case 361

            Case Else
                ' Any other opening error is shown, Excel is closed and the import ends with
                ' verofalso set to False.
                MsgBox(Err.Description)
                On Error Resume Next
                verofalso = False
                CloseExcel()
                Exit Sub
        End Select
L1:
        ' Errors are ignored while the staging table is dropped, because the table does not exist
        ' the first time this runs on a given NomePc.
        On Error Resume Next
        sql = "DROP TABLE [tempIntroiti" & NomePc & "] "
        EseguiSqlComm(sql)

        ' The table is rebuilt on each run so its columns match this layout. The month, Precedente
        ' and Successivo columns default to 0 and Tasso defaults to 1, so the later sums do not
        ' meet NULL in those columns.
        sql = "CREATE TABLE [tempIntroiti" & NomePc & "] ("

        sql = sql & vbCrLf & " [id] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & " [TitoloBreve] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [ContoReport] nvarchar (40) NULL,"
        sql = sql & vbCrLf & " [NomeConto] nvarchar (255) NULL, "
        sql = sql & vbCrLf & " [Descrizione] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [TipoCosto] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [Anno] [INT] NULL,"
        sql = sql & vbCrLf & " [Sede] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [Curr] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [Importo] [Decimal] (18,2)  NULL,"
        sql = sql & vbCrLf & " [Precedente] decimal(18,2) not null default 0,"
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
        sql = sql & vbCrLf & " [Successivo] decimal(18,2) not null default 0,"

        sql = sql & vbCrLf & " [IdProgetto] [int] NULL,"
        sql = sql & vbCrLf & " [IdTipoContributo] [int] NULL,"
        sql = sql & vbCrLf & " [idsedelocale] [int] NULL,"
        sql = sql & vbCrLf & " [idSede] [int] NULL,"
        sql = sql & vbCrLf & " [Tasso] [decimal](18, 6) NOT NULL DEFAULT (1),"
        sql = sql & vbCrLf & " [idValuta] [int] NULL"
        sql = sql & vbCrLf & " )"

        On Error GoTo L3
        EseguiSqlComm(sql)

        ' Clears any rows still in the table when the drop above did not remove it.
        EseguiSqlComm("Delete  From tempIntroiti" & NomePc)

        Dim j, i As Short

        i = 1
        ' Cursor type 1 with lock type 2 gives an updatable keyset recordset, so rows can be added
        ' with AddNew.
        rrcd1.Open("select * from tempIntroiti" & NomePc, cn, 1, 2)
        ' Data rows start at sheet row 4, and the scan never goes beyond row 5000.
        For j = 4 To 5000

            If IsNt(MyXl.Application.Cells(j, 1).Value) = True Then
                ' The counter is reset on every filled row. It therefore counts consecutive blank
                ' column-A rows, and the 51st blank in a row ends the scan.
                Righe_saltate = Righe_saltate + 1
                If Righe_saltate > 50 Then
                    Exit For


                End If
            Else
                Righe_saltate = 0


                On Error GoTo L3

                ' The amount fields are zeroed first, so a blank sheet cell leaves 0 in the
                ' record.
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
                rrcd1.Fields("importo").Value = 0

                MyXl.Application.Cells(j, 1).Select()
                i = 1
                ' Columns 1 to 9 map in order onto the descriptive fields. They are trimmed and
                ' copied without checking for blanks.
                rrcd1.Fields("titolobreve").Value = Trim(MyXl.Application.Cells(j, i).Value)
                i = 2
                rrcd1.Fields("ContoReport").Value = Trim(MyXl.Application.Cells(j, i).Value)

                i = 3
                rrcd1.Fields("NomeConto").Value = Trim(MyXl.Application.Cells(j, i).Value)

                i = 4
                rrcd1.Fields("Descrizione").Value = Trim(MyXl.Application.Cells(j, i).Value)
                i = 5
                rrcd1.Fields("Anno").Value = Trim(MyXl.Application.Cells(j, i).Value)
                i = 6
                rrcd1.Fields("sede").Value = Trim(MyXl.Application.Cells(j, i).Value)
                i = 7
                rrcd1.Fields("tipocosto").Value = Trim(MyXl.Application.Cells(j, i).Value)

                i = 8
                rrcd1.Fields("Curr").Value = Trim(MyXl.Application.Cells(j, i).Value)
                i = 9
                ' The Tasso read here is only staged. The rate written to ProventiPartners is
                ' looked up again later.
                rrcd1.Fields("Tasso").Value = Trim(MyXl.Application.Cells(j, i).Value)
                i = 10
                MyXl.Application.Cells(j, i).Select()
                If IsNt(Trim(MyXl.Application.Cells(j, i).Value)) = False Then
                    ' When column 10 is filled, it supplies the row total directly.
                    rrcd1.Fields("importo").Value = Trim(MyXl.Application.Cells(j, i).Value)
                End If

                i = 11
                If IsNt(Trim(MyXl.Application.Cells(j, i).Value)) = False Then
                    rrcd1.Fields("Precedente").Value = Trim(MyXl.Application.Cells(j, i).Value)
                End If

                ' The monthly amounts sit in every other column: 13 for Mese1, then 15, 17 and so
                ' on up to 35 for Mese12, with Successivo in 37. The even columns between them are
                ' not read.
                i = 13
                If IsNt(Trim(MyXl.Application.Cells(j, i).Value)) = False Then
                    rrcd1.Fields("Mese1").Value = Trim(MyXl.Application.Cells(j, i).Value)


                End If


                i = 15
                If IsNt(Trim(MyXl.Application.Cells(j, i).Value)) = False Then
                    rrcd1.Fields("Mese2").Value = Trim(MyXl.Application.Cells(j, i).Value)

                End If

                i = 17

                If IsNt(Trim(MyXl.Application.Cells(j, i).Value)) = False Then
                    rrcd1.Fields("Mese3").Value = Trim(MyXl.Application.Cells(j, i).Value)


                End If

                i = 19
                If IsNt(Trim(MyXl.Application.Cells(j, i).Value)) = False Then
                    rrcd1.Fields("Mese4").Value = Trim(MyXl.Application.Cells(j, i).Value)

                End If

                i = 21
                If IsNt(Trim(MyXl.Application.Cells(j, i).Value)) = False Then
                    rrcd1.Fields("Mese5").Value = Trim(MyXl.Application.Cells(j, i).Value)

                End If
                i = 23
                If IsNt(Trim(MyXl.Application.Cells(j, i).Value)) = False Then
                    rrcd1.Fields("Mese6").Value = Trim(MyXl.Application.Cells(j, i).Value)

                End If

                i = 25
                If IsNt(Trim(MyXl.Application.Cells(j, i).Value)) = False Then
                    rrcd1.Fields("Mese7").Value = Trim(MyXl.Application.Cells(j, i).Value)
                End If
                i = 27
                If IsNt(Trim(MyXl.Application.Cells(j, i).Value)) = False Then
                    rrcd1.Fields("Mese8").Value = Trim(MyXl.Application.Cells(j, i).Value)

                End If

                i = 29
                If IsNt(Trim(MyXl.Application.Cells(j, i).Value)) = False Then
                    rrcd1.Fields("Mese9").Value = Trim(MyXl.Application.Cells(j, i).Value)

                End If

                i = 31
                If IsNt(Trim(MyXl.Application.Cells(j, i).Value)) = False Then
                    rrcd1.Fields("Mese10").Value = Trim(MyXl.Application.Cells(j, i).Value)

                End If

                i = 33
                If IsNt(Trim(MyXl.Application.Cells(j, i).Value)) = False Then
                    rrcd1.Fields("Mese11").Value = Trim(MyXl.Application.Cells(j, i).Value)

                End If

                i = 35
                If IsNt(Trim(MyXl.Application.Cells(j, i).Value)) = False Then
                    rrcd1.Fields("Mese12").Value = Trim(MyXl.Application.Cells(j, i).Value)

                End If

                i = 37
                If IsNt(Trim(MyXl.Application.Cells(j, i).Value)) = False Then
                    rrcd1.Fields("Successivo").Value = Trim(MyXl.Application.Cells(j, i).Value)

                End If

                ' When IsNt reports importo as blank, the total is rebuilt as Precedente plus the
                ' twelve months plus Successivo. For example, Precedente 100, Mese1 50, Successivo
                ' 25 and all other months 0 give 175.
                If IsNt(rrcd1.Fields("importo").Value) Then
                    rrcd1.Fields("importo").Value = 0
                    rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + rrcd1.Fields("Precedente").Value
                    rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + rrcd1.Fields("mese1").Value
                    rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + rrcd1.Fields("mese2").Value
                    rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + rrcd1.Fields("mese3").Value
                    rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + rrcd1.Fields("mese4").Value
                    rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + rrcd1.Fields("Mese5").Value
                    rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + rrcd1.Fields("Mese6").Value
                    rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + rrcd1.Fields("Mese7").Value
                    rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + rrcd1.Fields("Mese8").Value
                    rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + rrcd1.Fields("Mese9").Value
                    rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + rrcd1.Fields("Mese10").Value
                    rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + rrcd1.Fields("Mese11").Value
                    rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + rrcd1.Fields("Mese12").Value
                    rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + rrcd1.Fields("Successivo").Value

                End If

                MyXl.Application.Cells(j, 1).Select()



                ' Cn_rcd1Update commits the new staging row.
                Cn_rcd1Update(rrcd1)
            End If

        Next

        rrcd1.Close()
        MyXl.Application.Visible = False

        ' Excel is closed here because the second pass reads only the staging table.
        CloseExcel()
        On Error GoTo L3
        ' Rows whose total is zero are removed, so they produce no ProventiPartners records.
        sql = "delete from  tempIntroiti" & NomePc & "   where "
        sql = sql & vbCrLf & " Importo=0"

        EseguiSqlComm(sql)


        On Error GoTo L3
        ' rrcd3 lists each distinct project code once, in alphabetical order, and drives one
        ' replacement pass per project.
        rrcd3.Open("select titolobreve from tempIntroiti" & NomePc & "   group by titolobreve order  by titolobreve", cn, 1, 3) '3=optimistic lock


        Dim rrcdC As New ADODB.Recordset
        Dim Sigla, Codice_Iso As String
        Dim data_cambio As Date

        Do While rrcd3.EOF = False
            Sigla = rrcd3.Fields("titolobreve").Value

            ' The project code is resolved to a project id. C_Progetto keeps the latest id, and
            ' that is the value the caller receives.
            C_Progetto = CaricaLikeValore("progetti", "id", "titolobreve", Sigla)

            ' The code goes through Controlla_Likestringa before it is placed in the LIKE pattern
            ' that selects the project's staged rows.
            rrcd1.Open("select * from tempIntroiti" & NomePc & "  where titolobreve like'" & Controlla_Likestringa(Sigla) & "'", cn, 1, 2)

            ' All existing ProventiPartners rows for the project are deleted before its staged
            ' rows are inserted, so importing the same sheet again replaces those rows instead of
            ' duplicating them.
            sql = "delete from ProventiPartners where idprogetto = " & C_Progetto
            EseguiSqlComm(sql)


            Do While rrcd1.EOF = False

                ' The idprogetto 0 filter only provides an updatable recordset to call AddNew on.
                ' It is opened and closed again for every staged row.
                sql = "select * from ProventiPartners where idprogetto=0"

                rrcd2.Open(sql, cn, 1, 2)

                On Error GoTo L3
                rrcd2.AddNew()
                ' idconto stays 0 unless ContoReport is filled and matches a conti row under
                ' project 10000001. Single quotes in ContoReport are doubled so it fits inside the
                ' SQL literal.
                rrcd2.Fields("idConto").Value = 0
                If IsNt(rrcd1.Fields("ContoReport").Value) = False Then
                    sql = "Select idconto from conti where idprogetto = 10000001"
                    sql = sql & vbCrLf & " and contoreport = '" & Replace(rrcd1.Fields("ContoReport").Value, "'", "''") & "'"

                    rrcdC.Open(sql, cn, 1, 2)
                    If rrcdC.EOF = False Then
                        rrcd2.Fields("idconto").Value = rrcdC.Fields("idconto").Value
                    End If
                    rrcdC.Close()
                End If
                rrcd2.Fields("idprogetto").Value = 0
                If IsNt(C_Progetto) = False Then
                    rrcd2.Fields("idprogetto").Value = C_Progetto
                End If
                rrcd2.Fields("IdValuta").Value = F_Valuta(rrcd1.Fields("Curr").Value)

                rrcd2.Fields("idsede").Value = CaricaLikeValore("elencosedi", "idsede", "città", rrcd1.Fields("sede").Value)

                ' Any tipocosto that starts with "cash", in any letter case, gets contribution
                ' type 1. Every other value gets 5.
                If LCase(rrcd1.Fields("tipocosto").Value) Like "cash*" Then
                    rrcd2.Fields("IdTipoContributo").Value = 1
                Else
                    rrcd2.Fields("IdTipoContributo").Value = 5
                End If

                rrcd2.Fields("descrizione").Value = "Apporto " & rrcd1.Fields("tipocosto").Value
                rrcd2.Fields("Anno").Value = rrcd1.Fields("Anno").Value

                rrcd2.Fields("importo").Value = rrcd1.Fields("importo").Value
                Codice_Iso = F_ValutaIso(rrcd2.Fields("IdValuta").Value)
                ' The exchange date is the last day of the row's year, built as a day/month/year
                ' string. Its conversion to Date therefore depends on a locale that reads that
                ' order. For Anno N it gives 31 December of year N.
                data_cambio = "31/12/" & rrcd2.Fields("Anno").Value

                ' The rate comes from F_TassoMedioRendiconto, using the currency's ISO code, that
                ' year-end date and the project. It is not taken from the sheet's Tasso column.
                rrcd2.Fields("Tasso").Value = F_TassoMedioRendiconto(Codice_Iso, data_cambio, C_Progetto)

                rrcd2.Fields("Precedente").Value = rrcd1.Fields("Precedente").Value

                rrcd2.Fields("mese1").Value = rrcd1.Fields("mese1").Value

                rrcd2.Fields("mese2").Value = rrcd1.Fields("mese2").Value

                rrcd2.Fields("mese3").Value = rrcd1.Fields("mese3").Value

                rrcd2.Fields("mese4").Value = rrcd1.Fields("mese4").Value

                rrcd2.Fields("Mese5").Value = rrcd1.Fields("Mese5").Value

                rrcd2.Fields("Mese6").Value = rrcd1.Fields("Mese6").Value

                rrcd2.Fields("Mese7").Value = rrcd1.Fields("Mese7").Value

                rrcd2.Fields("Mese8").Value = rrcd1.Fields("Mese8").Value

                rrcd2.Fields("Mese9").Value = rrcd1.Fields("Mese9").Value

                rrcd2.Fields("Mese10").Value = rrcd1.Fields("Mese10").Value
                rrcd2.Fields("Mese11").Value = rrcd1.Fields("Mese11").Value
                rrcd2.Fields("Mese12").Value = rrcd1.Fields("Mese12").Value
                rrcd2.Fields("Successivo").Value = rrcd1.Fields("Successivo").Value


                ' The record is saved, and rrcd2 is closed before the next staged row reopens it.
                rrcd2.Update()
                rrcd2.Close()


                On Error GoTo L3
                rrcd1.MoveNext()
            Loop
            rrcd1.Close()


            On Error GoTo L3
            rrcd3.MoveNext()
        Loop

        On Error GoTo L3

        rrcd3.Close()


        Exit Sub
        MyXl.Application.Visible = False

        CloseExcel()
        On Error Resume Next


        Exit Sub
' Handles errors raised after the workbook is open. The message is shown and execution resumes at
' the statement after the one that failed, so a bad cell or failed lookup skips only that step.
L3:


        MsgBox(Err.Description)
        Resume Next
        MsgBox(Err.Description & " Riga " & j & " Colonna " & i)
        Resume Next



    End Sub

End Module
