Partial Class Project
    Inherits System.Windows.Forms.Form

    Public WithEvents QuotaVal As System.Windows.Forms.TextBox
    Public WithEvents GiorniFR As System.Windows.Forms.TextBox
    Public WithEvents QuotaTerzi As System.Windows.Forms.TextBox
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents Giorni As System.Windows.Forms.TextBox
    Public WithEvents QuotaOng As System.Windows.Forms.TextBox
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents tipo As System.Windows.Forms.TextBox
    Public WithEvents Number As System.Windows.Forms.TextBox
    Public WithEvents Description As System.Windows.Forms.TextBox
    Public WithEvents Iddatestart As System.Windows.Forms.TextBox
    Public WithEvents Iddateend As System.Windows.Forms.TextBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents Text2 As System.Windows.Forms.TextBox
    Public WithEvents IdDateProroga As System.Windows.Forms.TextBox
    Public WithEvents Titolobreve As System.Windows.Forms.TextBox
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
    Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
    Public WithEvents DataComboStato As System.Windows.Forms.ComboBox
    Public WithEvents DcFinanziatore As System.Windows.Forms.ComboBox
    Public WithEvents DcAreaBil As System.Windows.Forms.ComboBox
    Public WithEvents DCProgetto As System.Windows.Forms.ComboBox
    Public WithEvents AxDataCombo1 As System.Windows.Forms.ComboBox
    Public WithEvents Label33 As System.Windows.Forms.Label
    Public WithEvents Label32 As System.Windows.Forms.Label
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label30 As System.Windows.Forms.Label
    Public WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Data0 As System.Windows.Forms.TextBox

    ''' <summary>The controls the form's code uses, laid out plainly (written from the code: no designer of this form survives).</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New ToolTip(Me.components)
        Me.Label11 = New Label() With {.Name = "Label11", .Location = New Point(316, 188), .Size = New Size(150, 24)}
        Me.Command13 = New Button() With {.Name = "Command13", .Location = New Point(380, 466), .Size = New Size(120, 28)}
        Me.Command1 = New Button() With {.Name = "Command1", .Location = New Point(8, 466), .Size = New Size(120, 28), .Text = "Salva"}
        Me.DataCombo2 = New ComboBox() With {.Name = "DataCombo2", .Location = New Point(162, 404), .Size = New Size(150, 24)}
        Me.DataGrid1 = New DataGridView() With {.Name = "DataGrid1", .Location = New Point(8, 550), .Size = New Size(488, 260)}
        Me.Label34 = New Label() With {.Name = "Label34", .Location = New Point(8, 404), .Size = New Size(150, 24)}
        Me.Label21 = New Label() With {.Name = "Label21", .Location = New Point(8, 8), .Size = New Size(984, 24)}
        Me.MesiExtra = New TextBox() With {.Name = "MesiExtra", .Location = New Point(316, 434), .Size = New Size(150, 24)}
        Me.Label9 = New Label() With {.Name = "Label9", .Location = New Point(316, 128), .Size = New Size(150, 24)}
        Me.CheckBox1 = New CheckBox() With {.Name = "CheckBox1", .Location = New Point(470, 308), .Size = New Size(150, 24)}
        Me.Label10 = New Label() With {.Name = "Label10", .Location = New Point(316, 308), .Size = New Size(150, 24)}
        Me.DataGrid3 = New DataGridView() With {.Name = "DataGrid3", .Location = New Point(504, 550), .Size = New Size(488, 260)}
        Me.CheckBox2 = New CheckBox() With {.Name = "CheckBox2", .Location = New Point(316, 404), .Size = New Size(150, 24)}
        Me.Label16 = New Label() With {.Name = "Label16", .Location = New Point(162, 434), .Size = New Size(150, 24)}
        Me.CheckBox3 = New CheckBox() With {.Name = "CheckBox3", .Location = New Point(778, 218), .Size = New Size(150, 24)}
        Me.Label28 = New Label() With {.Name = "Label28", .Location = New Point(624, 218), .Size = New Size(150, 24)}
        Me.CheckBox4 = New CheckBox() With {.Name = "CheckBox4", .Location = New Point(470, 218), .Size = New Size(150, 24)}
        Me.Label35 = New Label() With {.Name = "Label35", .Location = New Point(316, 218), .Size = New Size(150, 24)}
        Me.DcQuale = New ComboBox() With {.Name = "DcQuale", .Location = New Point(162, 128), .Size = New Size(150, 24)}
        Me.Label57 = New Label() With {.Name = "Label57", .Location = New Point(8, 128), .Size = New Size(150, 24)}
        Me.QuotaVal = New TextBox() With {.Name = "QuotaVal", .Location = New Point(778, 248), .Size = New Size(150, 24)}
        Me.GiorniFR = New TextBox() With {.Name = "GiorniFR", .Location = New Point(162, 218), .Size = New Size(150, 24)}
        Me.QuotaTerzi = New TextBox() With {.Name = "QuotaTerzi", .Location = New Point(470, 248), .Size = New Size(150, 24)}
        Me.Check2 = New CheckBox() With {.Name = "Check2", .Location = New Point(778, 308), .Size = New Size(150, 24)}
        Me.Giorni = New TextBox() With {.Name = "Giorni", .Location = New Point(778, 188), .Size = New Size(150, 24)}
        Me.QuotaOng = New TextBox() With {.Name = "QuotaOng", .Location = New Point(162, 248), .Size = New Size(150, 24)}
        Me.Check1 = New CheckBox() With {.Name = "Check1", .Location = New Point(162, 308), .Size = New Size(150, 24)}
        Me.tipo = New TextBox() With {.Name = "tipo", .Location = New Point(470, 68), .Size = New Size(150, 24)}
        Me.Number = New TextBox() With {.Name = "Number", .Location = New Point(162, 38), .Size = New Size(150, 24)}
        Me.Description = New TextBox() With {.Name = "Description", .Location = New Point(470, 38), .Size = New Size(150, 24)}
        Me.Iddatestart = New TextBox() With {.Name = "Iddatestart", .Location = New Point(162, 158), .Size = New Size(150, 24)}
        Me.Iddateend = New TextBox() With {.Name = "Iddateend", .Location = New Point(470, 158), .Size = New Size(150, 24)}
        Me.Text1 = New TextBox() With {.Name = "Text1", .Location = New Point(470, 434), .Size = New Size(150, 24)}
        Me.Text2 = New TextBox() With {.Name = "Text2", .Location = New Point(624, 434), .Size = New Size(150, 24)}
        Me.IdDateProroga = New TextBox() With {.Name = "IdDateProroga", .Location = New Point(778, 158), .Size = New Size(150, 24)}
        Me.Titolobreve = New TextBox() With {.Name = "Titolobreve", .Location = New Point(778, 38), .Size = New Size(150, 24)}
        Me.Command2 = New Button() With {.Name = "Command2", .Location = New Point(132, 466), .Size = New Size(120, 28)}
        Me.DataCombo1 = New ComboBox() With {.Name = "DataCombo1", .Location = New Point(162, 98), .Size = New Size(150, 24)}
        Me.DataCombo3 = New ComboBox() With {.Name = "DataCombo3", .Location = New Point(778, 98), .Size = New Size(150, 24)}
        Me.DataComboStato = New ComboBox() With {.Name = "DataComboStato", .Location = New Point(470, 98), .Size = New Size(150, 24)}
        Me.DcFinanziatore = New ComboBox() With {.Name = "DcFinanziatore", .Location = New Point(162, 68), .Size = New Size(150, 24)}
        Me.DcAreaBil = New ComboBox() With {.Name = "DcAreaBil", .Location = New Point(778, 68), .Size = New Size(150, 24)}
        Me.DCProgetto = New ComboBox() With {.Name = "DCProgetto", .Location = New Point(778, 128), .Size = New Size(150, 24)}
        Me.AxDataCombo1 = New ComboBox() With {.Name = "AxDataCombo1", .Location = New Point(470, 128), .Size = New Size(150, 24)}
        Me.Label33 = New Label() With {.Name = "Label33", .Location = New Point(316, 278), .Size = New Size(150, 24)}
        Me.Label32 = New Label() With {.Name = "Label32", .Location = New Point(8, 278), .Size = New Size(150, 24)}
        Me.Label31 = New Label() With {.Name = "Label31", .Location = New Point(624, 278), .Size = New Size(150, 24)}
        Me.Label26 = New Label() With {.Name = "Label26", .Location = New Point(624, 68), .Size = New Size(150, 24)}
        Me.Label6 = New Label() With {.Name = "Label6", .Location = New Point(8, 188), .Size = New Size(150, 24)}
        Me.Label20 = New Label() With {.Name = "Label20", .Location = New Point(316, 248), .Size = New Size(150, 24)}
        Me.Label30 = New Label() With {.Name = "Label30", .Location = New Point(8, 218), .Size = New Size(150, 24)}
        Me.Label29 = New Label() With {.Name = "Label29", .Location = New Point(624, 128), .Size = New Size(150, 24)}
        Me.Label27 = New Label() With {.Name = "Label27", .Location = New Point(624, 248), .Size = New Size(150, 24)}
        Me.Label25 = New Label() With {.Name = "Label25", .Location = New Point(316, 98), .Size = New Size(150, 24)}
        Me.Label24 = New Label() With {.Name = "Label24", .Location = New Point(624, 98), .Size = New Size(150, 24)}
        Me.Label23 = New Label() With {.Name = "Label23", .Location = New Point(624, 308), .Size = New Size(150, 24)}
        Me.Label22 = New Label() With {.Name = "Label22", .Location = New Point(624, 188), .Size = New Size(150, 24)}
        Me.Label19 = New Label() With {.Name = "Label19", .Location = New Point(8, 248), .Size = New Size(150, 24)}
        Me.Label18 = New Label() With {.Name = "Label18", .Location = New Point(8, 308), .Size = New Size(150, 24)}
        Me.Label7 = New Label() With {.Name = "Label7", .Location = New Point(8, 338), .Size = New Size(150, 24)}
        Me.Label5 = New Label() With {.Name = "Label5", .Location = New Point(316, 158), .Size = New Size(150, 24)}
        Me.Label4 = New Label() With {.Name = "Label4", .Location = New Point(8, 158), .Size = New Size(150, 24)}
        Me.Label3 = New Label() With {.Name = "Label3", .Location = New Point(316, 38), .Size = New Size(150, 24)}
        Me.Label2 = New Label() With {.Name = "Label2", .Location = New Point(8, 38), .Size = New Size(150, 24)}
        Me.Label1 = New Label() With {.Name = "Label1", .Location = New Point(316, 68), .Size = New Size(150, 24)}
        Me.Label8 = New Label() With {.Name = "Label8", .Location = New Point(470, 338), .Size = New Size(150, 24)}
        Me.Label12 = New Label() With {.Name = "Label12", .Location = New Point(8, 98), .Size = New Size(150, 24)}
        Me.Label13 = New Label() With {.Name = "Label13", .Location = New Point(8, 434), .Size = New Size(150, 24)}
        Me.Label14 = New Label() With {.Name = "Label14", .Location = New Point(8, 68), .Size = New Size(150, 24)}
        Me.Label15 = New Label() With {.Name = "Label15", .Location = New Point(624, 38), .Size = New Size(150, 24)}
        Me.Label17 = New Label() With {.Name = "Label17", .Location = New Point(624, 158), .Size = New Size(150, 24)}
        Me.Frame1 = New GroupBox() With {.Name = "Frame1", .Location = New Point(8, 502), .Size = New Size(984, 40)}
        Me.Data0 = New TextBox() With {.Name = "Data0", .Location = New Point(470, 188), .Size = New Size(150, 24)}
        Me.Command3 = New Button() With {.Name = "Command3", .Location = New Point(256, 466), .Size = New Size(120, 28)}
        Me.QuotaDonor = New TextBox() With {.Name = "QuotaDonor", .Location = New Point(470, 278), .Size = New Size(150, 24)}
        Me.QuoteTotali = New TextBox() With {.Name = "QuoteTotali", .Location = New Point(162, 278), .Size = New Size(150, 24)}
        Me.Check3 = New CheckBox() With {.Name = "Check3", .Location = New Point(778, 278), .Size = New Size(150, 24)}
        Me.Report = New TextBox() With {.Name = "Report", .Location = New Point(162, 188), .Size = New Size(150, 24)}
        Me.kindofproject = New RichTextBox() With {.Name = "kindofproject", .Location = New Point(624, 338), .Size = New Size(304, 60)}
        Me.ProjectLocation = New RichTextBox() With {.Name = "ProjectLocation", .Location = New Point(162, 338), .Size = New Size(304, 60)}
        Me.ClientSize = New Size(1000, 822)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Command13)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.DataCombo2)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.MesiExtra)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.DataGrid3)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.CheckBox4)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.DcQuale)
        Me.Controls.Add(Me.Label57)
        Me.Controls.Add(Me.QuotaVal)
        Me.Controls.Add(Me.GiorniFR)
        Me.Controls.Add(Me.QuotaTerzi)
        Me.Controls.Add(Me.Check2)
        Me.Controls.Add(Me.Giorni)
        Me.Controls.Add(Me.QuotaOng)
        Me.Controls.Add(Me.Check1)
        Me.Controls.Add(Me.tipo)
        Me.Controls.Add(Me.Number)
        Me.Controls.Add(Me.Description)
        Me.Controls.Add(Me.Iddatestart)
        Me.Controls.Add(Me.Iddateend)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.Text2)
        Me.Controls.Add(Me.IdDateProroga)
        Me.Controls.Add(Me.Titolobreve)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.DataCombo1)
        Me.Controls.Add(Me.DataCombo3)
        Me.Controls.Add(Me.DataComboStato)
        Me.Controls.Add(Me.DcFinanziatore)
        Me.Controls.Add(Me.DcAreaBil)
        Me.Controls.Add(Me.DCProgetto)
        Me.Controls.Add(Me.AxDataCombo1)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Data0)
        Me.Controls.Add(Me.Command3)
        Me.Controls.Add(Me.QuotaDonor)
        Me.Controls.Add(Me.QuoteTotali)
        Me.Controls.Add(Me.Check3)
        Me.Controls.Add(Me.Report)
        Me.Controls.Add(Me.kindofproject)
        Me.Controls.Add(Me.ProjectLocation)
        Me.Name = "Project"
        Me.Text = "Project"
    End Sub
End Class
