Imports System.Data.SqlClient
Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Button2CCG As System.Windows.Forms.Button
    Public WithEvents DataTransazione As System.Windows.Forms.TextBox
    Public WithEvents DataFine As System.Windows.Forms.TextBox
    Public WithEvents Righe As New System.Data.DataTable
    Public WithEvents RigheOaO As New System.Data.DataTable
    Public WithEvents ProgressBar1 As ProgressBar
    Public WithEvents DcProgettoL As ComboBox
    Public WithEvents DCSede As ComboBox
    Public WithEvents Label8 As Label
    Public WithEvents Label1 As Label
    Public WithEvents Label7 As Label
    Public WithEvents Label10 As Label
    Public WithEvents Label21 As Label
    Public WithEvents RigheDTR As New DataTable

    Dim CommandCCG, Command4 As New SqlCommand
    Private Property ShowAllLabel As New ToolStripStatusLabel("Show &All")
    Dim Command01 As New SqlCommand
    Dim CommandCEvdarex As New SqlCommand
    Dim Command05 As New SqlCommand
    Dim Command01GV As New SqlCommand
    Dim CommandCPO As New SqlCommand
    Dim Command01RR As New SqlCommand
    Dim CommandDCPO As New SqlCommand
    Dim CommandCPr_Cr As New SqlCommand
    Dim CommandCaONG As New SqlCommand
    Dim CommandSede As New SqlCommand

    ' InitializeComponent: the controls its code uses, laid out in rows, each on its tab page.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.DataInizio = New System.Windows.Forms.TextBox()
        Me.DataBItem = New System.Windows.Forms.ComboBox()
        Me.Label112 = New System.Windows.Forms.Label()
        Me.DataValute = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TabPage9 = New System.Windows.Forms.TabPage()
        Me.TotaliCurrRR = New System.Windows.Forms.TextBox()
        Me.DescrRisc = New System.Windows.Forms.TextBox()
        Me.TotaliEuroRR = New System.Windows.Forms.TextBox()
        Me.NumRegRisc = New System.Windows.Forms.TextBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.CBRiscP = New System.Windows.Forms.ComboBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.Command73 = New System.Windows.Forms.Button()
        Me.Command74 = New System.Windows.Forms.Button()
        Me.Label111 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.DCButton2 = New System.Windows.Forms.Button()
        Me.VDiffCambio = New System.Windows.Forms.TextBox()
        Me.Text4 = New System.Windows.Forms.TextBox()
        Me.SCambioP = New System.Windows.Forms.TextBox()
        Me.SCambioA = New System.Windows.Forms.TextBox()
        Me.VFdoRischiCambioP = New System.Windows.Forms.TextBox()
        Me.VFdoRischiCambioA = New System.Windows.Forms.TextBox()
        Me.Descrizione = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.DCCommand2 = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.DCCommand6 = New System.Windows.Forms.Button()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.DCCommand1 = New System.Windows.Forms.Button()
        Me.DCDataGrid1 = New System.Windows.Forms.DataGridView()
        Me.Option4 = New System.Windows.Forms.RadioButton()
        Me.Option1 = New System.Windows.Forms.RadioButton()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.DataGridCPO = New System.Windows.Forms.DataGridView()
        Me.ButCPO1 = New System.Windows.Forms.Button()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.TextBox1CPO = New System.Windows.Forms.TextBox()
        Me.BalanceCPO = New System.Windows.Forms.TextBox()
        Me.SaldoCPO = New System.Windows.Forms.TextBox()
        Me.TDareCPO = New System.Windows.Forms.TextBox()
        Me.TAvereCPO = New System.Windows.Forms.TextBox()
        Me.DescrizioneCPO = New System.Windows.Forms.TextBox()
        Me.Nr_RecordTCPO = New System.Windows.Forms.TextBox()
        Me.ButCPO11 = New System.Windows.Forms.Button()
        Me.ButCPO12 = New System.Windows.Forms.Button()
        Me.Check2CPO = New System.Windows.Forms.CheckBox()
        Me.ButCPO9 = New System.Windows.Forms.Button()
        Me.ButCPO2 = New System.Windows.Forms.Button()
        Me.ButCPO8 = New System.Windows.Forms.Button()
        Me.ButCPO10 = New System.Windows.Forms.Button()
        Me.ButCPO7 = New System.Windows.Forms.Button()
        Me.ButCPO6 = New System.Windows.Forms.Button()
        Me.ButCPO4 = New System.Windows.Forms.Button()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.Nr_RecordC_Trasf = New System.Windows.Forms.TextBox()
        Me.DescrizioneC_Trasf = New System.Windows.Forms.TextBox()
        Me.BalanceC_Trasf = New System.Windows.Forms.TextBox()
        Me.TDareC_Trasf = New System.Windows.Forms.TextBox()
        Me.TAvereC_Trasf = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Command2C_Trasf = New System.Windows.Forms.Button()
        Me.Command7C_Trasf = New System.Windows.Forms.Button()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.DGAButton11 = New System.Windows.Forms.Button()
        Me.DGACommand91 = New System.Windows.Forms.Button()
        Me.DGACommand31 = New System.Windows.Forms.Button()
        Me.DGACommand81 = New System.Windows.Forms.Button()
        Me.DGADescrizione1 = New System.Windows.Forms.TextBox()
        Me.DGAsaldoProgetti1 = New System.Windows.Forms.TextBox()
        Me.DGANr_Record1 = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.DGADCBItem = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.DGAButton1 = New System.Windows.Forms.Button()
        Me.DGADataGrid1 = New System.Windows.Forms.DataGridView()
        Me.DGACommand9 = New System.Windows.Forms.Button()
        Me.DGACommand3 = New System.Windows.Forms.Button()
        Me.DGACommand8 = New System.Windows.Forms.Button()
        Me.DGADescrizione = New System.Windows.Forms.TextBox()
        Me.DGAsaldoProgetti = New System.Windows.Forms.TextBox()
        Me.DGANr_Record = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.DataGridGV = New System.Windows.Forms.DataGridView()
        Me.TassoCambio = New System.Windows.Forms.TextBox()
        Me.BalanceGV = New System.Windows.Forms.TextBox()
        Me.SaldoGV = New System.Windows.Forms.TextBox()
        Me.TDareGV = New System.Windows.Forms.TextBox()
        Me.TAvereGV = New System.Windows.Forms.TextBox()
        Me.DescrizioneGV = New System.Windows.Forms.TextBox()
        Me.Nr_RecordTGV = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.DcDest = New System.Windows.Forms.ComboBox()
        Me.DCOr = New System.Windows.Forms.ComboBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Button8GV = New System.Windows.Forms.Button()
        Me.Button1GV = New System.Windows.Forms.Button()
        Me.Button10GV = New System.Windows.Forms.Button()
        Me.Button2GV = New System.Windows.Forms.Button()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.DataGridCCG = New System.Windows.Forms.DataGridView()
        Me.DCBLineCCG = New System.Windows.Forms.ComboBox()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Button3CCG = New System.Windows.Forms.Button()
        Me.ButtonCCG = New System.Windows.Forms.Button()
        Me.TDareCCG = New System.Windows.Forms.TextBox()
        Me.DescrizioneCCG = New System.Windows.Forms.TextBox()
        Me.Nr_RecordTCCG = New System.Windows.Forms.TextBox()
        Me.TDareConvCCG = New System.Windows.Forms.TextBox()
        Me.TDareEuroCCG = New System.Windows.Forms.TextBox()
        Me.SaldoCCG = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.CheckHQNGO = New System.Windows.Forms.CheckBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.CheckHQ = New System.Windows.Forms.CheckBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.CheckFLErr = New System.Windows.Forms.CheckBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.CheckCf = New System.Windows.Forms.CheckBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.DescrizioneCF = New System.Windows.Forms.TextBox()
        Me.NrRegCheckF = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.VDiffCambio1 = New System.Windows.Forms.TabControl()
        Me.DataGridCheckF = New System.Windows.Forms.DataGridView()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.DataGridC_Trasf = New System.Windows.Forms.DataGridView()
        Me.DataGridRisc = New System.Windows.Forms.DataGridView()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.TabPage10 = New System.Windows.Forms.TabPage()
        Me.Nr_RecordCtc = New System.Windows.Forms.TextBox()
        Me.DescrizioneChiusuraCT = New System.Windows.Forms.TextBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.DataGridCApp = New System.Windows.Forms.DataGridView()
        Me.BalanceCtc = New System.Windows.Forms.TextBox()
        Me.TDareCtc = New System.Windows.Forms.TextBox()
        Me.TAvereCtc = New System.Windows.Forms.TextBox()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.contoFdoRischiCambioP = New System.Windows.Forms.TextBox()
        Me.contoFdoRischiCambioA = New System.Windows.Forms.TextBox()
        Me.TabPage12 = New System.Windows.Forms.TabPage()
        Me.DataGridDiffC = New System.Windows.Forms.DataGridView()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.Button21 = New System.Windows.Forms.Button()
        Me.Button22 = New System.Windows.Forms.Button()
        Me.Button23 = New System.Windows.Forms.Button()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.DifC1 = New System.Windows.Forms.TextBox()
        Me.Text41 = New System.Windows.Forms.TextBox()
        Me.SCambioP1 = New System.Windows.Forms.TextBox()
        Me.SCambioA1 = New System.Windows.Forms.TextBox()
        Me.VFdoRischiCambioP1 = New System.Windows.Forms.TextBox()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.DescrizioneGCaFdo = New System.Windows.Forms.TextBox()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.DataGridDiffCComp = New System.Windows.Forms.DataGridView()
        Me.DataGridDiffCCompPr = New System.Windows.Forms.DataGridView()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.Button24 = New System.Windows.Forms.Button()
        Me.Button25 = New System.Windows.Forms.Button()
        Me.VDiffiCambiNr = New System.Windows.Forms.TextBox()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.BoxFiltri = New System.Windows.Forms.GroupBox()
        Me.Button26 = New System.Windows.Forms.Button()
        Me.Button27 = New System.Windows.Forms.Button()
        Me.CheckAper = New System.Windows.Forms.CheckBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Button28 = New System.Windows.Forms.Button()
        Me.Button29 = New System.Windows.Forms.Button()
        Me.TabPage13 = New System.Windows.Forms.TabPage()
        Me.Button30 = New System.Windows.Forms.Button()
        Me.Button31 = New System.Windows.Forms.Button()
        Me.Button32 = New System.Windows.Forms.Button()
        Me.DescrizioneChiusuraCPr_Cr = New System.Windows.Forms.TextBox()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.ButCPO3 = New System.Windows.Forms.Button()
        Me.CBDiffCambiNR = New System.Windows.Forms.ComboBox()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.DataGridDif2 = New System.Windows.Forms.DataGridView()
        Me.Command62 = New System.Windows.Forms.Button()
        Me.Command84 = New System.Windows.Forms.Button()
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.TabPage14 = New System.Windows.Forms.TabPage()
        Me.Button37 = New System.Windows.Forms.Button()
        Me.DataGridCaOng = New System.Windows.Forms.DataGridView()
        Me.Button34 = New System.Windows.Forms.Button()
        Me.Button35 = New System.Windows.Forms.Button()
        Me.Button36 = New System.Windows.Forms.Button()
        Me.DescrizioneCaONG = New System.Windows.Forms.TextBox()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.TOneriSGSel = New System.Windows.Forms.TextBox()
        Me.TOneriSG = New System.Windows.Forms.TextBox()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.CreditCaOng = New System.Windows.Forms.TextBox()
        Me.Button38 = New System.Windows.Forms.Button()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.RadioB1 = New System.Windows.Forms.RadioButton()
        Me.RadioB3 = New System.Windows.Forms.RadioButton()
        Me.RadioB2 = New System.Windows.Forms.RadioButton()
        Me.RadioB4 = New System.Windows.Forms.RadioButton()
        Me.TOneriSGV = New System.Windows.Forms.TextBox()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.TabPage15 = New System.Windows.Forms.TabPage()
        Me.EcaOngCur = New System.Windows.Forms.TextBox()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.Button39 = New System.Windows.Forms.Button()
        Me.TEcaOngSel = New System.Windows.Forms.TextBox()
        Me.EcaOngEuro = New System.Windows.Forms.TextBox()
        Me.Label89 = New System.Windows.Forms.Label()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.Button40 = New System.Windows.Forms.Button()
        Me.DataGrGaOng1 = New System.Windows.Forms.DataGridView()
        Me.Button41 = New System.Windows.Forms.Button()
        Me.Button42 = New System.Windows.Forms.Button()
        Me.Button43 = New System.Windows.Forms.Button()
        Me.DescrEcaOng = New System.Windows.Forms.TextBox()
        Me.Label91 = New System.Windows.Forms.Label()
        Me.DebitCaOng = New System.Windows.Forms.TextBox()
        Me.T_ContoOneriOng = New System.Windows.Forms.TextBox()
        Me.CheckOaO = New System.Windows.Forms.CheckBox()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.Button44 = New System.Windows.Forms.Button()
        Me.Label93 = New System.Windows.Forms.Label()
        Me.DataChiusuraBilancio = New System.Windows.Forms.TextBox()
        Me.DGAsaldoProgettiSel = New System.Windows.Forms.TextBox()
        Me.Label94 = New System.Windows.Forms.Label()
        Me.TabPage11 = New System.Windows.Forms.TabPage()
        Me.DataGrDataSede = New System.Windows.Forms.DataGridView()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.CheckIntroiti = New System.Windows.Forms.CheckBox()
        Me.DataComboCee = New System.Windows.Forms.ComboBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.DataGridCPr_Cr = New System.Windows.Forms.DataGridView()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.TabPage16 = New System.Windows.Forms.TabPage()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.TotaleEvdarex = New System.Windows.Forms.TextBox()
        Me.Nr_RegEvdarex = New System.Windows.Forms.TextBox()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.DataGridChiusuraEvdarex = New System.Windows.Forms.DataGridView()
        Me.CheckM = New System.Windows.Forms.CheckBox()
        Me.Label95 = New System.Windows.Forms.Label()
        Me.TEntering = New System.Windows.Forms.TextBox()
        Me.Label96 = New System.Windows.Forms.Label()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Button2CCG = New System.Windows.Forms.Button()
        Me.DataTransazione = New System.Windows.Forms.TextBox()
        Me.DataFine = New System.Windows.Forms.TextBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.DcProgettoL = New System.Windows.Forms.ComboBox()
        Me.DCSede = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        Me.DataInizio.Name = "DataInizio"
        Me.DataInizio.SetBounds(10, 10, 120, 20)
        Me.Controls.Add(Me.DataInizio)
        Me.DataBItem.Name = "DataBItem"
        Me.DataBItem.SetBounds(296, 10, 200, 21)
        Me.Controls.Add(Me.DataBItem)
        Me.Label112.Name = "Label112"
        Me.Label112.SetBounds(138, 10, 150, 20)
        Me.Controls.Add(Me.Label112)
        Me.DataValute.Name = "DataValute"
        Me.DataValute.SetBounds(662, 10, 200, 21)
        Me.Controls.Add(Me.DataValute)
        Me.Label16.Name = "Label16"
        Me.Label16.SetBounds(504, 10, 150, 20)
        Me.Controls.Add(Me.Label16)
        Me.TabPage9.Name = "TabPage9"
        Me.VDiffCambio1.Controls.Add(Me.TabPage9)
        Me.TotaliCurrRR.Name = "TotaliCurrRR"
        Me.TotaliCurrRR.SetBounds(168, 10, 120, 20)
        Me.TabPage9.Controls.Add(Me.TotaliCurrRR)
        Me.DescrRisc.Name = "DescrRisc"
        Me.DescrRisc.SetBounds(454, 10, 120, 20)
        Me.TabPage9.Controls.Add(Me.DescrRisc)
        Me.TotaliEuroRR.Name = "TotaliEuroRR"
        Me.TotaliEuroRR.SetBounds(740, 10, 120, 20)
        Me.TabPage9.Controls.Add(Me.TotaliEuroRR)
        Me.NumRegRisc.Name = "NumRegRisc"
        Me.NumRegRisc.SetBounds(168, 36, 120, 20)
        Me.TabPage9.Controls.Add(Me.NumRegRisc)
        Me.Label62.Name = "Label62"
        Me.Label62.SetBounds(10, 10, 150, 20)
        Me.TabPage9.Controls.Add(Me.Label62)
        Me.CBRiscP.Name = "CBRiscP"
        Me.CBRiscP.SetBounds(454, 36, 200, 21)
        Me.TabPage9.Controls.Add(Me.CBRiscP)
        Me.Label58.Name = "Label58"
        Me.Label58.SetBounds(296, 36, 150, 20)
        Me.TabPage9.Controls.Add(Me.Label58)
        Me.Label59.Name = "Label59"
        Me.Label59.SetBounds(10, 36, 150, 20)
        Me.TabPage9.Controls.Add(Me.Label59)
        Me.Label60.Name = "Label60"
        Me.Label60.SetBounds(296, 10, 150, 20)
        Me.TabPage9.Controls.Add(Me.Label60)
        Me.Label61.Name = "Label61"
        Me.Label61.SetBounds(582, 10, 150, 20)
        Me.TabPage9.Controls.Add(Me.Label61)
        Me.Button6.Name = "Button6"
        Me.Button6.SetBounds(662, 36, 150, 30)
        Me.Button6.Text = "Button6"
        Me.TabPage9.Controls.Add(Me.Button6)
        Me.Button7.Name = "Button7"
        Me.Button7.SetBounds(820, 36, 150, 30)
        Me.Button7.Text = "Button7"
        Me.TabPage9.Controls.Add(Me.Button7)
        Me.Button8.Name = "Button8"
        Me.Button8.SetBounds(10, 72, 150, 30)
        Me.Button8.Text = "Button8"
        Me.TabPage9.Controls.Add(Me.Button8)
        Me.Button9.Name = "Button9"
        Me.Button9.SetBounds(168, 72, 150, 30)
        Me.Button9.Text = "Button9"
        Me.TabPage9.Controls.Add(Me.Button9)
        Me.TabPage5.Name = "TabPage5"
        Me.VDiffCambio1.Controls.Add(Me.TabPage5)
        Me.Command73.Name = "Command73"
        Me.Command73.SetBounds(10, 10, 150, 30)
        Me.TabPage5.Controls.Add(Me.Command73)
        Me.Command74.Name = "Command74"
        Me.Command74.SetBounds(168, 10, 150, 30)
        Me.TabPage5.Controls.Add(Me.Command74)
        Me.Label111.Name = "Label111"
        Me.Label111.SetBounds(326, 10, 150, 20)
        Me.TabPage5.Controls.Add(Me.Label111)
        Me.Label23.Name = "Label23"
        Me.Label23.SetBounds(484, 10, 150, 20)
        Me.TabPage5.Controls.Add(Me.Label23)
        Me.DCButton2.Name = "DCButton2"
        Me.DCButton2.SetBounds(642, 10, 150, 30)
        Me.DCButton2.Text = "DCButton2"
        Me.TabPage5.Controls.Add(Me.DCButton2)
        Me.VDiffCambio.Name = "VDiffCambio"
        Me.VDiffCambio.SetBounds(800, 10, 120, 20)
        Me.TabPage5.Controls.Add(Me.VDiffCambio)
        Me.Text4.Name = "Text4"
        Me.Text4.SetBounds(928, 10, 120, 20)
        Me.TabPage5.Controls.Add(Me.Text4)
        Me.SCambioP.Name = "SCambioP"
        Me.SCambioP.SetBounds(10, 46, 120, 20)
        Me.TabPage5.Controls.Add(Me.SCambioP)
        Me.SCambioA.Name = "SCambioA"
        Me.SCambioA.SetBounds(138, 46, 120, 20)
        Me.TabPage5.Controls.Add(Me.SCambioA)
        Me.VFdoRischiCambioP.Name = "VFdoRischiCambioP"
        Me.VFdoRischiCambioP.SetBounds(266, 46, 120, 20)
        Me.TabPage5.Controls.Add(Me.VFdoRischiCambioP)
        Me.VFdoRischiCambioA.Name = "VFdoRischiCambioA"
        Me.VFdoRischiCambioA.SetBounds(394, 46, 120, 20)
        Me.TabPage5.Controls.Add(Me.VFdoRischiCambioA)
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.SetBounds(680, 46, 120, 20)
        Me.TabPage5.Controls.Add(Me.Descrizione)
        Me.Label18.Name = "Label18"
        Me.Label18.SetBounds(808, 46, 150, 20)
        Me.TabPage5.Controls.Add(Me.Label18)
        Me.DCCommand2.Name = "DCCommand2"
        Me.DCCommand2.SetBounds(10, 72, 150, 30)
        Me.DCCommand2.Text = "DCCommand2"
        Me.TabPage5.Controls.Add(Me.DCCommand2)
        Me.Label19.Name = "Label19"
        Me.Label19.SetBounds(168, 72, 150, 20)
        Me.TabPage5.Controls.Add(Me.Label19)
        Me.Label20.Name = "Label20"
        Me.Label20.SetBounds(326, 72, 150, 20)
        Me.TabPage5.Controls.Add(Me.Label20)
        Me.DCCommand6.Name = "DCCommand6"
        Me.DCCommand6.SetBounds(484, 72, 150, 30)
        Me.DCCommand6.Text = "DCCommand6"
        Me.TabPage5.Controls.Add(Me.DCCommand6)
        Me.Label22.Name = "Label22"
        Me.Label22.SetBounds(642, 72, 150, 20)
        Me.TabPage5.Controls.Add(Me.Label22)
        Me.DCCommand1.Name = "DCCommand1"
        Me.DCCommand1.SetBounds(800, 72, 150, 30)
        Me.DCCommand1.Text = "DCCommand1"
        Me.TabPage5.Controls.Add(Me.DCCommand1)
        Me.DCDataGrid1.Name = "DCDataGrid1"
        Me.DCDataGrid1.SetBounds(10, 134, 1050, 200)
        Me.DCDataGrid1.AllowUserToAddRows = False
        Me.DCDataGrid1.AllowUserToDeleteRows = False
        Me.DCDataGrid1.ReadOnly = True
        Me.TabPage5.Controls.Add(Me.DCDataGrid1)
        Me.Option4.Name = "Option4"
        Me.Option4.SetBounds(10, 108, 180, 20)
        Me.TabPage5.Controls.Add(Me.Option4)
        Me.Option1.Name = "Option1"
        Me.Option1.SetBounds(198, 108, 180, 20)
        Me.TabPage5.Controls.Add(Me.Option1)
        Me.Label17.Name = "Label17"
        Me.Label17.SetBounds(522, 46, 150, 20)
        Me.TabPage5.Controls.Add(Me.Label17)
        Me.TabPage7.Name = "TabPage7"
        Me.VDiffCambio1.Controls.Add(Me.TabPage7)
        Me.DataGridCPO.Name = "DataGridCPO"
        Me.DataGridCPO.SetBounds(10, 190, 1050, 200)
        Me.DataGridCPO.AllowUserToAddRows = False
        Me.DataGridCPO.AllowUserToDeleteRows = False
        Me.DataGridCPO.ReadOnly = True
        Me.TabPage7.Controls.Add(Me.DataGridCPO)
        Me.ButCPO1.Name = "ButCPO1"
        Me.ButCPO1.SetBounds(10, 10, 150, 30)
        Me.ButCPO1.Text = "ButCPO1"
        Me.TabPage7.Controls.Add(Me.ButCPO1)
        Me.Label43.Name = "Label43"
        Me.Label43.SetBounds(168, 10, 150, 20)
        Me.TabPage7.Controls.Add(Me.Label43)
        Me.TextBox1CPO.Name = "TextBox1CPO"
        Me.TextBox1CPO.SetBounds(326, 10, 120, 20)
        Me.TabPage7.Controls.Add(Me.TextBox1CPO)
        Me.BalanceCPO.Name = "BalanceCPO"
        Me.BalanceCPO.SetBounds(454, 10, 120, 20)
        Me.TabPage7.Controls.Add(Me.BalanceCPO)
        Me.SaldoCPO.Name = "SaldoCPO"
        Me.SaldoCPO.SetBounds(582, 10, 120, 20)
        Me.TabPage7.Controls.Add(Me.SaldoCPO)
        Me.TDareCPO.Name = "TDareCPO"
        Me.TDareCPO.SetBounds(868, 10, 120, 20)
        Me.TabPage7.Controls.Add(Me.TDareCPO)
        Me.TAvereCPO.Name = "TAvereCPO"
        Me.TAvereCPO.SetBounds(168, 46, 120, 20)
        Me.TabPage7.Controls.Add(Me.TAvereCPO)
        Me.DescrizioneCPO.Name = "DescrizioneCPO"
        Me.DescrizioneCPO.SetBounds(454, 46, 120, 20)
        Me.TabPage7.Controls.Add(Me.DescrizioneCPO)
        Me.Nr_RecordTCPO.Name = "Nr_RecordTCPO"
        Me.Nr_RecordTCPO.SetBounds(740, 46, 120, 20)
        Me.TabPage7.Controls.Add(Me.Nr_RecordTCPO)
        Me.ButCPO11.Name = "ButCPO11"
        Me.ButCPO11.SetBounds(868, 46, 150, 30)
        Me.ButCPO11.Text = "ButCPO11"
        Me.TabPage7.Controls.Add(Me.ButCPO11)
        Me.ButCPO12.Name = "ButCPO12"
        Me.ButCPO12.SetBounds(10, 82, 150, 30)
        Me.ButCPO12.Text = "ButCPO12"
        Me.TabPage7.Controls.Add(Me.ButCPO12)
        Me.Check2CPO.Name = "Check2CPO"
        Me.Check2CPO.SetBounds(168, 82, 180, 20)
        Me.Check2CPO.Text = "Check2CPO"
        Me.TabPage7.Controls.Add(Me.Check2CPO)
        Me.ButCPO9.Name = "ButCPO9"
        Me.ButCPO9.SetBounds(356, 82, 150, 30)
        Me.TabPage7.Controls.Add(Me.ButCPO9)
        Me.ButCPO2.Name = "ButCPO2"
        Me.ButCPO2.SetBounds(514, 82, 150, 30)
        Me.ButCPO2.Text = "ButCPO2"
        Me.TabPage7.Controls.Add(Me.ButCPO2)
        Me.ButCPO8.Name = "ButCPO8"
        Me.ButCPO8.SetBounds(672, 82, 150, 30)
        Me.ButCPO8.Text = "ButCPO8"
        Me.TabPage7.Controls.Add(Me.ButCPO8)
        Me.ButCPO10.Name = "ButCPO10"
        Me.ButCPO10.SetBounds(830, 82, 150, 30)
        Me.ButCPO10.Text = "ButCPO10"
        Me.TabPage7.Controls.Add(Me.ButCPO10)
        Me.ButCPO7.Name = "ButCPO7"
        Me.ButCPO7.SetBounds(10, 118, 150, 30)
        Me.ButCPO7.Text = "ButCPO7"
        Me.TabPage7.Controls.Add(Me.ButCPO7)
        Me.ButCPO6.Name = "ButCPO6"
        Me.ButCPO6.SetBounds(168, 118, 150, 30)
        Me.ButCPO6.Text = "ButCPO6"
        Me.TabPage7.Controls.Add(Me.ButCPO6)
        Me.ButCPO4.Name = "ButCPO4"
        Me.ButCPO4.SetBounds(326, 118, 150, 30)
        Me.TabPage7.Controls.Add(Me.ButCPO4)
        Me.Label44.Name = "Label44"
        Me.Label44.SetBounds(484, 118, 150, 20)
        Me.TabPage7.Controls.Add(Me.Label44)
        Me.Label45.Name = "Label45"
        Me.Label45.SetBounds(642, 118, 150, 20)
        Me.TabPage7.Controls.Add(Me.Label45)
        Me.Label46.Name = "Label46"
        Me.Label46.SetBounds(800, 118, 150, 20)
        Me.TabPage7.Controls.Add(Me.Label46)
        Me.Label47.Name = "Label47"
        Me.Label47.SetBounds(710, 10, 150, 20)
        Me.TabPage7.Controls.Add(Me.Label47)
        Me.Label48.Name = "Label48"
        Me.Label48.SetBounds(10, 46, 150, 20)
        Me.TabPage7.Controls.Add(Me.Label48)
        Me.Label49.Name = "Label49"
        Me.Label49.SetBounds(296, 46, 150, 20)
        Me.TabPage7.Controls.Add(Me.Label49)
        Me.Label50.Name = "Label50"
        Me.Label50.SetBounds(582, 46, 150, 20)
        Me.TabPage7.Controls.Add(Me.Label50)
        Me.Button2.Name = "Button2"
        Me.Button2.SetBounds(10, 154, 150, 30)
        Me.Button2.Text = "Button2"
        Me.TabPage7.Controls.Add(Me.Button2)
        Me.TabPage6.Name = "TabPage6"
        Me.VDiffCambio1.Controls.Add(Me.TabPage6)
        Me.Nr_RecordC_Trasf.Name = "Nr_RecordC_Trasf"
        Me.Nr_RecordC_Trasf.SetBounds(168, 10, 120, 20)
        Me.TabPage6.Controls.Add(Me.Nr_RecordC_Trasf)
        Me.DescrizioneC_Trasf.Name = "DescrizioneC_Trasf"
        Me.DescrizioneC_Trasf.SetBounds(454, 10, 120, 20)
        Me.TabPage6.Controls.Add(Me.DescrizioneC_Trasf)
        Me.BalanceC_Trasf.Name = "BalanceC_Trasf"
        Me.BalanceC_Trasf.SetBounds(740, 10, 120, 20)
        Me.TabPage6.Controls.Add(Me.BalanceC_Trasf)
        Me.TDareC_Trasf.Name = "TDareC_Trasf"
        Me.TDareC_Trasf.SetBounds(868, 10, 120, 20)
        Me.TabPage6.Controls.Add(Me.TDareC_Trasf)
        Me.TAvereC_Trasf.Name = "TAvereC_Trasf"
        Me.TAvereC_Trasf.SetBounds(10, 36, 120, 20)
        Me.TabPage6.Controls.Add(Me.TAvereC_Trasf)
        Me.Label42.Name = "Label42"
        Me.Label42.SetBounds(296, 10, 150, 20)
        Me.TabPage6.Controls.Add(Me.Label42)
        Me.Command2C_Trasf.Name = "Command2C_Trasf"
        Me.Command2C_Trasf.SetBounds(138, 36, 150, 30)
        Me.Command2C_Trasf.Text = "Command2C_Trasf"
        Me.TabPage6.Controls.Add(Me.Command2C_Trasf)
        Me.Command7C_Trasf.Name = "Command7C_Trasf"
        Me.Command7C_Trasf.SetBounds(296, 36, 150, 30)
        Me.Command7C_Trasf.Text = "Command7C_Trasf"
        Me.TabPage6.Controls.Add(Me.Command7C_Trasf)
        Me.Label38.Name = "Label38"
        Me.Label38.SetBounds(10, 10, 150, 20)
        Me.TabPage6.Controls.Add(Me.Label38)
        Me.Label39.Name = "Label39"
        Me.Label39.SetBounds(582, 10, 150, 20)
        Me.TabPage6.Controls.Add(Me.Label39)
        Me.Label40.Name = "Label40"
        Me.Label40.SetBounds(454, 36, 150, 20)
        Me.TabPage6.Controls.Add(Me.Label40)
        Me.Label41.Name = "Label41"
        Me.Label41.SetBounds(612, 36, 150, 20)
        Me.TabPage6.Controls.Add(Me.Label41)
        Me.Button1.Name = "Button1"
        Me.Button1.SetBounds(770, 36, 150, 30)
        Me.Button1.Text = "Button1"
        Me.TabPage6.Controls.Add(Me.Button1)
        Me.TabPage4.Name = "TabPage4"
        Me.VDiffCambio1.Controls.Add(Me.TabPage4)
        Me.DGAButton11.Name = "DGAButton11"
        Me.DGAButton11.SetBounds(10, 10, 150, 30)
        Me.DGAButton11.Text = "DGAButton11"
        Me.TabPage4.Controls.Add(Me.DGAButton11)
        Me.DGACommand91.Name = "DGACommand91"
        Me.DGACommand91.SetBounds(168, 10, 150, 30)
        Me.DGACommand91.Text = "DGACommand91"
        Me.TabPage4.Controls.Add(Me.DGACommand91)
        Me.DGACommand31.Name = "DGACommand31"
        Me.DGACommand31.SetBounds(326, 10, 150, 30)
        Me.DGACommand31.Text = "DGACommand31"
        Me.TabPage4.Controls.Add(Me.DGACommand31)
        Me.DGACommand81.Name = "DGACommand81"
        Me.DGACommand81.SetBounds(484, 10, 150, 30)
        Me.DGACommand81.Text = "DGACommand81"
        Me.TabPage4.Controls.Add(Me.DGACommand81)
        Me.DGADescrizione1.Name = "DGADescrizione1"
        Me.DGADescrizione1.SetBounds(800, 10, 120, 20)
        Me.TabPage4.Controls.Add(Me.DGADescrizione1)
        Me.DGAsaldoProgetti1.Name = "DGAsaldoProgetti1"
        Me.DGAsaldoProgetti1.SetBounds(928, 10, 120, 20)
        Me.TabPage4.Controls.Add(Me.DGAsaldoProgetti1)
        Me.DGANr_Record1.Name = "DGANr_Record1"
        Me.DGANr_Record1.SetBounds(168, 46, 120, 20)
        Me.TabPage4.Controls.Add(Me.DGANr_Record1)
        Me.Label25.Name = "Label25"
        Me.Label25.SetBounds(10, 46, 150, 20)
        Me.TabPage4.Controls.Add(Me.Label25)
        Me.Label26.Name = "Label26"
        Me.Label26.SetBounds(642, 10, 150, 20)
        Me.TabPage4.Controls.Add(Me.Label26)
        Me.Label27.Name = "Label27"
        Me.Label27.SetBounds(296, 46, 150, 20)
        Me.TabPage4.Controls.Add(Me.Label27)
        Me.TabPage3.Name = "TabPage3"
        Me.VDiffCambio1.Controls.Add(Me.TabPage3)
        Me.DGADCBItem.Name = "DGADCBItem"
        Me.DGADCBItem.SetBounds(10, 10, 200, 21)
        Me.TabPage3.Controls.Add(Me.DGADCBItem)
        Me.Label11.Name = "Label11"
        Me.Label11.SetBounds(218, 10, 150, 20)
        Me.TabPage3.Controls.Add(Me.Label11)
        Me.DGAButton1.Name = "DGAButton1"
        Me.DGAButton1.SetBounds(376, 10, 150, 30)
        Me.DGAButton1.Text = "DGAButton1"
        Me.TabPage3.Controls.Add(Me.DGAButton1)
        Me.DGADataGrid1.Name = "DGADataGrid1"
        Me.DGADataGrid1.SetBounds(10, 98, 1050, 200)
        Me.DGADataGrid1.AllowUserToAddRows = False
        Me.DGADataGrid1.AllowUserToDeleteRows = False
        Me.DGADataGrid1.ReadOnly = True
        Me.TabPage3.Controls.Add(Me.DGADataGrid1)
        Me.DGACommand9.Name = "DGACommand9"
        Me.DGACommand9.SetBounds(534, 10, 150, 30)
        Me.DGACommand9.Text = "DGACommand9"
        Me.TabPage3.Controls.Add(Me.DGACommand9)
        Me.DGACommand3.Name = "DGACommand3"
        Me.DGACommand3.SetBounds(692, 10, 150, 30)
        Me.DGACommand3.Text = "DGACommand3"
        Me.TabPage3.Controls.Add(Me.DGACommand3)
        Me.DGACommand8.Name = "DGACommand8"
        Me.DGACommand8.SetBounds(850, 10, 150, 30)
        Me.DGACommand8.Text = "DGACommand8"
        Me.TabPage3.Controls.Add(Me.DGACommand8)
        Me.DGADescrizione.Name = "DGADescrizione"
        Me.DGADescrizione.SetBounds(168, 46, 120, 20)
        Me.TabPage3.Controls.Add(Me.DGADescrizione)
        Me.DGAsaldoProgetti.Name = "DGAsaldoProgetti"
        Me.DGAsaldoProgetti.SetBounds(296, 46, 120, 20)
        Me.TabPage3.Controls.Add(Me.DGAsaldoProgetti)
        Me.DGANr_Record.Name = "DGANr_Record"
        Me.DGANr_Record.SetBounds(582, 46, 120, 20)
        Me.TabPage3.Controls.Add(Me.DGANr_Record)
        Me.Label12.Name = "Label12"
        Me.Label12.SetBounds(424, 46, 150, 20)
        Me.TabPage3.Controls.Add(Me.Label12)
        Me.Label14.Name = "Label14"
        Me.Label14.SetBounds(10, 46, 150, 20)
        Me.TabPage3.Controls.Add(Me.Label14)
        Me.Label15.Name = "Label15"
        Me.Label15.SetBounds(710, 46, 150, 20)
        Me.TabPage3.Controls.Add(Me.Label15)
        Me.TabPage2.Name = "TabPage2"
        Me.VDiffCambio1.Controls.Add(Me.TabPage2)
        Me.DataGridGV.Name = "DataGridGV"
        Me.DataGridGV.SetBounds(10, 161, 1050, 200)
        Me.DataGridGV.AllowUserToAddRows = False
        Me.DataGridGV.AllowUserToDeleteRows = False
        Me.DataGridGV.ReadOnly = True
        Me.TabPage2.Controls.Add(Me.DataGridGV)
        Me.TassoCambio.Name = "TassoCambio"
        Me.TassoCambio.SetBounds(168, 10, 120, 20)
        Me.TabPage2.Controls.Add(Me.TassoCambio)
        Me.BalanceGV.Name = "BalanceGV"
        Me.BalanceGV.SetBounds(296, 10, 120, 20)
        Me.TabPage2.Controls.Add(Me.BalanceGV)
        Me.SaldoGV.Name = "SaldoGV"
        Me.SaldoGV.SetBounds(424, 10, 120, 20)
        Me.TabPage2.Controls.Add(Me.SaldoGV)
        Me.TDareGV.Name = "TDareGV"
        Me.TDareGV.SetBounds(710, 10, 120, 20)
        Me.TabPage2.Controls.Add(Me.TDareGV)
        Me.TAvereGV.Name = "TAvereGV"
        Me.TAvereGV.SetBounds(168, 36, 120, 20)
        Me.TabPage2.Controls.Add(Me.TAvereGV)
        Me.DescrizioneGV.Name = "DescrizioneGV"
        Me.DescrizioneGV.SetBounds(454, 36, 120, 20)
        Me.TabPage2.Controls.Add(Me.DescrizioneGV)
        Me.Nr_RecordTGV.Name = "Nr_RecordTGV"
        Me.Nr_RecordTGV.SetBounds(740, 36, 120, 20)
        Me.TabPage2.Controls.Add(Me.Nr_RecordTGV)
        Me.Label28.Name = "Label28"
        Me.Label28.SetBounds(10, 10, 150, 20)
        Me.TabPage2.Controls.Add(Me.Label28)
        Me.DcDest.Name = "DcDest"
        Me.DcDest.SetBounds(10, 62, 200, 21)
        Me.TabPage2.Controls.Add(Me.DcDest)
        Me.DCOr.Name = "DCOr"
        Me.DCOr.SetBounds(218, 62, 200, 21)
        Me.TabPage2.Controls.Add(Me.DCOr)
        Me.Label29.Name = "Label29"
        Me.Label29.SetBounds(426, 62, 150, 20)
        Me.TabPage2.Controls.Add(Me.Label29)
        Me.Label30.Name = "Label30"
        Me.Label30.SetBounds(584, 62, 150, 20)
        Me.TabPage2.Controls.Add(Me.Label30)
        Me.Check2.Name = "Check2"
        Me.Check2.SetBounds(742, 62, 180, 20)
        Me.Check2.Text = "Check2"
        Me.TabPage2.Controls.Add(Me.Check2)
        Me.Label31.Name = "Label31"
        Me.Label31.SetBounds(10, 89, 150, 20)
        Me.TabPage2.Controls.Add(Me.Label31)
        Me.Label32.Name = "Label32"
        Me.Label32.SetBounds(168, 89, 150, 20)
        Me.TabPage2.Controls.Add(Me.Label32)
        Me.Label33.Name = "Label33"
        Me.Label33.SetBounds(326, 89, 150, 20)
        Me.TabPage2.Controls.Add(Me.Label33)
        Me.Label34.Name = "Label34"
        Me.Label34.SetBounds(552, 10, 150, 20)
        Me.TabPage2.Controls.Add(Me.Label34)
        Me.Label35.Name = "Label35"
        Me.Label35.SetBounds(10, 36, 150, 20)
        Me.TabPage2.Controls.Add(Me.Label35)
        Me.Label36.Name = "Label36"
        Me.Label36.SetBounds(296, 36, 150, 20)
        Me.TabPage2.Controls.Add(Me.Label36)
        Me.Label37.Name = "Label37"
        Me.Label37.SetBounds(582, 36, 150, 20)
        Me.TabPage2.Controls.Add(Me.Label37)
        Me.Button8GV.Name = "Button8GV"
        Me.Button8GV.SetBounds(484, 89, 150, 30)
        Me.Button8GV.Text = "Button8GV"
        Me.TabPage2.Controls.Add(Me.Button8GV)
        Me.Button1GV.Name = "Button1GV"
        Me.Button1GV.SetBounds(642, 89, 150, 30)
        Me.Button1GV.Text = "Button1GV"
        Me.TabPage2.Controls.Add(Me.Button1GV)
        Me.Button10GV.Name = "Button10GV"
        Me.Button10GV.SetBounds(800, 89, 150, 30)
        Me.Button10GV.Text = "Button10GV"
        Me.TabPage2.Controls.Add(Me.Button10GV)
        Me.Button2GV.Name = "Button2GV"
        Me.Button2GV.SetBounds(10, 125, 150, 30)
        Me.Button2GV.Text = "Button2GV"
        Me.TabPage2.Controls.Add(Me.Button2GV)
        Me.TabPage1.Name = "TabPage1"
        Me.VDiffCambio1.Controls.Add(Me.TabPage1)
        Me.DataGridCCG.Name = "DataGridCCG"
        Me.DataGridCCG.SetBounds(10, 98, 1050, 200)
        Me.DataGridCCG.AllowUserToAddRows = False
        Me.DataGridCCG.AllowUserToDeleteRows = False
        Me.DataGridCCG.ReadOnly = True
        Me.TabPage1.Controls.Add(Me.DataGridCCG)
        Me.DCBLineCCG.Name = "DCBLineCCG"
        Me.DCBLineCCG.SetBounds(168, 10, 200, 21)
        Me.TabPage1.Controls.Add(Me.DCBLineCCG)
        Me.Command8.Name = "Command8"
        Me.Command8.SetBounds(376, 10, 150, 30)
        Me.Command8.Text = "Command8"
        Me.TabPage1.Controls.Add(Me.Command8)
        Me.Label13.Name = "Label13"
        Me.Label13.SetBounds(10, 10, 150, 20)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.Button3CCG.Name = "Button3CCG"
        Me.Button3CCG.SetBounds(534, 10, 150, 30)
        Me.Button3CCG.Text = "Button3CCG"
        Me.TabPage1.Controls.Add(Me.Button3CCG)
        Me.ButtonCCG.Name = "ButtonCCG"
        Me.ButtonCCG.SetBounds(692, 10, 150, 30)
        Me.ButtonCCG.Text = "ButtonCCG"
        Me.TabPage1.Controls.Add(Me.ButtonCCG)
        Me.TDareCCG.Name = "TDareCCG"
        Me.TDareCCG.SetBounds(850, 10, 120, 20)
        Me.TabPage1.Controls.Add(Me.TDareCCG)
        Me.DescrizioneCCG.Name = "DescrizioneCCG"
        Me.DescrizioneCCG.SetBounds(168, 46, 120, 20)
        Me.TabPage1.Controls.Add(Me.DescrizioneCCG)
        Me.Nr_RecordTCCG.Name = "Nr_RecordTCCG"
        Me.Nr_RecordTCCG.SetBounds(454, 46, 120, 20)
        Me.TabPage1.Controls.Add(Me.Nr_RecordTCCG)
        Me.TDareConvCCG.Name = "TDareConvCCG"
        Me.TDareConvCCG.SetBounds(582, 46, 120, 20)
        Me.TabPage1.Controls.Add(Me.TDareConvCCG)
        Me.TDareEuroCCG.Name = "TDareEuroCCG"
        Me.TDareEuroCCG.SetBounds(868, 46, 120, 20)
        Me.TabPage1.Controls.Add(Me.TDareEuroCCG)
        Me.SaldoCCG.Name = "SaldoCCG"
        Me.SaldoCCG.SetBounds(10, 72, 120, 20)
        Me.TabPage1.Controls.Add(Me.SaldoCCG)
        Me.Label3.Name = "Label3"
        Me.Label3.SetBounds(710, 46, 150, 20)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.Label4.Name = "Label4"
        Me.Label4.SetBounds(138, 72, 150, 20)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.Label5.Name = "Label5"
        Me.Label5.SetBounds(296, 72, 150, 20)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.Label6.Name = "Label6"
        Me.Label6.SetBounds(454, 72, 150, 20)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.Label2.Name = "Label2"
        Me.Label2.SetBounds(10, 46, 150, 20)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.Label9.Name = "Label9"
        Me.Label9.SetBounds(296, 46, 150, 20)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage8.Name = "TabPage8"
        Me.VDiffCambio1.Controls.Add(Me.TabPage8)
        Me.CheckHQNGO.Name = "CheckHQNGO"
        Me.CheckHQNGO.SetBounds(10, 10, 180, 20)
        Me.CheckHQNGO.Text = "CheckHQNGO"
        Me.TabPage8.Controls.Add(Me.CheckHQNGO)
        Me.Label57.Name = "Label57"
        Me.Label57.SetBounds(198, 10, 150, 20)
        Me.TabPage8.Controls.Add(Me.Label57)
        Me.CheckHQ.Name = "CheckHQ"
        Me.CheckHQ.SetBounds(356, 10, 180, 20)
        Me.CheckHQ.Text = "CheckHQ"
        Me.TabPage8.Controls.Add(Me.CheckHQ)
        Me.Label56.Name = "Label56"
        Me.Label56.SetBounds(544, 10, 150, 20)
        Me.TabPage8.Controls.Add(Me.Label56)
        Me.CheckFLErr.Name = "CheckFLErr"
        Me.CheckFLErr.SetBounds(702, 10, 180, 20)
        Me.CheckFLErr.Text = "CheckFLErr"
        Me.TabPage8.Controls.Add(Me.CheckFLErr)
        Me.Label55.Name = "Label55"
        Me.Label55.SetBounds(890, 10, 150, 20)
        Me.TabPage8.Controls.Add(Me.Label55)
        Me.CheckCf.Name = "CheckCf"
        Me.CheckCf.SetBounds(10, 36, 180, 20)
        Me.CheckCf.Text = "CheckCf"
        Me.TabPage8.Controls.Add(Me.CheckCf)
        Me.Label54.Name = "Label54"
        Me.Label54.SetBounds(198, 36, 150, 20)
        Me.TabPage8.Controls.Add(Me.Label54)
        Me.Label53.Name = "Label53"
        Me.Label53.SetBounds(356, 36, 150, 20)
        Me.TabPage8.Controls.Add(Me.Label53)
        Me.Button3.Name = "Button3"
        Me.Button3.SetBounds(514, 36, 150, 30)
        Me.Button3.Text = "Button3"
        Me.TabPage8.Controls.Add(Me.Button3)
        Me.Button4.Name = "Button4"
        Me.Button4.SetBounds(672, 36, 150, 30)
        Me.Button4.Text = "Button4"
        Me.TabPage8.Controls.Add(Me.Button4)
        Me.Button5.Name = "Button5"
        Me.Button5.SetBounds(830, 36, 150, 30)
        Me.Button5.Text = "Button5"
        Me.TabPage8.Controls.Add(Me.Button5)
        Me.DescrizioneCF.Name = "DescrizioneCF"
        Me.DescrizioneCF.SetBounds(168, 72, 120, 20)
        Me.TabPage8.Controls.Add(Me.DescrizioneCF)
        Me.NrRegCheckF.Name = "NrRegCheckF"
        Me.NrRegCheckF.SetBounds(454, 72, 120, 20)
        Me.TabPage8.Controls.Add(Me.NrRegCheckF)
        Me.Label51.Name = "Label51"
        Me.Label51.SetBounds(10, 72, 150, 20)
        Me.TabPage8.Controls.Add(Me.Label51)
        Me.Label52.Name = "Label52"
        Me.Label52.SetBounds(296, 72, 150, 20)
        Me.TabPage8.Controls.Add(Me.Label52)
        Me.VDiffCambio1.Name = "VDiffCambio1"
        Me.VDiffCambio1.SetBounds(5, 126, 1090, 822)
        Me.Controls.Add(Me.VDiffCambio1)
        Me.DataGridCheckF.Name = "DataGridCheckF"
        Me.DataGridCheckF.SetBounds(10, 108, 1050, 200)
        Me.DataGridCheckF.AllowUserToAddRows = False
        Me.DataGridCheckF.AllowUserToDeleteRows = False
        Me.DataGridCheckF.ReadOnly = True
        Me.TabPage8.Controls.Add(Me.DataGridCheckF)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.SetBounds(10, 314, 1050, 200)
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.ReadOnly = True
        Me.TabPage8.Controls.Add(Me.DataGrid1)
        Me.DataGridC_Trasf.Name = "DataGridC_Trasf"
        Me.DataGridC_Trasf.SetBounds(10, 72, 1050, 200)
        Me.DataGridC_Trasf.AllowUserToAddRows = False
        Me.DataGridC_Trasf.AllowUserToDeleteRows = False
        Me.DataGridC_Trasf.ReadOnly = True
        Me.TabPage6.Controls.Add(Me.DataGridC_Trasf)
        Me.DataGridRisc.Name = "DataGridRisc"
        Me.DataGridRisc.SetBounds(10, 108, 1050, 200)
        Me.DataGridRisc.AllowUserToAddRows = False
        Me.DataGridRisc.AllowUserToDeleteRows = False
        Me.DataGridRisc.ReadOnly = True
        Me.TabPage9.Controls.Add(Me.DataGridRisc)
        Me.Button13.Name = "Button13"
        Me.Button13.SetBounds(582, 72, 150, 30)
        Me.TabPage8.Controls.Add(Me.Button13)
        Me.TabPage10.Name = "TabPage10"
        Me.VDiffCambio1.Controls.Add(Me.TabPage10)
        Me.Nr_RecordCtc.Name = "Nr_RecordCtc"
        Me.Nr_RecordCtc.SetBounds(168, 10, 120, 20)
        Me.TabPage10.Controls.Add(Me.Nr_RecordCtc)
        Me.DescrizioneChiusuraCT.Name = "DescrizioneChiusuraCT"
        Me.DescrizioneChiusuraCT.SetBounds(454, 10, 120, 20)
        Me.TabPage10.Controls.Add(Me.DescrizioneChiusuraCT)
        Me.Label63.Name = "Label63"
        Me.Label63.SetBounds(296, 10, 150, 20)
        Me.TabPage10.Controls.Add(Me.Label63)
        Me.Button10.Name = "Button10"
        Me.Button10.SetBounds(582, 10, 150, 30)
        Me.Button10.Text = "Button10"
        Me.TabPage10.Controls.Add(Me.Button10)
        Me.Button11.Name = "Button11"
        Me.Button11.SetBounds(740, 10, 150, 30)
        Me.Button11.Text = "Button11"
        Me.TabPage10.Controls.Add(Me.Button11)
        Me.Label64.Name = "Label64"
        Me.Label64.SetBounds(10, 10, 150, 20)
        Me.TabPage10.Controls.Add(Me.Label64)
        Me.Button12.Name = "Button12"
        Me.Button12.SetBounds(898, 10, 150, 30)
        Me.Button12.Text = "Button12"
        Me.TabPage10.Controls.Add(Me.Button12)
        Me.DataGridCApp.Name = "DataGridCApp"
        Me.DataGridCApp.SetBounds(10, 98, 1050, 200)
        Me.DataGridCApp.AllowUserToAddRows = False
        Me.DataGridCApp.AllowUserToDeleteRows = False
        Me.DataGridCApp.ReadOnly = True
        Me.TabPage10.Controls.Add(Me.DataGridCApp)
        Me.BalanceCtc.Name = "BalanceCtc"
        Me.BalanceCtc.SetBounds(10, 46, 120, 20)
        Me.TabPage10.Controls.Add(Me.BalanceCtc)
        Me.TDareCtc.Name = "TDareCtc"
        Me.TDareCtc.SetBounds(296, 46, 120, 20)
        Me.TabPage10.Controls.Add(Me.TDareCtc)
        Me.TAvereCtc.Name = "TAvereCtc"
        Me.TAvereCtc.SetBounds(582, 46, 120, 20)
        Me.TabPage10.Controls.Add(Me.TAvereCtc)
        Me.Label65.Name = "Label65"
        Me.Label65.SetBounds(710, 46, 150, 20)
        Me.TabPage10.Controls.Add(Me.Label65)
        Me.Label67.Name = "Label67"
        Me.Label67.SetBounds(138, 46, 150, 20)
        Me.TabPage10.Controls.Add(Me.Label67)
        Me.Label68.Name = "Label68"
        Me.Label68.SetBounds(424, 46, 150, 20)
        Me.TabPage10.Controls.Add(Me.Label68)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.SetBounds(10, 304, 1050, 16)
        Me.TabPage10.Controls.Add(Me.ProgressBar2)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.SetBounds(868, 46, 180, 20)
        Me.CheckBox1.Text = "CheckBox1"
        Me.TabPage10.Controls.Add(Me.CheckBox1)
        Me.Label73.Name = "Label73"
        Me.Label73.SetBounds(10, 72, 150, 20)
        Me.TabPage10.Controls.Add(Me.Label73)
        Me.contoFdoRischiCambioP.Name = "contoFdoRischiCambioP"
        Me.contoFdoRischiCambioP.SetBounds(168, 72, 120, 20)
        Me.TabPage10.Controls.Add(Me.contoFdoRischiCambioP)
        Me.contoFdoRischiCambioA.Name = "contoFdoRischiCambioA"
        Me.contoFdoRischiCambioA.SetBounds(296, 72, 120, 20)
        Me.TabPage10.Controls.Add(Me.contoFdoRischiCambioA)
        Me.TabPage12.Name = "TabPage12"
        Me.VDiffCambio1.Controls.Add(Me.TabPage12)
        Me.DataGridDiffC.Name = "DataGridDiffC"
        Me.DataGridDiffC.SetBounds(10, 170, 1050, 200)
        Me.DataGridDiffC.AllowUserToAddRows = False
        Me.DataGridDiffC.AllowUserToDeleteRows = False
        Me.DataGridDiffC.ReadOnly = True
        Me.TabPage12.Controls.Add(Me.DataGridDiffC)
        Me.Button20.Name = "Button20"
        Me.Button20.SetBounds(10, 10, 150, 30)
        Me.Button20.Text = "Button20"
        Me.TabPage12.Controls.Add(Me.Button20)
        Me.Button21.Name = "Button21"
        Me.Button21.SetBounds(168, 10, 150, 30)
        Me.Button21.Text = "Button21"
        Me.TabPage12.Controls.Add(Me.Button21)
        Me.Button22.Name = "Button22"
        Me.Button22.SetBounds(326, 10, 150, 30)
        Me.Button22.Text = "Button22"
        Me.TabPage12.Controls.Add(Me.Button22)
        Me.Button23.Name = "Button23"
        Me.Button23.SetBounds(484, 10, 150, 30)
        Me.Button23.Text = "Button23"
        Me.TabPage12.Controls.Add(Me.Button23)
        Me.Label75.Name = "Label75"
        Me.Label75.SetBounds(642, 10, 150, 20)
        Me.TabPage12.Controls.Add(Me.Label75)
        Me.DifC1.Name = "DifC1"
        Me.DifC1.SetBounds(800, 10, 120, 20)
        Me.TabPage12.Controls.Add(Me.DifC1)
        Me.Text41.Name = "Text41"
        Me.Text41.SetBounds(928, 10, 120, 20)
        Me.TabPage12.Controls.Add(Me.Text41)
        Me.SCambioP1.Name = "SCambioP1"
        Me.SCambioP1.SetBounds(10, 46, 120, 20)
        Me.TabPage12.Controls.Add(Me.SCambioP1)
        Me.SCambioA1.Name = "SCambioA1"
        Me.SCambioA1.SetBounds(138, 46, 120, 20)
        Me.TabPage12.Controls.Add(Me.SCambioA1)
        Me.VFdoRischiCambioP1.Name = "VFdoRischiCambioP1"
        Me.VFdoRischiCambioP1.SetBounds(266, 46, 120, 20)
        Me.TabPage12.Controls.Add(Me.VFdoRischiCambioP1)
        Me.Label76.Name = "Label76"
        Me.Label76.SetBounds(394, 46, 150, 20)
        Me.TabPage12.Controls.Add(Me.Label76)
        Me.Label77.Name = "Label77"
        Me.Label77.SetBounds(552, 46, 150, 20)
        Me.TabPage12.Controls.Add(Me.Label77)
        Me.Label78.Name = "Label78"
        Me.Label78.SetBounds(710, 46, 150, 20)
        Me.TabPage12.Controls.Add(Me.Label78)
        Me.Label79.Name = "Label79"
        Me.Label79.SetBounds(868, 46, 150, 20)
        Me.TabPage12.Controls.Add(Me.Label79)
        Me.DescrizioneGCaFdo.Name = "DescrizioneGCaFdo"
        Me.DescrizioneGCaFdo.SetBounds(168, 72, 120, 20)
        Me.TabPage12.Controls.Add(Me.DescrizioneGCaFdo)
        Me.Label74.Name = "Label74"
        Me.Label74.SetBounds(10, 72, 150, 20)
        Me.TabPage12.Controls.Add(Me.Label74)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.SetBounds(296, 72, 180, 20)
        Me.TabPage12.Controls.Add(Me.CheckBox4)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.SetBounds(484, 72, 180, 20)
        Me.TabPage12.Controls.Add(Me.CheckBox3)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.SetBounds(672, 72, 180, 20)
        Me.TabPage12.Controls.Add(Me.CheckBox2)
        Me.DataGridDiffCComp.Name = "DataGridDiffCComp"
        Me.DataGridDiffCComp.SetBounds(10, 376, 1050, 200)
        Me.DataGridDiffCComp.AllowUserToAddRows = False
        Me.DataGridDiffCComp.AllowUserToDeleteRows = False
        Me.DataGridDiffCComp.ReadOnly = True
        Me.TabPage12.Controls.Add(Me.DataGridDiffCComp)
        Me.DataGridDiffCCompPr.Name = "DataGridDiffCCompPr"
        Me.DataGridDiffCCompPr.SetBounds(10, 582, 1050, 200)
        Me.DataGridDiffCCompPr.AllowUserToAddRows = False
        Me.DataGridDiffCCompPr.AllowUserToDeleteRows = False
        Me.DataGridDiffCCompPr.ReadOnly = True
        Me.TabPage12.Controls.Add(Me.DataGridDiffCCompPr)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.SetBounds(860, 72, 180, 20)
        Me.TabPage12.Controls.Add(Me.CheckBox5)
        Me.Button24.Name = "Button24"
        Me.Button24.SetBounds(10, 98, 150, 30)
        Me.TabPage12.Controls.Add(Me.Button24)
        Me.Button25.Name = "Button25"
        Me.Button25.SetBounds(168, 98, 150, 30)
        Me.TabPage12.Controls.Add(Me.Button25)
        Me.VDiffiCambiNr.Name = "VDiffiCambiNr"
        Me.VDiffiCambiNr.SetBounds(326, 98, 120, 20)
        Me.TabPage12.Controls.Add(Me.VDiffiCambiNr)
        Me.Label80.Name = "Label80"
        Me.Label80.SetBounds(454, 98, 150, 20)
        Me.TabPage12.Controls.Add(Me.Label80)
        Me.Button26.Name = "Button26"
        Me.Button26.SetBounds(612, 98, 150, 30)
        Me.TabPage12.Controls.Add(Me.Button26)
        Me.Button27.Name = "Button27"
        Me.Button27.SetBounds(770, 98, 150, 30)
        Me.Button27.Text = "Button27"
        Me.TabPage12.Controls.Add(Me.Button27)
        Me.CheckAper.Name = "CheckAper"
        Me.CheckAper.SetBounds(10, 134, 180, 20)
        Me.CheckAper.Text = "CheckAper"
        Me.TabPage12.Controls.Add(Me.CheckAper)
        Me.Label24.Name = "Label24"
        Me.Label24.SetBounds(198, 134, 150, 20)
        Me.TabPage12.Controls.Add(Me.Label24)
        Me.Button28.Name = "Button28"
        Me.Button28.SetBounds(356, 134, 150, 30)
        Me.TabPage12.Controls.Add(Me.Button28)
        Me.Button29.Name = "Button29"
        Me.Button29.SetBounds(514, 134, 150, 30)
        Me.TabPage12.Controls.Add(Me.Button29)
        Me.TabPage13.Name = "TabPage13"
        Me.VDiffCambio1.Controls.Add(Me.TabPage13)
        Me.Button30.Name = "Button30"
        Me.Button30.SetBounds(10, 10, 150, 30)
        Me.Button30.Text = "Button30"
        Me.TabPage13.Controls.Add(Me.Button30)
        Me.Button31.Name = "Button31"
        Me.Button31.SetBounds(168, 10, 150, 30)
        Me.Button31.Text = "Button31"
        Me.TabPage13.Controls.Add(Me.Button31)
        Me.Button32.Name = "Button32"
        Me.Button32.SetBounds(326, 10, 150, 30)
        Me.Button32.Text = "Button32"
        Me.TabPage13.Controls.Add(Me.Button32)
        Me.DescrizioneChiusuraCPr_Cr.Name = "DescrizioneChiusuraCPr_Cr"
        Me.DescrizioneChiusuraCPr_Cr.SetBounds(642, 10, 120, 20)
        Me.TabPage13.Controls.Add(Me.DescrizioneChiusuraCPr_Cr)
        Me.Label81.Name = "Label81"
        Me.Label81.SetBounds(484, 10, 150, 20)
        Me.TabPage13.Controls.Add(Me.Label81)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.SetBounds(770, 10, 120, 20)
        Me.TabPage13.Controls.Add(Me.TextBox3)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.SetBounds(898, 10, 120, 20)
        Me.TabPage13.Controls.Add(Me.TextBox2)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.SetBounds(10, 46, 120, 20)
        Me.TabPage13.Controls.Add(Me.TextBox1)
        Me.ButCPO3.Name = "ButCPO3"
        Me.ButCPO3.SetBounds(138, 46, 150, 30)
        Me.TabPage13.Controls.Add(Me.ButCPO3)
        Me.CBDiffCambiNR.Name = "CBDiffCambiNR"
        Me.CBDiffCambiNR.SetBounds(454, 46, 200, 21)
        Me.TabPage13.Controls.Add(Me.CBDiffCambiNR)
        Me.Label82.Name = "Label82"
        Me.Label82.SetBounds(296, 46, 150, 20)
        Me.TabPage13.Controls.Add(Me.Label82)
        Me.DataGridDif2.Name = "DataGridDif2"
        Me.DataGridDif2.SetBounds(10, 108, 1050, 200)
        Me.DataGridDif2.AllowUserToAddRows = False
        Me.DataGridDif2.AllowUserToDeleteRows = False
        Me.DataGridDif2.ReadOnly = True
        Me.TabPage13.Controls.Add(Me.DataGridDif2)
        Me.Command62.Name = "Command62"
        Me.Command62.SetBounds(662, 46, 150, 30)
        Me.TabPage13.Controls.Add(Me.Command62)
        Me.Command84.Name = "Command84"
        Me.Command84.SetBounds(820, 46, 150, 30)
        Me.TabPage13.Controls.Add(Me.Command84)
        Me.Check3.Name = "Check3"
        Me.Check3.SetBounds(10, 82, 180, 20)
        Me.Check3.Text = "Check3"
        Me.TabPage13.Controls.Add(Me.Check3)
        Me.Label83.Name = "Label83"
        Me.Label83.SetBounds(198, 82, 150, 20)
        Me.TabPage13.Controls.Add(Me.Label83)
        Me.TabPage14.Name = "TabPage14"
        Me.VDiffCambio1.Controls.Add(Me.TabPage14)
        Me.Button37.Name = "Button37"
        Me.Button37.SetBounds(10, 10, 150, 30)
        Me.TabPage14.Controls.Add(Me.Button37)
        Me.DataGridCaOng.Name = "DataGridCaOng"
        Me.DataGridCaOng.SetBounds(10, 108, 1050, 200)
        Me.DataGridCaOng.AllowUserToAddRows = False
        Me.DataGridCaOng.AllowUserToDeleteRows = False
        Me.DataGridCaOng.ReadOnly = True
        Me.TabPage14.Controls.Add(Me.DataGridCaOng)
        Me.Button34.Name = "Button34"
        Me.Button34.SetBounds(168, 10, 150, 30)
        Me.Button34.Text = "Button34"
        Me.TabPage14.Controls.Add(Me.Button34)
        Me.Button35.Name = "Button35"
        Me.Button35.SetBounds(326, 10, 150, 30)
        Me.Button35.Text = "Button35"
        Me.TabPage14.Controls.Add(Me.Button35)
        Me.Button36.Name = "Button36"
        Me.Button36.SetBounds(484, 10, 150, 30)
        Me.Button36.Text = "Button36"
        Me.TabPage14.Controls.Add(Me.Button36)
        Me.DescrizioneCaONG.Name = "DescrizioneCaONG"
        Me.DescrizioneCaONG.SetBounds(800, 10, 120, 20)
        Me.TabPage14.Controls.Add(Me.DescrizioneCaONG)
        Me.Label84.Name = "Label84"
        Me.Label84.SetBounds(642, 10, 150, 20)
        Me.TabPage14.Controls.Add(Me.Label84)
        Me.TOneriSGSel.Name = "TOneriSGSel"
        Me.TOneriSGSel.SetBounds(928, 10, 120, 20)
        Me.TabPage14.Controls.Add(Me.TOneriSGSel)
        Me.TOneriSG.Name = "TOneriSG"
        Me.TOneriSG.SetBounds(10, 46, 120, 20)
        Me.TabPage14.Controls.Add(Me.TOneriSG)
        Me.Label86.Name = "Label86"
        Me.Label86.SetBounds(138, 46, 150, 20)
        Me.TabPage14.Controls.Add(Me.Label86)
        Me.Label87.Name = "Label87"
        Me.Label87.SetBounds(296, 46, 150, 20)
        Me.TabPage14.Controls.Add(Me.Label87)
        Me.CreditCaOng.Name = "CreditCaOng"
        Me.CreditCaOng.SetBounds(454, 46, 120, 20)
        Me.TabPage14.Controls.Add(Me.CreditCaOng)
        Me.Button38.Name = "Button38"
        Me.Button38.SetBounds(582, 46, 150, 30)
        Me.TabPage14.Controls.Add(Me.Button38)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.SetBounds(740, 46, 200, 21)
        Me.TabPage14.Controls.Add(Me.DataCombo2)
        Me.RadioB1.Name = "RadioB1"
        Me.RadioB1.SetBounds(10, 82, 180, 20)
        Me.TabPage14.Controls.Add(Me.RadioB1)
        Me.RadioB3.Name = "RadioB3"
        Me.RadioB3.SetBounds(198, 82, 180, 20)
        Me.TabPage14.Controls.Add(Me.RadioB3)
        Me.RadioB2.Name = "RadioB2"
        Me.RadioB2.SetBounds(386, 82, 180, 20)
        Me.TabPage14.Controls.Add(Me.RadioB2)
        Me.RadioB4.Name = "RadioB4"
        Me.RadioB4.SetBounds(574, 82, 180, 20)
        Me.TabPage14.Controls.Add(Me.RadioB4)
        Me.TOneriSGV.Name = "TOneriSGV"
        Me.TOneriSGV.SetBounds(762, 82, 120, 20)
        Me.TabPage14.Controls.Add(Me.TOneriSGV)
        Me.Label85.Name = "Label85"
        Me.Label85.SetBounds(890, 82, 150, 20)
        Me.TabPage14.Controls.Add(Me.Label85)
        Me.TabPage15.Name = "TabPage15"
        Me.VDiffCambio1.Controls.Add(Me.TabPage15)
        Me.EcaOngCur.Name = "EcaOngCur"
        Me.EcaOngCur.SetBounds(10, 10, 120, 20)
        Me.TabPage15.Controls.Add(Me.EcaOngCur)
        Me.Label88.Name = "Label88"
        Me.Label88.SetBounds(138, 10, 150, 20)
        Me.TabPage15.Controls.Add(Me.Label88)
        Me.Button39.Name = "Button39"
        Me.Button39.SetBounds(296, 10, 150, 30)
        Me.TabPage15.Controls.Add(Me.Button39)
        Me.TEcaOngSel.Name = "TEcaOngSel"
        Me.TEcaOngSel.SetBounds(454, 10, 120, 20)
        Me.TabPage15.Controls.Add(Me.TEcaOngSel)
        Me.EcaOngEuro.Name = "EcaOngEuro"
        Me.EcaOngEuro.SetBounds(582, 10, 120, 20)
        Me.TabPage15.Controls.Add(Me.EcaOngEuro)
        Me.Label89.Name = "Label89"
        Me.Label89.SetBounds(710, 10, 150, 20)
        Me.TabPage15.Controls.Add(Me.Label89)
        Me.Label90.Name = "Label90"
        Me.Label90.SetBounds(868, 10, 150, 20)
        Me.TabPage15.Controls.Add(Me.Label90)
        Me.Button40.Name = "Button40"
        Me.Button40.SetBounds(10, 46, 150, 30)
        Me.TabPage15.Controls.Add(Me.Button40)
        Me.DataGrGaOng1.Name = "DataGrGaOng1"
        Me.DataGrGaOng1.SetBounds(10, 118, 1050, 200)
        Me.DataGrGaOng1.AllowUserToAddRows = False
        Me.DataGrGaOng1.AllowUserToDeleteRows = False
        Me.DataGrGaOng1.ReadOnly = True
        Me.TabPage15.Controls.Add(Me.DataGrGaOng1)
        Me.Button41.Name = "Button41"
        Me.Button41.SetBounds(168, 46, 150, 30)
        Me.Button41.Text = "Button41"
        Me.TabPage15.Controls.Add(Me.Button41)
        Me.Button42.Name = "Button42"
        Me.Button42.SetBounds(326, 46, 150, 30)
        Me.Button42.Text = "Button42"
        Me.TabPage15.Controls.Add(Me.Button42)
        Me.Button43.Name = "Button43"
        Me.Button43.SetBounds(484, 46, 150, 30)
        Me.Button43.Text = "Button43"
        Me.TabPage15.Controls.Add(Me.Button43)
        Me.DescrEcaOng.Name = "DescrEcaOng"
        Me.DescrEcaOng.SetBounds(800, 46, 120, 20)
        Me.TabPage15.Controls.Add(Me.DescrEcaOng)
        Me.Label91.Name = "Label91"
        Me.Label91.SetBounds(642, 46, 150, 20)
        Me.TabPage15.Controls.Add(Me.Label91)
        Me.DebitCaOng.Name = "DebitCaOng"
        Me.DebitCaOng.SetBounds(928, 46, 120, 20)
        Me.TabPage15.Controls.Add(Me.DebitCaOng)
        Me.T_ContoOneriOng.Name = "T_ContoOneriOng"
        Me.T_ContoOneriOng.SetBounds(10, 82, 120, 20)
        Me.TabPage15.Controls.Add(Me.T_ContoOneriOng)
        Me.CheckOaO.Name = "CheckOaO"
        Me.CheckOaO.SetBounds(138, 82, 180, 20)
        Me.CheckOaO.Text = "CheckOaO"
        Me.TabPage15.Controls.Add(Me.CheckOaO)
        Me.Label92.Name = "Label92"
        Me.Label92.SetBounds(326, 82, 150, 20)
        Me.TabPage15.Controls.Add(Me.Label92)
        Me.Button44.Name = "Button44"
        Me.Button44.SetBounds(484, 82, 150, 30)
        Me.TabPage15.Controls.Add(Me.Button44)
        Me.Label93.Name = "Label93"
        Me.Label93.SetBounds(10, 10, 150, 20)
        Me.TabPage11.Controls.Add(Me.Label93)
        Me.DataChiusuraBilancio.Name = "DataChiusuraBilancio"
        Me.DataChiusuraBilancio.SetBounds(168, 10, 120, 20)
        Me.TabPage11.Controls.Add(Me.DataChiusuraBilancio)
        Me.DGAsaldoProgettiSel.Name = "DGAsaldoProgettiSel"
        Me.DGAsaldoProgettiSel.SetBounds(868, 46, 120, 20)
        Me.TabPage3.Controls.Add(Me.DGAsaldoProgettiSel)
        Me.Label94.Name = "Label94"
        Me.Label94.SetBounds(10, 72, 150, 20)
        Me.TabPage3.Controls.Add(Me.Label94)
        Me.TabPage11.Name = "TabPage11"
        Me.VDiffCambio1.Controls.Add(Me.TabPage11)
        Me.DataGrDataSede.Name = "DataGrDataSede"
        Me.DataGrDataSede.SetBounds(10, 73, 1050, 200)
        Me.DataGrDataSede.AllowUserToAddRows = False
        Me.DataGrDataSede.AllowUserToDeleteRows = False
        Me.DataGrDataSede.ReadOnly = True
        Me.TabPage11.Controls.Add(Me.DataGrDataSede)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.SetBounds(296, 10, 120, 20)
        Me.TabPage11.Controls.Add(Me.TextBox4)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.SetBounds(424, 10, 120, 20)
        Me.TabPage11.Controls.Add(Me.TextBox5)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.SetBounds(552, 10, 120, 20)
        Me.TabPage11.Controls.Add(Me.TextBox6)
        Me.Button14.Name = "Button14"
        Me.Button14.SetBounds(680, 10, 150, 30)
        Me.TabPage11.Controls.Add(Me.Button14)
        Me.CheckIntroiti.Name = "CheckIntroiti"
        Me.CheckIntroiti.SetBounds(838, 10, 180, 20)
        Me.TabPage11.Controls.Add(Me.CheckIntroiti)
        Me.DataComboCee.Name = "DataComboCee"
        Me.DataComboCee.SetBounds(10, 46, 200, 21)
        Me.TabPage11.Controls.Add(Me.DataComboCee)
        Me.Label66.Name = "Label66"
        Me.Label66.SetBounds(218, 46, 150, 20)
        Me.TabPage11.Controls.Add(Me.Label66)
        Me.DataGridCPr_Cr.Name = "DataGridCPr_Cr"
        Me.DataGridCPr_Cr.SetBounds(10, 314, 1050, 200)
        Me.DataGridCPr_Cr.AllowUserToAddRows = False
        Me.DataGridCPr_Cr.AllowUserToDeleteRows = False
        Me.DataGridCPr_Cr.ReadOnly = True
        Me.TabPage13.Controls.Add(Me.DataGridCPr_Cr)
        Me.Label69.Name = "Label69"
        Me.Label69.SetBounds(376, 46, 150, 20)
        Me.TabPage11.Controls.Add(Me.Label69)
        Me.TabPage16.Name = "TabPage16"
        Me.VDiffCambio1.Controls.Add(Me.TabPage16)
        Me.Button15.Name = "Button15"
        Me.Button15.SetBounds(10, 10, 150, 30)
        Me.Button15.Text = "Button15"
        Me.TabPage16.Controls.Add(Me.Button15)
        Me.Button16.Name = "Button16"
        Me.Button16.SetBounds(168, 10, 150, 30)
        Me.Button16.Text = "Button16"
        Me.TabPage16.Controls.Add(Me.Button16)
        Me.Button17.Name = "Button17"
        Me.Button17.SetBounds(326, 10, 150, 30)
        Me.Button17.Text = "Button17"
        Me.TabPage16.Controls.Add(Me.Button17)
        Me.Button18.Name = "Button18"
        Me.Button18.SetBounds(484, 10, 150, 30)
        Me.TabPage16.Controls.Add(Me.Button18)
        Me.TotaleEvdarex.Name = "TotaleEvdarex"
        Me.TotaleEvdarex.SetBounds(800, 10, 120, 20)
        Me.TabPage16.Controls.Add(Me.TotaleEvdarex)
        Me.Nr_RegEvdarex.Name = "Nr_RegEvdarex"
        Me.Nr_RegEvdarex.SetBounds(168, 46, 120, 20)
        Me.TabPage16.Controls.Add(Me.Nr_RegEvdarex)
        Me.Label70.Name = "Label70"
        Me.Label70.SetBounds(10, 46, 150, 20)
        Me.TabPage16.Controls.Add(Me.Label70)
        Me.Label71.Name = "Label71"
        Me.Label71.SetBounds(642, 10, 150, 20)
        Me.TabPage16.Controls.Add(Me.Label71)
        Me.Label72.Name = "Label72"
        Me.Label72.SetBounds(296, 46, 150, 20)
        Me.TabPage16.Controls.Add(Me.Label72)
        Me.DataGridChiusuraEvdarex.Name = "DataGridChiusuraEvdarex"
        Me.DataGridChiusuraEvdarex.SetBounds(10, 108, 1050, 200)
        Me.DataGridChiusuraEvdarex.AllowUserToAddRows = False
        Me.DataGridChiusuraEvdarex.AllowUserToDeleteRows = False
        Me.DataGridChiusuraEvdarex.ReadOnly = True
        Me.TabPage16.Controls.Add(Me.DataGridChiusuraEvdarex)
        Me.CheckM.Name = "CheckM"
        Me.CheckM.SetBounds(454, 46, 180, 20)
        Me.CheckM.Text = "CheckM"
        Me.TabPage16.Controls.Add(Me.CheckM)
        Me.Label95.Name = "Label95"
        Me.Label95.SetBounds(642, 46, 150, 20)
        Me.TabPage16.Controls.Add(Me.Label95)
        Me.TEntering.Name = "TEntering"
        Me.TEntering.SetBounds(800, 46, 120, 20)
        Me.TabPage16.Controls.Add(Me.TEntering)
        Me.Label96.Name = "Label96"
        Me.Label96.SetBounds(10, 72, 150, 20)
        Me.TabPage16.Controls.Add(Me.Label96)
        Me.Button19.Name = "Button19"
        Me.Button19.SetBounds(168, 72, 150, 30)
        Me.Button19.Text = "Button19"
        Me.TabPage16.Controls.Add(Me.Button19)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.SetBounds(870, 10, 200, 21)
        Me.Controls.Add(Me.ComboLingua)
        Me.Button2CCG.Name = "Button2CCG"
        Me.Button2CCG.SetBounds(10, 37, 150, 30)
        Me.Button2CCG.Text = "Button2CCG"
        Me.Controls.Add(Me.Button2CCG)
        Me.DataTransazione.Name = "DataTransazione"
        Me.DataTransazione.SetBounds(326, 37, 120, 20)
        Me.Controls.Add(Me.DataTransazione)
        Me.DataFine.Name = "DataFine"
        Me.DataFine.SetBounds(612, 37, 120, 20)
        Me.Controls.Add(Me.DataFine)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.SetBounds(10, 100, 1080, 16)
        Me.Controls.Add(Me.ProgressBar1)
        Me.DcProgettoL.Name = "DcProgettoL"
        Me.DcProgettoL.SetBounds(168, 73, 200, 21)
        Me.Controls.Add(Me.DcProgettoL)
        Me.DCSede.Name = "DCSede"
        Me.DCSede.SetBounds(534, 73, 200, 21)
        Me.Controls.Add(Me.DCSede)
        Me.Label8.Name = "Label8"
        Me.Label8.SetBounds(376, 73, 150, 20)
        Me.Controls.Add(Me.Label8)
        Me.Label1.Name = "Label1"
        Me.Label1.SetBounds(168, 37, 150, 20)
        Me.Controls.Add(Me.Label1)
        Me.Label7.Name = "Label7"
        Me.Label7.SetBounds(454, 37, 150, 20)
        Me.Controls.Add(Me.Label7)
        Me.Label10.Name = "Label10"
        Me.Label10.SetBounds(10, 73, 150, 20)
        Me.Controls.Add(Me.Label10)
        Me.Label21.Name = "Label21"
        Me.Label21.SetBounds(742, 73, 150, 20)
        Me.Controls.Add(Me.Label21)
        Me.ClientSize = New System.Drawing.Size(1110, 963)
        Me.Name = "ChiusurPerFineEs"
        Me.Text = "ChiusurPerFineEs"
        Me.ResumeLayout(False)
    End Sub
End Class
