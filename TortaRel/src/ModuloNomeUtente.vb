''' <summary>
''' Returns the current network user name by passing a 255-space buffer to the mpr WNetGetUserA call
''' and cutting the buffer at its first null character; if no null appears, the result is an empty
''' string.
''' </summary>
Module ModuloNomeUtente
    Public Declare Function WNetGetUserA Lib "mpr" (ByVal lpName As String, ByVal lpUserName As String, ByRef lpnLenght As Integer) As Integer

    Public Function NomeUtente() As String
        'dichiarazioni
        Dim NomeUs As String
        Dim Apol As String

        Apol = " "
        i = 0
        Do Until i > 253
            Apol = Apol & " "
            i = i + 1
        Loop
        NomeUs = Space(255)
        WNetGetUserA("", NomeUs, 255)
        Dim PosNull As Integer = InStr(NomeUs, vbNullChar)
        If PosNull > 0 Then NomeUtente = Left(NomeUs, PosNull - 1) Else NomeUtente = ""


    End Function
End Module
