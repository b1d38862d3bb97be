<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Cambi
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

    'The controls that the exchange-rate routines (GestionecambiProgetto, GestionecambiSede) and
    'TraduciFormDataGrid_cambi read and set on this form.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGrid1
        '
        Me.DataGrid1.Location = New System.Drawing.Point(12, 12)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.Size = New System.Drawing.Size(640, 300)
        Me.DataGrid1.TabIndex = 0
        Me.DataGrid1.AllowUserToAddRows = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 320)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(640, 16)
        Me.ProgressBar1.TabIndex = 1
        '
        'Cambi
        '
        Me.ClientSize = New System.Drawing.Size(664, 348)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Name = "Cambi"
        Me.Text = "Exchange Weighted Average"
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
End Class
