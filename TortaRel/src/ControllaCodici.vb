' Checks the formal validity of a 16-character codice fiscale or an 11-digit partita IVA, and
' shows a message box when the check fails. CFISC reads the first 16 characters. If none of them
' is a letter and the code is 11 characters long, CFISC hands it to ControllaPIva, which can also
' be called directly. Both report their verdict through the ByRef Boolean, which the caller reads
' after the call.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Module ControllaCodici
	Private flag As Boolean
	Public Sub CFISC(ByRef Codice As String, ByRef flag As Boolean)
        If IsNt(Codice) Then Exit Sub
		
		Dim CONTROLLO(36) As String
		Dim DIGITI(72) As String
		
		Dim Pos As Short
		Dim POSIZI As Short
		Dim POSNUM As Short
		Dim RIPORTA As Short
		Dim K As Short
		
		CONTROLLO(1) = "A"
		CONTROLLO(2) = "B"
		CONTROLLO(3) = "C"
		CONTROLLO(4) = "D"
		CONTROLLO(5) = "E"
		CONTROLLO(6) = "F"
		CONTROLLO(7) = "G"
		CONTROLLO(8) = "H"
		CONTROLLO(9) = "I"
		CONTROLLO(10) = "J"
		CONTROLLO(11) = "K"
		CONTROLLO(12) = "L"
		CONTROLLO(13) = "M"
		CONTROLLO(14) = "N"
		CONTROLLO(15) = "O"
		CONTROLLO(16) = "P"
		CONTROLLO(17) = "Q"
		CONTROLLO(18) = "R"
		CONTROLLO(19) = "S"
		CONTROLLO(20) = "T"
		CONTROLLO(21) = "U"
		CONTROLLO(22) = "V"
		CONTROLLO(23) = "W"
		CONTROLLO(24) = "X"
		CONTROLLO(25) = "Y"
		CONTROLLO(26) = "Z"
		CONTROLLO(27) = "0"
		CONTROLLO(28) = "1"
		CONTROLLO(29) = "2"
		CONTROLLO(30) = "3"
		CONTROLLO(31) = "4"
		CONTROLLO(32) = "5"
		CONTROLLO(33) = "6"
		CONTROLLO(34) = "7"
		CONTROLLO(35) = "8"
		CONTROLLO(36) = "9"
		DIGITI(1) = "01"
		DIGITI(2) = "00"
		DIGITI(3) = "05"
		DIGITI(4) = "07"
		DIGITI(5) = "09"
		DIGITI(6) = "13"
		DIGITI(7) = "15"
		DIGITI(8) = "17"
		DIGITI(9) = "19"
		DIGITI(10) = "21"
		DIGITI(11) = "02"
		DIGITI(12) = "04"
		DIGITI(13) = "18"
		DIGITI(14) = "20"
		DIGITI(15) = "11"
		DIGITI(16) = "03"
		DIGITI(17) = "06"
		DIGITI(18) = "08"
		DIGITI(19) = "12"
		DIGITI(20) = "14"
		DIGITI(21) = "16"
		DIGITI(22) = "10"
		DIGITI(23) = "22"
		DIGITI(24) = "25"
		DIGITI(25) = "24"
		DIGITI(26) = "23"
		DIGITI(27) = "01"
		DIGITI(28) = "00"
		DIGITI(29) = "05"
		DIGITI(30) = "07"
		DIGITI(31) = "09"
		DIGITI(32) = "13"
		DIGITI(33) = "15"
		DIGITI(34) = "17"
		DIGITI(35) = "19"
		DIGITI(36) = "21"
		'CF

		Dim CF(32) As String
		If Codice = "" Then Exit Sub
		' Characters past the end of a shorter code read as empty strings, which match no table
		' entry and so fail the lookups below.
		For Pos = 1 To 16
            CF(Pos) = Mid(Codice, Pos, 1)
		Next Pos
		POSIZI = 0
		' Scans for the first letter; a code with no letter in 16 positions either goes to the VAT
		' check when 11 long or skips the computation entirely.
		Do 
			POSIZI = POSIZI + 1
			If CF(POSIZI) >= "A" And CF(POSIZI) <= "Z" Then Exit Do 
			If POSIZI >= 16 Then
				If Len(Codice) = 11 Then
					Call ControllaPIva(Codice, flag)
					Exit Sub
				End If
				GoTo 50
            End If
		Loop 
		RIPORTA = 0
		POSIZI = 0
48: 
		' Even positions 2 to 14 add their plain value: letters A to Z give 0 to 25, and digits,
		' folded onto the first ten letters, give 0 to 9.
		POSIZI = POSIZI + 2
		POSNUM = 0
		Do 
			POSNUM = POSNUM + 1
			If CF(POSIZI) = CONTROLLO(POSNUM) Then Exit Do 
			If POSNUM >= 36 Then
				flag = False
				GoTo 50
			End If
		Loop 
		If POSNUM > 26 Then POSNUM = POSNUM - 26
		POSNUM = POSNUM - 1
		RIPORTA = RIPORTA + POSNUM
		If POSIZI < 14 Then GoTo 48
		POSIZI = -1
49: 
		' Odd positions 1 to 15 add the DIGITI entry at the character's CONTROLLO index, so digits
		' share the entries of A to J.
		POSIZI = POSIZI + 2
		POSNUM = 0
		Do 
			POSNUM = POSNUM + 1
			If CF(POSIZI) = CONTROLLO(POSNUM) Then Exit Do 
			If POSNUM >= 36 Then
				flag = False
				GoTo 50
			End If
		Loop 
		RIPORTA = CShort(RIPORTA + CDbl(DIGITI(POSNUM)))
		If POSIZI < 15 Then GoTo 49
		' K is RIPORTA mod 26 plus 1, so a sum of 53 gives 53 - 52 + 1 = 2 and the sixteenth
		' character must be B.
		POSNUM = CShort(RIPORTA \ 26)
		POSNUM = POSNUM * 26
		K = RIPORTA - POSNUM
		K = K + 1
		flag = True
		If CF(16) <> CONTROLLO(K) Then flag = False
50:
		' Runs for every outcome that leaves flag False, including a character not found in
		' CONTROLLO.
		If Not flag Then MsgBox("Codice fiscale formalmente ERRATO")
	End Sub
	Public Sub ControllaPIva(ByRef Codice As String, ByRef DIGIT As Boolean)
		
		Dim CONTR(10) As String
		Dim DIGIT1(72) As String
		Dim P1, POSI, TO1 As Short
		Dim TO2 As Short
        If IsNt(Codice) Then Exit Sub
		ApriDbSede.Stringa = "00000000000"
		' Shorter codes are left-padded with zeros, so "123" becomes "00000000123"; longer codes
		' have only their first 11 characters read.
		If Len(Codice) < 11 Then Codice = Mid(ApriDbSede.Stringa, 1, 11 - Len(Codice)) & Codice
		CONTR(1) = "0"
		CONTR(2) = "1"
		CONTR(3) = "2"
		CONTR(4) = "3"
		CONTR(5) = "4"
		CONTR(6) = "5"
		CONTR(7) = "6"
		CONTR(8) = "7"
		CONTR(9) = "8"
		CONTR(10) = "9"
		Dim PIVAC(11) As String
		On Error Resume Next
		For POSI = 1 To 11
            PIVAC(POSI) = Mid(Codice, POSI, 1)
		Next POSI
		POSI = 0
		Do 
			POSI = POSI + 1
			' All 11 characters must be digits 0 to 9 before the sum is computed.
			If PIVAC(POSI) >= "0" And PIVAC(POSI) <= "9" Then
				If POSI >= 11 Then
					TO1 = 0
					POSI = 0
					' Even positions 2 to 10 are doubled, and a two-digit result is replaced by
					' its digit sum, so 7 gives 14 and adds 1 + 4 = 5.
					Do 
						POSI = POSI + 2
						P1 = 0
						P1 = CShort(PIVAC(POSI))
						TO2 = P1 * 2
						If TO2 < 10 Then
							TO1 = TO1 + TO2
						Else
							Dim N As Integer = 0
							N = CInt(VB.Left(CStr(TO2), 1))
							TO1 = CShort(TO1 + N)
							N = CInt(VB.Right(CStr(TO2), 1))
							TO1 = TO1 + N
						End If
					Loop Until POSI >= 10
                    POSI = -1
					' Odd positions 1 to 9 are added unchanged.
					Do 
						POSI = POSI + 2
						TO1 = CShort(TO1 + CDbl(PIVAC(POSI)))
					Loop Until POSI >= 9
                    ' The check digit is 10 minus the last digit of the total, with 10 folded to
                    ' 0: a total of 45 needs 5 and a total of 40 needs 0.
                    If Not IsNt(VB.Right(CStr(TO1), 1)) Then
                        P1 = CShort(10 - CDbl(VB.Right(CStr(TO1), 1)))
                    Else
                        P1 = 0
                    End If
                    If P1 = 10 Then P1 = 0
                    DIGIT = True
                    If CDbl(PIVAC(11)) <> P1 Then DIGIT = False
                    Exit Do
                End If
            Else
                ' Any non-digit among the 11 characters marks the code invalid without computing
                ' the sum.
                DIGIT = False
                Exit Do
            End If
        Loop
        If DIGIT Then Exit Sub
        MsgBox("Codice fiscale formalmente ERRATO")
    End Sub
End Module
