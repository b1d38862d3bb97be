' Runs a T-SQL command by wrapping it in a stored procedure whose name ends in NomePc, so each
' machine gets its own procedure. Each sub drops the old procedure, creates the new one around
' Comando, and then executes it by name. Import uses cn_Synchro and reports failure through
' errorImp; export uses cn. On an error, both subs show the message and pass the command to
' SalvaInTxtComando.
Imports System.Data.SqlClient
Imports System.Net.Sockets

Partial Module ImportaInHq1

    Public CnS As New ADODB.Connection
    Dim arrInd() As Double
    Dim PS, NumInd, C_Sede As Double
    Public Sostituisci As Boolean

    Public Sub CreaEseguiSpImport(ByRef Comando As String)
        Dim Tsql As String

        ' Cleared first, so errorImp reflects only this call.
        errorImp = False
        ' The DROP fails when the procedure does not exist yet; that error is skipped so the first
        ' run still works.
        On Error Resume Next
        ' Creo Stored Procedures Delete
        Tsql = vbCrLf & " DROP PROCEDURE [Sp_ImpTabella" & NomePc & "]" & vbCrLf
        cn_Synchro.Execute(Tsql)

        ' From here on, errors go to the handler instead of being skipped.
        On Error GoTo Errore

        Tsql = vbCrLf
        Tsql = "CREATE PROCEDURE [Sp_ImpTabella" & NomePc & "]" & vbCrLf
        Tsql = Tsql & "AS " & vbCrLf
        Tsql = Tsql & "BEGIN " & vbCrLf
        Tsql = Tsql & Comando & vbCrLf
        Tsql = Tsql & "End " & vbCrLf

        cn_Synchro.Execute(Tsql)


        cn_Synchro.Execute("[Sp_ImpTabella" & NomePc & "]")

        Exit Sub
Errore:
        MsgBox(Err.Description)
        errorImp = True
        SalvaInTxtComando(Comando)
        ' The call ends at the first failing statement, so a failed CREATE does not run the
        ' procedure.
        Exit Sub

    End Sub


    Public Sub CreaEseguiSpExport(ByRef Comando As String)
        Dim Tsql As String

        ' As in the import sub, a failing DROP is ignored.
        On Error Resume Next
        ' Creo Stored Procedures Delete
        Tsql = vbCrLf & " DROP PROCEDURE [Sp_ExpTabella" & NomePc & "]" & vbCrLf
        cn.Execute(Tsql)

        On Error GoTo Errore

        Tsql = vbCrLf
        Tsql = Tsql & "CREATE PROCEDURE [Sp_ExpTabella" & NomePc & "]" & vbCrLf
        Tsql = Tsql & "AS " & vbCrLf
        Tsql = Tsql & "BEGIN " & vbCrLf
        Tsql = Tsql & Comando & vbCrLf
        Tsql = Tsql & "End " & vbCrLf
        cn.Execute(Tsql)
Operazione:
        cn.Execute("[Sp_ExpTabella" & NomePc & "]")
Uscita:
        Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(Comando)
        ' Any error, at any step, ends the sub.
        If Err.Description Like "*non *valido." Then
            Resume Uscita
        End If
        Resume Uscita


    End Sub

End Module
