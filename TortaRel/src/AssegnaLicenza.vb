' Derives 30-character license strings from the value NomeHD.GetSerialNumber returns for "C". In
' CalcolaStringa it also uses a program key read from the ControlloLicenza table. Both functions
' build a 30-character source (13 key characters followed by 17 serial characters), lowercase it,
' and map each character through the NewLibera alphabet, using a running index carried from one
' character to the next. CalcolaLicenza runs that mapping twice and returns the result through
' StringaLicenza, while CalcolaStringa runs it once and returns it through PreLicenza. The counter
' i, rrcd0, TblInput and cn are shared with code outside these functions.
Imports ADODB

Module AssegnaLicenza
    Private Const NORMAL_PRIORITY_CLASS As Integer = &H20
    Private Const SYNCHRONIZE As Integer = &H100000

    Private Declare Function OpenProcess Lib "kernel32.dll" (ByVal dwAccess As Integer, ByVal fInherit As Short, ByVal hObject As Integer) As Integer
    Private Declare Function TerminateProcess Lib "kernel32" (ByVal hProcess As Integer, ByVal uExitCode As Integer) As Integer
    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer


    Private Structure STARTUPINFO
        Dim cb As Integer
        Dim lpReserved As String
        Dim lpDesktop As String
        Dim lpTitle As String
        Dim dwX As Integer
        Dim dwY As Integer
        Dim dwXSize As Integer
        Dim dwYSize As Integer
        Dim dwXCountChars As Integer
        Dim dwYCountChars As Integer
        Dim dwFillAttribute As Integer
        Dim dwflags As Integer
        Dim wShowWindow As Short
        Dim cbReserved2 As Short
        Dim lpReserved2 As Integer
        Dim hStdInput As Integer
        Dim hStdOutput As Integer
        Dim hStdError As Integer
    End Structure

    Private Structure PROCESS_INFORMATION
        Dim hProcess As Integer
        Dim hThread As Integer
        Dim dwProcessId As Integer
        Dim dwThreadId As Integer
    End Structure


    ''' <summary>
    ''' Both halves of the source come from the same serial-based string. The function's own return
    ''' value is always False, so callers read the license from StringaLicenza.
    ''' </summary>
    Public Function CalcolaLicenza(ByRef StringaLicenza As String) As Boolean
        Dim SingoLetrNum As String = " "    'singolo carattere della stringa chiave
        Dim SingoLetrLib As String = " "    'singolo carattere della Libreria
        Dim TrovaLettera As Short
        Dim NewChiave As String
        Dim NewLibera As String
        Dim LungNewChiave As Short
        Dim LungLibera As Short
        Dim N_lettera As String
        Dim RipetiImei As String
        Dim TotImei As String
        Dim AppImeiCod As String
        Dim Riprova As String
        Dim ImeiMod11 As Short
        Dim ImeiTot11 As Short
        Dim ImeiMoltX11 As Short
        Dim ImeiMod11A As Short
        Dim ImeiCod11 As Short
        Dim AppImeiCodAn As Short
        Dim AppImeiCod111 As Short
        Dim ValoreLettera As Short
        Dim newLettera = ""
        'Determino la stringa chiave 
        NewLibera = "1234567890abcdefghijklmnopqrstvwxyz-"
        NewChiave = ""
        i = 0
        LungNewChiave = 0
        TrovaLettera = 0
        RipetiImei = ""
        AppImeiCod = ""
        TotImei = ""
        NewChiave = ""
        ' The padding guarantees at least 33 characters, so the loop always finds 17 characters to
        ' copy, and any spaces among them become "s".
        NewChiave = NomeHD.GetSerialNumber("C") & "NumeroSerieNumeroSerieNumeroSerie"
        LungNewChiave = Len(NewChiave)
        For i = 1 To 17
            If Mid(NewChiave, i, 1) = " " Then Mid(NewChiave, i, 1) = "s"
            SingoLetrNum = Mid(NewChiave, i, 1)
            RipetiImei = RipetiImei & SingoLetrNum
        Next
        ' These 13 characters are the same ones the previous loop already rewrote in place.
        ' TotImei is therefore the first 13 serial-based characters followed by the first 17,
        ' always 30 characters.
        NewChiave = NewChiave & "MitalorMitalorMitalorMitalorMitalor"
        LungNewChiave = Len(NewChiave)
        For i = 1 To 13
            If Mid(NewChiave, i, 1) = " " Then Mid(NewChiave, i, 1) = "p"
            SingoLetrNum = Mid(NewChiave, i, 1)
            AppImeiCod = AppImeiCod & SingoLetrNum
        Next
        TotImei = AppImeiCod & RipetiImei

        LungNewChiave = 0
        LungNewChiave = 30
        'Assegno alla variabile Libreria il numero dei caratteri contenuti nella variabile NewLibera
        LungLibera = Len(NewLibera)
        N_lettera = ""
        NewChiave = ""
        ' Lowercasing lets uppercase letters match NewLibera, which holds only lowercase letters,
        ' digits and "-".
        TotImei = StrConv(TotImei, VbStrConv.Lowercase)
        ' ImeiMod11 is the running state. It starts at 30, and each character's output index
        ' becomes the offset for the next character, so changing one input character alters every
        ' later output character.
        ImeiMod11 = 30
        ' '  '  '        '     '   'ciclo for sulla lunghezza di newchiave di 30 caratteri
        i = 0
        For i = 1 To LungNewChiave
            SingoLetrNum = ""
            SingoLetrNum = Mid(TotImei, i, 1)

            TrovaLettera = 0
            SingoLetrLib = ""
            ' From here on, a runtime error anywhere in the function is skipped and execution
            ' continues with the next statement.
            On Error Resume Next
            ' This is a linear search. TrovaLettera ends at the 1-based position of the character
            ' in NewLibera, or at 37 when the character is absent.
            Do Until SingoLetrLib = SingoLetrNum
                TrovaLettera = TrovaLettera + 1
                If TrovaLettera > LungLibera Then Exit Do
                SingoLetrLib = Mid(NewLibera, TrovaLettera, 1)
            Loop
            ' An absent character, such as ".", is treated as position 3, giving ValoreLettera 33.
            If TrovaLettera > LungLibera Then TrovaLettera = 3
            ' Position p maps to 36 - p, except position 36 ("-"), which maps to 35 instead of 0.
            ' Found characters therefore get a value from 1 to 35.
            Select Case TrovaLettera
                Case Is <> 36

                    'a - questo è il valore di LungLibera-TrovaLettera
                    ValoreLettera = LungLibera - TrovaLettera
                Case 36
                    ValoreLettera = 35
            End Select

            ' Worked example with ImeiMod11 = 30 and "a" (position 11): ValoreLettera is 25, the
            ' sum is 55, its last digit is 5, times 3 gives 15, modulo 36 stays 15, and Mid picks
            ' "e". Only the last decimal digit survives, with 0 replaced by 36, so the new index
            ' is a multiple of 3 from 0 to 27.
            ImeiCod11 = ValoreLettera + ImeiMod11
            AppImeiCodAn = ImeiCod11 \ 10
            AppImeiCod111 = AppImeiCodAn * 10
            ImeiTot11 = ImeiCod11 - AppImeiCod111
            ImeiCod11 = ImeiTot11
            If ImeiCod11 = 0 Then
                ImeiCod11 = 36
            End If
            ImeiCod11 = ImeiCod11 * 3
            ImeiMoltX11 = ImeiCod11 \ 36
            ImeiMod11A = ImeiMoltX11 * 36
            ImeiMod11 = ImeiCod11 - ImeiMod11A
            If ImeiMod11 > LungLibera Then ImeiMod11 = LungLibera - 1

            If IsNothing.IsNt(ImeiMod11) Then ImeiMod11 = 35
            N_lettera = N_lettera & Mid(NewLibera, ImeiMod11, 1)

        Next

        ' End of the first pass: Riprova holds the characters picked from NewLibera.
        Riprova = N_lettera
        'Fine calcolo prima licenza

        'Ora continuo con il secondo calcolo della licenza

        TotImei = Riprova
        ' The second pass repeats the identical mapping on the first pass's output, restarting the
        ' running state at 30.
        TotImei = StrConv(TotImei, VbStrConv.Lowercase)
        ImeiMod11 = 30
        ' '  '  '        '     '   'ciclo for sulla lunghezza di newchiave di 30 caratteri
        i = 0
        For i = 1 To LungNewChiave
            SingoLetrNum = ""
            SingoLetrNum = Mid(TotImei, i, 1)
            TrovaLettera = 0
            ' Cerco il singolo carattere sulla variabile NewLibera
            SingoLetrLib = ""
            On Error Resume Next
            Do Until SingoLetrLib = SingoLetrNum
                TrovaLettera = TrovaLettera + 1
                If TrovaLettera > LungLibera Then Exit Do
                SingoLetrLib = Mid(NewLibera, TrovaLettera, 1)
            Loop
            If TrovaLettera > LungLibera Then TrovaLettera = 3
            Select Case TrovaLettera
                Case Is <> 36

                    'a - questo è il valore di LungLibera-TrovaLettera
                    ValoreLettera = LungLibera - TrovaLettera
                Case 36
                    ValoreLettera = 35
            End Select

            ImeiCod11 = ValoreLettera + ImeiMod11
            AppImeiCodAn = ImeiCod11 \ 10
            AppImeiCod111 = AppImeiCodAn * 10
            ImeiTot11 = ImeiCod11 - AppImeiCod111
            ImeiCod11 = ImeiTot11
            If ImeiCod11 = 0 Then
                ImeiCod11 = 36
            End If
            ImeiCod11 = ImeiCod11 * 3
            ImeiMoltX11 = ImeiCod11 \ 36
            ImeiMod11A = ImeiMoltX11 * 36
            ImeiMod11 = ImeiCod11 - ImeiMod11A
            If ImeiMod11 > LungLibera Then ImeiMod11 = LungLibera - 1

            If IsNothing.IsNt(ImeiMod11) Then ImeiMod11 = 35

            newLettera = newLettera & Mid(NewLibera, ImeiMod11, 1)
        Next
        ' Only the second-pass result leaves the function, through the ByRef StringaLicenza.
        StringaLicenza = newLettera
        CalcolaLicenza = False

    End Function

    ''' <summary>
    ''' Uses the same serial-based 17 characters, but the leading 13 come from the ChiaveProgramma
    ''' field, and only one mapping pass runs. The result leaves through PreLicenza, while the
    ''' function's return value stays empty.
    ''' </summary>
    Public Function CalcolaStringa(ByRef PreLicenza As String) As String
        CalcolaStringa = ""
        Dim SingoLetrNum As String = " "    'singolo carattere della stringa chiave
        Dim SingoLetrLib As String = " "    'singolo carattere della Libreria
        Dim TrovaLettera As Short
        Dim NewChiave As String
        Dim NewLibera As String
        Dim LungNewChiave As Short
        Dim LungLibera As Short
        Dim N_lettera As String
        Dim RipetiImei As String
        Dim TotImei As String
        Dim AppImeiCod As String
        Dim ImeiMod11 As Short
        Dim ImeiTot11 As Short
        Dim ImeiMoltX11 As Short
        Dim ImeiMod11A As Short
        Dim ImeiCod11 As Short
        Dim AppImeiCodAn As Short
        Dim AppImeiCod111 As Short
        Dim ValoreLettera As Short
        'Determino la stringa chiave 
        NewLibera = "1234567890abcdefghijklmnopqrstvwxyz-"
        NewChiave = ""
        i = 0
        LungNewChiave = 0
        TrovaLettera = 0
        RipetiImei = ""
        AppImeiCod = ""
        TotImei = ""
        ' PreLicenza is cleared before any work, so if the table read below throws, the caller's
        ' variable is left empty.
        PreLicenza = ""
        NewChiave = ""
        NewChiave = NomeHD.GetSerialNumber("C") & "NumeroSerieNumeroSerieNumeroSerie"
        LungNewChiave = Len(NewChiave)
        For i = 1 To 17
            If Mid(NewChiave, i, 1) = " " Then Mid(NewChiave, i, 1) = "s"
            SingoLetrNum = Mid(NewChiave, i, 1)
            RipetiImei = RipetiImei & SingoLetrNum
        Next

        ' Reads ChiaveProgramma from the first row of ControlloLicenza through the shared rrcd0
        ' and cn. On an empty table MoveFirst raises, and because no error handler is active yet,
        ' that error leaves the function.
        TblInput = "ControlloLicenza"
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        rrcd0.MoveFirst()
        NewChiave = CStr(rrcd0.Fields("ChiaveProgramma").Value)
        rrcd0.Close()

        ' Padding keeps at least 13 characters even for a short or empty key, and spaces among
        ' them become "p".
        NewChiave = NewChiave & "MitalorMitalorMitalorMitalorMitalor"
        LungNewChiave = Len(NewChiave)
        For i = 1 To 13
            If Mid(NewChiave, i, 1) = " " Then Mid(NewChiave, i, 1) = "p"
            SingoLetrNum = Mid(NewChiave, i, 1)
            AppImeiCod = AppImeiCod & SingoLetrNum
        Next
        ' 13 key characters followed by 17 serial characters, always 30 in total.
        TotImei = AppImeiCod & RipetiImei

        LungNewChiave = 0
        LungNewChiave = 30
        'Assegno alla variabile Libreria il numero dei caratteri contenuti nella variabile NewLibera
        LungLibera = Len(NewLibera)
        N_lettera = ""
        NewChiave = ""
        TotImei = StrConv(TotImei, VbStrConv.Lowercase)
        ImeiMod11 = 30
        ' '  '  '        '     '   'ciclo for sulla lunghezza di newchiave di 30 caratteri
        i = 0
        For i = 1 To LungNewChiave
            SingoLetrNum = ""
            SingoLetrNum = Mid(TotImei, i, 1)

            TrovaLettera = 0
            '*** in questo punto inizio il ciclo a "spirale"
            ' Cerco il singolo carattere sulla variabile NewLibera
            SingoLetrLib = ""
            ' Errors raised from this point are skipped instead of ending the function.
            On Error Resume Next
            Do Until SingoLetrLib = SingoLetrNum
                TrovaLettera = TrovaLettera + 1
                If TrovaLettera > LungLibera Then Exit Do
                SingoLetrLib = Mid(NewLibera, TrovaLettera, 1)
            Loop
            If TrovaLettera > LungLibera Then TrovaLettera = 3
            Select Case TrovaLettera
                Case Is <> 36

                    'a - questo è il valore di LungLibera-TrovaLettera
                    ValoreLettera = LungLibera - TrovaLettera
                Case 36
                    ValoreLettera = 35
            End Select

            ImeiCod11 = ValoreLettera + ImeiMod11
            AppImeiCodAn = ImeiCod11 \ 10
            AppImeiCod111 = AppImeiCodAn * 10
            ImeiTot11 = ImeiCod11 - AppImeiCod111
            ImeiCod11 = ImeiTot11
            If ImeiCod11 = 0 Then
                ImeiCod11 = 36
            End If
            ImeiCod11 = ImeiCod11 * 3
            ImeiMoltX11 = ImeiCod11 \ 36
            ImeiMod11A = ImeiMoltX11 * 36
            ImeiMod11 = ImeiCod11 - ImeiMod11A
            If ImeiMod11 > LungLibera Then ImeiMod11 = LungLibera - 1

            If IsNothing.IsNt(ImeiMod11) Then ImeiMod11 = 35
            ' Each output character is NewLibera at the running index just computed, and that
            ' index is carried into the next iteration.
            N_lettera = N_lettera & Mid(NewLibera, ImeiMod11, 1)

        Next

        PreLicenza = ""
        ' Copies at most the first 30 characters of N_lettera into PreLicenza.
        For i = 1 To LungNewChiave
            PreLicenza = PreLicenza & Mid(N_lettera, i, 1)
        Next

    End Function

End Module
