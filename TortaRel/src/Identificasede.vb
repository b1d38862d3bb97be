Module identificasede

    Public Function IdSedeGlobal() As String
        ' Errors never stop this function; the first message box shows the last one raised.
        On Error Resume Next
        Dim descrizione As String
100:
        Dim rcSede As ADODB.Recordset

101:
        TblInput = "Select * from Sede"
102:
        rcSede = New ADODB.Recordset
103:
        rcSede.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
104:
        ' Only an empty Sede table or a null site id in the first row reaches the warnings
        ' below; otherwise just the first row is read.
        If rcSede.EOF = True Then

        Else
105:
            rcSede.MoveFirst()

            Id_sedeglobale = rcSede.Fields("idsede").Value
107:
            descrizione = rcSede.Fields("città").Value

            ' The responsible site always starts out equal to the global site.
            C_SedeCompetenza = Id_sedeglobale
108:
            rcSede.Close()
            rcSede = Nothing
109:
            If IsNt(Id_sedeglobale) = True Then GoTo 112
110:
            IdSedeGlobal = descrizione
            Exit Function
        End If
111:
        MsgBox(Err.Description)
112:
        MsgBox(S_MancaSede(), MsgBoxStyle.Exclamation)
        rcSede.Close()
        rcSede = Nothing
113:
        IdSedeGlobal = ""
        Exit Function

    End Function

End Module
