' Returns True only when the net deposits minus withdrawals for this transaction number, on the
' transfers account at the site in Sede_Passaggio, is above zero, read from PartitaDoppia through
' the shared connection cn.
Imports ADODB

Partial Friend Class Transferhq_IE
  Inherits System.Windows.Forms.Form

  Private Function ControllaCambio() As Boolean
    ControllaCambio = False
    If IsNothing.IsNt(Numerotransazione.Text) Then Exit Function
    If IsNothing.IsNt(Sede_Passaggio) Then Exit Function

    ' With no matching rows the SUM gives a null Totale, so the result stays False; deposits 100
    ' and withdrawals 40 give 60, returning True.
    sql = "SELECT sum (Eurodepositi-europrelievi) as Totale FROM PartitaDoppia "
    sql = sql & vbCrLf & " WHERE NumeroTransazione = "
    sql = sql & "?"
    sql = sql & vbCrLf & " and idsede = "
    sql = sql & Sede_Passaggio
    sql = sql & vbCrLf & " and PartitaDoppia.idconto = " & F_ContoTransfers()

    Dim rs As New ADODB.Recordset
    Dim cmd As New ADODB.Command
    With rs
      On Error GoTo errori
      cmd.ActiveConnection = cn
      cmd.CommandText = sql
      ' Binds the transaction text to the ? placeholder as a Unicode string of up to 255
      ' characters.
      cmd.Parameters.Append(cmd.CreateParameter("NumeroTransazione", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 255, Numerotransazione.Text))
      .Open(cmd, , CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
      If Not .EOF Then
        If Not IsNothing.IsNt(.Fields("Totale").Value) Then
          If .Fields("Totale").Value > 0 Then
            ControllaCambio = True
          End If
        End If
      End If
      .Close()
    End With
    rs = Nothing
    Exit Function
errori:
    ' The failure is shown, and the result stays False.
    MsgBox(Err.Description)
  End Function

End Class
