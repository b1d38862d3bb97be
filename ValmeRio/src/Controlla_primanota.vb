' Reports whether a transaction at a given site has a partitadoppia row with spunta -1 or 1,
' querying through ADODB on the shared connection cn.
Imports ADODB

Partial Module Controlla_primanota


    Function F_Spuntato(ByRef NumeroPn As Double, ByRef SedePn As Double) As Boolean

        F_Spuntato = False
        ' Either argument failing IsNt returns False without querying.
        If IsNt(NumeroPn) = True Then Exit Function
        If IsNt(SedePn) = True Then Exit Function
        Dim k As Recordset
        k = New Recordset
        On Error Resume Next

        sql = "select * from partitadoppia"

        sql = sql & vbCrLf & " where numerotransazione = " & NumeroPn
        sql = sql & vbCrLf & " and idsede = " & SedePn

        sql = sql & vbCrLf & " and ( spunta = -1 or spunta=1) "

        k.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' A failed open returns False instead of raising an error.
        If Err.Number <> 0 Then Exit Function

        ' One matching row is enough for True.
        If k.EOF = False Then
            F_Spuntato = True
        End If
        k.Close()
    End Function

End Module
