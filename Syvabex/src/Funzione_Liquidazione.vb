Module Funzione_Liquidazione
    ''' <summary>
    ''' The VAT settlement period kept on the VAT registers (IvaSezionale.Liquidazione, written by
    ''' I_Iva_sezionali): 1 monthly, 3 quarterly. With no register, or none set, it is monthly.
    ''' </summary>
    Public Function F_Liquidazione() As Double
        Dim Rs As New ADODB.Recordset
        F_Liquidazione = 1
        Rs.Open("select Liquidazione from ivasezionale where id = 1", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        If Not Rs.EOF Then
            If Not IsNt(Rs.Fields("Liquidazione").Value) Then F_Liquidazione = Rs.Fields("Liquidazione").Value
        End If
        Rs.Close()
    End Function
End Module
