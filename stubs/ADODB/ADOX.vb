' Stand-in for the ADOX COM library (Catalog, Tables, Table, Properties) as the parts'
' CollegaTabelleLinked calls it on the Access print database. There is no Access engine here: an
' Access file, as this library's Connection opens it for the ACE/Jet provider, is a text file
' holding its catalogue (ValmeRio/Files/npw_locale_sql.mdb says how). A catalog on such a
' connection lists its tables; a table's Properties are the Jet provider's table properties in the
' provider's order (Properties(5) is the link's connect string); setting a property's value writes
' the file at once, as ADOX writes the database.
Imports System.Runtime.InteropServices

Namespace Global.ADOX

    <ComVisible(True), ProgId("ADOX.Catalog")>
    Public Class Catalog
        Friend File As String
        Private mConnection As Object

        Public ReadOnly Property Tables As New Tables(Me)

        ''' <summary>An open ACE/Jet connection, whose file's tables are then read.</summary>
        Public Property ActiveConnection As Object
            Get
                Return mConnection
            End Get
            Set(value As Object)
                Dim c = TryCast(value, Global.ADODB.Connection)
                If c Is Nothing OrElse c.AccessFile Is Nothing Then Throw Tables.NoConnection()
                mConnection = c
                File = c.AccessFile
                Tables.Refresh()
            End Set
        End Property
    End Class

    Public Class Tables
        Implements IEnumerable

        Private ReadOnly Catalog As Catalog
        Private mList As New List(Of Table)
        ''' <summary>The file's lines that hold no table (its comments), written back as they are.</summary>
        Private ReadOnly Head As New List(Of String)

        Friend Sub New(catalog As Catalog)
            Me.Catalog = catalog
        End Sub

        Friend Shared Function NoConnection() As Exception
            Return Global.ADODB.AdoError.Create(&H800A0E7D, "The connection cannot be used to perform this operation. It is either closed or invalid in this context.")
        End Function

        Private Function List() As List(Of Table)
            If Catalog.File Is Nothing Then Throw NoConnection()
            Return mList
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return List().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Table
            Get
                Dim t = If(TypeOf Index Is String, List().Find(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase)), List().ElementAtOrDefault(CInt(Index)))
                If t Is Nothing Then Throw Global.ADODB.AdoError.Create(Global.ADODB.AdoError.ItemNotFound)
                Return t
            End Get
        End Property

        ''' <summary>Reads the tables again from the file.</summary>
        Public Sub Refresh()
            mList = Read()
        End Sub

        ''' <summary>The file's tables, one a line: name, type, then name=value for each property
        ''' that has a value, separated by tabs.</summary>
        Friend Function Read() As List(Of Table)
            If Catalog.File Is Nothing Then Throw NoConnection()
            Dim tables As New List(Of Table)
            Head.Clear()
            For Each line In IO.File.ReadAllLines(Catalog.File)
                Dim fields = line.Split(ControlChars.Tab)
                If line.StartsWith("#") OrElse fields.Length < 2 Then
                    Head.Add(line)
                    Continue For
                End If
                Dim t As New Table(Me) With {.Name = fields(0), .Type = fields(1)}
                For Each f In fields.Skip(2)
                    t.Properties(f.Substring(0, f.IndexOf("="c))).Stored = f.Substring(f.IndexOf("="c) + 1)
                Next
                tables.Add(t)
            Next
            Return tables
        End Function

        Friend Sub Save()
            Dim lines As New List(Of String)(Head)
            For Each t In mList
                lines.Add(String.Join(vbTab, {t.Name, t.Type}.Concat(From p In t.Properties.List Where p.Value IsNot Nothing Select p.Name & "=" & CStr(p.Value))))
            Next
            IO.File.WriteAllLines(Catalog.File, lines)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List().GetEnumerator()
        End Function
    End Class

    Public Class Table
        Friend ReadOnly Owner As Tables
        Public Property Name As String = ""
        Public Property Type As String = "TABLE"
        Public ReadOnly Property Properties As Properties

        Friend Sub New(owner As Tables)
            Me.Owner = owner
            Properties = New Properties(Me)
        End Sub
    End Class

    Public Class Properties
        Implements IEnumerable

        ''' <summary>The Jet provider's table properties, in its order.</summary>
        Private Shared ReadOnly JetNames As String() = {"Temporary Table", "Jet OLEDB:Table Validation Text", "Jet OLEDB:Table Validation Rule",
            "Jet OLEDB:Cache Link Name/Password", "Jet OLEDB:Remote Table Name", "Jet OLEDB:Link Provider String", "Jet OLEDB:Link Datasource",
            "Jet OLEDB:Exclusive Link", "Jet OLEDB:Create Link", "Jet OLEDB:Table Hidden In Access"}
        Private ReadOnly Table As Table
        Friend ReadOnly List As New List(Of [Property])

        Friend Sub New(table As Table)
            Me.Table = table
            For Each n In JetNames
                List.Add(New [Property](table, n))
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As [Property]
            Get
                Dim p = If(TypeOf Index Is String, List.Find(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase)), List.ElementAtOrDefault(CInt(Index)))
                If p Is Nothing Then Throw Global.ADODB.AdoError.Create(Global.ADODB.AdoError.ItemNotFound)
                Return p
            End Get
        End Property

        ''' <summary>Reads the table's values again from the file.</summary>
        Public Sub Refresh()
            Dim saved = Table.Owner.Read().Find(Function(t) String.Equals(t.Name, Table.Name, StringComparison.OrdinalIgnoreCase))
            For i = 0 To List.Count - 1
                List(i).Stored = If(saved Is Nothing, Nothing, saved.Properties.List(i).Value)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class [Property]
        Private ReadOnly Table As Table
        Friend Stored As Object

        Friend Sub New(table As Table, name As String)
            Me.Table = table
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String

        Public Property Value As Object
            Get
                Return Stored
            End Get
            Set(v As Object)
                Stored = v
                Table.Owner.Save()
            End Set
        End Property
    End Class
End Namespace
