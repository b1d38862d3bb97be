''' <summary>
''' Checks Italian tax identifiers and warns with a message box when one is formally wrong. CFISC
''' validates a 16-character codice fiscale: it sums mapped values of the even and odd positions and
''' compares the 16th character with the resulting check letter. A code with no capital letter in
''' its first 16 characters that is exactly 11 long goes to ControllaPIva, which checks it as a
''' partita IVA. Both report through a ByRef Boolean, and CFISC's early exit for other letterless
''' codes keeps the caller's incoming value.
''' </summary>
Module ControllaCodici
    Private flag As Boolean

    ' CONTROLLO DEL CODICE FISCALE ALGORITMO UFFICIALE
    Public Sub CFISC(ByRef Codice As String, ByRef flag As Boolean)

        If IsNothing.IsNt(Codice) Then Exit Sub

        Dim SOMMA As Short, CIFRA As Short, RESTO As Short
        ' BASE10 lists A–Z then 0–9, so a character's index is its value: letters 1–26, digits
        ' 27–36. BASE26 holds the weights added for odd positions, indexed the same way.
        Dim BASE10(36) As String, BASE26(72) As String
        Dim DIGIT(32) As String
        Dim I As Short

        BASE10(1) = "A" : BASE10(2) = "B" : BASE10(3) = "C"
        BASE10(4) = "D" : BASE10(5) = "E" : BASE10(6) = "F"
        BASE10(7) = "G" : BASE10(8) = "H" : BASE10(9) = "I"
        BASE10(10) = "J" : BASE10(11) = "K" : BASE10(12) = "L"
        BASE10(13) = "M" : BASE10(14) = "N" : BASE10(15) = "O"
        BASE10(16) = "P" : BASE10(17) = "Q" : BASE10(18) = "R"
        BASE10(19) = "S" : BASE10(20) = "T" : BASE10(21) = "U"
        BASE10(22) = "V" : BASE10(23) = "W" : BASE10(24) = "X"
        BASE10(25) = "Y" : BASE10(26) = "Z" : BASE10(27) = "0"
        BASE10(28) = "1" : BASE10(29) = "2" : BASE10(30) = "3"
        BASE10(31) = "4" : BASE10(32) = "5" : BASE10(33) = "6"
        BASE10(34) = "7" : BASE10(35) = "8" : BASE10(36) = "9"

        BASE26(1) = "01" : BASE26(2) = "00" : BASE26(3) = "05"
        BASE26(4) = "07" : BASE26(5) = "09" : BASE26(6) = "13"
        BASE26(7) = "15" : BASE26(8) = "17" : BASE26(9) = "19"
        BASE26(10) = "21" : BASE26(11) = "02" : BASE26(12) = "04"
        BASE26(13) = "18" : BASE26(14) = "20" : BASE26(15) = "11"
        BASE26(16) = "03" : BASE26(17) = "06" : BASE26(18) = "08"
        BASE26(19) = "12" : BASE26(20) = "14" : BASE26(21) = "16"
        BASE26(22) = "10" : BASE26(23) = "22" : BASE26(24) = "25"
        BASE26(25) = "24" : BASE26(26) = "23" : BASE26(27) = "01"
        BASE26(28) = "00" : BASE26(29) = "05" : BASE26(30) = "07"
        BASE26(31) = "09" : BASE26(32) = "13" : BASE26(33) = "15"
        BASE26(34) = "17" : BASE26(35) = "19" : BASE26(36) = "21"

        ' Mid on a shorter string returns "", so positions past the end are empty and never match
        ' a table entry.
        If Codice = "" Then Exit Sub

        '  CONTROLLO FORMALE
        For I = 1 To 16
            DIGIT(I) = Mid(Codice, I, 1)
        Next I

        ' The loop stops at the first capital letter; only when none of the 16 positions holds one
        ' does it reach the I = 16 branch.
        For I = 1 To 16
            ' CONTROLLO PER VERIFICARE CHE I PRIMI SEDICI CARATTERI SIANO DELL'ALFAB.
            If DIGIT(I) >= "A" And DIGIT(I) <= "Z" Then Exit For
            If I = 16 Then
                If Len(Codice) = 11 Then
                    Call ControllaPIva(Codice, flag)
                    Exit Sub
                Else
                    GoTo USCITA
                End If
            End If
        Next I

        SOMMA = 0 : I = 0

PARI:   I = I + 2

        For CIFRA = 1 To 36
            If DIGIT(I) = BASE10(CIFRA) Then Exit For
            If CIFRA = 36 Then flag = False : GoTo USCITA
        Next CIFRA

        ' Digits reuse the letters' values: '5' is index 32, minus 26 gives 6, the same as 'F'.
        If CIFRA > 26 Then
            CIFRA = CIFRA - 26
        End If

        ' Makes the value zero-based: 'C' at index 3 adds 2, and '5' adds 5.
        CIFRA = CIFRA - 1
        SOMMA = SOMMA + CIFRA
        If I < 14 Then GoTo PARI

        ' Odd positions 1, 3, … 15 follow; the 16th character is the check character and is not
        ' summed.
        I = -1

DISPARI:   I = I + 2

        For CIFRA = 1 To 36
            If DIGIT(I) = BASE10(CIFRA) Then Exit For
            If CIFRA = 36 Then flag = 0 : GoTo USCITA
        Next CIFRA
        ' The two-character weight string is converted to a number by the addition.
        SOMMA = SOMMA + BASE26(CIFRA)
        If I < 15 Then GoTo DISPARI

        ' SOMMA modulo 26 by integer division: for 53, 53\26 = 2, 2*26 = 52, remainder 1, plus 1
        ' gives index 2, so the 16th character must be "B".
        RESTO = SOMMA \ 26
        RESTO = RESTO * 26
        CIFRA = SOMMA - RESTO
        CIFRA = CIFRA + 1

        flag = True
        ' CIFRA is 1–26 here, so the expected check character is always a letter.
        If DIGIT(16) <> BASE10(CIFRA) Then flag = 0

USCITA: If flag = True Then Exit Sub
        MsgBox("Codice fiscale formalmente ERRATO", MsgBoxStyle.OkOnly)
    End Sub
    ''' <summary>
    ''' DIGIT is the ByRef result flag; Codice is ByRef too and comes back left-padded with zeros.
    ''' </summary>
    Sub ControllaPIva(ByRef Codice As String, ByRef DIGIT As Boolean)

        If IsNothing.IsNt(Codice) Then Exit Sub

        ApriDbSede.Stringa = "00000000000"
        If Len(Codice) < 11 Then
            ' "1234" becomes "00000001234"; the shared ApriDbSede.Stringa is overwritten to serve
            ' as the zero source.
            Codice = Mid(ApriDbSede.Stringa, 1, 11 - Len(Codice)) + Codice
        End If
        Dim BASE10(10) As String, BASE26(72) As String
        Dim DIGIT_IVA(11) As String
        Dim I As Short, CIFRA As Short, j As Short
        Dim SOMMA As Object, V As Integer, U As Integer
        BASE10(1) = "0" : BASE10(2) = "1" : BASE10(3) = "2"
        BASE10(4) = "3" : BASE10(5) = "4" : BASE10(6) = "5"
        BASE10(7) = "6" : BASE10(8) = "7" : BASE10(9) = "8"
        BASE10(10) = "9"

        ' From here a failing statement is skipped rather than stopping the check.
        On Error Resume Next

        '     CONTROLLO FORMALE
        For I = 1 To 11
            DIGIT_IVA(I) = Mid(Codice, I, 1)
        Next I

        For I = 1 To 11
            '              CONTROLLO PER VERIFICARE CHE I PRIMI DIECI CARATTERI SIANO NUMERICI
            If DIGIT_IVA(I) >= "A" Then DIGIT = False : Exit For
            If I = 11 Then
                SOMMA = 0
                I = 0

' j is reset first so that, under Resume Next, a failed conversion adds 0 instead of the previous
' digit.
PARI:           I = I + 2 : j = 0
                j = CType(DIGIT_IVA(I), Short)
                j = j * 2
                If j < 10 Then
                    SOMMA = SOMMA + j
                Else
                    ' Doubled values of 10 or more add their two digits: 7 doubled is 14, adding 1
                    ' + 4 = 5.
                    V = CInt(Left(CInt(j), 1))
                    SOMMA = SOMMA + V
                    U = CInt(Right(CInt(j), 1))
                    SOMMA = SOMMA + U
                End If
                If I < 10 Then GoTo PARI

                I = -1

' Odd positions 1, 3, … 9 are added undoubled; position 11 is the check digit.
DISPARI:        I = I + 2
                SOMMA = SOMMA + DIGIT_IVA(I)
                If I < 9 Then GoTo DISPARI

                If Not IsNothing.IsNt(Right(SOMMA, 1)) Then
                    ' The check digit is 10 minus the last digit of the sum, so a sum of 37
                    ' requires digit 3.
                    j = CType(10 - CStr(Right(SOMMA, 1)), Short)
                Else
                    j = 0
                End If
                DIGIT = True
                If CDbl(DIGIT_IVA(11)) <> j Then DIGIT = False
                Exit For
            End If
        Next I

        If DIGIT = True Then Exit Sub
        MsgBox("Codice fiscale formalmente ERRATO", MsgBoxStyle.OkOnly)
    End Sub
End Module
