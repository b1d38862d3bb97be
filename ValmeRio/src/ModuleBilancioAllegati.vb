' Holds module-wide working state (table names, Decimal and Double figures, row and column
' positions and an ADODB recordset), private to this module and kept for the application's
' lifetime, so values carry over between calls unless reset.
Partial Module ModuleBilancioAllegati
    Dim Valore_Data As String
    Dim TblOutput As String
    Dim tblinput1 As String
    Dim TblInput As String
    Dim TblInput3 As String
    Dim Risposta As String
    Dim ContoMemoria As Integer
    Dim ContattoMemoria As Integer
    ''' <summary>
    ''' Decimal holds base-ten values exactly, so repeated additions here avoid binary rounding
    ''' drift.
    ''' </summary>
    Dim ProgressivoEuro As Decimal
    Dim ProgressivoLocal As Decimal
    Dim Passi As Decimal
    Dim Passo_attuale As Decimal
    Dim txtFile As String
    Dim C_Progetto As Double
    Dim MemoryConto As String
    Dim memoryQuadro As String
    Dim memoryGruppo As String
    Dim memoryMastro As String
    Dim RigaProventi As Double
    Dim RigaAttivo As Double
    Dim RigaPassivo As Double
    Dim RigaOneri As Double
    Dim nome As String
    ''' <summary>
    ''' Int16 tops out at 32767; going past it raises an OverflowException under Visual Basic's
    ''' default overflow checking.
    ''' </summary>
    Dim Riga As Int16
    Dim NomeTabExc As String
    Dim N As Int16
    ''' <summary>
    ''' Stays Nothing until a Recordset is assigned.
    ''' </summary>
    Dim rsconti As ADODB.Recordset
    Dim C_progetto_sede As Int16
    Dim titolobreve As String
    Dim RigaInizioMastro As Integer
    Dim RigaInizioQuadro As Integer
    Dim RigaInizioConto As Integer
    Dim z2 As Integer
    Dim z1 As Integer
    Dim z3 As Integer
    Dim Colonna As Integer
    Dim RigaInizioSConto As Integer
    Dim memoria_SConto As String
    Dim MemoriaContatto As Integer
    Dim MemoriaConto As Integer
    Dim Stringa3 As String
    Dim Stringa1 As String
    Dim Stringa2 As String
    Dim Stringa4 As String

End Module
