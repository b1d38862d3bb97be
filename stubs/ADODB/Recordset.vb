' Stand-in for the ADODB COM library: Recordset, Fields and Field. A Recordset reads its rows
' into memory (a DataTable), with the table's key columns hidden after the selected ones, moves
' over them, filters them, and writes AddNew/Update/Delete back with parameterised
' INSERT/UPDATE/DELETE on the table it was read from, finding a row by its key.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

''' <summary>
''' Only part of ADO's Recordset is here: there is no Find, Move, Bookmark, Sort, GetRows,
''' UpdateBatch or NextRecordset. All rows are read into memory at Open, whatever the cursor type,
''' so a keyset or dynamic cursor here does not see other users' changes the way it does in ADO.
''' </summary>
<ComVisible(True), ProgId("ADODB.Recordset")>
Public Class Recordset
    Public Property CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly
    ''' <summary>
    ''' adLockPessimistic takes no lock here: a row is checked only when it is written back. ADO's
    ''' server cursor locks the record as soon as editing starts.
    ''' </summary>
    Public Property LockType As LockTypeEnum = LockTypeEnum.adLockReadOnly
    Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer
    Public Property Source As Object

    Private mActive As Object
    Private mConn As Connection
    Friend ReadOnly Property LoadedOn As Connection
        Get
            Return mConn
        End Get
    End Property
    Private mOpen As Boolean
    Private mTable As DataTable
    Private mNames As String()
    Private mRows As New List(Of DataRow)
    Private mPos As Integer
    Private mOnDeleted As Boolean
    Private mNew As DataRow
    Private mEdited As New List(Of Integer)
    Private mFilter As Object = ""
    Private mSql As String
    Private mBase As String
    Private mBaseCols As Dictionary(Of String, String)
    Private mIdentity As String
    ''' <summary>The base table's key columns (its primary key, else its identity column) and how
    ''' many of them the rows carry, hidden, after the selected fields.</summary>
    Private mKeys As List(Of String)
    Private mHidden As Integer
    ''' <summary>Read-only as asked, or because its rows are no table rows (DISTINCT, GROUP BY, UNION,
    ''' aggregates): ADO on SQL Server opens a keyset cursor over those read-only.</summary>
    Private mReadOnly As Boolean
    Private mFields As New Fields(Me)

    Public Property ActiveConnection As Object
        Get
            Return If(TypeOf mActive Is Connection OrElse mConn Is Nothing, mActive, mConn)
        End Get
        Set(value As Object)
            mActive = value
        End Set
    End Property

    ''' <summary>The interop setter the upgraded code calls by name: a Connection or a connection string.</summary>
    Public Sub let_ActiveConnection(value As Object)
        mActive = value
    End Sub

    Public ReadOnly Property State As Integer
        Get
            Return If(mOpen, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
        End Get
    End Property

    Public ReadOnly Property Fields As Fields
        Get
            Return mFields
        End Get
    End Property

    ''' <summary>rs("x") and rs!x: the Field; assigning sets its value.</summary>
    Default Public Property Item(Index As Object) As Object
        Get
            Return mFields(Index)
        End Get
        Set(value As Object)
            mFields(Index).Value = value
        End Set
    End Property

    Public Sub Open(Optional Source As Object = Nothing, Optional ActiveConnection As Object = Nothing, Optional CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional Options As Integer = -1)
        If mOpen Then Throw AdoError.Create(AdoError.ObjectOpen)
        If Given(Source) Then Me.Source = Source
        If Given(ActiveConnection) Then mActive = ActiveConnection
        If CursorType <> CursorTypeEnum.adOpenUnspecified Then Me.CursorType = CursorType
        If LockType <> LockTypeEnum.adLockUnspecified Then Me.LockType = LockType
        Dim command = TryCast(Me.Source, Command)
        If command IsNot Nothing Then
            ' A command brings its own connection and parameters; a connection kept from an earlier Open gives way to it.
            If Not Given(ActiveConnection) Then mActive = command.ActiveConnection
            Dim ccn = TryCast(mActive, Connection)
            If ccn Is Nothing Then ccn = New Connection() : ccn.Open(CStr(mActive))
            mBase = BaseTable(command.CommandText)
            command.LoadInto(Me, ccn)
            Exit Sub
        End If
        Dim cn = TryCast(mActive, Connection)
        If cn Is Nothing Then
            If Not Given(mActive) Then Throw AdoError.Create(AdoError.BadArguments, "The connection cannot be used to perform this operation. It is either closed or invalid in this context.")
            cn = New Connection()
            cn.Open(CStr(mActive))
        End If
        Dim src = CStr(Me.Source).Trim()
        Dim sql = src
        mBase = Nothing
        If Options = CommandTypeEnum.adCmdStoredProc Then
            sql = "EXEC " & src
        ElseIf Options = CommandTypeEnum.adCmdTable OrElse Not Regex.IsMatch(src, "\s") AndAlso Not Regex.IsMatch(src, "^(select|exec|execute)\b", RegexOptions.IgnoreCase) Then
            sql = "SELECT * FROM " & src
            mBase = src
        Else
            mBase = BaseTable(src)
        End If
        Load(cn, sql, Nothing, Nothing, cn.CommandTimeout)
    End Sub

    ''' <summary>The table a SELECT reads first, in its own FROM (not a subquery's), where
    ''' AddNew/Update/Delete write back.</summary>
    Private Shared Function BaseTable(sql As String) As String
        Dim at = FromAt(sql)
        Dim m = Regex.Match(sql.Substring(Math.Max(at, 0)), "^from\s+" & TableName, RegexOptions.IgnoreCase)
        Return If(at >= 0 AndAlso m.Success, m.Groups(1).Value, Nothing)
    End Function

    Private Const TableName = "((?:\[[^\]]+\]|[\w#@$]+)(?:\s*\.\s*(?:\[[^\]]+\]|[\w#@$]*))*)"

    ''' <summary>Where the FROM of a SELECT stands, outside quotes and parentheses; -1 for none.</summary>
    Private Shared Function FromAt(sql As String) As Integer
        Dim m = Regex.Match(Outer(sql), "^\s*select\b.*?\bfrom\s", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Return If(m.Success, m.Index + m.Length - 5, -1)
    End Function

    ''' <summary>The statement with what stands in quotes, brackets or parentheses blanked out.</summary>
    Private Shared Function Outer(sql As String) As String
        Dim top As New Text.StringBuilder(sql)
        Dim depth = 0, quote As Char = Nothing
        For i = 0 To sql.Length - 1
            Dim c = sql(i)
            If quote <> Nothing Then
                If c = quote Then quote = Nothing
            ElseIf c = "'"c OrElse c = """"c Then
                quote = c
            ElseIf c = "["c Then
                quote = "]"c
            ElseIf c = "("c Then
                depth += 1
                If depth = 1 Then Continue For
            ElseIf c = ")"c Then
                depth -= 1
            End If
            If quote <> Nothing OrElse depth > 0 Then top(i) = " "c
        Next
        Return top.ToString()
    End Function

    ''' <summary>The SELECT with the base table's key columns added after its own, as ADO fetches them
    ''' with the rows to find the current row again; as it is where the table has no key.</summary>
    Private Function WithKeys(sql As String) As String
        Dim at = FromAt(sql)
        If at < 0 Then Return sql
        LearnBase()
        If mKeys.Count = 0 Then Return sql
        ' The keys are read through the table's alias where the FROM gives one.
        Dim m = Regex.Match(sql.Substring(at), "^from\s+" & TableName & "(?:\s+(?:as\s+)?(?!(?:where|inner|left|right|full|cross|join|order|with|option)\b)(\[[^\]]+\]|\w+))?", RegexOptions.IgnoreCase)
        Dim source = If(m.Groups(2).Success, m.Groups(2).Value, mBase.Split("."c).Last().Trim())
        If Not source.StartsWith("[") Then source = "[" & source & "]"
        mHidden = mKeys.Count
        Return sql.Substring(0, at) & String.Concat(mKeys.Select(Function(k, n) ", " & source & ".[" & k & "] AS [__key" & n & "] ")) & sql.Substring(at)
    End Function

    Private Shared Function Given(o As Object) As Boolean
        Return o IsNot Nothing AndAlso Not TypeOf o Is Reflection.Missing AndAlso Not (TypeOf o Is String AndAlso CStr(o) = "")
    End Function

    ''' <summary>Runs sql on cn and keeps the first rowset it gives (the recordset stays closed if
    ''' none); returns the rows the statements touched.</summary>
    Friend Function Load(cn As Connection, sql As String, setup As Action(Of SqlCommand), after As Action(Of SqlCommand), timeout As Integer) As Integer
        mConn = cn
        cn.Recordsets.Add(New WeakReference(Me))
        mSql = sql
        mBaseCols = Nothing
        mIdentity = Nothing
        mHidden = 0
        mReadOnly = LockType = LockTypeEnum.adLockReadOnly OrElse FromAt(sql) >= 0 AndAlso Regex.IsMatch(Outer(sql), "\b(distinct|group\s+by|having|union|except|intersect|into)\b|\b(sum|count|min|max|avg)\s*\(", RegexOptions.IgnoreCase)
        Dim table As DataTable = Nothing
        Dim affected As Integer
        Try
            Using cmd = cn.NewCommand(If(mBase IsNot Nothing AndAlso Not mReadOnly, WithKeys(sql), sql), timeout)
                If setup IsNot Nothing Then setup(cmd)
                Using rd = cmd.ExecuteReader()
                    Do
                        If rd.FieldCount > 0 AndAlso table Is Nothing Then
                            table = New DataTable()
                            ReDim mNames(rd.FieldCount - 1 - mHidden)
                            For i = 0 To rd.FieldCount - 1
                                Dim name = rd.GetName(i)
                                If i < mNames.Length Then mNames(i) = name
                                table.Columns.Add(If(table.Columns.Contains(name), name & "~" & i, name), rd.GetFieldType(i))
                            Next
                            Dim values(rd.FieldCount - 1) As Object
                            Do While rd.Read()
                                rd.GetValues(values)
                                table.Rows.Add(values)
                            Loop
                            table.AcceptChanges()
                        End If
                    Loop While rd.NextResult()
                    affected = rd.RecordsAffected
                End Using
                If after IsNot Nothing Then after(cmd)
            End Using
        Catch ex As Exception
            Throw AdoError.From(ex)
        End Try
        mTable = table
        mOpen = table IsNot Nothing
        mFields.Reset(mNames, table IsNot Nothing)
        If mOpen Then ApplyFilter()
        Return affected
    End Function

    Public Sub Close()
        If Not mOpen Then Throw AdoError.Create(AdoError.ObjectClosed)
        If EditPending Then Throw AdoError.Create(AdoError.NotAllowed, "Operation is not allowed in this context.")
        Closed()
    End Sub

    ''' <summary>Closes it, its pending edit dropped (also when its connection closes, as in ADO).</summary>
    Friend Sub Closed()
        If EditPending Then CancelUpdate()
        mOpen = False
        mTable = Nothing
        mRows.Clear()
        mFilter = ""
        mFields.Reset(Nothing, False)
    End Sub

    Public Sub Requery(Optional Options As Integer = -1)
        CheckOpen()
        If EditPending Then CancelUpdate()
        Load(mConn, mSql, Nothing, Nothing, mConn.CommandTimeout)
    End Sub

    ' ---- position ----

    Private ReadOnly Property EditPending As Boolean
        Get
            Return mNew IsNot Nothing OrElse mEdited.Count > 0
        End Get
    End Property

    Public ReadOnly Property EditMode As EditModeEnum
        Get
            CheckOpen()
            Return If(mNew IsNot Nothing, EditModeEnum.adEditAdd, If(mEdited.Count > 0, EditModeEnum.adEditInProgress, EditModeEnum.adEditNone))
        End Get
    End Property

    Private Sub CheckOpen()
        If Not mOpen Then Throw AdoError.Create(AdoError.ObjectClosed)
    End Sub

    Public ReadOnly Property EOF As Boolean
        Get
            CheckOpen()
            Return mNew Is Nothing AndAlso Not mOnDeleted AndAlso mPos >= mRows.Count
        End Get
    End Property

    Public ReadOnly Property BOF As Boolean
        Get
            CheckOpen()
            Return mNew Is Nothing AndAlso Not mOnDeleted AndAlso (mPos < 0 OrElse mRows.Count = 0)
        End Get
    End Property

    Public ReadOnly Property RecordCount As Integer
        Get
            CheckOpen()
            If CursorType = CursorTypeEnum.adOpenForwardOnly AndAlso CursorLocation <> CursorLocationEnum.adUseClient Then Return -1
            Return mRows.Count
        End Get
    End Property

    ''' <summary>1-based; -1 for an empty recordset, -2 at BOF, -3 at EOF, as ADO.</summary>
    Public Property AbsolutePosition As Integer
        Get
            CheckOpen()
            If mRows.Count = 0 Then Return -1
            If mPos < 0 Then Return -2
            If mPos >= mRows.Count Then Return -3
            Return mPos + 1
        End Get
        Set(value As Integer)
            LeaveRecord()
            MoveTo(value - 1, True)
        End Set
    End Property

    Private Sub MoveTo(pos As Integer, strict As Boolean)
        If strict AndAlso (pos < 0 OrElse pos >= mRows.Count) Then Throw AdoError.Create(AdoError.NoCurrentRecord)
        mOnDeleted = False
        mPos = Math.Max(-1, Math.Min(pos, mRows.Count))
    End Sub

    ''' <summary>Moving off a changed record saves it first, as ADO does.</summary>
    Private Sub LeaveRecord()
        CheckOpen()
        If EditPending Then Update()
    End Sub

    Public Sub MoveFirst()
        LeaveRecord()
        MoveTo(0, True)
    End Sub

    Public Sub MoveLast()
        LeaveRecord()
        MoveTo(mRows.Count - 1, True)
    End Sub

    Public Sub MoveNext()
        LeaveRecord()
        If EOF Then Throw AdoError.Create(AdoError.NoCurrentRecord)
        ' After Delete the next record already stands where the deleted one was.
        MoveTo(If(mOnDeleted, mPos, mPos + 1), False)
    End Sub

    ''' <summary>
    ''' Moving back is allowed here whatever the CursorType. In ADO, MovePrevious on a forward-only
    ''' cursor raises an error.
    ''' </summary>
    Public Sub MovePrevious()
        LeaveRecord()
        If BOF Then Throw AdoError.Create(AdoError.NoCurrentRecord)
        MoveTo(mPos - 1, False)
    End Sub

    ''' <summary>ADO filter text (field = value AND ..., #dates#, LIKE with * or %) or ""/0 for all rows.</summary>
    Public Property Filter As Object
        Get
            Return mFilter
        End Get
        Set(value As Object)
            LeaveRecord()
            mFilter = If(value, "")
            ApplyFilter()
        End Set
    End Property

    Private Sub ApplyFilter()
        ' Any value that is not text shows all rows here. In ADO, the FilterGroupEnum numbers
        ' select row groups (for example, only the pending records), and an array of bookmarks is
        ' also accepted.
        Dim f = If(TypeOf mFilter Is String, CStr(mFilter), "")
        mRows.Clear()
        If f.Trim() = "" Then
            For Each r As DataRow In mTable.Rows
                mRows.Add(r)
            Next
        Else
            Try
                For Each v As DataRowView In New DataView(mTable, f, "", DataViewRowState.CurrentRows)
                    mRows.Add(v.Row)
                Next
            Catch ex As Exception
                Throw AdoError.Create(AdoError.BadArguments, "Arguments are of the wrong type, are out of acceptable range, or are in conflict with one another.")
            End Try
        End If
        mPos = 0
        mOnDeleted = False
    End Sub

    ' ---- values ----

    Friend Function GetValue(i As Integer) As Object
        Dim row = CurrentRow()
        ' A field of a new record that nothing has set yet is Empty (Nothing here), not Null, in ADO.
        If row Is mNew AndAlso Not mEdited.Contains(i) Then Return Nothing
        Return row(i)
    End Function

    Friend Sub SetValue(i As Integer, value As Object)
        Dim row = CurrentRow()
        Dim f = TryCast(value, Field)
        If f IsNot Nothing Then value = f.Value
        If value Is Nothing Then value = DBNull.Value
        Dim t = mTable.Columns(i).DataType
        Dim code = Type.GetTypeCode(t)
        Try
            ' Text set into a number, date or bit field is read as ADO reads it, in the user's locale
            ' ("1.500,00" is 1500 in Italy).
            If TypeOf value Is String AndAlso code <> TypeCode.String AndAlso code <> TypeCode.Object Then value = CompilerServices.Conversions.ChangeType(value, t)
            ' A field given back its own value, the same once in the field's type (a ByRef argument's
            ' copy-back: "2" or 2.0 into 2), leaves nothing to write.
            If mNew Is Nothing AndAlso row(i).Equals(If(IsDBNull(value) OrElse code = TypeCode.Object, value, Convert.ChangeType(value, t))) Then Return
            If mReadOnly Then Throw AdoError.Create(AdoError.NotAllowed)
            row(i) = value
        Catch ex As Exception When Not TypeOf ex Is COMException
            Throw AdoError.Create(AdoError.Failed, "Multiple-step operation generated errors. Check each status value.")
        End Try
        If Not mEdited.Contains(i) Then mEdited.Add(i)
    End Sub

    Private Function CurrentRow() As DataRow
        CheckOpen()
        If mNew IsNot Nothing Then Return mNew
        If mOnDeleted OrElse mPos < 0 OrElse mPos >= mRows.Count Then Throw AdoError.Create(AdoError.NoCurrentRecord)
        Return mRows(mPos)
    End Function

    ''' <summary>The rows as the recordset currently shows them (filter applied), from the current
    ''' record to the end, each as its field values; the position moves to EOF, as ADO's GetRows
    ''' and Excel's CopyFromRecordset leave it.</summary>
    Public Function ReadRows() As List(Of Object())
        CheckOpen()
        Dim list As New List(Of Object())
        For p = Math.Max(mPos, 0) To mRows.Count - 1
            list.Add(mRows(p).ItemArray.Take(mNames.Length).ToArray())
        Next
        mPos = mRows.Count
        Return list
    End Function

    ' ---- writing back ----

    Public Sub AddNew(Optional FieldList As Object = Nothing, Optional Values As Object = Nothing)
        CheckOpen()
        If mReadOnly Then Throw AdoError.Create(AdoError.NotAllowed)
        If EditPending Then Update()
        mNew = mTable.NewRow()
        mEdited.Clear()
        ' A field list given to AddNew only fills the new record, which waits for Update. In ADO,
        ' AddNew with FieldList and Values posts the record to the database at once.
        SetFieldList(FieldList, Values)
    End Sub

    Private Sub SetFieldList(FieldList As Object, Values As Object)
        If Not Given(FieldList) Then Return
        If TypeOf FieldList Is Array Then
            Dim names = DirectCast(FieldList, Array), vals = DirectCast(Values, Array)
            For k = 0 To names.Length - 1
                mFields(names.GetValue(k)).Value = vals.GetValue(k)
            Next
        Else
            mFields(FieldList).Value = Values
        End If
    End Sub

    ''' <summary>
    ''' Each Update writes to the database immediately, whatever the LockType. Under
    ''' adLockBatchOptimistic, ADO keeps the changes until UpdateBatch.
    ''' </summary>
    Public Sub Update(Optional Fields As Object = Nothing, Optional Values As Object = Nothing)
        CheckOpen()
        SetFieldList(Fields, Values)
        If mNew IsNot Nothing Then
            Insert()
        ElseIf mEdited.Count > 0 Then
            WriteBack()
        End If
    End Sub

    Public Sub CancelUpdate()
        CheckOpen()
        If mNew Is Nothing AndAlso mEdited.Count > 0 Then CurrentRow().RejectChanges()
        mNew = Nothing
        mEdited.Clear()
    End Sub

    Public Sub Delete(Optional AffectRecords As AffectEnum = AffectEnum.adAffectCurrent)
        ' AffectRecords is ignored, so only the current record is deleted. In ADO, adAffectGroup
        ' deletes every record the current Filter shows.
        CheckOpen()
        If mNew IsNot Nothing Then
            CancelUpdate()
            Return
        End If
        Dim row = CurrentRow()
        If mReadOnly Then Throw AdoError.Create(AdoError.NotAllowed)
        ' The row's pending edits go with it, as in ADO.
        CancelUpdate()
        Dim cmd = NewWriteCommand("")
        cmd.CommandText = "DELETE FROM " & mBase & WhereClause(row, cmd)
        Execute(cmd, True)
        mRows.RemoveAt(mPos)
        mTable.Rows.Remove(row)
        mOnDeleted = True
    End Sub

    Private Sub Insert()
        Dim cmd = NewWriteCommand("")
        Dim cols As New List(Of String), pars As New List(Of String)
        For Each i In mEdited
            If Not IsBaseColumn(i) Then Continue For
            cols.Add("[" & BaseName(i) & "]")
            pars.Add(AddParameter(cmd, mNew(i)))
        Next
        Dim sql = If(cols.Count = 0, "INSERT INTO " & mBase & " DEFAULT VALUES",
                     "INSERT INTO " & mBase & " (" & String.Join(", ", cols) & ") VALUES (" & String.Join(", ", pars) & ")")
        ' The new identity goes to its field where it is selected and to the hidden key where that is it.
        Dim idCol = If(mIdentity Is Nothing, -1, Array.FindIndex(mNames, Function(n) String.Equals(n, mIdentity, StringComparison.OrdinalIgnoreCase)))
        If idCol >= 0 AndAlso mEdited.Contains(idCol) Then idCol = -1
        Dim idKey = If(mIdentity Is Nothing OrElse mHidden = 0, -1, mKeys.FindIndex(Function(k) String.Equals(k, mIdentity, StringComparison.OrdinalIgnoreCase)))
        If idCol >= 0 OrElse idKey >= 0 Then sql &= "; SELECT SCOPE_IDENTITY()"
        cmd.CommandText = sql
        Try
            If idCol >= 0 OrElse idKey >= 0 Then
                Dim id = cmd.ExecuteScalar()
                For Each i In {idCol, If(idKey < 0, -1, mNames.Length + idKey)}
                    If i >= 0 AndAlso id IsNot Nothing AndAlso Not IsDBNull(id) Then mNew(i) = Convert.ChangeType(id, mTable.Columns(i).DataType)
                Next
            Else
                cmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Throw AdoError.From(ex)
        Finally
            cmd.Dispose()
        End Try
        KeepKeys(mNew)
        mTable.Rows.Add(mNew)
        mNew.AcceptChanges()
        mRows.Add(mNew)
        mPos = mRows.Count - 1
        mOnDeleted = False
        mNew = Nothing
        mEdited.Clear()
    End Sub

    Private Sub WriteBack()
        Dim row = mRows(mPos)
        Dim cmd = NewWriteCommand("")
        Dim sets As New List(Of String)
        For Each i In mEdited
            If IsBaseColumn(i) Then sets.Add("[" & BaseName(i) & "] = " & AddParameter(cmd, row(i)))
        Next
        If sets.Count > 0 Then
            cmd.CommandText = "UPDATE " & mBase & " SET " & String.Join(", ", sets) & WhereClause(row, cmd)
            Execute(cmd, True)
        Else
            cmd.Dispose()
        End If
        KeepKeys(row)
        row.AcceptChanges()
        mEdited.Clear()
    End Sub

    ''' <summary>A key field the code has set is the row's key from now on.</summary>
    Private Sub KeepKeys(row As DataRow)
        For n = 0 To mHidden - 1
            Dim k = mKeys(n)
            Dim i = Array.FindIndex(mNames, Function(x) String.Equals(x, k, StringComparison.OrdinalIgnoreCase))
            If i >= 0 AndAlso mEdited.Contains(i) Then row(mNames.Length + n) = row(i)
        Next
    End Sub

    Private Sub Execute(cmd As SqlCommand, mustTouch As Boolean)
        Dim n As Integer
        Try
            n = cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw AdoError.From(ex)
        Finally
            cmd.Dispose()
        End Try
        If mustTouch AndAlso n = 0 Then Throw AdoError.Create(AdoError.RowNotFound)
    End Sub

    ''' <summary>A row is found by the key fetched with it; where there is none (a table without key,
    ''' rows that are no table rows), by its identity column if selected, else by all its original values.</summary>
    Private Function WhereClause(row As DataRow, cmd As SqlCommand) As String
        Dim conds As New List(Of String)
        ' When the table has a key, the row is found by the key alone, so a change another user
        ' made in the meantime is overwritten without error. ADO's client cursor, by default, also
        ' compares the original values of the fields being changed.
        For n = 0 To mHidden - 1
            Dim v = row(mNames.Length + n)
            conds.Add("[" & mKeys(n) & "]" & If(IsDBNull(v), " IS NULL", " = " & AddParameter(cmd, v)))
        Next
        If mHidden > 0 Then Return " WHERE " & String.Join(" AND ", conds)
        Dim byId = mIdentity IsNot Nothing AndAlso mNames.Contains(mIdentity, StringComparer.OrdinalIgnoreCase)
        For i = 0 To mNames.Length - 1
            If Not IsBaseColumn(i) Then Continue For
            If byId AndAlso Not String.Equals(mNames(i), mIdentity, StringComparison.OrdinalIgnoreCase) Then Continue For
            If mTable.Columns(i).DataType Is GetType(Byte()) Then Continue For
            Dim v = If(row.HasVersion(DataRowVersion.Original), row(i, DataRowVersion.Original), row(i))
            If IsDBNull(v) Then
                conds.Add("[" & BaseName(i) & "] IS NULL")
            Else
                conds.Add("[" & BaseName(i) & "] = " & AddParameter(cmd, v))
            End If
        Next
        Return " WHERE " & String.Join(" AND ", conds)
    End Function

    Private Shared Function AddParameter(cmd As SqlCommand, value As Object) As String
        Dim name = "@p" & cmd.Parameters.Count
        cmd.Parameters.AddWithValue(name, value)
        Return name
    End Function

    ''' <summary>A command on the recordset's connection, the source table learnt first.</summary>
    Private Function NewWriteCommand(sql As String) As SqlCommand
        If mBase Is Nothing Then Throw AdoError.Create(AdoError.NotAllowed)
        LearnBase()
        Return mConn.NewCommand(sql, mConn.CommandTimeout)
    End Function

    ''' <summary>Learns the source table's columns and identity column (SELECT * FROM table WHERE 1 = 0)
    ''' and its primary key (sp_pkeys), once a load; the key is the identity where there is no primary key.</summary>
    Private Sub LearnBase()
        If mBaseCols IsNot Nothing Then Return
        Dim cols As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        mKeys = New List(Of String)
        Dim parts = mBase.Split("."c)
        Try
            Using c = mConn.NewCommand("SELECT * FROM " & mBase & " WHERE 1 = 0; EXEC " & If(parts.Length > 2, parts(0).Trim() & "..", "") & "sp_pkeys @table_name = @t", mConn.CommandTimeout)
                c.Parameters.AddWithValue("@t", parts.Last().Trim().Trim("["c, "]"c))
                Using rd = c.ExecuteReader()
                    Dim schema = rd.GetSchemaTable()
                    For Each r As DataRow In schema.Rows
                        Dim n = CStr(r("ColumnName"))
                        cols(n) = n
                        If schema.Columns.Contains("IsAutoIncrement") AndAlso TypeOf r("IsAutoIncrement") Is Boolean AndAlso CBool(r("IsAutoIncrement")) Then mIdentity = n
                    Next
                    rd.NextResult()
                    While rd.Read()
                        mKeys.Add(CStr(rd("COLUMN_NAME")))
                    End While
                End Using
            End Using
        Catch ex As Exception
            Throw AdoError.From(ex)
        End Try
        If mKeys.Count = 0 AndAlso mIdentity IsNot Nothing Then mKeys.Add(mIdentity)
        mBaseCols = cols
    End Sub

    Private Function IsBaseColumn(i As Integer) As Boolean
        Return mBaseCols.ContainsKey(mNames(i))
    End Function

    Private Function BaseName(i As Integer) As String
        Return mBaseCols(mNames(i))
    End Function
End Class

''' <summary>The fields of a Recordset, by name (case ignored) or index.</summary>
Public Class Fields
    Implements IEnumerable

    Private ReadOnly mRs As Recordset
    Private mList As New List(Of Field)
    Private mByName As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)

    Friend Sub New(rs As Recordset)
        mRs = rs
    End Sub

    Friend Sub Reset(names As String(), open As Boolean)
        mList.Clear()
        mByName.Clear()
        If Not open Then Return
        For i = 0 To names.Length - 1
            Dim f As New Field(mRs, i, names(i))
            mList.Add(f)
            If Not mByName.ContainsKey(names(i)) Then mByName(names(i)) = f
        Next
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return mList.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(Index As Object) As Field
        Get
            Dim f As Field = Nothing
            If TypeOf Index Is String Then
                If mByName.TryGetValue(CStr(Index), f) Then Return f
            ElseIf Index IsNot Nothing AndAlso IsNumeric(Index) Then
                Dim i = CInt(Index)
                If i >= 0 AndAlso i < mList.Count Then Return mList(i)
            End If
            Throw AdoError.Create(AdoError.ItemNotFound)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mList.GetEnumerator()
    End Function
End Class

''' <summary>One column of the current record. Converts, compares and formats like its Value, so rs!x reads as the value.</summary>
Public Class Field
    Implements IConvertible, IFormattable

    Private ReadOnly mRs As Recordset
    Private ReadOnly mIndex As Integer

    Friend Sub New(rs As Recordset, index As Integer, name As String)
        mRs = rs
        mIndex = index
        Me.Name = name
    End Sub

    ''' <summary>
    ''' A Field here has only Name and Value. ADO's Field also has Type, DefinedSize, OriginalValue,
    ''' UnderlyingValue and others.
    ''' </summary>
    Public ReadOnly Property Name As String

    Public Property Value As Object
        Get
            Return mRs.GetValue(mIndex)
        End Get
        Set(v As Object)
            mRs.SetValue(mIndex, v)
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Convert.ToString(Value)
    End Function

    ' rs!x stands for its value in comparisons and arithmetic, as ADO's default Value does
    ' (the late binder looks for these operators on the operand's type).
    Public Shared Operator =(a As Field, b As Object) As Object
        Return a.Value = b
    End Operator
    Public Shared Operator =(a As Object, b As Field) As Object
        Return a = b.Value
    End Operator
    Public Shared Operator =(a As Field, b As Field) As Object
        Return a.Value = b.Value
    End Operator
    Public Shared Operator <>(a As Field, b As Object) As Object
        Return a.Value <> b
    End Operator
    Public Shared Operator <>(a As Object, b As Field) As Object
        Return a <> b.Value
    End Operator
    Public Shared Operator <>(a As Field, b As Field) As Object
        Return a.Value <> b.Value
    End Operator
    Public Shared Operator <(a As Field, b As Object) As Object
        Return a.Value < b
    End Operator
    Public Shared Operator <(a As Object, b As Field) As Object
        Return a < b.Value
    End Operator
    Public Shared Operator <(a As Field, b As Field) As Object
        Return a.Value < b.Value
    End Operator
    Public Shared Operator >(a As Field, b As Object) As Object
        Return a.Value > b
    End Operator
    Public Shared Operator >(a As Object, b As Field) As Object
        Return a > b.Value
    End Operator
    Public Shared Operator >(a As Field, b As Field) As Object
        Return a.Value > b.Value
    End Operator
    Public Shared Operator <=(a As Field, b As Object) As Object
        Return a.Value <= b
    End Operator
    Public Shared Operator <=(a As Object, b As Field) As Object
        Return a <= b.Value
    End Operator
    Public Shared Operator <=(a As Field, b As Field) As Object
        Return a.Value <= b.Value
    End Operator
    Public Shared Operator >=(a As Field, b As Object) As Object
        Return a.Value >= b
    End Operator
    Public Shared Operator >=(a As Object, b As Field) As Object
        Return a >= b.Value
    End Operator
    Public Shared Operator >=(a As Field, b As Field) As Object
        Return a.Value >= b.Value
    End Operator
    Public Shared Operator +(a As Field, b As Object) As Object
        Return a.Value + b
    End Operator
    Public Shared Operator +(a As Object, b As Field) As Object
        Return a + b.Value
    End Operator
    Public Shared Operator +(a As Field, b As Field) As Object
        Return a.Value + b.Value
    End Operator
    Public Shared Operator -(a As Field, b As Object) As Object
        Return a.Value - b
    End Operator
    Public Shared Operator -(a As Object, b As Field) As Object
        Return a - b.Value
    End Operator
    Public Shared Operator -(a As Field, b As Field) As Object
        Return a.Value - b.Value
    End Operator
    Public Shared Operator *(a As Field, b As Object) As Object
        Return a.Value * b
    End Operator
    Public Shared Operator *(a As Object, b As Field) As Object
        Return a * b.Value
    End Operator
    Public Shared Operator *(a As Field, b As Field) As Object
        Return a.Value * b.Value
    End Operator
    Public Shared Operator /(a As Field, b As Object) As Object
        Return a.Value / b
    End Operator
    Public Shared Operator /(a As Object, b As Field) As Object
        Return a / b.Value
    End Operator
    Public Shared Operator /(a As Field, b As Field) As Object
        Return a.Value / b.Value
    End Operator

    Public Overloads Function ToString(format As String, p As IFormatProvider) As String Implements IFormattable.ToString
        Dim x = Value
        Return If(TypeOf x Is IFormattable, DirectCast(x, IFormattable).ToString(format, p), Convert.ToString(x, p))
    End Function

    Private Function V() As IConvertible
        Return If(TryCast(Value, IConvertible), CStr(Value))
    End Function

    Public Function GetTypeCode() As TypeCode Implements IConvertible.GetTypeCode
        Dim x = Value
        Return If(TypeOf x Is IConvertible, DirectCast(x, IConvertible).GetTypeCode(), TypeCode.Object)
    End Function
    Public Function ToBoolean(p As IFormatProvider) As Boolean Implements IConvertible.ToBoolean
        Return V.ToBoolean(p)
    End Function
    Public Function ToChar(p As IFormatProvider) As Char Implements IConvertible.ToChar
        Return V.ToChar(p)
    End Function
    Public Function ToSByte(p As IFormatProvider) As SByte Implements IConvertible.ToSByte
        Return V.ToSByte(p)
    End Function
    Public Function ToByte(p As IFormatProvider) As Byte Implements IConvertible.ToByte
        Return V.ToByte(p)
    End Function
    Public Function ToInt16(p As IFormatProvider) As Short Implements IConvertible.ToInt16
        Return V.ToInt16(p)
    End Function
    Public Function ToUInt16(p As IFormatProvider) As UShort Implements IConvertible.ToUInt16
        Return V.ToUInt16(p)
    End Function
    Public Function ToInt32(p As IFormatProvider) As Integer Implements IConvertible.ToInt32
        Return V.ToInt32(p)
    End Function
    Public Function ToUInt32(p As IFormatProvider) As UInteger Implements IConvertible.ToUInt32
        Return V.ToUInt32(p)
    End Function
    Public Function ToInt64(p As IFormatProvider) As Long Implements IConvertible.ToInt64
        Return V.ToInt64(p)
    End Function
    Public Function ToUInt64(p As IFormatProvider) As ULong Implements IConvertible.ToUInt64
        Return V.ToUInt64(p)
    End Function
    Public Function ToSingle(p As IFormatProvider) As Single Implements IConvertible.ToSingle
        Return V.ToSingle(p)
    End Function
    Public Function ToDouble(p As IFormatProvider) As Double Implements IConvertible.ToDouble
        Return V.ToDouble(p)
    End Function
    Public Function ToDecimal(p As IFormatProvider) As Decimal Implements IConvertible.ToDecimal
        Return V.ToDecimal(p)
    End Function
    Public Function ToDateTime(p As IFormatProvider) As Date Implements IConvertible.ToDateTime
        Return V.ToDateTime(p)
    End Function
    Public Function ToString1(p As IFormatProvider) As String Implements IConvertible.ToString
        Return V.ToString(p)
    End Function
    Public Function ToType(t As Type, p As IFormatProvider) As Object Implements IConvertible.ToType
        Return V.ToType(t, p)
    End Function
End Class
