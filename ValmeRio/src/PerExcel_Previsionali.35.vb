' Imports the "Transfers" worksheet of an Excel workbook into ProgettiTransfers by way of a
' staging table named after the machine (tempTransfers plus NomePc). The workbook is opened
' through GetExcel, with a retry loop for error 440. The staging table is then recreated and
' filled from sheet rows 4 onward, and rows whose amount works out to zero are removed. For each
' distinct title and year in the staging table, the existing ProgettiTransfers rows for that
' project and year are deleted and one new row is written per staging row. The new rows get
' looked-up account, currency, sending site and average rate. The shared recordsets rrcd1, rrcd2,
' rrcd3 and rc and the connection cn are reused, so each recordset is closed before it is
' reopened.
Imports ADODB

Partial Module PerExcel_Previsionali
    ''' <summary>
    ''' C_Progetto is written for every title and year group, so the caller receives the project id
    ''' of the last group processed. verofalso is set to True on entry, and nothing else in this sub
    ''' changes it.
    ''' </summary>
    Public Sub Importa_Transfers(ByRef txtFile As String, ByRef C_Progetto As Double, ByRef verofalso As Boolean)


        ' Righe_saltate counts the skipped rows since the last imported one. Reading stops once
        ' 51 rows in a row have been skipped.
        Righe_saltate = 0
        verofalso = True
        On Error GoTo L3
        ' iTries counts how many times the L0 handler has tried to reopen the workbook after error
        ' 440.
        iTries = 0


        On Error GoTo L0
        ' GetExcel opens the file and FocusSheet activates the "Transfers" sheet. On success,
        ' control jumps past the L0 handler to the import.
        Call GetExcel(txtFile)
        FocusSheet("Transfers")
        GoTo L1
L0:
        Stringa = Err.Number
        ' Each error 440 adds one to iTries. While iTries stays below 25, the workbook is reopened
        ' and Resume re-runs the statement that failed. On the 25th occurrence the user is told
        ' the file seems locked, Excel is closed and the sub exits without importing.
        Select Case Err.Number
            Case 440
                iTries = iTries + 1
                If iTries < 25 Then
                    On Error Resume Next
                    xlBook = MyXl.Workbooks.Open(txtFile)
                    Resume
                End If
                On Error Resume Next
                MsgBox("File locked ???")
                CloseExcel()
                xlBook = Nothing
                MyXl = Nothing
                Exit Sub
            ' Error 361 does not stop the import: control goes on to L1 as if the workbook were
            ' ready.
            Case 361
                GoTo L1
            ' Any other error shows its description, closes Excel and leaves without touching the
            ' database.
            Case Else
                MsgBox(Err.Description)
                On Error Resume Next
                CloseExcel()
                Exit Sub
        End Select
L1:

        Dim Appu As String
        Dim r, i As Short
        Dim d As Date
        Dim cmdConto As ADODB.Command

        ' Errors are ignored here so that the DROP does not halt the import when the staging table
        ' does not exist yet.
        On Error Resume Next
        ' The machine-specific suffix gives each computer its own staging table, so concurrent
        ' imports from different machines write to separate tables.
        sql = "DROP TABLE [tempTransfers" & NomePc & "] "
        Call EseguiSqlComm(sql)
        sql = "CREATE TABLE [tempTransfers" & NomePc & "] ("
        sql = sql & vbCrLf & " [id] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & " [TitoloBreve] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [ContoReport] nvarchar (40) NULL,"
        sql = sql & vbCrLf & " [NomeConto] nvarchar (255) NULL, "
        sql = sql & vbCrLf & " [Descrizione] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [TipoCosto] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [Anno] [INT] NULL,"
        sql = sql & vbCrLf & " [SedeInvio] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [Curr] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [IdValuta] [int] NULL,"
        sql = sql & vbCrLf & " [IdConto] [int] NULL,"
        sql = sql & vbCrLf & " [IdProgetto] [int]  NULL,"
        sql = sql & vbCrLf & " [IdSedeInvio] [int] NULL,"
        sql = sql & vbCrLf & " [Importo] [decimal](18, 2)  NULL ,"
        sql = sql & vbCrLf & " [Precedente] [decimal](18, 2)  NULL,"
        sql = sql & vbCrLf & " [Mese1] [decimal](18, 2)  NULL,"
        sql = sql & vbCrLf & " [Mese2] [decimal](18, 2) NULL,"
        sql = sql & vbCrLf & " [Mese3] [decimal](18, 2) NULL,"
        sql = sql & vbCrLf & " [Mese4] [decimal](18, 2) NULL,"
        sql = sql & vbCrLf & " [Mese5] [decimal](18, 2) NULL,"
        sql = sql & vbCrLf & " [Mese6] [decimal](18, 2) NULL,"
        sql = sql & vbCrLf & " [Mese7] [decimal](18, 2) NULL,"
        sql = sql & vbCrLf & " [Mese8] [decimal](18, 2) NULL,"
        sql = sql & vbCrLf & " [Mese9] [decimal](18, 2) NULL,"
        sql = sql & vbCrLf & " [Mese10] [decimal](18, 2) NULL,"
        sql = sql & vbCrLf & " [Mese11] [decimal](18, 2) NULL,"
        sql = sql & vbCrLf & " [Mese12] [decimal](18, 2) NULL,"
        sql = sql & vbCrLf & " [Successivo] [decimal](18, 2) NULL,"
        sql = sql & vbCrLf & " [ImportoEuro] [decimal](18, 2) NULL,"
        sql = sql & vbCrLf & " [Tasso] [decimal](18, 6)  NULL "
        sql = sql & vbCrLf & " )"

        ' From here on, errors go to L3, which reports them and carries on with the next
        ' statement.
        On Error GoTo L3
        Call EseguiSqlComm(sql)
        ' Emptying the table leaves the staging data clean even if the CREATE did not run.
        Call EseguiSqlComm("Delete  From tempTransfers" & NomePc)

        i = 1
        ' A keyset, pessimistic recordset is opened so that rows can be appended with AddNew.
        rrcd1.Open("select * from tempTransfers" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Data starts at sheet row 4. The scan ends at row 5000 or earlier, once the skip counter
        ' passes 50.
        For r = 4 To 5000

            ' A row is imported only when columns 1 to 5 (title, report account, account name,
            ' description, year) are all filled. The checks stop at the first empty one, so a row
            ' adds at most one to the skip counter.
            If IsNt(MyXl.Application.Cells(r, 1).Value) = True Then
                Righe_saltate = Righe_saltate + 1
                If Righe_saltate > 50 Then
                    Exit For
                End If
                GoTo Vai_avanti
            End If

            If IsNt(MyXl.Application.Cells(r, 2).Value) = True Then
                Righe_saltate = Righe_saltate + 1
                If Righe_saltate > 50 Then
                    Exit For
                End If
                GoTo Vai_avanti
            End If

            If IsNt(MyXl.Application.Cells(r, 3).Value) = True Then
                Righe_saltate = Righe_saltate + 1
                If Righe_saltate > 50 Then
                    Exit For
                End If
                GoTo Vai_avanti
            End If

            If IsNt(MyXl.Application.Cells(r, 4).Value) = True Then
                Righe_saltate = Righe_saltate + 1
                If Righe_saltate > 50 Then
                    Exit For
                End If
                GoTo Vai_avanti
            End If

            If IsNt(MyXl.Application.Cells(r, 5).Value) = True Then
                Righe_saltate = Righe_saltate + 1
                If Righe_saltate > 50 Then
                    Exit For
                End If
                GoTo Vai_avanti
            End If

            On Error GoTo L3
            ' Resetting the counter means a gap of up to 50 blank rows between data rows does not
            ' end the scan.
            Righe_saltate = 0
            rrcd1.AddNew()
            MyXl.Application.Cells(r, 1).Select()

            ' Columns 1 to 9 are copied unconditionally, trimmed, into the text fields, Anno and
            ' Tasso. i holds the column currently being read.
            i = 1
            rrcd1.Fields("titolobreve").Value = Trim(MyXl.Application.Cells(r, i).Value)
            i = 2
            rrcd1.Fields("ContoReport").Value = Trim(MyXl.Application.Cells(r, i).Value)
            i = 3
            rrcd1.Fields("NomeConto").Value = Trim(MyXl.Application.Cells(r, i).Value)
            i = 4
            rrcd1.Fields("Descrizione").Value = Trim(MyXl.Application.Cells(r, i).Value)
            i = 5
            rrcd1.Fields("Anno").Value = Trim(MyXl.Application.Cells(r, i).Value)
            i = 6
            rrcd1.Fields("SedeInvio").Value = Trim(MyXl.Application.Cells(r, i).Value)
            i = 7
            rrcd1.Fields("tipocosto").Value = Trim(MyXl.Application.Cells(r, i).Value)
            i = 8
            rrcd1.Fields("Curr").Value = Trim(MyXl.Application.Cells(r, i).Value)

            i = 9
            rrcd1.Fields("Tasso").Value = Trim(MyXl.Application.Cells(r, i).Value)
            i = 10
            MyXl.Application.Cells(r, i).Select()

            ' Numeric columns are written only when the cell is not empty, so missing periods stay
            ' Null in the staging row.
            If IsNt(Trim(MyXl.Application.Cells(r, i).Value)) = False Then
                rrcd1.Fields("importo").Value = Trim(MyXl.Application.Cells(r, i).Value)
            End If

            i = 11
            If IsNt(Trim(MyXl.Application.Cells(r, i).Value)) = False Then
                rrcd1.Fields("Precedente").Value = Trim(MyXl.Application.Cells(r, i).Value)
            End If
            ' Months are read from every other column: Mese1 from 13, Mese2 from 15, and so on up
            ' to Mese12 from 35. Successivo comes from 37, and the even columns in between are
            ' never read.
            i = 13
            If IsNt(Trim(MyXl.Application.Cells(r, i).Value)) = False Then
                rrcd1.Fields("Mese1").Value = Trim(MyXl.Application.Cells(r, i).Value)
            End If
            i = 15
            If IsNt(Trim(MyXl.Application.Cells(r, i).Value)) = False Then
                rrcd1.Fields("Mese2").Value = Trim(MyXl.Application.Cells(r, i).Value)
            End If
            i = 17
            If IsNt(Trim(MyXl.Application.Cells(r, i).Value)) = False Then
                rrcd1.Fields("Mese3").Value = Trim(MyXl.Application.Cells(r, i).Value)
            End If

            i = 19
            If IsNt(Trim(MyXl.Application.Cells(r, i).Value)) = False Then
                rrcd1.Fields("Mese4").Value = Trim(MyXl.Application.Cells(r, i).Value)
            End If
            i = 21
            If IsNt(Trim(MyXl.Application.Cells(r, i).Value)) = False Then
                rrcd1.Fields("Mese5").Value = Trim(MyXl.Application.Cells(r, i).Value)
            End If
            i = 23
            If IsNt(Trim(MyXl.Application.Cells(r, i).Value)) = False Then
                rrcd1.Fields("Mese6").Value = Trim(MyXl.Application.Cells(r, i).Value)
            End If

            i = 25
            If IsNt(Trim(MyXl.Application.Cells(r, i).Value)) = False Then
                rrcd1.Fields("Mese7").Value = Trim(MyXl.Application.Cells(r, i).Value)
            End If
            i = 27
            If IsNt(Trim(MyXl.Application.Cells(r, i).Value)) = False Then
                rrcd1.Fields("Mese8").Value = Trim(MyXl.Application.Cells(r, i).Value)
            End If
            i = 29
            If IsNt(Trim(MyXl.Application.Cells(r, i).Value)) = False Then
                rrcd1.Fields("Mese9").Value = Trim(MyXl.Application.Cells(r, i).Value)
            End If
            i = 31
            If IsNt(Trim(MyXl.Application.Cells(r, i).Value)) = False Then
                rrcd1.Fields("Mese10").Value = Trim(MyXl.Application.Cells(r, i).Value)
            End If

            i = 33
            If IsNt(Trim(MyXl.Application.Cells(r, i).Value)) = False Then
                rrcd1.Fields("Mese11").Value = Trim(MyXl.Application.Cells(r, i).Value)
            End If
            i = 35
            If IsNt(Trim(MyXl.Application.Cells(r, i).Value)) = False Then
                rrcd1.Fields("Mese12").Value = Trim(MyXl.Application.Cells(r, i).Value)
            End If
            i = 37
            If IsNt(Trim(MyXl.Application.Cells(r, i).Value)) = False Then
                rrcd1.Fields("Successivo").Value = Trim(MyXl.Application.Cells(r, i).Value)
            End If

            ' When column 10 is empty, importo is rebuilt as Precedente + Mese1..Mese12 +
            ' Successivo, with Nz treating empty periods as 0. For example, Precedente 100, Mese1
            ' 50 and Mese3 25 with nothing else give 175. A row that already has an amount keeps
            ' it, even if it differs from that sum.
            If IsNt(rrcd1.Fields("importo").Value) = True Then
                rrcd1.Fields("importo").Value = 0
                rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + Nz(rrcd1.Fields("Precedente").Value, 0)
                rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + Nz(rrcd1.Fields("mese1").Value, 0)
                rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + Nz(rrcd1.Fields("mese2").Value, 0)
                rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + Nz(rrcd1.Fields("mese3").Value, 0)
                rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + Nz(rrcd1.Fields("mese4").Value, 0)
                rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + Nz(rrcd1.Fields("Mese5").Value, 0)
                rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + Nz(rrcd1.Fields("Mese6").Value, 0)
                rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + Nz(rrcd1.Fields("Mese7").Value, 0)
                rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + Nz(rrcd1.Fields("Mese8").Value, 0)
                rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + Nz(rrcd1.Fields("Mese9").Value, 0)
                rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + Nz(rrcd1.Fields("Mese10").Value, 0)
                rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + Nz(rrcd1.Fields("Mese11").Value, 0)
                rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + Nz(rrcd1.Fields("Mese12").Value, 0)
                rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value + Nz(rrcd1.Fields("Successivo").Value, 0)
            End If

            MyXl.Application.Cells(r, 1).Select()
            ' Cn_rcd1Update saves the new staging row. Skipped rows jump to Vai_avanti without
            ' ever calling AddNew.
            Cn_rcd1Update(rrcd1)
Vai_avanti:
        Next
        ' Excel is hidden and closed before the database phase, since every value needed is now in
        ' the staging table.
        MyXl.Application.Visible = False
        rrcd1.Close()
        CloseExcel()

        On Error Resume Next
        ' Rows whose amount is 0 are dropped, including rows whose period columns were all empty
        ' and so summed to 0 above.
        sql = "delete from  tempTransfers" & NomePc & "   where importo =0"
        Call EseguiSqlComm(sql)

        On Error Resume Next
        ' Each distinct title and year pair is processed as one replacement group.
        rrcd3.Open("select titolobreve,anno from tempTransfers" & NomePc & " group by titolobreve, anno", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        While rrcd3.EOF = False
            ' The project id is looked up in progetti by title, and it is later used both to
            ' delete old rows and to compute the rate.
            C_Progetto = CaricaLikeValore("progetti", "id", "titolobreve", rrcd3.Fields("titolobreve").Value)

            With rrcd1
                On Error GoTo L3
                ' The title goes through Controlla_Likestringa because it sits inside a quoted
                ' LIKE pattern. Rows are selected by title and year.
                .Open("select * from tempTransfers" & NomePc & "  where titolobreve like'" & Controlla_Likestringa(rrcd3.Fields("titolobreve").Value) & "' and anno = " & rrcd3.Fields("Anno").Value, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' The existing rows for this project and year are deleted before inserting, so
                ' running the import again replaces that year's transfers instead of adding to
                ' them.
                sql = "delete from ProgettiTransfers where idprogetto = " & C_Progetto & " and anno = " & rrcd3.Fields("Anno").Value
                Call EseguiSqlComm(sql)

                While .EOF = False
                    sql = "select * from ProgettiTransfers "
                    ' rrcd2 is opened, given one new row and closed again for each staging row.
                    rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    rrcd2.AddNew()
                    ' idprogetto starts at 0 and is replaced by the id looked up from the title
                    ' when the title is present.
                    rrcd2.Fields("idprogetto").Value = 0

                    If IsNt(.Fields("titolobreve").Value) = False Then
                        Appu = .Fields("titolobreve").Value
                        rrcd2.Fields("idprogetto").Value = CaricaLikeValore("progetti", "id", "titolobreve", Appu)
                    End If
                    If IsNt(.Fields("ContoReport").Value) = False Then
                        ' The report account is matched through a parameterised command against
                        ' conti rows with idprogetto 10000001. If nothing matches, idconto is left
                        ' unset.
                        sql = "Select idconto from conti where idprogetto = 10000001"
                        sql = sql & vbCrLf & " and contoreport = ?"
                        cmdConto = New ADODB.Command
                        cmdConto.ActiveConnection = cn
                        cmdConto.CommandText = sql
                        cmdConto.Parameters.Append(cmdConto.CreateParameter("contoreport", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 255, .Fields("ContoReport").Value))
                        rc.Open(cmdConto, , CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                        If rc.EOF = False Then
                            rrcd2.Fields("idconto").Value = rc.Fields("idconto").Value
                        End If
                        rc.Close()
                    End If


                    ' The currency text becomes an id through F_Valuta, and the sending site
                    ' becomes an id by looking up its city in elencosedi. The destination site is
                    ' always 0.
                    rrcd2.Fields("IdValuta").Value = F_Valuta(.Fields("Curr").Value)
                    Appu = .Fields("SedeInvio").Value
                    rrcd2.Fields("idsedeinvio").Value = CaricaLikeValore("elencosedi", "idsede", "città", Appu)
                    rrcd2.Fields("IdSedeDestino").Value = 0
                    rrcd2.Fields("descrizione").Value = "Transfers from " & .Fields("SedeInvio").Value
                    rrcd2.Fields("importo").Value = .Fields("importo").Value
                    rrcd2.Fields("Anno").Value = rrcd3.Fields("Anno").Value
                    ' Tasso is first set to 1 and then replaced by F_TassoMedioRendiconto. That
                    ' function is called with the currency's ISO code, 31 December of the row's
                    ' year, and the project found for the group.
                    rrcd2.Fields("Tasso").Value = 1
                    d = DateSerial(rrcd2.Fields("Anno").Value, 12, 31)
                    rrcd2.Fields("Tasso").Value = F_TassoMedioRendiconto(F_ValutaIso(rrcd2.Fields("IdValuta").Value), d, C_Progetto)

                    ' Period values are copied as they are, so a Null in staging stays Null in
                    ' ProgettiTransfers.
                    rrcd2.Fields("Precedente").Value = .Fields("Precedente").Value
                    rrcd2.Fields("Successivo").Value = .Fields("Successivo").Value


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

                    ' Each row is saved and the recordset closed before the next staging row is
                    ' read.
                    rrcd2.Update()
                    rrcd2.Close()
                    .MoveNext()
                End While

                .Close()
            End With
            rrcd3.MoveNext()
        End While
        On Error GoTo L3
        rrcd3.Close()

        Exit Sub
        MyXl.Application.Visible = False
        CloseExcel()
        On Error Resume Next
        Exit Sub
' L3 shows the error text, and Resume Next continues with the statement after the one that failed.
' A failing row or lookup is therefore reported without aborting the rest of the import.
L3:
        MsgBox(Err.Description)
        Resume Next
        Resume Next
    End Sub

End Module
