''' <summary>
''' Returns the name of the current Windows network user through WNetGetUserA from mpr, or an empty
''' string when that call reports an error.
''' </summary>
Module ModuloNomeUtente
    Declare Function WNetGetUserA Lib "mpr" (ByVal lpName As String, ByVal lpUserName As String, ByRef lpnLenght As Integer) As Integer
    Function NomeUtente() As String
        Dim NomeUtente1, cVar As String
        Dim nLrgBfr As Integer
        NomeUtente1 = " "
        i = 0
        Do
            NomeUtente1 = NomeUtente1 & " "
            i = i + 1
        Loop While i <= 253
        NomeUtente1 = Space(255)
        cVar = ""
        nLrgBfr = 255
        If WNetGetUserA(cVar, NomeUtente1, nLrgBfr) <> 0 Then Return ""
        ' The call leaves a null-terminated name in the 255-character buffer. Text before the
        ' first Chr(0) is returned, or the buffer is right-trimmed when no null is present.
        If InStr(NomeUtente1, Chr(0)) = 0 Then Return RTrim(NomeUtente1)
        NomeUtente = Left(NomeUtente1, InStr(NomeUtente1, Chr(0)) - 1)
    End Function
End Module
