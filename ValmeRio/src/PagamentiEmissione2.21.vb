' Saves an edit made in a DataGrid4 cell back to the database when the edit ends. The column name
' picks the path: the text is trimmed and cut to a per-column length, then written to the batch
' row in PagamentiDistintaDefinitiva, to the supplier's rows of batch Id_Distinta in
' FornitoriEmettiPagamenti and, for bank fields, to the supplier's Contatti record. SalvaValore
' holds the value put back into the cell when an edit is refused, and it is cleared once the edit
' is handled. All writes share the connection cn and the recordset rrcd1, which is opened and
' closed around each query, so rrcd1 must be closed when an edit ends.
Imports ADODB
Partial Class PagamentiEmissione2
    Inherits System.Windows.Forms.Form

    Private Sub DataGrid4_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid4.CellEndEdit
        If DataGrid4 Is Nothing Then
            Exit Sub
        End If
        ' Stops when IsNt is True for the grid's row count or for N_riga. N_riga is later the key
        ' of the PagamentiDistintaDefinitiva row in the Swift and generic paths.
        If IsNt(DataGrid4.Rows.Count) = True Then Exit Sub
        If IsNt(N_riga) = True Then Exit Sub
        ' Scroll and row position are kept in PosStart4 and PosDgv4, and every later cell access
        ' goes through PosDgv4.
        PosStart4 = DataGrid4.FirstDisplayedScrollingRowIndex
        PosDgv4 = DataGrid4.CurrentRow.Index
        Dim NomeCampo As String = DataGrid4.Columns(e.ColumnIndex).Name
        Dim scol As Integer = e.ColumnIndex

        ' Only the listed columns are saved. The empty Case arms just let those names through to
        ' the code after End Select.
        Select Case NomeCampo
            Case "CCorrente", "Swift", "Iban"
            Case "SWIFT", "Banca", "Intestatario" 'hai modificato la descrizione banca atualizza contatto
            Case "TipoDocS"
            Case "NumeroFattura"
            Case "MaxDataFatt"

            Case "MaxNumFatt"
            Case "Sportello"
            Case "ImportoRitenuta"
            Case "Description"
            Case "Note"

            ' Any other column is left unsaved: the positions are refreshed and SalvaValore is
            ' dropped.
            Case Else
                PosStart4 = DataGrid4.FirstDisplayedScrollingRowIndex
                PosDgv4 = 0
                PosDgv4 = DataGrid4.CurrentRow.Index
                SalvaValore = ""
                Exit Sub

        End Select

        ' A cleared cell saves nothing and only resets SalvaValore.
        If IsDBNull(DataGrid4.Rows(PosDgv4).Cells(NomeCampo).Value) Then
            SalvaValore = ""

        Else
            Dim newvalore As String = CType(DataGrid4.Rows(PosDgv4).Cells(NomeCampo).Value, String)
            If IsDBNull(DataGrid4.Rows(PosDgv4).Cells(NomeCampo).Value) Then
                DataGrid4.Rows(PosDgv4).Cells(NomeCampo).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
            ' A numeric account number is left-padded with spaces to 12 characters, e.g. "12345"
            ' gets 7 spaces. A longer value makes Ll negative, so the loop does not run and the
            ' Left below keeps the first 12.
            If IsNumeric(newvalore) = True And NomeCampo = "CCorrente" Then
                Dim Lc As Integer = Len(newvalore)
                Dim Ll As Integer = 12 - Lc
                For i = 1 To Ll
                    newvalore = " " & newvalore
                Next

            End If
            Dim RIGA_DIVISIONALE As String
            ' This is a trimmed copy with line breaks removed, which the checks below cut to each
            ' column's width.
            RIGA_DIVISIONALE = Trim(newvalore)
            RIGA_DIVISIONALE = Trim(RIGA_DIVISIONALE)
            RIGA_DIVISIONALE = Replace(RIGA_DIVISIONALE, vbCrLf, "")
            ' This uses the padded newvalore, not the trimmed copy, so the leading spaces survive.
            If NomeCampo = "CCorrente" Then RIGA_DIVISIONALE = Microsoft.VisualBasic.Left(newvalore, 12)
            If NomeCampo = "Swift" Then RIGA_DIVISIONALE = Microsoft.VisualBasic.Left(RIGA_DIVISIONALE, 50)
            If NomeCampo = "SWIFT" Then RIGA_DIVISIONALE = Trim(Microsoft.VisualBasic.Left(RIGA_DIVISIONALE, 50))
            If NomeCampo = "NomeConto" Then RIGA_DIVISIONALE = Trim(Microsoft.VisualBasic.Left(RIGA_DIVISIONALE, 60))
            If NomeCampo = "Intestatario" Then RIGA_DIVISIONALE = Trim(Microsoft.VisualBasic.Left(RIGA_DIVISIONALE, 50))
            If NomeCampo = "ABI" Then RIGA_DIVISIONALE = Microsoft.VisualBasic.Left(RIGA_DIVISIONALE, 5)
            If NomeCampo = "CAB" Then RIGA_DIVISIONALE = Microsoft.VisualBasic.Left(RIGA_DIVISIONALE, 5)
            If NomeCampo = "CIN" Then RIGA_DIVISIONALE = Microsoft.VisualBasic.Left(RIGA_DIVISIONALE, 3)
            ' An unparsable date shows S_WrongDate, and the previous value is saved in place of
            ' the typed text.
            If NomeCampo = "MaxDataFatt" Then
                If IsDate(RIGA_DIVISIONALE) = False Then
                    MsgBox(S_WrongDate)
                    RIGA_DIVISIONALE = SalvaValore
                End If
            End If
            If NomeCampo = "MaxNumFatt" Then RIGA_DIVISIONALE = Microsoft.VisualBasic.Left(RIGA_DIVISIONALE, 15)
            ' The typed withholding is refused and the cell restored when it is not below the
            ' payment amount. For example, 200 against 1000 passes, but 1000 against 1000 does
            ' not.
            If NomeCampo = "ImportoRitenuta" Then
                Dim importoPagamento As Decimal = DataGrid4.Rows(PosDgv4).Cells("ImportoPagamento").Value
                Dim PercRitenuta As Decimal = DataGrid4.Rows(PosDgv4).Cells(NomeCampo).Value
                If importoPagamento < PercRitenuta Or importoPagamento = PercRitenuta Then
                    DataGrid4.Rows(PosDgv4).Cells(NomeCampo).Value = SalvaValore
                    SalvaValore = ""
                    Exit Sub
                End If
                ' The PagamentiDistintaDefinitiva row is found by the IdAutonumber cell. In
                ' FornitoriEmettiPagamenti, only the row the recordset opens on is changed.
                sql = "Select  " & NomeCampo & " from PagamentiDistintaDefinitiva"
                sql = sql & vbCrLf & " where  IdAutonumber=" & DataGrid4.Rows(PosDgv4).Cells("IdAutonumber").Value
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                rrcd1(0).Value = PercRitenuta
                rrcd1.Update()
                rrcd1.Close()
                sql = "Select  " & NomeCampo & " from FornitoriEmettiPagamenti"
                sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid4.Rows(PosDgv4).Cells("IdFornitore").Value
                sql = sql & vbCrLf & " AND   Numerodistinta=" & Id_Distinta
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                rrcd1(0).Value = PercRitenuta
                rrcd1.Update()
                rrcd1.Close()

                ' The currency-side withholding is scaled by ImportoPagamentoVal over
                ' ImportoPagamento. With 1000 paid, 1100 in currency and 200 withheld, the factor
                ' is 1.1, so 220.00 goes into ImportoRitenutaVal of both tables.
                Dim NetAmount As Decimal = DataGrid4.Rows(PosDgv4).Cells("ImportoPagamentoVal").Value
                Dim Fattore As Decimal = NetAmount / importoPagamento
                PercRitenuta = Math.Round(PercRitenuta * Fattore, 2)
                sql = "Select  ImportoRitenutaVal from PagamentiDistintaDefinitiva"
                sql = sql & vbCrLf & " where  IdAutonumber=" & DataGrid4.Rows(PosDgv4).Cells("IdAutonumber").Value
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rrcd1(0).Value = PercRitenuta
                rrcd1.Update()
                rrcd1.Close()
                sql = "Select  ImportoRitenutaVal from FornitoriEmettiPagamenti"
                sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid4.Rows(PosDgv4).Cells("IdFornitore").Value
                sql = sql & vbCrLf & " AND   Numerodistinta=" & Id_Distinta
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rrcd1(0).Value = PercRitenuta
                rrcd1.Update()
                rrcd1.Close()
                SalvaValore = ""
                RidimensionaEmissioneES()

                Exit Sub

            End If
            ' Description is stored only on the PagamentiDistintaDefinitiva row, and the grid is
            ' not refreshed.
            If NomeCampo = "Description" Then
                RIGA_DIVISIONALE = Microsoft.VisualBasic.Left(RIGA_DIVISIONALE, 60)
                sql = "Select  " & NomeCampo & " from PagamentiDistintaDefinitiva"
                sql = sql & vbCrLf & " where  IdAutonumber=" & DataGrid4.Rows(PosDgv4).Cells("IdAutonumber").Value
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                rrcd1(0).Value = RIGA_DIVISIONALE
                rrcd1.Update()
                rrcd1.Close()

                SalvaValore = ""
                Exit Sub
            End If
            ' Both tables change inside one transaction, and any error jumps to L3, which rolls
            ' back. Every FornitoriEmettiPagamenti row of the supplier in this batch gets the
            ' value in NumeroFattura, not in a column named after the cell.
            If NomeCampo = "MaxNumFatt" Then
                RIGA_DIVISIONALE = Microsoft.VisualBasic.Left(RIGA_DIVISIONALE, 15)
                cn.BeginTrans()
                On Error GoTo L3
                sql = "Select  " & NomeCampo & " from PagamentiDistintaDefinitiva"
                sql = sql & vbCrLf & " where  IdAutonumber=" & DataGrid4.Rows(PosDgv4).Cells("IdAutonumber").Value
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rrcd1(0).Value = RIGA_DIVISIONALE
                rrcd1.Update()
                rrcd1.Close()
                sql = "Select  NumeroFattura from FornitoriEmettiPagamenti"
                sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid4.Rows(PosDgv4).Cells("IdFornitore").Value
                sql = sql & vbCrLf & " AND   Numerodistinta=" & Id_Distinta
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                Do While Not rrcd1.EOF
                    rrcd1(0).Value = RIGA_DIVISIONALE
                    rrcd1.Update()
                    rrcd1.MoveNext()
                Loop
                rrcd1.Close()
                cn.CommitTrans()

                SalvaValore = ""
                Exit Sub
            End If
            If NomeCampo = "Note" Then RIGA_DIVISIONALE = Microsoft.VisualBasic.Left(RIGA_DIVISIONALE, 500)
            ' rr1 refers to the same recordset object as rrcd1, so each Open below reuses it and
            ' needs the previous Close. Swift goes to the supplier's Contatti record, the N_riga
            ' row and every FornitoriEmettiPagamenti row of the supplier in the batch.
            If NomeCampo = "Swift" Then
                Dim rr1 As ADODB.Recordset
                rr1 = rrcd1
                sql = "Select * from Contatti"
                sql = sql & vbCrLf & " where  IdContatto=" & DataGrid4.Rows(PosDgv4).Cells("IdFornitore").Value
                rr1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rr1("Swift").Value = RIGA_DIVISIONALE
                rr1.Update()
                rr1.Close()

                sql = "Select * from PagamentiDistintaDefinitiva"
                sql = sql & vbCrLf & " where  IdAutonumber=" & N_riga
                rr1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rr1("Swift").Value = RIGA_DIVISIONALE
                rr1.Update()
                rr1.Close()
                ' Doubling single quotes keeps the SQL literal closed for any Swift text.
                sql = "UPDATE FornitoriEmettiPagamenti Set Swift='" & Replace(RIGA_DIVISIONALE, "'", "''") & "'"
                sql = sql & vbCrLf & " where  idFornitore=" & DataGrid4.Rows(PosDgv4).Cells("IdFornitore").Value
                sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                cn.Execute(sql)
                rr1 = Nothing
            ElseIf NomeCampo = "Iban" Then
                Dim rr1 As ADODB.Recordset
                rr1 = rrcd1
                ' When VerificaIban returns True, the IBAN and the P_Cin, P_Abi, P_Cab and P_CCorr
                ' values are written as they stand after that call. Cin is always written, and the
                ' other three only when IsNt is False for them.
                If VerificaIban(RIGA_DIVISIONALE) = True Then         'controllo l'iban
                    C_IBAN = RIGA_DIVISIONALE
                    sql = "Select * from Contatti"
                    sql = sql & vbCrLf & " where  IdContatto=" & DataGrid4.Rows(PosDgv4).Cells("IdFornitore").Value
                    rr1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    rr1("Iban").Value = C_IBAN
                    rr1("Cin").Value = P_Cin
                    If IsNt(P_Abi) = False Then rr1("Abi").Value = P_Abi
                    If IsNt(P_Cab) = False Then rr1("Cab").Value = P_Cab
                    If IsNt(P_CCorr) = False Then rr1("Ccorrente").Value = P_CCorr
                    rr1.Update()
                    rr1.Close()

                    sql = "UPDATE FornitoriEmettiPagamenti Set Iban='" & C_IBAN & "'"
                    sql = sql & vbCrLf & " where  idFornitore=" & DataGrid4.Rows(PosDgv4).Cells("IdFornitore").Value
                    sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                    cn.Execute(sql)
                    sql = "UPDATE FornitoriEmettiPagamenti Set Cin='" & P_Cin & "'"
                    sql = sql & vbCrLf & " where  idFornitore=" & DataGrid4.Rows(PosDgv4).Cells("IdFornitore").Value
                    sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                    cn.Execute(sql)
                    If IsNt(P_Abi) = False Then
                        sql = "UPDATE FornitoriEmettiPagamenti Set Abi='" & P_Abi & "'"
                        sql = sql & vbCrLf & " where  idFornitore=" & DataGrid4.Rows(PosDgv4).Cells("IdFornitore").Value
                        sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                        cn.Execute(sql)
                    End If
                    If IsNt(P_Cab) = False Then
                        sql = "UPDATE FornitoriEmettiPagamenti Set Cab='" & P_Cab & "'"
                        sql = sql & vbCrLf & " where  idFornitore=" & DataGrid4.Rows(PosDgv4).Cells("IdFornitore").Value
                        sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                        cn.Execute(sql)
                    End If
                    If IsNt(P_CCorr) = False Then
                        sql = "UPDATE FornitoriEmettiPagamenti Set Ccorrente='" & P_CCorr & "'"
                        sql = sql & vbCrLf & " where  idFornitore=" & DataGrid4.Rows(PosDgv4).Cells("IdFornitore").Value
                        sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                        cn.Execute(sql)
                    End If
                Else
                    ' A refused IBAN puts the old value back only when Errore is True; otherwise
                    ' the typed text stays in the cell.
                    If Errore = True Then
                        DataGrid4.Rows(PosDgv4).Cells(NomeCampo).Value = SalvaValore
                        SalvaValore = ""
                    End If
                End If
                RidimensionaEmissioneES()
                SalvaValore = ""
                newvalore = ""
                Exit Sub

            Else
                ' This is the path for the remaining columns: first the N_riga row, then each
                ' FornitoriEmettiPagamenti row of the supplier in the batch, then Contatti.
                Dim rr1 As ADODB.Recordset
                rr1 = rrcd1
                sql = "Select  " & NomeCampo & " from PagamentiDistintaDefinitiva"
                sql = sql & vbCrLf & " where  IdAutonumber=" & N_riga
                rr1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                rr1(0).Value = RIGA_DIVISIONALE
                rr1.Update()
                rr1.Close()
                sql = "Select  " & NomeCampo & " from FornitoriEmettiPagamenti"
                sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid4.Rows(PosDgv4).Cells("IdFornitore").Value
                sql = sql & vbCrLf & " AND   Numerodistinta=" & Id_Distinta
                rr1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                Do While Not rr1.EOF
                    rr1(0).Value = RIGA_DIVISIONALE
                    rr1.Update()
                    rr1.MoveNext()
                Loop
                rr1.Close()
                ' The Contatti column for NomeConto is named Banca, and the rename affects only
                ' the Contatti write.
                If NomeCampo = "NomeConto" Then NomeCampo = "Banca"
                Select Case NomeCampo
                    ' Invoice, date and note fields stay out of Contatti. Bank fields such as
                    ' CCorrente, SWIFT, Banca, Intestatario and Sportello are copied to the
                    ' supplier's contact under the same column name.
                    Case "NumeroFattura", "TipoDocS" 'e il campo che cambio successivamente 
                    Case "MaxDataFatt", "MaxNumFatt", "Description", "Note"
                    Case "TipoDocS"
                    Case Else
                        sql = "Select  " & NomeCampo & " from Contatti"
                        sql = sql & vbCrLf & " where  IdContatto=" & DataGrid4.Rows(PosDgv4).Cells("IdFornitore").Value
                        rr1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                        rr1(0).Value = RIGA_DIVISIONALE
                        rr1.Update()
                        rr1.Close()
                        rr1 = Nothing

                End Select
            End If
            ' This is the shared end of the Swift and generic paths: the saved value is dropped,
            ' and RidimensionaEmissioneES runs after all writes.
            SalvaValore = ""
            newvalore = ""
            RidimensionaEmissioneES()
            Exit Sub
' This is reached only from the MaxNumFatt transaction. A pending edit is cancelled and rrcd1 is
' closed before the rollback, and then the cell gets SalvaValore back.
L3:
            MsgBox(Err.Description)
            If rrcd1.State <> ObjectStateEnum.adStateClosed Then
                If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
            End If
            cn.RollbackTrans()
            DataGrid4.Rows(PosDgv4).Cells(NomeCampo).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If
    End Sub
End Class
