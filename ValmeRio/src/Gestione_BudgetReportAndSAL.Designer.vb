<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Gestione_BudgetReportAndSAL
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

    'The controls that the budget, SAL and exchange-rate routines read and set on this form.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DataInizio = New System.Windows.Forms.TextBox()
        Me.DataFine = New System.Windows.Forms.TextBox()
        Me.Revisions = New System.Windows.Forms.TextBox()
        Me.Option50 = New System.Windows.Forms.RadioButton()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar3 = New System.Windows.Forms.ProgressBar()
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
        'Revisions
        '
        Me.Revisions.Location = New System.Drawing.Point(224, 12)
        Me.Revisions.Name = "Revisions"
        Me.Revisions.Size = New System.Drawing.Size(40, 20)
        Me.Revisions.TabIndex = 2
        '
        'Option50
        '
        Me.Option50.Location = New System.Drawing.Point(270, 12)
        Me.Option50.Name = "Option50"
        Me.Option50.Size = New System.Drawing.Size(100, 20)
        Me.Option50.TabIndex = 3
        Me.Option50.Text = "Option50"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 40)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(358, 16)
        Me.ProgressBar1.Visible = False
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(12, 62)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(358, 16)
        Me.ProgressBar2.Visible = False
        '
        'ProgressBar3
        '
        Me.ProgressBar3.Location = New System.Drawing.Point(12, 84)
        Me.ProgressBar3.Name = "ProgressBar3"
        Me.ProgressBar3.Size = New System.Drawing.Size(358, 16)
        Me.ProgressBar3.Visible = False
        '
        'Gestione_BudgetReportAndSAL
        '
        Me.ClientSize = New System.Drawing.Size(384, 112)
        Me.Controls.Add(Me.DataInizio)
        Me.Controls.Add(Me.DataFine)
        Me.Controls.Add(Me.Revisions)
        Me.Controls.Add(Me.Option50)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.ProgressBar2)
        Me.Controls.Add(Me.ProgressBar3)
        Me.Name = "Gestione_BudgetReportAndSAL"
        Me.Text = "Budget Report and SAL"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Public WithEvents DataInizio As System.Windows.Forms.TextBox
    Public WithEvents DataFine As System.Windows.Forms.TextBox
    Public WithEvents Revisions As System.Windows.Forms.TextBox
    Public WithEvents Option50 As System.Windows.Forms.RadioButton
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Public WithEvents ProgressBar3 As System.Windows.Forms.ProgressBar
End Class
