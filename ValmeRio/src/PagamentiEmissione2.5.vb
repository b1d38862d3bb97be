' Edits the paying bank account of a payment batch (IBAN, SWIFT, account name and account number)
' and the Emetti flag of the batch grid, writing each change straight to the database through the
' shared connection cn. Each text box saves on Enter or Tab, then moves focus along a fixed chain:
' IbanSwift, SWIFT, NomeB, CCorr, TextBox2. Bank data goes to the BancheSedi row C_ContoBanca.
' IBAN and SWIFT data also go to the batch tables FornitoriEmettiPagamenti and
' PagamentiDistintaDefinitiva for batch Id_Distinta. The grid handlers share the class-level sql
' string and record the first visible row and the current row in PosStart1 and PosDgv1 before they
' act.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class PagamentiEmissione2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter or Tab commits the box. With CheckBox1 checked and CheckBox2 not, the text is written
    ''' as a SWIFT code without validation. Otherwise it must pass VerificaIban, and then IBAN, CIN
    ''' and, where present, ABI, CAB and account number go to both batch tables and the bank
    ''' account. Focus moves to SWIFT in every case, even when validation fails.
    ''' </summary>
    Private Sub IbanSwift_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IbanSwift.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Asc of the typed character is 13 for Enter and 9 for Tab, the same numbers as Keys.Enter
        ' and Keys.Tab, so the key characters can be compared with those enum values.
        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            ' Marking the key handled keeps the Enter or Tab character out of the text box.
            eventArgs.Handled = True
            If Not IsNt(IbanSwift.Text) Then
                If CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked And CheckBox2.CheckState <> System.Windows.Forms.CheckState.Checked Then
                    ' Single quotes are doubled so a quote in the typed text stays inside the SQL
                    ' string literal; every value written in this file is escaped the same way.
                    sql = " UPDATE  BancheSedi SET Swift ='" & Replace(IbanSwift.Text, "'", "''") & "' WHERE IDConto=" & C_ContoBanca
                    cn.Execute(sql)
                    sql = "Update PagamentiDistintaDefinitiva  SET MioIban='" & Replace(IbanSwift.Text, "'", "''") & "'"
                    sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
                    cn.Execute(sql)
                Else
                    If VerificaIban(IbanSwift.Text) Then
                        ' digitouIban is trimmed and goes to the two batch tables, while sqlIban
                        ' keeps any surrounding spaces and goes to BancheSedi.
                        Dim digitouIban As String = Replace(Trim$(IbanSwift.Text), "'", "''")
                        Dim sqlIban As String = Replace(IbanSwift.Text, "'", "''")
                        ' P_Cin, P_Abi, P_Cab and P_CCorr are read only after VerificaIban has
                        ' returned True.
                        Dim sqlCin As String = Replace(P_Cin & "", "'", "''")
                        Dim sqlAbi As String = Replace(P_Abi & "", "'", "''")
                        Dim sqlCab As String = Replace(P_Cab & "", "'", "''")
                        Dim sqlCCorr As String = Replace(P_CCorr & "", "'", "''")

                        ' Each column is set by its own UPDATE on all rows of batch Id_Distinta.
                        ' IBAN and CIN are always written. ABI, CAB and account number are written
                        ' only when IsNt is false for them, so a stored value stays when the new
                        ' one is missing.
                        sql = "UPDATE FornitoriEmettiPagamenti Set MIOIban='" & digitouIban & "'"
                        sql = sql & vbCrLf & " where    NumeroDistinta=" & Id_Distinta
                        cn.Execute(sql)
                        sql = "UPDATE FornitoriEmettiPagamenti Set MIOCin='" & sqlCin & "'"
                        sql = sql & vbCrLf & " where    NumeroDistinta=" & Id_Distinta
                        cn.Execute(sql)
                        If Not IsNt(P_Abi) Then
                            sql = "UPDATE FornitoriEmettiPagamenti Set MIOAbi='" & sqlAbi & "'"
                            sql = sql & vbCrLf & " where    NumeroDistinta=" & Id_Distinta
                            cn.Execute(sql)
                        End If
                        If Not IsNt(P_Cab) Then
                            sql = "UPDATE FornitoriEmettiPagamenti Set MIOCab='" & sqlCab & "'"
                            sql = sql & vbCrLf & " where    NumeroDistinta=" & Id_Distinta
                            cn.Execute(sql)
                        End If
                        If Not IsNt(P_CCorr) Then
                            sql = "UPDATE FornitoriEmettiPagamenti Set MIOCcorrente='" & sqlCCorr & "'"
                            sql = sql & vbCrLf & " where    NumeroDistinta=" & Id_Distinta
                            cn.Execute(sql)
                        End If
                        ' The definitive batch table receives the same five fields under the same
                        ' conditions.
                        sql = "UPDATE PagamentiDistintaDefinitiva Set MIOIban='" & digitouIban & "'"
                        sql = sql & vbCrLf & " where    NumeroDistinta=" & Id_Distinta
                        cn.Execute(sql)
                        sql = "UPDATE PagamentiDistintaDefinitiva Set MIOCin='" & sqlCin & "'"
                        sql = sql & vbCrLf & " where    NumeroDistinta=" & Id_Distinta
                        cn.Execute(sql)
                        If Not IsNt(P_Abi) Then
                            sql = "UPDATE PagamentiDistintaDefinitiva Set MIOAbi='" & sqlAbi & "'"
                            sql = sql & vbCrLf & " where    NumeroDistinta=" & Id_Distinta
                            cn.Execute(sql)
                        End If
                        If Not IsNt(P_Cab) Then
                            sql = "UPDATE PagamentiDistintaDefinitiva Set MIOCab='" & sqlCab & "'"
                            sql = sql & vbCrLf & " where    NumeroDistinta=" & Id_Distinta
                            cn.Execute(sql)
                        End If
                        If Not IsNt(P_CCorr) Then
                            sql = "UPDATE PagamentiDistintaDefinitiva Set MIOCcorrente='" & sqlCCorr & "'"
                            sql = sql & vbCrLf & " where    NumeroDistinta=" & Id_Distinta
                            cn.Execute(sql)
                        End If

                        ' The bank account row C_ContoBanca receives the untrimmed IBAN and the
                        ' same parts, again skipping ABI, CAB or account number when IsNt is true
                        ' for them.
                        sql = " UPDATE  BancheSedi SET IBAN ='" & sqlIban & "' WHERE IDConto=" & C_ContoBanca
                        cn.Execute(sql)
                        sql = " UPDATE  BancheSedi SET CIN ='" & sqlCin & "' WHERE IDConto=" & C_ContoBanca
                        cn.Execute(sql)
                        If Not IsNt(P_Abi) Then
                            sql = " UPDATE  BancheSedi SET Abi='" & sqlAbi & "' WHERE IDConto=" & C_ContoBanca
                            cn.Execute(sql)
                        End If
                        If Not IsNt(P_Cab) Then
                            sql = " UPDATE  BancheSedi SET Cab='" & sqlCab & "' WHERE IDConto=" & C_ContoBanca
                            cn.Execute(sql)
                        End If
                        If Not IsNt(P_CCorr) Then
                            sql = " UPDATE  BancheSedi SET  ccorrente='" & sqlCCorr & "' WHERE IDConto=" & C_ContoBanca
                            cn.Execute(sql)
                        End If
                        ' Showing P_CCorr in CCorr does not save it again. BancheSedi.ccorrente
                        ' was set above without the 12-character padding that CCorr_KeyPress
                        ' applies.
                        CCorr.Text = P_CCorr
                    End If
                End If
            End If
            SWIFT.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Selecting the whole text on entry lets typing replace the value at once; NomeB and CCorr do
    ''' the same.
    ''' </summary>
    Private Sub SWIFT_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SWIFT.Enter
        With SWIFT
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Commits the SWIFT box on Enter or Tab. The trimmed code goes to BancheSedi for C_ContoBanca
    ''' and to both batch tables for Id_Distinta, then focus moves to NomeB. When IsNt is true for
    ''' the text, nothing is written.
    ''' </summary>
    Private Sub SWIFT_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SWIFT.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            eventArgs.Handled = True
            If Not IsNt(SWIFT.Text) Then
                sql = " UPDATE  BancheSedi SET Swift ='" & Replace(Trim$(SWIFT.Text), "'", "''") & "' WHERE IDConto=" & C_ContoBanca
                cn.Execute(sql)

                sql = "Update PagamentiDistintaDefinitiva  SET MIOSwift='" & Replace(Trim$(SWIFT.Text), "'", "''") & "'"
                sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
                cn.Execute(sql)
                sql = "Update FornitoriEmettiPagamenti  SET MIOSwift='" & Replace(Trim$(SWIFT.Text), "'", "''") & "'"
                sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
                cn.Execute(sql)
            End If
            NomeB.Focus()
        End If
    End Sub
    Private Sub NomeB_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NomeB.Enter
        With NomeB
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' The account name is saved only on the bank account row, not in the batch tables.
    ''' </summary>
    Private Sub NomeB_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NomeB.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            eventArgs.Handled = True
            If Not IsNt(NomeB.Text) Then
                sql = " UPDATE  BancheSedi SET NomeConto ='" & Replace(NomeB.Text, "'", "''") & "' WHERE IDConto=" & C_ContoBanca
                cn.Execute(sql)
            End If
            CCorr.Focus()
        End If
    End Sub
    Private Sub CCorr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CCorr.Enter
        With CCorr
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Commits the account number to BancheSedi as exactly 12 characters, then moves focus to
    ''' TextBox2.
    ''' </summary>
    Private Sub CCorr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CCorr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            eventArgs.Handled = True
            If Not IsNt(CCorr.Text) Then
                ' Stringa is a class-level field and is reset here so no earlier text is carried
                ' into the result.
                Stringa = ""
                Dim LunghStringa As Integer = Len(CCorr.Text)
                Dim C_Spazi As Integer
                ' Shorter values get leading spaces and longer ones are cut to their first 12
                ' characters. For example, "12345" gets 7 spaces in front, and a 15-character
                ' value keeps characters 1 to 12.
                If LunghStringa < 12 Then
                    C_Spazi = 12 - LunghStringa
                    For i = 1 To C_Spazi
                        Stringa = Stringa & " "
                    Next i
                    Stringa = Stringa & CCorr.Text
                Else
                    Stringa = Strings.Left(CCorr.Text, 12)
                End If
                sql = " UPDATE  BancheSedi SET ccorrente ='" & Replace(Stringa, "'", "''") & "' WHERE IDConto=" & C_ContoBanca
                cn.Execute(sql)
            End If
            TextBox2.Focus()
        End If
    End Sub
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        ' On Error Resume Next lets the handler go on when there is no current row and
        ' CurrentRow.Index fails.
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex()
        PosDgv1 = DataGrid1.CurrentRow.Index
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value) Then
            ' The cursor is set to AppStarting and straight back to Default, with no work in
            ' between.
            Cursor = System.Windows.Forms.Cursors.AppStarting
            Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Handles keys released on the grid. F12 resets the filter and the row heights. Z and X set or
    ''' clear Emetti for the whole batch and then call Ridimensiona and CalcolaTotale.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex()
        PosDgv1 = DataGrid1.CurrentRow.Index
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' Key code 123 is F12. It clears the column auto-filter and puts the row height back to 19.
        If KeyCode = 123 Then
            DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(DataGrid1)
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
            Exit Sub
        End If
        ' The position is read a second time after the F12 check, which exits before this point.
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex()
        PosDgv1 = DataGrid1.CurrentRow.Index
        If KeyCode = System.Windows.Forms.Keys.Z Then
            On Error Resume Next
            ' Every row of this batch is marked for issue. FornitoriPreparaPagamenti is left
            ' unchanged, unlike the single-row click.
            sql = "update FornitoriEmettiPagamenti set emetti = 1 where numerodistinta = " & Id_Distinta
            EseguiSqlComm(sql)
            On Error Resume Next
            Call Ridimensiona()
            On Error Resume Next
            CalcolaTotale()
        End If
        If KeyCode = System.Windows.Forms.Keys.X Then
            On Error Resume Next
            ' This has the same scope as the Z key: it clears Emetti on every row of this batch.
            sql = "update FornitoriEmettiPagamenti set emetti = 0 where numerodistinta = " & Id_Distinta
            EseguiSqlComm(sql)
            On Error Resume Next
            Call Ridimensiona()
            CalcolaTotale()
        End If
    End Sub
    ''' <summary>
    ''' A click on CCorrente, Iban, Sportello, SWIFT, Banca, Intestatario or NumeroFattura starts
    ''' editing with the whole cell text selected, because BeginEdit is passed True. A click on
    ''' Emetti writes the value from ControllaCheckCell for that single row.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(sender As System.Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        Dim NomeCampo As String
        NomeCampo = DataGrid1.Columns(e.ColumnIndex).Name
        sql = sql & vbCrLf & ", FornitoriEmettiPagamenti.CCorrente"
        sql = sql & vbCrLf & ", FornitoriEmettiPagamenti.Iban"
        sql = sql & vbCrLf & ", FornitoriEmettiPagamenti.SWIFT"
        sql = sql & vbCrLf & ", FornitoriEmettiPagamenti.Banca"
        sql = sql & vbCrLf & ", FornitoriEmettiPagamenti.Intestatario"
        sql = sql & vbCrLf & ", FornitoriEmettiPagamenti.NumeroFattura"
        ' These column names must match exactly, but Emetti is matched in any letter case.
        If NomeCampo = "CCorrente" Or NomeCampo = "Iban" Or NomeCampo = "Sportello" Then
            DataGrid1.BeginEdit(True)
        ElseIf NomeCampo = "SWIFT" Or NomeCampo = "Banca" Or NomeCampo = "Intestatario" Then
            DataGrid1.BeginEdit(True)
        ElseIf NomeCampo = "NumeroFattura" Then
            DataGrid1.BeginEdit(True)
        ElseIf LCase(NomeCampo) = "emetti" Then
            Dim ValoreCella As Integer = ControllaCheckCell(DataGrid1, e.ColumnIndex)
            ' A negative result from ControllaCheckCell is stored as 1; for example, -1 becomes 1,
            ' while 0 and 1 pass through unchanged.
            If ValoreCella < 0 Then ValoreCella = 1
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex()
            PosDgv1 = DataGrid1.CurrentRow.Index
            ' The flag goes to the FornitoriEmettiPagamenti row found by idautonumber and to the
            ' FornitoriPreparaPagamenti row found by IdScadenziario, both read from the current
            ' row. Unlike the Z and X keys, this path does not call CalcolaTotale.
            sql = "update FornitoriEmettiPagamenti set Emetti= " & ValoreCella
            sql = sql & vbCrLf & " where  idautonumber=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idautonumber").Value
            cn.Execute(sql)
            sql = "update FornitoriPreparaPagamenti set Emetti= " & ValoreCella
            sql = sql & vbCrLf & " where  IdScadenziario=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdScadenziario").Value
            cn.Execute(sql)
            On Error Resume Next
            Call Ridimensiona()
        End If
    End Sub
    ''' <summary>
    ''' Setting ThrowException to False stops the grid from raising the data error, so a bad cell
    ''' value does not end in an exception.
    ''' </summary>
    Private Sub DataGrid1_DataError(sender As System.Object, e As DataGridViewDataErrorEventArgs) Handles DataGrid1.DataError
        Dim messaggio As String
        messaggio = e.ToString
        e.ThrowException = False
        Exit Sub
    End Sub
    ''' <summary>
    ''' Before a cell edit starts, records the view position, copies the current row index into
    ''' C_rig and keeps the cell's value in SalvaValore.
    ''' </summary>
    Private Sub DataGrid1_CellBeginEdit(sender As System.Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid1.CellBeginEdit
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex()
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex()
        PosDgv1 = DataGrid1.CurrentRow.Index
        C_rig = PosDgv1
        ' A row with no idautonumber (IsNt true) leaves SalvaValore unchanged. The edit still goes
        ' ahead, because e.Cancel is never set.
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idautonumber").Value) Then Exit Sub
        Dim NomeCampo As String
        NomeCampo = DataGrid1.Columns(e.ColumnIndex).Name
        On Error Resume Next
        ' The value is read by column name from row PosDgv1, which is the current row.
        SalvaValore = DataGrid1.Rows(PosDgv1).Cells(NomeCampo).Value
    End Sub
End Class
