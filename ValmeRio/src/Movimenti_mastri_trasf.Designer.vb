Partial Friend Class Movimenti_mastri_trasf
    ''' <summary>The controls the form's code uses, laid out plainly (written from the code: no designer of this form survives).</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New ToolTip(Me.components)
        Me.CommonDialog1Open = New OpenFileDialog()
        Me.Command6 = New Button() With {.Name = "Command6", .Location = New Point(132, 224), .Size = New Size(120, 28)}
        Me.DataInizio = New TextBox() With {.Name = "DataInizio", .Location = New Point(162, 68), .Size = New Size(150, 24)}
        Me.RadioButton5 = New RadioButton() With {.Name = "RadioButton5", .Location = New Point(624, 20), .Size = New Size(150, 24)}
        Me.FromDonor = New TextBox() With {.Name = "FromDonor", .Location = New Point(162, 98), .Size = New Size(150, 24)}
        Me.Sent = New TextBox() With {.Name = "Sent", .Location = New Point(470, 98), .Size = New Size(150, 24)}
        Me.Disposal = New TextBox() With {.Name = "Disposal", .Location = New Point(778, 98), .Size = New Size(150, 24)}
        Me.ToHq = New TextBox() With {.Name = "ToHq", .Location = New Point(624, 158), .Size = New Size(150, 24)}
        Me.ToBranch = New TextBox() With {.Name = "ToBranch", .Location = New Point(1086, 98), .Size = New Size(150, 24)}
        Me.Command5 = New Button() With {.Name = "Command5", .Location = New Point(8, 224), .Size = New Size(120, 28)}
        Me.Text1 = New TextBox() With {.Name = "Text1", .Location = New Point(778, 68), .Size = New Size(150, 24)}
        Me.Command7 = New Button() With {.Name = "Command7", .Location = New Point(256, 224), .Size = New Size(120, 28)}
        Me.RadioButton3 = New RadioButton() With {.Name = "RadioButton3", .Location = New Point(316, 20), .Size = New Size(150, 24)}
        Me.RadioButton2 = New RadioButton() With {.Name = "RadioButton2", .Location = New Point(162, 20), .Size = New Size(150, 24)}
        Me.RadioButton1 = New RadioButton() With {.Name = "RadioButton1", .Location = New Point(8, 20), .Size = New Size(150, 24)}
        Me.Europrelievi = New TextBox() With {.Name = "Europrelievi", .Location = New Point(1086, 68), .Size = New Size(150, 24)}
        Me.Command3 = New Button() With {.Name = "Command3", .Location = New Point(1000, 192), .Size = New Size(120, 28)}
        Me.Command2 = New Button() With {.Name = "Command2", .Location = New Point(876, 192), .Size = New Size(120, 28)}
        Me.DataFine = New TextBox() With {.Name = "DataFine", .Location = New Point(470, 68), .Size = New Size(150, 24)}
        Me.Command1 = New Button() With {.Name = "Command1", .Location = New Point(752, 192), .Size = New Size(120, 28)}
        Me.Command18 = New Button() With {.Name = "Command18", .Location = New Point(504, 224), .Size = New Size(120, 28)}
        Me.s_euro = New TextBox() With {.Name = "s_euro", .Location = New Point(162, 158), .Size = New Size(150, 24)}
        Me.s_locale = New TextBox() With {.Name = "s_locale", .Location = New Point(316, 158), .Size = New Size(150, 24)}
        Me.DataCombo1 = New ComboBox() With {.Name = "DataCombo1", .Location = New Point(162, 38), .Size = New Size(150, 24)}
        Me.DataCombo2 = New ComboBox() With {.Name = "DataCombo2", .Location = New Point(470, 38), .Size = New Size(150, 24)}
        Me.DataSedeAmm = New ComboBox() With {.Name = "DataSedeAmm", .Location = New Point(778, 38), .Size = New Size(150, 24)}
        Me.DCValute = New ComboBox() With {.Name = "DCValute", .Location = New Point(1086, 38), .Size = New Size(150, 24)}
        Me.Label15 = New Label() With {.Name = "Label15", .Location = New Point(316, 68), .Size = New Size(150, 24)}
        Me.Label14 = New Label() With {.Name = "Label14", .Location = New Point(932, 38), .Size = New Size(150, 24)}
        Me.Label13 = New Label() With {.Name = "Label13", .Location = New Point(624, 38), .Size = New Size(150, 24)}
        Me.Label7 = New Label() With {.Name = "Label7", .Location = New Point(8, 98), .Size = New Size(150, 24)}
        Me.Label8 = New Label() With {.Name = "Label8", .Location = New Point(316, 98), .Size = New Size(150, 24)}
        Me.Label6 = New Label() With {.Name = "Label6", .Location = New Point(470, 158), .Size = New Size(150, 24)}
        Me.Label10 = New Label() With {.Name = "Label10", .Location = New Point(624, 98), .Size = New Size(150, 24)}
        Me.Label12 = New Label() With {.Name = "Label12", .Location = New Point(932, 98), .Size = New Size(150, 24)}
        Me.Label11 = New Label() With {.Name = "Label11", .Location = New Point(624, 68), .Size = New Size(150, 24)}
        Me.Label4 = New Label() With {.Name = "Label4", .Location = New Point(316, 38), .Size = New Size(150, 24)}
        Me.Label9 = New Label() With {.Name = "Label9", .Location = New Point(8, 38), .Size = New Size(150, 24)}
        Me.Label3 = New Label() With {.Name = "Label3", .Location = New Point(932, 68), .Size = New Size(150, 24)}
        Me.Label2 = New Label() With {.Name = "Label2", .Location = New Point(8, 68), .Size = New Size(150, 24)}
        Me.Label5 = New Label() With {.Name = "Label5", .Location = New Point(8, 158), .Size = New Size(150, 24)}
        Me.Frame1 = New GroupBox() With {.Name = "Frame1", .Location = New Point(8, 292), .Size = New Size(1224, 84)}
        Me.DataGrid1 = New DataGridView() With {.Name = "DataGrid1", .Location = New Point(8, 384), .Size = New Size(1224, 400)}
        Me.Label21 = New Label() With {.Name = "Label21", .Location = New Point(8, 8), .Size = New Size(1224, 24)}
        Me.Button3 = New Button() With {.Name = "Button3", .Location = New Point(256, 192), .Size = New Size(120, 28)}
        Me.Command40 = New Button() With {.Name = "Command40", .Location = New Point(876, 224), .Size = New Size(120, 28)}
        Me.Command16 = New Button() With {.Name = "Command16", .Location = New Point(380, 224), .Size = New Size(120, 28)}
        Me.Command70 = New Button() With {.Name = "Command70", .Location = New Point(132, 256), .Size = New Size(120, 28)}
        Me.Command21 = New Button() With {.Name = "Command21", .Location = New Point(628, 224), .Size = New Size(120, 28)}
        Me.Command28 = New Button() With {.Name = "Command28", .Location = New Point(752, 224), .Size = New Size(120, 28)}
        Me.Button1 = New Button() With {.Name = "Button1", .Location = New Point(8, 192), .Size = New Size(120, 28)}
        Me.Button2 = New Button() With {.Name = "Button2", .Location = New Point(132, 192), .Size = New Size(120, 28)}
        Me.Command42 = New Button() With {.Name = "Command42", .Location = New Point(8, 256), .Size = New Size(120, 28)}
        Me.Command41 = New Button() With {.Name = "Command41", .Location = New Point(1000, 224), .Size = New Size(120, 28)}
        Me.Button4 = New Button() With {.Name = "Button4", .Location = New Point(380, 192), .Size = New Size(120, 28)}
        Me.RadioButton8 = New RadioButton() With {.Name = "RadioButton8", .Location = New Point(8, 48), .Size = New Size(150, 24)}
        Me.RadioButton7 = New RadioButton() With {.Name = "RadioButton7", .Location = New Point(932, 20), .Size = New Size(150, 24)}
        Me.Button5 = New Button() With {.Name = "Button5", .Location = New Point(504, 192), .Size = New Size(120, 28)}
        Me.RadioButton4 = New RadioButton() With {.Name = "RadioButton4", .Location = New Point(470, 20), .Size = New Size(150, 24)}
        Me.TextBox4 = New TextBox() With {.Name = "TextBox4", .Location = New Point(778, 158), .Size = New Size(150, 24)}
        Me.CheckT = New Label() With {.Name = "CheckT", .Location = New Point(932, 158), .Size = New Size(150, 24)}
        Me.F_tohq = New TextBox() With {.Name = "F_tohq", .Location = New Point(162, 128), .Size = New Size(150, 24)}
        Me.Label17 = New Label() With {.Name = "Label17", .Location = New Point(8, 128), .Size = New Size(150, 24)}
        Me.F_Available = New TextBox() With {.Name = "F_Available", .Location = New Point(470, 128), .Size = New Size(150, 24)}
        Me.Label16 = New Label() With {.Name = "Label16", .Location = New Point(316, 128), .Size = New Size(150, 24)}
        Me.F_allocated = New TextBox() With {.Name = "F_allocated", .Location = New Point(778, 128), .Size = New Size(150, 24)}
        Me.Label1 = New Label() With {.Name = "Label1", .Location = New Point(624, 128), .Size = New Size(150, 24)}
        Me.PrestitiTraPr = New TextBox() With {.Name = "PrestitiTraPr", .Location = New Point(1086, 128), .Size = New Size(150, 24)}
        Me.Label18 = New Label() With {.Name = "Label18", .Location = New Point(932, 128), .Size = New Size(150, 24)}
        Me.RadioButton6 = New RadioButton() With {.Name = "RadioButton6", .Location = New Point(778, 20), .Size = New Size(150, 24)}
        Me.Button6 = New Button() With {.Name = "Button6", .Location = New Point(628, 192), .Size = New Size(120, 28)}
        Me.Frame1.Controls.Add(Me.RadioButton5)
        Me.Frame1.Controls.Add(Me.RadioButton3)
        Me.Frame1.Controls.Add(Me.RadioButton2)
        Me.Frame1.Controls.Add(Me.RadioButton1)
        Me.Frame1.Controls.Add(Me.RadioButton8)
        Me.Frame1.Controls.Add(Me.RadioButton7)
        Me.Frame1.Controls.Add(Me.RadioButton4)
        Me.Frame1.Controls.Add(Me.RadioButton6)
        Me.ClientSize = New Size(1240, 796)
        Me.Controls.Add(Me.Command6)
        Me.Controls.Add(Me.DataInizio)
        Me.Controls.Add(Me.FromDonor)
        Me.Controls.Add(Me.Sent)
        Me.Controls.Add(Me.Disposal)
        Me.Controls.Add(Me.ToHq)
        Me.Controls.Add(Me.ToBranch)
        Me.Controls.Add(Me.Command5)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.Command7)
        Me.Controls.Add(Me.Europrelievi)
        Me.Controls.Add(Me.Command3)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.DataFine)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Command18)
        Me.Controls.Add(Me.s_euro)
        Me.Controls.Add(Me.s_locale)
        Me.Controls.Add(Me.DataCombo1)
        Me.Controls.Add(Me.DataCombo2)
        Me.Controls.Add(Me.DataSedeAmm)
        Me.Controls.Add(Me.DCValute)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Command40)
        Me.Controls.Add(Me.Command16)
        Me.Controls.Add(Me.Command70)
        Me.Controls.Add(Me.Command21)
        Me.Controls.Add(Me.Command28)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Command42)
        Me.Controls.Add(Me.Command41)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.CheckT)
        Me.Controls.Add(Me.F_tohq)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.F_Available)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.F_allocated)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PrestitiTraPr)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Button6)
        Me.Name = "Movimenti_mastri_trasf"
        Me.Text = "Transfers"
    End Sub
End Class
