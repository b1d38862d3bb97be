' Three existence checks that each open their own local connection, try to open a budget table in
' table mode, and return True on success or False on a trapped error. VerificaBudgetSqlToMdb looks
' in Nome_Db on the server, and VerificaBudgetPropostaSqlToMdb looks in S_C_Temp.
' VerificaBudgetEsportaSqlToMdb reads the project's Description from progetti in S_C_Temp, then
' checks that table in an Access file. The only state written here and seen elsewhere is TblInput
' and rrcd10.
Imports ADODB
Module VerificaEsistenzaBudgetSqlToMdb1
    Public Function VerificaBudgetSqlToMdb(ByRef Nomebudget As String) As Boolean
        Dim verofalso As Boolean
        Dim StrBudget As String
        Dim rec As Recordset
        Dim conn As ADODB.Connection

        conn = New ADODB.Connection
        conn.Open(ConnServer & "database=" & Nome_Db)
        rec = New Recordset
        ' The handler is armed only after the connect, so a failed connect reaches the caller
        ' rather than returning False.
        On Error GoTo Errore
        rec.Open(NomeTabellaSql(Nomebudget), conn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdTable)

        VerificaBudgetSqlToMdb = True
        rec.Close()
        rec = Nothing
        conn.Close()
        Exit Function
Errore:
        conn.Close()
        VerificaBudgetSqlToMdb = False
    End Function
    Public Function VerificaBudgetPropostaSqlToMdb(ByRef NomeProposta As String) As Boolean
        Dim verofalso As Boolean
        Dim strben As String
        Dim rec As Recordset
        Dim cndbf As ADODB.Connection

        verofalso = False
        ' IsNt is checked before connecting, so a rejected name never opens S_C_Temp.
        If IsNt(NomeProposta) Then
            VerificaBudgetPropostaSqlToMdb = False
            Exit Function
        End If
        cndbf = New ADODB.Connection
        cndbf.Open(S_C_Temp)
        rec = New Recordset

        On Error GoTo Errore

        rec.Open(NomeTabellaSql(NomeProposta), cndbf, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdTable)
        VerificaBudgetPropostaSqlToMdb = True
        rec.Close()
        rec = Nothing
        cndbf.Close()
        Exit Function
Errore:
        cndbf.Close()
        VerificaBudgetPropostaSqlToMdb = False
    End Function

    Public Sub VerificaBudgetEsportaSqlToMdb(ByRef NomeFile As String, ByRef idprogetto As Integer, ByRef verofalso As Boolean)
        Dim rec As Recordset
        Dim CnSedeNew As Connection
        Dim CnDbSource As Connection

        If IsNt(idprogetto) Then
            verofalso = False

        Else
            CnDbSource = New Connection
            CnSedeNew = New Connection
            ' The connect and the query run before any handler, so their failures reach the
            ' caller; rrcd10 must be closed on entry.
            CnDbSource.Open(S_C_Temp)

            ' The Integer id is concatenated as text: 7 gives "... where id = 7".
            TblInput = "Select * from progetti where id = " & idprogetto

            rrcd10.Open(TblInput, CnDbSource, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' When no project has that id, both objects are closed and verofalso is False without
            ' opening the file.
            If rrcd10.EOF Then
                rrcd10.Close()
                CnDbSource.Close()
                verofalso = False
                Exit Sub
            End If
            rrcd10.MoveFirst()
            TblInput = rrcd10.Fields("Description").Value
            rrcd10.Close()
            CnDbSource.Close()

            ' From here a bad NomeFile or a missing table goes to Errore and leaves verofalso
            ' False.
            On Error GoTo Errore
            CnSedeNew.Open("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & NomeFile & ";")
            rec = New Recordset
            On Error GoTo Errore

            rec.Open(NomeTabellaSql(TblInput), CnSedeNew, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdTable)

            rec.Close()
            rec = Nothing

            CnSedeNew.Close()
            verofalso = True
            Exit Sub
Errore:
            If CnSedeNew.State <> ObjectStateEnum.adStateClosed Then CnSedeNew.Close()

            verofalso = False


        End If

    End Sub
    ''' <summary>
    ''' This module's own private copy of the bracketing helper: Prog]A becomes [Prog]]A].
    ''' </summary>
    Private Function NomeTabellaSql(ByVal nome As String) As String
        Return "[" & Replace(nome, "]", "]]") & "]"
    End Function
End Module
