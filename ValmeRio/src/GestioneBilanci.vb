' Holds module-level string and Double fields for the module's procedures to share.
Imports System.Data.OleDb
Partial Module GestioneBilanci

    Dim sqll As String

    ''' <summary>
    ''' One As clause here makes all three names Double.
    ''' </summary>
    Dim N_Trans1, DValuta, iii As Double

    Dim N_Trans2 As Double


End Module
