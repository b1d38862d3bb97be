' Fills an already-open Excel worksheet with a ledger export: the project title on row 1, then one
' row per record of the TblInput query from row 5 down. Each row gets account, budget, reference,
' date and supplier-invoice columns, the supplier's VAT number and company name, and a
' running-balance formula in column P. Consecutive records with the same Ref_Nr form a group. When
' a group ends, the summed positive IGV deposits of its transaction go in column Q of the group's
' last row. The shared connection cn and the module recordsets rrcd0, rrcd2 and rrcd3 are opened
' and closed again within the call.
Imports ADODB
Imports Microsoft.Office.Interop.Excel
Partial Module Per_excel_mastri
    ''' <summary>
    ''' Stringa first names the sheet to focus and is later overwritten with each row's formula.
    ''' Because it is ByRef, the caller's variable ends up holding the last formula written.
    ''' </summary>
    Public Sub Crea_Excel_FIP(ByRef Stringa As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)
        Dim NumHeader As Integer
        Dim Intestazioni(100) As Integer
        Dim Riga As Short
        Dim Numero_Campi As Short
        Dim StateCheck As Short
        Dim i As Integer
        Dim NomeProgetto As Short
        Dim TotaleRiga As Double
        Dim rowCount As Short
        Dim rst As Recordset
        Dim ultimorefnr As String
        Dim riga2 As Integer
        Dim ritard As String
        Dim ritard1 As String
        Dim InStringa As Integer
        Dim sr As Short
        Dim riga3 As Integer
        Dim riga4 As Integer
        Dim riga5 As Integer
        Dim contafatture As Integer
        Dim dd As Integer
        Dim dde As Integer
        rowCount = 0
        Numero_Campi = 0
        StateCheck = 0
        sr = 0
        contafatture = 0
        i = 0
        TotaleRiga = 0.0#
        riga2 = 0
        riga4 = 0
        rst = New ADODB.Recordset
        MyXl.Application.Visible = True
        FocusSheet(Stringa)
        ' Selecting every cell makes the font blocks below apply to the whole sheet, not just one
        ' range.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' Repeats the reset and also sets size 8, so every cell on the sheet uses 8-point Times
        ' New Roman.
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With
        TotaleRiga = 0.0#
        NomeProgetto = 0
        rst = New ADODB.Recordset
        ' From here any runtime error resumes at the next statement, so a failing lookup or cell
        ' write leaves its cell empty instead of stopping the export.
        On Error GoTo Err1
        ' Passing Unspecified to Open keeps the client-side keyset cursor and pessimistic lock set
        ' just above.
        With rst
            .ActiveConnection = cn
            .CursorType = CursorTypeEnum.adOpenKeyset
            .LockType = LockTypeEnum.adLockPessimistic
            .CursorLocation = CursorLocationEnum.adUseClient
            .Open(TblInput, , CursorTypeEnum.adOpenUnspecified, LockTypeEnum.adLockUnspecified, )
        End With
        ' If the input query did not open, the routine stops after formatting, before the project
        ' header is written.
        If rst.State = ADODB.ObjectStateEnum.adStateClosed Then Exit Sub
        ultimorefnr = ""
        ritard = ""
        ritard1 = ""
        Riga = 0
        Dim num As String
        ' Writes the project header: A1 holds the short title, with the location appended when
        ' present, and B1 holds the kind of project.
        tblinput1 = "Select * from progetti where id = " & Id_Progetto
        rrcd0.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd0.MoveFirst()
        num = CStr(rrcd0.Fields("number").Value)
        MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("titolobreve").Value
        If Not IsNt(rrcd0.Fields("projectlocation").Value) Then
            MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("titolobreve").Value & " " & rrcd0.Fields("projectlocation").Value
        End If
        If Not IsNt(rrcd0.Fields("kindofproject").Value) Then
            MyXl.Application.Cells(1, 2).Value = rrcd0.Fields("kindofproject").Value
        End If
        rrcd0.Close()
        riga4 = 0
        ' Riga is incremented at the top of each pass, so the first data row is 5. Rows 2 to 4 are
        ' not written here.
        Riga = 4
        NumHeader = 0
        Do Until rst.EOF
            With rst
                Riga = Riga + 1
                ' Runs on the first record of a new Ref_Nr group. dd and dde still hold the
                ' previous group's transaction number and site, so the IGV total lands in column Q
                ' of Riga - 1, the last row of the finished group.
                If Not IsNt(ultimorefnr) And ultimorefnr <> rst.Fields("Ref_Nr").Value Then
                    riga5 = Riga
                    sql = "select sum(importodepositi) as importodepositi from partitadoppia "
                    sql = sql & vbCrLf & " where numerotransazione = " & dd
                    sql = sql & vbCrLf & " and idsede = " & dde
                    sql = sql & vbCrLf & " and description like '%IGV%' and importodepositi > 0"
                    rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd3.EOF Then
                        Do While Not rrcd3.EOF
                            MyXl.Application.Cells(Riga - 1, 17).Value = rrcd3.Fields("importodepositi").Value
                            rrcd3.MoveNext()
                        Loop
                    End If
                    rrcd3.Close()

                End If
                ' Starts a group by remembering its Ref_Nr, transaction number and site for the
                ' closing IGV lookup.
                If IsNt(ultimorefnr) Or ultimorefnr <> rst.Fields("Ref_Nr").Value Then
                    riga3 = Riga
                    ultimorefnr = rst.Fields("Ref_Nr").Value
                    dd = .Fields("numerotransazione").Value
                    dde = .Fields("idsede").Value
                End If
                riga4 = 1
                MyXl.Application.Cells(Riga, 1).Select()
                MyXl.Application.Cells(Riga, 1).Value = .Fields("ContoReport").Value
                MyXl.Application.Cells(Riga, 2).Value = .Fields("nomeconto").Value
                MyXl.Application.Cells(Riga, 3).Value = .Fields("BudgetItem").Value
                MyXl.Application.Cells(Riga, 5).Value = .Fields("Ref_Nr").Value
                MyXl.Application.Cells(Riga, 6).Value = .Fields("DataReport").Value
                ' Splits the purchase invoice number at its first hyphen. For "123-45", InStr
                ' gives 4, so column G gets "123-" and column H gets Right(…, 6 - 4) = "45".
                If Not IsNt(Len(.Fields("NumerofatturaAcquisto").Value)) Then
                    If Not IsNt(InStr(1, .Fields("NumerofatturaAcquisto").Value, "-")) Then
                        InStringa = InStr(1, .Fields("NumerofatturaAcquisto").Value, "-")
                    Else
                        InStringa = Len(.Fields("NumerofatturaAcquisto").Value)
                    End If
                    MyXl.Application.Cells(Riga, 7).Value = Left(.Fields("NumerofatturaAcquisto").Value, InStringa)
                    ' When the split point equals the full length, it is reset to 0, so Right
                    ' below returns the whole string.
                    If InStringa = Len(.Fields("NumerofatturaAcquisto").Value) Then
                        InStringa = 0
                    End If
                    MyXl.Application.Cells(Riga, 8).Value = Right(.Fields("NumerofatturaAcquisto").Value, Len(.Fields("NumerofatturaAcquisto").Value) - InStringa)
                End If
                MyXl.Application.Cells(Riga, 9).Value = .Fields("DataFattura").Value
                ' Looks up the supplier through the contatti join and uses only the first matching
                ' row. Column J stays empty when the VAT number is null.
                sql = "select partitaiva,nomesocietà from partitadoppia inner join contatti on contatti.idcontatto = partitadoppia.idcontatto"
                sql = sql & vbCrLf & " where partitadoppia.numerotransazione = " & .Fields("numerotransazione").Value
                sql = sql & vbCrLf & " and partitadoppia.idsede = " & .Fields("idsede").Value
                rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rrcd2.EOF Then
                    If Not IsNt(rrcd2.Fields("PartitaIva").Value) Then
                        MyXl.Application.Cells(Riga, 10).Value = rrcd2.Fields("PartitaIva").Value
                    End If
                    MyXl.Application.Cells(Riga, 11).Value = rrcd2.Fields("nomesocietà").Value
                End If
                rrcd2.Close()
                MyXl.Application.Cells(Riga, 12).Value = .Fields("Description").Value
                MyXl.Application.Cells(Riga, 15).Value = .Fields("importodepositi").Value

                ' Running balance: row 5 gets "=P4+N5-O5". Each row carries forward the previous
                ' balance, adds its column N and subtracts column O, where importodepositi was
                ' written.
                Stringa = "=P" & Riga - 1 & "+N" & Riga & "-O" & Riga
                riga4 = 16
                MyXl.Application.Cells(Riga, riga4).Value = Stringa

            End With
            rst.MoveNext()
        Loop
        ' No later Ref_Nr change closes the final group, so its IGV total is written here, on the
        ' last data row Riga itself rather than Riga - 1.
        If Not IsNt(ultimorefnr) And ultimorefnr <> "" Then
            sql = "select sum(importodepositi) as importodepositi from partitadoppia "
            sql = sql & vbCrLf & " where numerotransazione = " & dd
            sql = sql & vbCrLf & " and idsede = " & dde
            sql = sql & vbCrLf & " and description like '%IGV%' and importodepositi > 0"
            rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do While Not rrcd3.EOF
                MyXl.Application.Cells(Riga, 17).Value = rrcd3.Fields("importodepositi").Value
                rrcd3.MoveNext()
            Loop
            rrcd3.Close()
        End If
        rst.Close()
        Exit Sub
' Resume Next continues with the statement after the one that failed. A failed Open can therefore
' leave a recordset closed while later reads of it also fail and are skipped.
Err1:
        Resume Next
    End Sub

End Module
