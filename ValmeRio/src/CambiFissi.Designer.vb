<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CambiFissi
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'The controls that CambiReportApplica, CambiApplicaEsercizioAperto and
    'TraduciFormDataGrid_CambiFissi read and set on this form.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DataInizio = New System.Windows.Forms.TextBox()
        Me.DataFine = New System.Windows.Forms.TextBox()
        Me.Option50 = New System.Windows.Forms.RadioButton()
        Me.Option51 = New System.Windows.Forms.RadioButton()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataInizio
        '
        Me.DataInizio.Location = New System.Drawing.Point(12, 12)
        Me.DataInizio.Name = "DataInizio"
        Me.DataInizio.Size = New System.Drawing.Size(100, 20)
        Me.DataInizio.TabIndex = 0
        '
        'DataFine
        '
        Me.DataFine.Location = New System.Drawing.Point(118, 12)
        Me.DataFine.Name = "DataFine"
        Me.DataFine.Size = New System.Drawing.Size(100, 20)
        Me.DataFine.TabIndex = 1
        '
        'Option50
        '
        Me.Option50.Location = New System.Drawing.Point(224, 12)
        Me.Option50.Name = "Option50"
        Me.Option50.Size = New System.Drawing.Size(130, 20)
        Me.Option50.Text = "Option50"
        Me.Option50.TabIndex = 2
        '
        'Option51
        '
        Me.Option51.Location = New System.Drawing.Point(360, 12)
        Me.Option51.Name = "Option51"
        Me.Option51.Size = New System.Drawing.Size(130, 20)
        Me.Option51.Text = "Option51"
        Me.Option51.TabIndex = 3
        '
        'Check2
        '
        Me.Check2.Location = New System.Drawing.Point(12, 40)
        Me.Check2.Name = "Check2"
        Me.Check2.Size = New System.Drawing.Size(130, 20)
        Me.Check2.Text = "Check2"
        Me.Check2.TabIndex = 4
        '
        'DataGrid1
        '
        Me.DataGrid1.Location = New System.Drawing.Point(12, 68)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.Size = New System.Drawing.Size(640, 300)
        Me.DataGrid1.TabIndex = 5
        Me.DataGrid1.AllowUserToAddRows = False
        '
        'CambiFissi
        '
        Me.ClientSize = New System.Drawing.Size(664, 380)
        Me.Controls.Add(Me.DataInizio)
        Me.Controls.Add(Me.DataFine)
        Me.Controls.Add(Me.Option50)
        Me.Controls.Add(Me.Option51)
        Me.Controls.Add(Me.Check2)
        Me.Controls.Add(Me.DataGrid1)
        Me.Name = "CambiFissi"
        Me.Text = "Fixed Exchange Rates"
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Public WithEvents DataInizio As System.Windows.Forms.TextBox
    Public WithEvents DataFine As System.Windows.Forms.TextBox
    Public WithEvents Option50 As System.Windows.Forms.RadioButton
    Public WithEvents Option51 As System.Windows.Forms.RadioButton
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
End Class
