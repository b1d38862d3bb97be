Partial Class Avvio_Sitgen
    Inherits System.Windows.Forms.Form
#Disable Warning IDE1006 ' Naming Styles
    Public WithEvents Combo8 As System.Windows.Forms.ComboBox
    Public WithEvents Frame11 As System.Windows.Forms.GroupBox
    Public WithEvents Command13 As System.Windows.Forms.Button
    Public WithEvents Check7 As System.Windows.Forms.CheckBox
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Frame15 As System.Windows.Forms.GroupBox
    Public WithEvents Command31 As System.Windows.Forms.Button
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents descrizione As System.Windows.Forms.TextBox
    Public WithEvents Command8 As System.Windows.Forms.Button
    Public WithEvents DCBItem1 As System.Windows.Forms.ComboBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Frame6 As System.Windows.Forms.GroupBox
    Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Public WithEvents Frame7 As System.Windows.Forms.GroupBox
    Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Command18 As System.Windows.Forms.Button
    Public WithEvents DataGrid4 As System.Windows.Forms.DataGridView
    Public WithEvents Frame10 As System.Windows.Forms.GroupBox
    Public WithEvents Command14 As System.Windows.Forms.Button
    Public WithEvents tipoanagrafe As System.Windows.Forms.TextBox
    Public WithEvents DCBitem2 As System.Windows.Forms.ComboBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Controllo As System.Windows.Forms.TextBox
    Public WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents Check13 As System.Windows.Forms.CheckBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Frame20 As System.Windows.Forms.GroupBox
    Public WithEvents Check12 As System.Windows.Forms.CheckBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Frame19 As System.Windows.Forms.GroupBox
    Public WithEvents Check11 As System.Windows.Forms.CheckBox
    Public WithEvents Check10 As System.Windows.Forms.CheckBox
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Frame18 As System.Windows.Forms.GroupBox
    Public WithEvents Command6 As System.Windows.Forms.Button
    Public WithEvents Check9 As System.Windows.Forms.CheckBox
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Frame17 As System.Windows.Forms.GroupBox
    Public WithEvents Check6 As System.Windows.Forms.CheckBox
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Frame14 As System.Windows.Forms.GroupBox
    Public WithEvents Check5 As System.Windows.Forms.CheckBox
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Frame13 As System.Windows.Forms.GroupBox
    Public WithEvents Check4 As System.Windows.Forms.CheckBox
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Frame12 As System.Windows.Forms.GroupBox
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Frame9 As System.Windows.Forms.GroupBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
        Me._SSTab1_TabPage3 = New System.Windows.Forms.TabPage()
        Me._SSTab1_TabPage4 = New System.Windows.Forms.TabPage()
        Me._SSTab1_TabPage5 = New System.Windows.Forms.TabPage()
        Me.Frame11 = New System.Windows.Forms.GroupBox()
        Me.Combo8 = New System.Windows.Forms.ComboBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Command31 = New System.Windows.Forms.Button()
        Me.Frame15 = New System.Windows.Forms.GroupBox()
        Me.Check7 = New System.Windows.Forms.CheckBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Frame7 = New System.Windows.Forms.GroupBox()
        Me.DataGrid2 = New System.Windows.Forms.DataGridView()
        Me.Frame6 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.descrizione = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.DCBItem1 = New System.Windows.Forms.ComboBox()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.Frame10 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Command18 = New System.Windows.Forms.Button()
        Me.DataGrid4 = New System.Windows.Forms.DataGridView()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tipoanagrafe = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.DCBitem2 = New System.Windows.Forms.ComboBox()
        Me.Command14 = New System.Windows.Forms.Button()
        Me.Controllo = New System.Windows.Forms.TextBox()
        Me.Frame9 = New System.Windows.Forms.GroupBox()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Frame12 = New System.Windows.Forms.GroupBox()
        Me.Check4 = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Frame13 = New System.Windows.Forms.GroupBox()
        Me.Check5 = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Frame14 = New System.Windows.Forms.GroupBox()
        Me.Check6 = New System.Windows.Forms.CheckBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Frame17 = New System.Windows.Forms.GroupBox()
        Me.Check9 = New System.Windows.Forms.CheckBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Frame18 = New System.Windows.Forms.GroupBox()
        Me.Check10 = New System.Windows.Forms.CheckBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Frame19 = New System.Windows.Forms.GroupBox()
        Me.Check12 = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Frame20 = New System.Windows.Forms.GroupBox()
        Me.Check13 = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Check11 = New System.Windows.Forms.CheckBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command6 = New System.Windows.Forms.Button()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.DataGrid11 = New System.Windows.Forms.DataGridView()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DCBItems3 = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.DCBitem5 = New System.Windows.Forms.ComboBox()
        Me.Aliquota = New System.Windows.Forms.TextBox()
        Me.Detrazione = New System.Windows.Forms.TextBox()
        Me.Sigla = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Frame8 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.DataGridPersonale = New System.Windows.Forms.DataGridView()
        Me.DCBitems4 = New System.Windows.Forms.ComboBox()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        Me.SSTab1.SetBounds(5, 5, 790, 520)
        Me.Controls.Add(Me.SSTab1)
        Me._SSTab1_TabPage0.Text = "Azienda"
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me._SSTab1_TabPage1.Text = "Conti Utili"
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me._SSTab1_TabPage2.Text = "Conti Anagrafiche"
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
        Me._SSTab1_TabPage3.Text = "Opzioni"
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage3)
        Me._SSTab1_TabPage4.Text = "Iva"
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage4)
        Me._SSTab1_TabPage5.Text = "Personale"
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage5)
        Me.Frame11.SetBounds(10, 10, 760, 60)
        Me.Frame11.Text = "Azienda"
        Me._SSTab1_TabPage0.Controls.Add(Me.Frame11)
        Me.Combo8.SetBounds(10, 25, 500, 21)
        Me.Frame11.Controls.Add(Me.Combo8)
        Me.Frame1.SetBounds(10, 80, 760, 110)
        Me.Frame1.Text = "Piano dei Conti"
        Me._SSTab1_TabPage0.Controls.Add(Me.Frame1)
        Me.Command31.SetBounds(10, 25, 220, 30)
        Me.Command31.Text = "Struttura Piano dei Conti"
        Me.Frame1.Controls.Add(Me.Command31)
        Me.Frame15.SetBounds(250, 15, 490, 80)
        Me.Frame15.Text = "Budget"
        Me.Frame1.Controls.Add(Me.Frame15)
        Me.Check7.SetBounds(10, 30, 20, 20)
        Me.Frame15.Controls.Add(Me.Check7)
        Me.Label19.SetBounds(35, 32, 400, 20)
        Me.Label19.Text = "Budget Ong Automatico"
        Me.Frame15.Controls.Add(Me.Label19)
        Me.Frame7.SetBounds(10, 10, 760, 330)
        Me.Frame7.Text = "Tabella Conti Utili"
        Me._SSTab1_TabPage1.Controls.Add(Me.Frame7)
        Me.DataGrid2.SetBounds(10, 20, 740, 300)
        Me.DataGrid2.AllowUserToAddRows = False
        Me.Frame7.Controls.Add(Me.DataGrid2)
        Me.Frame6.SetBounds(10, 350, 760, 120)
        Me.Frame6.Text = "Conto collegato"
        Me.Frame6.Enabled = False
        Me._SSTab1_TabPage1.Controls.Add(Me.Frame6)
        Me.Label5.SetBounds(10, 28, 90, 20)
        Me.Label5.Text = "Descrizione"
        Me.Frame6.Controls.Add(Me.Label5)
        Me.descrizione.SetBounds(110, 25, 450, 20)
        Me.descrizione.ReadOnly = True
        Me.Frame6.Controls.Add(Me.descrizione)
        Me.Label6.SetBounds(10, 63, 90, 20)
        Me.Label6.Text = "Conto"
        Me.Frame6.Controls.Add(Me.Label6)
        Me.DCBItem1.SetBounds(110, 60, 450, 21)
        Me.Frame6.Controls.Add(Me.DCBItem1)
        Me.Command8.SetBounds(600, 55, 120, 30)
        Me.Command8.Text = "Salva"
        Me.Frame6.Controls.Add(Me.Command8)
        Me.Frame10.SetBounds(10, 10, 760, 330)
        Me._SSTab1_TabPage2.Controls.Add(Me.Frame10)
        Me.Label14.SetBounds(10, 22, 400, 20)
        Me.Frame10.Controls.Add(Me.Label14)
        Me.Command18.SetBounds(500, 15, 240, 25)
        Me.Frame10.Controls.Add(Me.Command18)
        Me.DataGrid4.SetBounds(10, 45, 740, 275)
        Me.DataGrid4.AllowUserToAddRows = False
        Me.Frame10.Controls.Add(Me.DataGrid4)
        Me.Frame2.SetBounds(10, 350, 760, 120)
        Me.Frame2.Text = "Conto collegato"
        Me.Frame2.Enabled = False
        Me._SSTab1_TabPage2.Controls.Add(Me.Frame2)
        Me.Label2.SetBounds(10, 28, 90, 20)
        Me.Label2.Text = "Descrizione"
        Me.Frame2.Controls.Add(Me.Label2)
        Me.tipoanagrafe.SetBounds(110, 25, 450, 20)
        Me.tipoanagrafe.ReadOnly = True
        Me.Frame2.Controls.Add(Me.tipoanagrafe)
        Me.Label9.SetBounds(10, 63, 90, 20)
        Me.Label9.Text = "Conto"
        Me.Frame2.Controls.Add(Me.Label9)
        Me.DCBitem2.SetBounds(110, 60, 450, 21)
        Me.Frame2.Controls.Add(Me.DCBitem2)
        Me.Command14.SetBounds(600, 55, 120, 30)
        Me.Command14.Text = "Salva"
        Me.Frame2.Controls.Add(Me.Command14)
        Me.Controllo.SetBounds(10, 470, 40, 20)
        Me.Controllo.ReadOnly = True
        Me._SSTab1_TabPage2.Controls.Add(Me.Controllo)
        Me.Frame9.SetBounds(10, 10, 375, 80)
        Me._SSTab1_TabPage3.Controls.Add(Me.Frame9)
        Me.Check1.SetBounds(10, 20, 20, 20)
        Me.Frame9.Controls.Add(Me.Check1)
        Me.Label15.SetBounds(35, 22, 330, 20)
        Me.Label15.Text = "Gestione Note di Debito"
        Me.Frame9.Controls.Add(Me.Label15)
        Me.Frame3.SetBounds(395, 10, 375, 80)
        Me._SSTab1_TabPage3.Controls.Add(Me.Frame3)
        Me.Check2.SetBounds(10, 20, 20, 20)
        Me.Frame3.Controls.Add(Me.Check2)
        Me.Label1.SetBounds(35, 22, 330, 20)
        Me.Label1.Text = "Mastro Conto Sottoconto"
        Me.Frame3.Controls.Add(Me.Label1)
        Me.Frame4.SetBounds(10, 100, 375, 80)
        Me._SSTab1_TabPage3.Controls.Add(Me.Frame4)
        Me.Check3.SetBounds(10, 20, 20, 20)
        Me.Frame4.Controls.Add(Me.Check3)
        Me.Label7.SetBounds(35, 22, 330, 20)
        Me.Label7.Text = "Inserimento Automatico Scadenziari"
        Me.Frame4.Controls.Add(Me.Label7)
        Me.Frame12.SetBounds(395, 100, 375, 80)
        Me._SSTab1_TabPage3.Controls.Add(Me.Frame12)
        Me.Check4.SetBounds(10, 20, 20, 20)
        Me.Frame12.Controls.Add(Me.Check4)
        Me.Label16.SetBounds(35, 22, 330, 20)
        Me.Label16.Text = "Gestione Previsionali"
        Me.Frame12.Controls.Add(Me.Label16)
        Me.Frame13.SetBounds(10, 190, 375, 80)
        Me._SSTab1_TabPage3.Controls.Add(Me.Frame13)
        Me.Check5.SetBounds(10, 20, 20, 20)
        Me.Frame13.Controls.Add(Me.Check5)
        Me.Label17.SetBounds(35, 22, 330, 20)
        Me.Label17.Text = "Riapertura Oneri progetto"
        Me.Frame13.Controls.Add(Me.Label17)
        Me.Frame14.SetBounds(395, 190, 375, 80)
        Me._SSTab1_TabPage3.Controls.Add(Me.Frame14)
        Me.Check6.SetBounds(10, 20, 20, 20)
        Me.Frame14.Controls.Add(Me.Check6)
        Me.Label18.SetBounds(35, 22, 330, 20)
        Me.Label18.Text = "Sede Amministrativa"
        Me.Frame14.Controls.Add(Me.Label18)
        Me.Frame17.SetBounds(10, 280, 375, 80)
        Me._SSTab1_TabPage3.Controls.Add(Me.Frame17)
        Me.Check9.SetBounds(10, 20, 20, 20)
        Me.Frame17.Controls.Add(Me.Check9)
        Me.Label20.SetBounds(35, 22, 330, 20)
        Me.Label20.Text = "Esporta solo registrazioni di loco"
        Me.Frame17.Controls.Add(Me.Label20)
        Me.Frame18.SetBounds(395, 280, 375, 80)
        Me._SSTab1_TabPage3.Controls.Add(Me.Frame18)
        Me.Check10.SetBounds(10, 20, 20, 20)
        Me.Frame18.Controls.Add(Me.Check10)
        Me.Label22.SetBounds(35, 22, 330, 20)
        Me.Label22.Text = "Usa InforEuro (1)"
        Me.Frame18.Controls.Add(Me.Label22)
        Me.Frame19.SetBounds(10, 370, 375, 80)
        Me._SSTab1_TabPage3.Controls.Add(Me.Frame19)
        Me.Check12.SetBounds(10, 20, 20, 20)
        Me.Frame19.Controls.Add(Me.Check12)
        Me.Label4.SetBounds(35, 22, 330, 20)
        Me.Label4.Text = "Usa Badge"
        Me.Frame19.Controls.Add(Me.Label4)
        Me.Frame20.SetBounds(395, 370, 375, 80)
        Me._SSTab1_TabPage3.Controls.Add(Me.Frame20)
        Me.Check13.SetBounds(10, 20, 20, 20)
        Me.Frame20.Controls.Add(Me.Check13)
        Me.Label10.SetBounds(35, 22, 330, 20)
        Me.Label10.Text = "Usa C/Transitorio Economico"
        Me.Frame20.Controls.Add(Me.Label10)
        Me.Check11.SetBounds(10, 48, 20, 20)
        Me.Frame18.Controls.Add(Me.Check11)
        Me.Label23.SetBounds(35, 50, 330, 20)
        Me.Label23.Text = "Usa InforEuro (2)"
        Me.Frame18.Controls.Add(Me.Label23)
        Me.Command2.SetBounds(10, 45, 110, 28)
        Me.Command2.Text = "Sede Centrale"
        Me.Frame3.Controls.Add(Me.Command2)
        Me.Command3.SetBounds(125, 45, 120, 28)
        Me.Command3.Text = "Indirizzo Server"
        Me.Frame3.Controls.Add(Me.Command3)
        Me.Command4.SetBounds(250, 45, 115, 28)
        Me.Command4.Text = "Progetto"
        Me.Frame3.Controls.Add(Me.Command4)
        Me.Command6.SetBounds(250, 45, 115, 28)
        Me.Command6.Text = "Sedi"
        Me.Frame17.Controls.Add(Me.Command6)
        Me.Frame5.SetBounds(10, 10, 760, 330)
        Me.Frame5.Text = "Conti Iva"
        Me._SSTab1_TabPage4.Controls.Add(Me.Frame5)
        Me.DataGrid11.SetBounds(10, 20, 740, 260)
        Me.DataGrid11.AllowUserToAddRows = False
        Me.Frame5.Controls.Add(Me.DataGrid11)
        Me.Label3.SetBounds(10, 293, 90, 20)
        Me.Label3.Text = "Conto"
        Me.Frame5.Controls.Add(Me.Label3)
        Me.DCBItems3.SetBounds(110, 290, 450, 21)
        Me.DCBItems3.Enabled = False
        Me.Frame5.Controls.Add(Me.DCBItems3)
        Me.Label12.SetBounds(10, 353, 150, 20)
        Me.Label12.Text = "Trattamento Iva standard"
        Me._SSTab1_TabPage4.Controls.Add(Me.Label12)
        Me.DCBitem5.SetBounds(170, 350, 390, 21)
        Me._SSTab1_TabPage4.Controls.Add(Me.DCBitem5)
        Me.Aliquota.SetBounds(170, 380, 80, 20)
        Me.Aliquota.ReadOnly = True
        Me._SSTab1_TabPage4.Controls.Add(Me.Aliquota)
        Me.Detrazione.SetBounds(260, 380, 80, 20)
        Me.Detrazione.ReadOnly = True
        Me._SSTab1_TabPage4.Controls.Add(Me.Detrazione)
        Me.Sigla.SetBounds(350, 380, 80, 20)
        Me.Sigla.ReadOnly = True
        Me._SSTab1_TabPage4.Controls.Add(Me.Sigla)
        Me.Command1.SetBounds(600, 350, 120, 30)
        Me.Command1.Text = "Salva"
        Me._SSTab1_TabPage4.Controls.Add(Me.Command1)
        Me.Frame8.SetBounds(10, 10, 760, 460)
        Me._SSTab1_TabPage5.Controls.Add(Me.Frame8)
        Me.Label8.SetBounds(10, 22, 400, 20)
        Me.Label8.Text = "Tabella Conti Buste paga"
        Me.Frame8.Controls.Add(Me.Label8)
        Me.DataGridPersonale.SetBounds(10, 45, 740, 340)
        Me.DataGridPersonale.AllowUserToAddRows = False
        Me.Frame8.Controls.Add(Me.DataGridPersonale)
        Me.DCBitems4.SetBounds(10, 400, 450, 21)
        Me.DCBitems4.Enabled = False
        Me.Frame8.Controls.Add(Me.DCBitems4)
        Me.Command5.SetBounds(570, 15, 180, 30)
        Me.Command5.Text = "Tabelle Buste Paga"
        Me.Frame2.Controls.Add(Me.Command5)
        Me.Label21.SetBounds(5, 532, 190, 20)
        Me.Controls.Add(Me.Label21)
        Me.ProgressBar1.SetBounds(200, 535, 590, 12)
        Me.ProgressBar1.Visible = False
        Me.Controls.Add(Me.ProgressBar1)
        Me.ClientSize = New System.Drawing.Size(800, 560)
        Me.Name = "Avvio_Sitgen"
        Me.Text = "Avvio_Sitgen"
        Me.ResumeLayout(False)
    End Sub
#Enable Warning IDE1006 ' Naming Styles
End Class
