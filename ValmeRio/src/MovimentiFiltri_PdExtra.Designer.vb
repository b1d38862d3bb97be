Imports System.Windows.Forms.DataGridView
Imports System.Data.SqlClient
Imports System.Globalization.CultureInfo
Partial Class MovimentiFiltri_PdExtra
    Inherits System.Windows.Forms.Form

    Dim Command02 As New SqlCommand
    Friend WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents DataGrid2 As DataGridView
    Public WithEvents Check13 As CheckBox
    Public WithEvents Command4 As Button
    Public WithEvents Command3 As Button
    Public WithEvents Command2 As Button
    Public WithEvents Command8 As Button
    Public WithEvents SaldoR As TextBox
    Public WithEvents Command18 As Button
    Public WithEvents ComboLingua As ComboBox
    Public WithEvents Elenco As New DataTable
    Public WithEvents DataGrid1 As DataGridView
    Public WithEvents SaldoE As TextBox
    Public WithEvents SaldoV As TextBox
    Public WithEvents ElencoS As New DataTable
    Public WithEvents Label6 As Label
    Public WithEvents Label8 As Label
    Public WithEvents Label11 As Label
    Public WithEvents Label10 As Label
    Public WithEvents Label12 As Label
    Public WithEvents DCSedeAmm As ComboBox
    Public WithEvents DCSedeComp As ComboBox
    Public WithEvents N_Fine As TextBox
    Public WithEvents N_Inizio As TextBox
    Public WithEvents Label28 As Label
    Public WithEvents Label22 As Label
    Public WithEvents Label25 As Label
    Public WithEvents Label24 As Label
    Public WithEvents Label26 As Label
    Public WithEvents Label15 As Label
    Public WithEvents Label33 As Label
    Public WithEvents Label30 As Label
    Public WithEvents Label20 As Label
    Public WithEvents Label18 As Label
    Public WithEvents Label17 As Label
    Public WithEvents Label1 As Label
    Public WithEvents Label29 As Label
    Public WithEvents DcTipo1 As ComboBox
    Public WithEvents DataContatti As ComboBox
    Public WithEvents DataConti As ComboBox
    Public WithEvents DataBItem As ComboBox
    Public WithEvents DataCombo1 As ComboBox
    Public WithEvents Check5 As CheckBox
    Public WithEvents RadioButton2 As RadioButton
    Public WithEvents RadioButton1 As RadioButton
    Public WithEvents RadioButton0 As RadioButton
    Public WithEvents Check7 As CheckBox
    Public WithEvents RadioButton3 As RadioButton
    Public WithEvents RadioButton4 As RadioButton
    Public WithEvents Check6 As CheckBox
    Public WithEvents Label27 As Label
    Public WithEvents Label23 As Label
    Public WithEvents Label16 As Label
    Public WithEvents Label4 As Label
    Public WithEvents Label19 As Label
    Public WithEvents Label14 As Label

    ''' <summary>The controls the form's code uses, laid out plainly (written from the code: no designer of this form survives).</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New ToolTip(Me.components)
        Me.CommonDialog1 = New OpenFileDialog()
        Me.CommonDialog1Save = New SaveFileDialog()
        Me.CommonDialog1Print = New PrintDialog()
        Me.Check16 = New CheckBox() With {.Name = "Check16", .Location = New Point(277, 62), .Size = New Size(14, 17)}
        Me.Check9 = New CheckBox() With {.Name = "Check9", .Location = New Point(135, 56), .Size = New Size(17, 17)}
        Me.DCValute = New ComboBox() With {.Name = "DCValute", .Location = New Point(729, 274), .Size = New Size(60, 21)}
        Me.DCSede = New ComboBox() With {.Name = "DCSede", .Location = New Point(128, 20), .Size = New Size(153, 21)}
        Me.Label3 = New Label() With {.Name = "Label3", .Location = New Point(654, 275), .Size = New Size(75, 19), .Text = "Currency"}
        Me.Label41 = New Label() With {.Name = "Label41", .Location = New Point(12, 18), .Size = New Size(115, 17), .Text = "Chart of Accounts"}
        Me.Label40 = New Label() With {.Name = "Label40", .Location = New Point(156, 62), .Size = New Size(115, 17), .Text = "By Report Currency"}
        Me.Label39 = New Label() With {.Name = "Label39", .Location = New Point(156, 40), .Size = New Size(115, 17), .Text = "By Budget Line"}
        Me.Label38 = New Label() With {.Name = "Label38", .Location = New Point(156, 18), .Size = New Size(115, 17), .Text = "By Deb/Creditor"}
        Me.Label36 = New Label() With {.Name = "Label36", .Location = New Point(156, 86), .Size = New Size(115, 17), .Text = "By Field"}
        Me.Label35 = New Label() With {.Name = "Label35", .Location = New Point(12, 86), .Size = New Size(115, 17), .Text = "By Branch"}
        Me.Label34 = New Label() With {.Name = "Label34", .Location = New Point(12, 62), .Size = New Size(115, 17), .Text = "By Currency"}
        Me.Label31 = New Label() With {.Name = "Label31", .Location = New Point(12, 40), .Size = New Size(115, 17), .Text = "By Project"}
        Me.Label32 = New Label() With {.Name = "Label32", .Location = New Point(12, 56), .Size = New Size(137, 17), .Text = "Balance <> 0"}
        Me.Label37 = New Label() With {.Name = "Label37", .Location = New Point(12, 39), .Size = New Size(140, 17), .Text = "Viewe Balances"}
        Me.Label21 = New Label() With {.Name = "Label21", .Location = New Point(316, 92), .Size = New Size(150, 24)}
        Me.Label7 = New Label() With {.Name = "Label7", .Location = New Point(868, 226), .Size = New Size(141, 17), .Text = "Currency"}
        Me.Label5 = New Label() With {.Name = "Label5", .Location = New Point(1012, 226), .Size = New Size(141, 17), .Text = "Euro"}
        Me.Label2 = New Label() With {.Name = "Label2", .Location = New Point(1156, 226), .Size = New Size(118, 17), .Text = "Report"}
        Me.Label9 = New Label() With {.Name = "Label9", .Location = New Point(429, 275), .Size = New Size(108, 19), .Text = "Find Amount"}
        Me.Label42 = New Label() With {.Name = "Label42", .Location = New Point(8, 275), .Size = New Size(111, 19), .Text = "Find String"}
        Me.Label43 = New Label() With {.Name = "Label43", .Location = New Point(478, 123), .Size = New Size(180, 15), .Text = "Show BADGEs Name"}
        Me.Label44 = New Label() With {.Name = "Label44", .Location = New Point(478, 102), .Size = New Size(180, 15), .Text = "Show Report"}
        Me.Label45 = New Label() With {.Name = "Label45", .Location = New Point(507, 13), .Size = New Size(110, 15), .Text = "Budget Lines is present"}
        Me.Button2 = New Button() With {.Name = "Button2", .Location = New Point(467, 48), .Size = New Size(104, 69)}
        Me.Label46 = New Label() With {.Name = "Label46", .Location = New Point(68, 52), .Size = New Size(105, 17), .Text = "Competence"}
        Me.ComboBox1 = New ComboBox() With {.Name = "ComboBox1", .Location = New Point(180, 48), .Size = New Size(153, 21)}
        Me.Label13 = New Label() With {.Name = "Label13", .Location = New Point(68, 81), .Size = New Size(102, 17), .Text = "Only Locally"}
        Me.CheckBox4 = New CheckBox() With {.Name = "CheckBox4", .Location = New Point(230, 81), .Size = New Size(14, 17)}
        Me.Button1 = New Button() With {.Name = "Button1", .Location = New Point(357, 48), .Size = New Size(104, 69)}
        Me.Button9 = New Button() With {.Name = "Button9", .Location = New Point(558, 43), .Size = New Size(185, 63), .Text = "Stored Procedure Field/HQ"}
        Me.Label52 = New Label() With {.Name = "Label52", .Location = New Point(362, 69), .Size = New Size(122, 17), .Text = "Incomes Only"}
        Me.CheckBox10 = New CheckBox() With {.Name = "CheckBox10", .Location = New Point(490, 69), .Size = New Size(14, 14)}
        Me.Label50 = New Label() With {.Name = "Label50", .Location = New Point(362, 43), .Size = New Size(122, 17), .Text = "Costs Only"}
        Me.CheckBox8 = New CheckBox() With {.Name = "CheckBox8", .Location = New Point(490, 43), .Size = New Size(14, 14)}
        Me.Label49 = New Label() With {.Name = "Label49", .Location = New Point(118, 95), .Size = New Size(122, 17), .Text = "Mix Only"}
        Me.CheckBox7 = New CheckBox() With {.Name = "CheckBox7", .Location = New Point(246, 95), .Size = New Size(14, 14)}
        Me.Label48 = New Label() With {.Name = "Label48", .Location = New Point(118, 69), .Size = New Size(122, 17), .Text = "HQ Only"}
        Me.CheckBox6 = New CheckBox() With {.Name = "CheckBox6", .Location = New Point(246, 69), .Size = New Size(14, 14)}
        Me.Label47 = New Label() With {.Name = "Label47", .Location = New Point(118, 43), .Size = New Size(122, 17), .Text = "Only Locally"}
        Me.CheckBox5 = New CheckBox() With {.Name = "CheckBox5", .Location = New Point(246, 43), .Size = New Size(14, 14)}
        Me.CheckBox9 = New CheckBox() With {.Name = "CheckBox9", .Location = New Point(799, 123), .Size = New Size(14, 15)}
        Me.Label51 = New Label() With {.Name = "Label51", .Location = New Point(672, 123), .Size = New Size(125, 15), .Text = "Don't use BADGE"}
        Me.Label53 = New Label() With {.Name = "Label53", .Location = New Point(694, 131), .Size = New Size(251, 17), .Text = "Click On Tab to look at the grid....."}
        Me.Conto = New TextBox() With {.Name = "Conto", .Location = New Point(13, 30), .Size = New Size(530, 20)}
        Me.SaldoFinale = New TextBox() With {.Name = "SaldoFinale", .Location = New Point(647, 84), .Size = New Size(107, 20)}
        Me.DataFine1 = New TextBox() With {.Name = "DataFine1", .Location = New Point(243, 86), .Size = New Size(96, 19)}
        Me.DataInizio1 = New TextBox() With {.Name = "DataInizio1", .Location = New Point(105, 86), .Size = New Size(96, 20)}
        Me.Command24 = New Button() With {.Name = "Command24", .Location = New Point(762, 44), .Size = New Size(130, 62), .Text = "Bank Rechonciliation"}
        Me.Label57 = New Label() With {.Name = "Label57", .Location = New Point(551, 84), .Size = New Size(97, 22), .Text = "Balance E/C"}
        Me.Label59 = New Label() With {.Name = "Label59", .Location = New Point(9, 87), .Size = New Size(55, 21), .Text = "From"}
        Me.Label60 = New Label() With {.Name = "Label60", .Location = New Point(211, 87), .Size = New Size(44, 21), .Text = "To"}
        Me.ValutaEc = New TextBox() With {.Name = "ValutaEc", .Location = New Point(447, 86), .Size = New Size(96, 20)}
        Me.Label54 = New Label() With {.Name = "Label54", .Location = New Point(362, 89), .Size = New Size(72, 17), .Text = "Currency"}
        Me.SedeEc = New TextBox() With {.Name = "SedeEc", .Location = New Point(13, 53), .Size = New Size(326, 20)}
        Me.Label55 = New Label() With {.Name = "Label55", .Location = New Point(536, 12), .Size = New Size(87, 35), .Text = "Exclude BADGE"}
        Me.CheckBox11 = New CheckBox() With {.Name = "CheckBox11", .Location = New Point(571, 45), .Size = New Size(15, 15)}
        Me.Button3 = New Button() With {.Name = "Button3", .Location = New Point(900, 44), .Size = New Size(130, 62), .Text = "Account reconciliation"}
        Me.PrintDgBotton = New Button() With {.Name = "PrintDgBotton", .Location = New Point(1005, 115), .Size = New Size(93, 47)}
        Me.DataInizio = New TextBox() With {.Name = "DataInizio", .Location = New Point(79, 6), .Size = New Size(70, 20)}
        Me.DataFine = New TextBox() With {.Name = "DataFine", .Location = New Point(218, 6), .Size = New Size(70, 20)}
        Me.Check2 = New CheckBox() With {.Name = "Check2", .Location = New Point(658, 62), .Size = New Size(14, 15)}
        Me.AvereRendiconto = New TextBox() With {.Name = "AvereRendiconto", .Location = New Point(537, 274), .Size = New Size(117, 20)}
        Me.Text1 = New TextBox() With {.Name = "Text1", .Location = New Point(119, 274), .Size = New Size(310, 20)}
        Me.Check15 = New CheckBox() With {.Name = "Check15", .Location = New Point(277, 40), .Size = New Size(14, 17)}
        Me.CheckBox1 = New CheckBox() With {.Name = "CheckBox1", .Location = New Point(658, 123), .Size = New Size(14, 15)}
        Me.CheckBox2 = New CheckBox() With {.Name = "CheckBox2", .Location = New Point(658, 102), .Size = New Size(14, 15)}
        Me.DataGrid3 = New DataGridView() With {.Name = "DataGrid3", .Location = New Point(4, 301), .Size = New Size(1284, 444)}
        Me.Check17 = New CheckBox() With {.Name = "Check17", .Location = New Point(133, 18), .Size = New Size(14, 17)}
        Me.Check14 = New CheckBox() With {.Name = "Check14", .Location = New Point(277, 18), .Size = New Size(14, 17)}
        Me.Check12 = New CheckBox() With {.Name = "Check12", .Location = New Point(277, 86), .Size = New Size(14, 17)}
        Me.Check11 = New CheckBox() With {.Name = "Check11", .Location = New Point(133, 86), .Size = New Size(14, 17)}
        Me.Check10 = New CheckBox() With {.Name = "Check10", .Location = New Point(133, 40), .Size = New Size(14, 17)}
        Me.Check8 = New CheckBox() With {.Name = "Check8", .Location = New Point(133, 62), .Size = New Size(14, 17)}
        Me.DataGrid2 = New DataGridView() With {.Name = "DataGrid2", .Location = New Point(4, 301), .Size = New Size(1284, 444)}
        Me.Check13 = New CheckBox() With {.Name = "Check13", .Location = New Point(135, 39), .Size = New Size(15, 15)}
        Me.Command4 = New Button() With {.Name = "Command4", .Location = New Point(1121, 33), .Size = New Size(81, 63)}
        Me.Command3 = New Button() With {.Name = "Command3", .Location = New Point(1208, 98), .Size = New Size(81, 63)}
        Me.Command2 = New Button() With {.Name = "Command2", .Location = New Point(1120, 163), .Size = New Size(81, 63)}
        Me.Command8 = New Button() With {.Name = "Command8", .Location = New Point(1121, 98), .Size = New Size(81, 63)}
        Me.SaldoR = New TextBox() With {.Name = "SaldoR", .Location = New Point(1156, 275), .Size = New Size(133, 20)}
        Me.Command18 = New Button() With {.Name = "Command18", .Location = New Point(1207, 163), .Size = New Size(81, 63)}
        Me.ComboLingua = New ComboBox() With {.Name = "ComboLingua", .Location = New Point(0, 0), .Size = New Size(41, 21), .Text = "IT"}
        Me.DataGrid1 = New DataGridView() With {.Name = "DataGrid1", .Location = New Point(4, 301), .Size = New Size(1285, 444)}
        Me.SaldoE = New TextBox() With {.Name = "SaldoE", .Location = New Point(1012, 275), .Size = New Size(141, 20)}
        Me.SaldoV = New TextBox() With {.Name = "SaldoV", .Location = New Point(868, 275), .Size = New Size(141, 20)}
        Me.Label6 = New Label() With {.Name = "Label6", .Location = New Point(447, 22), .Size = New Size(80, 17), .Text = "End Nr."}
        Me.Label8 = New Label() With {.Name = "Label8", .Location = New Point(287, 22), .Size = New Size(78, 17), .Text = "Starting Nr."}
        Me.Label11 = New Label() With {.Name = "Label11", .Location = New Point(15, 71), .Size = New Size(105, 17), .Text = "Admin"}
        Me.Label10 = New Label() With {.Name = "Label10", .Location = New Point(15, 47), .Size = New Size(105, 17), .Text = "Competence"}
        Me.Label12 = New Label() With {.Name = "Label12", .Location = New Point(15, 22), .Size = New Size(105, 17), .Text = "Enter Book-Keeping"}
        Me.DCSedeAmm = New ComboBox() With {.Name = "DCSedeAmm", .Location = New Point(127, 69), .Size = New Size(153, 21)}
        Me.DCSedeComp = New ComboBox() With {.Name = "DCSedeComp", .Location = New Point(127, 45), .Size = New Size(153, 21)}
        Me.N_Fine = New TextBox() With {.Name = "N_Fine", .Location = New Point(533, 20), .Size = New Size(73, 20)}
        Me.N_Inizio = New TextBox() With {.Name = "N_Inizio", .Location = New Point(371, 20), .Size = New Size(73, 20)}
        Me.Label28 = New Label() With {.Name = "Label28", .Location = New Point(337, 73), .Size = New Size(117, 26), .Text = "Budget Lines is present"}
        Me.Label22 = New Label() With {.Name = "Label22", .Location = New Point(6, 62), .Size = New Size(281, 17), .Text = "Budget Item"}
        Me.Label25 = New Label() With {.Name = "Label25", .Location = New Point(6, 82), .Size = New Size(105, 17), .Text = "Digits - B.Items"}
        Me.Label24 = New Label() With {.Name = "Label24", .Location = New Point(138, 82), .Size = New Size(73, 17), .Text = "A---->Z"}
        Me.Label26 = New Label() With {.Name = "Label26", .Location = New Point(238, 82), .Size = New Size(70, 17), .Text = "Clear filters"}
        Me.Label15 = New Label() With {.Name = "Label15", .Location = New Point(6, 22), .Size = New Size(196, 17), .Text = "Project"}
        Me.Label33 = New Label() With {.Name = "Label33", .Location = New Point(3, 25), .Size = New Size(105, 17), .Text = "Kind Deb/Creditor"}
        Me.Label30 = New Label() With {.Name = "Label30", .Location = New Point(337, 21), .Size = New Size(117, 19), .Text = "Projects by Branch"}
        Me.Label20 = New Label() With {.Name = "Label20", .Location = New Point(4, 44), .Size = New Size(97, 17), .Text = "Debits/Credits"}
        Me.Label18 = New Label() With {.Name = "Label18", .Location = New Point(116, 12), .Size = New Size(157, 17), .Text = "Show : Digit Account"}
        Me.Label17 = New Label() With {.Name = "Label17", .Location = New Point(302, 12), .Size = New Size(121, 17), .Text = "A---->Z"}
        Me.Label1 = New Label() With {.Name = "Label1", .Location = New Point(17, 31), .Size = New Size(65, 17), .Text = "Account"}
        Me.Label29 = New Label() With {.Name = "Label29", .Location = New Point(455, 12), .Size = New Size(87, 35), .Text = "Name is present"}
        Me.DcTipo1 = New ComboBox() With {.Name = "DcTipo1", .Location = New Point(112, 21), .Size = New Size(340, 21)}
        Me.DataContatti = New ComboBox() With {.Name = "DataContatti", .Location = New Point(112, 42), .Size = New Size(340, 21)}
        Me.DataConti = New ComboBox() With {.Name = "DataConti", .Location = New Point(116, 29), .Size = New Size(395, 21)}
        Me.DataBItem = New ComboBox() With {.Name = "DataBItem", .Location = New Point(6, 101), .Size = New Size(358, 21)}
        Me.DataCombo1 = New ComboBox() With {.Name = "DataCombo1", .Location = New Point(6, 38), .Size = New Size(325, 21)}
        Me.Check5 = New CheckBox() With {.Name = "Check5", .Location = New Point(393, 104), .Size = New Size(15, 15)}
        Me.RadioButton2 = New RadioButton() With {.Name = "RadioButton2", .Location = New Point(313, 82), .Size = New Size(17, 17)}
        Me.RadioButton1 = New RadioButton() With {.Name = "RadioButton1", .Location = New Point(216, 82), .Size = New Size(17, 17)}
        Me.RadioButton0 = New RadioButton() With {.Name = "RadioButton0", .Location = New Point(116, 82), .Size = New Size(17, 17)}
        Me.Check7 = New CheckBox() With {.Name = "Check7", .Location = New Point(393, 41), .Size = New Size(15, 15)}
        Me.RadioButton3 = New RadioButton() With {.Name = "RadioButton3", .Location = New Point(282, 12), .Size = New Size(17, 17)}
        Me.RadioButton4 = New RadioButton() With {.Name = "RadioButton4", .Location = New Point(429, 12), .Size = New Size(17, 17)}
        Me.Check6 = New CheckBox() With {.Name = "Check6", .Location = New Point(490, 45), .Size = New Size(15, 15)}
        Me.Label27 = New Label() With {.Name = "Label27", .Location = New Point(672, 81), .Size = New Size(125, 15), .Text = "Un-Checked"}
        Me.Label23 = New Label() With {.Name = "Label23", .Location = New Point(478, 81), .Size = New Size(180, 15), .Text = "Checked"}
        Me.Label16 = New Label() With {.Name = "Label16", .Location = New Point(169, 8), .Size = New Size(43, 17), .Text = "To"}
        Me.Label4 = New Label() With {.Name = "Label4", .Location = New Point(12, 8), .Size = New Size(64, 17), .Text = "From"}
        Me.Label19 = New Label() With {.Name = "Label19", .Location = New Point(478, 60), .Size = New Size(180, 15), .Text = "Use Summary Date"}
        Me.Label14 = New Label() With {.Name = "Label14", .Location = New Point(478, 39), .Size = New Size(180, 15), .Text = "Exclude Closures"}
        Me.Check4 = New CheckBox() With {.Name = "Check4", .Location = New Point(799, 81), .Size = New Size(14, 15)}
        Me.Check3 = New CheckBox() With {.Name = "Check3", .Location = New Point(658, 81), .Size = New Size(14, 15)}
        Me.Check1 = New CheckBox() With {.Name = "Check1", .Location = New Point(658, 39), .Size = New Size(14, 15)}
        Me.GroupBox1 = New GroupBox() With {.Name = "GroupBox1", .Location = New Point(6, 6), .Size = New Size(619, 109), .Text = "Branches"}
        Me.GroupBox3 = New GroupBox() With {.Name = "GroupBox3", .Location = New Point(158, 39), .Size = New Size(303, 107), .Text = "Columns"}
        Me.TabControl1 = New TabControl() With {.Name = "TabControl1", .Location = New Point(4, 37), .Size = New Size(1111, 193)}
        Me.TabPage1 = New TabPage() With {.Name = "TabPage1", .Location = New Point(4, 22), .Size = New Size(1103, 167), .Text = "Date and Flags"}
        Me.TabPage2 = New TabPage() With {.Name = "TabPage2", .Location = New Point(4, 22), .Size = New Size(1103, 167), .Text = "Branch"}
        Me.TabPage3 = New TabPage() With {.Name = "TabPage3", .Location = New Point(4, 22), .Size = New Size(1103, 167), .Text = "Sub Accounts"}
        Me.TabPage4 = New TabPage() With {.Name = "TabPage4", .Location = New Point(4, 22), .Size = New Size(1103, 167), .Text = "Utility"}
        Me.CheckBox3 = New CheckBox() With {.Name = "CheckBox3", .Location = New Point(554, 32), .Size = New Size(15, 15)}
        Me.TabPage5 = New TabPage() With {.Name = "TabPage5", .Location = New Point(4, 22), .Size = New Size(1103, 167), .Text = "Branch/field"}
        Me.GroupBox2 = New GroupBox() With {.Name = "GroupBox2", .Location = New Point(6, 85), .Size = New Size(625, 73), .Text = "Deb/Cred"}
        Me.GroupBox4 = New GroupBox() With {.Name = "GroupBox4", .Location = New Point(6, 3), .Size = New Size(623, 76), .Text = "Chart Of Accounts"}
        Me.GroupBox5 = New GroupBox() With {.Name = "GroupBox5", .Location = New Point(637, 3), .Size = New Size(460, 155), .Text = "Project"}
        Me.TabPage6 = New TabPage() With {.Name = "TabPage6", .Location = New Point(4, 22), .Size = New Size(1103, 167), .Text = "Cash Bank Reconciliation"}
        Me.GroupBox3.Controls.Add(Me.Check16)
        Me.TabPage1.Controls.Add(Me.Check9)
        Me.GroupBox1.Controls.Add(Me.DCSede)
        Me.GroupBox3.Controls.Add(Me.Label41)
        Me.GroupBox3.Controls.Add(Me.Label40)
        Me.GroupBox3.Controls.Add(Me.Label39)
        Me.GroupBox3.Controls.Add(Me.Label38)
        Me.GroupBox3.Controls.Add(Me.Label36)
        Me.GroupBox3.Controls.Add(Me.Label35)
        Me.GroupBox3.Controls.Add(Me.Label34)
        Me.GroupBox3.Controls.Add(Me.Label31)
        Me.TabPage1.Controls.Add(Me.Label32)
        Me.TabPage1.Controls.Add(Me.Label37)
        Me.TabPage1.Controls.Add(Me.Label43)
        Me.TabPage1.Controls.Add(Me.Label44)
        Me.GroupBox4.Controls.Add(Me.Label45)
        Me.TabPage4.Controls.Add(Me.Button2)
        Me.TabPage4.Controls.Add(Me.Label46)
        Me.TabPage4.Controls.Add(Me.ComboBox1)
        Me.TabPage4.Controls.Add(Me.Label13)
        Me.TabPage4.Controls.Add(Me.CheckBox4)
        Me.TabPage4.Controls.Add(Me.Button1)
        Me.TabPage5.Controls.Add(Me.Button9)
        Me.TabPage5.Controls.Add(Me.Label52)
        Me.TabPage5.Controls.Add(Me.CheckBox10)
        Me.TabPage5.Controls.Add(Me.Label50)
        Me.TabPage5.Controls.Add(Me.CheckBox8)
        Me.TabPage5.Controls.Add(Me.Label49)
        Me.TabPage5.Controls.Add(Me.CheckBox7)
        Me.TabPage5.Controls.Add(Me.Label48)
        Me.TabPage5.Controls.Add(Me.CheckBox6)
        Me.TabPage5.Controls.Add(Me.Label47)
        Me.TabPage5.Controls.Add(Me.CheckBox5)
        Me.TabPage1.Controls.Add(Me.CheckBox9)
        Me.TabPage1.Controls.Add(Me.Label51)
        Me.TabPage4.Controls.Add(Me.Label53)
        Me.TabPage6.Controls.Add(Me.Conto)
        Me.TabPage6.Controls.Add(Me.SaldoFinale)
        Me.TabPage6.Controls.Add(Me.DataFine1)
        Me.TabPage6.Controls.Add(Me.DataInizio1)
        Me.TabPage6.Controls.Add(Me.Command24)
        Me.TabPage6.Controls.Add(Me.Label57)
        Me.TabPage6.Controls.Add(Me.Label59)
        Me.TabPage6.Controls.Add(Me.Label60)
        Me.TabPage6.Controls.Add(Me.ValutaEc)
        Me.TabPage6.Controls.Add(Me.Label54)
        Me.TabPage6.Controls.Add(Me.SedeEc)
        Me.GroupBox2.Controls.Add(Me.Label55)
        Me.GroupBox2.Controls.Add(Me.CheckBox11)
        Me.TabPage6.Controls.Add(Me.Button3)
        Me.TabPage1.Controls.Add(Me.PrintDgBotton)
        Me.TabPage1.Controls.Add(Me.DataInizio)
        Me.TabPage1.Controls.Add(Me.DataFine)
        Me.TabPage1.Controls.Add(Me.Check2)
        Me.GroupBox3.Controls.Add(Me.Check15)
        Me.TabPage1.Controls.Add(Me.CheckBox1)
        Me.TabPage1.Controls.Add(Me.CheckBox2)
        Me.GroupBox3.Controls.Add(Me.Check17)
        Me.GroupBox3.Controls.Add(Me.Check14)
        Me.GroupBox3.Controls.Add(Me.Check12)
        Me.GroupBox3.Controls.Add(Me.Check11)
        Me.GroupBox3.Controls.Add(Me.Check10)
        Me.GroupBox3.Controls.Add(Me.Check8)
        Me.TabPage1.Controls.Add(Me.Check13)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.DCSedeAmm)
        Me.GroupBox1.Controls.Add(Me.DCSedeComp)
        Me.GroupBox1.Controls.Add(Me.N_Fine)
        Me.GroupBox1.Controls.Add(Me.N_Inizio)
        Me.GroupBox5.Controls.Add(Me.Label28)
        Me.GroupBox5.Controls.Add(Me.Label22)
        Me.GroupBox5.Controls.Add(Me.Label25)
        Me.GroupBox5.Controls.Add(Me.Label24)
        Me.GroupBox5.Controls.Add(Me.Label26)
        Me.GroupBox5.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.Label33)
        Me.GroupBox5.Controls.Add(Me.Label30)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox4.Controls.Add(Me.Label18)
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label29)
        Me.GroupBox2.Controls.Add(Me.DcTipo1)
        Me.GroupBox2.Controls.Add(Me.DataContatti)
        Me.GroupBox4.Controls.Add(Me.DataConti)
        Me.GroupBox5.Controls.Add(Me.DataBItem)
        Me.GroupBox5.Controls.Add(Me.DataCombo1)
        Me.GroupBox5.Controls.Add(Me.Check5)
        Me.GroupBox5.Controls.Add(Me.RadioButton2)
        Me.GroupBox5.Controls.Add(Me.RadioButton1)
        Me.GroupBox5.Controls.Add(Me.RadioButton0)
        Me.GroupBox5.Controls.Add(Me.Check7)
        Me.GroupBox4.Controls.Add(Me.RadioButton3)
        Me.GroupBox4.Controls.Add(Me.RadioButton4)
        Me.GroupBox2.Controls.Add(Me.Check6)
        Me.TabPage1.Controls.Add(Me.Label27)
        Me.TabPage1.Controls.Add(Me.Label23)
        Me.TabPage1.Controls.Add(Me.Label16)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label19)
        Me.TabPage1.Controls.Add(Me.Label14)
        Me.TabPage1.Controls.Add(Me.Check4)
        Me.TabPage1.Controls.Add(Me.Check3)
        Me.TabPage1.Controls.Add(Me.Check1)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.GroupBox4.Controls.Add(Me.CheckBox3)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Controls.Add(Me.GroupBox5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.ClientSize = New Size(1293, 700)
        Me.Controls.Add(Me.DCValute)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label42)
        Me.Controls.Add(Me.AvereRendiconto)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.DataGrid3)
        Me.Controls.Add(Me.DataGrid2)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Command3)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Command8)
        Me.Controls.Add(Me.SaldoR)
        Me.Controls.Add(Me.Command18)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.SaldoE)
        Me.Controls.Add(Me.SaldoV)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "MovimentiFiltri_PdExtra"
        Me.Text = "Book-Keeping"
    End Sub
End Class
