' Handles entry of an account classification code built from three numeric parts (Category,
' Number, Number1), moving focus from field to field as the user confirms each one with Enter or
' Tab. When Number1 is confirmed and every field is filled, a zero-padded dotted code is built in
' Budgetitem and checked against gruppicoge, and the linked GruppiCogeRiclCee entry is looked up
' to prefill DcCee. The combo boxes are loaded at form load and narrowed as group and subgroup
' selections are committed. Whenever Id_SedeGlobale is above 1, an IDGruppi pattern filter is
' added to the gruppicoge queries. Grid clicks on flag columns write straight back to gruppicoge,
' and the handlers share form-level state such as PosStart1, PosDgv1, N_riga, IdGruppo,
' IDsottogruppo and SalvaValore.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class Classificazione_coge
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Hidden together with Label7 during form load whenever Id_SedeGlobale is greater than 1.
	''' </summary>
	Public WithEvents CheckCD As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Focus moves on to Number1 only when Number holds numeric text, so a non-numeric entry keeps
    ''' the user in Number.
    ''' </summary>
    Private Sub Number_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Number.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            If IsNumeric(Number.Text) Then
                Number1.Enabled = True
                Number1.Focus()
            End If
        End If
        ' KeyAscii is never changed in this handler, so the key always passes through; the Handled
        ' branch would act only if the code were cleared to zero.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry means the first keystroke replaces the previous subaccount
    ''' value instead of appending to it.
    ''' </summary>
    Private Sub Number1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Number1.Enter
        With Number1
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub Number1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Number1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Leaves before any key processing when IsNt flags the grid's row count.
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If

        ' With Resume Next in force, a missing CurrentRow does not stop the handler; the saved
        ' scroll and row positions simply keep their old values.
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        ' 13 and 9 are the character codes of Enter and Tab, the same keys tested in
        ' Number_KeyPress.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(Number1.Text) And IsNumeric(Number.Text) Then
                ' Each empty field in turn takes the focus: subgroup, balance section, group and
                ' details. The final code is built only when none of them is empty.
                If IsNt(DataCombo2.Text) Then
                    DataCombo2.Enabled = True
                    DataCombo2.Focus()
                Else
                    If DataCombo2.Text = "" Then
                        DataCombo2.Enabled = True
                        DataCombo2.Focus()
                    Else
                        If IsNt(DCQuadroBil.Text) Then
                            DCQuadroBil.Enabled = True
                            DCQuadroBil.Focus()
                        Else
                            If IsNt(DataCombo1.Text) Then
                                DataCombo1.Enabled = True
                                DataCombo1.Focus()
                            Else
                                If IsNt(Dettagli.Text) Then
                                    Dettagli.Enabled = True
                                    Dettagli.Focus()
                                Else
                                    ' An empty Category sends the user back to the subgroup combo,
                                    ' because committing a subgroup is what fills Category from
                                    ' gruppicoge.
                                    If IsNt(Category.Text) Then
                                        DataCombo2.Enabled = True
                                        DataCombo2.Focus()
                                    Else
                                        If IsNt(Number.Text) Then
                                            Number.Focus()
                                        Else
                                            If IsNt(Number1.Text) Then
                                                Number1.Focus()
                                            Else
                                                ' Each part must fit its configured width
                                                ' (Mastro_lungo, Conto_lungo, SConto_lungo); an
                                                ' oversized part shows the limit and regains focus.
                                                ' Because of these checks, the padding counts below
                                                ' are never negative.
                                                If Len(Category.Text) > Mastro_lungo() Then
                                                    MsgBox(S_InfoLenLedger() & CStr(Mastro_lungo()) & S_ShCaratteri())
                                                    Category.Focus()
                                                Else
                                                    If Len(Number.Text) > Conto_lungo() Then
                                                        MsgBox(S_InfoLenAccount() & CStr(Conto_lungo()) & S_ShCaratteri())
                                                        Number.Focus()
                                                    Else
                                                        If Len(Number1.Text) > SConto_lungo() Then
                                                            MsgBox(S_InfoLenSubAccount() & CStr(SConto_lungo()) & S_ShCaratteri())
                                                            Number1.Focus()
                                                        Else


                                                            ' Left-pads each part with zeros to its width and
                                                            ' joins the parts with dots. With widths 2, 3, 3 and
                                                            ' inputs 5, 12, 7, the result is 05.012.007. A part
                                                            ' that already fills its width gets no zeros,
                                                            ' because the loop does not run when nZeri is 0.
                                                            Dim nZeri As Integer
                                                            Dim stringa As String
                                                            nZeri = Mastro_lungo() - Len(Category.Text)
                                                            stringa = ""
                                                            If Not IsNt(nZeri) Then
                                                                For i = 0 To nZeri - 1
                                                                    stringa = stringa & "0"
                                                                Next
                                                            End If
                                                            Budgetitem.Text = stringa & Category.Text & "."

                                                            nZeri = Conto_lungo() - Len(Number.Text)
                                                            stringa = ""
                                                            If Not IsNt(nZeri) Then
                                                                For i = 0 To nZeri - 1
                                                                    stringa = stringa & "0"
                                                                Next
                                                            End If
                                                            Budgetitem.Text = Budgetitem.Text & stringa & Number.Text & "."

                                                            nZeri = SConto_lungo() - Len(Number1.Text)
                                                            stringa = ""
                                                            If Not IsNt(nZeri) Then
                                                                For i = 0 To nZeri - 1
                                                                    stringa = stringa & "0"
                                                                Next
                                                            End If
                                                            Budgetitem.Text = Budgetitem.Text & stringa & Number1.Text

                                                            ' Collapses an all-zero final part to a single zero:
                                                            ' a dot followed by N zeros is cut by N-1
                                                            ' characters. For example, 05.012.000 matches the
                                                            ' four-character test, loses 2 characters and
                                                            ' becomes 05.012.0. After one trim, none of the
                                                            ' later tests can match.
                                                            If Microsoft.VisualBasic.Right(Budgetitem.Text, 10) = ".000000000" Then
                                                                Budgetitem.Text = Microsoft.VisualBasic.Left(Budgetitem.Text, Len(Budgetitem.Text) - 8)
                                                            End If
                                                            If Microsoft.VisualBasic.Right(Budgetitem.Text, 9) = ".00000000" Then
                                                                Budgetitem.Text = Microsoft.VisualBasic.Left(Budgetitem.Text, Len(Budgetitem.Text) - 7)
                                                            End If
                                                            If Microsoft.VisualBasic.Right(Budgetitem.Text, 8) = ".0000000" Then
                                                                Budgetitem.Text = Microsoft.VisualBasic.Left(Budgetitem.Text, Len(Budgetitem.Text) - 6)
                                                            End If
                                                            If Microsoft.VisualBasic.Right(Budgetitem.Text, 7) = ".000000" Then
                                                                Budgetitem.Text = Microsoft.VisualBasic.Left(Budgetitem.Text, Len(Budgetitem.Text) - 5)
                                                            End If
                                                            If Microsoft.VisualBasic.Right(Budgetitem.Text, 6) = ".00000" Then
                                                                Budgetitem.Text = Microsoft.VisualBasic.Left(Budgetitem.Text, Len(Budgetitem.Text) - 4)
                                                            End If
                                                            If Microsoft.VisualBasic.Right(Budgetitem.Text, 5) = ".0000" Then
                                                                Budgetitem.Text = Microsoft.VisualBasic.Left(Budgetitem.Text, Len(Budgetitem.Text) - 3)
                                                            End If
                                                            If Microsoft.VisualBasic.Right(Budgetitem.Text, 4) = ".000" Then
                                                                Budgetitem.Text = Microsoft.VisualBasic.Left(Budgetitem.Text, Len(Budgetitem.Text) - 2)
                                                            End If

                                                            If Microsoft.VisualBasic.Right(Budgetitem.Text, 3) = ".00" Then
                                                                Budgetitem.Text = Microsoft.VisualBasic.Left(Budgetitem.Text, Len(Budgetitem.Text) - 1)
                                                            End If

                                                            ' Looks for existing rows that carry the same code.
                                                            ' MoveLast runs before RecordCount is read so the
                                                            ' count covers the whole result. A single match is
                                                            ' accepted; two or more show a message and jump to
                                                            ' EDITNUMBER, skipping the association lookup.
                                                            Dim RsFind As New ADODB.Recordset
                                                            sql = "select * from gruppicoge where budgetitem = '" & Replace(Budgetitem.Text, "'", "''") & "'"
                                                            With RsFind
                                                                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                                                                If Not .EOF Then
                                                                    .MoveLast()
                                                                    If .RecordCount > 1 Then
                                                                        MsgBox(S_DoubledNA())
                                                                        .Close()
                                                                        GoTo EDITNUMBER
                                                                    End If
                                                                End If
                                                                .Close()
                                                            End With

                                                            ' Clears the shared Errore flag before the
                                                            ' association lookup.
                                                            Errore = False

                                                            'CONTROLLA CHE NON SIA GIA' ASSOCIATO
                                                            sql = "select idgruppi from gruppicoge "
                                                            sql = sql & vbCrLf & " where category='" & Replace(Category.Text, "'", "''") & "'"
                                                            sql = sql & vbCrLf & " and number = '" & Replace(Number.Text, "'", "''") & "'"
                                                            ' Only non-null idgruppi values count, and the GROUP
                                                            ' BY returns each distinct value once for this
                                                            ' Category and Number pair.
                                                            sql = sql & vbCrLf & " and not idgruppi is null "
                                                            sql = sql & vbCrLf & " group by idgruppi"

                                                            ' rrcd23 is a shared recordset that is reused for a
                                                            ' second query below, so it must be closed before it
                                                            ' is reopened.
                                                            rrcd23.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                                                            ' With no association found, the recordset is closed
                                                            ' and focus goes to DcCee without prefilling it.
                                                            If rrcd23.EOF Then
                                                                rrcd23.Close()
                                                                DcCee.Focus()
                                                            Else
                                                                ' Only the first row is read, and C_idCodice is
                                                                ' taken from it only when it is still empty, so a
                                                                ' value set earlier is kept.
                                                                If Not IsNt(rrcd23.Fields("IdGruppi").Value) And IsNt(C_idCodice) Then
                                                                    C_idCodice = rrcd23.Fields("IdGruppi").Value
                                                                End If

                                                                rrcd23.Close()


                                                                ' Looks up the reclassification entry for macro
                                                                ' C_Macro whose idcodice matches C_idCodice through
                                                                ' Like; no wildcards are added here. The display
                                                                ' text idcodice + ' ' + conto has the same shape as
                                                                ' the DcCee list loaded in the form's Load handler.
                                                                sql = " select idautonumber, "
                                                                sql = sql & vbCrLf & "  idcodice +' ' +  conto as conto "

                                                                sql = sql & vbCrLf & " FROM "
                                                                sql = sql & vbCrLf & " GruppiCogeRiclCee "
                                                                sql = sql & vbCrLf & " where "
                                                                sql = sql & vbCrLf & " IDMacroContiCoge = " & C_Macro
                                                                sql = sql & vbCrLf & " and  "
                                                                sql = sql & vbCrLf & " ( idcodice Like '" & Replace(C_idCodice, "'", "''") & "' ) "

                                                                With rrcd23

                                                                    .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                                                                    ' The first matching row supplies both the visible
                                                                    ' DcCee text and its id in C_Cee.
                                                                    If Not .EOF Then
                                                                        DcCee.Text = .Fields("conto").Value
                                                                        C_Cee = .Fields("idautonumber").Value

                                                                    End If
                                                                    .Close()
                                                                End With
                                                                DcCee.Enabled = True
                                                                DcCee.Focus()

                                                            End If

                                                        End If

                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                            End If
                        End If
                    End If
                End If
            End If

        End If
' Reached both by normal flow and by the GoTo that follows a duplicate code; the key is written
' back unchanged.
EDITNUMBER:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Committing a group stores it in IdGruppo, passes it through Apostrofo, and reloads
    ''' DataCombo2 with only that group's subgroups, sorted.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then
            Exit Sub
        End If

        IdGruppo = DataCombo1.SelectedValue

        If Not IsNt(IdGruppo) Then
            IdGruppo = Apostrofo(IdGruppo)

            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            sql = "SELECT Sottogruppi From gruppicoge "
            sql = sql & vbCrLf & " where Gruppi = '" & IdGruppo & "' " & " "
            ' The same IDGruppi pattern filter is applied to every gruppicoge query in this form
            ' when Id_SedeGlobale is greater than 1.
            If Id_SedeGlobale > 1 Then
                sql = sql & vbCrLf & " AND (IDGruppi like 'C.IV.%.2')"
            End If
            sql = sql & vbCrLf & " GROUP BY Sottogruppi " & " ORDER BY Sottogruppi"

            CaricaCB(DataCombo2, sql, "sottogruppi", "sottogruppi")
            ' N_riga is the IdAutonumber captured in DataGrid1_CellBeginEdit; when it is set, the
            ' subgroup of that grid row is preselected after the reload.
            If Not IsNt(N_riga) Then
                DataCombo2.Text = CaricaValore("Gruppicoge", "sottogruppi", "idautonumber", N_riga)
            End If


            Me.Cursor = System.Windows.Forms.Cursors.Default

        End If
        ' Focus moves to DataCombo2 even when IdGruppo turned out empty and the list was not
        ' reloaded.
        DataCombo2.Enabled = True
        DataCombo2.Focus()
    End Sub
    ''' <summary>
    ''' Uses the IdGruppo value already processed in DataCombo1_SelectionChangeCommitted. Category
    ''' and Number are filled from the first matching row only when they are empty, so values the
    ''' user typed are not overwritten.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then
            Exit Sub
        End If

        ' Errors in the query are skipped, and focus still moves on to Dettagli.
        On Error Resume Next
        IDsottogruppo = DataCombo2.SelectedValue

        If Not IsNt(IDsottogruppo) Then
            IDsottogruppo = Apostrofo(IDsottogruppo)
            sql = "SELECT * From gruppicoge "
            sql = sql & vbCrLf & " where Gruppi = '" & IdGruppo & "' " & " "
            If Id_SedeGlobale > 1 Then
                sql = sql & vbCrLf & " AND (IDGruppi like 'C.IV.%.2')"
            End If
            sql = sql & vbCrLf & " AND Sottogruppi = '" & IDsottogruppo & "' " & " "

            With rrcd30
                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If Not .EOF Then
                    If IsNt(Category.Text) Then
                        Category.Text = .Fields("category").Value
                    End If
                    If IsNt(Number.Text) Then
                        Number.Text = .Fields("number").Value
                    End If
                End If
                .Close()
            End With

            ' Focusing Dettagli raises Dettagli_Enter, which repeats this lookup and then proposes
            ' Number1 and the code.
            Dettagli.Enabled = True
            Dettagli.Focus()

        End If
    End Sub
    ''' <summary>
    ''' Prepares the details field: truncates the group and subgroup to 50 characters, refills
    ''' Category and Number, proposes the next Number1 and previews the code in Budgetitem.
    ''' </summary>
    Private Sub Dettagli_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Dettagli.Enter

        If Len(IdGruppo) > 50 Then
            IdGruppo = Microsoft.VisualBasic.Mid(IdGruppo, 1, 50)
        End If
        If Len(IDsottogruppo) > 50 Then
            IDsottogruppo = Microsoft.VisualBasic.Mid(IDsottogruppo, 1, 50)
        End If
        ' Dettagli is defaulted from the subgroup before Apostrofo is applied, so the visible text
        ' takes the value as it was before that call.
        If IsNt(Dettagli.Text) Then
            Dettagli.Text = IDsottogruppo
        End If
        IDsottogruppo = Apostrofo(IDsottogruppo)

        sql = "SELECT * From gruppicoge "
        sql = sql & vbCrLf & " where Gruppi = '" & IdGruppo & "' " & " "
        If Id_SedeGlobale > 1 Then
            sql = sql & vbCrLf & " AND (IDGruppi like 'C.IV.%.2')"
        End If
        sql = sql & vbCrLf & " AND Sottogruppi = '" & IDsottogruppo & "' " & " "

        With rrcd30
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If IsNt(Category.Text) Then
                    Category.Text = .Fields("category").Value
                End If
                If IsNt(Number.Text) Then
                    Number.Text = .Fields("number").Value
                End If
            End If
            .Close()
        End With
        ' A subaccount is proposed only when Number1 is empty. It defaults to 1; when rows exist,
        ' it becomes the number1 of the last row (ordered by BudgetItem) plus one. For example,
        ' existing values 1, 2 and 5 give 6.
        If IsNt(Number1.Text) Then
            sql = "Select * from GruppiCoGe  "
            sql = sql & vbCrLf & "where GruppiCoGe.Category = '" & Replace(Category.Text, "'", "''") & "'"
            If Id_SedeGlobale > 1 Then
                sql = sql & vbCrLf & " AND (IDGruppi like 'C.IV.%.2')"
            End If
            sql = sql & vbCrLf & " and GruppiCoGe.Number = '" & Replace(Number.Text, "'", "''") & "'"
            sql = sql & vbCrLf & " ORDER by GruppiCoGe.BudgetItem "

            With rrcd0
                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                Number1.Text = 1
                If Not rrcd0.EOF Then
                    .MoveFirst()
                    ' If reading number1 fails, control jumps to TERMINATE so the recordset is
                    ' still closed, and Number1 keeps the last value assigned.
                    On Error GoTo TERMINATE
                    Number1.Text = rrcd0.Fields("number1").Value + 1
                    .MoveLast()
                    Number1.Text = rrcd0.Fields("number1").Value + 1
                End If
TERMINATE:
                .Close()
            End With
        End If

        ' Unlike the construction in Number1_KeyPress, Category is used as typed and no zero
        ' trimming is done; the code is rebuilt when Number1 is confirmed.
        Stringa = ""
        If Not IsNt(Number.Text) Then
            Stringa = FormatIntZero(Number.Text, Conto_lungo(), "0")


            Budgetitem.Text = Category.Text & "." & Stringa
        End If


        Stringa = ""
        ' Number1 is appended with width SConto_lungo only when it is non-empty; the default above
        ' normally leaves it at least 1.
        If Not IsNt(Number1.Text) Then
            Stringa = FormatIntZero(Number1.Text, SConto_lungo(), "0")
            Budgetitem.Text = Budgetitem.Text & "." & Stringa
        End If

        With Dettagli
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Translates the form, fills the four combo boxes and then calls Ridimensiona and Azzera;
    ''' Resume Next lets loading continue past any failing step.
    ''' </summary>
    Private Sub Classificazione_coge_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        On Error Resume Next


        TraduciFormClassificazione_coge()

        ' DCQuadroBil is filled from macroconticoge with the Natura and idmacro columns.
        CaricaCB(DCQuadroBil, "SELECT IDMacro,Natura From macroconticoge ", "Natura", "idmacro")

        ' When Id_SedeGlobale is above 1, the reclassification list is narrowed to the IDCodice
        ' pattern, and Label7 and CheckCD are hidden.
        sql = " select IdAutonumber as ID, "
        sql = sql & vbCrLf & "  idcodice +' ' +  conto as conto "

        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " GruppiCogeRiclCee "
        If Id_SedeGlobale > 1 Then
            sql = sql & vbCrLf & " where  (IDCodice like 'C.IV.%.2')  "
            Label7.Visible = False
            CheckCD.Visible = False
        End If

        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & "  idcodice +' ' +  conto "

        CaricaCB(DcCee, sql, "conto", "Id")

        sql = "SELECT Gruppi From gruppicoge "
        ' For Id_SedeGlobale above 1, groups are limited to idmacro 3 and the IDGruppi pattern.
        If Id_SedeGlobale > 1 Then
            sql = sql & vbCrLf & " WHERE idmacro =3 AND (IDGruppi like 'C.IV.%.2')"
        End If
        sql = sql & vbCrLf & " GROUP BY gruppi "
        sql = sql & vbCrLf & " ORDER BY Gruppi"

        CaricaCB(DataCombo1, sql, "gruppi", "gruppi")


        On Error Resume Next

        ' DataCombo2 starts with every subgroup, not filtered by group, until a group is committed
        ' in DataCombo1.
        sql = "SELECT Sottogruppi From gruppicoge "
        If Id_SedeGlobale > 1 Then
            sql = sql & vbCrLf & " WHERE idmacro =3 AND (IDGruppi like 'C.IV.%.2')"
        End If
        sql = sql & vbCrLf & " GROUP BY Sottogruppi  ORDER BY Sottogruppi"

        CaricaCB(DataCombo2, sql, "sottogruppi", "sottogruppi")

        On Error Resume Next
        ' Ridimensiona and Azzera run only after all combos are loaded.
        Ridimensiona()
        Azzera()

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub


    ''' <summary>
    ''' Clicking a Dettagli cell starts editing. Clicks on BExcl, CDir or CFix write the cell's
    ''' state straight to gruppicoge, and clicks on any other column are ignored.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick

        Dim StringaLegge As String

        On Error Resume Next
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If

        StringaLegge = DataGrid1.Columns(e.ColumnIndex).Name
        If StringaLegge = "Dettagli" Then
            DataGrid1.BeginEdit(True)
        Else
            If StringaLegge <> "BExcl" And StringaLegge <> "CDir" And StringaLegge <> "CFix" Then
                Exit Sub
            End If

            Dim i As Integer

            sql = sql & vbCrLf & " GruppiCoGe.Idmacro, "

            ' ControllaCheckCell's result is made non-negative, so -1 is stored as 1.
            i = ControllaCheckCell(DataGrid1, e.ColumnIndex)

            If i < 0 Then i = i * (-1)
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = DataGrid1.CurrentRow.Index

            ' CDir and CFix are stored as 0 unless the row's Idmacro is 4. For example, clicking
            ' CFix on a row with Idmacro 3 writes 0.
            If StringaLegge = "CDir" Or StringaLegge = "CFix" Then
                If Not DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Idmacro").Value = 4 Then
                    i = 0
                End If
            End If

            On Error Resume Next
            ' The grid column name is used as the database column, so these three grid columns
            ' must keep the names of the gruppicoge fields. The idGruppo value is placed without
            ' quotes.
            sql = "update Gruppicoge set " & StringaLegge & "= " & i
            sql = sql & vbCrLf & " where  idgruppo=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idGruppo").Value
            cn.Execute(sql)

            ' Ridimensiona runs after the update, and the first row is then deselected; Resume
            ' Next hides errors from either step.
            Ridimensiona()
            On Error Resume Next
            DataGrid1.Rows((0)).Selected = False
        End If
    End Sub

    ''' <summary>
    ''' Setting ThrowException to False stops grid data errors from raising exceptions.
    ''' </summary>
    Private Sub DataGrid1_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid1.DataError
        Dim RR As String
        RR = e.ToString
        e.ThrowException = False

    End Sub

    ''' <summary>
    ''' Before a cell edit, the scroll position, the current row, the row's IdAutonumber (into
    ''' N_riga) and the cell's current value (into SalvaValore) are recorded for the other handlers.
    ''' </summary>
    Private Sub DataGrid1_CellBeginEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrid1.CellBeginEdit
        Dim nomecampo As String

        ' PosDgv1 is set to 0 before Resume Next, so it stays 0 if reading CurrentRow fails below.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0


        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        ' When this row's IdAutonumber is empty, N_riga keeps the value from an earlier row.
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value) Then
            N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value 'idcoge
        End If
        nomecampo = DataGrid1.Columns(e.ColumnIndex).Name

        On Error Resume Next
        ' SalvaValore keeps the cell value from before the edit, read from row PosDgv1.
        SalvaValore = DataGrid1.Rows(PosDgv1).Cells(nomecampo).Value
    End Sub


End Class
