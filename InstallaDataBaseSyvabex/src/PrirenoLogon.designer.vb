Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class NpwLogon
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub


    Private C_server As Double
    Private CompName As String
    Private NomeDataBase As String
    Private NomeFileBak As String
    Private SStringa As String
    Private ConnClean As String
    Private ConnCleanRemote As String
    Private da As New System.Data.SqlClient.SqlDataAdapter()
    Private ds As New System.Data.DataSet()
    Private StringaCs As String
    Private CommandS As New System.Data.SqlClient.SqlCommand()
    Private PosStartS As Double
    Private PosDgvS As Double
    Private StringaExportDataGridS As String
    Private Str_server As String
    Private StringaCC As String
    Private CommandC As New System.Data.SqlClient.SqlCommand()
    Private PosStartC As Double
    Private PosDgvC As Double
    Private StringaExportDataGridC As String
    Private Const SQL_SUCCESS As Integer = 0
    Private Const SQL_FETCH_NEXT As Integer = 1
    Private Nome_odbc As String
    Private cboDrivers As String
    Private Sconnect As String
    Private ErroreConnsessione As Boolean

    <DllImport("ODBCCP32.dll", EntryPoint:="SQLConfigDataSourceW", CharSet:=CharSet.Unicode, SetLastError:=True)> _
    Private Shared Function SQLConfigDataSourceW(ByVal hwndParent As IntPtr, ByVal fRequest As RequestFlags, ByVal lpszDriver As String, ByVal lpszAttributes As String) As Boolean
    End Function

End Class
