' Program-wide globals: string values and four ADODB connections, created at startup and opened
' and closed by each task.
Option Strict Off
Option Explicit On
Module ErrorHandling
    Public Risposta As String
    Public valore As String
    Public Valore2 As String
    Public Versione As String
    Public StrVersioneProgramma As String
    Public StrNomeLicenza As String


    Public Cn As New ADODB.Connection
    Public Cn_Aziende As New ADODB.Connection
    Public cn_temp As New ADODB.Connection
    Public cnn As New ADODB.Connection

End Module
