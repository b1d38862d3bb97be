<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ric_Cespiti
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

    'The grid that TraduciFormDataGrid_ric_Cespiti reads and sets on this form.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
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
        'ric_Cespiti
        '
        Me.ClientSize = New System.Drawing.Size(664, 324)
        Me.Controls.Add(Me.DataGrid1)
        Me.Name = "ric_Cespiti"
        Me.Text = "Fixed Assets"
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
End Class
