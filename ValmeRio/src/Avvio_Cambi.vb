' Declares the designer half of a partial Windows form: its controls, SQL command objects, export
' strings and position counters, plus the constructor and disposal logic. The constructor builds
' the controls through InitializeComponent before the form is used, and Dispose releases the
' designer's component container before the base form cleans up.
Imports VB = Microsoft.VisualBasic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Avvio_Cambi
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As ToolTip
    Public WithEvents Text1 As TextBox
    Public WithEvents ACommand19 As Button
    Public WithEvents Command26 As Button
    Public WithEvents Command24 As Button
    Public WithEvents Command23 As Button
    Public WithEvents Command5 As Button
    Public WithEvents _SSTab3_TabPage0 As TabPage
    Public WithEvents Command31 As Button
    Friend WithEvents CommonDialog1Open As OpenFileDialog
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents CheckErr As CheckBox
    Friend WithEvents CheckBox5 As CheckBox
    Friend WithEvents CheckBox4 As CheckBox
    Friend WithEvents CheckBox3 As CheckBox
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents CheckBox6 As CheckBox
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents CheckBox7 As CheckBox
    Friend WithEvents CheckBox8 As CheckBox
    Friend WithEvents CheckBox9 As CheckBox
    Friend WithEvents CheckBox10 As CheckBox
    Friend WithEvents CheckBox11 As CheckBox
    Dim Command As New SqlClient.SqlCommand
    Dim StringaExportDataGrid2 As String
    Dim StringaExportDataGrid1 As String
    Dim PosStart1 As Double
    Dim PosDgv1 As Double
    ''' <summary>
    ''' Starts at zero for every new form instance.
    ''' </summary>
    Dim Absolute_Position As Integer = 0
    Dim CommandTC As New SqlClient.SqlCommand

    ''' <summary>
    ''' The debugger steps over this constructor rather than into it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only for an explicit Dispose call; from a finalizer, managed
        ' components are skipped.
        If Disposing Then
            ' The container is Nothing when no components were registered, so this check prevents
            ' a null reference.
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths so the base form always releases its own resources.
        MyBase.Dispose(Disposing)
    End Sub
End Class
