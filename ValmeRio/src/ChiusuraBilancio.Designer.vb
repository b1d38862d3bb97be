Partial Class ChiusuraBilancio
    Inherits System.Windows.Forms.Form

    ' InitializeComponent: the controls its code uses, laid out in rows, each on its tab page.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Button24 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.DataDefinitiva = New System.Windows.Forms.TextBox()
        Me.DataInizioPeriodo = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.PassiText2 = New System.Windows.Forms.TextBox()
        Me.PassiText1 = New System.Windows.Forms.TextBox()
        Me.Command14 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Contatore = New System.Windows.Forms.TextBox()
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Command15 = New System.Windows.Forms.Button()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Command18 = New System.Windows.Forms.Button()
        Me.Command12 = New System.Windows.Forms.Button()
        Me.Command11 = New System.Windows.Forms.Button()
        Me.Command16 = New System.Windows.Forms.Button()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.Command17 = New System.Windows.Forms.Button()
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        Me.Button24.Name = "Button24"
        Me.Button24.SetBounds(10, 10, 150, 30)
        Me.Controls.Add(Me.Button24)
        Me.Button1.Name = "Button1"
        Me.Button1.SetBounds(168, 10, 150, 30)
        Me.Controls.Add(Me.Button1)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.SetBounds(326, 10, 200, 21)
        Me.Controls.Add(Me.ComboLingua)
        Me.DataDefinitiva.Name = "DataDefinitiva"
        Me.DataDefinitiva.SetBounds(692, 10, 120, 20)
        Me.Controls.Add(Me.DataDefinitiva)
        Me.DataInizioPeriodo.Name = "DataInizioPeriodo"
        Me.DataInizioPeriodo.SetBounds(168, 46, 120, 20)
        Me.Controls.Add(Me.DataInizioPeriodo)
        Me.Label2.Name = "Label2"
        Me.Label2.SetBounds(534, 10, 150, 20)
        Me.Controls.Add(Me.Label2)
        Me.Label1.Name = "Label1"
        Me.Label1.SetBounds(10, 46, 150, 20)
        Me.Controls.Add(Me.Label1)
        Me.Command1.Name = "Command1"
        Me.Command1.SetBounds(10, 10, 150, 30)
        Me.Command1.Text = "Command1"
        Me._SSTab1_TabPage0.Controls.Add(Me.Command1)
        Me.Label7.Name = "Label7"
        Me.Label7.SetBounds(168, 10, 150, 20)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label7)
        Me.Label5.Name = "Label5"
        Me.Label5.SetBounds(326, 10, 150, 20)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label5)
        Me.Label8.Name = "Label8"
        Me.Label8.SetBounds(484, 10, 150, 20)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label8)
        Me.Label6.Name = "Label6"
        Me.Label6.SetBounds(642, 10, 150, 20)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label6)
        Me.Label9.Name = "Label9"
        Me.Label9.SetBounds(800, 10, 150, 20)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label9)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.SetBounds(10, 118, 950, 16)
        Me._SSTab1_TabPage0.Controls.Add(Me.ProgressBar1)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.SetBounds(10, 140, 950, 16)
        Me._SSTab1_TabPage0.Controls.Add(Me.ProgressBar2)
        Me.PassiText2.Name = "PassiText2"
        Me.PassiText2.SetBounds(10, 46, 120, 20)
        Me._SSTab1_TabPage0.Controls.Add(Me.PassiText2)
        Me.PassiText1.Name = "PassiText1"
        Me.PassiText1.SetBounds(138, 46, 120, 20)
        Me._SSTab1_TabPage0.Controls.Add(Me.PassiText1)
        Me.Command14.Name = "Command14"
        Me.Command14.SetBounds(266, 46, 150, 30)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command14)
        Me.Button15.Name = "Button15"
        Me.Button15.SetBounds(424, 46, 150, 30)
        Me._SSTab1_TabPage0.Controls.Add(Me.Button15)
        Me.Button17.Name = "Button17"
        Me.Button17.SetBounds(582, 46, 150, 30)
        Me._SSTab1_TabPage0.Controls.Add(Me.Button17)
        Me.Button14.Name = "Button14"
        Me.Button14.SetBounds(740, 46, 150, 30)
        Me._SSTab1_TabPage0.Controls.Add(Me.Button14)
        Me.Button16.Name = "Button16"
        Me.Button16.SetBounds(10, 82, 150, 30)
        Me._SSTab1_TabPage0.Controls.Add(Me.Button16)
        Me.Contatore.Name = "Contatore"
        Me.Contatore.SetBounds(168, 82, 120, 20)
        Me._SSTab1_TabPage0.Controls.Add(Me.Contatore)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.Command2.Name = "Command2"
        Me.Command2.SetBounds(10, 10, 150, 30)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command2)
        Me.Command3.Name = "Command3"
        Me.Command3.SetBounds(168, 10, 150, 30)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command3)
        Me.Command15.Name = "Command15"
        Me.Command15.SetBounds(326, 10, 150, 30)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command15)
        Me.Command18.Name = "Command18"
        Me.Command18.SetBounds(484, 10, 150, 30)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command18)
        Me.Command12.Name = "Command12"
        Me.Command12.SetBounds(642, 10, 150, 30)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command12)
        Me.Command11.Name = "Command11"
        Me.Command11.SetBounds(800, 10, 150, 30)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command11)
        Me.Command16.Name = "Command16"
        Me.Command16.SetBounds(10, 46, 150, 30)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command16)
        Me.Command17.Name = "Command17"
        Me.Command17.SetBounds(168, 46, 150, 30)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command17)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SetBounds(5, 76, 990, 340)
        Me.Controls.Add(Me.SSTab1)
        Me.Label21.Name = "Label21"
        Me.Label21.SetBounds(296, 46, 150, 20)
        Me.Controls.Add(Me.Label21)
        Me.ClientSize = New System.Drawing.Size(1010, 431)
        Me.Name = "ChiusuraBilancio"
        Me.Text = "ChiusuraBilancio"
        Me.ResumeLayout(False)
    End Sub
End Class
