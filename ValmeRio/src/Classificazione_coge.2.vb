' Part of a form that brings the account codes in gruppicoge to a common shape and drives the data
' entry of one account. FormattaGC works on every row and FormattaGCLocale only on rows whose
' IDGruppi matches 'C.IV.%.2'. Each first runs a query that looks for rows of the wrong length and
' returns early when there are none, then rewrites category, number, number1 and budgetitem row by
' row while a progress bar advances. Both work through the shared recordset rrcd1 on connection
' cn, so it must be closed between uses. The key handlers fill the combo boxes field by field,
' restoring the values saved by DCQuadroBil_Enter.
Partial Friend Class Classificazione_coge
    Inherits System.Windows.Forms.Form

    '#################  Generici########################

    Private Sub FormattaGCLocale()
        On Error GoTo ErrFormattaGCLocale

        ' ch2 is the expected width of category and ch3 the width of number; O_SottoConto is the
        ' width of number1.
        Dim Chiave, ch2, ch3 As Integer
        ch2 = Mastro_lungo()
        ch3 = Conto_lungo()

        Dim O_SottoConto As Integer


        O_SottoConto = SConto_lungo()
        ' Work is only needed if some row has a category length other than ch2, or a budgetitem
        ' length other than the full code length checked next.
        rrcd1.Open("Select * from gruppicoge where  (IDGruppi like 'C.IV.%.2') AND not len(category) = " & ch2, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = True Then
            rrcd1.Close()
            ' A full code is category, number and number1 joined by two dots, so its length is the
            ' three widths plus 2. For example, widths 2, 3 and 4 give 11 characters, as in
            ' 01.002.0003.
            rrcd1.Open("Select * from gruppicoge where (IDGruppi like 'C.IV.%.2') AND not len(BudgetItem) = " & ch2 + ch3 + O_SottoConto + 2, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF = True Then
                rrcd1.Close()
                ' No row in the 'C.IV.%.2' group has a wrong length, so nothing is rewritten and
                ' the progress bar is never shown.
                Exit Sub
            End If
        End If
        rrcd1.Close()
        ' Reopens without the length filter, so every row of the group is rewritten, including
        ' rows that were already correct.
        rrcd1.Open("Select * from gruppicoge where  (IDGruppi like 'C.IV.%.2')", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = False Then
            ' MoveLast walks the keyset so RecordCount covers all rows; MoveFirst then puts the
            ' loop back at the start.
            rrcd1.MoveLast()
            ' PP is the progress step per row. With a Maximum of 100 and 40 rows, each row adds
            ' 2.5.
            PP = ProgressBar1.Maximum / (rrcd1.RecordCount)
            rrcd1.MoveFirst()

            Chiave = 0

        End If
        ProgressBar1.Visible = True



        Do While Not rrcd1.EOF

            Dim formato As String = ""
            For i = 0 To ch2
                formato = formato & "0"
            Next
            ' A numeric category is formatted with FormatIntZero at width ch2 using "0" as the
            ' fill. A non-numeric category such as a letter code is kept unchanged.
            If IsNumeric(rrcd1.Fields("category").Value) = True Then
                Stringa = FormatIntZero(rrcd1.Fields("category").Value, ch2, "0")
            Else
                Stringa = rrcd1.Fields("category").Value
            End If
            ' budgetitem is rebuilt from scratch: it starts as the category and gets "." plus
            ' number, then "." plus number1, so stale contents never survive.
            rrcd1.Fields("budgetitem").Value = Stringa
            rrcd1.Fields("category").Value = Stringa

            Stringa = FormatIntZero(rrcd1.Fields("Number").Value, ch3, "0")

            rrcd1.Fields("budgetitem").Value = rrcd1.Fields("budgetitem").Value & "." & Stringa
            rrcd1.Fields("number").Value = Stringa

            Stringa = FormatIntZero(rrcd1.Fields("Number1").Value, O_SottoConto, "0")

            rrcd1.Fields("budgetitem").Value = rrcd1.Fields("budgetitem").Value & "." & Stringa
            rrcd1.Fields("number1").Value = Stringa
            ' Each row is written back before moving on. If a later row fails, the rows before it
            ' stay reformatted.
            rrcd1.Update()

            ' Keeps the bar inside its range. When the next step would pass Maximum, the counter
            ' starts again from 0 instead of raising an out-of-range error.
            If Chiave + PP > ProgressBar1.Maximum Then
                Chiave = 0
            End If
            Chiave = Chiave + PP
            ProgressBar1.Value = Chiave
            rrcd1.MoveNext()
        Loop

        rrcd1.Close()
        ProgressBar1.Visible = False
        Exit Sub
ErrFormattaGCLocale:
        ' Cancels any half-edited row and closes rrcd1, so the shared recordset can be opened
        ' again by the next routine.
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        ProgressBar1.Visible = False
        MsgBox(Err.Description)
    End Sub
    Private Sub FormattaGC()
        On Error GoTo ErrFormattaGC

        Dim ch1, ch2, ch3 As Integer
        ch1 = Mastro_lungo()
        ch2 = Conto_lungo()

        Dim O_SottoConto As Integer


        O_SottoConto = SConto_lungo()
        ' Same length test as the local version, but over the whole table with no IDGruppi filter.
        rrcd1.Open("Select * from gruppicoge where not len(category) = " & ch1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = True Then
            rrcd1.Close()
            rrcd1.Open("Select * from gruppicoge where not len(BudgetItem) = " & ch1 + ch2 + O_SottoConto + 2, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF = True Then
                rrcd1.Close()
                Exit Sub
            End If
        End If
        rrcd1.Close()
        ' Opens the table by name, so every row of gruppicoge is visited.
        rrcd1.Open("gruppicoge", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = False Then
            rrcd1.MoveLast()
            PP = ProgressBar1.Maximum / (rrcd1.RecordCount)
            rrcd1.MoveFirst()

            P = 0

        End If
        ProgressBar1.Visible = True

        Do While Not rrcd1.EOF

            Dim formato As String = ""
            For i = 0 To ch1
                formato = formato & "0"
            Next
            If IsNumeric(rrcd1.Fields("category").Value) = True Then
                Stringa = FormatIntZero(rrcd1.Fields("category").Value, ch1, "0")
            Else
                Stringa = rrcd1.Fields("category").Value
            End If
            rrcd1.Fields("budgetitem").Value = Stringa
            rrcd1.Fields("category").Value = Stringa

            Stringa = FormatIntZero(rrcd1.Fields("Number").Value, ch2, "0")

            rrcd1.Fields("budgetitem").Value = rrcd1.Fields("budgetitem").Value & "." & Stringa
            rrcd1.Fields("number").Value = Stringa

            Stringa = FormatIntZero(rrcd1.Fields("Number1").Value, O_SottoConto, "0")

            rrcd1.Fields("budgetitem").Value = rrcd1.Fields("budgetitem").Value & "." & Stringa
            rrcd1.Fields("number1").Value = Stringa
            ' After the loop, Stringa holds the budgetitem of the last row processed.
            Stringa = rrcd1.Fields("budgetitem").Value

            rrcd1.Update()
            ' Uses P as its counter, where the local version uses a local variable. Values wrap
            ' back to 0 as in FormattaGCLocale.
            If P + PP > ProgressBar1.Maximum Then
                P = 0
            End If
            P = P + PP
            ProgressBar1.Value = P
            rrcd1.MoveNext()
        Loop
        rrcd1.Close()
        ProgressBar1.Visible = False
        Exit Sub
ErrFormattaGC:
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        ProgressBar1.Visible = False
        MsgBox(Err.Description)
    End Sub

    Private Function AbilitaOng() As Boolean
        Dim ritorno As Boolean = False
        ' Reads a setting from row id 5 of TabellaUilityConti. If the row is missing, it is
        ' created with Lunghezza 0, so later calls find it.
        rrcd1.Open("select * from TabellaUilityConti where id = 5", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1.Fields("id").Value = 5
            rrcd1.Fields("Lunghezza").Value = 0
            rrcd1.Fields("descrizione").Value = "Budget Ong Automatico"
            rrcd1.Update()
        Else
            rrcd1.MoveFirst()
            ' The result comes from Lunghezza converted to Boolean: 0 gives False, and any nonzero
            ' value, positive or negative, gives True. A freshly created row returns False.
            ritorno = rrcd1.Fields("Lunghezza").Value * -1
        End If
        Close_rrcd()
        Return ritorno
    End Function

    Private Sub Category_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Category.Enter
        Dim obj As System.Windows.Forms.TextBox = Category
        ' Selects the whole text on entry, so typing replaces the old value.
        obj.Select(0, Len(obj.Text))

    End Sub

    Private Sub Category_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Category.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab confirms the category in upper case, then enables the Number field and
        ' moves focus to it.
        If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            Category.Text = UCase(Category.Text)
            Number.Enabled = True
            Number.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If


    End Sub

    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
        Ridimensiona()
    End Sub

    Private Sub DCQuadroBil_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCQuadroBil.Enter
        On Error Resume Next
        ' Saves the current group, subgroup and detail text before the KeyPress handler reloads
        ' the combo lists, which would otherwise lose them.
        C_Mas = DataCombo1.Text
        C_Con = DataCombo2.Text
        C_SubC = Dettagli.Text

        Dim obj As System.Windows.Forms.ComboBox = DCQuadroBil
        obj.Select(0, Len(obj.Text))

    End Sub

    Private Sub DCQuadroBil_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCQuadroBil.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then


            ' With Id_SedeGlobale = 1, the lists are filtered by the selected C_Macro. Any other
            ' site uses fixed macro 3 and only codes matching 'C.IV.%.2'.
            If Id_SedeGlobale = 1 Then
                If IsNt(C_Macro) = False Then

                    DCQuadroBil.Text = CaricaValore("macroconticoge", "Natura", "idmacro", C_Macro)
                    sql = " select IdAutonumber as ID, "
                    sql = sql & vbNewLine & "  idcodice +' ' +  conto as conto "
                    sql = sql & vbNewLine & " FROM "
                    sql = sql & vbNewLine & " GruppiCogeRiclCee "
                    sql = sql & vbNewLine & " where "
                    sql = sql & vbNewLine & " IDMacroContiCoge = " & C_Macro
                    sql = sql & vbNewLine & " ORDER BY "
                    sql = sql & vbNewLine & "  idcodice +' ' +  conto"
                    ' Fills DcCee with the CEE reclassification rows of the chosen macro, showing
                    ' code and name together and keyed by IdAutonumber.
                    CaricaCB(DcCee, sql, "conto", "Id")

                    sql = "SELECT Gruppi From gruppicoge "
                    sql = sql & vbNewLine & " WHERE idmacro =" & C_Macro
                    sql = sql & vbNewLine & " GROUP BY gruppi "
                    sql = sql & vbNewLine & " ORDER BY Gruppi"
                    CaricaCB(DataCombo1, sql, "gruppi", "gruppi")

                    On Error Resume Next
                    sql = "SELECT Sottogruppi From gruppicoge "
                    sql = sql & vbNewLine & " WHERE idmacro =" & C_Macro
                    sql = sql & vbNewLine & " GROUP BY Sottogruppi  ORDER BY Sottogruppi "
                    CaricaCB(DataCombo2, sql, "sottogruppi", "sottogruppi")
                    On Error Resume Next

                    ' Values from the record at N_riga are set first. The texts saved on Enter
                    ' then override them, so what the user had selected wins.
                    If IsNt(N_riga) = False Then
                        DataCombo1.Text = CaricaValore("Gruppicoge", "gruppi", "idautonumber", N_riga)
                        DataCombo2.Text = CaricaValore("Gruppicoge", "sottogruppi", "idautonumber", N_riga)
                    End If

                    If IsNt(C_Mas) = False Then
                        DataCombo1.Text = C_Mas
                    End If

                    If IsNt(C_Con) = False Then
                        DataCombo2.Text = C_Con
                    End If


                    ' Looks up the display text of the saved CEE code through the same code plus
                    ' name expression used to fill DcCee, so the text matches a list entry.
                    If IsNt(C_Cee) = False Then
                        DcCee.Text = CaricaValore("GruppiCogeRiclCee", " IdCodice+ ' '+Conto AS Conto", "idautonumber", C_Cee)
                    End If

                    On Error Resume Next
                    DataCombo1.Enabled = True
                    ' Moves the user on to the group combo once the lists are loaded.
                    DataCombo1.Focus()
                End If
            Else
                If IsNt(C_Macro) = False Then
                    DCQuadroBil.Text = CaricaValore("macroconticoge", "Natura", "idmacro", C_Macro)
                    sql = " select IdAutonumber as ID, "
                    sql = sql & vbNewLine & "  idcodice +' ' +  conto as conto "
                    sql = sql & vbNewLine & " FROM "
                    sql = sql & vbNewLine & " GruppiCogeRiclCee "
                    sql = sql & vbNewLine & " where  (IDCodice like 'C.IV.%.2')  "
                    ' The CEE list here ignores C_Macro and always uses macro 3. C_Macro only
                    ' decides whether the lists are loaded and which text DCQuadroBil shows.
                    sql = sql & vbNewLine & " AND IDMacroContiCoge = 3"
                    sql = sql & vbNewLine & " ORDER BY "
                    sql = sql & vbNewLine & "  idcodice +' ' +  conto"
                    CaricaCB(DcCee, sql, "conto", "Id")

                    sql = "SELECT Gruppi From gruppicoge "
                    sql = sql & vbNewLine & " WHERE idmacro =3"
                    sql = sql & vbNewLine & " AND (IDGruppi like 'C.IV.%.2')"
                    ' Grouping by gruppi and idmacro gives one entry per group name, since idmacro
                    ' is fixed at 3.
                    sql = sql & vbNewLine & " GROUP BY gruppi, idmacro "
                    sql = sql & vbNewLine & " ORDER BY Gruppi"
                    CaricaCB(DataCombo1, sql, "gruppi", "gruppi")

                    On Error Resume Next
                    sql = "SELECT Sottogruppi From gruppicoge "
                    sql = sql & vbNewLine & " WHERE idmacro =3 AND (IDGruppi like 'C.IV.%.2')"
                    sql = sql & vbNewLine & " GROUP BY Sottogruppi  ORDER BY Sottogruppi"
                    CaricaCB(DataCombo2, sql, "sottogruppi", "sottogruppi")
                    On Error Resume Next


                    If IsNt(N_riga) = False Then
                        DataCombo1.Text = CaricaValore("Gruppicoge", "gruppi", "idautonumber", N_riga)
                        DataCombo2.Text = CaricaValore("Gruppicoge", "sottogruppi", "idautonumber", N_riga)
                    End If


                    If IsNt(C_Mas) = False Then
                        DataCombo1.Text = C_Mas
                    End If

                    If IsNt(C_Con) = False Then
                        DataCombo2.Text = C_Con
                    End If


                    If IsNt(C_Cee) = False Then
                        DcCee.Text = CaricaValore("GruppiCogeRiclCee", " IdCodice+ ' '+Conto AS Conto", "idautonumber", C_Cee)
                    End If

                    On Error Resume Next
                    DataCombo1.Enabled = True
                    DataCombo1.Focus()
                End If

            End If
        End If
    End Sub


    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Azzera()
    End Sub



    Private Function F_IdMastro(ByRef codiceMastro As String) As Integer

        Dim RS As New ADODB.Recordset
        F_IdMastro = 0
        ' An empty code returns 0 without querying. A code with no match in bilanciomastri also
        ' returns 0.
        If IsNt(codiceMastro) = True Then Exit Function


        With RS
            sql = " SELECT "
            sql = sql & vbNewLine & "  *  From bilanciomastri"
            sql = sql & vbNewLine & " WHERE     "
            ' Single quotes in the code are doubled, so a value like D'A stays one string literal
            ' inside the query.
            sql = sql & vbNewLine & " tipoconto = '" & Replace(codiceMastro, "'", "''") & "'"

            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                ' If several rows share the same tipoconto, the first one returned supplies
                ' IdTipoConto.
                F_IdMastro = .Fields("IdTipoConto").Value
            End If
            .Close()
        End With
    End Function

End Class
