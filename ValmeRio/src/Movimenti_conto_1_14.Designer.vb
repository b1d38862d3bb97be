Partial Class Movimenti_conto_1_14
    Inherits System.Windows.Forms.Form

    Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents Command7 As System.Windows.Forms.Button
    Public WithEvents DataFine As System.Windows.Forms.TextBox
    Public WithEvents DataInizio As System.Windows.Forms.TextBox
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Option12 As System.Windows.Forms.RadioButton
    Public WithEvents Option11 As System.Windows.Forms.RadioButton
    Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
    Public WithEvents DataCombo5 As System.Windows.Forms.ComboBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents DataReport As System.Windows.Forms.TextBox
    Public WithEvents Command9 As System.Windows.Forms.Button
    Public WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents DataCombo4 As System.Windows.Forms.ComboBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents _SSTab1_TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label

    ''' <summary>The controls the form's code uses, laid out plainly (written from the code: no designer of this form survives).</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New ToolTip(Me.components)
        Me.CommonDialog1Open = New OpenFileDialog()
        Me.Descrizione = New TextBox() With {.Name = "Descrizione", .Location = New Point(470, 148), .Size = New Size(150, 24)}
        Me.ProgressBar1 = New ProgressBar() With {.Name = "ProgressBar1", .Location = New Point(778, 176), .Size = New Size(150, 24)}
        Me.ComboBox1 = New ComboBox() With {.Name = "ComboBox1", .Location = New Point(162, 92), .Size = New Size(150, 24)}
        Me.Label1 = New Label() With {.Name = "Label1", .Location = New Point(8, 8), .Size = New Size(150, 24)}
        Me.Button1 = New Button() With {.Name = "Button1", .Location = New Point(8, 208), .Size = New Size(120, 28)}
        Me.DataCombo3 = New ComboBox() With {.Name = "DataCombo3", .Location = New Point(624, 92), .Size = New Size(150, 24)}
        Me.Text1 = New TextBox() With {.Name = "Text1", .Location = New Point(162, 176), .Size = New Size(150, 24)}
        Me.Command7 = New Button() With {.Name = "Command7", .Location = New Point(380, 208), .Size = New Size(120, 28)}
        Me.DataFine = New TextBox() With {.Name = "DataFine", .Location = New Point(624, 120), .Size = New Size(150, 24)}
        Me.DataInizio = New TextBox() With {.Name = "DataInizio", .Location = New Point(778, 120), .Size = New Size(150, 24)}
        Me._SSTab1_TabPage0 = New TabPage() With {.Name = "_SSTab1_TabPage0"}
        Me.Command2 = New Button() With {.Name = "Command2", .Location = New Point(256, 208), .Size = New Size(120, 28)}
        Me.Option12 = New RadioButton() With {.Name = "Option12", .Location = New Point(624, 176), .Size = New Size(150, 24)}
        Me.Option11 = New RadioButton() With {.Name = "Option11", .Location = New Point(470, 176), .Size = New Size(150, 24)}
        Me.Option10 = New RadioButton() With {.Name = "Option10", .Location = New Point(316, 176), .Size = New Size(150, 24)}
        Me.DataCombo1 = New ComboBox() With {.Name = "DataCombo1", .Location = New Point(316, 92), .Size = New Size(150, 24)}
        Me.DataCombo5 = New ComboBox() With {.Name = "DataCombo5", .Location = New Point(8, 120), .Size = New Size(150, 24)}
        Me.DataCombo2 = New ComboBox() With {.Name = "DataCombo2", .Location = New Point(470, 92), .Size = New Size(150, 24)}
        Me.DCBItem = New ComboBox() With {.Name = "DCBItem", .Location = New Point(162, 148), .Size = New Size(150, 24)}
        Me.Label9 = New Label() With {.Name = "Label9", .Location = New Point(316, 36), .Size = New Size(150, 24)}
        Me.Label22 = New Label() With {.Name = "Label22", .Location = New Point(624, 64), .Size = New Size(150, 24)}
        Me.Label15 = New Label() With {.Name = "Label15", .Location = New Point(8, 64), .Size = New Size(150, 24)}
        Me.Label25 = New Label() With {.Name = "Label25", .Location = New Point(778, 64), .Size = New Size(150, 24)}
        Me.Label16 = New Label() With {.Name = "Label16", .Location = New Point(162, 64), .Size = New Size(150, 24)}
        Me.Label26 = New Label() With {.Name = "Label26", .Location = New Point(8, 92), .Size = New Size(150, 24)}
        Me._SSTab1_TabPage1 = New TabPage() With {.Name = "_SSTab1_TabPage1"}
        Me.Label10 = New Label() With {.Name = "Label10", .Location = New Point(470, 36), .Size = New Size(150, 24)}
        Me.DataReport = New TextBox() With {.Name = "DataReport", .Location = New Point(8, 148), .Size = New Size(150, 24)}
        Me.Command9 = New Button() With {.Name = "Command9", .Location = New Point(628, 208), .Size = New Size(120, 28)}
        Me._SSTab1_TabPage2 = New TabPage() With {.Name = "_SSTab1_TabPage2"}
        Me.Label4 = New Label() With {.Name = "Label4", .Location = New Point(470, 8), .Size = New Size(150, 24)}
        Me.DataCombo4 = New ComboBox() With {.Name = "DataCombo4", .Location = New Point(778, 92), .Size = New Size(150, 24)}
        Me.Command1 = New Button() With {.Name = "Command1", .Location = New Point(132, 208), .Size = New Size(120, 28)}
        Me._SSTab1_TabPage3 = New TabPage() With {.Name = "_SSTab1_TabPage3"}
        Me.SSTab1 = New TabControl() With {.Name = "SSTab1", .Location = New Point(8, 244), .Size = New Size(984, 70)}
        Me.Label5 = New Label() With {.Name = "Label5", .Location = New Point(624, 8), .Size = New Size(150, 24)}
        Me.Label8 = New Label() With {.Name = "Label8", .Location = New Point(162, 36), .Size = New Size(150, 24)}
        Me.Label21 = New Label() With {.Name = "Label21", .Location = New Point(470, 64), .Size = New Size(150, 24)}
        Me.s_locale = New TextBox() With {.Name = "s_locale", .Location = New Point(8, 176), .Size = New Size(150, 24)}
        Me.s_euro = New TextBox() With {.Name = "s_euro", .Location = New Point(778, 148), .Size = New Size(150, 24)}
        Me.Command18 = New Button() With {.Name = "Command18", .Location = New Point(752, 208), .Size = New Size(120, 28)}
        Me.S_budget = New TextBox() With {.Name = "S_budget", .Location = New Point(624, 148), .Size = New Size(150, 24)}
        Me.Command8 = New Button() With {.Name = "Command8", .Location = New Point(504, 208), .Size = New Size(120, 28)}
        Me.DataGrid1 = New DataGridView() With {.Name = "DataGrid1", .Location = New Point(8, 322), .Size = New Size(984, 400)}
        Me.Label3 = New Label() With {.Name = "Label3", .Location = New Point(316, 8), .Size = New Size(150, 24)}
        Me.Label6 = New Label() With {.Name = "Label6", .Location = New Point(778, 8), .Size = New Size(150, 24)}
        Me.Label11 = New Label() With {.Name = "Label11", .Location = New Point(624, 36), .Size = New Size(150, 24)}
        Me.Label12 = New Label() With {.Name = "Label12", .Location = New Point(778, 36), .Size = New Size(150, 24)}
        Me.Label7 = New Label() With {.Name = "Label7", .Location = New Point(8, 36), .Size = New Size(150, 24)}
        Me.Label2 = New Label() With {.Name = "Label2", .Location = New Point(162, 8), .Size = New Size(150, 24)}
        Me.Label17 = New Label() With {.Name = "Label17", .Location = New Point(316, 64), .Size = New Size(150, 24)}
        Me.DataCombo8 = New ComboBox() With {.Name = "DataCombo8", .Location = New Point(470, 120), .Size = New Size(150, 24)}
        Me.DCValute = New ComboBox() With {.Name = "DCValute", .Location = New Point(316, 148), .Size = New Size(150, 24)}
        Me.DataCombo7 = New ComboBox() With {.Name = "DataCombo7", .Location = New Point(316, 120), .Size = New Size(150, 24)}
        Me.DataCombo6 = New ComboBox() With {.Name = "DataCombo6", .Location = New Point(162, 120), .Size = New Size(150, 24)}
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage3)
        Me.ClientSize = New Size(1000, 734)
        Me.Controls.Add(Me.Descrizione)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.DataCombo3)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.Command7)
        Me.Controls.Add(Me.DataFine)
        Me.Controls.Add(Me.DataInizio)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Option12)
        Me.Controls.Add(Me.Option11)
        Me.Controls.Add(Me.Option10)
        Me.Controls.Add(Me.DataCombo1)
        Me.Controls.Add(Me.DataCombo5)
        Me.Controls.Add(Me.DataCombo2)
        Me.Controls.Add(Me.DCBItem)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.DataReport)
        Me.Controls.Add(Me.Command9)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.DataCombo4)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.s_locale)
        Me.Controls.Add(Me.s_euro)
        Me.Controls.Add(Me.Command18)
        Me.Controls.Add(Me.S_budget)
        Me.Controls.Add(Me.Command8)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.DataCombo8)
        Me.Controls.Add(Me.DCValute)
        Me.Controls.Add(Me.DataCombo7)
        Me.Controls.Add(Me.DataCombo6)
        Me.Name = "Movimenti_conto_1_14"
        Me.Text = "Account"
    End Sub
End Class
