Partial Friend Class PreparaMastri_AccesCurr
    ''' <summary>The controls the form's code uses, laid out plainly (written from the code: no designer of this form survives).</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New ToolTip(Me.components)
        Me.CommonDialog1 = New OpenFileDialog()
        Me.CommonDialog1Save = New SaveFileDialog()
        Me.CommonDialog1Print = New PrintDialog()
        Me._SSTab1_TabPage0 = New TabPage() With {.Name = "_SSTab1_TabPage0"}
        Me.Button2 = New Button() With {.Name = "Button2", .Location = New Point(132, 128), .Size = New Size(120, 28)}
        Me.Button1 = New Button() With {.Name = "Button1", .Location = New Point(8, 128), .Size = New Size(120, 28)}
        Me.Command24 = New Button() With {.Name = "Command24", .Location = New Point(504, 160), .Size = New Size(120, 28)}
        Me.Command9 = New Button() With {.Name = "Command9", .Location = New Point(132, 160), .Size = New Size(120, 28)}
        Me.Command11 = New Button() With {.Name = "Command11", .Location = New Point(256, 160), .Size = New Size(120, 28)}
        Me.Command12 = New Button() With {.Name = "Command12", .Location = New Point(380, 160), .Size = New Size(120, 28)}
        Me.Command8 = New Button() With {.Name = "Command8", .Location = New Point(8, 160), .Size = New Size(120, 28)}
        Me._SSTab1_TabPage1 = New TabPage() With {.Name = "_SSTab1_TabPage1"}
        Me.Command30 = New Button() With {.Name = "Command30", .Location = New Point(752, 160), .Size = New Size(120, 28)}
        Me.Command27 = New Button() With {.Name = "Command27", .Location = New Point(628, 160), .Size = New Size(120, 28)}
        Me.Command7 = New Button() With {.Name = "Command7", .Location = New Point(752, 128), .Size = New Size(120, 28)}
        Me.Command2 = New Button() With {.Name = "Command2", .Location = New Point(504, 128), .Size = New Size(120, 28)}
        Me.Button4 = New Button() With {.Name = "Button4", .Location = New Point(380, 128), .Size = New Size(120, 28)}
        Me.Button3 = New Button() With {.Name = "Button3", .Location = New Point(256, 128), .Size = New Size(120, 28)}
        Me.Check3 = New CheckBox() With {.Name = "Check3", .Location = New Point(316, 96), .Size = New Size(150, 24)}
        Me.LblSoloLoco = New Label() With {.Name = "LblSoloLoco", .Location = New Point(470, 68), .Size = New Size(150, 24)}
        Me.Label10 = New Label() With {.Name = "Label10", .Location = New Point(162, 68), .Size = New Size(150, 24)}
        Me.Check1 = New CheckBox() With {.Name = "Check1", .Location = New Point(8, 96), .Size = New Size(150, 24)}
        Me.Check7 = New CheckBox() With {.Name = "Check7", .Location = New Point(470, 96), .Size = New Size(150, 24)}
        Me.Label3 = New Label() With {.Name = "Label3", .Location = New Point(8, 68), .Size = New Size(150, 24)}
        Me.ComboLingua = New ComboBox() With {.Name = "ComboLingua", .Location = New Point(624, 68), .Size = New Size(150, 24)}
        Me.Command3 = New Button() With {.Name = "Command3", .Location = New Point(628, 128), .Size = New Size(120, 28)}
        Me.Check2 = New CheckBox() With {.Name = "Check2", .Location = New Point(162, 96), .Size = New Size(150, 24)}
        Me.txtFileOrigine = New TextBox() With {.Name = "txtFileOrigine", .Location = New Point(778, 68), .Size = New Size(150, 24)}
        Me.DataInizio1 = New TextBox() With {.Name = "DataInizio1", .Location = New Point(624, 38), .Size = New Size(150, 24)}
        Me.DataFine = New TextBox() With {.Name = "DataFine", .Location = New Point(470, 38), .Size = New Size(150, 24)}
        Me.DataInizio0 = New TextBox() With {.Name = "DataInizio0", .Location = New Point(162, 38), .Size = New Size(150, 24)}
        Me.Label16 = New Label() With {.Name = "Label16", .Location = New Point(316, 68), .Size = New Size(150, 24)}
        Me.Label2 = New Label() With {.Name = "Label2", .Location = New Point(316, 38), .Size = New Size(150, 24)}
        Me.Label1 = New Label() With {.Name = "Label1", .Location = New Point(8, 38), .Size = New Size(150, 24)}
        Me.SSTab1 = New TabControl() With {.Name = "SSTab1", .Location = New Point(8, 196), .Size = New Size(984, 70)}
        Me.Label21 = New Label() With {.Name = "Label21", .Location = New Point(8, 8), .Size = New Size(984, 24)}
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.ClientSize = New Size(1000, 278)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Command24)
        Me.Controls.Add(Me.Command9)
        Me.Controls.Add(Me.Command11)
        Me.Controls.Add(Me.Command12)
        Me.Controls.Add(Me.Command8)
        Me.Controls.Add(Me.Command30)
        Me.Controls.Add(Me.Command27)
        Me.Controls.Add(Me.Command7)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Check3)
        Me.Controls.Add(Me.LblSoloLoco)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Check1)
        Me.Controls.Add(Me.Check7)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.Command3)
        Me.Controls.Add(Me.Check2)
        Me.Controls.Add(Me.txtFileOrigine)
        Me.Controls.Add(Me.DataInizio1)
        Me.Controls.Add(Me.DataFine)
        Me.Controls.Add(Me.DataInizio0)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.Label21)
        Me.Name = "PreparaMastri_AccesCurr"
        Me.Text = "Detail Movements"
    End Sub
End Class
