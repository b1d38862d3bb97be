Partial Class ChiusuraPatrimonialiC
    Inherits System.Windows.Forms.Form

    Public WithEvents DCSede As ComboBox
    Public WithEvents Label8 As Label
    Public WithEvents Label6 As Label
    Public WithEvents Label18 As Label
    Public WithEvents Label5 As Label
    Public WithEvents Label4 As Label
    Public WithEvents Label3 As Label
    Public WithEvents Label2 As Label
    Public WithEvents Label1 As Label
    Public WithEvents Label7 As Label
    Public WithEvents Label9 As Label
    Public WithEvents Label10 As Label
    Public WithEvents Label21 As Label

    ' InitializeComponent: the controls its code uses, laid out in rows.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.DCSede = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Command24 = New System.Windows.Forms.Button()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Nr_Record = New System.Windows.Forms.TextBox()
        Me.saldoProgetti = New System.Windows.Forms.TextBox()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.Command6 = New System.Windows.Forms.Button()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.SaldoOng = New System.Windows.Forms.TextBox()
        Me.Descrizione = New System.Windows.Forms.TextBox()
        Me.DataReg = New System.Windows.Forms.TextBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Data = New System.Windows.Forms.TextBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog()
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog()
        Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog()
        Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.DataGrid2 = New System.Windows.Forms.DataGridView()
        Me.DcProgettoL = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        Me.DCSede.Name = "DCSede"
        Me.DCSede.SetBounds(168, 10, 200, 21)
        Me.Controls.Add(Me.DCSede)
        Me.Label8.Name = "Label8"
        Me.Label8.SetBounds(376, 10, 150, 20)
        Me.Controls.Add(Me.Label8)
        Me.Label6.Name = "Label6"
        Me.Label6.SetBounds(10, 10, 150, 20)
        Me.Controls.Add(Me.Label6)
        Me.Label18.Name = "Label18"
        Me.Label18.SetBounds(534, 10, 150, 20)
        Me.Controls.Add(Me.Label18)
        Me.Label5.Name = "Label5"
        Me.Label5.SetBounds(692, 10, 150, 20)
        Me.Controls.Add(Me.Label5)
        Me.Label4.Name = "Label4"
        Me.Label4.SetBounds(10, 37, 150, 20)
        Me.Controls.Add(Me.Label4)
        Me.Label3.Name = "Label3"
        Me.Label3.SetBounds(168, 145, 150, 20)
        Me.Controls.Add(Me.Label3)
        Me.Label2.Name = "Label2"
        Me.Label2.SetBounds(454, 145, 150, 20)
        Me.Controls.Add(Me.Label2)
        Me.Label1.Name = "Label1"
        Me.Label1.SetBounds(10, 181, 150, 20)
        Me.Controls.Add(Me.Label1)
        Me.Label7.Name = "Label7"
        Me.Label7.SetBounds(454, 181, 150, 20)
        Me.Controls.Add(Me.Label7)
        Me.Label9.Name = "Label9"
        Me.Label9.SetBounds(484, 73, 150, 20)
        Me.Controls.Add(Me.Label9)
        Me.Label10.Name = "Label10"
        Me.Label10.SetBounds(10, 109, 150, 20)
        Me.Controls.Add(Me.Label10)
        Me.Label21.Name = "Label21"
        Me.Label21.SetBounds(168, 37, 150, 20)
        Me.Controls.Add(Me.Label21)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.SetBounds(326, 37, 200, 21)
        Me.Controls.Add(Me.ComboLingua)
        Me.Check2.Name = "Check2"
        Me.Check2.SetBounds(534, 37, 180, 20)
        Me.Check2.Text = "Check2"
        Me.Controls.Add(Me.Check2)
        Me.Command24.Name = "Command24"
        Me.Command24.SetBounds(722, 37, 150, 30)
        Me.Command24.Text = "Command24"
        Me.Controls.Add(Me.Command24)
        Me.Command7.Name = "Command7"
        Me.Command7.SetBounds(10, 73, 150, 30)
        Me.Command7.Text = "Command7"
        Me.Controls.Add(Me.Command7)
        Me.Command2.Name = "Command2"
        Me.Command2.SetBounds(168, 73, 150, 30)
        Me.Command2.Text = "Command2"
        Me.Controls.Add(Me.Command2)
        Me.Command1.Name = "Command1"
        Me.Command1.SetBounds(326, 73, 150, 30)
        Me.Command1.Text = "Command1"
        Me.Controls.Add(Me.Command1)
        Me.Nr_Record.Name = "Nr_Record"
        Me.Nr_Record.SetBounds(642, 73, 120, 20)
        Me.Controls.Add(Me.Nr_Record)
        Me.saldoProgetti.Name = "saldoProgetti"
        Me.saldoProgetti.SetBounds(168, 109, 120, 20)
        Me.Controls.Add(Me.saldoProgetti)
        Me.Check1.Name = "Check1"
        Me.Check1.SetBounds(296, 109, 180, 20)
        Me.Check1.Text = "Check1"
        Me.Controls.Add(Me.Check1)
        Me.Command8.Name = "Command8"
        Me.Command8.SetBounds(484, 109, 150, 30)
        Me.Command8.Text = "Command8"
        Me.Controls.Add(Me.Command8)
        Me.Command6.Name = "Command6"
        Me.Command6.SetBounds(642, 109, 150, 30)
        Me.Command6.Text = "Command6"
        Me.Controls.Add(Me.Command6)
        Me.Command5.Name = "Command5"
        Me.Command5.SetBounds(800, 109, 150, 30)
        Me.Command5.Text = "Command5"
        Me.Controls.Add(Me.Command5)
        Me.Command3.Name = "Command3"
        Me.Command3.SetBounds(10, 145, 150, 30)
        Me.Command3.Text = "Command3"
        Me.Controls.Add(Me.Command3)
        Me.SaldoOng.Name = "SaldoOng"
        Me.SaldoOng.SetBounds(326, 145, 120, 20)
        Me.Controls.Add(Me.SaldoOng)
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.SetBounds(612, 145, 120, 20)
        Me.Controls.Add(Me.Descrizione)
        Me.DataReg.Name = "DataReg"
        Me.DataReg.SetBounds(168, 181, 120, 20)
        Me.Controls.Add(Me.DataReg)
        Me.Command4.Name = "Command4"
        Me.Command4.SetBounds(296, 181, 150, 30)
        Me.Command4.Text = "Command4"
        Me.Controls.Add(Me.Command4)
        Me.Data.Name = "Data"
        Me.Data.SetBounds(612, 181, 120, 20)
        Me.Controls.Add(Me.Data)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.SetBounds(10, 244, 980, 16)
        Me.Controls.Add(Me.ProgressBar1)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.SetBounds(740, 181, 200, 21)
        Me.Controls.Add(Me.DataCombo2)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.SetBounds(10, 266, 980, 200)
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.ReadOnly = True
        Me.Controls.Add(Me.DataGrid1)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.SetBounds(10, 472, 980, 200)
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.ReadOnly = True
        Me.Controls.Add(Me.DataGrid2)
        Me.DcProgettoL.Name = "DcProgettoL"
        Me.DcProgettoL.SetBounds(10, 217, 200, 21)
        Me.Controls.Add(Me.DcProgettoL)
        Me.ClientSize = New System.Drawing.Size(1005, 687)
        Me.Name = "ChiusuraPatrimonialiC"
        Me.Text = "ChiusuraPatrimonialiC"
        Me.ResumeLayout(False)
    End Sub
End Class
