Module identificasede
    Public Function IdSedeGlobal() As String
        On Error Resume Next
Ancora:
        TblInput = "Select * from Sede"
        Dim contatore As New ADODB.Recordset
        contatore.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' An empty Sede table shows the missing-branch message and returns "".
        If contatore.EOF Then GoTo errori
        contatore.MoveFirst()
        Id_sedeGlobale = contatore.Fields("idsede").Value
        IdSedeGlobal = contatore.Fields("città").Value
        C_SedeCompetenza = Id_sedeGlobale
        contatore.Close()
        ' A null idsede jumps back and reads the table again.
        If IsNt(Id_sedeGlobale) Then GoTo Ancora
        Exit Function

errori:
        MsgBox(Err.Description)
        MsgBox(S_MancaSede, vbExclamation)
        contatore.Close()
        IdSedeGlobal = ""
    End Function

End Module
