' Handles editing of supplier rows in the DataGrid3 grid and writes each committed change back to
' the database. CellClick and CellBeginEdit record the shared state the other handlers read: the
' row index in PosDgv3, the first visible row in PosStart3, the column name in NomeCellaAnagr, the
' value before editing in SalvaValore and the row's idContatto in C_ContattoAnagr. Picking a value
' in the CStato combo box stores the contact's new IdStato, recomputes the Sepa flag in
' FornitoriEmettiPagamenti and PagamentiDistintaDefinitiva, and shows the matching description in
' the Stato cell. CellEndEdit trims and cuts the edited text by column, then saves it to Contatti
' and to the supplier's rows in both payment tables for Id_Distinta. An edited Iban also carries
' the related bank fields with it.
Partial Class PagamentiEmissione2
    Inherits System.Windows.Forms.Form

    Private Sub ComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Records the current cell's position as text in ApriDbSede.Stringa, for example "Row: 3,
        ' Column: 5".
        ApriDbSede.Stringa = String.Format("Row: {0}, Column: {1}", DataGrid3.CurrentCell.RowIndex, DataGrid3.CurrentCell.ColumnIndex)

        On Error Resume Next
        ' If sender cannot be converted to a ComboBox, the assignment fails under Resume Next and
        ' Cb stays Nothing, so the next check exits.
        Dim Cb As ComboBox = sender

        If Cb Is Nothing Then Exit Sub

        'Controllo
        On Error Resume Next
        Dim X1 As Integer
        X1 = DataGrid3.CurrentRow.Index


        If Not DataGrid3.Columns.Item("CStato") Is Nothing Then
            If Not Cb Is Nothing And Not Cb.SelectedValue.ToString Is Nothing Then

                ' The Like pattern has no wildcards, so it acts as an exact match on the type
                ' name: a value that is the bound DataRowView item itself is rejected, and only a
                ' real key value goes on to the update.
                If Not Cb.SelectedValue.ToString Like "System.Data.DataRowView" Then

                    ' Runs only when NomeCellaAnagr, as last set by CellClick or CellBeginEdit,
                    ' names the CStato combo column.
                    If NomeCellaAnagr = "CStato" Then
                        C_Stato = Cb.SelectedValue.ToString

                        ' Stops without any database work when IsNt reports the selected state id
                        ' as empty.
                        If IsNt(C_Stato) Then Exit Sub

                        ' The database writes need the contact id captured when the cell was
                        ' clicked or edited. Without it, only the displayed description is
                        ' refreshed.
                        If Not IsNt(C_ContattoAnagr) Then
                            ' From here an error jumps to errori, whose Resume Next goes on with
                            ' the statement after the failing one, so one failed update does not
                            ' stop the later ones.
                            On Error GoTo errori

                            sql = "Update Contatti Set IdStato = " & C_Stato & " where IDContatto = " & C_ContattoAnagr
                            cn.Execute(sql)


                            ' Sepa is recomputed in two passes for each table. First it is set to
                            ' 1 on the supplier's rows with IdValuta 1001 whose own IdStato has
                            ' Sepa = 1 in Stati. Then it is set to 0 on every other row of that
                            ' supplier. Example: a row with a NULL IdValuta ends at 0 even if its
                            ' state is flagged in Stati.
                            sql = "update FornitoriEmettiPagamenti   set Sepa = 1"
                            sql = sql & vbCrLf & "Where IdValuta = 1001  "
                            sql = sql & vbCrLf & "And  IdFornitore = " & C_ContattoAnagr
                            sql = sql & vbCrLf & "AND EXIsts (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriEmettiPagamenti.IdStato)  "
                            cn.Execute(sql)

                            sql = "update FornitoriEmettiPagamenti   set Sepa = 0"
                            sql = sql & vbCrLf & "Where IdFornitore = " & C_ContattoAnagr
                            sql = sql & vbCrLf & "And (NOT EXISTS (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriEmettiPagamenti.IdStato)  "
                            sql = sql & vbCrLf & "OR IdValuta IS NULL OR NOT IdValuta = 1001 ) "
                            cn.Execute(sql)

                            ' The same two passes for PagamentiDistintaDefinitiva, across all the
                            ' supplier's rows whatever their NumeroDistinta.
                            sql = "update PagamentiDistintaDefinitiva   set Sepa = 1"
                            sql = sql & vbCrLf & "Where IdValuta = 1001  "
                            sql = sql & vbCrLf & "And  IdFornitore = " & C_ContattoAnagr
                            sql = sql & vbCrLf & "AND EXIsts (Select idStato From Stati where Sepa = 1 and IdStato=PagamentiDistintaDefinitiva.IdStato)  "
                            cn.Execute(sql)

                            sql = "update PagamentiDistintaDefinitiva   set Sepa = 0"
                            sql = sql & vbCrLf & "Where IdFornitore = " & C_ContattoAnagr
                            sql = sql & vbCrLf & "And (NOT EXISTS (Select idStato From Stati where Sepa = 1 and IdStato=PagamentiDistintaDefinitiva.IdStato)  "
                            sql = sql & vbCrLf & "OR IdValuta IS NULL OR NOT IdValuta = 1001 ) "
                            cn.Execute(sql)

                        End If


                        ' Looks up the description of the chosen state so the visible Stato cell
                        ' of row PosDgv3 matches the new IdStato.
                        sql = "Select DescStato from Stati where IdStato = " & C_Stato
                        Dim r As ADODB.Recordset = rrcd0
                        OpenRSet(rrcd0, sql, cn, True)
                        If r.EOF = False Then
                            Dim SetDescStato As String
                            SetDescStato = r.Fields(0).Value
                            DataGrid3.Rows(PosDgv3).Cells("Stato").Value = SetDescStato
                        End If
                        r.Close()
                        r = Nothing

                        ' Clears the shared state and contact ids once they have been applied, so
                        ' they are not carried into the next selection.
                        C_Stato = 0
                        C_ContattoAnagr = 0
                        RidimensionaAnagr()

                    End If

                End If
            End If
        End If

        On Error Resume Next
        Exit Sub

errori:
        Resume Next

    End Sub

    Private Sub DataGrid3_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid3.CellClick
        ' Records where the click happened for the other handlers. PosDgv3 is the row later
        ' written to and read back, and PosStart3 is the first visible row.
        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = 0
        PosDgv3 = DataGrid3.CurrentRow.Index
        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = DataGrid3.CurrentRow.Index
        ' A click on the row header has a negative ColumnIndex and no column name to record, so it
        ' stops here.
        If IsDBNull(e.ColumnIndex) Or e.ColumnIndex < 0 Then Exit Sub
        NomeCellaAnagr = DataGrid3.Columns(e.ColumnIndex).Name


        On Error Resume Next

        ' SalvaValore keeps the value from before editing, so CellEndEdit can put it back when a
        ' change is not saved.
        SalvaValore = DataGrid3.Rows(PosDgv3).Cells(NomeCellaAnagr).Value
        ' This row's idContatto is the contact that ComboBox_SelectionChangeCommitted updates.
        C_ContattoAnagr = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("idContatto").Value


        ' Clicking the Stato text column shows the CStato combo column used to pick a new state.
        ' Ending an edit on CStato hides it again.
        If NomeCellaAnagr = "Stato" Then
            DataGrid3.Columns("CStato").Visible = True

        End If

    End Sub


    Private Sub DataGrid3_CellMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid3.CellMouseClick

        On Error Resume Next
        If DataGrid3 Is Nothing Then Exit Sub
        If IsNt(DataGrid3.Rows.Count) Then Exit Sub


        Dim Permesso As String

        ' For the row header e.ColumnIndex is -1, so this lookup fails, Resume Next leaves
        ' Permesso empty, and neither name below matches.
        Permesso = DataGrid3.Columns(e.ColumnIndex).Name

        ' Only CCorrente and Sportello cells enter edit mode on a single click. BeginEdit(True)
        ' selects the whole cell text.
        If Permesso = "CCorrente" Then
            DataGrid3.BeginEdit(True)
        ElseIf Permesso = "Sportello" Then
            DataGrid3.BeginEdit(True)
        End If




    End Sub

    ''' <summary>
    ''' Repeats the CellClick bookkeeping, so the saved row, column, old value and contact id are
    ''' set however editing starts.
    ''' </summary>
    Private Sub DataGrid3_CellBeginEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrid3.CellBeginEdit
        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = 0
        PosDgv3 = DataGrid3.CurrentRow.Index
        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = DataGrid3.CurrentRow.Index

        NomeCellaAnagr = DataGrid3.Columns(e.ColumnIndex).Name


        On Error Resume Next

        SalvaValore = DataGrid3.Rows(PosDgv3).Cells(NomeCellaAnagr).Value
        C_ContattoAnagr = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("idContatto").Value


        If NomeCellaAnagr = "Stato" Then
            DataGrid3.Columns("CStato").Visible = True

        End If

    End Sub

    Private Sub DataGrid3_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid3.CellEndEdit
        If DataGrid3 Is Nothing Then Exit Sub
        If IsNt(DataGrid3.Rows.Count) Then Exit Sub
        ' Rows with no idContatto cannot be saved, so ending an edit on them does no database
        ' work.
        If IsNt(DataGrid3.Rows(PosDgv3).Cells("idContatto").Value) Then Exit Sub

        Dim C_Comune As Double

        C_Comune = DataGrid3.Rows(PosDgv3).Cells("idContatto").Value

        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = DataGrid3.CurrentRow.Index

        ' C_Comune is read again after PosDgv3 is refreshed from the current row, so the id that
        ' is saved belongs to the current row.
        C_Comune = DataGrid3.Rows(PosDgv3).Cells("idContatto").Value

        NomeCellaAnagr = DataGrid3.Columns(e.ColumnIndex).Name


        ' Ending an edit on the CStato combo column only hides it again. The state change itself
        ' is saved in ComboBox_SelectionChangeCommitted.
        If NomeCellaAnagr = "CStato" Then
            C_Stato = 0
            DataGrid3.Columns("CStato").Visible = False
            RidimensionaAnagr()
            SalvaValore = ""
            Exit Sub
        End If

        ' Without a contact id, the typed text is replaced by the value saved when editing began.
        If IsNt(C_Comune) Then
            DataGrid3.Rows(PosDgv3).Cells(NomeCellaAnagr).Value = SalvaValore
            Exit Sub
        End If

        If IsNt(C_Comune) Then
            DataGrid3.Rows(PosDgv3).Cells(NomeCellaAnagr).Value = SalvaValore
            Exit Sub
        End If

        ' The Stato, Branch, Badge, Chiuso and I_Proj columns are not written back from here.
        If NomeCellaAnagr = "Stato" Then
            Exit Sub
        End If

        If NomeCellaAnagr = "Branch" Then
            Exit Sub
        End If


        If NomeCellaAnagr = "Badge" Then
            Exit Sub
        End If


        If NomeCellaAnagr = "Chiuso" Or NomeCellaAnagr = "I_Proj" Then
            Exit Sub
        End If

        Dim Cl As Integer
        Dim S As String, S1 As String

        Cl = e.ColumnIndex

        ' S1 starts empty so a DBNull cell becomes an empty string. Leading and trailing spaces
        ' and CR/LF pairs are removed before any column rule applies.
        S1 = ""
        If Not IsDBNull(DataGrid3.Rows(PosDgv3).Cells(NomeCellaAnagr).Value) Then
            S1 = DataGrid3.Rows(PosDgv3).Cells(NomeCellaAnagr).Value
        End If
        S1 = Trim(S1)
        S1 = Replace(S1, vbCrLf, "")

        ' An Iban is saved only when VerificaIban(S1) returns True. The shared P_Cin, P_Abi, P_Cab
        ' and P_CCorr values are then written beside it: Cin every time, and Abi, Cab and
        ' Ccorrente only when IsNt reports them non-empty.
        If NomeCellaAnagr = "Iban" Then

            ' errori2 resumes after any failing statement, so if one table cannot be updated the
            ' remaining ones are still attempted.
            On Error GoTo errori2

            Dim rs As ADODB.Recordset
            If VerificaIban(S1) Then

                rs = rrcd1
                C_IBAN = S1

                sql = "Select * from Contatti"
                sql = sql & vbCrLf & " where  IdContatto=" & C_Comune
                ' The keyset cursor with pessimistic locking lets the row be changed through its
                ' fields and written back with Update.
                rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                rs.Fields("Iban").Value = C_IBAN
                rs.Fields("CIn").Value = P_Cin
                If Not IsNt(P_Abi) Then rs.Fields("Abi").Value = P_Abi
                If Not IsNt(P_Cab) Then rs.Fields("Cab").Value = P_Cab
                If Not IsNt(P_CCorr) Then rs.Fields("Ccorrente").Value = P_CCorr


                rs.Update()
                rs.Close()


                ' The recordset changes only its current row, the first one returned for this
                ' supplier and Id_Distinta. The FornitoriEmettiPagamenti statements below change
                ' every matching row.
                sql = "Select * from PagamentiDistintaDefinitiva"
                sql = sql & vbCrLf & " where  IdFornitore=" & C_Comune
                sql = sql & vbCrLf & " And NumeroDistinta=" & Id_Distinta

                rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                rs.Fields("Iban").Value = C_IBAN
                rs.Fields("CIn").Value = P_Cin
                If Not IsNt(P_Abi) Then rs.Fields("Abi").Value = P_Abi
                If Not IsNt(P_Cab) Then rs.Fields("Cab").Value = P_Cab
                If Not IsNt(P_CCorr) Then rs.Fields("Ccorrente").Value = P_CCorr


                rs.Update()
                rs.Close()


                ' Single quotes inside text values are doubled, so O'X is written as 'O''X'.
                ' C_Comune and Id_Distinta are appended without quotes.
                sql = "UPDATE FornitoriEmettiPagamenti Set Iban='" & Replace(C_IBAN, "'", "''") & "'"
                sql = sql & vbCrLf & " where  idFornitore=" & C_Comune
                sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                cn.Execute(sql)


                sql = "UPDATE FornitoriEmettiPagamenti Set Cin='" & Replace(P_Cin, "'", "''") & "'"
                sql = sql & vbCrLf & " where  idFornitore=" & C_Comune
                sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                cn.Execute(sql)

                If Not IsNt(P_Abi) Then
                    sql = "UPDATE FornitoriEmettiPagamenti Set Abi='" & Replace(P_Abi, "'", "''") & "'"
                    sql = sql & vbCrLf & " where  idFornitore=" & C_Comune
                    sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                    cn.Execute(sql)
                End If


                If Not IsNt(P_Cab) Then
                    sql = "UPDATE FornitoriEmettiPagamenti Set Cab='" & Replace(P_Cab, "'", "''") & "'"
                    sql = sql & vbCrLf & " where  idFornitore=" & C_Comune
                    sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                    cn.Execute(sql)
                End If


                If Not IsNt(P_CCorr) Then
                    sql = "UPDATE FornitoriEmettiPagamenti Set Ccorrente='" & Replace(P_CCorr, "'", "''") & "'"
                    sql = sql & vbCrLf & " where  idFornitore=" & C_Comune
                    sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                    cn.Execute(sql)
                End If

                rs = Nothing

            Else
                ' A failed IBAN check puts the old cell value back only when Errore is set.
                ' Otherwise the typed text stays in the grid without being saved.
                If Errore Then
                    DataGrid3.Rows(PosDgv3).Cells(NomeCellaAnagr).Value = SalvaValore
                    SalvaValore = ""
                    Exit Sub
                End If
            End If

            ' The Iban branch ends here and never reaches the general per-column save below.
            RidimensionaAnagr()
            SalvaValore = ""
            Exit Sub
        End If

        Dim NumTel As Double

        ' The numeric round trip is skipped for text starting with zero, e.g. "01234" stays. ABI and
        ' CAB are then passed to FormatStrLZero with width 5 and "0".
        If IsNumeric(S1) AndAlso Microsoft.VisualBasic.Left(S1, 1) <> "0" Then
            ' Round-tripping through a Double gives the plain numeric form, for example "+123"
            ' becomes "123".
            NumTel = S1
            S1 = NumTel
        End If

        ' Each branch cuts the text to the column's width; for example, a 60-character NomeSocietà
        ' keeps its first 50. S stays empty for any column not listed, so an empty string is saved
        ' for it.
        S = ""
        If NomeCellaAnagr = "NomeSocietà" Then
            S = Trim(Microsoft.VisualBasic.Left(S1, 50))
        End If
        If NomeCellaAnagr = "Indirizzo" Then
            S = Trim(Microsoft.VisualBasic.Left(S1, 255))
        End If
        If NomeCellaAnagr = "Città" Then
            S = Trim(Microsoft.VisualBasic.Left(S1, 50))
        End If
        If NomeCellaAnagr = "StatoOProvincia" Then
            S = Trim(Microsoft.VisualBasic.Left(S1, 20))
        End If

        If NomeCellaAnagr = "CAP" Then
            S = FillL(Microsoft.VisualBasic.Left(S1, 5), 5)
        End If
        If NomeCellaAnagr = "Codicefiscale" Then
            S = Trim(Microsoft.VisualBasic.Left(S1, 16))
        End If
        If NomeCellaAnagr = "PartitaIva" Then
            S = Trim(Microsoft.VisualBasic.Left(S1, 13))
        End If
        If NomeCellaAnagr = "ABI" Then
            S = FormatStrLZero(Microsoft.VisualBasic.Left(S1, 5), 5, "0")
        End If
        If NomeCellaAnagr = "CAB" Then
            S = FormatStrLZero(Microsoft.VisualBasic.Left(S1, 5), 5, "0")
        End If
        If NomeCellaAnagr = "CCORRENTE" Then
            S = Trim(S1)
        End If
        If NomeCellaAnagr = "CIN" Then
            S = Trim(Microsoft.VisualBasic.Left(S1, 3))
        End If
        If NomeCellaAnagr = "Iban" Then
            S = Trim(Microsoft.VisualBasic.Left(S1, 50))
        End If
        If NomeCellaAnagr = "Swift" Then
            S = Trim(Microsoft.VisualBasic.Left(S1, 50))
        End If
        If NomeCellaAnagr = "Bic" Then
            S = Trim(Microsoft.VisualBasic.Left(S1, 12))
        End If
        If NomeCellaAnagr = "Banca" Then
            S = Trim(Microsoft.VisualBasic.Left(S1, 100))
        End If

        If NomeCellaAnagr = "Sportello" Then
            S = Trim(Microsoft.VisualBasic.Left(S1, 100))
        End If

        If NomeCellaAnagr = "Intestatario" Then
            S = Trim(Microsoft.VisualBasic.Left(S1, 50))
        End If
        S = Trim(S)
        S = Replace(S, vbCrLf, "")

        On Error GoTo errori2

        Dim rs2 As ADODB.Recordset

        rs2 = rrcd1

        ' The field is selected by its grid column name, so each column that reaches this point
        ' needs a field of the same name in Contatti, FornitoriEmettiPagamenti and
        ' PagamentiDistintaDefinitiva.
        sql = "Select  " & NomeCellaAnagr & " from Contatti"
        sql = sql & vbCrLf & "where IdContatto = " & C_Comune
        rs2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If IsDBNull(S) Then
            S = ""
        End If
        rs2.Fields(0).Value = S
        rs2.Update()

        rs2.Close()

        ' The Contatti write goes through the recordset. Both payment-table updates change every
        ' row of the supplier in the current Id_Distinta.
        sql = "UPDATE FornitoriEmettiPagamenti Set " & NomeCellaAnagr & "='" & Replace(S, "'", "''") & "'"
        sql = sql & vbCrLf & " where  idFornitore=" & C_Comune
        sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
        cn.Execute(sql)

        sql = "UPDATE  PagamentiDistintaDefinitiva" & vbTab & "  Set " & NomeCellaAnagr & "='" & Replace(S, "'", "''") & "'"
        sql = sql & vbCrLf & " where  idFornitore=" & C_Comune
        sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
        cn.Execute(sql)

        rs2 = Nothing

        C_Comune = 0
        S = ""
        ' The saved position is refreshed from the current row before RidimensionaAnagr runs, and
        ' the shared values are cleared so the next edit starts fresh.
        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = 0
        PosDgv3 = DataGrid3.CurrentRow.Index
        RidimensionaAnagr()
        C_Comune = 0
        S = ""
        SalvaValore = ""
        Exit Sub

errori2:
        Resume Next

    End Sub

    Private Sub DataGrid3_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid3.DataError

        Dim DescErrore As String

        DescErrore = e.ToString

        ' Cell values that fail formatting or parsing are absorbed here instead of raising an
        ' exception.
        e.ThrowException = False


        Exit Sub

    End Sub

    ''' <summary>
    ''' Checks that both text boxes have content, TextBox2 first, showing the S_WrongData message
    ''' and focusing the first empty one. Nothing else happens when both are filled.
    ''' </summary>
    Private Sub TabControl1_Click(sender As Object, e As System.EventArgs) Handles TabControl1.Click
        If IsNt(TextBox2.Text) Then
            MsgBox(S_WrongData())
            TextBox2.Focus()
            Exit Sub
        End If

        If IsNt(TextBox1.Text) Then
            MsgBox(S_WrongData())
            TextBox1.Focus()
            Exit Sub
        End If


    End Sub

End Class
