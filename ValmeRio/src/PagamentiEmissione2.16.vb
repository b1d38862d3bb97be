' Writes an edit made in one cell of the payment grid DataGrid2 back to the database through
' ADODB. The handler accepts a fixed set of column names and trims and length-limits the typed
' text. It checks the invoice date, the withholding amount and the IBAN, and when a check rejects
' a value it puts back the earlier text held in SalvaValore. Accepted values go through the shared
' recordset rrcd1 over connection cn: to PagamentiDistintaDefinitiva by row id, to
' FornitoriEmettiPagamenti by supplier and the current distinta Id_Distinta, and, for
' supplier-level fields, to Contatti. The ImportoRitenuta path and the generic path finish by
' calling RidimensionaEmissione.
Imports ADODB

Partial Friend Class PagamentiEmissione2
    Inherits System.Windows.Forms.Form


    Private Sub DataGrid2_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid2.CellEndEdit
        If DataGrid2 Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGrid2.Rows.Count) Then Exit Sub
        ' Every write below is keyed on this row's id, so a row whose idAutonumber cell IsNt
        ' reports as empty is left unsaved.
        If IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idAutonumber").Value) Then
            Exit Sub
        End If


        ' PosDgv2 is the row index that every later read and write in this handler uses, so it
        ' must be set before any of them.
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index

        Dim CampoOrd As String = DataGrid2.Columns(e.ColumnIndex).Name

        ' Only the columns named in the first two cases are saved; any other column just records
        ' its position and clears SalvaValore. The names in these cases are also the only text
        ' spliced into the SQL column lists below.
        Select Case CampoOrd
            Case "CCorrente", "Iban"
            Case "SWIFT", "Banca", "Intestatario", "NumeroFattura", "MaxDataFatt", "MaxNumFatt", "ImportoRitenuta", "Description", "Note"
            Case Else
                PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
                PosDgv2 = 0
                PosDgv2 = DataGrid2.CurrentRow.Index
                SalvaValore = ""
                Exit Sub
        End Select

        ' A DBNull cell is not written anywhere; SalvaValore is simply cleared.
        If IsDBNull(DataGrid2.Rows(PosDgv2).Cells(CampoOrd).Value) Then
            SalvaValore = ""
            Exit Sub
        End If

        Dim c As String = CStr(DataGrid2.Rows(PosDgv2).Cells(CampoOrd).Value)

        If IsDBNull(DataGrid2.Rows(PosDgv2).Cells(CampoOrd).Value) Then
            DataGrid2.Rows(PosDgv2).Cells(CampoOrd).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        ' Only CR+LF pairs are removed, so pasted multi-line text becomes one line: "AB12\r\n"
        ' becomes "AB12". A lone LF stays in the value.
        Dim X As String = Trim(c)
        X = Trim(X)
        X = Replace(X, vbCrLf, "")

        If CampoOrd = "CCorrente" Then
            ' Values longer than the column width are cut from the right: a 15-character account
            ' number keeps its first 12 characters.
            X = Microsoft.VisualBasic.Left(X, 12)
        End If
        If CampoOrd = "Iban" Then
            X = Microsoft.VisualBasic.Left(X, 50)
        End If
        If CampoOrd = "SWIFT" Then
            X = Trim(Microsoft.VisualBasic.Left(X, 50))
        End If

        If CampoOrd = "NomeConto" Then
            X = Trim(Microsoft.VisualBasic.Left(X, 60))
        End If


        If CampoOrd = "Intestatario" Then
            X = Trim(Microsoft.VisualBasic.Left(X, 50))
        End If
        If CampoOrd = "ABI" Then
            X = Microsoft.VisualBasic.Left(X, 5)
        End If
        If CampoOrd = "CAB" Then
            X = Microsoft.VisualBasic.Left(X, 5)
        End If
        If CampoOrd = "CIN" Then
            X = Microsoft.VisualBasic.Left(X, 3)
        End If


        If CampoOrd = "MaxDataFatt" Then

            ' IsDate follows the current culture. When the text is rejected, the previous value in
            ' SalvaValore is what the generic write below stores.
            If IsDate(X) = False Then
                MsgBox(S_WrongDate)
                X = SalvaValore
            End If

        End If
        If CampoOrd = "MaxNumFatt" Then
            X = Microsoft.VisualBasic.Left(X, 15)
        End If




        ' The entered amount is saved as it is. It must be strictly below ImportoPagamento. With a
        ' payment of 25.00, entering 25 is rejected, the cell is restored and nothing is written.
        If CampoOrd = "ImportoRitenuta" Then
            ' The amount written is the raw cell value XImp1, not the trimmed text X.
            Dim XImp As Decimal = DataGrid2.Rows(PosDgv2).Cells("ImportoPagamento").Value
            Dim XImp1 As Decimal = DataGrid2.Rows(PosDgv2).Cells(CampoOrd).Value
            If XImp < XImp1 Or XImp = XImp1 Then
                DataGrid2.Rows(PosDgv2).Cells(CampoOrd).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If


            sql = "Select  " & CampoOrd & " from PagamentiDistintaDefinitiva"
            sql = sql & vbCrLf & " where  IdAutonumber=" & DataGrid2.Rows(PosDgv2).Cells("IdAutonumber").Value
            With rrcd1
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                .Fields(0).Value = XImp1
                .Update()
                .Close()
            End With

            ' There is no loop here, so only the first FornitoriEmettiPagamenti row for this
            ' supplier and distinta gets the amount, unlike the generic write further down.
            sql = "Select  " & CampoOrd & " from FornitoriEmettiPagamenti"
            sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid2.Rows(PosDgv2).Cells("IdFornitore").Value
            sql = sql & vbCrLf & " AND   Numerodistinta=" & Id_Distinta
            With rrcd1
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                .Fields(0).Value = XImp1
                .Update()
                .Close()
            End With

            SalvaValore = ""
            RidimensionaEmissione()
            Exit Sub
        End If

        ' Description is stored only on the payment row. It never reaches FornitoriEmettiPagamenti
        ' or Contatti, and RidimensionaEmissione is not called.
        If CampoOrd = "Description" Then
            X = Microsoft.VisualBasic.Left(X, 60)
            sql = "Select  " & CampoOrd & " from PagamentiDistintaDefinitiva"
            sql = sql & vbCrLf & " where  IdAutonumber=" & DataGrid2.Rows(PosDgv2).Cells("IdAutonumber").Value
            With rrcd1
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                .Fields(0).Value = X
                .Update()
                .Close()
            End With

            SalvaValore = ""
            Exit Sub


        End If

        ' The value is saved as MaxNumFatt on the payment row, but it is copied into the
        ' NumeroFattura column of every matching FornitoriEmettiPagamenti row.
        If CampoOrd = "MaxNumFatt" Then
            X = Microsoft.VisualBasic.Left(X, 15)
            ' From here on, an error shows its message and Resume Next continues with the next
            ' statement, so a failed Open still runs the lines after it.
            On Error GoTo Errore
            sql = "Select  " & CampoOrd & " from PagamentiDistintaDefinitiva"
            sql = sql & vbCrLf & " where  IdAutonumber=" & DataGrid2.Rows(PosDgv2).Cells("IdAutonumber").Value
            With rrcd1
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                .Fields(0).Value = X
                .Update()
                .Close()

                sql = "Select  NumeroFattura from FornitoriEmettiPagamenti"
                sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid2.Rows(PosDgv2).Cells("IdFornitore").Value
                sql = sql & vbCrLf & " AND   Numerodistinta=" & Id_Distinta
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                Do Until .EOF
                    .Fields(0).Value = X
                    .Update()
                    .MoveNext()
                Loop
                .Close()
            End With

            SalvaValore = ""
            Exit Sub

        End If


        If CampoOrd = "Note" Then
            X = Microsoft.VisualBasic.Left(X, 500)
        End If

        ' When VerificaIban accepts the code, the Iban, Cin and any non-empty Abi, Cab and
        ' Ccorrente values are written first to the supplier contact and then to the payment row.
        ' After that, control still falls through to the generic write, which stores the Iban
        ' column again.
        If CampoOrd = "Iban" Then
            X = Trim(X)
            If VerificaIban(X) = True Then

                ' rs is the same object as rrcd1, so each Open must be matched by a Close before
                ' the next one.
                Dim rs As ADODB.Recordset = rrcd1

                C_IBAN = X

                sql = "Select * from Contatti"
                sql = sql & vbCrLf & " where  IdContatto=" & DataGrid2.Rows(PosDgv2).Cells("IdFornitore").Value

                rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                rs.Fields("Iban").Value = C_IBAN
                rs.Fields("Cin").Value = P_Cin
                If IsNothing.IsNt(P_Abi) = False Then rs.Fields("Abi").Value = P_Abi
                If IsNothing.IsNt(P_Cab) = False Then rs.Fields("Cab").Value = P_Cab
                If IsNothing.IsNt(P_CCorr) = False Then rs.Fields("Ccorrente").Value = P_CCorr
                rs.Update()
                rs.Close()

                sql = "Select * from PagamentiDistintaDefinitiva"
                sql = sql & vbCrLf & " where  IdAutonumber=" & DataGrid2.Rows(PosDgv2).Cells("IdAutonumber").Value

                rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                rs.Fields("Iban").Value = C_IBAN
                rs.Fields("Cin").Value = P_Cin
                If IsNothing.IsNt(P_Abi) = False Then rs.Fields("Abi").Value = P_Abi
                If IsNothing.IsNt(P_Cab) = False Then rs.Fields("Cab").Value = P_Cab
                If IsNothing.IsNt(P_CCorr) = False Then rs.Fields("Ccorrente").Value = P_CCorr

                rs.Update()
                rs.Close()


                ' Single quotes are doubled so the value stays inside the SQL literal: O'Neil
                ' becomes O''Neil.
                sql = "UPDATE FornitoriEmettiPagamenti Set Iban='" & Replace(C_IBAN, "'", "''") & "'"
                sql = sql & vbCrLf & " where  idFornitore=" & DataGrid2.Rows(PosDgv2).Cells("IdFornitore").Value
                sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                cn.Execute(sql)

                sql = "UPDATE FornitoriEmettiPagamenti Set Cin='" & Replace(P_Cin, "'", "''") & "'"
                sql = sql & vbCrLf & " where  idFornitore=" & DataGrid2.Rows(PosDgv2).Cells("IdFornitore").Value
                sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                cn.Execute(sql)


                If IsNothing.IsNt(P_Abi) = False Then
                    sql = "UPDATE FornitoriEmettiPagamenti Set Abi='" & Replace(P_Abi, "'", "''") & "'"
                    sql = sql & vbCrLf & " where  idFornitore=" & DataGrid2.Rows(PosDgv2).Cells("IdFornitore").Value
                    sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                    cn.Execute(sql)
                End If

                If IsNothing.IsNt(P_Cab) = False Then
                    sql = "UPDATE FornitoriEmettiPagamenti Set Cab='" & Replace(P_Cab, "'", "''") & "'"
                    sql = sql & vbCrLf & " where  idFornitore=" & DataGrid2.Rows(PosDgv2).Cells("IdFornitore").Value
                    sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                    cn.Execute(sql)
                End If

                If IsNothing.IsNt(P_CCorr) = False Then
                    sql = "UPDATE FornitoriEmettiPagamenti Set Ccorrente='" & Replace(P_CCorr, "'", "''") & "'"
                    sql = sql & vbCrLf & " where  idFornitore=" & DataGrid2.Rows(PosDgv2).Cells("IdFornitore").Value
                    sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                    cn.Execute(sql)
                End If


                rs = Nothing
            Else
                ' A rejected IBAN is restored only when ApriDbSede.Errore is True. Otherwise
                ' execution continues to the generic write with X.
                If ApriDbSede.Errore = True Then
                    DataGrid2.Rows(PosDgv2).Cells(CampoOrd).Value = SalvaValore
                    SalvaValore = ""
                    Exit Sub
                End If
            End If

        End If

        ' Generic write: one PagamentiDistintaDefinitiva row by id, then every
        ' FornitoriEmettiPagamenti row for the supplier in this distinta.
        Dim rr As ADODB.Recordset = rrcd1
        sql = "Select  " & CampoOrd & " from PagamentiDistintaDefinitiva"
        sql = sql & vbCrLf & " where  IdAutonumber=" & DataGrid2.Rows(PosDgv2).Cells("IdAutonumber").Value
        rr.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rr.Fields(0).Value = X
        rr.Update()
        rr.Close()


        sql = "Select  " & CampoOrd & " from FornitoriEmettiPagamenti"
        sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid2.Rows(PosDgv2).Cells("IdFornitore").Value
        sql = sql & vbCrLf & " AND   Numerodistinta=" & Id_Distinta
        rr.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do Until rr.EOF
            rr.Fields(0).Value = X
            rr.Update()
            rr.MoveNext()
        Loop
        rr.Close()


        Select Case CampoOrd
            Case "NomeConto"
                CampoOrd = "Banca"
        End Select

        ' Invoice fields, Description and Note belong to this payment only. Bank and holder fields
        ' are also copied to the Contatti record whose IdContatto equals the row's IdFornitore.
        If CampoOrd = "NumeroFattura" Or CampoOrd = "MaxDataFatt" Or CampoOrd = "MaxNumFatt" Or CampoOrd = "Description" Or CampoOrd = "Note" Then
        Else


            sql = "Select  " & CampoOrd & " from Contatti"
            sql = sql & vbCrLf & " where  IdContatto=" & DataGrid2.Rows(PosDgv2).Cells("IdFornitore").Value
            rr.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rr.Fields(0).Value = X
            rr.Update()
            rr.Close()
            rr = Nothing

        End If


        ' SalvaValore is cleared on every exit path, so the next edit starts without a stale value
        ' to restore.
        SalvaValore = ""
        c = ""
        RidimensionaEmissione()
        SalvaValore = ""
        Exit Sub

' This label is reached only after the MaxNumFatt branch has enabled error trapping.
Errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub
End Class
