<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreparabilancioMSC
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

    'The progress bar that the trial-balance routines of StampeBilanci1_14 set on this form.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 12)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(460, 16)
        Me.ProgressBar1.TabIndex = 0
        Me.ProgressBar1.Visible = False
        '
        'PreparabilancioMSC
        '
        Me.ClientSize = New System.Drawing.Size(484, 40)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Name = "PreparabilancioMSC"
        Me.Text = "Trial Balance - Chart of Accounts"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
End Class
