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
        Me.Check16 = New CheckBox() With {.Name = "Check16", .Location = New Point(470, 456), .Size = New Size(150, 24)}
        Me.Check9 = New CheckBox() With {.Name = "Check9", .Location = New Point(316, 428), .Size = New Size(150, 24)}
        Me.DCValute = New ComboBox() With {.Name = "DCValute", .Location = New Point(316, 344), .Size = New Size(150, 24)}
        Me.DCSede = New ComboBox() With {.Name = "DCSede", .Location = New Point(624, 316), .Size = New Size(150, 24)}
        Me.Label3 = New Label() With {.Name = "Label3", .Location = New Point(316, 8), .Size = New Size(150, 24)}
        Me.Label41 = New Label() With {.Name = "Label41", .Location = New Point(624, 176), .Size = New Size(150, 24)}
        Me.Label40 = New Label() With {.Name = "Label40", .Location = New Point(470, 176), .Size = New Size(150, 24)}
        Me.Label39 = New Label() With {.Name = "Label39", .Location = New Point(316, 176), .Size = New Size(150, 24)}
        Me.Label38 = New Label() With {.Name = "Label38", .Location = New Point(162, 176), .Size = New Size(150, 24)}
        Me.Label36 = New Label() With {.Name = "Label36", .Location = New Point(778, 148), .Size = New Size(150, 24)}
        Me.Label35 = New Label() With {.Name = "Label35", .Location = New Point(624, 148), .Size = New Size(150, 24)}
        Me.Label34 = New Label() With {.Name = "Label34", .Location = New Point(470, 148), .Size = New Size(150, 24)}
        Me.Label31 = New Label() With {.Name = "Label31", .Location = New Point(8, 148), .Size = New Size(150, 24)}
        Me.Label32 = New Label() With {.Name = "Label32", .Location = New Point(162, 148), .Size = New Size(150, 24)}
        Me.Label37 = New Label() With {.Name = "Label37", .Location = New Point(8, 176), .Size = New Size(150, 24)}
        Me.Label21 = New Label() With {.Name = "Label21", .Location = New Point(316, 92), .Size = New Size(150, 24)}
        Me.Label7 = New Label() With {.Name = "Label7", .Location = New Point(8, 36), .Size = New Size(150, 24)}
        Me.Label5 = New Label() With {.Name = "Label5", .Location = New Point(624, 8), .Size = New Size(150, 24)}
        Me.Label2 = New Label() With {.Name = "Label2", .Location = New Point(162, 8), .Size = New Size(150, 24)}
        Me.Label9 = New Label() With {.Name = "Label9", .Location = New Point(316, 36), .Size = New Size(150, 24)}
        Me.Label42 = New Label() With {.Name = "Label42", .Location = New Point(778, 176), .Size = New Size(150, 24)}
        Me.Label43 = New Label() With {.Name = "Label43", .Location = New Point(8, 204), .Size = New Size(150, 24)}
        Me.Label44 = New Label() With {.Name = "Label44", .Location = New Point(162, 204), .Size = New Size(150, 24)}
        Me.Label45 = New Label() With {.Name = "Label45", .Location = New Point(316, 204), .Size = New Size(150, 24)}
        Me.Button2 = New Button() With {.Name = "Button2", .Location = New Point(132, 572), .Size = New Size(120, 28)}
        Me.Label46 = New Label() With {.Name = "Label46", .Location = New Point(470, 204), .Size = New Size(150, 24)}
        Me.ComboBox1 = New ComboBox() With {.Name = "ComboBox1", .Location = New Point(778, 260), .Size = New Size(150, 24)}
        Me.Label13 = New Label() With {.Name = "Label13", .Location = New Point(8, 64), .Size = New Size(150, 24)}
        Me.CheckBox4 = New CheckBox() With {.Name = "CheckBox4", .Location = New Point(316, 484), .Size = New Size(150, 24)}
        Me.Button1 = New Button() With {.Name = "Button1", .Location = New Point(8, 572), .Size = New Size(120, 28)}
        Me.Button9 = New Button() With {.Name = "Button9", .Location = New Point(380, 572), .Size = New Size(120, 28)}
        Me.Label52 = New Label() With {.Name = "Label52", .Location = New Point(470, 232), .Size = New Size(150, 24)}
        Me.CheckBox10 = New CheckBox() With {.Name = "CheckBox10", .Location = New Point(316, 512), .Size = New Size(150, 24)}
        Me.Label50 = New Label() With {.Name = "Label50", .Location = New Point(162, 232), .Size = New Size(150, 24)}
        Me.CheckBox8 = New CheckBox() With {.Name = "CheckBox8", .Location = New Point(8, 512), .Size = New Size(150, 24)}
        Me.Label49 = New Label() With {.Name = "Label49", .Location = New Point(8, 232), .Size = New Size(150, 24)}
        Me.CheckBox7 = New CheckBox() With {.Name = "CheckBox7", .Location = New Point(778, 484), .Size = New Size(150, 24)}
        Me.Label48 = New Label() With {.Name = "Label48", .Location = New Point(778, 204), .Size = New Size(150, 24)}
        Me.CheckBox6 = New CheckBox() With {.Name = "CheckBox6", .Location = New Point(624, 484), .Size = New Size(150, 24)}
        Me.Label47 = New Label() With {.Name = "Label47", .Location = New Point(624, 204), .Size = New Size(150, 24)}
        Me.CheckBox5 = New CheckBox() With {.Name = "CheckBox5", .Location = New Point(470, 484), .Size = New Size(150, 24)}
        Me.CheckBox9 = New CheckBox() With {.Name = "CheckBox9", .Location = New Point(162, 512), .Size = New Size(150, 24)}
        Me.Label51 = New Label() With {.Name = "Label51", .Location = New Point(316, 232), .Size = New Size(150, 24)}
        Me.Label53 = New Label() With {.Name = "Label53", .Location = New Point(624, 232), .Size = New Size(150, 24)}
        Me.Conto = New TextBox() With {.Name = "Conto", .Location = New Point(162, 288), .Size = New Size(150, 24)}
        Me.SaldoFinale = New TextBox() With {.Name = "SaldoFinale", .Location = New Point(8, 372), .Size = New Size(150, 24)}
        Me.DataFine1 = New TextBox() With {.Name = "DataFine1", .Location = New Point(162, 316), .Size = New Size(150, 24)}
        Me.DataInizio1 = New TextBox() With {.Name = "DataInizio1", .Location = New Point(470, 316), .Size = New Size(150, 24)}
        Me.Command24 = New Button() With {.Name = "Command24", .Location = New Point(256, 604), .Size = New Size(120, 28)}
        Me.Label57 = New Label() With {.Name = "Label57", .Location = New Point(162, 260), .Size = New Size(150, 24)}
        Me.Label59 = New Label() With {.Name = "Label59", .Location = New Point(316, 260), .Size = New Size(150, 24)}
        Me.Label60 = New Label() With {.Name = "Label60", .Location = New Point(470, 260), .Size = New Size(150, 24)}
        Me.ValutaEc = New TextBox() With {.Name = "ValutaEc", .Location = New Point(778, 372), .Size = New Size(150, 24)}
        Me.Label54 = New Label() With {.Name = "Label54", .Location = New Point(778, 232), .Size = New Size(150, 24)}
        Me.SedeEc = New TextBox() With {.Name = "SedeEc", .Location = New Point(470, 372), .Size = New Size(150, 24)}
        Me.Label55 = New Label() With {.Name = "Label55", .Location = New Point(8, 260), .Size = New Size(150, 24)}
        Me.CheckBox11 = New CheckBox() With {.Name = "CheckBox11", .Location = New Point(470, 512), .Size = New Size(150, 24)}
        Me.Button3 = New Button() With {.Name = "Button3", .Location = New Point(256, 572), .Size = New Size(120, 28)}
        Me.PrintDgBotton = New Button() With {.Name = "PrintDgBotton", .Location = New Point(380, 604), .Size = New Size(120, 28)}
        Me.DataInizio = New TextBox() With {.Name = "DataInizio", .Location = New Point(316, 316), .Size = New Size(150, 24)}
        Me.DataFine = New TextBox() With {.Name = "DataFine", .Location = New Point(8, 316), .Size = New Size(150, 24)}
        Me.Check2 = New CheckBox() With {.Name = "Check2", .Location = New Point(162, 400), .Size = New Size(150, 24)}
        Me.AvereRendiconto = New TextBox() With {.Name = "AvereRendiconto", .Location = New Point(624, 260), .Size = New Size(150, 24)}
        Me.Text1 = New TextBox() With {.Name = "Text1", .Location = New Point(624, 372), .Size = New Size(150, 24)}
        Me.Check15 = New CheckBox() With {.Name = "Check15", .Location = New Point(316, 456), .Size = New Size(150, 24)}
        Me.CheckBox1 = New CheckBox() With {.Name = "CheckBox1", .Location = New Point(778, 456), .Size = New Size(150, 24)}
        Me.CheckBox2 = New CheckBox() With {.Name = "CheckBox2", .Location = New Point(8, 484), .Size = New Size(150, 24)}
        Me.DataGrid3 = New DataGridView() With {.Name = "DataGrid3", .Location = New Point(8, 1414), .Size = New Size(984, 220)}
        Me.Check17 = New CheckBox() With {.Name = "Check17", .Location = New Point(624, 456), .Size = New Size(150, 24)}
        Me.Check14 = New CheckBox() With {.Name = "Check14", .Location = New Point(162, 456), .Size = New Size(150, 24)}
        Me.Check12 = New CheckBox() With {.Name = "Check12", .Location = New Point(778, 428), .Size = New Size(150, 24)}
        Me.Check11 = New CheckBox() With {.Name = "Check11", .Location = New Point(624, 428), .Size = New Size(150, 24)}
        Me.Check10 = New CheckBox() With {.Name = "Check10", .Location = New Point(470, 428), .Size = New Size(150, 24)}
        Me.Check8 = New CheckBox() With {.Name = "Check8", .Location = New Point(162, 428), .Size = New Size(150, 24)}
        Me.DataGrid2 = New DataGridView() With {.Name = "DataGrid2", .Location = New Point(8, 1186), .Size = New Size(984, 220)}
        Me.Check13 = New CheckBox() With {.Name = "Check13", .Location = New Point(8, 456), .Size = New Size(150, 24)}
        Me.Command4 = New Button() With {.Name = "Command4", .Location = New Point(752, 572), .Size = New Size(120, 28)}
        Me.Command3 = New Button() With {.Name = "Command3", .Location = New Point(628, 572), .Size = New Size(120, 28)}
        Me.Command2 = New Button() With {.Name = "Command2", .Location = New Point(504, 572), .Size = New Size(120, 28)}
        Me.Command8 = New Button() With {.Name = "Command8", .Location = New Point(8, 604), .Size = New Size(120, 28)}
        Me.SaldoR = New TextBox() With {.Name = "SaldoR", .Location = New Point(162, 372), .Size = New Size(150, 24)}
        Me.Command18 = New Button() With {.Name = "Command18", .Location = New Point(132, 604), .Size = New Size(120, 28)}
        Me.ComboLingua = New ComboBox() With {.Name = "ComboLingua", .Location = New Point(8, 288), .Size = New Size(150, 24)}
        Me.DataGrid1 = New DataGridView() With {.Name = "DataGrid1", .Location = New Point(8, 958), .Size = New Size(984, 220)}
        Me.SaldoE = New TextBox() With {.Name = "SaldoE", .Location = New Point(778, 344), .Size = New Size(150, 24)}
        Me.SaldoV = New TextBox() With {.Name = "SaldoV", .Location = New Point(316, 372), .Size = New Size(150, 24)}
        Me.Label6 = New Label() With {.Name = "Label6", .Location = New Point(778, 8), .Size = New Size(150, 24)}
        Me.Label8 = New Label() With {.Name = "Label8", .Location = New Point(162, 36), .Size = New Size(150, 24)}
        Me.Label11 = New Label() With {.Name = "Label11", .Location = New Point(624, 36), .Size = New Size(150, 24)}
        Me.Label10 = New Label() With {.Name = "Label10", .Location = New Point(470, 36), .Size = New Size(150, 24)}
        Me.Label12 = New Label() With {.Name = "Label12", .Location = New Point(778, 36), .Size = New Size(150, 24)}
        Me.DCSedeAmm = New ComboBox() With {.Name = "DCSedeAmm", .Location = New Point(778, 316), .Size = New Size(150, 24)}
        Me.DCSedeComp = New ComboBox() With {.Name = "DCSedeComp", .Location = New Point(8, 344), .Size = New Size(150, 24)}
        Me.N_Fine = New TextBox() With {.Name = "N_Fine", .Location = New Point(470, 344), .Size = New Size(150, 24)}
        Me.N_Inizio = New TextBox() With {.Name = "N_Inizio", .Location = New Point(624, 344), .Size = New Size(150, 24)}
        Me.Label28 = New Label() With {.Name = "Label28", .Location = New Point(470, 120), .Size = New Size(150, 24)}
        Me.Label22 = New Label() With {.Name = "Label22", .Location = New Point(470, 92), .Size = New Size(150, 24)}
        Me.Label25 = New Label() With {.Name = "Label25", .Location = New Point(8, 120), .Size = New Size(150, 24)}
        Me.Label24 = New Label() With {.Name = "Label24", .Location = New Point(778, 92), .Size = New Size(150, 24)}
        Me.Label26 = New Label() With {.Name = "Label26", .Location = New Point(162, 120), .Size = New Size(150, 24)}
        Me.Label15 = New Label() With {.Name = "Label15", .Location = New Point(316, 64), .Size = New Size(150, 24)}
        Me.Label33 = New Label() With {.Name = "Label33", .Location = New Point(316, 148), .Size = New Size(150, 24)}
        Me.Label30 = New Label() With {.Name = "Label30", .Location = New Point(778, 120), .Size = New Size(150, 24)}
        Me.Label20 = New Label() With {.Name = "Label20", .Location = New Point(162, 92), .Size = New Size(150, 24)}
        Me.Label18 = New Label() With {.Name = "Label18", .Location = New Point(778, 64), .Size = New Size(150, 24)}
        Me.Label17 = New Label() With {.Name = "Label17", .Location = New Point(624, 64), .Size = New Size(150, 24)}
        Me.Label1 = New Label() With {.Name = "Label1", .Location = New Point(8, 8), .Size = New Size(150, 24)}
        Me.Label29 = New Label() With {.Name = "Label29", .Location = New Point(624, 120), .Size = New Size(150, 24)}
        Me.DcTipo1 = New ComboBox() With {.Name = "DcTipo1", .Location = New Point(162, 344), .Size = New Size(150, 24)}
        Me.DataContatti = New ComboBox() With {.Name = "DataContatti", .Location = New Point(624, 288), .Size = New Size(150, 24)}
        Me.DataConti = New ComboBox() With {.Name = "DataConti", .Location = New Point(778, 288), .Size = New Size(150, 24)}
        Me.DataBItem = New ComboBox() With {.Name = "DataBItem", .Location = New Point(316, 288), .Size = New Size(150, 24)}
        Me.DataCombo1 = New ComboBox() With {.Name = "DataCombo1", .Location = New Point(470, 288), .Size = New Size(150, 24)}
        Me.Check5 = New CheckBox() With {.Name = "Check5", .Location = New Point(624, 400), .Size = New Size(150, 24)}
        Me.RadioButton2 = New RadioButton() With {.Name = "RadioButton2", .Location = New Point(8, 540), .Size = New Size(150, 24)}
        Me.RadioButton1 = New RadioButton() With {.Name = "RadioButton1", .Location = New Point(778, 512), .Size = New Size(150, 24)}
        Me.RadioButton0 = New RadioButton() With {.Name = "RadioButton0", .Location = New Point(624, 512), .Size = New Size(150, 24)}
        Me.Check7 = New CheckBox() With {.Name = "Check7", .Location = New Point(8, 428), .Size = New Size(150, 24)}
        Me.RadioButton3 = New RadioButton() With {.Name = "RadioButton3", .Location = New Point(162, 540), .Size = New Size(150, 24)}
        Me.RadioButton4 = New RadioButton() With {.Name = "RadioButton4", .Location = New Point(316, 540), .Size = New Size(150, 24)}
        Me.Check6 = New CheckBox() With {.Name = "Check6", .Location = New Point(778, 400), .Size = New Size(150, 24)}
        Me.Label27 = New Label() With {.Name = "Label27", .Location = New Point(316, 120), .Size = New Size(150, 24)}
        Me.Label23 = New Label() With {.Name = "Label23", .Location = New Point(624, 92), .Size = New Size(150, 24)}
        Me.Label16 = New Label() With {.Name = "Label16", .Location = New Point(470, 64), .Size = New Size(150, 24)}
        Me.Label4 = New Label() With {.Name = "Label4", .Location = New Point(470, 8), .Size = New Size(150, 24)}
        Me.Label19 = New Label() With {.Name = "Label19", .Location = New Point(8, 92), .Size = New Size(150, 24)}
        Me.Label14 = New Label() With {.Name = "Label14", .Location = New Point(162, 64), .Size = New Size(150, 24)}
        Me.Check4 = New CheckBox() With {.Name = "Check4", .Location = New Point(470, 400), .Size = New Size(150, 24)}
        Me.Check3 = New CheckBox() With {.Name = "Check3", .Location = New Point(316, 400), .Size = New Size(150, 24)}
        Me.Check1 = New CheckBox() With {.Name = "Check1", .Location = New Point(8, 400), .Size = New Size(150, 24)}
        Me.GroupBox1 = New GroupBox() With {.Name = "GroupBox1", .Location = New Point(8, 640), .Size = New Size(984, 40)}
        Me.GroupBox3 = New GroupBox() With {.Name = "GroupBox3", .Location = New Point(8, 736), .Size = New Size(984, 40)}
        Me.TabControl1 = New TabControl() With {.Name = "TabControl1", .Location = New Point(8, 880), .Size = New Size(984, 70)}
        Me.TabPage1 = New TabPage() With {.Name = "TabPage1"}
        Me.TabPage2 = New TabPage() With {.Name = "TabPage2"}
        Me.TabPage3 = New TabPage() With {.Name = "TabPage3"}
        Me.TabPage4 = New TabPage() With {.Name = "TabPage4"}
        Me.CheckBox3 = New CheckBox() With {.Name = "CheckBox3", .Location = New Point(162, 484), .Size = New Size(150, 24)}
        Me.TabPage5 = New TabPage() With {.Name = "TabPage5"}
        Me.GroupBox2 = New GroupBox() With {.Name = "GroupBox2", .Location = New Point(8, 688), .Size = New Size(984, 40)}
        Me.GroupBox4 = New GroupBox() With {.Name = "GroupBox4", .Location = New Point(8, 784), .Size = New Size(984, 40)}
        Me.GroupBox5 = New GroupBox() With {.Name = "GroupBox5", .Location = New Point(8, 832), .Size = New Size(984, 40)}
        Me.TabPage6 = New TabPage() With {.Name = "TabPage6"}
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.ClientSize = New Size(1000, 1646)
        Me.Controls.Add(Me.Check16)
        Me.Controls.Add(Me.Check9)
        Me.Controls.Add(Me.DCValute)
        Me.Controls.Add(Me.DCSede)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label41)
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label42)
        Me.Controls.Add(Me.Label43)
        Me.Controls.Add(Me.Label44)
        Me.Controls.Add(Me.Label45)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label46)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.CheckBox4)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Label52)
        Me.Controls.Add(Me.CheckBox10)
        Me.Controls.Add(Me.Label50)
        Me.Controls.Add(Me.CheckBox8)
        Me.Controls.Add(Me.Label49)
        Me.Controls.Add(Me.CheckBox7)
        Me.Controls.Add(Me.Label48)
        Me.Controls.Add(Me.CheckBox6)
        Me.Controls.Add(Me.Label47)
        Me.Controls.Add(Me.CheckBox5)
        Me.Controls.Add(Me.CheckBox9)
        Me.Controls.Add(Me.Label51)
        Me.Controls.Add(Me.Label53)
        Me.Controls.Add(Me.Conto)
        Me.Controls.Add(Me.SaldoFinale)
        Me.Controls.Add(Me.DataFine1)
        Me.Controls.Add(Me.DataInizio1)
        Me.Controls.Add(Me.Command24)
        Me.Controls.Add(Me.Label57)
        Me.Controls.Add(Me.Label59)
        Me.Controls.Add(Me.Label60)
        Me.Controls.Add(Me.ValutaEc)
        Me.Controls.Add(Me.Label54)
        Me.Controls.Add(Me.SedeEc)
        Me.Controls.Add(Me.Label55)
        Me.Controls.Add(Me.CheckBox11)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.PrintDgBotton)
        Me.Controls.Add(Me.DataInizio)
        Me.Controls.Add(Me.DataFine)
        Me.Controls.Add(Me.Check2)
        Me.Controls.Add(Me.AvereRendiconto)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.Check15)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.DataGrid3)
        Me.Controls.Add(Me.Check17)
        Me.Controls.Add(Me.Check14)
        Me.Controls.Add(Me.Check12)
        Me.Controls.Add(Me.Check11)
        Me.Controls.Add(Me.Check10)
        Me.Controls.Add(Me.Check8)
        Me.Controls.Add(Me.DataGrid2)
        Me.Controls.Add(Me.Check13)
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
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.DCSedeAmm)
        Me.Controls.Add(Me.DCSedeComp)
        Me.Controls.Add(Me.N_Fine)
        Me.Controls.Add(Me.N_Inizio)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.DcTipo1)
        Me.Controls.Add(Me.DataContatti)
        Me.Controls.Add(Me.DataConti)
        Me.Controls.Add(Me.DataBItem)
        Me.Controls.Add(Me.DataCombo1)
        Me.Controls.Add(Me.Check5)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.RadioButton0)
        Me.Controls.Add(Me.Check7)
        Me.Controls.Add(Me.RadioButton3)
        Me.Controls.Add(Me.RadioButton4)
        Me.Controls.Add(Me.Check6)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Check4)
        Me.Controls.Add(Me.Check3)
        Me.Controls.Add(Me.Check1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox5)
        Me.Name = "MovimentiFiltri_PdExtra"
        Me.Text = "Book-Keeping"
    End Sub
End Class
