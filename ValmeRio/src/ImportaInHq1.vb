' Each command body is wrapped in a stored procedure named after NomePc, recreated, and run at
' once, with import on cn_Synchro and export on cn. A failed import sets errorImp and saves the
' command through SalvaInTxtComando. Export saves the command only when the error text fails the
' "non valido" pattern.
Partial Module ImportaInHq1

    Public Sostituisci As Boolean
    Dim arrInd() As Double
    Dim PS As Double
    Dim NumInd As Double
    Dim CnS As New ADODB.Connection

    ''' <summary>
    ''' Import runs on cn_Synchro and export on cn; errorImp is cleared so it reflects only this
    ''' call.
    ''' </summary>
    Public Sub CreaEseguiSpImport(ByRef Comando As String)
        errorImp = False
        ' The procedure may not exist yet, so errors from the drop are ignored; dropping first
        ' lets the CREATE succeed on later calls.
        On Error Resume Next
        cn_Synchro.Execute("
                       DROP PROCEDURE [Sp_ImpTabella" & NomePc & "]
                       ")
        On Error GoTo err_
        Dim Sql As String = vbNullString

        Sql = Sql & "            " & vbCrLf
        ' The NomePc suffix gives each NomePc value its own procedure name.
        Sql = Sql & "CREATE PROCEDURE [Sp_ImpTabella" & NomePc & "]" & vbCrLf
        Sql = Sql & "AS " & vbCrLf
        Sql = Sql & "BEGIN " & vbCrLf
        Sql = Sql & Comando & vbCrLf
        Sql = Sql & "End " & vbCrLf
        cn_Synchro.Execute(Sql)

        ' Any error while creating or running the procedure lands in err_.
        cn_Synchro.Execute("[Sp_ImpTabella" & NomePc & "]")
        Exit Sub
err_:
        MsgBox(Err.Description)
        errorImp = True
        SalvaInTxtComando(Comando)
        Exit Sub

    End Sub
    Public Sub CreaEseguiSpExport(ByRef Comando As String)

        ' Export follows the same drop, create and run order as import, but on cn, and it leaves
        ' errorImp untouched.
        On Error Resume Next
        cn.Execute("
                       DROP PROCEDURE [Sp_ExpTabella" & NomePc & "]
                       ")
        On Error GoTo err_
        Dim Sql As String = vbNullString

        Sql = Sql & "            " & vbCrLf
        Sql = Sql & "CREATE PROCEDURE [Sp_ExpTabella" & NomePc & "]" & vbCrLf
        Sql = Sql & "AS " & vbCrLf
        Sql = Sql & "BEGIN " & vbCrLf
        Sql = Sql & Comando & vbCrLf
        Sql = Sql & "End " & vbCrLf

        cn.Execute(Sql)

        cn.Execute("[Sp_ExpTabella" & NomePc & "]")
        Exit Sub
err_:
        MsgBox(Err.Description)
        ' Matching messages end the call unsaved; others save the command and end the
        ' call.
        If Err.Description Like "*non *valido." Then
            Resume Uscita
        End If
        SalvaInTxtComando(Comando)
        Resume Uscita
Uscita:
    End Sub

End Module
