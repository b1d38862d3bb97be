''' <summary>
''' Validates Italian tax codes in two forms: a 16-character code made of letters and digits, and an
''' 11-digit code. Each validator splits the code into single characters in a 1-based array and
''' checks its last character against a value computed from the other characters. CFISC and
''' ControllaPIva show a message box when the check fails. F_CheckCFISC and F_CheckPIva run the same
''' checks silently and return the result. Each 16-character validator hands a code with no letters
''' and exactly 11 characters to its 11-digit counterpart.
''' </summary>
Module ControllaCodiciFiscali
    ''' <summary>
    ''' Set to False by both 11-digit validators when they find a letter; nothing in this module
    ''' reads it back.
    ''' </summary>
    Dim FlagLettere As Boolean

    ''' <summary>
    ''' Reports the result through the ByRef flag. On the early exits for a missing or empty code,
    ''' and on the no-letter path for lengths other than 11, flag keeps whatever value the caller
    ''' passed in.
    ''' </summary>
    Public Sub CFISC(ByRef Codice As String, ByRef flag As Boolean)
        If IsNothing.IsNt(Codice) Then Exit Sub
        ' ParoleI maps A–Z to 1–26 and 0–9 to 27–36. Cifre holds the value each of those
        ' characters adds when it sits at an odd position.
        Dim ParoleI(36), Cifre(72) As String
        ParoleI(1) = "A"
        ParoleI(2) = "B"
        ParoleI(3) = "C"
        ParoleI(4) = "D"
        ParoleI(5) = "E"
        ParoleI(6) = "F"
        ParoleI(7) = "G"
        ParoleI(8) = "H"
        ParoleI(9) = "I"
        ParoleI(10) = "J"
        ParoleI(11) = "K"
        ParoleI(12) = "L"
        ParoleI(13) = "M"
        ParoleI(14) = "N"
        ParoleI(15) = "O"
        ParoleI(16) = "P"
        ParoleI(17) = "Q"
        ParoleI(18) = "R"
        ParoleI(19) = "S"
        ParoleI(20) = "T"
        ParoleI(21) = "U"
        ParoleI(22) = "V"
        ParoleI(23) = "W"
        ParoleI(24) = "X"
        ParoleI(25) = "Y"
        ParoleI(26) = "Z"
        ParoleI(27) = "0"
        ParoleI(28) = "1"
        ParoleI(29) = "2"
        ParoleI(30) = "3"
        ParoleI(31) = "4"
        ParoleI(32) = "5"
        ParoleI(33) = "6"
        ParoleI(34) = "7"
        ParoleI(35) = "8"
        ParoleI(36) = "9"
        Cifre(1) = "01"
        Cifre(2) = "00"
        Cifre(3) = "05"
        Cifre(4) = "07"
        Cifre(5) = "09"
        Cifre(6) = "13"
        Cifre(7) = "15"
        Cifre(8) = "17"
        Cifre(9) = "19"
        Cifre(10) = "21"
        Cifre(11) = "02"
        Cifre(12) = "04"
        Cifre(13) = "18"
        Cifre(14) = "20"
        Cifre(15) = "11"
        Cifre(16) = "03"
        Cifre(17) = "06"
        Cifre(18) = "08"
        Cifre(19) = "12"
        Cifre(20) = "14"
        Cifre(21) = "16"
        Cifre(22) = "10"
        Cifre(23) = "22"
        Cifre(24) = "25"
        Cifre(25) = "24"
        Cifre(26) = "23"
        ' Entries 27–36 repeat entries 1–10, so the digits 0–9 score the same as the letters A–J.
        Cifre(27) = "01"
        Cifre(28) = "00"
        Cifre(29) = "05"
        Cifre(30) = "07"
        Cifre(31) = "09"
        Cifre(32) = "13"
        Cifre(33) = "15"
        Cifre(34) = "17"
        Cifre(35) = "19"
        Cifre(36) = "21"

        Dim Parole(32) As String

        If Codice = "" Then Exit Sub

        ' Characters past the end of a short code come back from Mid as "", so those slots never
        ' match ParoleI.
        i = 1
        Do
            Parole(i) = Mid(Codice, i, 1)
            i = i + 1
        Loop While i < 17
        Dim a, b, c As Short
        Dim k As Short = 0

' Scans positions 1–16 and starts the checksum at the first letter found; only a code with no
' letter at all takes the Else branch.
Uscita:
        k = k + 1
        If (Parole(k) >= "A") And (Parole(k) <= "Z") Then

        Else
            If k < 16 Then GoTo Uscita
            ' An 11-character code without letters is delegated, and ControllaPIva sets flag and
            ' shows its own message.
            If Len(Codice) = 11 Then
                ControllaPIva(Codice, flag)
                Exit Sub
            Else
                GoTo Uscita2
            End If
        End If
        a = 0
        k = 0
' Even positions 2, 4, …, 14 add their plain value. Any character missing from ParoleI, including
' "" from a short code, fails the check.
Uscita1:
        k = k + 2
        i = 0
Uscita3:
        i = i + 1
        If Parole(k) = ParoleI(i) Then

        Else
            If i < 36 Then GoTo Uscita3
            flag = False
            GoTo Uscita2
        End If
        ' The mapping gives A=0 … Z=25 and digits 0–9 the values 0–9. For example, "C" has i=3 and
        ' adds 2, and "7" has i=34, which becomes 8 and then adds 7.
        If i > 26 Then i = i - 26
        i = i - 1
        a = a + i
        If k < 14 Then GoTo Uscita1
        k = -1
' Odd positions 1, 3, …, 15 add the weighted value from Cifre; the string converts to a number on
' addition.
Uscita4:
        k = k + 2
        i = 0
Uscita5:
        i = i + 1
        If Parole(k) = ParoleI(i) Then

        Else
            If i < 36 Then GoTo Uscita5
            flag = False
            GoTo Uscita2
        End If
        a = a + Cifre(i)
        If k < 15 Then GoTo Uscita4
        ' These steps compute a mod 26 plus 1. For example, a=53 gives b=52 and c=2, so position
        ' 16 must be "B".
        b = a \ 26
        b = b * 26
        c = a - b
        c = c + 1
        flag = True
        If Parole(16) <> ParoleI(c) Then flag = False
Uscita2:
        If flag = False Then
            MsgBox("Codice fiscale formalmente ERRATO")
        End If
    End Sub

    ''' <summary>
    ''' Works on an 11-digit code. Because Codice is ByRef, the zero padding added here also changes
    ''' the caller's variable.
    ''' </summary>
    Public Sub ControllaPIva(ByRef Codice As String, ByRef DIGIT As Boolean)
        Dim CifreI(10), Cifre(72), Parole(11) As String
        If IsNothing.IsNt(Codice) Then Exit Sub
        ' A short code is left-padded. For example, "123" becomes "00000000123". Only the first 11
        ' characters of a longer code are read.
        Stringa = "00000000000" 'DOPO LAVORO DI CONTROLLO SULLA LUNGHEZZA DEL CODICE
        If Len(Codice) < 11 Then
            Codice = Mid(Stringa, 1, 11 - Len(Codice)) & Codice
        End If
        CifreI(1) = "0"
        CifreI(2) = "1"
        CifreI(3) = "2"
        CifreI(4) = "3"
        CifreI(5) = "4"
        CifreI(6) = "5"
        CifreI(7) = "6"
        CifreI(8) = "7"
        CifreI(9) = "8"
        CifreI(10) = "9"

        ' From here on, a failed conversion of a non-digit character moves on to the next
        ' statement instead of stopping the routine.
        On Error Resume Next
        i = 1
        Do
            Parole(i) = Mid(Codice, i, 1)
            i = i + 1
        Loop While i < 12
        Dim a As Short
        Dim c As Short = 0
' Any character at "A" or above jumps straight to the end without setting DIGIT, so the message
' then depends on the value the caller passed in.
Usci5:
        c = c + 1
        If Parole(c) < "A" Then
        Else
            FlagLettere = False
            GoTo Usci4
        End If
        If c < 11 Then GoTo Usci5
        a = 0
        c = 0
' Even positions 2–10 are doubled, and a result of 10 or more adds its two digits. For example, 7
' becomes 14, which adds 1+4=5.
Usci1:
        c = c + 2
        i = 0
        i = CShort(Parole(c))
        Dim f As Short
        f = i * 2
        If f < 10 Then
            a = a + f
            GoTo Usci2
        End If
        Dim j As Integer = 0
        j = Left(f, 1)
        a = a + j
        j = Right(f, 1)
        a = a + j
Usci2:
        If c < 10 Then GoTo Usci1
        c = -1
' Odd positions 1–9 are added unchanged.
Usci3:
        c = c + 2
        a = a + Parole(c)
        If c < 9 Then GoTo Usci3
        Dim b As Short
        ' The check digit is 10 minus the last digit of the sum. For example, a=43 gives b=7, so
        ' the 11th character must be "7".
        If IsNothing.IsNt(Right(a, 1)) = False Then
            b = 10 - Right(a, 1)
        Else
            b = 0
        End If
        DIGIT = True
        If Parole(11) <> b Then DIGIT = False
Usci4:
        If DIGIT = True Then Exit Sub
        MsgBox("Codice fiscale formalmente ERRATO")
    End Sub

    ''' <summary>
    ''' Silent counterpart of CFISC that returns the result. It returns False on a missing or empty
    ''' code and on an unknown character. An 11-character code with no letters is passed to
    ''' F_CheckPIva.
    ''' </summary>
    Public Function F_CheckCFISC(ByRef Codice As String) As Boolean
        Dim DIGIT As Boolean = False
        If IsNothing.IsNt(Codice) Then Exit Function

        Dim ParoleI(36), Cifre(72) As String
        ParoleI(1) = "A"
        ParoleI(2) = "B"
        ParoleI(3) = "C"
        ParoleI(4) = "D"
        ParoleI(5) = "E"
        ParoleI(6) = "F"
        ParoleI(7) = "G"
        ParoleI(8) = "H"
        ParoleI(9) = "I"
        ParoleI(10) = "J"
        ParoleI(11) = "K"
        ParoleI(12) = "L"
        ParoleI(13) = "M"
        ParoleI(14) = "N"
        ParoleI(15) = "O"
        ParoleI(16) = "P"
        ParoleI(17) = "Q"
        ParoleI(18) = "R"
        ParoleI(19) = "S"
        ParoleI(20) = "T"
        ParoleI(21) = "U"
        ParoleI(22) = "V"
        ParoleI(23) = "W"
        ParoleI(24) = "X"
        ParoleI(25) = "Y"
        ParoleI(26) = "Z"
        ParoleI(27) = "0"
        ParoleI(28) = "1"
        ParoleI(29) = "2"
        ParoleI(30) = "3"
        ParoleI(31) = "4"
        ParoleI(32) = "5"
        ParoleI(33) = "6"
        ParoleI(34) = "7"
        ParoleI(35) = "8"
        ParoleI(36) = "9"
        Cifre(1) = "01"
        Cifre(2) = "00"
        Cifre(3) = "05"
        Cifre(4) = "07"
        Cifre(5) = "09"
        Cifre(6) = "13"
        Cifre(7) = "15"
        Cifre(8) = "17"
        Cifre(9) = "19"
        Cifre(10) = "21"
        Cifre(11) = "02"
        Cifre(12) = "04"
        Cifre(13) = "18"
        Cifre(14) = "20"
        Cifre(15) = "11"
        Cifre(16) = "03"
        Cifre(17) = "06"
        Cifre(18) = "08"
        Cifre(19) = "12"
        Cifre(20) = "14"
        Cifre(21) = "16"
        Cifre(22) = "10"
        Cifre(23) = "22"
        Cifre(24) = "25"
        Cifre(25) = "24"
        Cifre(26) = "23"
        Cifre(27) = "01"
        Cifre(28) = "00"
        Cifre(29) = "05"
        Cifre(30) = "07"
        Cifre(31) = "09"
        Cifre(32) = "13"
        Cifre(33) = "15"
        Cifre(34) = "17"
        Cifre(35) = "19"
        Cifre(36) = "21"

        Dim Parole(32) As String

        If Codice = "" Then Exit Function

        Dim i As Short
        i = 1
        Do
            Parole(i) = Mid(Codice, i, 1)
            i = i + 1
        Loop While i < 17
        Dim a, b, c As Short
        Dim k As Short = 0

Uscita:
        k = k + 1
        If (Parole(k) >= "A") And (Parole(k) <= "Z") Then

        Else
            If k < 16 Then GoTo Uscita
            If Len(Codice) = 11 Then
                Return F_CheckPIva(Codice)
            Else
                GoTo Uscita2
            End If
        End If
        a = 0
        k = 0
Uscita1:
        k = k + 2
        i = 0
Uscita3:
        i = i + 1
        If Parole(k) = ParoleI(i) Then

        Else
            If i < 36 Then GoTo Uscita3
            DIGIT = False
            GoTo Uscita2
        End If
        If i > 26 Then i = i - 26
        i = i - 1
        a = a + i
        If k < 14 Then GoTo Uscita1
        k = -1
Uscita4:
        k = k + 2
        i = 0
Uscita5:
        i = i + 1
        If Parole(k) = ParoleI(i) Then

        Else
            If i < 36 Then GoTo Uscita5
            DIGIT = False
            GoTo Uscita2
        End If
        a = a + Cifre(i)
        If k < 15 Then GoTo Uscita4
        b = a \ 26
        b = b * 26
        c = a - b
        c = c + 1
        DIGIT = True
        If Parole(16) <> ParoleI(c) Then DIGIT = False
' Every path that does not return early ends here, and DIGIT is True only when the computed letter
' matches position 16.
Uscita2:
        Return DIGIT
    End Function

    ''' <summary>
    ''' Silent counterpart of ControllaPIva. It pads the caller's ByRef code the same way and
    ''' returns False when any character is "A" or above.
    ''' </summary>
    Public Function F_CheckPIva(ByRef Codice As String) As Boolean
        Dim CifreI(10), Cifre(72), Parole(11) As String
        If IsNothing.IsNt(Codice) Then Return False
        Dim DIGIT As Boolean = False

        Stringa = "00000000000" 'DOPO LAVORO DI CONTROLLO SULLA LUNGHEZZA DEL CODICE
        If Len(Codice) < 11 Then
            Codice = Mid(Stringa, 1, 11 - Len(Codice)) & Codice
        End If
        CifreI(1) = "0"
        CifreI(2) = "1"
        CifreI(3) = "2"
        CifreI(4) = "3"
        CifreI(5) = "4"
        CifreI(6) = "5"
        CifreI(7) = "6"
        CifreI(8) = "7"
        CifreI(9) = "8"
        CifreI(10) = "9"
        Dim j As Short

        On Error Resume Next
        j = 1
        Do
            Parole(j) = Mid(Codice, j, 1)
            j = j + 1
        Loop While j < 12
        Dim a As Short
        Dim c As Short = 0
Usci5:
        c = c + 1
        ' A letter jumps to Usci4 while DIGIT is still False.
        If Parole(c) < "A" Then
        Else
            FlagLettere = False
            GoTo Usci4
        End If
        If c < 11 Then GoTo Usci5
        a = 0
        c = 0
Usci1:
        c = c + 2
        j = 0
        ' The character is converted implicitly; position 11 is compared against b below in the
        ' same way.
        j = Parole(c)
        Dim f As Short
        f = j * 2
        If f < 10 Then
            a = a + f
            GoTo Usci2
        End If
        Dim k As Integer = 0
        k = Left(f, 1)
        a = a + k
        k = Right(f, 1)
        a = a + k
Usci2:
        If c < 10 Then GoTo Usci1
        c = -1
Usci3:
        c = c + 2
        a = a + Parole(c)
        If c < 9 Then GoTo Usci3
        Dim b As Short
        If IsNothing.IsNt(Right(a, 1)) = False Then
            b = 10 - Right(a, 1)
        Else
            b = 0
        End If

        DIGIT = True
        If Parole(11) <> b Then DIGIT = False
Usci4:
        Return DIGIT
    End Function
End Module
