' Builds part of a SQL filter from a bank of check boxes. CaricaCBLFiltri maps an index to one
' check box and, when that box is checked, hands off to CaricaCBLFilto, which appends an account
' condition to the shared sql field. Neither method returns a value: both work on class-level
' state (sql and the start position PosL). The caller must therefore set sql and PosL first and
' read sql afterwards. Repeated calls chain conditions with Or after a single opening parenthesis.
Partial Friend Class MovimentiFondi
    Inherits System.Windows.Forms.Form

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Tests the check box tied to index II and, only if it is checked, forwards both arguments
    ''' unchanged to CaricaCBLFilto.
    ''' </summary>
    Private Sub CaricaCBLFiltri(Pos As Integer, II As Integer)
        ' An index outside 0 to 44 matches no case and leaves sql unchanged. An unchecked or
        ' indeterminate box also adds nothing, since only CheckState.Checked passes.
        Select Case II

            ' Indexes 0 to 22 map in order to CheckCBL77 through CheckCBL99; for example, index 5
            ' tests CheckCBL82.
            Case 0
                If CheckCBL77.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 1
                If CheckCBL78.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 2
                If CheckCBL79.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 3
                If CheckCBL80.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 4
                If CheckCBL81.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 5
                If CheckCBL82.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 6
                If CheckCBL83.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 7
                If CheckCBL84.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 8
                If CheckCBL85.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 9
                If CheckCBL86.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 10
                If CheckCBL87.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 11
                If CheckCBL88.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 12
                If CheckCBL89.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 13
                If CheckCBL90.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 14
                If CheckCBL91.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 15
                If CheckCBL92.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 16
                If CheckCBL93.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 17
                If CheckCBL94.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 18
                If CheckCBL95.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 19
                If CheckCBL96.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 20
                If CheckCBL97.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 21
                If CheckCBL98.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 22
                If CheckCBL99.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            ' From index 23 the mapping restarts at CheckCBL46, so indexes 23 to 44 cover
            ' CheckCBL46 through CheckCBL67.
            Case 23
                If CheckCBL46.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 24
                If CheckCBL47.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 25
                If CheckCBL48.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 26
                If CheckCBL49.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 27
                If CheckCBL50.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 28
                If CheckCBL51.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 29
                If CheckCBL52.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 30
                If CheckCBL53.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 31
                If CheckCBL54.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 32
                If CheckCBL55.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 33
                If CheckCBL56.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 34
                If CheckCBL57.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 35
                If CheckCBL58.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 36
                If CheckCBL59.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 37
                If CheckCBL60.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 38
                If CheckCBL61.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 39
                If CheckCBL62.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 40
                If CheckCBL63.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 41
                If CheckCBL64.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 42
                If CheckCBL65.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 43
                If CheckCBL66.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)

            Case 44
                If CheckCBL67.CheckState = CheckState.Checked Then CaricaCBLFilto(Pos, II)
        End Select
    End Sub

    ''' <summary>
    ''' Appends one condition of the form P.IDConto = value to sql. It is preceded by an opening
    ''' parenthesis or by Or, depending on whether the text of sql from PosL onward already holds a
    ''' condition. The value comes from CaricaValoreZero, called with elencofondi, idconto, id and
    ''' the index II.
    ''' </summary>
    Private Sub CaricaCBLFilto(Pos As Integer, II As Integer)
        Dim ok As Boolean
        ' cntpri is fixed at True, so the comparison below only asks whether ok became True.
        Dim cntpri As Boolean = True

        ' Each search starts at character PosL of sql and uses text comparison, so case is
        ' ignored. PosL must be at least 1, and a PosL past the end of sql finds nothing. Any one
        ' of the three markers is enough to treat the group as already opened.
        If InStr(PosL, sql, "P.IDConto =", CompareMethod.Text) > 0 Then ok = True
        If InStr(PosL, sql, "(", CompareMethod.Text) > 0 Then ok = True
        If InStr(PosL, sql, "Or", CompareMethod.Text) > 0 Then ok = True

        ' Example: with nothing after PosL, the first call writes ( and then P.IDConto = a. A
        ' second call then finds ( and P.IDConto =, so it writes Or and then P.IDConto = b.
        If cntpri = ok Then
            sql = sql & vbCrLf & " Or"
        Else
            sql = sql & vbCrLf & " ("
        End If

        ' Each piece goes on its own line through vbCrLf, with a leading space so adjacent tokens
        ' stay apart. No closing parenthesis is written here, so the group opened by the first
        ' call remains open in sql.
        sql = sql & vbCrLf & " P.IDConto = " & CaricaValoreZero("elencofondi", "idconto", "id", II)

    End Sub


#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

End Class
