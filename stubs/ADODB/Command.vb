' Stand-in for the ADODB COM library: Command, Parameters and Parameter, run through
' System.Data.SqlClient (text with ? placeholders bound by position, or a stored procedure).
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Text

<ComVisible(True), ProgId("ADODB.Command")>
Public Class Command
    Public Property CommandText As String = ""
    Public Property CommandType As CommandTypeEnum = CommandTypeEnum.adCmdUnknown
    Public Property CommandTimeout As Integer = 30
    Public ReadOnly Property Parameters As New Parameters
    Public Property ActiveConnection As Object

    Public Sub let_ActiveConnection(value As Object)
        ActiveConnection = value
    End Sub

    Default Public ReadOnly Property Item(Index As Object) As Parameter
        Get
            Return Parameters(Index)
        End Get
    End Property

    ''' <summary>
    ''' Type sets the SqlClient type only for adDouble, adDate/adDBTimeStamp and adVarWChar (below).
    ''' For any other Type the SqlClient type follows the value, whereas ADO binds each parameter as
    ''' its declared type.
    ''' </summary>
    Public Function CreateParameter(Optional Name As String = "", Optional Type As DataTypeEnum = DataTypeEnum.adEmpty, Optional Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput, Optional Size As Integer = 0, Optional Value As Object = Nothing) As Parameter
        Return New Parameter With {.Name = Name, .Type = Type, .Direction = Direction, .Size = Size, .Value = Value}
    End Function

    ''' <summary>
    ''' Options is ignored here. ADO reads the command type and execute options from it.
    ''' </summary>
    Public Function Execute(Optional ByRef RecordsAffected As Object = Nothing, Optional Parameters As Object = Nothing, Optional Options As Integer = -1) As Recordset
        Dim cn = TryCast(ActiveConnection, Connection)
        If cn Is Nothing Then
            If ActiveConnection Is Nothing Then Throw AdoError.Create(AdoError.BadArguments, "The connection cannot be used to perform this operation. It is either closed or invalid in this context.")
            cn = New Connection()
            cn.Open(CStr(ActiveConnection))
        End If
        If TypeOf Parameters Is Array Then
            Dim values = DirectCast(Parameters, Array)
            For i = 0 To Math.Min(values.Length, Me.Parameters.Count) - 1
                Me.Parameters(i).Value = values.GetValue(i)
            Next
        End If
        Dim rs As New Recordset
        RecordsAffected = LoadInto(rs, cn)
        Return rs
    End Function

    ''' <summary>Runs the command on cn into rs (Execute, and a Recordset opened on the command).</summary>
    Friend Function LoadInto(rs As Recordset, cn As Connection) As Integer
        Dim proc = CommandType = CommandTypeEnum.adCmdStoredProc
        Dim names As New List(Of String)
        Dim sql = If(proc, CommandText, Placeholders(CommandText, Me.Parameters.Count, names))
        Return rs.Load(cn, sql,
            Sub(cmd)
                If proc Then cmd.CommandType = Data.CommandType.StoredProcedure
                For i = 0 To Me.Parameters.Count - 1
                    Dim p = Me.Parameters(i)
                    ' Stored-procedure parameters are bound by name here, so each one needs the
                    ' procedure's own parameter name. ADO can also bind them by position.
                    Dim name = If(proc, "@" & p.Name.TrimStart("@"c), names(i))
                    Dim sp = cmd.Parameters.AddWithValue(name, If(p.Value, DBNull.Value))
                    Select Case p.Type
                        Case DataTypeEnum.adDouble : sp.SqlDbType = SqlDbType.Float
                        Case DataTypeEnum.adDate, DataTypeEnum.adDBTimeStamp : sp.SqlDbType = SqlDbType.DateTime
                        Case DataTypeEnum.adVarWChar : sp.SqlDbType = SqlDbType.NVarChar
                    End Select
                    If p.Size > 0 Then sp.Size = p.Size
                    sp.Direction = If(p.Direction = ParameterDirectionEnum.adParamOutput, ParameterDirection.Output,
                                   If(p.Direction = ParameterDirectionEnum.adParamInputOutput, ParameterDirection.InputOutput,
                                   If(p.Direction = ParameterDirectionEnum.adParamReturnValue, ParameterDirection.ReturnValue, ParameterDirection.Input)))
                Next
            End Sub,
            Sub(cmd)
                For i = 0 To Me.Parameters.Count - 1
                    If Me.Parameters(i).Direction <> ParameterDirectionEnum.adParamInput Then Me.Parameters(i).Value = cmd.Parameters(i).Value
                Next
            End Sub, CommandTimeout)
    End Function

    ''' <summary>Each ? outside quotes and brackets becomes @P1, @P2, ... in order.</summary>
    Private Shared Function Placeholders(text As String, count As Integer, names As List(Of String)) As String
        Dim sb As New StringBuilder
        Dim quote As Char = Nothing
        For Each c In text
            If quote <> Nothing Then
                If c = quote Then quote = Nothing
                sb.Append(c)
            ElseIf c = "'"c OrElse c = """"c Then
                quote = c
                sb.Append(c)
            ElseIf c = "["c Then
                quote = "]"c
                sb.Append(c)
            ElseIf c = "?"c Then
                names.Add("@P" & (names.Count + 1))
                sb.Append(names(names.Count - 1))
            Else
                sb.Append(c)
            End If
        Next
        Do While names.Count < count
            names.Add("@P" & (names.Count + 1))
        Loop
        Return sb.ToString()
    End Function
End Class

Public Class Parameters
    Implements IEnumerable

    Private ReadOnly mList As New List(Of Parameter)

    Public Sub Append(Parameter As Object)
        mList.Add(DirectCast(Parameter, Parameter))
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return mList.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(Index As Object) As Parameter
        Get
            If TypeOf Index Is String Then
                For Each p In mList
                    If String.Equals(p.Name.TrimStart("@"c), CStr(Index).TrimStart("@"c), StringComparison.OrdinalIgnoreCase) Then Return p
                Next
            ElseIf Index IsNot Nothing AndAlso IsNumeric(Index) AndAlso CInt(Index) >= 0 AndAlso CInt(Index) < mList.Count Then
                Return mList(CInt(Index))
            End If
            Throw AdoError.Create(AdoError.ItemNotFound)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mList.GetEnumerator()
    End Function
End Class

Public Class Parameter
    Public Property Name As String = ""
    Public Property Type As DataTypeEnum
    Public Property Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput
    Public Property Size As Integer
    Public Property Value As Object
End Class
