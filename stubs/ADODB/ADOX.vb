' Stand-in for the ADOX COM library (Catalog, Tables, Table, Properties) as the parts'
' CollegaTabelleLinked calls it. ADOX reads the tables of an Access file; there is no Access
' engine here, so a catalog lists no tables and the linked-table pass finds nothing to relink.
Imports System.Runtime.InteropServices

Namespace Global.ADOX

    <ComVisible(True), ProgId("ADOX.Catalog")>
    Public Class Catalog
        Public Property ActiveConnection As Object
        Public ReadOnly Property Tables As New Tables
    End Class

    Public Class Tables
        Implements IEnumerable

        Private ReadOnly mList As New List(Of Table)

        Public ReadOnly Property Count As Integer
            Get
                Return mList.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Table
            Get
                If TypeOf Index Is String Then Return mList.Find(Function(t) String.Equals(t.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Return mList(CInt(Index))
            End Get
        End Property

        Public Sub Refresh()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.GetEnumerator()
        End Function
    End Class

    Public Class Table
        Public Property Name As String = ""
        Public Property Type As String = "TABLE"
        Public ReadOnly Property Properties As New Properties
    End Class

    Public Class Properties
        Implements IEnumerable

        Private ReadOnly mList As New List(Of [Property])

        Public ReadOnly Property Count As Integer
            Get
                Return mList.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As [Property]
            Get
                If TypeOf Index Is String Then Return mList.Find(Function(p) String.Equals(p.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Return mList(CInt(Index))
            End Get
        End Property

        Public Sub Refresh()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.GetEnumerator()
        End Function
    End Class

    Public Class [Property]
        Public Property Name As String = ""
        Public Property Value As Object
    End Class
End Namespace
