''' <summary>
''' Reads the first Sede row, setting the global branch id and the branch competence and returning
''' the city. An empty table or a runtime error shows messages and returns "".
''' </summary>
Module identificasede
    Public Function IdSedeGlobal() As String
        On Error GoTo errori
Ancora:
        TblInput = "Select * from Sede"
        Dim contatore As New ADODB.Recordset
        contatore.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If contatore.EOF Then GoTo errori
        contatore.MoveFirst()
        Id_sedeGlobale = contatore.Fields("idsede").Value
        IdSedeGlobal = contatore.Fields("città").Value
        ' Both globals are set before the null check, so they keep the read value even when "" is
        ' returned.
        C_SedeCompetenza = Id_sedeGlobale
        contatore.Close()
        ' A null idsede shows the missing-branch message and returns "".
        If IsNt(Id_sedeGlobale) Then GoTo errori
        Exit Function

errori:
        MsgBox(Err.Description)
        MsgBox(S_MancaSede, vbExclamation)
        ' The State check is needed because the handler is reached both with the recordset open
        ' and after it was already closed.
        If contatore.State = ADODB.ObjectStateEnum.adStateOpen Then contatore.Close()
        IdSedeGlobal = ""
    End Function

End Module
