' Decides whether a value counts as empty, for plain values, ADO fields and WinForms controls
' alike. IsNt dispatches on the short name of the runtime type and treats zero, blank or
' placeholder text, False, unchecked boxes and unparseable dates as empty. Control values pass to
' IsNtTxtBox, IsNtCheckBox or IsNtComboBox, and one field type passes to IsNtDCombo. Each function
' starts from True, only evidence of content turns it False, and runtime errors are swallowed
' rather than raised.
Imports System.String
Module IsNothing
    ''' <summary>
    ''' Returns True for empty. Because varToTest is Object, the comparisons below such as = 0 or
    ''' Like are late bound and convert between strings, numbers and dates at run time.
    ''' </summary>
    Public Function IsNt(ByVal varToTest As System.Object) As Boolean

        ' With Resume Next, a failing comparison just skips to the next statement, so the result
        ' keeps whatever it held, often the default True.
        On Error Resume Next

        ' This is the default: a value whose type name no case below recognises, such as a Guid,
        ' ends up empty at the final Return.
        IsNt = True

        If varToTest = Nothing Then
            IsNt = True
        End If

        ' Nothing is empty, and returning here also keeps GetType from being called on a null
        ' reference.
        If varToTest Is Nothing Then Return IsNt
        Dim TheType As System.Type
        TheType = varToTest.GetType
        ' Type.Name is the short name without the namespace, e.g. "Int32" for an Integer, and the
        ' cases match those strings.
        Select Case TheType.Name

            Case "Field"
                ' An ADO field stands for its value, as in rs!Name.
                Return IsNt(varToTest.Value)

            Case "Empty"
                Return IsNt


            ' For a Keys value, any key other than None (0) counts as content. This case has no
            ' Return, so its result reaches the Return after End Select.
            Case "Keys"

                If varToTest <> 0 Then
                    IsNt = False
                End If

                If IsDBNull(varToTest) Then
                    IsNt = True
                    Return IsNt
                Else

                End If

            Case "Null"
                Return IsNt

            ' True means filled and False means empty.
            Case "Boolean"
                If varToTest Then
                    IsNt = False
                    Return IsNt
                Else
                    Return IsNt
                End If


            ' The value is handed to IsNtDCombo, which judges its text as it would a combo box.
            Case "InternalField"
                IsNt = IsNtDCombo(varToTest)
                Return IsNt
                If varToTest Then
                    IsNt = False
                    Return IsNt
                Else
                    Return IsNt
                End If

            ' Every numeric type name jumps to the shared zero test at CAMPO_NUMERICO.
            Case "Byte"
                GoTo CAMPO_NUMERICO
            Case "Short"
                GoTo CAMPO_NUMERICO
            Case "Integer"
                GoTo CAMPO_NUMERICO
            Case "Single"
                GoTo CAMPO_NUMERICO
            Case "Double"
                GoTo CAMPO_NUMERICO
            Case "Decimal"
                GoTo CAMPO_NUMERICO
            Case "14"
                GoTo CAMPO_NUMERICO
            Case "Int32"
                GoTo CAMPO_NUMERICO
            Case "Int16"
                GoTo CAMPO_NUMERICO
            Case "Int8"
                GoTo CAMPO_NUMERICO
            Case "Int64"
                GoTo CAMPO_NUMERICO
            Case "UInt32"
                GoTo CAMPO_NUMERICO
            Case "UInt16"
                GoTo CAMPO_NUMERICO
            Case "ULong"
                GoTo CAMPO_NUMERICO
            Case "UInt64"
                GoTo CAMPO_NUMERICO
            Case "UShort"
                GoTo CAMPO_NUMERICO
            Case "UInteger"
                GoTo CAMPO_NUMERICO


            ' Starts as filled. The string "0:00:00" converts to midnight of 1 January year 1,
            ' which is the DateTime default, so an unset DateTime counts as empty.
            Case "DateTime"
                IsNt = False
                If varToTest = "0:00:00" Then
                    IsNt = True
                End If
                If varToTest Like "00:00:00" Then
                    IsNt = True
                End If
                If varToTest Like "00/00/0000*" Then
                    IsNt = True
                End If
                If IsDate(varToTest) = False Then
                    IsNt = True
                    Return IsNt
                Else
                    Return IsNt
                End If

            ' Control cases delegate to the helper that judges that control's shown text or check
            ' state.
            Case "AxDataCombo"
                IsNt = IsNtComboBox(varToTest)
                Return IsNt

            Case "TextBox"
                IsNt = IsNtTxtBox(varToTest)
                Return IsNt

            Case "CheckBox"
                IsNt = IsNtCheckBox(varToTest)
                Return IsNt

            ' Order matters here. The Len test below sets False for any text other than "" or a
            ' single space, and every later test can only set True, so the placeholder list wins.
            ' For example, "0,00" becomes False there and True at the next test, while "  " (two
            ' spaces) or "0.00" stays False.
            Case "String"
                Select Case varToTest
                    Case Is = ""
                        IsNt = True
                End Select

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

                ' Any text that begins with 00/00/0000 counts as an empty date, whatever follows
                ' it.
                If varToTest Like "00/00/0000*" Then
                    IsNt = True
                End If
                If IsDBNull(varToTest) Then
                    IsNt = True
                End If

                Return IsNt
        End Select
        ' This is reached by unlisted types, which give True, and by Keys, which carries its own
        ' result.
        Return IsNt

' This is the shared numeric test: nonzero is filled and zero is empty. For example, 0.0 gives
' True and -3 gives False.
CAMPO_NUMERICO:
        If varToTest <> 0 Then
            IsNt = False
        End If

        If IsDBNull(varToTest) Then
            IsNt = True
            Return IsNt
        End If
        Return IsNt

    End Function

    ''' <summary>
    ''' Judges a TextBox by its Text. A valid date returns False at once, so the date patterns below
    ''' only see text that did not parse as a date. Numeric text is empty only when it equals zero.
    ''' A runtime error jumps to ExitF and returns the value reached so far.
    ''' </summary>
    Public Function IsNtTxtBox(ByVal VarToTest As System.Windows.Forms.TextBox) As Boolean
        IsNtTxtBox = True
        On Error GoTo ExitF
        Dim scriviD As String

        scriviD = VarToTest.Text

        If IsDate(scriviD) Then
            Dim MyDateVariable As DateTime
            MyDateVariable = CDate(scriviD)

            Return False
        End If
        If IsNumeric(scriviD) Then

            If scriviD <> 0 Then
                IsNtTxtBox = False
            End If


            If IsDBNull(scriviD) Then
                IsNtTxtBox = True
                Return IsNtTxtBox
            End If
            Return IsNtTxtBox
        Else
            If Len(scriviD) > 0 Then
                IsNtTxtBox = False
            End If


            If scriviD = "0:00:00" Then
                IsNtTxtBox = True
            End If
            If scriviD Like "00:00:00" Then
                IsNtTxtBox = True
            End If
            If scriviD Like "00/00/0000*" Then
                IsNtTxtBox = True
            End If
            If scriviD Like "00/*" Then
                IsNtTxtBox = True
            End If

            If scriviD Like "*/00/*" Then
                IsNtTxtBox = True
            End If
            If scriviD Like "*/*/0000*" Then
                IsNtTxtBox = True
            End If
            If scriviD = "" Then
                IsNtTxtBox = True
            End If

            If scriviD Is Nothing Then
                IsNtTxtBox = True
            End If

ExitF:

            Return IsNtTxtBox

        End If


    End Function

    ''' <summary>
    ''' Only the Checked state counts as filled, so Unchecked and Indeterminate both give True.
    ''' </summary>
    Public Function IsNtCheckBox(ByVal VarToTest As System.Windows.Forms.CheckBox) As Boolean
        IsNtCheckBox = True
        On Error GoTo ExitF

        If VarToTest.CheckState = System.Windows.Forms.CheckState.Checked Then
            IsNtCheckBox = False
        End If

ExitF:

        Return IsNtCheckBox

    End Function

    ''' <summary>
    ''' Uses the same rules as IsNtTxtBox, but the early date return needs exactly 10 characters, as
    ''' in "01/02/2020". A shorter valid date like "1/2/2020" falls through to the text checks,
    ''' where it is filled because it has characters and matches no pattern.
    ''' </summary>
    Public Function IsNtComboBox(ByVal VarToTest As System.Windows.Forms.ComboBox) As Boolean
        IsNtComboBox = True
        On Error GoTo ExitF
        Dim scriviD As String

        scriviD = VarToTest.Text

        If Len(scriviD) = 10 And IsDate(scriviD) Then
            Dim MyDateVariable As DateTime
            MyDateVariable = CDate(scriviD)

            Return False
        End If

        If IsNumeric(scriviD) Then

            If scriviD <> 0 Then
                IsNtComboBox = False
            End If


            If IsDBNull(scriviD) Then
                IsNtComboBox = True
                Return IsNtComboBox
            End If
            Return IsNtComboBox
        Else
            If Len(scriviD) > 0 Then
                IsNtComboBox = False
            End If

            ' This is a string comparison: text that sorts after "0" is marked filled before the
            ' placeholder tests can set it back to True.
            If scriviD > "0" Then
                IsNtComboBox = False
            End If

            If scriviD = "0:00:00" Then
                IsNtComboBox = True
            End If
            If scriviD Like "00:00:00" Then
                IsNtComboBox = True
            End If
            If scriviD Like "00/00/0000*" Then
                IsNtComboBox = True
            End If
            If scriviD Like "00/*" Then
                IsNtComboBox = True
            End If

            If scriviD Like "*/00/*" Then
                IsNtComboBox = True
            End If
            If scriviD Like "*/*/0000*" Then
                IsNtComboBox = True
            End If
            If scriviD = "" Then
                IsNtComboBox = True
            End If

            If scriviD Is Nothing Then
                IsNtComboBox = True
            End If

ExitF:

            Return IsNtComboBox

        End If


    End Function

    ''' <summary>
    ''' Applies the same checks as IsNtComboBox, and IsNt uses it for values whose type name is
    ''' InternalField.
    ''' </summary>
    Public Function IsNtDCombo(ByVal VarToTest As System.Windows.Forms.ComboBox) As Boolean
        IsNtDCombo = True
        On Error GoTo ExitF
        Dim scriviD As String

        scriviD = VarToTest.Text

        If Len(scriviD) = 10 And IsDate(scriviD) Then
            Dim MyDateVariable As DateTime
            MyDateVariable = CDate(scriviD)

            Return False
        End If

        If IsNumeric(scriviD) Then

            If scriviD <> 0 Then
                IsNtDCombo = False
            End If


            If IsDBNull(scriviD) Then
                IsNtDCombo = True
                Return IsNtDCombo
            End If
            Return IsNtDCombo
        Else
            If Len(scriviD) > 0 Then
                IsNtDCombo = False
            End If

            If scriviD > "0" Then
                IsNtDCombo = False
            End If

            If scriviD = "0:00:00" Then
                IsNtDCombo = True
            End If
            If scriviD Like "00:00:00" Then
                IsNtDCombo = True
            End If
            If scriviD Like "00/00/0000*" Then
                IsNtDCombo = True
            End If
            If scriviD Like "00/*" Then
                IsNtDCombo = True
            End If

            If scriviD Like "*/00/*" Then
                IsNtDCombo = True
            End If
            If scriviD Like "*/*/0000*" Then
                IsNtDCombo = True
            End If
            If scriviD = "" Then
                IsNtDCombo = True
            End If

            If scriviD Is Nothing Then
                IsNtDCombo = True
            End If

ExitF:

            Return IsNtDCombo

        End If

    End Function


End Module
