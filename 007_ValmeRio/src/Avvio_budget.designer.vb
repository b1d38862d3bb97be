<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Avvio_budget
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents ComBudget35 As System.Windows.Forms.Button
    Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents _SSTab1_TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents _SSTab1_TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox

    Private Passi As Double
    Private Passo_attuale As Double
    Private iii As Double
    Private C_ContoKeep As Double
    Private C_ContoMove As Double
    Private C_ContoReportKeep As String
    Private C_ProgKeep As Double
    Private NomeFile As String
    Private Command As New System.Data.SqlClient.SqlCommand()
    Private StringaExportDataGrid2 As String
    Private StringaExportDataGrid1 As String
    Private C_Sede As Double
    Private DataTemp As Date
    Private Id_origine As Double
    Private PosStart1 As Double
    Private PosDgv1 As Double
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")
End Class
