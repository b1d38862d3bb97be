' Drives the grid BP24_DGBustaPaga on the form. It colours and locks the grid's columns, starts
' editing on a single click for some columns, and writes each finished edit back to the
' per-machine table TempLggBusta plus NomePc through the ADO connection cn. CellBeginEdit keeps
' the old cell value in BP24_SalvaValore, and CellEndEdit puts it back when the new value is null
' or empty, so the two run as a pair for each edit. After a saved edit, BP24BAggiornaBLines,
' BP24Ridimensiona and BP24Calcola_balance refresh the budget lines, the layout and the balance.
' Double-clicking a row loads it into the budget line and creditor controls instead of editing it
' in the grid.
Imports ADODB
Imports System.Math
Imports System.Management
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

#Region "Maschera Personale DiBusta Personale"

    ''' <summary>
    ''' Light yellow marks columns the user cannot type into, and white marks the editable ones: 8,
    ''' 10 and 11, and 16 to 18. The indexes are fixed positions, so adding or reordering query
    ''' columns changes which ones open. Under On Error Resume Next, an index past ColumnCount
    ''' raises an error that is skipped, so a narrower grid is formatted only as far as its columns
    ''' go.
    ''' </summary>
    Private Sub BP24FormattaDatagrid()
        On Error Resume Next

        With BP24_DGBustaPaga
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.LightYellow
            Next
            'AscDgv 8 Descrizioni Update
            For i = 8 To 8
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            'Asc.Dgv. 10 Dare Avere Update
            For i = 10 To 11
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            'Asc Dgv 16 Pid Updates
            For i = 16 To 18
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
        End With

        ' The whole grid is made editable first, then each column range is locked or opened in
        ' turn. Columns 19 and 20 are set by neither loop and keep the grid-wide setting, and
        ' every column from 21 on is locked.
        BP24_DGBustaPaga.ReadOnly = False
        With BP24_DGBustaPaga
            For i = 0 To 1
                .Columns(i).ReadOnly = True
            Next

            For i = 2 To 7
                .Columns(i).ReadOnly = True
            Next
            'Attivo Solo descrizione BK Text
            For i = 8 To 8
                .Columns(i).ReadOnly = False
            Next
            For i = 9 To 9
                .Columns(i).ReadOnly = True
            Next

            For i = 10 To 11 'Attivi Imp dare e Avere
                .Columns(i).ReadOnly = False
            Next
            'Per ora lasciamo bloccate quantita e costo orario
            For i = 12 To 15
                .Columns(i).ReadOnly = True
            Next
            'Attive NrRes e Razionale e Pid
            For i = 16 To 18
                .Columns(i).ReadOnly = False
            Next
            For i = 21 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next
        End With
    End Sub

    ''' <summary>
    ''' A single click on Ref_Nr, Dare, Avere, NrRes, Quantita or NrPr starts editing at once,
    ''' without waiting for a second click. A click on Definito lays the grid out again. Description
    ''' matches none of the later checks, so a click there does nothing extra.
    ''' </summary>
    Private Sub BP24_DGBustaPaga_CellMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles BP24_DGBustaPaga.CellMouseClick
        On Error Resume Next
        Dim Psql As String

        If BP24_DGBustaPaga Is Nothing Then Exit Sub
        If IsNt(BP24_DGBustaPaga.Rows.Count) Then Exit Sub
        Psql = BP24_DGBustaPaga.Columns(e.ColumnIndex).Name
        If Psql = "Description" Then
        Else
            If Psql = "Ref_Nr" Then
                BP24_DGBustaPaga.BeginEdit(True)
                Exit Sub
            End If
        End If
        If Psql = "Dare" Then
            sql = sql + vbCrLf & " , B.ImportoDepositi AS Dare"
            BP24_DGBustaPaga.BeginEdit(True)
            Exit Sub
        End If
        If Psql = "Avere" Then

            sql = sql + vbCrLf & " , B.ImportoPrelievi AS Avere"
            BP24_DGBustaPaga.BeginEdit(True)
            Exit Sub
        End If
        If Psql = "NrRes" Then BP24_DGBustaPaga.BeginEdit(True) : Exit Sub
        If Psql = "Quantita" Then BP24_DGBustaPaga.BeginEdit(True) : Exit Sub
        If Psql = "NrPr" Then BP24_DGBustaPaga.BeginEdit(True) : Exit Sub


        If Psql = "Definito" Then
            On Error Resume Next
            BP24Ridimensiona()
        End If
    End Sub

    ''' <summary>
    ''' Only rows whose Ordine is 1 or 9 are accepted, and a row with no idTransazione is ignored.
    ''' An Ordine 9 row also ticks BP24CheckFC and fills the description and the creditor. The
    ''' creditor's text is read from contatti as NomeSocietà plus Badge.
    ''' </summary>
    Private Sub BP24_DGBustaPaga_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles BP24_DGBustaPaga.DoubleClick


        ' Keeps the current row and the first visible row in the shared fields BP24PosDgv1 and
        ' BP24PosStart1. BP24_Riga is reset first, so a rejected row leaves no earlier id behind.
        BP24PosDgv1 = 0
        BP24PosDgv1 = BP24_DGBustaPaga.CurrentRow.Index
        BP24PosStart1 = BP24_DGBustaPaga.FirstDisplayedScrollingRowIndex
        BP24PosDgv1 = BP24_DGBustaPaga.CurrentRow.Index
        BP24_Riga = 0

        If Not BP24_DGBustaPaga.Rows(BP24_DGBustaPaga.CurrentRow.Index).Cells("Ordine").Value = 1 And Not BP24_DGBustaPaga.Rows(BP24_DGBustaPaga.CurrentRow.Index).Cells("Ordine").Value = 9 Then
            MsgBox("Si possono modificare solo le Budget Lines dell'emolumento e le righe non standard !!!")
            Exit Sub
        Else
            If IsNt(BP24_DGBustaPaga.Rows(BP24_DGBustaPaga.CurrentRow.Index).Cells("idTransazione").Value) Then Exit Sub
            BP24CheckFC.CheckState = CheckState.Unchecked

            If BP24_DGBustaPaga.Rows(BP24_DGBustaPaga.CurrentRow.Index).Cells("Ordine").Value = 9 Then
                BP24CheckFC.CheckState = CheckState.Checked
                BP24Descrizione.Text = BP24_DGBustaPaga.Rows(BP24_DGBustaPaga.CurrentRow.Index).Cells("Description").Value
                BP24_Creditore = BP24_DGBustaPaga.Rows(BP24_DGBustaPaga.CurrentRow.Index).Cells("idContatto").Value
                BP24_DcCreditore.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", BP24_Creditore)
            End If
            ' BP24_Riga holds the idTransazione of the row being changed through the controls, and
            ' is set only after the row has passed both checks.
            BP24_Riga = BP24_DGBustaPaga.Rows(BP24_DGBustaPaga.CurrentRow.Index).Cells("idTransazione").Value
            'Attiva BugetLine Originale default
            BP24CaricaDcBitem()
            ' The combo list is filled by BP24CaricaDcBitem before its text is set. The row's own
            ' account, shown as Nomeconto plus ContoReport, is then the default budget line, and
            ' the combo takes the focus.
            PD_Conto = BP24_DGBustaPaga.Rows(BP24_DGBustaPaga.CurrentRow.Index).Cells("idConto").Value
            BP24DCBItem.Text = CaricaValore("Conti", "Nomeconto+' ' +ContoReport", "IdConto", PD_Conto)
            BP24DCBItem.Focus()
        End If

    End Sub


    ''' <summary>
    ''' Runs before CellEndEdit for the same cell. It saves the value shown before the edit in
    ''' BP24_SalvaValore, which CellEndEdit writes back if the user leaves the cell null or empty. A
    ''' row without idTransazione keeps no saved value.
    ''' </summary>
    Private Sub BP24_DGBustaPaga_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Handles BP24_DGBustaPaga.CellBeginEdit

        Dim Psql As String
        BP24PosStart1 = BP24_DGBustaPaga.FirstDisplayedScrollingRowIndex
        BP24PosDgv1 = 0
        BP24PosDgv1 = BP24_DGBustaPaga.CurrentRow.Index
        BP24PosStart1 = BP24_DGBustaPaga.FirstDisplayedScrollingRowIndex
        BP24PosDgv1 = BP24_DGBustaPaga.CurrentRow.Index

        If IsNt(BP24_DGBustaPaga.Rows(BP24_DGBustaPaga.CurrentRow.Index).Cells("idTransazione").Value) Then Exit Sub
        Psql = BP24_DGBustaPaga.Columns(e.ColumnIndex).Name
        On Error Resume Next
        BP24_SalvaValore = BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells(Psql).Value
    End Sub


    ''' <summary>
    ''' Saves one edited cell to TempLggBusta plus NomePc, choosing the target field by the column
    ''' name. A column other than Description, Ref_Nr, Dare, Avere, NrRes, Quantita or NrPr leaves
    ''' at once without saving.
    ''' </summary>
    Private Sub BP24_DGBustaPaga_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles BP24_DGBustaPaga.CellEndEdit

        Dim Psql As String
        Dim newStringValue As String
        Dim newDecimalValue As Decimal
        Dim Colonna As Integer


        If BP24_DGBustaPaga Is Nothing Then Exit Sub
        If IsNt(BP24_DGBustaPaga.Rows.Count) Then Exit Sub

        If IsNt(BP24_DGBustaPaga.Rows(BP24_DGBustaPaga.CurrentRow.Index).Cells("idTransazione").Value) Then Exit Sub

        BP24PosDgv1 = BP24_DGBustaPaga.CurrentRow.Index
        Psql = BP24_DGBustaPaga.Columns(e.ColumnIndex).Name


        Colonna = e.ColumnIndex
        If Psql = "Description" Then
        Else
            If Psql = "Ref_Nr" Then
            Else
                If Psql = "Dare" Then
                    sql = sql + vbCrLf & " , B.ImportoDepositi AS Dare"
                Else
                    If Psql = "Avere" Then
                        sql = sql + vbCrLf & " , B.ImportoPrelievi AS Avere"
                    Else
                        If Psql = "NrRes" Then
                        Else
                            If Psql = "Quantita" Then

                            Else
                                If Psql = "NrPr" Then
                                Else
                                    If Psql Like "Description" Then
                                    Else
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Quantita may change only on rows whose Ordine is 10, 1 or 2. On any other row the cell
        ' is set back to 0 and nothing is written. An empty quantity is stored as 1; otherwise the
        ' typed value goes to the field through a one-row recordset.
        If Psql = "Quantita" Then
            Dim value As String
            value = BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells(Psql).Value
            If Not BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells("Ordine").Value = 10 And Not BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells("Ordine").Value = 1 And Not BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells("Ordine").Value = 2 Then
                BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells(Psql).Value = 0
                BP24_SalvaValore = ""
                Exit Sub
            End If
            If IsNt(value) Then
                Sql = " Update TempLggBusta" + NomePc + " SET " + Psql + " = 1"
                ' Val takes the leading number of idTransazione, so "12" gives 12 and a
                ' non-numeric id gives 0.
                Sql = Sql + vbCrLf & " where  idTransazione=" & Val(BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells("idTransazione").Value)
                cn.Execute(Sql)
                BP24_SalvaValore = ""
            Else
                'Modifica valore in elaborazione
                With rrcd1
                    Sql = "Select  " & Psql & " from TempLggBusta" + NomePc & ""
                    Sql = Sql + vbCrLf & " where  idTransazione=" & Val(BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells("idTransazione").Value)
                    ' The keyset cursor with pessimistic locking holds the selected row while
                    ' Fields(0) is set and Update sends it, and Close releases it. The select
                    ' names a single field, so Fields(0) is that field.
                    .Open(Sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    .Fields(0).Value = BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells(Psql).Value
                    .Update()
                    .Close()
                End With
            End If

        End If

        ' A DBNull cell gets back the value saved by CellBeginEdit and leaves without writing or
        ' refreshing.
        If IsDBNull(BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells(Psql).Value) Then
            BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells(Psql).Value = BP24_SalvaValore
            BP24_SalvaValore = ""
            Exit Sub
        Else
            newStringValue = ""
            newStringValue = BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells(Psql).Value
            ' Numeric text, except in Ref_Nr and NrPr, goes through Decimal and back to a string, so "007" is stored as "7".
            If IsNumeric(newStringValue) And Not Psql = "Ref_Nr" And Not Psql = "NrPr" Then newDecimalValue = CDec(newStringValue) : newStringValue = newDecimalValue

            If IsDBNull(newStringValue) Then
                BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells(Psql).Value = BP24_SalvaValore
                BP24_SalvaValore = ""
                Exit Sub
            End If


            ' Empty text is refused, and the old value restored, for every column except Dare and
            ' Avere, where empty text is written to the amount field as it is.
            If Not Psql = "Dare" And Not Psql = "Avere" Then
                If IsNt(newStringValue) Then
                    BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells(Psql).Value = BP24_SalvaValore
                    BP24_SalvaValore = ""
                    Exit Sub
                End If
            End If

            ' Dare is stored in ImportoDepositi and Avere in ImportoPrelievi. The appended sql
            ' text is not used by the update, which builds its own Sql.
            If Psql = "Dare" Then
                sql = sql + vbCrLf & " , B.ImportoDepositi AS Dare"
                With rrcd1
                    Sql = "Select  ImportoDepositi from TempLggBusta" + NomePc & ""
                    Sql = Sql + vbCrLf & " where  idTransazione=" & Val(BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells("idTransazione").Value)
                    .Open(Sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    .Fields(0).Value = newStringValue
                    .Update()
                    .Close()
                End With
            End If
            If Psql = "Avere" Then
                sql = sql + vbCrLf & " , B.ImportoPrelievi AS Avere"
                With rrcd1
                    Sql = "Select  ImportoPrelievi from TempLggBusta" + NomePc & ""
                    Sql = Sql + vbCrLf & " where  idTransazione=" & Val(BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells("idTransazione").Value)
                    .Open(Sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    .Fields(0).Value = newStringValue
                    .Update()
                    .Close()
                End With
            End If
            ' From here on, errors are skipped. A failed open or update of the text fields is not
            ' reported, and the refresh calls below still run.
            On Error Resume Next
            If Psql Like "Description" Then
                ' Left cuts before Trim. A 70-character description keeps its first 60 characters
                ' and then loses spaces at either end. The limits of 50 for Ref_Nr and 20 for NrPr
                ' below work the same way.
                newStringValue = Trim(Strings.Left(newStringValue, 60))
                With rrcd1
                    Sql = "Select  " & Psql & " from TempLggBusta" + NomePc & ""
                    Sql = Sql + vbCrLf & " where  idTransazione=" & Val(BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells("idTransazione").Value)
                    .Open(Sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    .Fields(0).Value = newStringValue
                    .Update()
                    .Close()
                End With
            End If

            If Psql Like "Ref_Nr" Then
                newStringValue = Trim(Strings.Left(newStringValue, 50))
                With rrcd1
                    Sql = "Select  " & Psql & " from TempLggBusta" + NomePc & ""
                    Sql = Sql + vbCrLf & " where  idTransazione=" & Val(BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells("idTransazione").Value)
                    .Open(Sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If IsDBNull(newStringValue) Then newStringValue = ""
                    .Fields(0).Value = newStringValue
                    .Update()
                    .Close()
                End With
            End If

            If Psql Like "NrPr" Then
                newStringValue = Trim(Strings.Left(newStringValue, 20))
                With rrcd1
                    Sql = "Select  " & Psql & " from TempLggBusta" + NomePc & ""
                    Sql = Sql + vbCrLf & " where  idTransazione=" & Val(BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells("idTransazione").Value)
                    .Open(Sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If IsDBNull(newStringValue) Then newStringValue = ""
                    .Fields(0).Value = newStringValue
                    .Update()
                    .Close()
                End With
            End If

            ' NrRes is written as it stands after the numeric step above, with no length limit.
            If Psql Like "NrRes" Then
                With rrcd1
                    Sql = "Select  " & Psql & " from TempLggBusta" + NomePc & ""
                    Sql = Sql + vbCrLf & " where  idTransazione=" & Val(BP24_DGBustaPaga.Rows(BP24PosDgv1).Cells("idTransazione").Value)
                    .Open(Sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    .Fields(0).Value = newStringValue
                    .Update()
                    .Close()
                End With
            End If


            ' Each edit that reaches this point refreshes the budget lines, the layout and the
            ' balance, in that order. It then clears the saved value, so the next edit starts
            ' without one.
            BP24BAggiornaBLines()
            BP24Ridimensiona()

            BP24Calcola_balance()

            BP24_SalvaValore = ""

        End If

    End Sub
    ''' <summary>
    ''' Setting ThrowException to False stops the grid from raising when a cell value cannot be
    ''' formatted or parsed. Such values fail without an error.
    ''' </summary>
    Private Sub BP24_DGBustaPaga_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles BP24_DGBustaPaga.DataError
        Dim errore As String
        errore = e.ToString
        e.ThrowException = False
    End Sub

    Private Sub BP24_DGBustaPaga_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles BP24_DGBustaPaga.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        On Error Resume Next
        If BP24_DGBustaPaga Is Nothing Then Exit Sub
        ' F12 puts the height of the rows shown, and of rows created later, back to 19.
        If KeyCode = 123 Then
            BP24_DGBustaPaga.RowTemplate.Height = 19
            For Each r As DataGridViewRow In BP24_DGBustaPaga.Rows
                r.Height = 19
            Next
            Exit Sub
        Else

        End If

    End Sub

    ''' <summary>
    ''' Copies the check state into the shared flag ScadenziarioYN. Any state other than Checked,
    ''' including Indeterminate, gives False.
    ''' </summary>
    Private Sub BP24Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BP24Check1.Click
        If BP24Check1.CheckState = CheckState.Checked Then
            ScadenziarioYN = True
        Else
            ScadenziarioYN = False
        End If
    End Sub

#End Region
End Class
