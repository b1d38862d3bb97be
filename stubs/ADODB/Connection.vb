' Stand-in for the ADODB COM library: Connection. It turns the ODBC / OLE DB strings the parts
' build (Driver=SQL Server;Server=...;UID=;PWD=;...;DATABase=..., Provider=SQLOLEDB;...) into a
' System.Data.SqlClient connection and runs the SQL through it. Access files (Provider=
' Microsoft.ACE/Jet) have no engine here: such a connection opens on an existing file, and
' reading or running SQL through it raises an error.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Text

<ComVisible(True), ProgId("ADODB.Connection")>
Public Class Connection
    Public Property ConnectionString As String = ""
    Public Property CommandTimeout As Integer = 30
    ''' <summary>
    ''' This property is not applied when the connection opens; only a timeout key in the connection
    ''' string is. ADO uses this property as the open timeout.
    ''' </summary>
    Public Property ConnectionTimeout As Integer = 15
    ''' <summary>
    ''' Setting this changes nothing here. In ADO, a recordset the connection opens takes its cursor
    ''' location from this property.
    ''' </summary>
    Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer

    Friend Sql As SqlConnection
    ''' <summary>The transaction BeginTrans opened, which every command joins until CommitTrans or RollbackTrans.</summary>
    Friend Tran As SqlTransaction
    Friend AccessFile As String
    ''' <summary>The recordsets opened on it, which Close closes too.</summary>
    Friend ReadOnly Recordsets As New List(Of WeakReference)

    Public ReadOnly Property State As Integer
        Get
            Return If(Sql IsNot Nothing OrElse AccessFile IsNot Nothing, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
        End Get
    End Property

    ''' <summary>
    ''' Options is ignored, so an asynchronous open still blocks until the server answers, unlike in
    ''' ADO.
    ''' </summary>
    Public Sub Open(Optional ConnectionString As String = "", Optional UserID As String = "", Optional Password As String = "", Optional Options As Integer = -1)
        If State = ObjectStateEnum.adStateOpen Then Throw AdoError.Create(AdoError.ObjectOpen)
        If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
        Dim keys = ParseConnectionString(Me.ConnectionString)
        If UserID <> "" Then keys("uid") = UserID
        If Password <> "" Then keys("pwd") = Password
        Dim provider = Value(keys, "provider")
        If provider.StartsWith("Microsoft.ACE", StringComparison.OrdinalIgnoreCase) OrElse provider.StartsWith("Microsoft.Jet", StringComparison.OrdinalIgnoreCase) Then
            Dim file = Value(keys, "data source").Replace("\"c, "/"c)
            If Not IO.File.Exists(file) Then Throw AdoError.Create(AdoError.Failed, "Could not find file '" & Value(keys, "data source") & "'.")
            ' An Access connection only records the file's path; no database is opened. State
            ' still reads as open, and every command run on it raises an error, whereas ADO opens
            ' the database through the ACE/Jet provider.
            AccessFile = file
            Return
        End If
        ' A string that names no server reaches none, as with the ODBC driver manager.
        If Value(keys, "data source") = "" Then Throw AdoError.Create(AdoError.Failed, "[Microsoft][ODBC Driver Manager] Data source name not found and no default driver specified")
        Dim timeout = Value(keys, "commandtimeout")
        If timeout <> "" Then CommandTimeout = CInt(timeout)
        Dim c As New SqlConnection(ToSqlClient(keys))
        Try
            c.Open()
        Catch ex As Exception
            ' A failed open must not stay in SqlClient's pool: ADO would try again at once.
            SqlConnection.ClearPool(c)
            c.Dispose()
            Throw AdoError.From(ex)
        End Try
        Sql = c
    End Sub

    Public Sub Close()
        If State = ObjectStateEnum.adStateClosed Then Throw AdoError.Create(AdoError.ObjectClosed)
        For Each w In Recordsets
            Dim rs = TryCast(w.Target, Recordset)
            If rs IsNot Nothing AndAlso rs.State = ObjectStateEnum.adStateOpen AndAlso rs.LoadedOn Is Me Then rs.Closed()
        Next
        Recordsets.Clear()
        AccessFile = Nothing
        If Sql IsNot Nothing Then Sql.Dispose()
        Sql = Nothing
        Tran = Nothing
    End Sub

    Public Function BeginTrans() As Integer
        If Sql Is Nothing Then Throw AdoError.Create(AdoError.ObjectClosed)
        Try
            Tran = Sql.BeginTransaction()
        Catch ex As Exception
            Throw AdoError.From(ex)
        End Try
        Return 1
    End Function

    Public Sub CommitTrans()
        EndTrans(True)
    End Sub

    Public Sub RollbackTrans()
        EndTrans(False)
    End Sub

    Private Sub EndTrans(commit As Boolean)
        If Tran Is Nothing Then Throw AdoError.Create(AdoError.Failed, "No transaction is active.")
        Try
            If commit Then Tran.Commit() Else Tran.Rollback()
        Catch ex As Exception
            Throw AdoError.From(ex)
        Finally
            Tran = Nothing
        End Try
    End Sub

    ''' <summary>Runs CommandText; a statement that gives rows returns them as an open Recordset,
    ''' otherwise a closed one, with the rows touched in RecordsAffected.</summary>
    Public Function Execute(CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional Options As Integer = -1) As Recordset
        ' Options is ignored, so the text is always run as SQL. ADO can treat it as a table or
        ' procedure name, as Options says.
        Dim rs As New Recordset
        RecordsAffected = rs.Load(Me, CommandText, Nothing, Nothing, CommandTimeout)
        Return rs
    End Function

    Friend Function NewCommand(text As String, timeout As Integer) As SqlCommand
        If State = ObjectStateEnum.adStateClosed Then Throw AdoError.Create(AdoError.ObjectClosed)
        If Sql Is Nothing Then Throw AdoError.Create(AdoError.Failed, "The Microsoft Access database engine is not available here (" & AccessFile & ").")
        Return New SqlCommand(text, Sql, Tran) With {.CommandTimeout = timeout}
    End Function

    ''' <summary>Splits key=value pairs (values may be quoted) under normalised key names.</summary>
    Friend Shared Function ParseConnectionString(s As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim i = 0
        Do While i < s.Length
            Dim eq = s.IndexOf("="c, i)
            If eq < 0 Then Exit Do
            Dim key = s.Substring(i, eq - i).Trim().Trim(";"c).Trim()
            i = eq + 1
            Dim val As String
            Dim t = i
            Do While t < s.Length AndAlso s(t) = " "c
                t += 1
            Loop
            If t < s.Length AndAlso (s(t) = """"c OrElse s(t) = "{"c) Then
                Dim close = If(s(t) = "{"c, "}"c, """"c)
                Dim e = s.IndexOf(close, t + 1)
                If e < 0 Then e = s.Length
                val = s.Substring(t + 1, e - t - 1)
                i = s.IndexOf(";"c, Math.Min(e, s.Length))
                If i < 0 Then i = s.Length
            Else
                Dim e = s.IndexOf(";"c, i)
                If e < 0 Then e = s.Length
                val = s.Substring(i, e - i).Trim()
                i = e
            End If
            i += 1
            d(NormalKey(key)) = val
        Loop
        Return d
    End Function

    Private Shared Function NormalKey(key As String) As String
        Select Case key.ToLowerInvariant().Replace(" ", "").Replace("_", "")
            Case "server", "datasource", "address", "addr", "networkaddress" : Return "data source"
            Case "database", "initialcatalog" : Return "database"
            Case "uid", "userid", "user" : Return "uid"
            Case "pwd", "password" : Return "pwd"
            Case "trustedconnection", "thrustedconnection", "integratedsecurity" : Return "trusted"
            Case "app", "applicationname" : Return "app"
            Case "wsid", "workstationid" : Return "wsid"
            Case "connecttimeout", "timeout", "connectiontimeout" : Return "connect timeout"
            Case Else : Return key.ToLowerInvariant().Replace(" ", "")
        End Select
    End Function

    Private Shared Function Value(d As Dictionary(Of String, String), key As String) As String
        Dim v As String = Nothing
        Return If(d.TryGetValue(key, v), v, "")
    End Function

    ''' <summary>The SqlClient string for parsed ODBC/OLE DB keys: a SQL login when a user is given,
    ''' an integrated one otherwise.</summary>
    Friend Shared Function ToSqlClient(keys As Dictionary(Of String, String)) As String
        Dim b As New SqlConnectionStringBuilder()
        b.DataSource = Value(keys, "data source")
        If Value(keys, "database") <> "" Then b.InitialCatalog = Value(keys, "database")
        If Value(keys, "uid") <> "" Then
            b.UserID = Value(keys, "uid")
            b.Password = Value(keys, "pwd")
        Else
            b.IntegratedSecurity = True
        End If
        If Value(keys, "app") <> "" Then b.ApplicationName = Value(keys, "app")
        If Value(keys, "wsid") <> "" Then b.WorkstationID = Value(keys, "wsid")
        If Value(keys, "connect timeout") <> "" Then b.ConnectTimeout = CInt(Value(keys, "connect timeout"))
        Return b.ConnectionString
    End Function
End Class

''' <summary>ADO's errors, raised as COMExceptions so Err.Number and Err.Description read as under ADO.</summary>
Friend Module AdoError
    Public Const NoCurrentRecord As Integer = &H800A0BCD   ' 3021
    Public Const ItemNotFound As Integer = &H800A0CC1      ' 3265
    Public Const ObjectClosed As Integer = &H800A0E78      ' 3704
    Public Const ObjectOpen As Integer = &H800A0E79        ' 3705
    Public Const BadArguments As Integer = &H800A0BB9      ' 3001
    Public Const NotAllowed As Integer = &H800A0CB3        ' 3251
    Public Const Failed As Integer = &H80004005
    Public Const SqlError As Integer = &H80040E14
    Public Const Timeout As Integer = &H80040E31
    Public Const RowNotFound As Integer = &H80004005

    Public Function Create(code As Integer, Optional message As String = Nothing) As COMException
        If message Is Nothing Then
            Select Case code
                Case NoCurrentRecord : message = "Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record."
                Case ItemNotFound : message = "Item cannot be found in the collection corresponding to the requested name or ordinal."
                Case ObjectClosed : message = "Operation is not allowed when the object is closed."
                Case ObjectOpen : message = "Operation is not allowed when the object is open."
                Case NotAllowed : message = "Current Recordset does not support updating. This may be a limitation of the provider, or of the selected locktype."
                Case RowNotFound : message = "Row cannot be located for updating. Some values may have been changed since it was last read."
                Case Else : message = "Unspecified error"
            End Select
        End If
        Return New COMException(message, code)
    End Function

    ''' <summary>A server or driver error as ADO would raise it: the first error's message, a timeout as 0x80040E31.</summary>
    Public Function From(ex As Exception) As Exception
        If TypeOf ex Is COMException Then Return ex
        Dim sq = TryCast(ex, SqlException)
        If sq IsNot Nothing AndAlso sq.Number = -2 Then Return New COMException(sq.Errors(0).Message, Timeout)
        If sq IsNot Nothing Then Return New COMException(sq.Errors(0).Message, SqlError)
        Return New COMException(ex.Message, Failed)
    End Function
End Module
