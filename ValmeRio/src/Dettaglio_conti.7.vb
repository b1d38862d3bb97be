' Loads a selected temporary account row into the edit fields, moves keyboard entry through five
' title levels (T1 to T5, each with a description box Dt1 to Dt5), and saves or deletes titles and
' account rows. Visualizza fills the fields from the row chosen in DataGrid1 and stores its key in
' Id_temp_conti. The save, clear and delete handlers share Id_temp_conti, C_Riga, Errore, the sql
' string and the connection cn. Errore is set to False before each save call and read afterwards,
' so the form is cleared only when the save leaves it False. Queries against the temporary table
' use the name tempConti followed by NomePc.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class Dettaglio_conti
    Inherits System.Windows.Forms.Form

    '
    '

    '
    Private Sub Visualizza()
        '
        Me.Cursor = Cursors.AppStarting
        '
        On Error Resume Next
        '
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value) Then Me.Cursor = Cursors.Default : Return
        ' The selected row's IdAutonumber becomes Id_temp_conti, and Button1_Click sets it back to
        ' 0 after a successful save; a null key leaves the method at once with the cursor
        ' restored.
        Id_temp_conti = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
        '
        Dim rr As New ADODB.Recordset
        ' Opens a keyset cursor with pessimistic locking on the single temp row whose idautonumber
        ' matches, in the table named tempConti plus NomePc.
        rr.Open("Select * from tempConti" & NomePc & " where idautonumber=" & Id_temp_conti, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        ' Modifica per errore numeroconto nullo  2 lines
        '
        On Error Resume Next
        ' A null field is skipped here, so the variable or box keeps the value it held before
        ' rather than being cleared.
        If Not IsNt(rr.Fields("idconto").Value) Then C_Conto = rr.Fields("idconto").Value
        If Not IsNt(rr.Fields("numeroconto").Value) Then NumeroConto = rr.Fields("numeroconto").Value
        If Not IsNt(rr.Fields("nomeconto").Value) Then Nomeconto.Text = rr.Fields("nomeconto").Value

        If Not IsNt(rr.Fields("IdTitolo").Value) Then
            C_livello = rr.Fields("IdTitolo").Value
            ' The title box shows BudgetItem and Titolo joined by a space, looked up in
            ' ContiTitoli by the row's IdTitolo.
            DCTipoConto.Text = CaricaValore("ContiTitoli", "BudgetItem + ' ' + Titolo", "IDTitolo", C_livello)
        End If
        '

        If Not IsNt(rr.Fields("contoreport").Value) Then Contoreport.Text = rr.Fields("contoreport").Value
        If Not IsNt(rr.Fields("Category").Value) Then Category1.Text = rr.Fields("Category").Value
        If Not IsNt(rr.Fields("number").Value) Then Number.Text = rr.Fields("number").Value

        ' A null idsede falls back to Id_SedeGlobale, unlike the fields above, which keep their
        ' previous values.
        If Not IsNt(rr.Fields("idsede").Value) Then
            C_Sede = rr.Fields("idsede").Value
        Else
            C_Sede = Id_SedeGlobale
        End If
        '
        If Not IsNt(rr.Fields("IdGruppoCoge").Value) Then
            ' The group list is rebuilt only when the row has an IdGruppoCoge, and groups whose
            ' number1 is 0 are left out.
            sql = "SELECT IDGruppo, BudgetItem + ' ' + Dettagli as NomeConto From "
            sql = sql & vbCrLf & " gruppicoge "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " not number1 =0 "
            '
            If Id_Progetto > 10000001 Then
                sql = sql & vbCrLf & " and idmacro = 4 "
                ' The 'L01%' prefix filter is added only when V_vellalor is set and the project's
                ' area is 1, and only inside the branch above.
                If V_vellalor And F_IdAreaProgetto(Id_Progetto) = 1 Then
                    sql = sql & vbCrLf & " and budgetitem like 'L01%' "
                End If
            End If
            sql = sql & vbCrLf & " order by  BudgetItem + ' ' + Dettagli"
            CaricaCB(DCConti, sql, "NomeConto", "idGruppo")
            ' C_gruppocoge and C_gruppocoge_old start out equal, both taken from the same field.
            C_gruppocoge = rr.Fields("IdGruppoCoge").Value
            C_gruppocoge_old = rr.Fields("IdGruppoCoge").Value

            If IsNt(C_gruppocoge) Then
                C_gruppocoge = 0
            End If
            ' Shows the group's budget item and details in DCConti, looked up in gruppicoge by
            ' idgruppo.
            DCConti.Text = CaricaValore("gruppicoge", "budgetitem + ' ' + dettagli", "idgruppo", C_gruppocoge)
        End If
        '
        On Error Resume Next
        ' A null in one of these three fields clears its box instead of keeping the previous text.
        UnMisura.Text = If(IsDBNull(rr.Fields("UnMisura").Value), "", rr.Fields("UnMisura").Value)
        Quant.Text = If(IsDBNull(rr.Fields("Quant").Value), "", rr.Fields("Quant").Value)
        Price.Text = If(IsDBNull(rr.Fields("Price").Value), "", rr.Fields("Price").Value)

        ' The recordset is closed only after every field has been read into the form.
        rr.Close()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Button1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button1.Click
        ' Errore must be reset here so that a failure left over from an earlier save does not
        ' block clearing.
        Errore = False
        Salvataggio()
        If Not Errore Then
            ' The key is zeroed and the fields are cleared only after a successful save, so a
            ' failed save keeps the user's input on screen.
            Id_temp_conti = 0
            Azzera()
        End If
    End Sub

    ''' <summary>
    ''' Entering any title or description box refreshes the level display and selects all its text,
    ''' so typing replaces the old value.
    ''' </summary>
    Private Sub T1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles T1.Enter
        Call VisualizzaLivelli()
        With T1
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DT1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Dt1.Enter
        Call VisualizzaLivelli()
        With Dt1
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub T2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles T2.Enter
        Call VisualizzaLivelli()
        With T2
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DT2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Dt2.Enter
        Call VisualizzaLivelli()
        With Dt2
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub T3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles T3.Enter
        Call VisualizzaLivelli()
        With T3
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DT3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Dt3.Enter
        Call VisualizzaLivelli()
        With Dt3
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub T4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles T4.Enter
        Call VisualizzaLivelli()
        With T4
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DT4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Dt4.Enter
        Call VisualizzaLivelli()
        With Dt4
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub T5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles T5.Enter
        Call VisualizzaLivelli()
        With T5
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DT5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Dt5.Enter
        Call VisualizzaLivelli()
        With Dt5
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter (13) is swallowed so it does not reach the box; an empty T1 keeps focus, and any other
    ''' value moves on to Dt1.
    ''' </summary>
    Private Sub T1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles T1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNt(T1.Text) Then
            Else
                Call VisualizzaLivelli()
                Dt1.Focus()
            End If
        End If
    End Sub

    Private Sub Dt1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Dt1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNt(Dt1.Text) Then
            Else
                ' A non-empty description is first passed through Apostrofo and written back
                ' before the levels are refreshed and focus moves to the next level.
                Dt1.Text = Apostrofo(Dt1.Text)
                Call VisualizzaLivelli()
                T2.Focus()
            End If
        End If
    End Sub

    Private Sub T2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles T2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' An empty T2 clears Dt2 and jumps to Number, skipping levels 3 to 5.
            If IsNt(T2.Text) Then
                Dt2.Text = ""
                Number.Focus()
            Else
                Call VisualizzaLivelli()
                Dt2.Focus()
            End If
        End If
    End Sub

    Private Sub DT2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Dt2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNt(Dt2.Text) Then
            Else
                Dt2.Text = Apostrofo(Dt2.Text)
                Call VisualizzaLivelli()
                T3.Focus()
            End If
        End If
    End Sub

    Private Sub T3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles T3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' An empty T3 clears its description, builds the title with ComponiTitolo and moves to
            ' Button7, ending entry at level 2.
            If IsNt(T3.Text) Then
                Dt3.Text = ""
                ComponiTitolo()
                Button7.Focus()
            Else
                Call VisualizzaLivelli()
                Dt3.Focus()
            End If
        End If
    End Sub

    Private Sub DT3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Dt3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNt(Dt3.Text) Then
            Else
                Dt3.Text = Apostrofo(Dt3.Text)
                Call VisualizzaLivelli()
                T4.Focus()
            End If
        End If
    End Sub

    Private Sub T4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles T4.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' Same pattern as T3: an empty T4 ends entry at level 3.
            If IsNt(T4.Text) Then
                Dt4.Text = ""
                ComponiTitolo()
                Button7.Focus()
            Else
                Call VisualizzaLivelli()
                Dt4.Focus()
            End If
        End If
    End Sub

    Private Sub DT4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Dt4.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNt(Dt4.Text) Then
            Else
                Dt4.Text = Apostrofo(Dt4.Text)
                Call VisualizzaLivelli()
                T5.Focus()
            End If
        End If
    End Sub

    Private Sub T5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles T5.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' An empty T5 ends entry at level 4.
            If IsNt(T5.Text) Then
                Dt5.Text = ""
                ComponiTitolo()
                Button7.Focus()
            Else
                Call VisualizzaLivelli()
                Dt5.Focus()
            End If
        End If
    End Sub

    Private Sub DT5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Dt5.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' Unlike the other description boxes, which ignore Enter when empty, an empty Dt5
            ' clears both T5 and Dt5 before focus goes to Button7.
            If IsNt(Dt5.Text) Then
                T5.Text = ""
                Dt5.Text = ""
                Call VisualizzaLivelli()
                Button7.Focus()
            Else
                Dt5.Text = Apostrofo(Dt5.Text)
                Call VisualizzaLivelli()
                Button7.Focus()
            End If
        End If
    End Sub

    Private Sub Price_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Price.Enter
        With Price
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Price_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Price.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            e.Handled = True
            On Error Resume Next
            ' Formats to two decimals in the current culture, for example "3.5" becomes "3.50";
            ' non-numeric text raises an error that On Error Resume Next skips, leaving the text
            ' unchanged.
            Price.Text = FormatNumber(Price.Text, 2)
            '
            DCConti.Enabled = True
            ' DCConti is enabled here, so the account list becomes usable once a price has been
            ' confirmed with Enter.
            DCConti.Focus()
        End If
        ' KeyAscii is never changed, so this writes back the same character that was typed.
        e.KeyChar = ChrW(KeyAscii)
    End Sub

    Private Sub UnMisura_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles UnMisura.Enter
        With UnMisura
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub UnMisura_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UnMisura.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            e.Handled = True
            ' Enter moves through the sequence UnMisura, Quant, Price, then DCConti.
            Quant.Focus()
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Clears the title levels and returns to the first level, the same as Button3.
        Call AzzeraTitoli()
        T1.Focus()
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Call AzzeraTitoli()
        T1.Focus()
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Clears C_Riga, then clears one pair of boxes chosen by the first empty box found,
        ' checking T5, then T4, then T3, then T2; for example, with T1 to T4 filled and T5 empty,
        ' T4 and Dt4 are cleared.
        C_Riga = 0
        If IsNt(T5.Text) Then
            T4.Text = ""
            Dt4.Text = ""
        Else
            If IsNt(T4.Text) Then
                T3.Text = ""
                Dt3.Text = ""
            Else
                If IsNt(T3.Text) Then
                    T2.Text = ""
                    Dt2.Text = ""
                Else
                    If IsNt(T2.Text) Then
                        T1.Text = ""
                        Dt1.Text = ""
                    Else
                    End If
                End If
            End If
        End If
        Titolo.Text = ""
        Category.Text = ""
        T1.Focus()
    End Sub
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Exits when IsNt reports C_Riga as empty, so a title must have been selected first.
        If IsNt((C_Riga)) Then Exit Sub
        Dim rs As ADODB.Recordset = rrcd1
        '
        sql = "select * from conti where idTitolo=" & C_Riga
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' A title still referenced by any row in conti is not deleted; the user sees S_DatoUsato
        ' instead.
        If Not rs.EOF Then
            rs.Close()
            MsgBox(S_DatoUsato, MsgBoxStyle.Critical)
            Exit Sub
        End If
        rs.Close()
        rs = Nothing
        '
        sql = "DELETE from contititoli where idTitolo=" & C_Riga
        ' Deletes the title by idTitolo, then clears the title fields and refreshes the title
        ' list.
        cn.Execute(sql)
        Call AzzeraTitoli()
        Call RidimensionaTitoli()
    End Sub
    Private Sub Button8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button8.Click
        If MsgBox("Vuoi cancellare i titoli non utilizzati?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' Removes this project's titles that no row in this computer's temp table references.
            sql = "DELETE FROM ContiTitoli"
            sql = sql & vbCrLf & "  WHERE IdProgetto =" & Id_Progetto
            sql = sql & vbCrLf & "  AND NOT Exists (SELECT IdTitolo From tempConti" & NomePc & " Where IdTitolo = Contititoli.IdTitolo)"
            cn.Execute(sql)
            ' A second pass with the same project and reference conditions, further limited to
            ' titles whose DT1 is null.
            sql = "DELETE FROM ContiTitoli"
            sql = sql & vbCrLf & "  WHERE IdProgetto =" & Id_Progetto
            sql = sql & vbCrLf & "  AND DT1 IS NULL"
            sql = sql & vbCrLf & "  AND NOT Exists (SELECT IdTitolo From tempConti" & NomePc & " Where IdTitolo = Contititoli.IdTitolo)"
            cn.Execute(sql)
            Call RidimensionaTitoli()
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click
        '
        Errore = False
        ' ComponiTitolo runs first so that Category holds the composed text before its length is
        ' checked; more than 40 characters blocks the save.
        ComponiTitolo()
        If Len(Category.Text) > 40 Then
            MsgBox(Category.Text & " is to long!!!!!")
        Else
            SalvataggioTitoli()
            '
            sql = "SELECT "
            sql = sql & vbCrLf & " IDTitolo"
            sql = sql & vbCrLf & " , BudgetItem + ' ' + Titolo as tipoconto "
            sql = sql & vbCrLf & " From ContiTitoli "
            sql = sql & vbCrLf & " Where idprogetto = " & Id_Progetto
            sql = sql & vbCrLf & " ORDER BY  BudgetItem + ' ' + Titolo"
            ' The title combo is reloaded with this project's titles, ordered by budget item and
            ' title, whether or not the save set Errore.
            CaricaCB(DCTipoConto, sql, "TipoConto", "IdTitolo")
            '
            If Not Errore Then
                ' The title selection and fields are reset only when SalvataggioTitoli leaves
                ' Errore False.
                C_Riga = 0
                AzzeraTitoli()
            End If
        End If
    End Sub

    Private Sub Quant_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Quant.Enter
        With Quant
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Quant_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Quant.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            e.Handled = True
            On Error Resume Next
            ' Two-decimal formatting, as in Price; non-numeric input stays as typed because the
            ' error is skipped.
            Quant.Text = FormatNumber(Quant.Text, 2)
            Price.Focus()
        End If
        e.KeyChar = ChrW(KeyAscii)
    End Sub
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Deletion requires AB_Cancella; without it the user sees S_NonAutorizzato and nothing
        ' changes.
        If Not AB_Cancella Then
            MsgBox(S_NonAutorizzato, MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        If IsNt((DataGrid1.Rows.Count)) Then Exit Sub
        On Error Resume Next
        Dim sqlCnGP As String
        ' The first visible row and the current row index are stored in PosStart1 and PosDgv1
        ' before the grid is reloaded.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        '
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value) Then
            risposta = MsgBox(S_SicuroCancella, MsgBoxStyle.Question + MsgBoxStyle.YesNo)
            If risposta = MsgBoxResult.Yes Then
                ' Nothing is deleted unless Controlla_relazioni returns True; otherwise
                ' S_DatoUsato is shown.
                If Controlla_relazioni() Then
                    ' Deletes the temp row by IdAutonumber, then the conti row by the same grid
                    ' row's idconto; with On Error Resume Next active, a failure in the first
                    ' delete does not stop the second.
                    sqlCnGP = "delete from tempConti" & NomePc & " where idautonumber=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
                    EseguiSqlComm(sqlCnGP)
                    On Error Resume Next
                    sqlCnGP = "delete from conti where idconto=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value
                    EseguiSqlComm(sqlCnGP)
                    '
                    Call Ridimensiona()
                    ' The grid is reloaded and the fields cleared only after both deletes have
                    ' been sent.
                    Call Azzera()
                Else
                    MsgBox(S_DatoUsato)
                End If
                ' Restores the default cursor once a Yes answer has been handled, whether or not
                ' the rows were deleted.
                Me.Cursor = Cursors.Default
            End If
        End If
    End Sub
End Class
