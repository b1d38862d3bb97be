' Checks whether a budget table exists by opening it in table mode on some connection, returning
' True on success and False on any trapped error. The recordset is closed at once, so only whether
' it opens matters. The connection varies: cn, a new one to NewDataBaseLoco or Nome_Db, S_C_Temp,
' or an Access file through ACE OLEDB 12.0. Budget table names come from a project's Description
' in Progetti, read by F_TabBudget or inline through the shared rrcd10. Every check writes the
' shared TblInput. VerificaBudget and VerificaNomeBudget share RcdBudget, and the Proposta
' functions share cnsede, which must be closed on entry because they open it themselves.
Imports ADODB
Module VerificaEsistenzaBudget
    ''' <summary>
    ''' Returns the trimmed Description of the Progetti row with id C_Progetto, or "" when IsNt
    ''' rejects the id or the lookup fails.
    ''' </summary>
    Public Function F_TabBudget(ByRef C_Progetto As Double) As String
        On Error GoTo errore
        Dim StrBudget As String
        Dim rec As Recordset
        Dim nomeprogetto As String


        StrBudget = ""
        If IsNt(C_Progetto) Then
            F_TabBudget = StrBudget
            Exit Function
        End If
        ' The Double is concatenated as text: id 12 gives "... where id = 12".
        TblInput = "Select * from Progetti where id = " & C_Progetto
        rec = New Recordset
        ' From here any failure jumps to pi and returns "" without a message; this includes
        ' reading Fields at EOF when no row matches.
        On Error GoTo pi
        rec.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
        nomeprogetto = Trim(rec.Fields("Description").Value)
        StrBudget = nomeprogetto
        F_TabBudget = StrBudget
        rec.Close()

        Exit Function
' Only statements before the handler switch can land here; the message is shown and execution
' resumes at the next line.
errore:
        MsgBox(Err.Description)
        Resume Next
pi:

        ' Resume Next lets Close fail quietly when the recordset never opened.
        On Error Resume Next
        F_TabBudget = ""
        rec.Close()


    End Function
    ''' <summary>
    ''' VerificaBudget and VerificaNomeBudget both use this recordset; each opens and closes it, so
    ''' it is closed between their calls.
    ''' </summary>
    Dim RcdBudget As New Recordset
    ''' <summary>
    ''' True when the table named Nomebudget opens on cn; False for an IsNt name or any open error.
    ''' </summary>
    Public Function VerificaBudgetNome(ByRef Nomebudget As String) As Boolean
        Dim verofalso As Boolean
        Dim StrBudget As String
        Dim rec As Recordset


        verofalso = False
        If IsNt(Nomebudget) Then
            VerificaBudgetNome = verofalso
            Exit Function
        End If
        TblInput = Nomebudget
        rec = New Recordset

        On Error GoTo Errore
        ' adCmdTable makes the provider open the name as a whole table, so the name passes through
        ' NomeTabellaSql rather than into a query.
        rec.Open(NomeTabellaSql(TblInput), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdTable)
        verofalso = True
        rec.Close()
        rec = Nothing

        VerificaBudgetNome = verofalso
        Exit Function
Errore:
        VerificaBudgetNome = False

    End Function
    ''' <summary>
    ''' Looks up the project's table name, then checks that table on a separate connection to
    ''' NewDataBaseLoco.
    ''' </summary>
    Public Function VerificaFileLocoBudget(ByRef idprogetto As Object) As Boolean
        Dim verofalso As Boolean
        Dim StrBudget As String
        Dim rec As Recordset
        Dim cnloco As Connection

        verofalso = False
        If IsNt(idprogetto) Then
            verofalso = False
        Else
            ' A failed connect is not trapped here; the later table open on the closed connection
            ' raises and lands in Errore.
            On Error Resume Next
            cnloco = New Connection
            cnloco.Open(ConnServer & "nomedatabase=" & NewDataBaseLoco)
            Dim NomeTabella As String
            ' F_TabBudget reads Progetti through cn, not through cnloco.
            NomeTabella = F_TabBudget(idprogetto)
            TblInput = NomeTabella
            rec = New Recordset

            On Error GoTo Errore

            rec.Open(NomeTabellaSql(TblInput), cnloco, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdTable)
            verofalso = True
            rec.Close()
            rec = Nothing
            cnloco.Close()
            VerificaFileLocoBudget = verofalso
            Exit Function
Errore:
            verofalso = False
            ' Closed only if open, so a connect failure does not raise a second error here.
            If cnloco.State <> ObjectStateEnum.adStateClosed Then cnloco.Close()
        End If

        VerificaFileLocoBudget = verofalso
    End Function
    ''' <summary>
    ''' Unlike the other checks, this runs SELECT TOP 10 against the name instead of opening the
    ''' table, and no IsNt test guards the name.
    ''' </summary>
    Public Function VerificaEsisteTabella(ByRef Nomebudget As String) As Boolean
        Dim verofalso As Boolean
        Dim StrBudget As String
        Dim rec As Recordset

        TblInput = "Select top 10 * from " & NomeTabellaSql(Nomebudget)
        verofalso = False
        rec = New Recordset

        On Error GoTo Errore

        rec.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        verofalso = True
        rec.Close()
        rec = Nothing

        VerificaEsisteTabella = verofalso
        Exit Function
Errore:
        VerificaEsisteTabella = False
    End Function
    Public Function VerificaBudget(ByRef idprogetto As Double) As Boolean
        Dim verofalso As Boolean
        Dim tabella As String
        Dim rec As Recordset

        verofalso = False
        ' Leaving without assigning returns the Boolean default, False; the Errore path below ends
        ' the same way.
        If IsNt(idprogetto) Then
            verofalso = False
            Exit Function
        End If
        TblInput = F_TabBudget(idprogetto)

        On Error GoTo Errore

        ' The table name is the project's Description from F_TabBudget, in brackets.
        RcdBudget.Open(NomeTabellaSql(TblInput), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdTable)
        verofalso = True
        RcdBudget.Close()

        VerificaBudget = verofalso
        Exit Function
Errore:
        verofalso = False
        On Error Resume Next

    End Function
    ''' <summary>
    ''' Same check as VerificaBudget, but the caller gives the table name directly.
    ''' </summary>
    Public Function VerificaNomeBudget(ByRef TbLinput As String) As Boolean
        Dim verofalso As Boolean
        Dim tabella As String

        verofalso = False
        If IsNt(TbLinput) Then
            VerificaNomeBudget = verofalso
            Exit Function
        End If
        On Error GoTo Errore

        RcdBudget.Open(NomeTabellaSql(TbLinput), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdTable)
        verofalso = True
        RcdBudget.Close()

        VerificaNomeBudget = verofalso
        Exit Function
Errore:
        verofalso = False
        On Error Resume Next


    End Function
    ''' <summary>
    ''' Reports through both the return value and the ByRef VerificaBudget flag, which hides the
    ''' function of the same name inside this body.
    ''' </summary>
    Public Function VerificaBudgetProposta(ByRef NomeProposta As String, ByRef VerificaBudget As Boolean) As Boolean
        Dim verofalso As Boolean

        Dim rec As Recordset

        verofalso = False
        ' Only the flag is set here; the return value stays False by default.
        If IsNt(NomeProposta) Then
            VerificaBudget = False
            Exit Function
        End If
        TblInput = NomeProposta
        ' cnsede is opened before any handler is armed, so a connect failure, or cnsede already
        ' being open, reaches the caller as an exception.
        cnsede.Open(ConnServer & "database=" & Nome_Db)
        TblInput = NomeProposta
        On Error GoTo Errore
        rec = New Recordset

        On Error GoTo Errore

        rec.Open(NomeTabellaSql(TblInput), cnsede, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdTable)
        verofalso = True
        rec.Close()
        rec = Nothing
        verofalso = True
        VerificaBudget = True
        cnsede.Close()
        VerificaBudgetProposta = verofalso
        Exit Function
Errore:
        verofalso = False
        VerificaBudget = False
        ' Closing cnsede here lets the next Proposta check reopen it.
        If cnsede.State <> ObjectStateEnum.adStateClosed Then cnsede.Close()

    End Function

    ''' <summary>
    ''' Same check as VerificaBudgetProposta, but against the S_C_Temp connection.
    ''' </summary>
    Public Function VerificaBudgetPropostaSql(ByRef NomeProposta As String, ByRef VerificaBudget As Boolean) As Boolean
        Dim verofalso As Boolean
        Dim strben As String
        Dim rec As Recordset

        verofalso = False
        If IsNt(NomeProposta) Then
            VerificaBudget = False
            Exit Function
        End If

        cnsede.Open(S_C_Temp)
        TblInput = NomeProposta

        On Error GoTo Errore
        rec = New Recordset

        On Error GoTo Errore

        rec.Open(NomeTabellaSql(TblInput), cnsede, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdTable)
        VerificaBudget = True
        rec.Close()
        rec = Nothing
        verofalso = True
        VerificaBudget = True
        cnsede.Close()
        VerificaBudgetPropostaSql = verofalso
        Exit Function
Errore:
        verofalso = False
        VerificaBudget = False
        If cnsede.State <> ObjectStateEnum.adStateClosed Then cnsede.Close()
    End Function
    Public Function VerificaBudgetPropostaMdb(ByRef NomeProposta As String, ByRef NomeFile As String, ByRef VerificaBudget As Boolean) As Boolean
        Dim verofalso As Boolean
        Dim strben As String
        Dim rec As Recordset

        VerificaBudget = False
        verofalso = False
        If IsNt(NomeProposta) Then
            VerificaBudgetPropostaMdb = verofalso
            Exit Function
        End If
        If IsNt(NomeFile) Then
            VerificaBudgetPropostaMdb = verofalso
            Exit Function
        End If

        ' NomeFile goes into Data Source as it is, after both names passed IsNt. The file is
        ' opened before the handler, so a bad file reaches the caller.
        cnsede.Open("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & NomeFile & ";")
        TblInput = NomeProposta

        On Error GoTo Errore
        rec = New Recordset

        On Error GoTo Errore

        rec.Open(NomeTabellaSql(TblInput), cnsede, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdTable)
        verofalso = True
        rec.Close()
        rec = Nothing
        verofalso = True
        VerificaBudget = True
        cnsede.Close()
        VerificaBudgetPropostaMdb = verofalso
        Exit Function
Errore:
        verofalso = False
        VerificaBudget = False
        VerificaBudgetPropostaMdb = verofalso
        If cnsede.State <> ObjectStateEnum.adStateClosed Then cnsede.Close()

    End Function
    ''' <summary>
    ''' Same Access check as a Sub that returns through verofalso. It uses its own local connection
    ''' instead of cnsede, so no connection has to be closed beforehand.
    ''' </summary>
    Public Sub VerificaBudgetInMdb(ByRef NomeFile As String, ByRef Nomebudget As String, ByRef verofalso As Boolean)
        Dim rec As Recordset
        Dim cnSedeNew As Connection

        cnSedeNew = New Connection
        verofalso = False
        ' With Resume Next a failed file open is skipped; the table open on the unopened
        ' connection then jumps to Errore and leaves verofalso False.
        On Error Resume Next
        If IsNt(Nomebudget) Then
            Exit Sub
        End If
        If IsNt(NomeFile) Then
            Exit Sub
        End If

        cnSedeNew.Open("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & NomeFile & ";")
        TblInput = Nomebudget
        On Error GoTo Errore
        rec = New Recordset

        On Error GoTo Errore

        rec.Open(NomeTabellaSql(TblInput), cnSedeNew, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdTable)

        rec.Close()
        rec = Nothing
        verofalso = True
        cnSedeNew.Close()
        Exit Sub
Errore:
        verofalso = False
        If cnSedeNew.State <> ObjectStateEnum.adStateClosed Then cnSedeNew.Close()


    End Sub
    ''' <summary>
    ''' Checks Nomebudget on S_C_Temp through a local connection; there is no IsNt test, so every
    ''' name reaches the open.
    ''' </summary>
    Public Sub VerificaBudgetCnTemp(ByRef NomeFile As String, ByRef Nomebudget As String, ByRef verofalso As Boolean)
        Dim rec As Recordset
        Dim cnSedeNew As Connection

        cnSedeNew = New Connection
        verofalso = False
        On Error Resume Next

        TblInput = Nomebudget


        cnSedeNew.Open(S_C_Temp)
        rec = New Recordset

        On Error GoTo Errore

        rec.Open(NomeTabellaSql(TblInput), cnSedeNew, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdTable)
        verofalso = True
        rec.Close()
        rec = Nothing

        cnSedeNew.Close()
        Exit Sub
Errore:
        verofalso = False
        If cnSedeNew.State <> ObjectStateEnum.adStateClosed Then cnSedeNew.Close()

    End Sub
    ''' <summary>
    ''' Works in two steps: read the project's Description from Progetti in Nome_Db through the
    ''' shared rrcd10, then open that table in the Access file NomeFile.
    ''' </summary>
    Public Sub VerificaBudgetEsporta(ByRef NomeFile As String, ByRef idprogetto As Object, ByRef verofalso As Boolean)
        Dim rec As Recordset
        Dim cnSedeNew As Connection
        Dim CnModelloMdb As Connection
        Dim ConnSource As Connection

        cnSedeNew = New Connection
        If IsNt(idprogetto) Then
            verofalso = False

        Else
            ConnSource = New Connection
            ConnSource.Open(ConnServer & "database=" & Nome_Db)
            ' CDbl turns the Object id into a number before concatenation: 7 gives "... where id =
            ' 7".
            TblInput = "Select * from progetti where id = " & CDbl(idprogetto)
            ' No handler is armed yet, so a failed connect or query, or rrcd10 already being open,
            ' reaches the caller.
            rrcd10.Open(TblInput, ConnSource, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            On Error GoTo Errore
            ' From here, a project with no row raises before TblInput is set and goes to Errore
            ' with verofalso False.
            rrcd10.MoveFirst()
            TblInput = rrcd10.Fields("Description").Value
            rrcd10.Close()
            ConnSource.Close()

            On Error Resume Next
            cnSedeNew.Open("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & NomeFile & ";")
            rec = New Recordset
            On Error GoTo Errore

            rec.Open(NomeTabellaSql(TblInput), cnSedeNew, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdTable)
            verofalso = True
            rec.Close()
            rec = Nothing

            cnSedeNew.Close()
            Exit Sub
Errore:
            verofalso = False
            ' Each object is closed only if it is still open, because the failure may come before
            ' or after the closes above.
            If rrcd10.State <> ObjectStateEnum.adStateClosed Then rrcd10.Close()
            If ConnSource.State <> ObjectStateEnum.adStateClosed Then ConnSource.Close()
            If cnSedeNew.State <> ObjectStateEnum.adStateClosed Then cnSedeNew.Close()
        End If

    End Sub
    Public Sub VerificaBudgetEsportaSql(ByRef NomeFile As String, ByRef idprogetto As Object, ByRef verofalso As Boolean)
        Dim rec As Recordset
        Dim cnSedeNew As Connection
        Dim CnModelloMdb As Connection
        Dim ConnSource As Connection


        cnSedeNew = New Connection
        verofalso = False
        If IsNt(idprogetto) Then
            verofalso = False
        Else


            ConnSource = New Connection

            ConnSource.Open(ConnServer & "database=" & Nome_Db)
            TblInput = "Select * from progetti where id = " & CDbl(idprogetto)
            rrcd10.Open(TblInput, ConnSource, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Unlike VerificaBudgetEsporta, lookup errors are skipped here. With no row, TblInput
            ' keeps the SELECT text, which is then bracketed as the table name.
            On Error Resume Next
            rrcd10.MoveFirst()
            TblInput = rrcd10.Fields("Description").Value
            rrcd10.Close()



            On Error Resume Next
            ' ConnSource stays open until after the table check and is closed at the end or in
            ' Errore.
            cnSedeNew.Open(S_C_Temp)
            rec = New Recordset
            On Error GoTo Errore

            rec.Open(NomeTabellaSql(TblInput), cnSedeNew, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdTable)
            verofalso = True
            rec.Close()
            rec = Nothing

            cnSedeNew.Close()
            ConnSource.Close()
            Exit Sub
Errore:
            verofalso = False
            ' Resume Next lets both closes run even if one of them raises.
            On Error Resume Next
            If cnSedeNew.State <> ObjectStateEnum.adStateClosed Then cnSedeNew.Close()
            If ConnSource.State <> ObjectStateEnum.adStateClosed Then ConnSource.Close()
        End If


    End Sub

    ''' <summary>
    ''' Wraps a name in brackets and doubles any ]: Prog]A becomes [Prog]]A]. Because it is Private,
    ''' each module keeps its own copy.
    ''' </summary>
    Private Function NomeTabellaSql(ByVal nome As String) As String
        Return "[" & Replace(nome, "]", "]]") & "]"
    End Function

End Module
