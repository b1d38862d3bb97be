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
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.DcProg1 = New System.Windows.Forms.ComboBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.ComBudget19 = New System.Windows.Forms.Button()
        Me.ComBudget26 = New System.Windows.Forms.Button()
        Me.ComBudget23 = New System.Windows.Forms.Button()
        Me.ComBudget36 = New System.Windows.Forms.Button()
        Me.ComBudget9 = New System.Windows.Forms.Button()
        Me.ComBudget8 = New System.Windows.Forms.Button()
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button30 = New System.Windows.Forms.Button()
        Me.Button28 = New System.Windows.Forms.Button()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.Command3 = New System.Windows.Forms.Button()
        Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.ComBudget1 = New System.Windows.Forms.Button()
        Me.ComBudget14 = New System.Windows.Forms.Button()
        Me.ComBudget22 = New System.Windows.Forms.Button()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.Button25 = New System.Windows.Forms.Button()
        Me.Button21 = New System.Windows.Forms.Button()
        Me.Button22 = New System.Windows.Forms.Button()
        Me.ComBudget24 = New System.Windows.Forms.Button()
        Me.Testo50 = New System.Windows.Forms.TextBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.ComBudget3 = New System.Windows.Forms.Button()
        Me.ComBudget4 = New System.Windows.Forms.Button()
        Me.ComBudget5 = New System.Windows.Forms.Button()
        Me.ComBudget6 = New System.Windows.Forms.Button()
        Me.ComBudget7 = New System.Windows.Forms.Button()
        Me.Testo46 = New System.Windows.Forms.TextBox()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me._SSTab1_TabPage3 = New System.Windows.Forms.TabPage()
        Me.ComBudget11 = New System.Windows.Forms.Button()
        Me.ComBudget13 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button29 = New System.Windows.Forms.Button()
        Me.ComBudget10 = New System.Windows.Forms.Button()
        Me.ComBudget25 = New System.Windows.Forms.Button()
        Me.ComBudget15 = New System.Windows.Forms.Button()
        Me.ComBudget18 = New System.Windows.Forms.Button()
        Me.ComBudget21 = New System.Windows.Forms.Button()
        Me._SSTab1_TabPage4 = New System.Windows.Forms.TabPage()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DataGridView4 = New System.Windows.Forms.DataGridView()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Button27 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DcKeep = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DcMove = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.DCSede = New System.Windows.Forms.ComboBox()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.Button23 = New System.Windows.Forms.Button()
        Me.Command41 = New System.Windows.Forms.Button()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Button24 = New System.Windows.Forms.Button()
        Me.Button26 = New System.Windows.Forms.Button()
        Me.DataGridView3 = New System.Windows.Forms.DataGridView()
        Me.ComBudget35 = New System.Windows.Forms.Button()
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        Me._SSTab1_TabPage1.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me._SSTab1_TabPage2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me._SSTab1_TabPage3.SuspendLayout()
        Me._SSTab1_TabPage4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(8, 8)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(73, 20)
        Me.Label25.TabIndex = 0
        Me.Label25.Text = "Budgeting"
        '
        'Text1
        '
        Me.Text1.Location = New System.Drawing.Point(87, 8)
        Me.Text1.Name = "Text1"
        Me.Text1.Size = New System.Drawing.Size(300, 22)
        Me.Text1.TabIndex = 1
        '
        'ComboLingua
        '
        Me.ComboLingua.Location = New System.Drawing.Point(393, 8)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.Size = New System.Drawing.Size(60, 24)
        Me.ComboLingua.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(459, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 20)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Project"
        '
        'DcProg1
        '
        Me.DcProg1.Location = New System.Drawing.Point(525, 8)
        Me.DcProg1.Name = "DcProg1"
        Me.DcProg1.Size = New System.Drawing.Size(400, 24)
        Me.DcProg1.TabIndex = 4
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(8, 38)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(300, 18)
        Me.ProgressBar1.TabIndex = 5
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(314, 38)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(300, 18)
        Me.ProgressBar2.TabIndex = 6
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage3)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage4)
        Me.SSTab1.Controls.Add(Me.TabPage1)
        Me.SSTab1.Controls.Add(Me.TabPage2)
        Me.SSTab1.Controls.Add(Me.TabPage3)
        Me.SSTab1.Location = New System.Drawing.Point(8, 62)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.Size = New System.Drawing.Size(1080, 484)
        Me.SSTab1.TabIndex = 7
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.Command5)
        Me._SSTab1_TabPage0.Controls.Add(Me.ComBudget19)
        Me._SSTab1_TabPage0.Controls.Add(Me.ComBudget26)
        Me._SSTab1_TabPage0.Controls.Add(Me.ComBudget23)
        Me._SSTab1_TabPage0.Controls.Add(Me.ComBudget36)
        Me._SSTab1_TabPage0.Controls.Add(Me.ComBudget9)
        Me._SSTab1_TabPage0.Controls.Add(Me.ComBudget8)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(1072, 454)
        Me._SSTab1_TabPage0.TabIndex = 8
        Me._SSTab1_TabPage0.Text = "Projects"
        '
        'Command5
        '
        Me.Command5.Location = New System.Drawing.Point(8, 8)
        Me.Command5.Name = "Command5"
        Me.Command5.Size = New System.Drawing.Size(150, 30)
        Me.Command5.TabIndex = 9
        Me.Command5.Text = "Add Project"
        '
        'ComBudget19
        '
        Me.ComBudget19.Location = New System.Drawing.Point(164, 8)
        Me.ComBudget19.Name = "ComBudget19"
        Me.ComBudget19.Size = New System.Drawing.Size(220, 30)
        Me.ComBudget19.TabIndex = 10
        Me.ComBudget19.Text = "Intermediate closure project"
        '
        'ComBudget26
        '
        Me.ComBudget26.Location = New System.Drawing.Point(390, 8)
        Me.ComBudget26.Name = "ComBudget26"
        Me.ComBudget26.Size = New System.Drawing.Size(171, 30)
        Me.ComBudget26.TabIndex = 11
        Me.ComBudget26.Text = "Save Amount Statement"
        '
        'ComBudget23
        '
        Me.ComBudget23.Location = New System.Drawing.Point(567, 8)
        Me.ComBudget23.Name = "ComBudget23"
        Me.ComBudget23.Size = New System.Drawing.Size(150, 30)
        Me.ComBudget23.TabIndex = 12
        Me.ComBudget23.Text = "Admin dead-dates"
        '
        'ComBudget36
        '
        Me.ComBudget36.Location = New System.Drawing.Point(723, 8)
        Me.ComBudget36.Name = "ComBudget36"
        Me.ComBudget36.Size = New System.Drawing.Size(178, 30)
        Me.ComBudget36.TabIndex = 13
        Me.ComBudget36.Text = "Check-list by projects"
        '
        'ComBudget9
        '
        Me.ComBudget9.Location = New System.Drawing.Point(907, 8)
        Me.ComBudget9.Name = "ComBudget9"
        Me.ComBudget9.Size = New System.Drawing.Size(150, 30)
        Me.ComBudget9.TabIndex = 14
        Me.ComBudget9.Text = "Print Cover"
        '
        'ComBudget8
        '
        Me.ComBudget8.Location = New System.Drawing.Point(8, 44)
        Me.ComBudget8.Name = "ComBudget8"
        Me.ComBudget8.Size = New System.Drawing.Size(164, 30)
        Me.ComBudget8.TabIndex = 15
        Me.ComBudget8.Text = "Upload Values Budget"
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.Controls.Add(Me.Command2)
        Me._SSTab1_TabPage1.Controls.Add(Me.Button12)
        Me._SSTab1_TabPage1.Controls.Add(Me.Button30)
        Me._SSTab1_TabPage1.Controls.Add(Me.Button28)
        Me._SSTab1_TabPage1.Controls.Add(Me.Frame5)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.Size = New System.Drawing.Size(1072, 454)
        Me._SSTab1_TabPage1.TabIndex = 16
        Me._SSTab1_TabPage1.Text = "MCA and B.Lines"
        '
        'Command2
        '
        Me.Command2.Location = New System.Drawing.Point(8, 8)
        Me.Command2.Name = "Command2"
        Me.Command2.Size = New System.Drawing.Size(150, 30)
        Me.Command2.TabIndex = 17
        Me.Command2.Text = "Chart of Accounts"
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(164, 8)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(150, 30)
        Me.Button12.TabIndex = 18
        Me.Button12.Text = "Chart of Accounts"
        '
        'Button30
        '
        Me.Button30.Location = New System.Drawing.Point(320, 8)
        Me.Button30.Name = "Button30"
        Me.Button30.Size = New System.Drawing.Size(150, 30)
        Me.Button30.TabIndex = 19
        Me.Button30.Text = "Rank Budget Items"
        '
        'Button28
        '
        Me.Button28.Location = New System.Drawing.Point(476, 8)
        Me.Button28.Name = "Button28"
        Me.Button28.Size = New System.Drawing.Size(276, 30)
        Me.Button28.TabIndex = 20
        Me.Button28.Text = "Update MCA + Budget Lines connection"
        '
        'Frame5
        '
        Me.Frame5.Controls.Add(Me.Command7)
        Me.Frame5.Controls.Add(Me.Command3)
        Me.Frame5.Location = New System.Drawing.Point(8, 44)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Size = New System.Drawing.Size(1052, 64)
        Me.Frame5.TabIndex = 21
        Me.Frame5.Text = "Budget Lines"
        '
        'Command7
        '
        Me.Command7.Location = New System.Drawing.Point(8, 20)
        Me.Command7.Name = "Command7"
        Me.Command7.Size = New System.Drawing.Size(157, 30)
        Me.Command7.TabIndex = 22
        Me.Command7.Text = "Update Budget Items"
        '
        'Command3
        '
        Me.Command3.Location = New System.Drawing.Point(171, 20)
        Me.Command3.Name = "Command3"
        Me.Command3.Size = New System.Drawing.Size(150, 30)
        Me.Command3.TabIndex = 23
        Me.Command3.Text = "Delete Budget Line"
        '
        '_SSTab1_TabPage2
        '
        Me._SSTab1_TabPage2.Controls.Add(Me.Frame1)
        Me._SSTab1_TabPage2.Controls.Add(Me.Frame2)
        Me._SSTab1_TabPage2.Controls.Add(Me.Button18)
        Me._SSTab1_TabPage2.Controls.Add(Me.DataGridView2)
        Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
        Me._SSTab1_TabPage2.Size = New System.Drawing.Size(1072, 454)
        Me._SSTab1_TabPage2.TabIndex = 24
        Me._SSTab1_TabPage2.Text = "Budget"
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.ComBudget1)
        Me.Frame1.Controls.Add(Me.ComBudget14)
        Me.Frame1.Controls.Add(Me.ComBudget22)
        Me.Frame1.Controls.Add(Me.Button19)
        Me.Frame1.Controls.Add(Me.Button25)
        Me.Frame1.Controls.Add(Me.Button21)
        Me.Frame1.Controls.Add(Me.Button22)
        Me.Frame1.Controls.Add(Me.ComBudget24)
        Me.Frame1.Controls.Add(Me.Testo50)
        Me.Frame1.Location = New System.Drawing.Point(8, 8)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(1052, 100)
        Me.Frame1.TabIndex = 25
        Me.Frame1.Text = "Project"
        '
        'ComBudget1
        '
        Me.ComBudget1.Location = New System.Drawing.Point(8, 20)
        Me.ComBudget1.Name = "ComBudget1"
        Me.ComBudget1.Size = New System.Drawing.Size(150, 30)
        Me.ComBudget1.TabIndex = 26
        Me.ComBudget1.Text = "Modify Budget"
        '
        'ComBudget14
        '
        Me.ComBudget14.Location = New System.Drawing.Point(164, 20)
        Me.ComBudget14.Name = "ComBudget14"
        Me.ComBudget14.Size = New System.Drawing.Size(150, 30)
        Me.ComBudget14.TabIndex = 27
        Me.ComBudget14.Text = "Budget"
        '
        'ComBudget22
        '
        Me.ComBudget22.Location = New System.Drawing.Point(320, 20)
        Me.ComBudget22.Name = "ComBudget22"
        Me.ComBudget22.Size = New System.Drawing.Size(150, 30)
        Me.ComBudget22.TabIndex = 28
        Me.ComBudget22.Text = "Budget"
        '
        'Button19
        '
        Me.Button19.Location = New System.Drawing.Point(476, 20)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(150, 30)
        Me.Button19.TabIndex = 29
        Me.Button19.Text = "Import Budget"
        '
        'Button25
        '
        Me.Button25.Location = New System.Drawing.Point(632, 20)
        Me.Button25.Name = "Button25"
        Me.Button25.Size = New System.Drawing.Size(150, 30)
        Me.Button25.TabIndex = 30
        Me.Button25.Text = "Export Budget"
        '
        'Button21
        '
        Me.Button21.Location = New System.Drawing.Point(788, 20)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(150, 30)
        Me.Button21.TabIndex = 31
        Me.Button21.Text = "Budget AICS"
        '
        'Button22
        '
        Me.Button22.Location = New System.Drawing.Point(8, 56)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(150, 30)
        Me.Button22.TabIndex = 32
        Me.Button22.Text = "Import AICS"
        '
        'ComBudget24
        '
        Me.ComBudget24.Location = New System.Drawing.Point(164, 56)
        Me.ComBudget24.Name = "ComBudget24"
        Me.ComBudget24.Size = New System.Drawing.Size(150, 30)
        Me.ComBudget24.TabIndex = 33
        Me.ComBudget24.Text = "Managing Forfait"
        '
        'Testo50
        '
        Me.Testo50.Location = New System.Drawing.Point(320, 56)
        Me.Testo50.Name = "Testo50"
        Me.Testo50.Size = New System.Drawing.Size(120, 22)
        Me.Testo50.TabIndex = 34
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.ComBudget3)
        Me.Frame2.Controls.Add(Me.ComBudget4)
        Me.Frame2.Controls.Add(Me.ComBudget5)
        Me.Frame2.Controls.Add(Me.ComBudget6)
        Me.Frame2.Controls.Add(Me.ComBudget7)
        Me.Frame2.Controls.Add(Me.Testo46)
        Me.Frame2.Location = New System.Drawing.Point(8, 114)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(1052, 64)
        Me.Frame2.TabIndex = 35
        Me.Frame2.Text = "Revisions"
        '
        'ComBudget3
        '
        Me.ComBudget3.Location = New System.Drawing.Point(8, 20)
        Me.ComBudget3.Name = "ComBudget3"
        Me.ComBudget3.Size = New System.Drawing.Size(150, 30)
        Me.ComBudget3.TabIndex = 36
        Me.ComBudget3.Text = "1th Revision"
        '
        'ComBudget4
        '
        Me.ComBudget4.Location = New System.Drawing.Point(164, 20)
        Me.ComBudget4.Name = "ComBudget4"
        Me.ComBudget4.Size = New System.Drawing.Size(150, 30)
        Me.ComBudget4.TabIndex = 37
        Me.ComBudget4.Text = "2nd Revision"
        '
        'ComBudget5
        '
        Me.ComBudget5.Location = New System.Drawing.Point(320, 20)
        Me.ComBudget5.Name = "ComBudget5"
        Me.ComBudget5.Size = New System.Drawing.Size(150, 30)
        Me.ComBudget5.TabIndex = 38
        Me.ComBudget5.Text = "3th Revision"
        '
        'ComBudget6
        '
        Me.ComBudget6.Location = New System.Drawing.Point(476, 20)
        Me.ComBudget6.Name = "ComBudget6"
        Me.ComBudget6.Size = New System.Drawing.Size(150, 30)
        Me.ComBudget6.TabIndex = 39
        Me.ComBudget6.Text = "4th Revision"
        '
        'ComBudget7
        '
        Me.ComBudget7.Location = New System.Drawing.Point(632, 20)
        Me.ComBudget7.Name = "ComBudget7"
        Me.ComBudget7.Size = New System.Drawing.Size(150, 30)
        Me.ComBudget7.TabIndex = 40
        Me.ComBudget7.Text = "5th Revision"
        '
        'Testo46
        '
        Me.Testo46.Location = New System.Drawing.Point(788, 20)
        Me.Testo46.Name = "Testo46"
        Me.Testo46.Size = New System.Drawing.Size(120, 22)
        Me.Testo46.TabIndex = 41
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(8, 184)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(150, 30)
        Me.Button18.TabIndex = 42
        Me.Button18.Text = "Export"
        '
        'DataGridView2
        '
        Me.DataGridView2.Location = New System.Drawing.Point(8, 220)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.Size = New System.Drawing.Size(1052, 220)
        Me.DataGridView2.TabIndex = 43
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        '
        '_SSTab1_TabPage3
        '
        Me._SSTab1_TabPage3.Controls.Add(Me.ComBudget11)
        Me._SSTab1_TabPage3.Controls.Add(Me.ComBudget13)
        Me._SSTab1_TabPage3.Controls.Add(Me.Button2)
        Me._SSTab1_TabPage3.Controls.Add(Me.Button6)
        Me._SSTab1_TabPage3.Controls.Add(Me.Button29)
        Me._SSTab1_TabPage3.Controls.Add(Me.ComBudget10)
        Me._SSTab1_TabPage3.Controls.Add(Me.ComBudget25)
        Me._SSTab1_TabPage3.Controls.Add(Me.ComBudget15)
        Me._SSTab1_TabPage3.Controls.Add(Me.ComBudget18)
        Me._SSTab1_TabPage3.Controls.Add(Me.ComBudget21)
        Me._SSTab1_TabPage3.Name = "_SSTab1_TabPage3"
        Me._SSTab1_TabPage3.Size = New System.Drawing.Size(1072, 454)
        Me._SSTab1_TabPage3.TabIndex = 44
        Me._SSTab1_TabPage3.Text = "Report"
        '
        'ComBudget11
        '
        Me.ComBudget11.Location = New System.Drawing.Point(8, 8)
        Me.ComBudget11.Name = "ComBudget11"
        Me.ComBudget11.Size = New System.Drawing.Size(185, 30)
        Me.ComBudget11.TabIndex = 45
        Me.ComBudget11.Text = "Report Extra-Accounting"
        '
        'ComBudget13
        '
        Me.ComBudget13.Location = New System.Drawing.Point(199, 8)
        Me.ComBudget13.Name = "ComBudget13"
        Me.ComBudget13.Size = New System.Drawing.Size(150, 30)
        Me.ComBudget13.TabIndex = 46
        Me.ComBudget13.Text = "Report Project"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(355, 8)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(150, 30)
        Me.Button2.TabIndex = 47
        Me.Button2.Text = "Convert Report"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(511, 8)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(157, 30)
        Me.Button6.TabIndex = 48
        Me.Button6.Text = "Convert All Reports"
        '
        'Button29
        '
        Me.Button29.Location = New System.Drawing.Point(674, 8)
        Me.Button29.Name = "Button29"
        Me.Button29.Size = New System.Drawing.Size(164, 30)
        Me.Button29.TabIndex = 49
        Me.Button29.Text = "Fixed Exchange Rates"
        '
        'ComBudget10
        '
        Me.ComBudget10.Location = New System.Drawing.Point(844, 8)
        Me.ComBudget10.Name = "ComBudget10"
        Me.ComBudget10.Size = New System.Drawing.Size(150, 30)
        Me.ComBudget10.TabIndex = 50
        Me.ComBudget10.Text = "Exchange Rates"
        '
        'ComBudget25
        '
        Me.ComBudget25.Location = New System.Drawing.Point(8, 44)
        Me.ComBudget25.Name = "ComBudget25"
        Me.ComBudget25.Size = New System.Drawing.Size(157, 30)
        Me.ComBudget25.TabIndex = 51
        Me.ComBudget25.Text = "Administrative Info"
        '
        'ComBudget15
        '
        Me.ComBudget15.Location = New System.Drawing.Point(171, 44)
        Me.ComBudget15.Name = "ComBudget15"
        Me.ComBudget15.Size = New System.Drawing.Size(283, 30)
        Me.ComBudget15.TabIndex = 52
        Me.ComBudget15.Text = "Administrative information in a range"
        '
        'ComBudget18
        '
        Me.ComBudget18.Location = New System.Drawing.Point(460, 44)
        Me.ComBudget18.Name = "ComBudget18"
        Me.ComBudget18.Size = New System.Drawing.Size(150, 30)
        Me.ComBudget18.TabIndex = 53
        Me.ComBudget18.Text = "Admin Information"
        '
        'ComBudget21
        '
        Me.ComBudget21.Location = New System.Drawing.Point(616, 44)
        Me.ComBudget21.Name = "ComBudget21"
        Me.ComBudget21.Size = New System.Drawing.Size(150, 30)
        Me.ComBudget21.TabIndex = 54
        Me.ComBudget21.Text = "Info Amm by kind"
        '
        '_SSTab1_TabPage4
        '
        Me._SSTab1_TabPage4.Controls.Add(Me.Button13)
        Me._SSTab1_TabPage4.Controls.Add(Me.Button20)
        Me._SSTab1_TabPage4.Controls.Add(Me.Button15)
        Me._SSTab1_TabPage4.Controls.Add(Me.GroupBox1)
        Me._SSTab1_TabPage4.Name = "_SSTab1_TabPage4"
        Me._SSTab1_TabPage4.Size = New System.Drawing.Size(1072, 454)
        Me._SSTab1_TabPage4.TabIndex = 55
        Me._SSTab1_TabPage4.Text = "Various"
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(8, 8)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(157, 30)
        Me.Button13.TabIndex = 56
        Me.Button13.Text = "Administrative Info"
        '
        'Button20
        '
        Me.Button20.Location = New System.Drawing.Point(171, 8)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(150, 30)
        Me.Button20.TabIndex = 57
        Me.Button20.Text = "NGO control"
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(327, 8)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(150, 30)
        Me.Button15.TabIndex = 58
        Me.Button15.Text = "Global Management"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.DataGridView4)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 44)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1052, 280)
        Me.GroupBox1.TabIndex = 59
        Me.GroupBox1.Text = "Report"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 20)
        Me.Label1.TabIndex = 60
        Me.Label1.Text = "Wrong Report Dates"
        '
        'DataGridView4
        '
        Me.DataGridView4.Location = New System.Drawing.Point(8, 46)
        Me.DataGridView4.Name = "DataGridView4"
        Me.DataGridView4.Size = New System.Drawing.Size(1032, 220)
        Me.DataGridView4.TabIndex = 61
        Me.DataGridView4.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Button27)
        Me.TabPage1.Controls.Add(Me.Button16)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.DataGridView1)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(1072, 454)
        Me.TabPage1.TabIndex = 62
        Me.TabPage1.Text = "Doubled Budget Lines"
        '
        'Button27
        '
        Me.Button27.Location = New System.Drawing.Point(8, 8)
        Me.Button27.Name = "Button27"
        Me.Button27.Size = New System.Drawing.Size(164, 30)
        Me.Button27.TabIndex = 63
        Me.Button27.Text = "Doubled Budget Lines"
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(178, 8)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(150, 30)
        Me.Button16.TabIndex = 64
        Me.Button16.Text = "Export"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.DcKeep)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.DcMove)
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 44)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(1052, 94)
        Me.GroupBox2.TabIndex = 65
        Me.GroupBox2.Text = "Merge"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 20)
        Me.Label2.TabIndex = 66
        Me.Label2.Text = "Keep"
        '
        'DcKeep
        '
        Me.DcKeep.Location = New System.Drawing.Point(74, 20)
        Me.DcKeep.Name = "DcKeep"
        Me.DcKeep.Size = New System.Drawing.Size(400, 24)
        Me.DcKeep.TabIndex = 67
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(480, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 20)
        Me.Label3.TabIndex = 68
        Me.Label3.Text = "Move"
        '
        'DcMove
        '
        Me.DcMove.Location = New System.Drawing.Point(546, 20)
        Me.DcMove.Name = "DcMove"
        Me.DcMove.Size = New System.Drawing.Size(400, 24)
        Me.DcMove.TabIndex = 69
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(8, 50)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(150, 30)
        Me.Button1.TabIndex = 70
        Me.Button1.Text = "Merge"
        '
        'DataGridView1
        '
        Me.DataGridView1.Location = New System.Drawing.Point(8, 144)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(1052, 220)
        Me.DataGridView1.TabIndex = 71
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.DCSede)
        Me.TabPage2.Controls.Add(Me.Button14)
        Me.TabPage2.Controls.Add(Me.Button17)
        Me.TabPage2.Controls.Add(Me.Command8)
        Me.TabPage2.Controls.Add(Me.Button23)
        Me.TabPage2.Controls.Add(Me.Command41)
        Me.TabPage2.Controls.Add(Me.DataGrid1)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(1072, 454)
        Me.TabPage2.TabIndex = 72
        Me.TabPage2.Text = "Project List"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 8)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(60, 20)
        Me.Label10.TabIndex = 73
        Me.Label10.Text = "Branch"
        '
        'DCSede
        '
        Me.DCSede.Location = New System.Drawing.Point(74, 8)
        Me.DCSede.Name = "DCSede"
        Me.DCSede.Size = New System.Drawing.Size(220, 24)
        Me.DCSede.TabIndex = 74
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(300, 8)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(150, 30)
        Me.Button14.TabIndex = 75
        Me.Button14.Text = "Project List"
        '
        'Button17
        '
        Me.Button17.Location = New System.Drawing.Point(456, 8)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(220, 30)
        Me.Button17.TabIndex = 76
        Me.Button17.Text = "Project List Report Currency"
        '
        'Command8
        '
        Me.Command8.Location = New System.Drawing.Point(682, 8)
        Me.Command8.Name = "Command8"
        Me.Command8.Size = New System.Drawing.Size(150, 30)
        Me.Command8.TabIndex = 77
        Me.Command8.Text = "Projects to Excel"
        '
        'Button23
        '
        Me.Button23.Location = New System.Drawing.Point(838, 8)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(150, 30)
        Me.Button23.TabIndex = 78
        Me.Button23.Text = "Close Projects"
        '
        'Command41
        '
        Me.Command41.Location = New System.Drawing.Point(8, 44)
        Me.Command41.Name = "Command41"
        Me.Command41.Size = New System.Drawing.Size(150, 30)
        Me.Command41.TabIndex = 79
        Me.Command41.Text = "Error Bookkeeping"
        '
        'DataGrid1
        '
        Me.DataGrid1.Location = New System.Drawing.Point(8, 80)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.Size = New System.Drawing.Size(1052, 220)
        Me.DataGrid1.TabIndex = 80
        Me.DataGrid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Button24)
        Me.TabPage3.Controls.Add(Me.Button26)
        Me.TabPage3.Controls.Add(Me.DataGridView3)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(1072, 454)
        Me.TabPage3.TabIndex = 81
        Me.TabPage3.Text = "Titles Missing or Wrong"
        '
        'Button24
        '
        Me.Button24.Location = New System.Drawing.Point(8, 8)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(150, 30)
        Me.Button24.TabIndex = 82
        Me.Button24.Text = "Export"
        '
        'Button26
        '
        Me.Button26.Location = New System.Drawing.Point(164, 8)
        Me.Button26.Name = "Button26"
        Me.Button26.Size = New System.Drawing.Size(150, 30)
        Me.Button26.TabIndex = 83
        Me.Button26.Text = "Recover Titles"
        '
        'DataGridView3
        '
        Me.DataGridView3.Location = New System.Drawing.Point(8, 44)
        Me.DataGridView3.Name = "DataGridView3"
        Me.DataGridView3.Size = New System.Drawing.Size(1052, 220)
        Me.DataGridView3.TabIndex = 84
        Me.DataGridView3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        '
        'ComBudget35
        '
        Me.ComBudget35.Location = New System.Drawing.Point(8, 552)
        Me.ComBudget35.Name = "ComBudget35"
        Me.ComBudget35.Size = New System.Drawing.Size(150, 30)
        Me.ComBudget35.TabIndex = 85
        Me.ComBudget35.Text = "Exit"
        '
        'Avvio_budget
        '
        Me.ClientSize = New System.Drawing.Size(1100, 592)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.DcProg1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.ProgressBar2)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.ComBudget35)
        Me.Name = "Avvio_budget"
        Me.Text = "Budget"
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me._SSTab1_TabPage4.ResumeLayout(False)
        Me._SSTab1_TabPage3.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me._SSTab1_TabPage2.ResumeLayout(False)
        Me.Frame5.ResumeLayout(False)
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me.SSTab1.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
End Class
