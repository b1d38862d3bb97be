<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Gestione_budgetAICS
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		InitializeComponent()
    End Sub
    'Form fa l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
	'Richiesto da Progettazione Windows Form
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
	'Può essere modificata in Progettazione Windows Form.  
	'Non modificarla mai nell'Editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Gestione_budgetAICS))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.BudgetVT = New System.Windows.Forms.TextBox()
        Me.BudgetOT = New System.Windows.Forms.TextBox()
        Me.BudgetTT = New System.Windows.Forms.TextBox()
        Me.NrRes = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.AllowUserToOrderColumns = True
        Me.DataGrid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGrid1.Location = New System.Drawing.Point(3, 97)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.RowHeadersWidth = 31
        Me.DataGrid1.RowTemplate.Height = 18
        Me.DataGrid1.Size = New System.Drawing.Size(1342, 512)
        Me.DataGrid1.TabIndex = 4
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-43, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1434, 29)
        Me.Label21.TabIndex = 6
        Me.Label21.Text = "Budget AICS By Expted Result"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(1244, 41)
        Me.Command4.Margin = New System.Windows.Forms.Padding(4)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(101, 49)
        Me.Command4.TabIndex = 8
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(205, 55)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(166, 15)
        Me.Label3.TabIndex = 61
        Me.Label3.Text = "Total budget"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(205, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(166, 15)
        Me.Label2.TabIndex = 104
        Me.Label2.Text = "Budget Details per act."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(205, 75)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(166, 15)
        Me.Label4.TabIndex = 105
        Me.Label4.Text = "Difference"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
        Me.Command8.Location = New System.Drawing.Point(1136, 41)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(101, 49)
        Me.Command8.TabIndex = 185
        Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command8.UseVisualStyleBackColor = False
        '
        'BudgetVT
        '
        Me.BudgetVT.AcceptsReturn = True
        Me.BudgetVT.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BudgetVT.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BudgetVT.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BudgetVT.Location = New System.Drawing.Point(377, 32)
        Me.BudgetVT.MaxLength = 0
        Me.BudgetVT.Name = "BudgetVT"
        Me.BudgetVT.ReadOnly = True
        Me.BudgetVT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BudgetVT.Size = New System.Drawing.Size(104, 20)
        Me.BudgetVT.TabIndex = 90
        Me.BudgetVT.TabStop = False
        Me.BudgetVT.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BudgetOT
        '
        Me.BudgetOT.AcceptsReturn = True
        Me.BudgetOT.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BudgetOT.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BudgetOT.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BudgetOT.Location = New System.Drawing.Point(377, 52)
        Me.BudgetOT.MaxLength = 0
        Me.BudgetOT.Name = "BudgetOT"
        Me.BudgetOT.ReadOnly = True
        Me.BudgetOT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BudgetOT.Size = New System.Drawing.Size(104, 20)
        Me.BudgetOT.TabIndex = 103
        Me.BudgetOT.TabStop = False
        Me.BudgetOT.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BudgetTT
        '
        Me.BudgetTT.AcceptsReturn = True
        Me.BudgetTT.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BudgetTT.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BudgetTT.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BudgetTT.Location = New System.Drawing.Point(377, 72)
        Me.BudgetTT.MaxLength = 0
        Me.BudgetTT.Name = "BudgetTT"
        Me.BudgetTT.ReadOnly = True
        Me.BudgetTT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BudgetTT.Size = New System.Drawing.Size(104, 20)
        Me.BudgetTT.TabIndex = 103
        Me.BudgetTT.TabStop = False
        Me.BudgetTT.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'NrRes
        '
        Me.NrRes.AcceptsReturn = True
        Me.NrRes.BackColor = System.Drawing.Color.White
        Me.NrRes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NrRes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NrRes.Location = New System.Drawing.Point(148, 47)
        Me.NrRes.MaxLength = 0
        Me.NrRes.Name = "NrRes"
        Me.NrRes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NrRes.Size = New System.Drawing.Size(41, 20)
        Me.NrRes.TabIndex = 186
        Me.NrRes.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(3, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(139, 17)
        Me.Label1.TabIndex = 187
        Me.Label1.Text = "Nr. Expected results"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Gestione_budgetAICS
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1348, 612)
        Me.Controls.Add(Me.NrRes)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Command8)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.BudgetTT)
        Me.Controls.Add(Me.BudgetOT)
        Me.Controls.Add(Me.BudgetVT)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.DataGrid1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(74, 23)
        Me.Name = "Gestione_budgetAICS"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

        Call Globali.InitializeDataGridView(DataGrid1)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Command8 As System.Windows.Forms.Button
    Public WithEvents BudgetVT As System.Windows.Forms.TextBox
    Public WithEvents BudgetOT As System.Windows.Forms.TextBox
    Public WithEvents BudgetTT As System.Windows.Forms.TextBox
    Public WithEvents NrRes As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
#End Region
End Class
