''' <summary>
''' Decides whether a value or a form control counts as not filled in, returning True for empty.
''' IsNt picks a test by the short name of the runtime type. Strings and combo boxes are compared
''' against a list of placeholder texts such as "0,00" or "00/00/0000". Numbers and Keys count as
''' empty when zero, and Boolean when False. Text boxes and check boxes go to the two helpers below,
''' and ADO fields are tested by their value. Types with no matching case count as empty.
''' </summary>
Module IsNothing
    '========================================================================
    'externe aufgerufene Routine in Form : Anmeldung
    '========================================================================

    Public Function IsNt(ByVal VarToTest As Object) As Boolean
        ' Errors from the late-bound comparisons below are skipped and the next statement runs, so
        ' such an exception does not reach the caller.
        On Error Resume Next
        Dim msg As String
        Err.Clear()

        ' The result starts as empty, and branches only clear it when they find real content.
        Dim blnIsNt As Boolean = True
        If VarToTest = Nothing Then
        End If
        If VarToTest Is Nothing Then Return blnIsNt

        ' Dispatch uses Type.Name, not FullName, so System.String matches "String" and a Windows
        ' Forms TextBox matches "TextBox".
        Dim varTypname As Type = VarToTest.GetType
        Dim Y As Type = varTypname
        Y = Nothing
        '====================================
        Select Case varTypname.Name
            '====================================
            Case "Field"
                ' An ADO field stands for its value, as in rs!Name.
                Return IsNt(VarToTest.Value)
            Case "Empty"
                Return blnIsNt
            ' Applies the same placeholder list as the String case, but to the control object
            ' itself through late binding.
            Case "ComboBox"
                msg = VarToTest.ToString
                If msg = Nothing Then
                    blnIsNt = True
                End If

                If Len(VarToTest) <> 0 And VarToTest <> " " Then
                    blnIsNt = False
                End If
                'now check that an entry is done by user
                If Len(VarToTest) = 0 Or VarToTest = "" Or VarToTest = " " Then
                    blnIsNt = True
                End If
                'prüfen ob Wert ungültig
                If Len(VarToTest) = 0 Or VarToTest = "0,00" Then
                    blnIsNt = True
                End If
                If VarToTest = "0,000" Or VarToTest = "0,0000" Then
                    blnIsNt = True
                End If
                If VarToTest = "No" Then
                    blnIsNt = True
                End If
                If VarToTest = "0,000000" Or VarToTest = "0,00000" Then
                    blnIsNt = True
                End If
                If VarToTest = ",00" Then
                    blnIsNt = True
                End If
                If VarToTest = "0" Then
                    blnIsNt = True
                End If
                If VarToTest = "" Then
                    blnIsNt = True
                End If
                If VarToTest = "00" Then
                    blnIsNt = True
                End If
                If VarToTest = "0:00:00" Then
                    blnIsNt = True
                End If
                If VarToTest = "000" Then
                    blnIsNt = True
                End If
                If VarToTest = "0000" Then
                    blnIsNt = True
                End If
                If VarToTest Like "00/00/0000*" Then
                    blnIsNt = True
                End If

                If IsDBNull(VarToTest) Then
                    blnIsNt = True
                    Return blnIsNt
                End If
                Return blnIsNt

            ' A zero key value counts as empty and any other value as filled.
            Case "Keys"
                If VarToTest <> 0 Then
                    blnIsNt = False
                End If
                If IsDBNull(VarToTest) Then
                    blnIsNt = True
                    Return blnIsNt
                Else
                    Return blnIsNt
                End If
            Case "Null"
                Return blnIsNt
            ' False counts as empty and True as filled.
            Case "Boolean"
                If VarToTest Then
                    blnIsNt = False
                    Return blnIsNt
                Else
                    Return blnIsNt
                End If
            ' Zero counts as empty, so 0 gives True while 5 or -2.5 gives False. IsDBNull is False
            ' for a boxed number, so the second If just returns the zero test.
            Case "Byte", "Short", "Integer", "Single", "Double", "Decimal", "14", "Int32", "Int16", "Int8", "Int64", "UInt32", "UInt16", "ULong", "UInt64", "UShort", "UInteger"
                If VarToTest <> 0 Then
                    blnIsNt = False
                End If
                If IsDBNull(VarToTest) Then
                    blnIsNt = True
                    Return blnIsNt
                Else
                    Return blnIsNt
                End If
            ' A date starts as filled and is set back to empty only when it matches the zero time
            ' or a zero-date pattern, compared through late-bound Date/String conversion.
            Case "DateTime"
                blnIsNt = False
                If VarToTest = "0:00:00" Then blnIsNt = True
                If VarToTest Like "00:00:00" Then blnIsNt = True
                If VarToTest Like "00/00/0000*" Then
                    blnIsNt = True
                End If

                ' A DateTime value passes IsDate, so this returns the result of the checks above.
                If Not IsDate(VarToTest) Then
                    blnIsNt = True
                    Return blnIsNt
                Else
                    Return blnIsNt
                End If
            Case "TextBox"
                ' Text boxes are judged by their Text in IsNtTxtBox.
                blnIsNt = IsNtTxtBox(VarToTest)
                Return blnIsNt
            Case "CheckBox"
                'here can be used the TAG property as default for the entry
                blnIsNt = IsNtCheckBox(VarToTest)
                Return blnIsNt
            Case "String"
                msg = VarToTest
                If msg = Nothing Then
                    blnIsNt = True
                End If

                ' Any text other than empty or a single space first marks the value filled. Every
                ' check after this can only set it back to empty, so a listed placeholder always
                ' wins: "abc" ends False, "0,00" ends True.
                If Len(VarToTest) <> 0 And VarToTest <> " " Then
                    blnIsNt = False
                End If
                'now check that an entry is done by user
                If Len(VarToTest) = 0 Or VarToTest = "" Or VarToTest = " " Then
                    blnIsNt = True
                End If
                'prüfen ob Wert ungültig
                If Len(VarToTest) = 0 Or VarToTest = "0,00" Then
                    blnIsNt = True
                End If
                If VarToTest = "0,000" Or VarToTest = "0,0000" Then
                    blnIsNt = True
                End If
                If VarToTest = "No" Then
                    blnIsNt = True
                End If
                If VarToTest = "0,000000" Or VarToTest = "0,00000" Then
                    blnIsNt = True
                End If
                If VarToTest = ",00" Then
                    blnIsNt = True
                End If
                If VarToTest = "0" Then
                    blnIsNt = True
                End If
                If VarToTest = "" Then
                    blnIsNt = True
                End If
                If VarToTest = "00" Then
                    blnIsNt = True
                End If
                If VarToTest = "0:00:00" Then
                    blnIsNt = True
                End If
                If VarToTest = "00:00:00" Then
                    blnIsNt = True
                End If
                If VarToTest = "000" Then
                    blnIsNt = True
                End If
                If VarToTest = "0000" Then
                    blnIsNt = True
                End If
                ' Like matches the digits and slashes literally and * as any tail, so "00/00/0000
                ' 12:00" is empty while "00/00/2020" is not.
                If VarToTest Like "00/00/0000*" Then
                    blnIsNt = True
                End If

                If IsDBNull(VarToTest) Then
                    blnIsNt = True
                End If
                Return blnIsNt
        End Select
        ' Reached for type names that no Case handles, returning the initial True.
        Return blnIsNt
    End Function

    Public Function IsNtTxtBox(ByVal VarToTest As Object) As Boolean
        'now check that an entry is done by user
        'alle andere Werte gibt es nicht in VB200, aber IsNothing() unterscheidet sich von VBA
        'daher muss anders geprüft werden

        IsNtTxtBox = True
        ' Any error, such as an object without a Text member, jumps to the end label and returns
        ' the result set so far, which starts as True.
        On Error GoTo AssignErr
        Dim x As String

        x = VarToTest.Text
        ' Text that parses as a date counts as filled at once, before the placeholder patterns
        ' below are tried.
        If IsDate(x) Then
            Dim y As Date = CDate(x) : Return False
        ElseIf IsNumeric(x) Then
            ' Nonzero numeric text is filled and zero stays empty, so "12" gives False and "0"
            ' gives True. A string is never DBNull, so the function exits here with that result.
            If CDbl(x) <> 0 Then IsNtTxtBox = False
            If IsDBNull(x) Then Return True Else Exit Function
        End If
        ' Other non-empty text is filled unless it matches a zero day, month, year or time
        ' pattern. For example, "00/05/2020" and "12/00/2020" give True, and "abc" gives False.
        If Len(x) > 0 Then IsNtTxtBox = False
        If x = "0:00:00" Then IsNtTxtBox = True
        If x Like "00:00:00" Then IsNtTxtBox = True
        If x Like "00/00/0000*" Then IsNtTxtBox = True
        If x Like "00/*" Then IsNtTxtBox = True
        If x Like "*/00/*" Then IsNtTxtBox = True
        If x Like "*/*/0000*" Then IsNtTxtBox = True
        If x = "" Then IsNtTxtBox = True
        If x Is Nothing Then IsNtTxtBox = True

AssignErr:
    End Function

    ''' <summary>
    ''' Checked counts as filled; Unchecked and Indeterminate count as empty, as does any error,
    ''' which keeps the initial True.
    ''' </summary>
    Public Function IsNtCheckBox(ByVal VarToTest As System.Windows.Forms.CheckBox) As Boolean
        'checkbox testen

        IsNtCheckBox = True
        On Error GoTo AssignErr

        If VarToTest.CheckState = CheckState.Checked Then IsNtCheckBox = False

AssignErr:
    End Function

End Module
