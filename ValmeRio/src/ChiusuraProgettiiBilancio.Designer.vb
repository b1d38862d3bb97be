Partial Class ChiusuraProgettiiBilancio
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    ' InitializeComponent: the controls its code uses, laid out in rows.
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command8 As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.DataInizio = New System.Windows.Forms.TextBox()
        Me.DataChiusura = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Balance = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Button24 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.DataInizio.Name = "DataInizio"
        Me.DataInizio.SetBounds(168, 10, 120, 20)
        Me.Controls.Add(Me.DataInizio)
        Me.DataChiusura.Name = "DataChiusura"
        Me.DataChiusura.SetBounds(296, 10, 120, 20)
        Me.Controls.Add(Me.DataChiusura)
        Me.Command1.Name = "Command1"
        Me.Command1.SetBounds(424, 10, 150, 30)
        Me.Controls.Add(Me.Command1)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.SetBounds(582, 10, 200, 21)
        Me.Controls.Add(Me.ComboLingua)
        Me.Command3.Name = "Command3"
        Me.Command3.SetBounds(790, 10, 150, 30)
        Me.Controls.Add(Me.Command3)
        Me.Command4.Name = "Command4"
        Me.Command4.SetBounds(10, 46, 150, 30)
        Me.Controls.Add(Me.Command4)
        Me.Balance.Name = "Balance"
        Me.Balance.SetBounds(326, 46, 120, 20)
        Me.Controls.Add(Me.Balance)
        Me.Label2.Name = "Label2"
        Me.Label2.SetBounds(168, 46, 150, 20)
        Me.Controls.Add(Me.Label2)
        Me.Label1.Name = "Label1"
        Me.Label1.SetBounds(10, 10, 150, 20)
        Me.Controls.Add(Me.Label1)
        Me.Label21.Name = "Label21"
        Me.Label21.SetBounds(454, 46, 150, 20)
        Me.Controls.Add(Me.Label21)
        Me.Button24.Name = "Button24"
        Me.Button24.SetBounds(612, 46, 150, 30)
        Me.Controls.Add(Me.Button24)
        Me.Command2.Name = "Command2"
        Me.Command2.SetBounds(770, 46, 150, 30)
        Me.Command2.Text = "Command2"
        Me.Controls.Add(Me.Command2)
        Me.Command8.Name = "Command8"
        Me.Command8.SetBounds(10, 82, 150, 30)
        Me.Command8.Text = "Command8"
        Me.Controls.Add(Me.Command8)
        Me.ClientSize = New System.Drawing.Size(955, 215)
        Me.Name = "ChiusuraProgettiiBilancio"
        Me.Text = "ChiusuraProgettiiBilancio"
        Me.ResumeLayout(False)
    End Sub
End Class
