''' <summary>
''' Imports bank account rows from the "Banche" sheet of an Excel workbook into a per-machine
''' staging table, then copies them into the banchesedi table. Importa_BanchePrev first opens the
''' workbook, retrying while it is locked, and then reads each sheet row into tempBancheSedi plus
''' NomePc. A second pass joins the staged rows to conti, progetti, elencosedi and the currency
''' lookup, and inserts or updates one banchesedi row per account. The module field Righe_saltate
''' carries the blank-row count across the whole sheet scan.
''' </summary>
Module Per_excel

    Dim Righe_saltate As Int32

    Dim titolobreve As String


    Public Sub Importa_BanchePrev(ByRef txtFile As String, ByRef C_Progetto As Double, ByRef verofalso As Boolean)

        Dim iRig As Short
        Dim iText As Short

        Righe_saltate = 0

        verofalso = True
        On Error GoTo L4

        iTries = 0

        ' Errors while opening the workbook or selecting the sheet are routed to L0.
        On Error GoTo L0

        GetExcel(txtFile)
        FocusSheet("Banche")
        GoTo L1
L0:
        Stringa = Err.Number

        Select Case Err.Number

            Case 440
                iTries = iTries + 1
                ' Resume re-runs the statement that raised error 440 after another direct attempt
                ' to open the workbook. iTries stops these retries once it reaches 25.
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

            Case 361

        End Select
        ' Error 361 and any other error carry on with the import as if the open had succeeded.
        Resume L1

L1:

        ' Errors while the staging table is prepared jump straight to the cleanup at L3.
        On Error GoTo L3

        FocusSheet("Banche")

        NomeTabExc = "Banche"

        ' The staging table is emptied first, so it holds only the rows read in this run.
        EseguiSqlComm("Delete  From tempBancheSedi" & NomePc)

        rrcd1.Open("tempBancheSedi" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)

        'save foglio
        For iRig = 3 To 2000
            'controlli su vuoto funzionati per strada

            If MyXl.Cells(iRig, 1).Value = Chr(32) Or IsNt(MyXl.Cells(iRig, 1).Value) Then
                ' The count is never reset by a filled row, so it totals every row skipped since
                ' the start of the call. If rows 3 through 503 are all blank, the count reaches
                ' 501 at row 503 and the scan stops there.
                Righe_saltate = Righe_saltate + 1
                If Righe_saltate > 500 Then
                    Exit For
                End If
                GoTo SoloUno
            End If

            If MyXl.Cells(iRig, 3).Value = Chr(32) Or IsNt(MyXl.Cells(iRig, 3).Value) Then
                Righe_saltate = Righe_saltate + 1
                If Righe_saltate > 500 Then
                    Exit For
                End If
                GoTo SoloUno
            End If

            ' From here on, errors go to L4, whose Resume Next skips only the failing statement. A
            ' bad cell therefore leaves that field unset, and the row is still saved.
            On Error GoTo L4

            rrcd1.AddNew()

            MyXl.Cells(iRig, 1).Select()

            ' Sheet columns 1 to 11 map in order to idconto, titolobreve, nomeconto, Curr, sede,
            ' Abi, Cab, ccorrente, Cin, IBAN and Swift.
            For iText = 1 To 11
                Select Case iText
                    Case 1

                        rrcd1.Fields("idconto").Value = Trim(MyXl.Cells(iRig, iText).Value)

                    Case 2

                        rrcd1.Fields("titolobreve").Value = Trim(MyXl.Cells(iRig, iText).Value)

                    Case 3

                        rrcd1.Fields("nomeconto").Value = Trim(MyXl.Cells(iRig, iText).Value)

                    Case 4
                        rrcd1.Fields("Curr").Value = Trim(MyXl.Cells(iRig, iText).Value)
                    Case 5

                        rrcd1.Fields("sede").Value = Trim(MyXl.Cells(iRig, iText).Value)

                    Case 6

                        rrcd1.Fields("Abi").Value = Trim(MyXl.Cells(iRig, iText).Value)

                    Case 7

                        rrcd1.Fields("Cab").Value = Trim(MyXl.Cells(iRig, iText).Value)

                    Case 8

                        rrcd1.Fields("ccorrente").Value = Trim(MyXl.Cells(iRig, iText).Value)

                    Case 9

                        rrcd1.Fields("Cin").Value = Trim(MyXl.Cells(iRig, iText).Value)

                    Case 10

                        rrcd1.Fields("IBAN").Value = Trim(MyXl.Cells(iRig, iText).Value)

                    Case 11

                        rrcd1.Fields("Swift").Value = Trim(MyXl.Cells(iRig, iText).Value)


                End Select
            Next

            MyXl.Cells(iRig, 1).Select()

            Cn_rcd1Update(rrcd1)

SoloUno:

        Next

        ' During the copy into banchesedi, every error is ignored and the loop moves on.
        On Error Resume Next

        rrcd1.Close()

        With rrcd1

            ' Only staged rows with a sede are copied.
            .Open("select * from tempBancheSedi" & NomePc & "  where not sede is null", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)

            Do Until .EOF

                ' Concatenating with "" turns a Null idconto into an empty string, which Val reads
                ' as 0.
                sql = "select * from conti where idconto = " & Val(.Fields("idconto").Value & "")

                rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)

                ' A staged row whose idconto has no match in conti is dropped.
                If rrcd2.EOF Then

                    rrcd2.Close()

                Else

                    rrcd2.Close()

                    sql = "select * from banchesedi where idconto= " & Val(.Fields("idconto").Value & "")

                    rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)

                    ' An existing banchesedi row for the account is updated in place. Otherwise a
                    ' new row is added.
                    If rrcd2.EOF Then
                        rrcd2.AddNew()
                    End If

                    rrcd2.Fields("idconto").Value = .Fields("idconto").Value

                    ' idprogetto stays 0 unless the staged row has a titolobreve to look up in
                    ' progetti.
                    rrcd2.Fields("idprogetto").Value = 0

                    If Not IsNt(.Fields("titolobreve").Value) Then
                        rrcd2.Fields("idprogetto").Value = CaricaLikeValore("progetti", "id", "titolobreve", .Fields("titolobreve").Value)
                    End If

                    rrcd2.Fields("IdValuta").Value = F_Valuta(.Fields("Curr").Value)

                    rrcd2.Fields("idsede").Value = CaricaLikeValore("elencosedi", "idsede", "città", .Fields("sede").Value)

                    ' Each bank coordinate is written only when IsNt is False for the staged
                    ' value. Otherwise the stored value, or the new row's default, is kept.
                    If Not IsNt(rrcd1.Fields("Abi").Value) Then
                        rrcd2.Fields("Abi").Value = .Fields("Abi").Value
                    End If

                    If Not IsNt(rrcd1.Fields("Cab").Value) Then
                        rrcd2.Fields("Cab").Value = .Fields("Cab").Value
                    End If

                    If Not IsNt(rrcd1.Fields("ccorrente").Value) Then
                        rrcd2.Fields("ccorrente").Value = .Fields("ccorrente").Value
                    End If

                    If Not IsNt(rrcd1.Fields("Cin").Value) Then
                        rrcd2.Fields("Cin").Value = .Fields("Cin").Value
                    End If

                    If Not IsNt(rrcd1.Fields("IBAN").Value) Then
                        rrcd2.Fields("IBAN").Value = .Fields("IBAN").Value
                    End If

                    If Not IsNt(rrcd1.Fields("Swift").Value) Then
                        rrcd2.Fields("Swift").Value = .Fields("Swift").Value
                    End If

                    rrcd2.Update()
                    rrcd2.Close()

                End If

                .MoveNext()

            Loop

            .Close()

        End With

        On Error GoTo L2

L2:
        ' Close_rrcd runs, and then control falls through to the L3 cleanup.
        Close_rrcd()

L3:
        ' rrcd1 is closed only if it is open, because L3 can also be reached by a jump from the
        ' staging loop.
        If (rrcd1.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rrcd1.Close()
        MyXl.Visible = False
        CloseExcel()
        On Error Resume Next

        Exit Sub

L4:

        Resume Next

        Resume Next
    End Sub



End Module
