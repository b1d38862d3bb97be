<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintDG
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintDG))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.Titolo = New System.Windows.Forms.Label()
        Me.DGridPrint = New System.Windows.Forms.DataGridView()
        CType(Me.DGridPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(109, 49)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(201, 29)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Stampa in corso"
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'Titolo
        '
        Me.Titolo.AutoSize = True
        Me.Titolo.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Titolo.ForeColor = System.Drawing.Color.Navy
        Me.Titolo.Location = New System.Drawing.Point(192, 88)
        Me.Titolo.Name = "Titolo"
        Me.Titolo.Size = New System.Drawing.Size(34, 29)
        Me.Titolo.TabIndex = 1
        Me.Titolo.Text = "..."
        '
        'DGridPrint
        '
        Me.DGridPrint.AllowUserToAddRows = False
        Me.DGridPrint.AllowUserToDeleteRows = False
        Me.DGridPrint.AllowUserToOrderColumns = True
        Me.DGridPrint.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DGridPrint.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DGridPrint.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DGridPrint.Location = New System.Drawing.Point(13, 112)
        Me.DGridPrint.Margin = New System.Windows.Forms.Padding(4)
        Me.DGridPrint.Name = "DGridPrint"
        Me.DGridPrint.ReadOnly = True
        Me.DGridPrint.RowHeadersWidth = 20
        Me.DGridPrint.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.SystemColors.Info
        Me.DGridPrint.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DGridPrint.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.RoyalBlue
        Me.DGridPrint.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DGridPrint.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGridPrint.RowTemplate.Height = 18
        Me.DGridPrint.RowTemplate.ReadOnly = True
        Me.DGridPrint.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGridPrint.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGridPrint.ShowCellErrors = False
        Me.DGridPrint.ShowEditingIcon = False
        Me.DGridPrint.ShowRowErrors = False
        Me.DGridPrint.Size = New System.Drawing.Size(162, 50)
        Me.DGridPrint.StandardTab = True
        Me.DGridPrint.TabIndex = 68
        Me.DGridPrint.TabStop = False
        Me.DGridPrint.VirtualMode = True
        Me.DGridPrint.Visible = False
        '
        'PrintDG
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(419, 166)
        Me.Controls.Add(Me.DGridPrint)
        Me.Controls.Add(Me.Titolo)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "PrintDG"
        Me.Text = "Print"
        CType(Me.DGridPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents PrintPreviewDialog1 As PrintPreviewDialog
    Friend WithEvents PageSetupDialog1 As PageSetupDialog
    Friend WithEvents PrintDialog1 As PrintDialog
    Friend WithEvents PrintDocument1 As Printing.PrintDocument
    Friend WithEvents Titolo As Label
    Public WithEvents DGridPrint As DataGridView
End Class
