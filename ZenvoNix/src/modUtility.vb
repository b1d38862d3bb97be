''' <summary>
''' Decides whether a value or a WinForms control holds something, returning True when it counts as
''' empty. IsNt branches on the runtime type name and applies its own rules to strings, combo boxes,
''' keys, booleans, numbers and dates. It hands TextBox and CheckBox values to IsNtTxtBox and
''' IsNtCheckBox, which read the control's text or check state. All three functions start from True
''' and clear it only when content is found, so a type IsNt does not list reports empty.
''' </summary>
Module modUtility
    Public Function IsNt(ByVal varToTest) As Boolean

        ' Errors from comparing or converting an unsuitable value are skipped, so a test that
        ' fails leaves IsNt as it was.
        On Error Resume Next

        Err.Clear()
        IsNt = True

        If varToTest = vbNullString Then
            IsNt = True
        End If

        ' Branches on the CLR type name, such as "Int32" or "String"; a type not listed here keeps
        ' the default True.
        Select Case varToTest.GetType().Name
            Case "Empty"
                Exit Function

            Case "ComboBox"
                Dim varToTestStr As String
                ' A combo box is judged by its Text, through the same placeholder list as the
                ' String case except "00:00:00".
                varToTest = CStr(varToTest.Text)
                varToTestStr = varToTest
                If varToTestStr = Nothing Then IsNt = True
                ' Non-blank text first clears the flag, then each later test can set it back; for
                ' example "0,00" ends True and "12" ends False.
                If Len(varToTest) <> 0 And varToTest <> " " Then
                    IsNt = False
                End If
                If Len(varToTest) = 0 Or varToTest = "" Or varToTest = " " Then
                    IsNt = True
                End If
                If Len(varToTest) = 0 Or varToTest = "0,00" Then
                    IsNt = True
                End If
                If varToTest = "0,000" Or varToTest = "0,0000" Then
                    IsNt = True
                End If
                If varToTest = "No" Then
                    IsNt = True
                End If
                If varToTest = "0,000000" Or varToTest = "0,00000" Then
                    IsNt = True
                End If
                If varToTest = ",00" Then
                    IsNt = True
                End If
                If varToTest = "0" Then
                    IsNt = True
                End If
                If varToTest = "" Then
                    IsNt = True
                End If
                If varToTest = "00" Then
                    IsNt = True
                End If
                If varToTest = "0:00:00" Then
                    IsNt = True
                End If
                If varToTest = "000" Then
                    IsNt = True
                End If
                If varToTest = "0000" Then
                    IsNt = True
                End If
                If varToTest Like "00/00/0000*" Then
                    IsNt = True
                End If
                If IsDBNull(varToTest) Then
                    IsNt = True
                    Exit Function
                Else

                End If

            Case "Keys"
                ' Any non-zero key value counts as content.
                If varToTest <> 0 Then IsNt = False
                If IsDBNull(varToTest) Then
                    IsNt = True
                    Exit Function
                Else

                End If

            Case "Null"
                Exit Function
            Case "Boolean"
                ' Only True counts as content; False stays empty.
                If Not varToTest = CBool(0) Then
                    IsNt = False
                    Exit Function
                End If

            Case "Byte", "Short", "Integer", "Single", "Double", "Decimal", "14", "Int32", "Int16", _
                    "Int8", "Int64", "UInt32", "UInt16", "ULong", "UInt64", "UShort", "UInteger"
                ' Non-zero numbers count as content: 5 gives False, while 0 keeps True.
                If Not varToTest = CInt(0) Then IsNt = False
                If IsDBNull(varToTest) Then
                    IsNt = True
                    Exit Function
                Else
                End If

            Case "DateTime"
                ' A date starts as content and becomes empty only when it matches a midnight-only
                ' or zero-date pattern, or when IsDate rejects it.
                IsNt = False
                If varToTest = "0:00:00" Then IsNt = True
                If varToTest Like "00:00:00" Then IsNt = True
                If varToTest Like "00/00/0000*" Then IsNt = True
                If Not IsDate(varToTest) Then
                    IsNt = True
                    Exit Function
                Else
                End If

            Case "TextBox"
                ' Controls go to their own helpers, whose result replaces the default.
                IsNt = IsNtTxtBox(varToTest)


            Case "CheckBox"
                IsNt = IsNtCheckBox(varToTest)

            Case "String"
                Dim varToTestStr As String
                ' Nothing and blank strings stay True, and so do the listed zero placeholders; for
                ' example "No", "0:00:00" and "00/00/0000 x" give True, while "abc" gives False.
                varToTestStr = varToTest
                If varToTestStr = Nothing Then IsNt = True
                If Len(varToTest) <> 0 And varToTest <> " " Then
                    IsNt = False
                End If
                If Len(varToTest) = 0 Or varToTest = "" Or varToTest = " " Then
                    IsNt = True
                End If
                If Len(varToTest) = 0 Or varToTest = "0,00" Then
                    IsNt = True
                End If
                If varToTest = "0,000" Or varToTest = "0,0000" Then
                    IsNt = True
                End If
                If varToTest = "No" Then
                    IsNt = True
                End If
                If varToTest = "0,000000" Or varToTest = "0,00000" Then
                    IsNt = True
                End If
                If varToTest = ",00" Then
                    IsNt = True
                End If
                If varToTest = "0" Then
                    IsNt = True
                End If
                If varToTest = "" Then
                    IsNt = True
                End If
                If varToTest = "00" Then
                    IsNt = True
                End If
                If varToTest = "0:00:00" Then
                    IsNt = True
                End If
                If varToTest = "00:00:00" Then
                    IsNt = True
                End If
                If varToTest = "000" Then
                    IsNt = True
                End If
                If varToTest = "0000" Then
                    IsNt = True
                End If
                If varToTest Like "00/00/0000*" Then
                    IsNt = True
                End If
                If IsDBNull(varToTest) Then
                    IsNt = True
                End If

        End Select
    End Function
    Public Function IsNtTxtBox(ByVal VarToTest) As Boolean

        IsNtTxtBox = True

        ' Any error jumps to the end and returns the flag as set so far, which is True if the
        ' error comes before any test.
        On Error GoTo err1

        Dim VarToTestStr As String
        VarToTestStr = CStr(VarToTest.Text)

        ' Text that parses as a date returns False at once and skips the zero-pattern checks at
        ' the end.
        If IsDate(VarToTestStr) Then
            Dim DateVarToTest As Date
            DateVarToTest = CDate(VarToTestStr)
            IsNtTxtBox = False

            GoTo endFunct
        ElseIf IsNumeric(VarToTestStr) Then

            ' A zero value such as "0" or "0.00" keeps True; any other number clears it.
            If CDbl(VarToTestStr) = 0 Then
            Else
                IsNtTxtBox = False
            End If

            If IsDBNull(VarToTestStr) Then
                IsNtTxtBox = True
            Else

            End If
        Else
            ' Other non-empty text counts as content unless it is a midnight time string.
            If len(VarToTestStr) > 0 then
            IsNtTxtBox = False
            End If
            If VarToTestStr = "0:00:00" Then IsNtTxtBox = True
            If VarToTestStr Like "00:00:00" Then IsNtTxtBox = True

        End If

        If VarToTestStr Like "00/00/0000*" Then IsNtTxtBox = True

        If VarToTestStr Like "00/*" Then IsNtTxtBox = True
        If VarToTestStr Like "*/00/*" Then IsNtTxtBox = True
        If VarToTestStr Like "*/*/0000*" Then IsNtTxtBox = True
        If VarToTestStr = "" Then IsNtTxtBox = True
        If VarToTestStr Is Nothing Then IsNtTxtBox = True

err1:

endFunct:

    End Function

    ''' <summary>
    ''' Checked is the only state counted as content, so Unchecked and Indeterminate return True; an
    ''' error, such as a missing control, jumps past the test and also returns True.
    ''' </summary>
    Public Function IsNtCheckBox(ByVal VarToTest As System.Windows.Forms.CheckBox) As Boolean
        IsNtCheckBox = True
        On Error GoTo endFunct
        If VarToTest.CheckState = CheckState.Checked Then IsNtCheckBox = False
endFunct:
    End Function

End Module
