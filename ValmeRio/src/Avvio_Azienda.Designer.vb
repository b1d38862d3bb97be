<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Avvio_Azienda
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents DataAzienda As System.Windows.Forms.ComboBox = New System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(Avvio_Azienda))
        ToolTip1 = New ToolTip(components)
        DataAzienda = new ComboBox
        Label1 = New Label()
        CmdClose = New Button()
        SuspendLayout()
        ' 
        ' DataAzienda
        ' 
        DataAzienda.FormattingEnabled = true
        DataAzienda.Location = New Point(104, 31)
        DataAzienda.Margin = New Padding(4)
        DataAzienda.Name = "DataAzienda"
        DataAzienda.Size = New Size(321, 21)
        DataAzienda.TabIndex = 3
        ' 
        ' Label1
        ' 
        Label1.BackColor = SystemColors.Control
        Label1.Cursor = Cursors.Default
        Label1.ForeColor = Color.FromArgb(CByte(0), CByte(0), CByte(128))
        Label1.Location = New Point(21, 31)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.RightToLeft = RightToLeft.No
        Label1.Size = New Size(129, 21)
        Label1.TabIndex = 2
        Label1.Text = "DataBase"
        ' 
        ' CmdClose
        ' 
        CmdClose.BackColor = SystemColors.Control
        CmdClose.Cursor = Cursors.Default
        CmdClose.ForeColor = SystemColors.ControlText
        CmdClose.Image = CType(resources.GetObject("CmdClose.Image"), Image)
        CmdClose.Location = New Point(177, 82)
        CmdClose.Margin = New Padding(4)
        CmdClose.Name = "CmdClose"
        CmdClose.RightToLeft = RightToLeft.No
        CmdClose.Size = New Size(248, 70)
        CmdClose.TabIndex = 1
        CmdClose.TextAlign = ContentAlignment.BottomCenter
        CmdClose.UseVisualStyleBackColor = False
        ' 
        ' Avvio_Azienda
        ' 
        BackColor = SystemColors.Control
        ClientSize = New Size(446, 182)
        Controls.Add(CmdClose)
        Controls.Add(DataAzienda)
        Controls.Add(Label1)
        Cursor = Cursors.Default
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        KeyPreview = True
        Location = New Point(73, 19)
        Margin = New Padding(4)
        MaximizeBox = False
        MinimizeBox = False
        Name = "Avvio_Azienda"
        RightToLeft = RightToLeft.No
        StartPosition = FormStartPosition.CenterScreen
        Text = "Company Management"
        ResumeLayout(False)
    End Sub
    Public WithEvents CmdClose As System.Windows.Forms.Button
End Class
