' Queries the SQL Server catalog master.dbo.sysdatabases to find the folder that holds database
' files and to check whether a database is attached. Every routine builds the same ODBC connection
' string in the shared Stringa from Nome_Server, Nome_UID and Nome_PWD. VerificaAttachDB,
' VerificaFileDB and CancellaLog reuse the module-level Cn_Db and RcdSql, so one call must finish
' before the next opens them again, while IndirizzoDbSql works on its own local connection.
Imports ADODB
Module VerDb
    Dim RcdSql As New ADODB.Recordset
    Dim Cn_Db As New ADODB.Connection

    ''' <summary>
    ''' Returns the folder, with trailing backslash, of the server's lowest-dbid database file when
    ''' IsNt is True for Nome_IndirizzoMdf, otherwise the folder of Nome_IndirizzoMdf itself; on an
    ''' error it closes the connection if it is open and returns Indirizzo as far as it was set.
    ''' </summary>
    Public Function IndirizzoDbSql() As String
        Dim Cn_Db As New Connection
        Dim rs As New Recordset
        Dim Indirizzo As String
        Dim i As Integer
        Dim ilp As Integer
        On Error GoTo Fine
        Indirizzo = ""
        Leggi_IndirizzoMdf()
        If IsNt(Nome_IndirizzoMdf) = True Then
            Err.Clear()
            ' UID and PWD stay blank when IsNt is True for them, giving for example Driver=SQL
            ' Server;Server=X;UID=;PWD=;.
            Stringa = "Driver=SQL Server;Server=" & Nome_Server & ";UID="
            If IsNt(Nome_UID) = False Then
                Stringa = Stringa & Nome_UID
            End If
            Stringa = Stringa & ";PWD="
            If IsNt(Nome_PWD) = False Then
                Stringa = Stringa & Nome_PWD
            End If
            Stringa = Stringa & ";"
            Cn_Db.Open(Stringa)

            ' Ordering by dbid makes the first row the lowest-numbered database, whose Filename
            ' supplies the folder.
            rs.Open("SELECT * FROM master.dbo.sysdatabases order by dbid asc", Cn_Db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockPessimistic)
            If rs.EOF = False Then Stringa = rs.Fields("Filename").Value
            rs.Close()
            If Len(Stringa) < 1 Then
                MsgBox("Errore sql")
                Indirizzo = ""
            Else
                ' ilp ends on the last backslash, so C:\Data\master.mdf yields C:\Data\; with no
                ' backslash ilp stays 0 and Mid returns an empty string.
                For i = 1 To Len(Stringa)
                    If Mid(Stringa, i, 1) = "\" Then
                        ilp = i
                    End If
                Next i
                Indirizzo = Mid(Stringa, 1, ilp)
            End If
            Cn_Db.Close()
            Return Indirizzo
        Else
            Stringa = Nome_IndirizzoMdf
            For i = 1 To Len(Stringa)
                If Mid(Stringa, i, 1) = "\" Then
                    ilp = i
                End If
            Next i
            Indirizzo = Mid(Stringa, 1, ilp)
            Return Indirizzo
        End If
Fine:   'errore su Sql
        If (Cn_Db.State And ObjectStateEnum.adStateOpen) <> 0 Then Cn_Db.Close()
        Return Indirizzo

    End Function

    ''' <summary>
    ''' Returns True when a database with that name appears in sysdatabases, with quotes in the name
    ''' doubled for the SQL literal; any error also yields True.
    ''' </summary>
    Public Function VerificaAttachDB(ByRef nome As String, ByRef Indirizzo As String, ByRef NomeFile As String) As Boolean
        On Error GoTo fine
        Stringa = "Driver=SQL Server;Server=" & Nome_Server & ";UID="
        If IsNt(Nome_UID) = False Then
            Stringa = Stringa & Nome_UID
        End If
        Stringa = Stringa & ";PWD="
        If IsNt(Nome_PWD) = False Then
            Stringa = Stringa & Nome_PWD
        End If
        Stringa = Stringa & ";"

        Cn_Db.Open(Stringa)

        RcdSql.Open("SELECT * FROM master.dbo.sysdatabases WHERE name = N'" & Replace(nome, "'", "''") & "' ", Cn_Db, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If RcdSql.EOF = False Then
            VerificaAttachDB = True
        Else
            VerificaAttachDB = False
        End If
        RcdSql.Close()
        Cn_Db.Close()
        Exit Function
fine:
        If (RcdSql.State And ObjectStateEnum.adStateOpen) <> 0 Then RcdSql.Close()
        If (Cn_Db.State And ObjectStateEnum.adStateOpen) <> 0 Then Cn_Db.Close()
        VerificaAttachDB = True

    End Function

    ''' <summary>
    ''' Returns True when a database's Filename exactly equals Indirizzo. A failure to open the
    ''' connection goes up to the caller, while Finally closes the recordset and the connection
    ''' whatever the query does.
    ''' </summary>
    Public Function VerificaFileDB(ByRef nome As String, ByRef Indirizzo As String, ByRef NomeFile As String) As Boolean
        Stringa = "Driver=SQL Server;Server=" & Nome_Server & ";UID="
        If IsNt(Nome_UID) = False Then
            Stringa = Stringa & Nome_UID
        End If
        Stringa = Stringa & ";PWD="
        If IsNt(Nome_PWD) = False Then
            Stringa = Stringa & Nome_PWD
        End If
        Stringa = Stringa & ";"

        Cn_Db.Open(Stringa)
        Try
            RcdSql.Open("SELECT * FROM master.dbo.sysdatabases WHERE Filename ='" & Replace(Indirizzo, "'", "''") & "' ", Cn_Db, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If RcdSql.EOF = False Then
                VerificaFileDB = True
            Else
                VerificaFileDB = False
            End If
        Finally
            If (RcdSql.State And ObjectStateEnum.adStateOpen) <> 0 Then RcdSql.Close()
            Cn_Db.Close()
        End Try
    End Function

    ''' <summary>
    ''' Copies into ss the file path of the database named nome, with ADO opening its own connection
    ''' from the connection string; under On Error Resume Next, ss keeps its earlier value if the
    ''' name is missing or any step fails.
    ''' </summary>
    Public Sub CancellaLog(ByRef nome As String, ByRef ss As String)
        Stringa = "Driver=SQL Server;Server=" & Nome_Server & ";UID="
        If IsNt(Nome_UID) = False Then
            Stringa = Stringa & Nome_UID
        End If
        Stringa = Stringa & ";PWD="
        If IsNt(Nome_PWD) = False Then
            Stringa = Stringa & Nome_PWD
        End If
        Stringa = Stringa & ";"
        On Error Resume Next
        RcdSql.Open("SELECT * FROM master.dbo.sysdatabases WHERE name = N'" & Replace(nome, "'", "''") & "' ", Stringa, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If RcdSql.EOF = False Then
            ss = RcdSql.Fields("Filename").Value
        End If
        RcdSql.Close()
        Cn_Db.Close()
    End Sub
End Module
