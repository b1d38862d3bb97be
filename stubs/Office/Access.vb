' Stand-in for Access (Microsoft.Office.Interop.Access), which can't run here: opening a report
' prints no preview but writes C:\coge\Reports\<report>.txt under the working folder, naming the
' database, the report, the view and the where-condition, so the request can be read. No report
' engine.
Imports System.Runtime.InteropServices

Namespace Global.Microsoft.Office.Interop.Access

    Public Enum AcView
        acViewNormal = 0
        acViewDesign = 1
        acViewPreview = 2
    End Enum

    Public Enum AcWindowMode
        acWindowNormal = 0
    End Enum

    <ProgId("Access.Application")>
    Public Class Application
        Friend Database As String
        Friend LastReport As Report

        Public Property Visible As Boolean

        Public ReadOnly Property DoCmd As New DoCmd(Me)
        Public ReadOnly Property Screen As New Screen(Me)

        ''' <summary>
        ''' Only records the path. Unlike Access, a missing or locked file raises no error and
        ''' nothing is opened, and the two optional arguments are ignored.
        ''' </summary>
        Public Sub OpenCurrentDatabase(filepath As String, Optional Exclusive As Object = Nothing, Optional bstrPassword As Object = Nothing)
            Database = filepath
        End Sub

        Public Sub Quit(Optional Option_ As Object = Nothing)
            Database = Nothing
        End Sub
    End Class

    Public Class DoCmd
        Private ReadOnly App As Application

        Friend Sub New(app As Application)
            Me.App = app
        End Sub

        Public Sub OpenReport(ReportName As Object, Optional View As Object = Nothing, Optional FilterName As Object = Nothing, Optional WhereCondition As Object = Nothing,
                              Optional WindowMode As Object = Nothing, Optional OpenArgs As Object = Nothing)
            If App.Database Is Nothing Then Throw New COMException("There is no database open.")
            Dim folder = If(IO.Path.DirectorySeparatorChar = "/"c, "C:/coge/Reports", "C:\coge\Reports")
            IO.Directory.CreateDirectory(folder)
            Dim shown = CType(If(View Is Nothing, 0, CInt(View)), AcView)
            IO.File.WriteAllLines(IO.Path.Combine(folder, CStr(ReportName) & ".txt"), {
                "Database: " & App.Database,
                "Report: " & CStr(ReportName),
                "View: " & shown.ToString(),
                "Filter: " & If(FilterName, "").ToString(),
                "Where: " & If(WhereCondition, "").ToString()})
            App.LastReport = New Report(CStr(ReportName))
        End Sub

        ''' <summary>
        ''' Does nothing, where Access maximizes the active window.
        ''' </summary>
        Public Sub Maximize()
        End Sub
    End Class

    Public Class Screen
        Private ReadOnly App As Application

        Friend Sub New(app As Application)
            Me.App = app
        End Sub

        Public ReadOnly Property ActiveReport As Report
            Get
                If App.LastReport Is Nothing Then Throw New COMException("There is no active report.")
                Return App.LastReport
            End Get
        End Property
    End Class

    Public Class Report
        Public ReadOnly Property Name As String
        Public Property Visible As Boolean

        Friend Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

End Namespace
