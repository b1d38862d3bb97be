Partial Class EsportaInExcel
    Inherits System.Windows.Forms.Form

    Public WithEvents DCSedeAmm As ComboBox

    Public WithEvents DCSedeComp As ComboBox

    Public WithEvents DCSede As ComboBox

    Public WithEvents N_Fine As TextBox

    Public WithEvents N_Inizio As TextBox

    Public WithEvents Label28 As Label

    Public WithEvents Label22 As Label

    Public WithEvents Label25 As Label

    Public WithEvents Label24 As Label

    Public WithEvents Label26 As Label

    Public WithEvents Label15 As Label

    Public WithEvents Label33 As Label

    Public WithEvents Label30 As Label

    Public WithEvents Label20 As Label

    Public WithEvents Label18 As Label

    Public WithEvents Label17 As Label

    Public WithEvents Label1 As Label

    Public WithEvents Label29 As Label

    Public WithEvents DcTipo1 As ComboBox

    Public WithEvents DataContatti As ComboBox

    Public WithEvents DataConti As ComboBox

    Public WithEvents DataBItem As ComboBox

    Public WithEvents DataCombo1 As ComboBox

    Public WithEvents Check5 As CheckBox

    Public WithEvents Option12 As RadioButton

    Public WithEvents Option11 As RadioButton

    Public WithEvents Option10 As RadioButton

    Public WithEvents Check7 As CheckBox

    Public WithEvents Option13 As RadioButton

    Public WithEvents Option14 As RadioButton

    Public WithEvents Check6 As CheckBox

    Public WithEvents Label27 As Label

    Public WithEvents Label23 As Label

    Public WithEvents Label16 As Label

    Public WithEvents Label4 As Label

    Public WithEvents Label19 As Label

    Public WithEvents Label14 As Label

    Public WithEvents Label3 As Label

    Public WithEvents DCValute As ComboBox

    Public WithEvents Check4 As CheckBox

    Public WithEvents Check3 As CheckBox

    Public WithEvents DataInizio As TextBox

    Public WithEvents DataFine As TextBox

    Public WithEvents Check2 As CheckBox

    Public WithEvents Check1 As CheckBox

    Public WithEvents Label41 As Label

    Public WithEvents Label40 As Label

    Public WithEvents Label39 As Label

    Public WithEvents Label38 As Label

    Public WithEvents Label36 As Label

    Public WithEvents Label35 As Label

    Public WithEvents Label34 As Label

    Public WithEvents Label31 As Label

    Public WithEvents Label32 As Label

    Public WithEvents Check17 As CheckBox

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    ' The plainest layout of the controls that the form's code uses: no file held its designer.
    Private Sub InitializeComponent()
        Me.Check16 = New CheckBox() With {.Name = "Check16", .Location = New Point(10, 10), .Size = New Size(150, 17), .Text = "Check16"}
        Me.Check15 = New CheckBox() With {.Name = "Check15", .Location = New Point(260, 10), .Size = New Size(150, 17), .Text = "Check15"}
        Me.Check14 = New CheckBox() With {.Name = "Check14", .Location = New Point(510, 10), .Size = New Size(150, 17), .Text = "Check14"}
        Me.Check12 = New CheckBox() With {.Name = "Check12", .Location = New Point(760, 10), .Size = New Size(150, 17), .Text = "Check12"}
        Me.Check11 = New CheckBox() With {.Name = "Check11", .Location = New Point(1010, 10), .Size = New Size(150, 17), .Text = "Check11"}
        Me.Check10 = New CheckBox() With {.Name = "Check10", .Location = New Point(10, 40), .Size = New Size(150, 17), .Text = "Check10"}
        Me.Check8 = New CheckBox() With {.Name = "Check8", .Location = New Point(260, 40), .Size = New Size(150, 17), .Text = "Check8"}
        Me.Check9 = New CheckBox() With {.Name = "Check9", .Location = New Point(510, 40), .Size = New Size(150, 17), .Text = "Check9"}
        Me.Label21 = New Label() With {.Name = "Label21", .Location = New Point(760, 40), .Size = New Size(150, 17)}
        Me.Command2 = New Button() With {.Name = "Command2", .Location = New Point(1010, 40), .Size = New Size(81, 23), .Text = "Command2"}
        Me.Label6 = New Label() With {.Name = "Label6", .Location = New Point(10, 70), .Size = New Size(150, 17)}
        Me.Label8 = New Label() With {.Name = "Label8", .Location = New Point(260, 70), .Size = New Size(150, 17)}
        Me.Label11 = New Label() With {.Name = "Label11", .Location = New Point(510, 70), .Size = New Size(150, 17)}
        Me.Label10 = New Label() With {.Name = "Label10", .Location = New Point(760, 70), .Size = New Size(150, 17)}
        Me.Label12 = New Label() With {.Name = "Label12", .Location = New Point(1010, 70), .Size = New Size(150, 17)}
        Me.DCSedeAmm = New ComboBox() With {.Name = "DCSedeAmm", .Location = New Point(10, 100), .Size = New Size(220, 21)}
        Me.DCSedeComp = New ComboBox() With {.Name = "DCSedeComp", .Location = New Point(260, 100), .Size = New Size(220, 21)}
        Me.DCSede = New ComboBox() With {.Name = "DCSede", .Location = New Point(510, 100), .Size = New Size(220, 21)}
        Me.N_Fine = New TextBox() With {.Name = "N_Fine", .Location = New Point(760, 100), .Size = New Size(100, 20)}
        Me.N_Inizio = New TextBox() With {.Name = "N_Inizio", .Location = New Point(1010, 100), .Size = New Size(100, 20)}
        Me.Label28 = New Label() With {.Name = "Label28", .Location = New Point(10, 130), .Size = New Size(150, 17)}
        Me.Label22 = New Label() With {.Name = "Label22", .Location = New Point(260, 130), .Size = New Size(150, 17)}
        Me.Label25 = New Label() With {.Name = "Label25", .Location = New Point(510, 130), .Size = New Size(150, 17)}
        Me.Label24 = New Label() With {.Name = "Label24", .Location = New Point(760, 130), .Size = New Size(150, 17)}
        Me.Label26 = New Label() With {.Name = "Label26", .Location = New Point(1010, 130), .Size = New Size(150, 17)}
        Me.Label15 = New Label() With {.Name = "Label15", .Location = New Point(10, 160), .Size = New Size(150, 17)}
        Me.Label33 = New Label() With {.Name = "Label33", .Location = New Point(260, 160), .Size = New Size(150, 17)}
        Me.Label30 = New Label() With {.Name = "Label30", .Location = New Point(510, 160), .Size = New Size(150, 17)}
        Me.Label20 = New Label() With {.Name = "Label20", .Location = New Point(760, 160), .Size = New Size(150, 17)}
        Me.Label18 = New Label() With {.Name = "Label18", .Location = New Point(1010, 160), .Size = New Size(150, 17)}
        Me.Label17 = New Label() With {.Name = "Label17", .Location = New Point(10, 190), .Size = New Size(150, 17)}
        Me.Label1 = New Label() With {.Name = "Label1", .Location = New Point(260, 190), .Size = New Size(150, 17)}
        Me.Label29 = New Label() With {.Name = "Label29", .Location = New Point(510, 190), .Size = New Size(150, 17)}
        Me.DcTipo1 = New ComboBox() With {.Name = "DcTipo1", .Location = New Point(760, 190), .Size = New Size(220, 21)}
        Me.DataContatti = New ComboBox() With {.Name = "DataContatti", .Location = New Point(1010, 190), .Size = New Size(220, 21)}
        Me.DataConti = New ComboBox() With {.Name = "DataConti", .Location = New Point(10, 220), .Size = New Size(220, 21)}
        Me.DataBItem = New ComboBox() With {.Name = "DataBItem", .Location = New Point(260, 220), .Size = New Size(220, 21)}
        Me.DataCombo1 = New ComboBox() With {.Name = "DataCombo1", .Location = New Point(510, 220), .Size = New Size(220, 21)}
        Me.Check5 = New CheckBox() With {.Name = "Check5", .Location = New Point(760, 220), .Size = New Size(150, 17), .Text = "Check5"}
        Me.Option12 = New RadioButton() With {.Name = "Option12", .Location = New Point(1010, 220), .Size = New Size(150, 17), .Text = "Option12"}
        Me.Option11 = New RadioButton() With {.Name = "Option11", .Location = New Point(10, 250), .Size = New Size(150, 17), .Text = "Option11"}
        Me.Option10 = New RadioButton() With {.Name = "Option10", .Location = New Point(260, 250), .Size = New Size(150, 17), .Text = "Option10"}
        Me.Check7 = New CheckBox() With {.Name = "Check7", .Location = New Point(510, 250), .Size = New Size(150, 17), .Text = "Check7"}
        Me.Option13 = New RadioButton() With {.Name = "Option13", .Location = New Point(760, 250), .Size = New Size(150, 17), .Text = "Option13"}
        Me.Option14 = New RadioButton() With {.Name = "Option14", .Location = New Point(1010, 250), .Size = New Size(150, 17), .Text = "Option14"}
        Me.Check6 = New CheckBox() With {.Name = "Check6", .Location = New Point(10, 280), .Size = New Size(150, 17), .Text = "Check6"}
        Me.Label27 = New Label() With {.Name = "Label27", .Location = New Point(260, 280), .Size = New Size(150, 17)}
        Me.Label23 = New Label() With {.Name = "Label23", .Location = New Point(510, 280), .Size = New Size(150, 17)}
        Me.Label16 = New Label() With {.Name = "Label16", .Location = New Point(760, 280), .Size = New Size(150, 17)}
        Me.Label4 = New Label() With {.Name = "Label4", .Location = New Point(1010, 280), .Size = New Size(150, 17)}
        Me.Label19 = New Label() With {.Name = "Label19", .Location = New Point(10, 310), .Size = New Size(150, 17)}
        Me.Label14 = New Label() With {.Name = "Label14", .Location = New Point(260, 310), .Size = New Size(150, 17)}
        Me.Label3 = New Label() With {.Name = "Label3", .Location = New Point(510, 310), .Size = New Size(150, 17)}
        Me.DCValute = New ComboBox() With {.Name = "DCValute", .Location = New Point(760, 310), .Size = New Size(220, 21)}
        Me.Check4 = New CheckBox() With {.Name = "Check4", .Location = New Point(1010, 310), .Size = New Size(150, 17), .Text = "Check4"}
        Me.Check3 = New CheckBox() With {.Name = "Check3", .Location = New Point(10, 340), .Size = New Size(150, 17), .Text = "Check3"}
        Me.DataInizio = New TextBox() With {.Name = "DataInizio", .Location = New Point(260, 340), .Size = New Size(100, 20)}
        Me.DataFine = New TextBox() With {.Name = "DataFine", .Location = New Point(510, 340), .Size = New Size(100, 20)}
        Me.Check2 = New CheckBox() With {.Name = "Check2", .Location = New Point(760, 340), .Size = New Size(150, 17), .Text = "Check2"}
        Me.Check1 = New CheckBox() With {.Name = "Check1", .Location = New Point(1010, 340), .Size = New Size(150, 17), .Text = "Check1"}
        Me.Label41 = New Label() With {.Name = "Label41", .Location = New Point(10, 370), .Size = New Size(150, 17)}
        Me.Label40 = New Label() With {.Name = "Label40", .Location = New Point(260, 370), .Size = New Size(150, 17)}
        Me.Label39 = New Label() With {.Name = "Label39", .Location = New Point(510, 370), .Size = New Size(150, 17)}
        Me.Label38 = New Label() With {.Name = "Label38", .Location = New Point(760, 370), .Size = New Size(150, 17)}
        Me.Label36 = New Label() With {.Name = "Label36", .Location = New Point(1010, 370), .Size = New Size(150, 17)}
        Me.Label35 = New Label() With {.Name = "Label35", .Location = New Point(10, 400), .Size = New Size(150, 17)}
        Me.Label34 = New Label() With {.Name = "Label34", .Location = New Point(260, 400), .Size = New Size(150, 17)}
        Me.Label31 = New Label() With {.Name = "Label31", .Location = New Point(510, 400), .Size = New Size(150, 17)}
        Me.Label32 = New Label() With {.Name = "Label32", .Location = New Point(760, 400), .Size = New Size(150, 17)}
        Me.Check17 = New CheckBox() With {.Name = "Check17", .Location = New Point(1010, 400), .Size = New Size(150, 17), .Text = "Check17"}
        Me.ComboLingua = New ComboBox() With {.Name = "ComboLingua", .Location = New Point(10, 430), .Size = New Size(220, 21), .Text = "IT"}
        Me.GroupBox1 = New GroupBox() With {.Name = "GroupBox1", .Location = New Point(10, 470), .Size = New Size(240, 40), .Text = "GroupBox1"}
        Me.GroupBox2 = New GroupBox() With {.Name = "GroupBox2", .Location = New Point(260, 470), .Size = New Size(240, 40), .Text = "GroupBox2"}
        Me.GroupBox3 = New GroupBox() With {.Name = "GroupBox3", .Location = New Point(510, 470), .Size = New Size(240, 40), .Text = "GroupBox3"}
        Me.GroupBox4 = New GroupBox() With {.Name = "GroupBox4", .Location = New Point(760, 470), .Size = New Size(240, 40), .Text = "GroupBox4"}
        Me.Controls.Add(Me.Check16)
        Me.Controls.Add(Me.Check15)
        Me.Controls.Add(Me.Check14)
        Me.Controls.Add(Me.Check12)
        Me.Controls.Add(Me.Check11)
        Me.Controls.Add(Me.Check10)
        Me.Controls.Add(Me.Check8)
        Me.Controls.Add(Me.Check9)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.DCSedeAmm)
        Me.Controls.Add(Me.DCSedeComp)
        Me.Controls.Add(Me.DCSede)
        Me.Controls.Add(Me.N_Fine)
        Me.Controls.Add(Me.N_Inizio)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.DcTipo1)
        Me.Controls.Add(Me.DataContatti)
        Me.Controls.Add(Me.DataConti)
        Me.Controls.Add(Me.DataBItem)
        Me.Controls.Add(Me.DataCombo1)
        Me.Controls.Add(Me.Check5)
        Me.Controls.Add(Me.Option12)
        Me.Controls.Add(Me.Option11)
        Me.Controls.Add(Me.Option10)
        Me.Controls.Add(Me.Check7)
        Me.Controls.Add(Me.Option13)
        Me.Controls.Add(Me.Option14)
        Me.Controls.Add(Me.Check6)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.DCValute)
        Me.Controls.Add(Me.Check4)
        Me.Controls.Add(Me.Check3)
        Me.Controls.Add(Me.DataInizio)
        Me.Controls.Add(Me.DataFine)
        Me.Controls.Add(Me.Check2)
        Me.Controls.Add(Me.Check1)
        Me.Controls.Add(Me.Label41)
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Check17)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.ClientSize = New Size(1260, 530)
        Me.Name = "EsportaInExcel"
        Me.Text = "Esporta in Excel"
    End Sub

End Class
