<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class I_PD_Fondi
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public WithEvents ACVBankcharges As System.Windows.Forms.TextBox
    Public WithEvents ACVComboSede As System.Windows.Forms.ComboBox
    Public WithEvents ACVComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents ACVDcBanca2 As System.Windows.Forms.ComboBox
    Public WithEvents ACVDcContatto As System.Windows.Forms.ComboBox
    Public WithEvents ACVDcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents ACVDcSpese As System.Windows.Forms.ComboBox
    Public WithEvents ACVDcValuta As System.Windows.Forms.ComboBox
    Public WithEvents ACVGrossbirr As System.Windows.Forms.TextBox
    Public WithEvents ACVIddate As System.Windows.Forms.TextBox
    Public WithEvents ACVLabel1 As System.Windows.Forms.Label
    Public WithEvents ACVLabel10 As System.Windows.Forms.Label
    Public WithEvents ACVLabel14 As System.Windows.Forms.Label
    Public WithEvents ACVLabel15 As System.Windows.Forms.Label
    Public WithEvents ACVLabel18 As System.Windows.Forms.Label
    Public WithEvents ACVLabel2 As System.Windows.Forms.Label
    Public WithEvents ACVLabel20 As System.Windows.Forms.Label
    Public WithEvents ACVLabel21 As System.Windows.Forms.Label
    Public WithEvents ACVLabel22 As System.Windows.Forms.Label
    Public WithEvents ACVLabel23 As System.Windows.Forms.Label
    Public WithEvents ACVLabel24 As System.Windows.Forms.Label
    Public WithEvents ACVLabel25 As System.Windows.Forms.Label
    Public WithEvents ACVLabel26 As System.Windows.Forms.Label
    Public WithEvents ACVLabel27 As System.Windows.Forms.Label
    Public WithEvents ACVLabel3 As System.Windows.Forms.Label
    Public WithEvents ACVLabel6 As System.Windows.Forms.Label
    Public WithEvents ACVNettoCambiato As System.Windows.Forms.TextBox
    Public WithEvents ACVNumerotransazione_C As System.Windows.Forms.TextBox
    Public WithEvents ACVNumerotransazione_S As System.Windows.Forms.TextBox
    Public WithEvents AVCAmountInEuro As System.Windows.Forms.TextBox
    Public WithEvents AVCDCBanca1 As System.Windows.Forms.ComboBox
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents Button25 As System.Windows.Forms.Button
    Public WithEvents Button3 As System.Windows.Forms.Button
    Public WithEvents Button4 As System.Windows.Forms.Button
    Public WithEvents Button5 As System.Windows.Forms.Button
    Public WithEvents Button6 As System.Windows.Forms.Button
    Public WithEvents CheckT As System.Windows.Forms.CheckBox
    Public WithEvents CNGCAmountInCurrency As System.Windows.Forms.TextBox
    Public WithEvents CNGCBankcharges As System.Windows.Forms.TextBox
    Public WithEvents CNGCCambiatiInforEuro As System.Windows.Forms.TextBox
    Public WithEvents CNGCCombo4 As System.Windows.Forms.TextBox
    Public WithEvents CNGCCommand1 As System.Windows.Forms.Button
    Public WithEvents CNGCDCBanca1 As System.Windows.Forms.ComboBox
    Public WithEvents CNGCDcBanca2 As System.Windows.Forms.ComboBox
    Public WithEvents CNGCDcDCambio As System.Windows.Forms.ComboBox
    Public WithEvents CNGCDcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents CNGCDcProgetto1 As System.Windows.Forms.ComboBox
    Public WithEvents CNGCDcSede As System.Windows.Forms.ComboBox
    Public WithEvents CNGCDcSede1 As System.Windows.Forms.ComboBox
    Public WithEvents CNGCDcSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents CNGCDcSedeAmm1 As System.Windows.Forms.ComboBox
    Public WithEvents CNGCDcSpese As System.Windows.Forms.ComboBox
    Public WithEvents CNGCDcValute1 As System.Windows.Forms.ComboBox
    Public WithEvents CNGCDcValute2 As System.Windows.Forms.ComboBox
    Public WithEvents CNGCDescrizione As System.Windows.Forms.TextBox
    Public WithEvents CNGCDiffCambioCambiati As System.Windows.Forms.TextBox
    Public WithEvents CNGCExchangeRate As System.Windows.Forms.TextBox
    Public WithEvents CNGCExchangeRate_C As System.Windows.Forms.TextBox
    Public WithEvents CNGCFrame5 As System.Windows.Forms.GroupBox
    Public WithEvents CNGCFrame7 As System.Windows.Forms.GroupBox
    Public WithEvents CNGCgrossbirr As System.Windows.Forms.TextBox
    Public WithEvents CNGCIddate As System.Windows.Forms.TextBox
    Public WithEvents CNGCLabel1 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel10 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel11 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel12 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel13 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel14 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel16 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel17 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel18 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel19 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel2 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel20 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel21 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel22 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel23 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel24 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel25 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel26 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel3 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel30 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel31 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel32 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel4 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel5 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel6 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel7 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel8 As System.Windows.Forms.Label
    Public WithEvents CNGCLabel9 As System.Windows.Forms.Label
    Public WithEvents CNGCNetTransferred As System.Windows.Forms.TextBox
    Public WithEvents CNGCNumTr_C As System.Windows.Forms.TextBox
    Public WithEvents CNGCNumTr_DC As System.Windows.Forms.TextBox
    Public WithEvents CNGCNumTr_S As System.Windows.Forms.TextBox
    Public WithEvents CNGCNumTrGcC As System.Windows.Forms.TextBox
    Public WithEvents CNGCNumTrGcS As System.Windows.Forms.TextBox
    Public WithEvents CNGCreceived As System.Windows.Forms.TextBox
    Public WithEvents FhqDCBanca1 As System.Windows.Forms.ComboBox
    Public WithEvents FhqDcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents FhqDcSede As System.Windows.Forms.ComboBox
    Public WithEvents FhqDcSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents FhqDcTransfer As System.Windows.Forms.ComboBox
    Public WithEvents FhqDcValute As System.Windows.Forms.ComboBox
    Public WithEvents FhqDescription As System.Windows.Forms.TextBox
    Public WithEvents FhqExchangeRate As System.Windows.Forms.TextBox
    Public WithEvents FhqGrossbirr As System.Windows.Forms.TextBox
    Public WithEvents FhqIdDataBil As System.Windows.Forms.TextBox
    Public WithEvents FhqIddate As System.Windows.Forms.TextBox
    Public WithEvents FhqLabel1 As System.Windows.Forms.Label
    Public WithEvents FhqLabel11 As System.Windows.Forms.Label
    Public WithEvents FhqLabel13 As System.Windows.Forms.Label
    Public WithEvents FhqLabel14 As System.Windows.Forms.Label
    Public WithEvents FhqLabel15 As System.Windows.Forms.Label
    Public WithEvents FhqLabel18 As System.Windows.Forms.Label
    Public WithEvents FhqLabel19 As System.Windows.Forms.Label
    Public WithEvents FhqLabel2 As System.Windows.Forms.Label
    Public WithEvents FhqLabel20 As System.Windows.Forms.Label
    Public WithEvents FhqLabel21 As System.Windows.Forms.Label
    Public WithEvents FhqLabel22 As System.Windows.Forms.Label
    Public WithEvents FhqLabel3 As System.Windows.Forms.Label
    Public WithEvents FhqLabel4 As System.Windows.Forms.Label
    Public WithEvents FhqLabel7 As System.Windows.Forms.Label
    Public WithEvents FhqNetTransferred As System.Windows.Forms.TextBox
    Public WithEvents FhqNrTr As System.Windows.Forms.TextBox
    Public WithEvents FPComboSede As System.Windows.Forms.ComboBox
    Public WithEvents FPCommand1 As System.Windows.Forms.Button
    Public WithEvents FPContratto As System.Windows.Forms.TextBox
    Public WithEvents FPData As System.Windows.Forms.TextBox
    Public WithEvents FPDCData1 As System.Windows.Forms.ComboBox
    Public WithEvents FPDCData2 As System.Windows.Forms.ComboBox
    Public WithEvents FPDcData3 As System.Windows.Forms.ComboBox
    Public WithEvents FPDcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents FPDCSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents FPDcValuta As System.Windows.Forms.ComboBox
    Public WithEvents FPDescription As System.Windows.Forms.TextBox
    Public WithEvents FPLabel1 As System.Windows.Forms.Label
    Public WithEvents FPLabel11 As System.Windows.Forms.Label
    Public WithEvents FPLabel2 As System.Windows.Forms.Label
    Public WithEvents FPLabel21 As System.Windows.Forms.Label
    Public WithEvents FPLabel22 As System.Windows.Forms.Label
    Public WithEvents FPLabel23 As System.Windows.Forms.Label
    Public WithEvents FPLabel3 As System.Windows.Forms.Label
    Public WithEvents FPLabel4 As System.Windows.Forms.Label
    Public WithEvents FPLabel5 As System.Windows.Forms.Label
    Public WithEvents FPLabel6 As System.Windows.Forms.Label
    Public WithEvents FPLabel8 As System.Windows.Forms.Label
    Public WithEvents FRLBankcharges As System.Windows.Forms.TextBox
    Public WithEvents FRLCambiatiInforEuro As System.Windows.Forms.TextBox
    Public WithEvents FRLCheck1 As System.Windows.Forms.CheckBox
    Public WithEvents FRLCombo7 As System.Windows.Forms.TextBox
    Public WithEvents FRLCSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents FRLDCBanca1 As System.Windows.Forms.ComboBox
    Public WithEvents FRLDcDCambio As System.Windows.Forms.ComboBox
    Public WithEvents FRLDCDestin As System.Windows.Forms.ComboBox
    Public WithEvents FRLDcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents FRLDcSede As System.Windows.Forms.ComboBox
    Public WithEvents FRLDcSpese As System.Windows.Forms.ComboBox
    Public WithEvents FRLDcValute As System.Windows.Forms.ComboBox
    Public WithEvents FRLDescription As System.Windows.Forms.TextBox
    Public WithEvents FRLDiffCambioCambiati As System.Windows.Forms.TextBox
    Public WithEvents FRLExchangeRate As System.Windows.Forms.TextBox
    Public WithEvents FRLgrossbirr As System.Windows.Forms.TextBox
    Public WithEvents FRLIddate As System.Windows.Forms.TextBox
    Public WithEvents FRLLabel1 As System.Windows.Forms.Label
    Public WithEvents FRLLabel11 As System.Windows.Forms.Label
    Public WithEvents FRLLabel12 As System.Windows.Forms.Label
    Public WithEvents FRLLabel13 As System.Windows.Forms.Label
    Public WithEvents FRLLabel14 As System.Windows.Forms.Label
    Public WithEvents FRLLabel18 As System.Windows.Forms.Label
    Public WithEvents FRLLabel19 As System.Windows.Forms.Label
    Public WithEvents FRLLabel2 As System.Windows.Forms.Label
    Public WithEvents FRLLabel20 As System.Windows.Forms.Label
    Public WithEvents FRLLabel21 As System.Windows.Forms.Label
    Public WithEvents FRLLabel22 As System.Windows.Forms.Label
    Public WithEvents FRLLabel24 As System.Windows.Forms.Label
    Public WithEvents FRLLabel3 As System.Windows.Forms.Label
    Public WithEvents FRLLabel30 As System.Windows.Forms.Label
    Public WithEvents FRLLabel31 As System.Windows.Forms.Label
    Public WithEvents FRLLabel32 As System.Windows.Forms.Label
    Public WithEvents FRLLabel4 As System.Windows.Forms.Label
    Public WithEvents FRLLabel5 As System.Windows.Forms.Label
    Public WithEvents FRLLabel6 As System.Windows.Forms.Label
    Public WithEvents FRLLabel7 As System.Windows.Forms.Label
    Public WithEvents FRLLabel8 As System.Windows.Forms.Label
    Public WithEvents FRLLabel9 As System.Windows.Forms.Label
    Public WithEvents FRLNetTransferred As System.Windows.Forms.TextBox
    Public WithEvents FRLNumTr As System.Windows.Forms.TextBox
    Public WithEvents FRLreceived As System.Windows.Forms.TextBox
    Public WithEvents IDCBSede As System.Windows.Forms.ComboBox
    Public WithEvents IDCBSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents IDContoAvereDonor As System.Windows.Forms.TextBox
    Public WithEvents IDDataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents IDDataCombo3 As System.Windows.Forms.ComboBox
    Public WithEvents IDDCBItem2 As System.Windows.Forms.ComboBox
    Public WithEvents IDDcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents IDDescription As System.Windows.Forms.TextBox
    Public WithEvents IdExchRate As System.Windows.Forms.TextBox
    Public WithEvents IDGrossBirr As System.Windows.Forms.TextBox
    Public WithEvents IDIddate As System.Windows.Forms.TextBox
    Public WithEvents IDLabel1 As System.Windows.Forms.Label
    Public WithEvents IDLabel11 As System.Windows.Forms.Label
    Public WithEvents IDLabel13 As System.Windows.Forms.Label
    Public WithEvents IDLabel18 As System.Windows.Forms.Label
    Public WithEvents IDLabel19 As System.Windows.Forms.Label
    Public WithEvents IDLabel2 As System.Windows.Forms.Label
    Public WithEvents IDLabel21 As System.Windows.Forms.Label
    Public WithEvents IDLabel22 As System.Windows.Forms.Label
    Public WithEvents IDLabel24 As System.Windows.Forms.Label
    Public WithEvents IDLabel3 As System.Windows.Forms.Label
    Public WithEvents IDLabel4 As System.Windows.Forms.Label
    Public WithEvents IDLabel5 As System.Windows.Forms.Label
    Public WithEvents IDLabel7 As System.Windows.Forms.Label
    Public WithEvents IDLabel8 As System.Windows.Forms.Label
    Public WithEvents IDLabel9 As System.Windows.Forms.Label
    Public WithEvents IDLCombo7 As System.Windows.Forms.TextBox
    Public WithEvents IDLDataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents IDLDCBanca1 As System.Windows.Forms.ComboBox
    Public WithEvents IDLDcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents IDLDCSede As System.Windows.Forms.ComboBox
    Public WithEvents IDLDCSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents IDLDcValuta As System.Windows.Forms.ComboBox
    Public WithEvents IDLDescription As System.Windows.Forms.TextBox
    Public WithEvents IDLExchRate As System.Windows.Forms.TextBox
    Public WithEvents IDLGrossBirr As System.Windows.Forms.TextBox
    Public WithEvents IDLIddate As System.Windows.Forms.TextBox
    Public WithEvents IDLLabel1 As System.Windows.Forms.Label
    Public WithEvents IDLLabel11 As System.Windows.Forms.Label
    Public WithEvents IDLLabel13 As System.Windows.Forms.Label
    Public WithEvents IDLLabel19 As System.Windows.Forms.Label
    Public WithEvents IDLLabel2 As System.Windows.Forms.Label
    Public WithEvents IDLLabel21 As System.Windows.Forms.Label
    Public WithEvents IDLLabel22 As System.Windows.Forms.Label
    Public WithEvents IDLLabel3 As System.Windows.Forms.Label
    Public WithEvents IDLLabel4 As System.Windows.Forms.Label
    Public WithEvents IDLLabel5 As System.Windows.Forms.Label
    Public WithEvents IDLLabel6 As System.Windows.Forms.Label
    Public WithEvents IDLLabel7 As System.Windows.Forms.Label
    Public WithEvents IDLLabel8 As System.Windows.Forms.Label
    Public WithEvents IDLLabel9 As System.Windows.Forms.Label
    Public WithEvents IDLLabel99 As System.Windows.Forms.Label
    Public WithEvents IDLNetTransferred As System.Windows.Forms.TextBox
    Public WithEvents IDLNumTr As System.Windows.Forms.TextBox
    Public WithEvents IDLNumTrIncasso As System.Windows.Forms.TextBox
    Public WithEvents IdNetTransferred As System.Windows.Forms.TextBox
    Public WithEvents IDNumTr As System.Windows.Forms.TextBox
    Public WithEvents IDNumTrIncasso As System.Windows.Forms.TextBox
    Public WithEvents IPR_Bankcharges As System.Windows.Forms.TextBox
    Public WithEvents IPR_Check3 As System.Windows.Forms.CheckBox
    Public WithEvents IPR_DCBanca1 As System.Windows.Forms.ComboBox
    Public WithEvents IPR_DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents IPR_DcSede As System.Windows.Forms.ComboBox
    Public WithEvents IPR_DcSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents IPR_DcSpese As System.Windows.Forms.ComboBox
    Public WithEvents IPR_DcTransfer As System.Windows.Forms.ComboBox
    Public WithEvents IPR_DcValute As System.Windows.Forms.ComboBox
    Public WithEvents IPR_Description As System.Windows.Forms.TextBox
    Public WithEvents IPR_ExcRate As System.Windows.Forms.TextBox
    Public WithEvents IPR_Grossbirr As System.Windows.Forms.TextBox
    Public WithEvents IPR_IddataBilancio As System.Windows.Forms.TextBox
    Public WithEvents IPR_Iddate As System.Windows.Forms.TextBox
    Public WithEvents IPR_Label1 As System.Windows.Forms.Label
    Public WithEvents IPR_Label10 As System.Windows.Forms.Label
    Public WithEvents IPR_Label11 As System.Windows.Forms.Label
    Public WithEvents IPR_Label12 As System.Windows.Forms.Label
    Public WithEvents IPR_Label13 As System.Windows.Forms.Label
    Public WithEvents IPR_Label14 As System.Windows.Forms.Label
    Public WithEvents IPR_Label15 As System.Windows.Forms.Label
    Public WithEvents IPR_Label18 As System.Windows.Forms.Label
    Public WithEvents IPR_Label19 As System.Windows.Forms.Label
    Public WithEvents IPR_Label2 As System.Windows.Forms.Label
    Public WithEvents IPR_Label20 As System.Windows.Forms.Label
    Public WithEvents IPR_Label21 As System.Windows.Forms.Label
    Public WithEvents IPR_Label22 As System.Windows.Forms.Label
    Public WithEvents IPR_Label3 As System.Windows.Forms.Label
    Public WithEvents IPR_Label4 As System.Windows.Forms.Label
    Public WithEvents IPR_Label6 As System.Windows.Forms.Label
    Public WithEvents IPR_Label7 As System.Windows.Forms.Label
    Public WithEvents IPR_Label8 As System.Windows.Forms.Label
    Public WithEvents IPR_NetTransferred As System.Windows.Forms.TextBox
    Public WithEvents IPR_NrTr As System.Windows.Forms.TextBox
    Public WithEvents IPR_Received As System.Windows.Forms.TextBox
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents Label30 As System.Windows.Forms.Label
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents Label32 As System.Windows.Forms.Label
    Public WithEvents Label33 As System.Windows.Forms.Label
    Public WithEvents Label34 As System.Windows.Forms.Label
    Public WithEvents Label35 As System.Windows.Forms.Label
    Public WithEvents Label36 As System.Windows.Forms.Label
    Public WithEvents Label37 As System.Windows.Forms.Label
    Public WithEvents Label38 As System.Windows.Forms.Label
    Public WithEvents Label39 As System.Windows.Forms.Label
    Public WithEvents Label40 As System.Windows.Forms.Label
    Public WithEvents Label41 As System.Windows.Forms.Label
    Public WithEvents Label42 As System.Windows.Forms.Label
    Public WithEvents Label43 As System.Windows.Forms.Label
    Public WithEvents LastNrPn As System.Windows.Forms.TextBox
    Public WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Public WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Public WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Public WithEvents TabControl2 As System.Windows.Forms.TabControl
    Public WithEvents TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents TabPage14 As System.Windows.Forms.TabPage
    Public WithEvents TabPage15 As System.Windows.Forms.TabPage
    Public WithEvents TabPage16 As System.Windows.Forms.TabPage
    Public WithEvents TabPage17 As System.Windows.Forms.TabPage
    Public WithEvents TabPage18 As System.Windows.Forms.TabPage
    Public WithEvents TabPage19 As System.Windows.Forms.TabPage
    Public WithEvents TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents TabPage20 As System.Windows.Forms.TabPage
    Public WithEvents TabPage21 As System.Windows.Forms.TabPage
    Public WithEvents TabPage22 As System.Windows.Forms.TabPage
    Public WithEvents TabPage23 As System.Windows.Forms.TabPage
    Public WithEvents TabPage25 As System.Windows.Forms.TabPage
    Public WithEvents TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents TCOMAmountInCurrency As System.Windows.Forms.TextBox
    Public WithEvents TCOMBankcharges As System.Windows.Forms.TextBox
    Public WithEvents TCOMChanged As System.Windows.Forms.TextBox
    Public WithEvents TCOMCombo4 As System.Windows.Forms.TextBox
    Public WithEvents TCOMCombo7 As System.Windows.Forms.TextBox
    Public WithEvents TCOMDCBanca1 As System.Windows.Forms.ComboBox
    Public WithEvents TCOMDcBanca2 As System.Windows.Forms.ComboBox
    Public WithEvents TCOMDcDCambio As System.Windows.Forms.ComboBox
    Public WithEvents TCOMDcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents TCOMDcProgetto1 As System.Windows.Forms.ComboBox
    Public WithEvents TCOMDcSede As System.Windows.Forms.ComboBox
    Public WithEvents TCOMDcSede1 As System.Windows.Forms.ComboBox
    Public WithEvents TCOMDcSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents TCOMDcSedeAmm1 As System.Windows.Forms.ComboBox
    Public WithEvents TCOMDcSpese As System.Windows.Forms.ComboBox
    Public WithEvents TCOMDcValute1 As System.Windows.Forms.ComboBox
    Public WithEvents TCOMDcValute2 As System.Windows.Forms.ComboBox
    Public WithEvents TCOMDescrizione As System.Windows.Forms.TextBox
    Public WithEvents TCOMDifCChanged As System.Windows.Forms.TextBox
    Public WithEvents TCOMExchangeRate As System.Windows.Forms.TextBox
    Public WithEvents TCOMExcRate_C As System.Windows.Forms.TextBox
    Public WithEvents TCOMFrame5 As System.Windows.Forms.GroupBox
    Public WithEvents TCOMFrame7 As System.Windows.Forms.GroupBox
    Public WithEvents TCOMGrossbirr As System.Windows.Forms.TextBox
    Public WithEvents TCOMIddate As System.Windows.Forms.TextBox
    Public WithEvents TCOMLabel1 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel10 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel11 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel12 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel13 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel14 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel16 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel17 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel18 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel19 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel2 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel20 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel21 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel22 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel23 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel24 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel25 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel26 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel3 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel30 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel31 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel32 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel4 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel5 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel6 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel7 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel8 As System.Windows.Forms.Label
    Public WithEvents TCOMLabel9 As System.Windows.Forms.Label
    Public WithEvents TCOMNetTransferred As System.Windows.Forms.TextBox
    Public WithEvents TCOMNumTr_C As System.Windows.Forms.TextBox
    Public WithEvents TCOMNumTr_S As System.Windows.Forms.TextBox
    Public WithEvents TCOMNumTrGc_Dc As System.Windows.Forms.TextBox
    Public WithEvents TCOMNumTrGcC As System.Windows.Forms.TextBox
    Public WithEvents TCOMNumTrGcS As System.Windows.Forms.TextBox
    Public WithEvents TCOMReceived As System.Windows.Forms.TextBox
    Public WithEvents THqHqBankcharges As System.Windows.Forms.TextBox
    Public WithEvents THqHqCheck3 As System.Windows.Forms.CheckBox
    Public WithEvents THqHqDCBanca1 As System.Windows.Forms.ComboBox
    Public WithEvents THqHqDcContatto As System.Windows.Forms.ComboBox
    Public WithEvents THqHqDcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents THqHqDcSede As System.Windows.Forms.ComboBox
    Public WithEvents THqHqDcSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents THqHqDcSpese As System.Windows.Forms.ComboBox
    Public WithEvents THqHqDcTransfer As System.Windows.Forms.ComboBox
    Public WithEvents THqHqDcValute As System.Windows.Forms.ComboBox
    Public WithEvents THqHqDescription As System.Windows.Forms.TextBox
    Public WithEvents THqHqExchangeRate As System.Windows.Forms.TextBox
    Public WithEvents THqHqGrossbirr As System.Windows.Forms.TextBox
    Public WithEvents THqHqIdDataBil As System.Windows.Forms.TextBox
    Public WithEvents THqHqIdDate As System.Windows.Forms.TextBox
    Public WithEvents THqHqLabel1 As System.Windows.Forms.Label
    Public WithEvents THqHqLabel10 As System.Windows.Forms.Label
    Public WithEvents THqHqLabel11 As System.Windows.Forms.Label
    Public WithEvents THqHqLabel12 As System.Windows.Forms.Label
    Public WithEvents THqHqLabel13 As System.Windows.Forms.Label
    Public WithEvents THqHqLabel14 As System.Windows.Forms.Label
    Public WithEvents THqHqLabel15 As System.Windows.Forms.Label
    Public WithEvents THqHqLabel18 As System.Windows.Forms.Label
    Public WithEvents THqHqLabel19 As System.Windows.Forms.Label
    Public WithEvents THqHqLabel2 As System.Windows.Forms.Label
    Public WithEvents THqHqLabel20 As System.Windows.Forms.Label
    Public WithEvents THqHqLabel21 As System.Windows.Forms.Label
    Public WithEvents THqHqLabel22 As System.Windows.Forms.Label
    Public WithEvents THqHqLabel3 As System.Windows.Forms.Label
    Public WithEvents THqHqLabel4 As System.Windows.Forms.Label
    Public WithEvents THqHqLabel6 As System.Windows.Forms.Label
    Public WithEvents THqHqLabel7 As System.Windows.Forms.Label
    Public WithEvents THqHqLabel8 As System.Windows.Forms.Label
    Public WithEvents THqHqLabel9 As System.Windows.Forms.Label
    Public WithEvents THqHqNetTransferred As System.Windows.Forms.TextBox
    Public WithEvents THqHqNrTr As System.Windows.Forms.TextBox
    Public WithEvents THqHqreceived As System.Windows.Forms.TextBox
    Public WithEvents TLHQBankcharges As System.Windows.Forms.TextBox
    Public WithEvents TLHQCheck3 As System.Windows.Forms.CheckBox
    Public WithEvents TLHQDCBanca1 As System.Windows.Forms.ComboBox
    Public WithEvents TLHQDcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents TLHQDcSede As System.Windows.Forms.ComboBox
    Public WithEvents TLHQDcSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents TLHQDcSpese As System.Windows.Forms.ComboBox
    Public WithEvents TLHQDcTransfer As System.Windows.Forms.ComboBox
    Public WithEvents TLHQDcValute As System.Windows.Forms.ComboBox
    Public WithEvents TLHQDescription As System.Windows.Forms.TextBox
    Public WithEvents TLHQExchangeRate As System.Windows.Forms.TextBox
    Public WithEvents TLHQFrame4 As System.Windows.Forms.GroupBox
    Public WithEvents TLHQFrame5 As System.Windows.Forms.GroupBox
    Public WithEvents TLHQGrossbirr As System.Windows.Forms.TextBox
    Public WithEvents TLHQIdDataBil As System.Windows.Forms.TextBox
    Public WithEvents TLHQIddate As System.Windows.Forms.TextBox
    Public WithEvents TLHQLabel1 As System.Windows.Forms.Label
    Public WithEvents TLHQLabel10 As System.Windows.Forms.Label
    Public WithEvents TLHQLabel11 As System.Windows.Forms.Label
    Public WithEvents TLHQLabel12 As System.Windows.Forms.Label
    Public WithEvents TLHQLabel13 As System.Windows.Forms.Label
    Public WithEvents TLHQLabel14 As System.Windows.Forms.Label
    Public WithEvents TLHQLabel15 As System.Windows.Forms.Label
    Public WithEvents TLHQLabel18 As System.Windows.Forms.Label
    Public WithEvents TLHQLabel19 As System.Windows.Forms.Label
    Public WithEvents TLHQLabel2 As System.Windows.Forms.Label
    Public WithEvents TLHQLabel20 As System.Windows.Forms.Label
    Public WithEvents TLHQLabel21 As System.Windows.Forms.Label
    Public WithEvents TLHQLabel22 As System.Windows.Forms.Label
    Public WithEvents TLHQLabel3 As System.Windows.Forms.Label
    Public WithEvents TLHQLabel4 As System.Windows.Forms.Label
    Public WithEvents TLHQLabel6 As System.Windows.Forms.Label
    Public WithEvents TLHQLabel7 As System.Windows.Forms.Label
    Public WithEvents TLHQLabel8 As System.Windows.Forms.Label
    Public WithEvents TLHQNetTransferred As System.Windows.Forms.TextBox
    Public WithEvents TLHQNrTr As System.Windows.Forms.TextBox
    Public WithEvents TLHQReceived As System.Windows.Forms.TextBox
    Public WithEvents TONGAmountInCurrency As System.Windows.Forms.TextBox
    Public WithEvents TONGBankcharges As System.Windows.Forms.TextBox
    Public WithEvents TONGCInforEuro As System.Windows.Forms.TextBox
    Public WithEvents TONGCombo51 As System.Windows.Forms.TextBox
    Public WithEvents TONGComboSede As System.Windows.Forms.ComboBox
    Public WithEvents TONGComboSede1 As System.Windows.Forms.ComboBox
    Public WithEvents TONGComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents TONGComboSedeAmm1 As System.Windows.Forms.ComboBox
    Public WithEvents TONGCommand1 As System.Windows.Forms.Button
    Public WithEvents TONGDCBanca1 As System.Windows.Forms.ComboBox
    Public WithEvents TONGDCBanca2 As System.Windows.Forms.ComboBox
    Public WithEvents TONGDcContatto As System.Windows.Forms.ComboBox
    Public WithEvents TONGDcDCambio As System.Windows.Forms.ComboBox
    Public WithEvents TONGDcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents TONGDcSpese As System.Windows.Forms.ComboBox
    Public WithEvents TONGDcValute1 As System.Windows.Forms.ComboBox
    Public WithEvents TONGDcValute2 As System.Windows.Forms.ComboBox
    Public WithEvents TONGDescription As System.Windows.Forms.TextBox
    Public WithEvents TONGDiffCCambiati As System.Windows.Forms.TextBox
    Public WithEvents TONGExcRate As System.Windows.Forms.TextBox
    Public WithEvents TONGExcRate_C As System.Windows.Forms.TextBox
    Public WithEvents TONGFrame5 As System.Windows.Forms.GroupBox
    Public WithEvents TONGFrame7 As System.Windows.Forms.GroupBox
    Public WithEvents TONGGrossBirr As System.Windows.Forms.TextBox
    Public WithEvents TONGIddate As System.Windows.Forms.TextBox
    Public WithEvents TONGLabel1 As System.Windows.Forms.Label
    Public WithEvents TONGLabel10 As System.Windows.Forms.Label
    Public WithEvents TONGLabel11 As System.Windows.Forms.Label
    Public WithEvents TONGLabel12 As System.Windows.Forms.Label
    Public WithEvents TONGLabel14 As System.Windows.Forms.Label
    Public WithEvents TONGLabel15 As System.Windows.Forms.Label
    Public WithEvents TONGLabel16 As System.Windows.Forms.Label
    Public WithEvents TONGLabel17 As System.Windows.Forms.Label
    Public WithEvents TONGLabel18 As System.Windows.Forms.Label
    Public WithEvents TONGLabel19 As System.Windows.Forms.Label
    Public WithEvents TONGLabel2 As System.Windows.Forms.Label
    Public WithEvents TONGLabel20 As System.Windows.Forms.Label
    Public WithEvents TONGLabel21 As System.Windows.Forms.Label
    Public WithEvents TONGLabel22 As System.Windows.Forms.Label
    Public WithEvents TONGLabel23 As System.Windows.Forms.Label
    Public WithEvents TONGLabel24 As System.Windows.Forms.Label
    Public WithEvents TONGLabel25 As System.Windows.Forms.Label
    Public WithEvents TONGLabel26 As System.Windows.Forms.Label
    Public WithEvents TONGLabel27 As System.Windows.Forms.Label
    Public WithEvents TONGLabel3 As System.Windows.Forms.Label
    Public WithEvents TONGLabel30 As System.Windows.Forms.Label
    Public WithEvents TONGLabel31 As System.Windows.Forms.Label
    Public WithEvents TONGLabel32 As System.Windows.Forms.Label
    Public WithEvents TONGLabel4 As System.Windows.Forms.Label
    Public WithEvents TONGLabel6 As System.Windows.Forms.Label
    Public WithEvents TONGLabel7 As System.Windows.Forms.Label
    Public WithEvents TONGLabel8 As System.Windows.Forms.Label
    Public WithEvents TONGLabel9 As System.Windows.Forms.Label
    Public WithEvents TONGLifo As System.Windows.Forms.TextBox
    Public WithEvents TONGNetTransferred As System.Windows.Forms.TextBox
    Public WithEvents TONGNumTr_C As System.Windows.Forms.TextBox
    Public WithEvents TONGNumTr_D As System.Windows.Forms.TextBox
    Public WithEvents TONGNumTr_S As System.Windows.Forms.TextBox
    Public WithEvents TONGReceived As System.Windows.Forms.TextBox
    Public WithEvents TRAmountInCurr As System.Windows.Forms.TextBox
    Public WithEvents TRCombo4 As System.Windows.Forms.TextBox
    Public WithEvents TRComboSede As System.Windows.Forms.ComboBox
    Public WithEvents TRDCBanca1 As System.Windows.Forms.ComboBox
    Public WithEvents TRDcContatto As System.Windows.Forms.ComboBox
    Public WithEvents TRDcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents TRDCSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents TRDcSpese As System.Windows.Forms.ComboBox
    Public WithEvents TRDCValute As System.Windows.Forms.ComboBox
    Public WithEvents TRDescrizione As System.Windows.Forms.TextBox
    Public WithEvents TRExcRate As System.Windows.Forms.TextBox
    Public WithEvents TRFrame1 As System.Windows.Forms.GroupBox
    Public WithEvents TRGrossTransferred As System.Windows.Forms.TextBox
    Public WithEvents TRIddate As System.Windows.Forms.TextBox
    Public WithEvents TRLabel1 As System.Windows.Forms.Label
    Public WithEvents TRLabel10 As System.Windows.Forms.Label
    Public WithEvents TRLabel11 As System.Windows.Forms.Label
    Public WithEvents TRLabel12 As System.Windows.Forms.Label
    Public WithEvents TRLabel13 As System.Windows.Forms.Label
    Public WithEvents TRLabel16 As System.Windows.Forms.Label
    Public WithEvents TRLabel2 As System.Windows.Forms.Label
    Public WithEvents TRLabel20 As System.Windows.Forms.Label
    Public WithEvents TRLabel21 As System.Windows.Forms.Label
    Public WithEvents TRLabel22 As System.Windows.Forms.Label
    Public WithEvents TRLabel24 As System.Windows.Forms.Label
    Public WithEvents TRLabel27 As System.Windows.Forms.Label
    Public WithEvents TRLabel3 As System.Windows.Forms.Label
    Public WithEvents TRLabel4 As System.Windows.Forms.Label
    Public WithEvents TRLabel5 As System.Windows.Forms.Label
    Public WithEvents TRLabel6 As System.Windows.Forms.Label
    Public WithEvents TRLabel7 As System.Windows.Forms.Label
    Public WithEvents TRLabel8 As System.Windows.Forms.Label
    Public WithEvents TRLabel9 As System.Windows.Forms.Label
    Public WithEvents TRNettoValuta As System.Windows.Forms.TextBox
    Public WithEvents TRNetTransferred As System.Windows.Forms.TextBox
    Public WithEvents TRNumReg As System.Windows.Forms.TextBox
    Public WithEvents TRTransfercharges As System.Windows.Forms.TextBox
    Public WithEvents TRTransfersChargeVal As System.Windows.Forms.TextBox
    Public WithEvents VDcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents VDcSede As System.Windows.Forms.ComboBox
    Public WithEvents VDcSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents VDCValute As System.Windows.Forms.ComboBox
    Public WithEvents ViewCommand5 As System.Windows.Forms.Button
    Public WithEvents ViewCommand6 As System.Windows.Forms.Button
    Public WithEvents ViewRB1 As System.Windows.Forms.RadioButton
    Public WithEvents ViewRB2 As System.Windows.Forms.RadioButton
    Public WithEvents ViewRB3 As System.Windows.Forms.RadioButton
    Public WithEvents ViewRB4 As System.Windows.Forms.RadioButton
    Public WithEvents ViewRB5 As System.Windows.Forms.RadioButton
    Public WithEvents ViewRB6 As System.Windows.Forms.RadioButton
    Public WithEvents ViewRB7 As System.Windows.Forms.RadioButton
    Public WithEvents ViewRB8 As System.Windows.Forms.RadioButton

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ACVBankcharges = New System.Windows.Forms.TextBox()
        Me.ACVComboSede = New System.Windows.Forms.ComboBox()
        Me.ACVComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.ACVDcBanca2 = New System.Windows.Forms.ComboBox()
        Me.ACVDcContatto = New System.Windows.Forms.ComboBox()
        Me.ACVDcProgetto = New System.Windows.Forms.ComboBox()
        Me.ACVDcSpese = New System.Windows.Forms.ComboBox()
        Me.ACVDcValuta = New System.Windows.Forms.ComboBox()
        Me.ACVGrossbirr = New System.Windows.Forms.TextBox()
        Me.ACVIddate = New System.Windows.Forms.TextBox()
        Me.ACVLabel1 = New System.Windows.Forms.Label()
        Me.ACVLabel10 = New System.Windows.Forms.Label()
        Me.ACVLabel14 = New System.Windows.Forms.Label()
        Me.ACVLabel15 = New System.Windows.Forms.Label()
        Me.ACVLabel18 = New System.Windows.Forms.Label()
        Me.ACVLabel2 = New System.Windows.Forms.Label()
        Me.ACVLabel20 = New System.Windows.Forms.Label()
        Me.ACVLabel21 = New System.Windows.Forms.Label()
        Me.ACVLabel22 = New System.Windows.Forms.Label()
        Me.ACVLabel23 = New System.Windows.Forms.Label()
        Me.ACVLabel24 = New System.Windows.Forms.Label()
        Me.ACVLabel25 = New System.Windows.Forms.Label()
        Me.ACVLabel26 = New System.Windows.Forms.Label()
        Me.ACVLabel27 = New System.Windows.Forms.Label()
        Me.ACVLabel3 = New System.Windows.Forms.Label()
        Me.ACVLabel6 = New System.Windows.Forms.Label()
        Me.ACVNettoCambiato = New System.Windows.Forms.TextBox()
        Me.ACVNumerotransazione_C = New System.Windows.Forms.TextBox()
        Me.ACVNumerotransazione_S = New System.Windows.Forms.TextBox()
        Me.AVCAmountInEuro = New System.Windows.Forms.TextBox()
        Me.AVCDCBanca1 = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button25 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.CheckT = New System.Windows.Forms.CheckBox()
        Me.CNGCAmountInCurrency = New System.Windows.Forms.TextBox()
        Me.CNGCBankcharges = New System.Windows.Forms.TextBox()
        Me.CNGCCambiatiInforEuro = New System.Windows.Forms.TextBox()
        Me.CNGCCombo4 = New System.Windows.Forms.TextBox()
        Me.CNGCCommand1 = New System.Windows.Forms.Button()
        Me.CNGCDCBanca1 = New System.Windows.Forms.ComboBox()
        Me.CNGCDcBanca2 = New System.Windows.Forms.ComboBox()
        Me.CNGCDcDCambio = New System.Windows.Forms.ComboBox()
        Me.CNGCDcProgetto = New System.Windows.Forms.ComboBox()
        Me.CNGCDcProgetto1 = New System.Windows.Forms.ComboBox()
        Me.CNGCDcSede = New System.Windows.Forms.ComboBox()
        Me.CNGCDcSede1 = New System.Windows.Forms.ComboBox()
        Me.CNGCDcSedeAmm = New System.Windows.Forms.ComboBox()
        Me.CNGCDcSedeAmm1 = New System.Windows.Forms.ComboBox()
        Me.CNGCDcSpese = New System.Windows.Forms.ComboBox()
        Me.CNGCDcValute1 = New System.Windows.Forms.ComboBox()
        Me.CNGCDcValute2 = New System.Windows.Forms.ComboBox()
        Me.CNGCDescrizione = New System.Windows.Forms.TextBox()
        Me.CNGCDiffCambioCambiati = New System.Windows.Forms.TextBox()
        Me.CNGCExchangeRate = New System.Windows.Forms.TextBox()
        Me.CNGCExchangeRate_C = New System.Windows.Forms.TextBox()
        Me.CNGCFrame5 = New System.Windows.Forms.GroupBox()
        Me.CNGCFrame7 = New System.Windows.Forms.GroupBox()
        Me.CNGCgrossbirr = New System.Windows.Forms.TextBox()
        Me.CNGCIddate = New System.Windows.Forms.TextBox()
        Me.CNGCLabel1 = New System.Windows.Forms.Label()
        Me.CNGCLabel10 = New System.Windows.Forms.Label()
        Me.CNGCLabel11 = New System.Windows.Forms.Label()
        Me.CNGCLabel12 = New System.Windows.Forms.Label()
        Me.CNGCLabel13 = New System.Windows.Forms.Label()
        Me.CNGCLabel14 = New System.Windows.Forms.Label()
        Me.CNGCLabel16 = New System.Windows.Forms.Label()
        Me.CNGCLabel17 = New System.Windows.Forms.Label()
        Me.CNGCLabel18 = New System.Windows.Forms.Label()
        Me.CNGCLabel19 = New System.Windows.Forms.Label()
        Me.CNGCLabel2 = New System.Windows.Forms.Label()
        Me.CNGCLabel20 = New System.Windows.Forms.Label()
        Me.CNGCLabel21 = New System.Windows.Forms.Label()
        Me.CNGCLabel22 = New System.Windows.Forms.Label()
        Me.CNGCLabel23 = New System.Windows.Forms.Label()
        Me.CNGCLabel24 = New System.Windows.Forms.Label()
        Me.CNGCLabel25 = New System.Windows.Forms.Label()
        Me.CNGCLabel26 = New System.Windows.Forms.Label()
        Me.CNGCLabel3 = New System.Windows.Forms.Label()
        Me.CNGCLabel30 = New System.Windows.Forms.Label()
        Me.CNGCLabel31 = New System.Windows.Forms.Label()
        Me.CNGCLabel32 = New System.Windows.Forms.Label()
        Me.CNGCLabel4 = New System.Windows.Forms.Label()
        Me.CNGCLabel5 = New System.Windows.Forms.Label()
        Me.CNGCLabel6 = New System.Windows.Forms.Label()
        Me.CNGCLabel7 = New System.Windows.Forms.Label()
        Me.CNGCLabel8 = New System.Windows.Forms.Label()
        Me.CNGCLabel9 = New System.Windows.Forms.Label()
        Me.CNGCNetTransferred = New System.Windows.Forms.TextBox()
        Me.CNGCNumTr_C = New System.Windows.Forms.TextBox()
        Me.CNGCNumTr_DC = New System.Windows.Forms.TextBox()
        Me.CNGCNumTr_S = New System.Windows.Forms.TextBox()
        Me.CNGCNumTrGcC = New System.Windows.Forms.TextBox()
        Me.CNGCNumTrGcS = New System.Windows.Forms.TextBox()
        Me.CNGCreceived = New System.Windows.Forms.TextBox()
        Me.FhqDCBanca1 = New System.Windows.Forms.ComboBox()
        Me.FhqDcProgetto = New System.Windows.Forms.ComboBox()
        Me.FhqDcSede = New System.Windows.Forms.ComboBox()
        Me.FhqDcSedeAmm = New System.Windows.Forms.ComboBox()
        Me.FhqDcTransfer = New System.Windows.Forms.ComboBox()
        Me.FhqDcValute = New System.Windows.Forms.ComboBox()
        Me.FhqDescription = New System.Windows.Forms.TextBox()
        Me.FhqExchangeRate = New System.Windows.Forms.TextBox()
        Me.FhqGrossbirr = New System.Windows.Forms.TextBox()
        Me.FhqIdDataBil = New System.Windows.Forms.TextBox()
        Me.FhqIddate = New System.Windows.Forms.TextBox()
        Me.FhqLabel1 = New System.Windows.Forms.Label()
        Me.FhqLabel11 = New System.Windows.Forms.Label()
        Me.FhqLabel13 = New System.Windows.Forms.Label()
        Me.FhqLabel14 = New System.Windows.Forms.Label()
        Me.FhqLabel15 = New System.Windows.Forms.Label()
        Me.FhqLabel18 = New System.Windows.Forms.Label()
        Me.FhqLabel19 = New System.Windows.Forms.Label()
        Me.FhqLabel2 = New System.Windows.Forms.Label()
        Me.FhqLabel20 = New System.Windows.Forms.Label()
        Me.FhqLabel21 = New System.Windows.Forms.Label()
        Me.FhqLabel22 = New System.Windows.Forms.Label()
        Me.FhqLabel3 = New System.Windows.Forms.Label()
        Me.FhqLabel4 = New System.Windows.Forms.Label()
        Me.FhqLabel7 = New System.Windows.Forms.Label()
        Me.FhqNetTransferred = New System.Windows.Forms.TextBox()
        Me.FhqNrTr = New System.Windows.Forms.TextBox()
        Me.FPComboSede = New System.Windows.Forms.ComboBox()
        Me.FPCommand1 = New System.Windows.Forms.Button()
        Me.FPContratto = New System.Windows.Forms.TextBox()
        Me.FPData = New System.Windows.Forms.TextBox()
        Me.FPDCData1 = New System.Windows.Forms.ComboBox()
        Me.FPDCData2 = New System.Windows.Forms.ComboBox()
        Me.FPDcData3 = New System.Windows.Forms.ComboBox()
        Me.FPDcProgetto = New System.Windows.Forms.ComboBox()
        Me.FPDCSedeAmm = New System.Windows.Forms.ComboBox()
        Me.FPDcValuta = New System.Windows.Forms.ComboBox()
        Me.FPDescription = New System.Windows.Forms.TextBox()
        Me.FPLabel1 = New System.Windows.Forms.Label()
        Me.FPLabel11 = New System.Windows.Forms.Label()
        Me.FPLabel2 = New System.Windows.Forms.Label()
        Me.FPLabel21 = New System.Windows.Forms.Label()
        Me.FPLabel22 = New System.Windows.Forms.Label()
        Me.FPLabel23 = New System.Windows.Forms.Label()
        Me.FPLabel3 = New System.Windows.Forms.Label()
        Me.FPLabel4 = New System.Windows.Forms.Label()
        Me.FPLabel5 = New System.Windows.Forms.Label()
        Me.FPLabel6 = New System.Windows.Forms.Label()
        Me.FPLabel8 = New System.Windows.Forms.Label()
        Me.FRLBankcharges = New System.Windows.Forms.TextBox()
        Me.FRLCambiatiInforEuro = New System.Windows.Forms.TextBox()
        Me.FRLCheck1 = New System.Windows.Forms.CheckBox()
        Me.FRLCombo7 = New System.Windows.Forms.TextBox()
        Me.FRLCSedeAmm = New System.Windows.Forms.ComboBox()
        Me.FRLDCBanca1 = New System.Windows.Forms.ComboBox()
        Me.FRLDcDCambio = New System.Windows.Forms.ComboBox()
        Me.FRLDCDestin = New System.Windows.Forms.ComboBox()
        Me.FRLDcProgetto = New System.Windows.Forms.ComboBox()
        Me.FRLDcSede = New System.Windows.Forms.ComboBox()
        Me.FRLDcSpese = New System.Windows.Forms.ComboBox()
        Me.FRLDcValute = New System.Windows.Forms.ComboBox()
        Me.FRLDescription = New System.Windows.Forms.TextBox()
        Me.FRLDiffCambioCambiati = New System.Windows.Forms.TextBox()
        Me.FRLExchangeRate = New System.Windows.Forms.TextBox()
        Me.FRLgrossbirr = New System.Windows.Forms.TextBox()
        Me.FRLIddate = New System.Windows.Forms.TextBox()
        Me.FRLLabel1 = New System.Windows.Forms.Label()
        Me.FRLLabel11 = New System.Windows.Forms.Label()
        Me.FRLLabel12 = New System.Windows.Forms.Label()
        Me.FRLLabel13 = New System.Windows.Forms.Label()
        Me.FRLLabel14 = New System.Windows.Forms.Label()
        Me.FRLLabel18 = New System.Windows.Forms.Label()
        Me.FRLLabel19 = New System.Windows.Forms.Label()
        Me.FRLLabel2 = New System.Windows.Forms.Label()
        Me.FRLLabel20 = New System.Windows.Forms.Label()
        Me.FRLLabel21 = New System.Windows.Forms.Label()
        Me.FRLLabel22 = New System.Windows.Forms.Label()
        Me.FRLLabel24 = New System.Windows.Forms.Label()
        Me.FRLLabel3 = New System.Windows.Forms.Label()
        Me.FRLLabel30 = New System.Windows.Forms.Label()
        Me.FRLLabel31 = New System.Windows.Forms.Label()
        Me.FRLLabel32 = New System.Windows.Forms.Label()
        Me.FRLLabel4 = New System.Windows.Forms.Label()
        Me.FRLLabel5 = New System.Windows.Forms.Label()
        Me.FRLLabel6 = New System.Windows.Forms.Label()
        Me.FRLLabel7 = New System.Windows.Forms.Label()
        Me.FRLLabel8 = New System.Windows.Forms.Label()
        Me.FRLLabel9 = New System.Windows.Forms.Label()
        Me.FRLNetTransferred = New System.Windows.Forms.TextBox()
        Me.FRLNumTr = New System.Windows.Forms.TextBox()
        Me.FRLreceived = New System.Windows.Forms.TextBox()
        Me.IDCBSede = New System.Windows.Forms.ComboBox()
        Me.IDCBSedeAmm = New System.Windows.Forms.ComboBox()
        Me.IDContoAvereDonor = New System.Windows.Forms.TextBox()
        Me.IDDataCombo2 = New System.Windows.Forms.ComboBox()
        Me.IDDataCombo3 = New System.Windows.Forms.ComboBox()
        Me.IDDCBItem2 = New System.Windows.Forms.ComboBox()
        Me.IDDcProgetto = New System.Windows.Forms.ComboBox()
        Me.IDDescription = New System.Windows.Forms.TextBox()
        Me.IdExchRate = New System.Windows.Forms.TextBox()
        Me.IDGrossBirr = New System.Windows.Forms.TextBox()
        Me.IDIddate = New System.Windows.Forms.TextBox()
        Me.IDLabel1 = New System.Windows.Forms.Label()
        Me.IDLabel11 = New System.Windows.Forms.Label()
        Me.IDLabel13 = New System.Windows.Forms.Label()
        Me.IDLabel18 = New System.Windows.Forms.Label()
        Me.IDLabel19 = New System.Windows.Forms.Label()
        Me.IDLabel2 = New System.Windows.Forms.Label()
        Me.IDLabel21 = New System.Windows.Forms.Label()
        Me.IDLabel22 = New System.Windows.Forms.Label()
        Me.IDLabel24 = New System.Windows.Forms.Label()
        Me.IDLabel3 = New System.Windows.Forms.Label()
        Me.IDLabel4 = New System.Windows.Forms.Label()
        Me.IDLabel5 = New System.Windows.Forms.Label()
        Me.IDLabel7 = New System.Windows.Forms.Label()
        Me.IDLabel8 = New System.Windows.Forms.Label()
        Me.IDLabel9 = New System.Windows.Forms.Label()
        Me.IDLCombo7 = New System.Windows.Forms.TextBox()
        Me.IDLDataCombo2 = New System.Windows.Forms.ComboBox()
        Me.IDLDCBanca1 = New System.Windows.Forms.ComboBox()
        Me.IDLDcProgetto = New System.Windows.Forms.ComboBox()
        Me.IDLDCSede = New System.Windows.Forms.ComboBox()
        Me.IDLDCSedeAmm = New System.Windows.Forms.ComboBox()
        Me.IDLDcValuta = New System.Windows.Forms.ComboBox()
        Me.IDLDescription = New System.Windows.Forms.TextBox()
        Me.IDLExchRate = New System.Windows.Forms.TextBox()
        Me.IDLGrossBirr = New System.Windows.Forms.TextBox()
        Me.IDLIddate = New System.Windows.Forms.TextBox()
        Me.IDLLabel1 = New System.Windows.Forms.Label()
        Me.IDLLabel11 = New System.Windows.Forms.Label()
        Me.IDLLabel13 = New System.Windows.Forms.Label()
        Me.IDLLabel19 = New System.Windows.Forms.Label()
        Me.IDLLabel2 = New System.Windows.Forms.Label()
        Me.IDLLabel21 = New System.Windows.Forms.Label()
        Me.IDLLabel22 = New System.Windows.Forms.Label()
        Me.IDLLabel3 = New System.Windows.Forms.Label()
        Me.IDLLabel4 = New System.Windows.Forms.Label()
        Me.IDLLabel5 = New System.Windows.Forms.Label()
        Me.IDLLabel6 = New System.Windows.Forms.Label()
        Me.IDLLabel7 = New System.Windows.Forms.Label()
        Me.IDLLabel8 = New System.Windows.Forms.Label()
        Me.IDLLabel9 = New System.Windows.Forms.Label()
        Me.IDLLabel99 = New System.Windows.Forms.Label()
        Me.IDLNetTransferred = New System.Windows.Forms.TextBox()
        Me.IDLNumTr = New System.Windows.Forms.TextBox()
        Me.IDLNumTrIncasso = New System.Windows.Forms.TextBox()
        Me.IdNetTransferred = New System.Windows.Forms.TextBox()
        Me.IDNumTr = New System.Windows.Forms.TextBox()
        Me.IDNumTrIncasso = New System.Windows.Forms.TextBox()
        Me.IPR_Bankcharges = New System.Windows.Forms.TextBox()
        Me.IPR_Check3 = New System.Windows.Forms.CheckBox()
        Me.IPR_DCBanca1 = New System.Windows.Forms.ComboBox()
        Me.IPR_DcProgetto = New System.Windows.Forms.ComboBox()
        Me.IPR_DcSede = New System.Windows.Forms.ComboBox()
        Me.IPR_DcSedeAmm = New System.Windows.Forms.ComboBox()
        Me.IPR_DcSpese = New System.Windows.Forms.ComboBox()
        Me.IPR_DcTransfer = New System.Windows.Forms.ComboBox()
        Me.IPR_DcValute = New System.Windows.Forms.ComboBox()
        Me.IPR_Description = New System.Windows.Forms.TextBox()
        Me.IPR_ExcRate = New System.Windows.Forms.TextBox()
        Me.IPR_Grossbirr = New System.Windows.Forms.TextBox()
        Me.IPR_IddataBilancio = New System.Windows.Forms.TextBox()
        Me.IPR_Iddate = New System.Windows.Forms.TextBox()
        Me.IPR_Label1 = New System.Windows.Forms.Label()
        Me.IPR_Label10 = New System.Windows.Forms.Label()
        Me.IPR_Label11 = New System.Windows.Forms.Label()
        Me.IPR_Label12 = New System.Windows.Forms.Label()
        Me.IPR_Label13 = New System.Windows.Forms.Label()
        Me.IPR_Label14 = New System.Windows.Forms.Label()
        Me.IPR_Label15 = New System.Windows.Forms.Label()
        Me.IPR_Label18 = New System.Windows.Forms.Label()
        Me.IPR_Label19 = New System.Windows.Forms.Label()
        Me.IPR_Label2 = New System.Windows.Forms.Label()
        Me.IPR_Label20 = New System.Windows.Forms.Label()
        Me.IPR_Label21 = New System.Windows.Forms.Label()
        Me.IPR_Label22 = New System.Windows.Forms.Label()
        Me.IPR_Label3 = New System.Windows.Forms.Label()
        Me.IPR_Label4 = New System.Windows.Forms.Label()
        Me.IPR_Label6 = New System.Windows.Forms.Label()
        Me.IPR_Label7 = New System.Windows.Forms.Label()
        Me.IPR_Label8 = New System.Windows.Forms.Label()
        Me.IPR_NetTransferred = New System.Windows.Forms.TextBox()
        Me.IPR_NrTr = New System.Windows.Forms.TextBox()
        Me.IPR_Received = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.LastNrPn = New System.Windows.Forms.TextBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage14 = New System.Windows.Forms.TabPage()
        Me.TabPage15 = New System.Windows.Forms.TabPage()
        Me.TabPage16 = New System.Windows.Forms.TabPage()
        Me.TabPage17 = New System.Windows.Forms.TabPage()
        Me.TabPage18 = New System.Windows.Forms.TabPage()
        Me.TabPage19 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage20 = New System.Windows.Forms.TabPage()
        Me.TabPage21 = New System.Windows.Forms.TabPage()
        Me.TabPage22 = New System.Windows.Forms.TabPage()
        Me.TabPage23 = New System.Windows.Forms.TabPage()
        Me.TabPage25 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TCOMAmountInCurrency = New System.Windows.Forms.TextBox()
        Me.TCOMBankcharges = New System.Windows.Forms.TextBox()
        Me.TCOMChanged = New System.Windows.Forms.TextBox()
        Me.TCOMCombo4 = New System.Windows.Forms.TextBox()
        Me.TCOMCombo7 = New System.Windows.Forms.TextBox()
        Me.TCOMDCBanca1 = New System.Windows.Forms.ComboBox()
        Me.TCOMDcBanca2 = New System.Windows.Forms.ComboBox()
        Me.TCOMDcDCambio = New System.Windows.Forms.ComboBox()
        Me.TCOMDcProgetto = New System.Windows.Forms.ComboBox()
        Me.TCOMDcProgetto1 = New System.Windows.Forms.ComboBox()
        Me.TCOMDcSede = New System.Windows.Forms.ComboBox()
        Me.TCOMDcSede1 = New System.Windows.Forms.ComboBox()
        Me.TCOMDcSedeAmm = New System.Windows.Forms.ComboBox()
        Me.TCOMDcSedeAmm1 = New System.Windows.Forms.ComboBox()
        Me.TCOMDcSpese = New System.Windows.Forms.ComboBox()
        Me.TCOMDcValute1 = New System.Windows.Forms.ComboBox()
        Me.TCOMDcValute2 = New System.Windows.Forms.ComboBox()
        Me.TCOMDescrizione = New System.Windows.Forms.TextBox()
        Me.TCOMDifCChanged = New System.Windows.Forms.TextBox()
        Me.TCOMExchangeRate = New System.Windows.Forms.TextBox()
        Me.TCOMExcRate_C = New System.Windows.Forms.TextBox()
        Me.TCOMFrame5 = New System.Windows.Forms.GroupBox()
        Me.TCOMFrame7 = New System.Windows.Forms.GroupBox()
        Me.TCOMGrossbirr = New System.Windows.Forms.TextBox()
        Me.TCOMIddate = New System.Windows.Forms.TextBox()
        Me.TCOMLabel1 = New System.Windows.Forms.Label()
        Me.TCOMLabel10 = New System.Windows.Forms.Label()
        Me.TCOMLabel11 = New System.Windows.Forms.Label()
        Me.TCOMLabel12 = New System.Windows.Forms.Label()
        Me.TCOMLabel13 = New System.Windows.Forms.Label()
        Me.TCOMLabel14 = New System.Windows.Forms.Label()
        Me.TCOMLabel16 = New System.Windows.Forms.Label()
        Me.TCOMLabel17 = New System.Windows.Forms.Label()
        Me.TCOMLabel18 = New System.Windows.Forms.Label()
        Me.TCOMLabel19 = New System.Windows.Forms.Label()
        Me.TCOMLabel2 = New System.Windows.Forms.Label()
        Me.TCOMLabel20 = New System.Windows.Forms.Label()
        Me.TCOMLabel21 = New System.Windows.Forms.Label()
        Me.TCOMLabel22 = New System.Windows.Forms.Label()
        Me.TCOMLabel23 = New System.Windows.Forms.Label()
        Me.TCOMLabel24 = New System.Windows.Forms.Label()
        Me.TCOMLabel25 = New System.Windows.Forms.Label()
        Me.TCOMLabel26 = New System.Windows.Forms.Label()
        Me.TCOMLabel3 = New System.Windows.Forms.Label()
        Me.TCOMLabel30 = New System.Windows.Forms.Label()
        Me.TCOMLabel31 = New System.Windows.Forms.Label()
        Me.TCOMLabel32 = New System.Windows.Forms.Label()
        Me.TCOMLabel4 = New System.Windows.Forms.Label()
        Me.TCOMLabel5 = New System.Windows.Forms.Label()
        Me.TCOMLabel6 = New System.Windows.Forms.Label()
        Me.TCOMLabel7 = New System.Windows.Forms.Label()
        Me.TCOMLabel8 = New System.Windows.Forms.Label()
        Me.TCOMLabel9 = New System.Windows.Forms.Label()
        Me.TCOMNetTransferred = New System.Windows.Forms.TextBox()
        Me.TCOMNumTr_C = New System.Windows.Forms.TextBox()
        Me.TCOMNumTr_S = New System.Windows.Forms.TextBox()
        Me.TCOMNumTrGc_Dc = New System.Windows.Forms.TextBox()
        Me.TCOMNumTrGcC = New System.Windows.Forms.TextBox()
        Me.TCOMNumTrGcS = New System.Windows.Forms.TextBox()
        Me.TCOMReceived = New System.Windows.Forms.TextBox()
        Me.THqHqBankcharges = New System.Windows.Forms.TextBox()
        Me.THqHqCheck3 = New System.Windows.Forms.CheckBox()
        Me.THqHqDCBanca1 = New System.Windows.Forms.ComboBox()
        Me.THqHqDcContatto = New System.Windows.Forms.ComboBox()
        Me.THqHqDcProgetto = New System.Windows.Forms.ComboBox()
        Me.THqHqDcSede = New System.Windows.Forms.ComboBox()
        Me.THqHqDcSedeAmm = New System.Windows.Forms.ComboBox()
        Me.THqHqDcSpese = New System.Windows.Forms.ComboBox()
        Me.THqHqDcTransfer = New System.Windows.Forms.ComboBox()
        Me.THqHqDcValute = New System.Windows.Forms.ComboBox()
        Me.THqHqDescription = New System.Windows.Forms.TextBox()
        Me.THqHqExchangeRate = New System.Windows.Forms.TextBox()
        Me.THqHqGrossbirr = New System.Windows.Forms.TextBox()
        Me.THqHqIdDataBil = New System.Windows.Forms.TextBox()
        Me.THqHqIdDate = New System.Windows.Forms.TextBox()
        Me.THqHqLabel1 = New System.Windows.Forms.Label()
        Me.THqHqLabel10 = New System.Windows.Forms.Label()
        Me.THqHqLabel11 = New System.Windows.Forms.Label()
        Me.THqHqLabel12 = New System.Windows.Forms.Label()
        Me.THqHqLabel13 = New System.Windows.Forms.Label()
        Me.THqHqLabel14 = New System.Windows.Forms.Label()
        Me.THqHqLabel15 = New System.Windows.Forms.Label()
        Me.THqHqLabel18 = New System.Windows.Forms.Label()
        Me.THqHqLabel19 = New System.Windows.Forms.Label()
        Me.THqHqLabel2 = New System.Windows.Forms.Label()
        Me.THqHqLabel20 = New System.Windows.Forms.Label()
        Me.THqHqLabel21 = New System.Windows.Forms.Label()
        Me.THqHqLabel22 = New System.Windows.Forms.Label()
        Me.THqHqLabel3 = New System.Windows.Forms.Label()
        Me.THqHqLabel4 = New System.Windows.Forms.Label()
        Me.THqHqLabel6 = New System.Windows.Forms.Label()
        Me.THqHqLabel7 = New System.Windows.Forms.Label()
        Me.THqHqLabel8 = New System.Windows.Forms.Label()
        Me.THqHqLabel9 = New System.Windows.Forms.Label()
        Me.THqHqNetTransferred = New System.Windows.Forms.TextBox()
        Me.THqHqNrTr = New System.Windows.Forms.TextBox()
        Me.THqHqreceived = New System.Windows.Forms.TextBox()
        Me.TLHQBankcharges = New System.Windows.Forms.TextBox()
        Me.TLHQCheck3 = New System.Windows.Forms.CheckBox()
        Me.TLHQDCBanca1 = New System.Windows.Forms.ComboBox()
        Me.TLHQDcProgetto = New System.Windows.Forms.ComboBox()
        Me.TLHQDcSede = New System.Windows.Forms.ComboBox()
        Me.TLHQDcSedeAmm = New System.Windows.Forms.ComboBox()
        Me.TLHQDcSpese = New System.Windows.Forms.ComboBox()
        Me.TLHQDcTransfer = New System.Windows.Forms.ComboBox()
        Me.TLHQDcValute = New System.Windows.Forms.ComboBox()
        Me.TLHQDescription = New System.Windows.Forms.TextBox()
        Me.TLHQExchangeRate = New System.Windows.Forms.TextBox()
        Me.TLHQFrame4 = New System.Windows.Forms.GroupBox()
        Me.TLHQFrame5 = New System.Windows.Forms.GroupBox()
        Me.TLHQGrossbirr = New System.Windows.Forms.TextBox()
        Me.TLHQIdDataBil = New System.Windows.Forms.TextBox()
        Me.TLHQIddate = New System.Windows.Forms.TextBox()
        Me.TLHQLabel1 = New System.Windows.Forms.Label()
        Me.TLHQLabel10 = New System.Windows.Forms.Label()
        Me.TLHQLabel11 = New System.Windows.Forms.Label()
        Me.TLHQLabel12 = New System.Windows.Forms.Label()
        Me.TLHQLabel13 = New System.Windows.Forms.Label()
        Me.TLHQLabel14 = New System.Windows.Forms.Label()
        Me.TLHQLabel15 = New System.Windows.Forms.Label()
        Me.TLHQLabel18 = New System.Windows.Forms.Label()
        Me.TLHQLabel19 = New System.Windows.Forms.Label()
        Me.TLHQLabel2 = New System.Windows.Forms.Label()
        Me.TLHQLabel20 = New System.Windows.Forms.Label()
        Me.TLHQLabel21 = New System.Windows.Forms.Label()
        Me.TLHQLabel22 = New System.Windows.Forms.Label()
        Me.TLHQLabel3 = New System.Windows.Forms.Label()
        Me.TLHQLabel4 = New System.Windows.Forms.Label()
        Me.TLHQLabel6 = New System.Windows.Forms.Label()
        Me.TLHQLabel7 = New System.Windows.Forms.Label()
        Me.TLHQLabel8 = New System.Windows.Forms.Label()
        Me.TLHQNetTransferred = New System.Windows.Forms.TextBox()
        Me.TLHQNrTr = New System.Windows.Forms.TextBox()
        Me.TLHQReceived = New System.Windows.Forms.TextBox()
        Me.TONGAmountInCurrency = New System.Windows.Forms.TextBox()
        Me.TONGBankcharges = New System.Windows.Forms.TextBox()
        Me.TONGCInforEuro = New System.Windows.Forms.TextBox()
        Me.TONGCombo51 = New System.Windows.Forms.TextBox()
        Me.TONGComboSede = New System.Windows.Forms.ComboBox()
        Me.TONGComboSede1 = New System.Windows.Forms.ComboBox()
        Me.TONGComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.TONGComboSedeAmm1 = New System.Windows.Forms.ComboBox()
        Me.TONGCommand1 = New System.Windows.Forms.Button()
        Me.TONGDCBanca1 = New System.Windows.Forms.ComboBox()
        Me.TONGDCBanca2 = New System.Windows.Forms.ComboBox()
        Me.TONGDcContatto = New System.Windows.Forms.ComboBox()
        Me.TONGDcDCambio = New System.Windows.Forms.ComboBox()
        Me.TONGDcProgetto = New System.Windows.Forms.ComboBox()
        Me.TONGDcSpese = New System.Windows.Forms.ComboBox()
        Me.TONGDcValute1 = New System.Windows.Forms.ComboBox()
        Me.TONGDcValute2 = New System.Windows.Forms.ComboBox()
        Me.TONGDescription = New System.Windows.Forms.TextBox()
        Me.TONGDiffCCambiati = New System.Windows.Forms.TextBox()
        Me.TONGExcRate = New System.Windows.Forms.TextBox()
        Me.TONGExcRate_C = New System.Windows.Forms.TextBox()
        Me.TONGFrame5 = New System.Windows.Forms.GroupBox()
        Me.TONGFrame7 = New System.Windows.Forms.GroupBox()
        Me.TONGGrossBirr = New System.Windows.Forms.TextBox()
        Me.TONGIddate = New System.Windows.Forms.TextBox()
        Me.TONGLabel1 = New System.Windows.Forms.Label()
        Me.TONGLabel10 = New System.Windows.Forms.Label()
        Me.TONGLabel11 = New System.Windows.Forms.Label()
        Me.TONGLabel12 = New System.Windows.Forms.Label()
        Me.TONGLabel14 = New System.Windows.Forms.Label()
        Me.TONGLabel15 = New System.Windows.Forms.Label()
        Me.TONGLabel16 = New System.Windows.Forms.Label()
        Me.TONGLabel17 = New System.Windows.Forms.Label()
        Me.TONGLabel18 = New System.Windows.Forms.Label()
        Me.TONGLabel19 = New System.Windows.Forms.Label()
        Me.TONGLabel2 = New System.Windows.Forms.Label()
        Me.TONGLabel20 = New System.Windows.Forms.Label()
        Me.TONGLabel21 = New System.Windows.Forms.Label()
        Me.TONGLabel22 = New System.Windows.Forms.Label()
        Me.TONGLabel23 = New System.Windows.Forms.Label()
        Me.TONGLabel24 = New System.Windows.Forms.Label()
        Me.TONGLabel25 = New System.Windows.Forms.Label()
        Me.TONGLabel26 = New System.Windows.Forms.Label()
        Me.TONGLabel27 = New System.Windows.Forms.Label()
        Me.TONGLabel3 = New System.Windows.Forms.Label()
        Me.TONGLabel30 = New System.Windows.Forms.Label()
        Me.TONGLabel31 = New System.Windows.Forms.Label()
        Me.TONGLabel32 = New System.Windows.Forms.Label()
        Me.TONGLabel4 = New System.Windows.Forms.Label()
        Me.TONGLabel6 = New System.Windows.Forms.Label()
        Me.TONGLabel7 = New System.Windows.Forms.Label()
        Me.TONGLabel8 = New System.Windows.Forms.Label()
        Me.TONGLabel9 = New System.Windows.Forms.Label()
        Me.TONGLifo = New System.Windows.Forms.TextBox()
        Me.TONGNetTransferred = New System.Windows.Forms.TextBox()
        Me.TONGNumTr_C = New System.Windows.Forms.TextBox()
        Me.TONGNumTr_D = New System.Windows.Forms.TextBox()
        Me.TONGNumTr_S = New System.Windows.Forms.TextBox()
        Me.TONGReceived = New System.Windows.Forms.TextBox()
        Me.TRAmountInCurr = New System.Windows.Forms.TextBox()
        Me.TRCombo4 = New System.Windows.Forms.TextBox()
        Me.TRComboSede = New System.Windows.Forms.ComboBox()
        Me.TRDCBanca1 = New System.Windows.Forms.ComboBox()
        Me.TRDcContatto = New System.Windows.Forms.ComboBox()
        Me.TRDcProgetto = New System.Windows.Forms.ComboBox()
        Me.TRDCSedeAmm = New System.Windows.Forms.ComboBox()
        Me.TRDcSpese = New System.Windows.Forms.ComboBox()
        Me.TRDCValute = New System.Windows.Forms.ComboBox()
        Me.TRDescrizione = New System.Windows.Forms.TextBox()
        Me.TRExcRate = New System.Windows.Forms.TextBox()
        Me.TRFrame1 = New System.Windows.Forms.GroupBox()
        Me.TRGrossTransferred = New System.Windows.Forms.TextBox()
        Me.TRIddate = New System.Windows.Forms.TextBox()
        Me.TRLabel1 = New System.Windows.Forms.Label()
        Me.TRLabel10 = New System.Windows.Forms.Label()
        Me.TRLabel11 = New System.Windows.Forms.Label()
        Me.TRLabel12 = New System.Windows.Forms.Label()
        Me.TRLabel13 = New System.Windows.Forms.Label()
        Me.TRLabel16 = New System.Windows.Forms.Label()
        Me.TRLabel2 = New System.Windows.Forms.Label()
        Me.TRLabel20 = New System.Windows.Forms.Label()
        Me.TRLabel21 = New System.Windows.Forms.Label()
        Me.TRLabel22 = New System.Windows.Forms.Label()
        Me.TRLabel24 = New System.Windows.Forms.Label()
        Me.TRLabel27 = New System.Windows.Forms.Label()
        Me.TRLabel3 = New System.Windows.Forms.Label()
        Me.TRLabel4 = New System.Windows.Forms.Label()
        Me.TRLabel5 = New System.Windows.Forms.Label()
        Me.TRLabel6 = New System.Windows.Forms.Label()
        Me.TRLabel7 = New System.Windows.Forms.Label()
        Me.TRLabel8 = New System.Windows.Forms.Label()
        Me.TRLabel9 = New System.Windows.Forms.Label()
        Me.TRNettoValuta = New System.Windows.Forms.TextBox()
        Me.TRNetTransferred = New System.Windows.Forms.TextBox()
        Me.TRNumReg = New System.Windows.Forms.TextBox()
        Me.TRTransfercharges = New System.Windows.Forms.TextBox()
        Me.TRTransfersChargeVal = New System.Windows.Forms.TextBox()
        Me.VDcProgetto = New System.Windows.Forms.ComboBox()
        Me.VDcSede = New System.Windows.Forms.ComboBox()
        Me.VDcSedeAmm = New System.Windows.Forms.ComboBox()
        Me.VDCValute = New System.Windows.Forms.ComboBox()
        Me.ViewCommand5 = New System.Windows.Forms.Button()
        Me.ViewCommand6 = New System.Windows.Forms.Button()
        Me.ViewRB1 = New System.Windows.Forms.RadioButton()
        Me.ViewRB2 = New System.Windows.Forms.RadioButton()
        Me.ViewRB3 = New System.Windows.Forms.RadioButton()
        Me.ViewRB4 = New System.Windows.Forms.RadioButton()
        Me.ViewRB5 = New System.Windows.Forms.RadioButton()
        Me.ViewRB6 = New System.Windows.Forms.RadioButton()
        Me.ViewRB7 = New System.Windows.Forms.RadioButton()
        Me.ViewRB8 = New System.Windows.Forms.RadioButton()
        Me.TabControl2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage14.SuspendLayout()
        Me.TabPage15.SuspendLayout()
        Me.TabPage16.SuspendLayout()
        Me.TabPage17.SuspendLayout()
        Me.TabPage18.SuspendLayout()
        Me.TabPage19.SuspendLayout()
        Me.TabPage20.SuspendLayout()
        Me.TabPage21.SuspendLayout()
        Me.TabPage22.SuspendLayout()
        Me.TabPage23.SuspendLayout()
        Me.TabPage25.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.CNGCFrame5.SuspendLayout()
        Me.CNGCFrame7.SuspendLayout()
        Me.TCOMFrame5.SuspendLayout()
        Me.TCOMFrame7.SuspendLayout()
        Me.TLHQFrame4.SuspendLayout()
        Me.TLHQFrame5.SuspendLayout()
        Me.TONGFrame5.SuspendLayout()
        Me.TONGFrame7.SuspendLayout()
        Me.TRFrame1.SuspendLayout()
        Me.SuspendLayout()
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.TabIndex = 1
        Me.TabPage1.Text = "Loan to Projects"
        Me.TabPage1.UseVisualStyleBackColor = True
        Me.IPR_Label21.Location = New System.Drawing.Point(8, 8)
        Me.IPR_Label21.Name = "IPR_Label21"
        Me.IPR_Label21.Size = New System.Drawing.Size(600, 20)
        Me.IPR_Label21.TabIndex = 2
        Me.IPR_Label21.Text = "Transfers Sent between Office"
        Me.IPR_Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.IPR_Label1.Location = New System.Drawing.Point(8, 43)
        Me.IPR_Label1.Name = "IPR_Label1"
        Me.IPR_Label1.Size = New System.Drawing.Size(150, 20)
        Me.IPR_Label1.TabIndex = 3
        Me.IPR_Label1.Text = "Date"
        Me.IPR_Iddate.Location = New System.Drawing.Point(164, 40)
        Me.IPR_Iddate.Name = "IPR_Iddate"
        Me.IPR_Iddate.Size = New System.Drawing.Size(214, 20)
        Me.IPR_Iddate.TabIndex = 4
        Me.IPR_Label15.Location = New System.Drawing.Point(8, 70)
        Me.IPR_Label15.Name = "IPR_Label15"
        Me.IPR_Label15.Size = New System.Drawing.Size(150, 20)
        Me.IPR_Label15.TabIndex = 5
        Me.IPR_Label15.Text = "Report Date"
        Me.IPR_IddataBilancio.Location = New System.Drawing.Point(164, 67)
        Me.IPR_IddataBilancio.Name = "IPR_IddataBilancio"
        Me.IPR_IddataBilancio.Size = New System.Drawing.Size(214, 20)
        Me.IPR_IddataBilancio.TabIndex = 6
        Me.IPR_Label2.Location = New System.Drawing.Point(8, 97)
        Me.IPR_Label2.Name = "IPR_Label2"
        Me.IPR_Label2.Size = New System.Drawing.Size(150, 20)
        Me.IPR_Label2.TabIndex = 7
        Me.IPR_Label2.Text = "Project"
        Me.IPR_DcProgetto.Location = New System.Drawing.Point(164, 94)
        Me.IPR_DcProgetto.Name = "IPR_DcProgetto"
        Me.IPR_DcProgetto.Size = New System.Drawing.Size(214, 20)
        Me.IPR_DcProgetto.TabIndex = 8
        Me.IPR_Label22.Location = New System.Drawing.Point(8, 124)
        Me.IPR_Label22.Name = "IPR_Label22"
        Me.IPR_Label22.Size = New System.Drawing.Size(150, 20)
        Me.IPR_Label22.TabIndex = 9
        Me.IPR_Label22.Text = "Office Charged"
        Me.IPR_DcSede.Location = New System.Drawing.Point(164, 121)
        Me.IPR_DcSede.Name = "IPR_DcSede"
        Me.IPR_DcSede.Size = New System.Drawing.Size(214, 20)
        Me.IPR_DcSede.TabIndex = 10
        Me.IPR_Label14.Location = New System.Drawing.Point(8, 151)
        Me.IPR_Label14.Name = "IPR_Label14"
        Me.IPR_Label14.Size = New System.Drawing.Size(150, 20)
        Me.IPR_Label14.TabIndex = 11
        Me.IPR_Label14.Text = "Field charged"
        Me.IPR_DcSedeAmm.Location = New System.Drawing.Point(164, 148)
        Me.IPR_DcSedeAmm.Name = "IPR_DcSedeAmm"
        Me.IPR_DcSedeAmm.Size = New System.Drawing.Size(214, 20)
        Me.IPR_DcSedeAmm.TabIndex = 12
        Me.IPR_Label18.Location = New System.Drawing.Point(8, 178)
        Me.IPR_Label18.Name = "IPR_Label18"
        Me.IPR_Label18.Size = New System.Drawing.Size(150, 20)
        Me.IPR_Label18.TabIndex = 13
        Me.IPR_Label18.Text = "Currency"
        Me.IPR_DcValute.Location = New System.Drawing.Point(164, 175)
        Me.IPR_DcValute.Name = "IPR_DcValute"
        Me.IPR_DcValute.Size = New System.Drawing.Size(214, 20)
        Me.IPR_DcValute.TabIndex = 14
        Me.IPR_Label3.Location = New System.Drawing.Point(8, 205)
        Me.IPR_Label3.Name = "IPR_Label3"
        Me.IPR_Label3.Size = New System.Drawing.Size(150, 20)
        Me.IPR_Label3.TabIndex = 15
        Me.IPR_Label3.Text = "Description"
        Me.IPR_Description.Location = New System.Drawing.Point(164, 202)
        Me.IPR_Description.Name = "IPR_Description"
        Me.IPR_Description.Size = New System.Drawing.Size(214, 20)
        Me.IPR_Description.TabIndex = 16
        Me.IPR_Label11.Location = New System.Drawing.Point(8, 232)
        Me.IPR_Label11.Name = "IPR_Label11"
        Me.IPR_Label11.Size = New System.Drawing.Size(150, 20)
        Me.IPR_Label11.TabIndex = 17
        Me.IPR_Label11.Text = "Record no."
        Me.IPR_NrTr.Location = New System.Drawing.Point(164, 229)
        Me.IPR_NrTr.Name = "IPR_NrTr"
        Me.IPR_NrTr.Size = New System.Drawing.Size(214, 20)
        Me.IPR_NrTr.TabIndex = 18
        Me.IPR_Label13.Location = New System.Drawing.Point(398, 43)
        Me.IPR_Label13.Name = "IPR_Label13"
        Me.IPR_Label13.Size = New System.Drawing.Size(150, 20)
        Me.IPR_Label13.TabIndex = 19
        Me.IPR_Label13.Text = "From  Account"
        Me.IPR_DCBanca1.Location = New System.Drawing.Point(554, 40)
        Me.IPR_DCBanca1.Name = "IPR_DCBanca1"
        Me.IPR_DCBanca1.Size = New System.Drawing.Size(214, 20)
        Me.IPR_DCBanca1.TabIndex = 20
        Me.IPR_Label20.Location = New System.Drawing.Point(398, 70)
        Me.IPR_Label20.Name = "IPR_Label20"
        Me.IPR_Label20.Size = New System.Drawing.Size(150, 20)
        Me.IPR_Label20.TabIndex = 21
        Me.IPR_Label20.Text = "Account for Transfers"
        Me.IPR_DcTransfer.Location = New System.Drawing.Point(554, 67)
        Me.IPR_DcTransfer.Name = "IPR_DcTransfer"
        Me.IPR_DcTransfer.Size = New System.Drawing.Size(214, 20)
        Me.IPR_DcTransfer.TabIndex = 22
        Me.IPR_Label4.Location = New System.Drawing.Point(398, 97)
        Me.IPR_Label4.Name = "IPR_Label4"
        Me.IPR_Label4.Size = New System.Drawing.Size(150, 20)
        Me.IPR_Label4.TabIndex = 23
        Me.IPR_Label4.Text = "GrossAmount"
        Me.IPR_Grossbirr.Location = New System.Drawing.Point(554, 94)
        Me.IPR_Grossbirr.Name = "IPR_Grossbirr"
        Me.IPR_Grossbirr.Size = New System.Drawing.Size(214, 20)
        Me.IPR_Grossbirr.TabIndex = 24
        Me.IPR_Label19.Location = New System.Drawing.Point(398, 124)
        Me.IPR_Label19.Name = "IPR_Label19"
        Me.IPR_Label19.Size = New System.Drawing.Size(150, 20)
        Me.IPR_Label19.TabIndex = 25
        Me.IPR_Label19.Text = "Rate"
        Me.IPR_ExcRate.Location = New System.Drawing.Point(554, 121)
        Me.IPR_ExcRate.Name = "IPR_ExcRate"
        Me.IPR_ExcRate.Size = New System.Drawing.Size(214, 20)
        Me.IPR_ExcRate.TabIndex = 26
        Me.IPR_Label7.Location = New System.Drawing.Point(398, 151)
        Me.IPR_Label7.Name = "IPR_Label7"
        Me.IPR_Label7.Size = New System.Drawing.Size(150, 20)
        Me.IPR_Label7.TabIndex = 27
        Me.IPR_Label7.Text = "Net " & ChrW(&H20AC)
        Me.IPR_NetTransferred.Location = New System.Drawing.Point(554, 148)
        Me.IPR_NetTransferred.Name = "IPR_NetTransferred"
        Me.IPR_NetTransferred.Size = New System.Drawing.Size(214, 20)
        Me.IPR_NetTransferred.TabIndex = 28
        Me.IPR_Label8.Location = New System.Drawing.Point(398, 178)
        Me.IPR_Label8.Name = "IPR_Label8"
        Me.IPR_Label8.Size = New System.Drawing.Size(150, 20)
        Me.IPR_Label8.TabIndex = 29
        Me.IPR_Label8.Text = "Net Amount"
        Me.IPR_Label10.Location = New System.Drawing.Point(398, 205)
        Me.IPR_Label10.Name = "IPR_Label10"
        Me.IPR_Label10.Size = New System.Drawing.Size(150, 20)
        Me.IPR_Label10.TabIndex = 30
        Me.IPR_Label10.Text = "Received"
        Me.IPR_Received.Location = New System.Drawing.Point(554, 202)
        Me.IPR_Received.Name = "IPR_Received"
        Me.IPR_Received.Size = New System.Drawing.Size(214, 20)
        Me.IPR_Received.TabIndex = 31
        Me.IPR_Label6.Location = New System.Drawing.Point(398, 232)
        Me.IPR_Label6.Name = "IPR_Label6"
        Me.IPR_Label6.Size = New System.Drawing.Size(150, 20)
        Me.IPR_Label6.TabIndex = 32
        Me.IPR_Label6.Text = "Local Expenses"
        Me.IPR_Bankcharges.Location = New System.Drawing.Point(554, 229)
        Me.IPR_Bankcharges.Name = "IPR_Bankcharges"
        Me.IPR_Bankcharges.Size = New System.Drawing.Size(214, 20)
        Me.IPR_Bankcharges.TabIndex = 33
        Me.IPR_Check3.Location = New System.Drawing.Point(398, 256)
        Me.IPR_Check3.Name = "IPR_Check3"
        Me.IPR_Check3.Size = New System.Drawing.Size(300, 24)
        Me.IPR_Check3.TabIndex = 34
        Me.IPR_Label12.Location = New System.Drawing.Point(398, 286)
        Me.IPR_Label12.Name = "IPR_Label12"
        Me.IPR_Label12.Size = New System.Drawing.Size(150, 20)
        Me.IPR_Label12.TabIndex = 35
        Me.IPR_Label12.Text = "Expenses"
        Me.IPR_DcSpese.Location = New System.Drawing.Point(554, 283)
        Me.IPR_DcSpese.Name = "IPR_DcSpese"
        Me.IPR_DcSpese.Size = New System.Drawing.Size(214, 20)
        Me.IPR_DcSpese.TabIndex = 36
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.TabIndex = 37
        Me.TabPage2.Text = "Funds received in HQ"
        Me.TabPage2.UseVisualStyleBackColor = True
        Me.FhqLabel21.Location = New System.Drawing.Point(8, 8)
        Me.FhqLabel21.Name = "FhqLabel21"
        Me.FhqLabel21.Size = New System.Drawing.Size(600, 20)
        Me.FhqLabel21.TabIndex = 38
        Me.FhqLabel21.Text = "Receiving Loan  to Branch"
        Me.FhqLabel21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.FhqLabel1.Location = New System.Drawing.Point(8, 43)
        Me.FhqLabel1.Name = "FhqLabel1"
        Me.FhqLabel1.Size = New System.Drawing.Size(150, 20)
        Me.FhqLabel1.TabIndex = 39
        Me.FhqLabel1.Text = "Date"
        Me.FhqIddate.Location = New System.Drawing.Point(164, 40)
        Me.FhqIddate.Name = "FhqIddate"
        Me.FhqIddate.Size = New System.Drawing.Size(214, 20)
        Me.FhqIddate.TabIndex = 40
        Me.FhqLabel15.Location = New System.Drawing.Point(8, 70)
        Me.FhqLabel15.Name = "FhqLabel15"
        Me.FhqLabel15.Size = New System.Drawing.Size(150, 20)
        Me.FhqLabel15.TabIndex = 41
        Me.FhqLabel15.Text = "Report Date"
        Me.FhqIdDataBil.Location = New System.Drawing.Point(164, 67)
        Me.FhqIdDataBil.Name = "FhqIdDataBil"
        Me.FhqIdDataBil.Size = New System.Drawing.Size(214, 20)
        Me.FhqIdDataBil.TabIndex = 42
        Me.FhqLabel2.Location = New System.Drawing.Point(8, 97)
        Me.FhqLabel2.Name = "FhqLabel2"
        Me.FhqLabel2.Size = New System.Drawing.Size(150, 20)
        Me.FhqLabel2.TabIndex = 43
        Me.FhqLabel2.Text = "Project"
        Me.FhqDcProgetto.Location = New System.Drawing.Point(164, 94)
        Me.FhqDcProgetto.Name = "FhqDcProgetto"
        Me.FhqDcProgetto.Size = New System.Drawing.Size(214, 20)
        Me.FhqDcProgetto.TabIndex = 44
        Me.FhqLabel22.Location = New System.Drawing.Point(8, 124)
        Me.FhqLabel22.Name = "FhqLabel22"
        Me.FhqLabel22.Size = New System.Drawing.Size(150, 20)
        Me.FhqLabel22.TabIndex = 45
        Me.FhqLabel22.Text = "Office Charged"
        Me.FhqDcSede.Location = New System.Drawing.Point(164, 121)
        Me.FhqDcSede.Name = "FhqDcSede"
        Me.FhqDcSede.Size = New System.Drawing.Size(214, 20)
        Me.FhqDcSede.TabIndex = 46
        Me.FhqLabel14.Location = New System.Drawing.Point(8, 151)
        Me.FhqLabel14.Name = "FhqLabel14"
        Me.FhqLabel14.Size = New System.Drawing.Size(150, 20)
        Me.FhqLabel14.TabIndex = 47
        Me.FhqLabel14.Text = "Field charged"
        Me.FhqDcSedeAmm.Location = New System.Drawing.Point(164, 148)
        Me.FhqDcSedeAmm.Name = "FhqDcSedeAmm"
        Me.FhqDcSedeAmm.Size = New System.Drawing.Size(214, 20)
        Me.FhqDcSedeAmm.TabIndex = 48
        Me.FhqLabel18.Location = New System.Drawing.Point(8, 178)
        Me.FhqLabel18.Name = "FhqLabel18"
        Me.FhqLabel18.Size = New System.Drawing.Size(150, 20)
        Me.FhqLabel18.TabIndex = 49
        Me.FhqLabel18.Text = "Currency"
        Me.FhqDcValute.Location = New System.Drawing.Point(164, 175)
        Me.FhqDcValute.Name = "FhqDcValute"
        Me.FhqDcValute.Size = New System.Drawing.Size(214, 20)
        Me.FhqDcValute.TabIndex = 50
        Me.FhqLabel3.Location = New System.Drawing.Point(8, 205)
        Me.FhqLabel3.Name = "FhqLabel3"
        Me.FhqLabel3.Size = New System.Drawing.Size(150, 20)
        Me.FhqLabel3.TabIndex = 51
        Me.FhqLabel3.Text = "Description"
        Me.FhqDescription.Location = New System.Drawing.Point(164, 202)
        Me.FhqDescription.Name = "FhqDescription"
        Me.FhqDescription.Size = New System.Drawing.Size(214, 20)
        Me.FhqDescription.TabIndex = 52
        Me.FhqLabel13.Location = New System.Drawing.Point(398, 43)
        Me.FhqLabel13.Name = "FhqLabel13"
        Me.FhqLabel13.Size = New System.Drawing.Size(150, 20)
        Me.FhqLabel13.TabIndex = 53
        Me.FhqLabel13.Text = "Account"
        Me.FhqDCBanca1.Location = New System.Drawing.Point(554, 40)
        Me.FhqDCBanca1.Name = "FhqDCBanca1"
        Me.FhqDCBanca1.Size = New System.Drawing.Size(214, 20)
        Me.FhqDCBanca1.TabIndex = 54
        Me.FhqLabel20.Location = New System.Drawing.Point(398, 70)
        Me.FhqLabel20.Name = "FhqLabel20"
        Me.FhqLabel20.Size = New System.Drawing.Size(150, 20)
        Me.FhqLabel20.TabIndex = 55
        Me.FhqLabel20.Text = "Account for Transfers"
        Me.FhqDcTransfer.Location = New System.Drawing.Point(554, 67)
        Me.FhqDcTransfer.Name = "FhqDcTransfer"
        Me.FhqDcTransfer.Size = New System.Drawing.Size(214, 20)
        Me.FhqDcTransfer.TabIndex = 56
        Me.FhqLabel4.Location = New System.Drawing.Point(398, 97)
        Me.FhqLabel4.Name = "FhqLabel4"
        Me.FhqLabel4.Size = New System.Drawing.Size(150, 20)
        Me.FhqLabel4.TabIndex = 57
        Me.FhqLabel4.Text = "GrossAmount"
        Me.FhqGrossbirr.Location = New System.Drawing.Point(554, 94)
        Me.FhqGrossbirr.Name = "FhqGrossbirr"
        Me.FhqGrossbirr.Size = New System.Drawing.Size(214, 20)
        Me.FhqGrossbirr.TabIndex = 58
        Me.FhqLabel19.Location = New System.Drawing.Point(398, 124)
        Me.FhqLabel19.Name = "FhqLabel19"
        Me.FhqLabel19.Size = New System.Drawing.Size(150, 20)
        Me.FhqLabel19.TabIndex = 59
        Me.FhqLabel19.Text = "Rate"
        Me.FhqExchangeRate.Location = New System.Drawing.Point(554, 121)
        Me.FhqExchangeRate.Name = "FhqExchangeRate"
        Me.FhqExchangeRate.Size = New System.Drawing.Size(214, 20)
        Me.FhqExchangeRate.TabIndex = 60
        Me.FhqLabel7.Location = New System.Drawing.Point(398, 151)
        Me.FhqLabel7.Name = "FhqLabel7"
        Me.FhqLabel7.Size = New System.Drawing.Size(150, 20)
        Me.FhqLabel7.TabIndex = 61
        Me.FhqLabel7.Text = "Net " & ChrW(&H20AC)
        Me.FhqNetTransferred.Location = New System.Drawing.Point(554, 148)
        Me.FhqNetTransferred.Name = "FhqNetTransferred"
        Me.FhqNetTransferred.Size = New System.Drawing.Size(214, 20)
        Me.FhqNetTransferred.TabIndex = 62
        Me.FhqLabel11.Location = New System.Drawing.Point(398, 178)
        Me.FhqLabel11.Name = "FhqLabel11"
        Me.FhqLabel11.Size = New System.Drawing.Size(150, 20)
        Me.FhqLabel11.TabIndex = 63
        Me.FhqLabel11.Text = "Record no."
        Me.FhqNrTr.Location = New System.Drawing.Point(554, 175)
        Me.FhqNrTr.Name = "FhqNrTr"
        Me.FhqNrTr.Size = New System.Drawing.Size(214, 20)
        Me.FhqNrTr.TabIndex = 64
        Me.TabPage14.Name = "TabPage14"
        Me.TabPage14.TabIndex = 65
        Me.TabPage14.Text = "Project Subscription"
        Me.TabPage14.UseVisualStyleBackColor = True
        Me.FPLabel21.Location = New System.Drawing.Point(8, 8)
        Me.FPLabel21.Name = "FPLabel21"
        Me.FPLabel21.Size = New System.Drawing.Size(600, 20)
        Me.FPLabel21.TabIndex = 66
        Me.FPLabel21.Text = "Contract Donor"
        Me.FPLabel21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.FPLabel2.Location = New System.Drawing.Point(8, 43)
        Me.FPLabel2.Name = "FPLabel2"
        Me.FPLabel2.Size = New System.Drawing.Size(150, 20)
        Me.FPLabel2.TabIndex = 67
        Me.FPLabel2.Text = "Date"
        Me.FPData.Location = New System.Drawing.Point(164, 40)
        Me.FPData.Name = "FPData"
        Me.FPData.Size = New System.Drawing.Size(214, 20)
        Me.FPData.TabIndex = 68
        Me.FPLabel1.Location = New System.Drawing.Point(8, 70)
        Me.FPLabel1.Name = "FPLabel1"
        Me.FPLabel1.Size = New System.Drawing.Size(150, 20)
        Me.FPLabel1.TabIndex = 69
        Me.FPLabel1.Text = "Project"
        Me.FPDcProgetto.Location = New System.Drawing.Point(164, 67)
        Me.FPDcProgetto.Name = "FPDcProgetto"
        Me.FPDcProgetto.Size = New System.Drawing.Size(214, 20)
        Me.FPDcProgetto.TabIndex = 70
        Me.FPLabel22.Location = New System.Drawing.Point(8, 97)
        Me.FPLabel22.Name = "FPLabel22"
        Me.FPLabel22.Size = New System.Drawing.Size(150, 20)
        Me.FPLabel22.TabIndex = 71
        Me.FPLabel22.Text = "Branch"
        Me.FPComboSede.Location = New System.Drawing.Point(164, 94)
        Me.FPComboSede.Name = "FPComboSede"
        Me.FPComboSede.Size = New System.Drawing.Size(214, 20)
        Me.FPComboSede.TabIndex = 72
        Me.FPLabel23.Location = New System.Drawing.Point(8, 124)
        Me.FPLabel23.Name = "FPLabel23"
        Me.FPLabel23.Size = New System.Drawing.Size(150, 20)
        Me.FPLabel23.TabIndex = 73
        Me.FPLabel23.Text = "Field"
        Me.FPDCSedeAmm.Location = New System.Drawing.Point(164, 121)
        Me.FPDCSedeAmm.Name = "FPDCSedeAmm"
        Me.FPDCSedeAmm.Size = New System.Drawing.Size(214, 20)
        Me.FPDCSedeAmm.TabIndex = 74
        Me.FPLabel3.Location = New System.Drawing.Point(8, 151)
        Me.FPLabel3.Name = "FPLabel3"
        Me.FPLabel3.Size = New System.Drawing.Size(150, 20)
        Me.FPLabel3.TabIndex = 75
        Me.FPLabel3.Text = "Currency"
        Me.FPDcValuta.Location = New System.Drawing.Point(164, 148)
        Me.FPDcValuta.Name = "FPDcValuta"
        Me.FPDcValuta.Size = New System.Drawing.Size(214, 20)
        Me.FPDcValuta.TabIndex = 76
        Me.FPLabel11.Location = New System.Drawing.Point(8, 178)
        Me.FPLabel11.Name = "FPLabel11"
        Me.FPLabel11.Size = New System.Drawing.Size(150, 20)
        Me.FPLabel11.TabIndex = 77
        Me.FPLabel11.Text = "Description"
        Me.FPDescription.Location = New System.Drawing.Point(164, 175)
        Me.FPDescription.Name = "FPDescription"
        Me.FPDescription.Size = New System.Drawing.Size(214, 20)
        Me.FPDescription.TabIndex = 78
        Me.FPLabel4.Location = New System.Drawing.Point(398, 43)
        Me.FPLabel4.Name = "FPLabel4"
        Me.FPLabel4.Size = New System.Drawing.Size(150, 20)
        Me.FPLabel4.TabIndex = 79
        Me.FPLabel4.Text = "Debit"
        Me.FPDCData1.Location = New System.Drawing.Point(554, 40)
        Me.FPDCData1.Name = "FPDCData1"
        Me.FPDCData1.Size = New System.Drawing.Size(214, 20)
        Me.FPDCData1.TabIndex = 80
        Me.FPLabel5.Location = New System.Drawing.Point(398, 70)
        Me.FPLabel5.Name = "FPLabel5"
        Me.FPLabel5.Size = New System.Drawing.Size(150, 20)
        Me.FPLabel5.TabIndex = 81
        Me.FPLabel5.Text = "Donor"
        Me.FPDCData2.Location = New System.Drawing.Point(554, 67)
        Me.FPDCData2.Name = "FPDCData2"
        Me.FPDCData2.Size = New System.Drawing.Size(214, 20)
        Me.FPDCData2.TabIndex = 82
        Me.FPLabel8.Location = New System.Drawing.Point(398, 97)
        Me.FPLabel8.Name = "FPLabel8"
        Me.FPLabel8.Size = New System.Drawing.Size(150, 20)
        Me.FPLabel8.TabIndex = 83
        Me.FPLabel8.Text = "Credit"
        Me.FPDcData3.Location = New System.Drawing.Point(554, 94)
        Me.FPDcData3.Name = "FPDcData3"
        Me.FPDcData3.Size = New System.Drawing.Size(214, 20)
        Me.FPDcData3.TabIndex = 84
        Me.FPLabel6.Location = New System.Drawing.Point(398, 124)
        Me.FPLabel6.Name = "FPLabel6"
        Me.FPLabel6.Size = New System.Drawing.Size(150, 20)
        Me.FPLabel6.TabIndex = 85
        Me.FPLabel6.Text = "Total Project"
        Me.FPContratto.Location = New System.Drawing.Point(554, 121)
        Me.FPContratto.Name = "FPContratto"
        Me.FPContratto.Size = New System.Drawing.Size(214, 20)
        Me.FPContratto.TabIndex = 86
        Me.FPCommand1.Location = New System.Drawing.Point(398, 148)
        Me.FPCommand1.Name = "FPCommand1"
        Me.FPCommand1.Size = New System.Drawing.Size(120, 26)
        Me.FPCommand1.TabIndex = 87
        Me.FPCommand1.Text = "Save"
        Me.TabPage15.Name = "TabPage15"
        Me.TabPage15.TabIndex = 88
        Me.TabPage15.Text = "Cash from Donor HQ"
        Me.TabPage15.UseVisualStyleBackColor = True
        Me.IDLabel21.Location = New System.Drawing.Point(8, 8)
        Me.IDLabel21.Name = "IDLabel21"
        Me.IDLabel21.Size = New System.Drawing.Size(600, 20)
        Me.IDLabel21.TabIndex = 89
        Me.IDLabel21.Text = "Cashed Donor"
        Me.IDLabel21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.IDLabel1.Location = New System.Drawing.Point(8, 43)
        Me.IDLabel1.Name = "IDLabel1"
        Me.IDLabel1.Size = New System.Drawing.Size(150, 20)
        Me.IDLabel1.TabIndex = 90
        Me.IDLabel1.Text = "Date"
        Me.IDIddate.Location = New System.Drawing.Point(164, 40)
        Me.IDIddate.Name = "IDIddate"
        Me.IDIddate.Size = New System.Drawing.Size(214, 20)
        Me.IDIddate.TabIndex = 91
        Me.IDLabel2.Location = New System.Drawing.Point(8, 70)
        Me.IDLabel2.Name = "IDLabel2"
        Me.IDLabel2.Size = New System.Drawing.Size(150, 20)
        Me.IDLabel2.TabIndex = 92
        Me.IDLabel2.Text = "Project"
        Me.IDDcProgetto.Location = New System.Drawing.Point(164, 67)
        Me.IDDcProgetto.Name = "IDDcProgetto"
        Me.IDDcProgetto.Size = New System.Drawing.Size(214, 20)
        Me.IDDcProgetto.TabIndex = 93
        Me.IDLabel22.Location = New System.Drawing.Point(8, 97)
        Me.IDLabel22.Name = "IDLabel22"
        Me.IDLabel22.Size = New System.Drawing.Size(150, 20)
        Me.IDLabel22.TabIndex = 94
        Me.IDLabel22.Text = "Branch"
        Me.IDCBSede.Location = New System.Drawing.Point(164, 94)
        Me.IDCBSede.Name = "IDCBSede"
        Me.IDCBSede.Size = New System.Drawing.Size(214, 20)
        Me.IDCBSede.TabIndex = 95
        Me.IDLabel24.Location = New System.Drawing.Point(8, 124)
        Me.IDLabel24.Name = "IDLabel24"
        Me.IDLabel24.Size = New System.Drawing.Size(150, 20)
        Me.IDLabel24.TabIndex = 96
        Me.IDLabel24.Text = "Field"
        Me.IDCBSedeAmm.Location = New System.Drawing.Point(164, 121)
        Me.IDCBSedeAmm.Name = "IDCBSedeAmm"
        Me.IDCBSedeAmm.Size = New System.Drawing.Size(214, 20)
        Me.IDCBSedeAmm.TabIndex = 97
        Me.IDLabel5.Location = New System.Drawing.Point(8, 151)
        Me.IDLabel5.Name = "IDLabel5"
        Me.IDLabel5.Size = New System.Drawing.Size(150, 20)
        Me.IDLabel5.TabIndex = 98
        Me.IDLabel5.Text = "Donor"
        Me.IDDataCombo2.Location = New System.Drawing.Point(164, 148)
        Me.IDDataCombo2.Name = "IDDataCombo2"
        Me.IDDataCombo2.Size = New System.Drawing.Size(214, 20)
        Me.IDDataCombo2.TabIndex = 99
        Me.IDLabel18.Location = New System.Drawing.Point(8, 178)
        Me.IDLabel18.Name = "IDLabel18"
        Me.IDLabel18.Size = New System.Drawing.Size(150, 20)
        Me.IDLabel18.TabIndex = 100
        Me.IDLabel18.Text = "Currency"
        Me.IDDataCombo3.Location = New System.Drawing.Point(164, 175)
        Me.IDDataCombo3.Name = "IDDataCombo3"
        Me.IDDataCombo3.Size = New System.Drawing.Size(214, 20)
        Me.IDDataCombo3.TabIndex = 101
        Me.IDLabel9.Location = New System.Drawing.Point(8, 205)
        Me.IDLabel9.Name = "IDLabel9"
        Me.IDLabel9.Size = New System.Drawing.Size(150, 20)
        Me.IDLabel9.TabIndex = 102
        Me.IDLabel9.Text = "Description"
        Me.IDDescription.Location = New System.Drawing.Point(164, 202)
        Me.IDDescription.Name = "IDDescription"
        Me.IDDescription.Size = New System.Drawing.Size(214, 20)
        Me.IDDescription.TabIndex = 103
        Me.IDLabel13.Location = New System.Drawing.Point(398, 43)
        Me.IDLabel13.Name = "IDLabel13"
        Me.IDLabel13.Size = New System.Drawing.Size(150, 20)
        Me.IDLabel13.TabIndex = 104
        Me.IDLabel13.Text = "Account to be credited"
        Me.IDContoAvereDonor.Location = New System.Drawing.Point(554, 40)
        Me.IDContoAvereDonor.Name = "IDContoAvereDonor"
        Me.IDContoAvereDonor.Size = New System.Drawing.Size(214, 20)
        Me.IDContoAvereDonor.TabIndex = 105
        Me.IDContoAvereDonor.ReadOnly = True
        Me.IDDCBItem2.Location = New System.Drawing.Point(554, 67)
        Me.IDDCBItem2.Name = "IDDCBItem2"
        Me.IDDCBItem2.Size = New System.Drawing.Size(214, 20)
        Me.IDDCBItem2.TabIndex = 106
        Me.IDLabel3.Location = New System.Drawing.Point(398, 97)
        Me.IDLabel3.Name = "IDLabel3"
        Me.IDLabel3.Size = New System.Drawing.Size(150, 20)
        Me.IDLabel3.TabIndex = 107
        Me.IDLabel3.Text = "Installment received"
        Me.IDGrossBirr.Location = New System.Drawing.Point(554, 94)
        Me.IDGrossBirr.Name = "IDGrossBirr"
        Me.IDGrossBirr.Size = New System.Drawing.Size(214, 20)
        Me.IDGrossBirr.TabIndex = 108
        Me.IDLabel19.Location = New System.Drawing.Point(398, 124)
        Me.IDLabel19.Name = "IDLabel19"
        Me.IDLabel19.Size = New System.Drawing.Size(150, 20)
        Me.IDLabel19.TabIndex = 109
        Me.IDLabel19.Text = "Rate"
        Me.IdExchRate.Location = New System.Drawing.Point(554, 121)
        Me.IdExchRate.Name = "IdExchRate"
        Me.IdExchRate.Size = New System.Drawing.Size(214, 20)
        Me.IdExchRate.TabIndex = 110
        Me.IDLabel7.Location = New System.Drawing.Point(398, 151)
        Me.IDLabel7.Name = "IDLabel7"
        Me.IDLabel7.Size = New System.Drawing.Size(150, 20)
        Me.IDLabel7.TabIndex = 111
        Me.IDLabel7.Text = ChrW(&H20AC) & " cashed"
        Me.IdNetTransferred.Location = New System.Drawing.Point(554, 148)
        Me.IdNetTransferred.Name = "IdNetTransferred"
        Me.IdNetTransferred.Size = New System.Drawing.Size(214, 20)
        Me.IdNetTransferred.TabIndex = 112
        Me.IDLabel8.Location = New System.Drawing.Point(398, 178)
        Me.IDLabel8.Name = "IDLabel8"
        Me.IDLabel8.Size = New System.Drawing.Size(150, 20)
        Me.IDLabel8.TabIndex = 113
        Me.IDLabel8.Text = "Net received"
        Me.IDLabel11.Location = New System.Drawing.Point(398, 205)
        Me.IDLabel11.Name = "IDLabel11"
        Me.IDLabel11.Size = New System.Drawing.Size(150, 20)
        Me.IDLabel11.TabIndex = 114
        Me.IDLabel11.Text = "Transaction No"
        Me.IDNumTr.Location = New System.Drawing.Point(554, 202)
        Me.IDNumTr.Name = "IDNumTr"
        Me.IDNumTr.Size = New System.Drawing.Size(214, 20)
        Me.IDNumTr.TabIndex = 115
        Me.IDLabel4.Location = New System.Drawing.Point(398, 232)
        Me.IDLabel4.Name = "IDLabel4"
        Me.IDLabel4.Size = New System.Drawing.Size(150, 20)
        Me.IDLabel4.TabIndex = 116
        Me.IDLabel4.Text = "Transaction No"
        Me.IDNumTrIncasso.Location = New System.Drawing.Point(554, 229)
        Me.IDNumTrIncasso.Name = "IDNumTrIncasso"
        Me.IDNumTrIncasso.Size = New System.Drawing.Size(214, 20)
        Me.IDNumTrIncasso.TabIndex = 117
        Me.TabPage16.Name = "TabPage16"
        Me.TabPage16.TabIndex = 118
        Me.TabPage16.Text = "Cash From Donor Loco"
        Me.TabPage16.UseVisualStyleBackColor = True
        Me.IDLLabel21.Location = New System.Drawing.Point(8, 8)
        Me.IDLLabel21.Name = "IDLLabel21"
        Me.IDLLabel21.Size = New System.Drawing.Size(600, 20)
        Me.IDLLabel21.TabIndex = 119
        Me.IDLLabel21.Text = "Cash from Donor on Field"
        Me.IDLLabel21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.IDLLabel1.Location = New System.Drawing.Point(8, 43)
        Me.IDLLabel1.Name = "IDLLabel1"
        Me.IDLLabel1.Size = New System.Drawing.Size(150, 20)
        Me.IDLLabel1.TabIndex = 120
        Me.IDLLabel1.Text = "Date"
        Me.IDLIddate.Location = New System.Drawing.Point(164, 40)
        Me.IDLIddate.Name = "IDLIddate"
        Me.IDLIddate.Size = New System.Drawing.Size(214, 20)
        Me.IDLIddate.TabIndex = 121
        Me.IDLLabel2.Location = New System.Drawing.Point(8, 70)
        Me.IDLLabel2.Name = "IDLLabel2"
        Me.IDLLabel2.Size = New System.Drawing.Size(150, 20)
        Me.IDLLabel2.TabIndex = 122
        Me.IDLLabel2.Text = "Project"
        Me.IDLDcProgetto.Location = New System.Drawing.Point(164, 67)
        Me.IDLDcProgetto.Name = "IDLDcProgetto"
        Me.IDLDcProgetto.Size = New System.Drawing.Size(214, 20)
        Me.IDLDcProgetto.TabIndex = 123
        Me.IDLLabel22.Location = New System.Drawing.Point(8, 97)
        Me.IDLLabel22.Name = "IDLLabel22"
        Me.IDLLabel22.Size = New System.Drawing.Size(150, 20)
        Me.IDLLabel22.TabIndex = 124
        Me.IDLLabel22.Text = "Branch"
        Me.IDLDCSede.Location = New System.Drawing.Point(164, 94)
        Me.IDLDCSede.Name = "IDLDCSede"
        Me.IDLDCSede.Size = New System.Drawing.Size(214, 20)
        Me.IDLDCSede.TabIndex = 125
        Me.IDLLabel5.Location = New System.Drawing.Point(8, 124)
        Me.IDLLabel5.Name = "IDLLabel5"
        Me.IDLLabel5.Size = New System.Drawing.Size(150, 20)
        Me.IDLLabel5.TabIndex = 126
        Me.IDLLabel5.Text = "Field charged"
        Me.IDLDCSedeAmm.Location = New System.Drawing.Point(164, 121)
        Me.IDLDCSedeAmm.Name = "IDLDCSedeAmm"
        Me.IDLDCSedeAmm.Size = New System.Drawing.Size(214, 20)
        Me.IDLDCSedeAmm.TabIndex = 127
        Me.IDLLabel6.Location = New System.Drawing.Point(8, 151)
        Me.IDLLabel6.Name = "IDLLabel6"
        Me.IDLLabel6.Size = New System.Drawing.Size(150, 20)
        Me.IDLLabel6.TabIndex = 128
        Me.IDLLabel6.Text = "Donor"
        Me.IDLDataCombo2.Location = New System.Drawing.Point(164, 148)
        Me.IDLDataCombo2.Name = "IDLDataCombo2"
        Me.IDLDataCombo2.Size = New System.Drawing.Size(214, 20)
        Me.IDLDataCombo2.TabIndex = 129
        Me.IDLLabel7.Location = New System.Drawing.Point(8, 178)
        Me.IDLLabel7.Name = "IDLLabel7"
        Me.IDLLabel7.Size = New System.Drawing.Size(150, 20)
        Me.IDLLabel7.TabIndex = 130
        Me.IDLLabel7.Text = "Currency"
        Me.IDLDcValuta.Location = New System.Drawing.Point(164, 175)
        Me.IDLDcValuta.Name = "IDLDcValuta"
        Me.IDLDcValuta.Size = New System.Drawing.Size(214, 20)
        Me.IDLDcValuta.TabIndex = 131
        Me.IDLLabel9.Location = New System.Drawing.Point(8, 205)
        Me.IDLLabel9.Name = "IDLLabel9"
        Me.IDLLabel9.Size = New System.Drawing.Size(150, 20)
        Me.IDLLabel9.TabIndex = 132
        Me.IDLLabel9.Text = "Description"
        Me.IDLDescription.Location = New System.Drawing.Point(164, 202)
        Me.IDLDescription.Name = "IDLDescription"
        Me.IDLDescription.Size = New System.Drawing.Size(214, 20)
        Me.IDLDescription.TabIndex = 133
        Me.IDLLabel13.Location = New System.Drawing.Point(398, 43)
        Me.IDLLabel13.Name = "IDLLabel13"
        Me.IDLLabel13.Size = New System.Drawing.Size(150, 20)
        Me.IDLLabel13.TabIndex = 134
        Me.IDLLabel13.Text = "To Account."
        Me.IDLDCBanca1.Location = New System.Drawing.Point(554, 40)
        Me.IDLDCBanca1.Name = "IDLDCBanca1"
        Me.IDLDCBanca1.Size = New System.Drawing.Size(214, 20)
        Me.IDLDCBanca1.TabIndex = 135
        Me.IDLLabel3.Location = New System.Drawing.Point(398, 70)
        Me.IDLLabel3.Name = "IDLLabel3"
        Me.IDLLabel3.Size = New System.Drawing.Size(150, 20)
        Me.IDLLabel3.TabIndex = 136
        Me.IDLLabel3.Text = "Account Payable v/Donor"
        Me.IDLCombo7.Location = New System.Drawing.Point(554, 67)
        Me.IDLCombo7.Name = "IDLCombo7"
        Me.IDLCombo7.Size = New System.Drawing.Size(214, 20)
        Me.IDLCombo7.TabIndex = 137
        Me.IDLCombo7.ReadOnly = True
        Me.IDLLabel8.Location = New System.Drawing.Point(398, 97)
        Me.IDLLabel8.Name = "IDLLabel8"
        Me.IDLLabel8.Size = New System.Drawing.Size(150, 20)
        Me.IDLLabel8.TabIndex = 138
        Me.IDLLabel8.Text = "Amount"
        Me.IDLGrossBirr.Location = New System.Drawing.Point(554, 94)
        Me.IDLGrossBirr.Name = "IDLGrossBirr"
        Me.IDLGrossBirr.Size = New System.Drawing.Size(214, 20)
        Me.IDLGrossBirr.TabIndex = 139
        Me.IDLLabel19.Location = New System.Drawing.Point(398, 124)
        Me.IDLLabel19.Name = "IDLLabel19"
        Me.IDLLabel19.Size = New System.Drawing.Size(150, 20)
        Me.IDLLabel19.TabIndex = 140
        Me.IDLLabel19.Text = "Rate"
        Me.IDLExchRate.Location = New System.Drawing.Point(554, 121)
        Me.IDLExchRate.Name = "IDLExchRate"
        Me.IDLExchRate.Size = New System.Drawing.Size(214, 20)
        Me.IDLExchRate.TabIndex = 141
        Me.IDLLabel99.Location = New System.Drawing.Point(398, 151)
        Me.IDLLabel99.Name = "IDLLabel99"
        Me.IDLLabel99.Size = New System.Drawing.Size(150, 20)
        Me.IDLLabel99.TabIndex = 142
        Me.IDLLabel99.Text = "Value in " & ChrW(&H20AC)
        Me.IDLNetTransferred.Location = New System.Drawing.Point(554, 148)
        Me.IDLNetTransferred.Name = "IDLNetTransferred"
        Me.IDLNetTransferred.Size = New System.Drawing.Size(214, 20)
        Me.IDLNetTransferred.TabIndex = 143
        Me.IDLLabel11.Location = New System.Drawing.Point(398, 178)
        Me.IDLLabel11.Name = "IDLLabel11"
        Me.IDLLabel11.Size = New System.Drawing.Size(150, 20)
        Me.IDLLabel11.TabIndex = 144
        Me.IDLLabel11.Text = "Record no."
        Me.IDLNumTr.Location = New System.Drawing.Point(554, 175)
        Me.IDLNumTr.Name = "IDLNumTr"
        Me.IDLNumTr.Size = New System.Drawing.Size(214, 20)
        Me.IDLNumTr.TabIndex = 145
        Me.IDLLabel4.Location = New System.Drawing.Point(398, 205)
        Me.IDLLabel4.Name = "IDLLabel4"
        Me.IDLLabel4.Size = New System.Drawing.Size(150, 20)
        Me.IDLLabel4.TabIndex = 146
        Me.IDLLabel4.Text = "Record no."
        Me.IDLNumTrIncasso.Location = New System.Drawing.Point(554, 202)
        Me.IDLNumTrIncasso.Name = "IDLNumTrIncasso"
        Me.IDLNumTrIncasso.Size = New System.Drawing.Size(214, 20)
        Me.IDLNumTrIncasso.TabIndex = 147
        Me.TabPage17.Name = "TabPage17"
        Me.TabPage17.TabIndex = 148
        Me.TabPage17.Text = "Purchase Currency in HQ"
        Me.TabPage17.UseVisualStyleBackColor = True
        Me.ACVLabel21.Location = New System.Drawing.Point(8, 8)
        Me.ACVLabel21.Name = "ACVLabel21"
        Me.ACVLabel21.Size = New System.Drawing.Size(600, 20)
        Me.ACVLabel21.TabIndex = 149
        Me.ACVLabel21.Text = "Purchase of foreign currency"
        Me.ACVLabel21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.ACVLabel1.Location = New System.Drawing.Point(8, 43)
        Me.ACVLabel1.Name = "ACVLabel1"
        Me.ACVLabel1.Size = New System.Drawing.Size(150, 20)
        Me.ACVLabel1.TabIndex = 150
        Me.ACVLabel1.Text = "Date"
        Me.ACVIddate.Location = New System.Drawing.Point(164, 40)
        Me.ACVIddate.Name = "ACVIddate"
        Me.ACVIddate.Size = New System.Drawing.Size(214, 20)
        Me.ACVIddate.TabIndex = 151
        Me.ACVLabel2.Location = New System.Drawing.Point(8, 70)
        Me.ACVLabel2.Name = "ACVLabel2"
        Me.ACVLabel2.Size = New System.Drawing.Size(150, 20)
        Me.ACVLabel2.TabIndex = 152
        Me.ACVLabel2.Text = "Project"
        Me.ACVDcProgetto.Location = New System.Drawing.Point(164, 67)
        Me.ACVDcProgetto.Name = "ACVDcProgetto"
        Me.ACVDcProgetto.Size = New System.Drawing.Size(214, 20)
        Me.ACVDcProgetto.TabIndex = 153
        Me.ACVLabel22.Location = New System.Drawing.Point(8, 97)
        Me.ACVLabel22.Name = "ACVLabel22"
        Me.ACVLabel22.Size = New System.Drawing.Size(150, 20)
        Me.ACVLabel22.TabIndex = 154
        Me.ACVLabel22.Text = "Branch"
        Me.ACVComboSede.Location = New System.Drawing.Point(164, 94)
        Me.ACVComboSede.Name = "ACVComboSede"
        Me.ACVComboSede.Size = New System.Drawing.Size(214, 20)
        Me.ACVComboSede.TabIndex = 155
        Me.ACVLabel10.Location = New System.Drawing.Point(8, 124)
        Me.ACVLabel10.Name = "ACVLabel10"
        Me.ACVLabel10.Size = New System.Drawing.Size(150, 20)
        Me.ACVLabel10.TabIndex = 156
        Me.ACVLabel10.Text = "Field"
        Me.ACVComboSedeAmm.Location = New System.Drawing.Point(164, 121)
        Me.ACVComboSedeAmm.Name = "ACVComboSedeAmm"
        Me.ACVComboSedeAmm.Size = New System.Drawing.Size(214, 20)
        Me.ACVComboSedeAmm.TabIndex = 157
        Me.ACVLabel27.Location = New System.Drawing.Point(8, 151)
        Me.ACVLabel27.Name = "ACVLabel27"
        Me.ACVLabel27.Size = New System.Drawing.Size(150, 20)
        Me.ACVLabel27.TabIndex = 158
        Me.ACVLabel27.Text = "BADGE"
        Me.ACVDcContatto.Location = New System.Drawing.Point(164, 148)
        Me.ACVDcContatto.Name = "ACVDcContatto"
        Me.ACVDcContatto.Size = New System.Drawing.Size(214, 20)
        Me.ACVDcContatto.TabIndex = 159
        Me.ACVLabel23.Location = New System.Drawing.Point(8, 178)
        Me.ACVLabel23.Name = "ACVLabel23"
        Me.ACVLabel23.Size = New System.Drawing.Size(150, 20)
        Me.ACVLabel23.TabIndex = 160
        Me.ACVLabel23.Text = "Currency"
        Me.ACVDcValuta.Location = New System.Drawing.Point(164, 175)
        Me.ACVDcValuta.Name = "ACVDcValuta"
        Me.ACVDcValuta.Size = New System.Drawing.Size(214, 20)
        Me.ACVDcValuta.TabIndex = 161
        Me.ACVLabel20.Location = New System.Drawing.Point(8, 205)
        Me.ACVLabel20.Name = "ACVLabel20"
        Me.ACVLabel20.Size = New System.Drawing.Size(150, 20)
        Me.ACVLabel20.TabIndex = 162
        Me.ACVLabel20.Text = "Gross received"
        Me.ACVGrossbirr.Location = New System.Drawing.Point(164, 202)
        Me.ACVGrossbirr.Name = "ACVGrossbirr"
        Me.ACVGrossbirr.Size = New System.Drawing.Size(214, 20)
        Me.ACVGrossbirr.TabIndex = 163
        Me.ACVLabel25.Location = New System.Drawing.Point(398, 43)
        Me.ACVLabel25.Name = "ACVLabel25"
        Me.ACVLabel25.Size = New System.Drawing.Size(150, 20)
        Me.ACVLabel25.TabIndex = 164
        Me.ACVLabel25.Text = "Account to be credited"
        Me.AVCDCBanca1.Location = New System.Drawing.Point(554, 40)
        Me.AVCDCBanca1.Name = "AVCDCBanca1"
        Me.AVCDCBanca1.Size = New System.Drawing.Size(214, 20)
        Me.AVCDCBanca1.TabIndex = 165
        Me.ACVLabel14.Location = New System.Drawing.Point(398, 70)
        Me.ACVLabel14.Name = "ACVLabel14"
        Me.ACVLabel14.Size = New System.Drawing.Size(150, 20)
        Me.ACVLabel14.TabIndex = 166
        Me.ACVLabel14.Text = "Account to be debited"
        Me.ACVDcBanca2.Location = New System.Drawing.Point(554, 67)
        Me.ACVDcBanca2.Name = "ACVDcBanca2"
        Me.ACVDcBanca2.Size = New System.Drawing.Size(214, 20)
        Me.ACVDcBanca2.TabIndex = 167
        Me.ACVLabel6.Location = New System.Drawing.Point(398, 97)
        Me.ACVLabel6.Name = "ACVLabel6"
        Me.ACVLabel6.Size = New System.Drawing.Size(150, 20)
        Me.ACVLabel6.TabIndex = 168
        Me.ACVLabel6.Text = "Amount in " & ChrW(&H20AC)
        Me.AVCAmountInEuro.Location = New System.Drawing.Point(554, 94)
        Me.AVCAmountInEuro.Name = "AVCAmountInEuro"
        Me.AVCAmountInEuro.Size = New System.Drawing.Size(214, 20)
        Me.AVCAmountInEuro.TabIndex = 169
        Me.ACVLabel18.Location = New System.Drawing.Point(398, 124)
        Me.ACVLabel18.Name = "ACVLabel18"
        Me.ACVLabel18.Size = New System.Drawing.Size(150, 20)
        Me.ACVLabel18.TabIndex = 170
        Me.ACVLabel18.Text = "Expend. in " & ChrW(&H20AC)
        Me.ACVBankcharges.Location = New System.Drawing.Point(554, 121)
        Me.ACVBankcharges.Name = "ACVBankcharges"
        Me.ACVBankcharges.Size = New System.Drawing.Size(214, 20)
        Me.ACVBankcharges.TabIndex = 171
        Me.ACVLabel24.Location = New System.Drawing.Point(398, 151)
        Me.ACVLabel24.Name = "ACVLabel24"
        Me.ACVLabel24.Size = New System.Drawing.Size(150, 20)
        Me.ACVLabel24.TabIndex = 172
        Me.ACVLabel24.Text = "Expenditures"
        Me.ACVDcSpese.Location = New System.Drawing.Point(554, 148)
        Me.ACVDcSpese.Name = "ACVDcSpese"
        Me.ACVDcSpese.Size = New System.Drawing.Size(214, 20)
        Me.ACVDcSpese.TabIndex = 173
        Me.ACVLabel3.Location = New System.Drawing.Point(398, 178)
        Me.ACVLabel3.Name = "ACVLabel3"
        Me.ACVLabel3.Size = New System.Drawing.Size(150, 20)
        Me.ACVLabel3.TabIndex = 174
        Me.ACVLabel3.Text = "Net " & ChrW(&H20AC)
        Me.ACVNettoCambiato.Location = New System.Drawing.Point(554, 175)
        Me.ACVNettoCambiato.Name = "ACVNettoCambiato"
        Me.ACVNettoCambiato.Size = New System.Drawing.Size(214, 20)
        Me.ACVNettoCambiato.TabIndex = 175
        Me.ACVLabel15.Location = New System.Drawing.Point(398, 205)
        Me.ACVLabel15.Name = "ACVLabel15"
        Me.ACVLabel15.Size = New System.Drawing.Size(150, 20)
        Me.ACVLabel15.TabIndex = 176
        Me.ACVLabel15.Text = "Transaction No"
        Me.ACVNumerotransazione_S.Location = New System.Drawing.Point(554, 202)
        Me.ACVNumerotransazione_S.Name = "ACVNumerotransazione_S"
        Me.ACVNumerotransazione_S.Size = New System.Drawing.Size(214, 20)
        Me.ACVNumerotransazione_S.TabIndex = 177
        Me.ACVLabel26.Location = New System.Drawing.Point(398, 232)
        Me.ACVLabel26.Name = "ACVLabel26"
        Me.ACVLabel26.Size = New System.Drawing.Size(150, 20)
        Me.ACVLabel26.TabIndex = 178
        Me.ACVLabel26.Text = "Transaction No"
        Me.ACVNumerotransazione_C.Location = New System.Drawing.Point(554, 229)
        Me.ACVNumerotransazione_C.Name = "ACVNumerotransazione_C"
        Me.ACVNumerotransazione_C.Size = New System.Drawing.Size(214, 20)
        Me.ACVNumerotransazione_C.TabIndex = 179
        Me.TabPage18.Name = "TabPage18"
        Me.TabPage18.TabIndex = 180
        Me.TabPage18.Text = "Transfers from HQ"
        Me.TabPage18.UseVisualStyleBackColor = True
        Me.TRLabel21.Location = New System.Drawing.Point(8, 8)
        Me.TRLabel21.Name = "TRLabel21"
        Me.TRLabel21.Size = New System.Drawing.Size(600, 20)
        Me.TRLabel21.TabIndex = 181
        Me.TRLabel21.Text = "Transfer to project"
        Me.TRLabel21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.TRLabel1.Location = New System.Drawing.Point(8, 43)
        Me.TRLabel1.Name = "TRLabel1"
        Me.TRLabel1.Size = New System.Drawing.Size(150, 20)
        Me.TRLabel1.TabIndex = 182
        Me.TRLabel1.Text = "Date"
        Me.TRIddate.Location = New System.Drawing.Point(164, 40)
        Me.TRIddate.Name = "TRIddate"
        Me.TRIddate.Size = New System.Drawing.Size(214, 20)
        Me.TRIddate.TabIndex = 183
        Me.TRLabel2.Location = New System.Drawing.Point(8, 70)
        Me.TRLabel2.Name = "TRLabel2"
        Me.TRLabel2.Size = New System.Drawing.Size(150, 20)
        Me.TRLabel2.TabIndex = 184
        Me.TRLabel2.Text = "Project"
        Me.TRDcProgetto.Location = New System.Drawing.Point(164, 67)
        Me.TRDcProgetto.Name = "TRDcProgetto"
        Me.TRDcProgetto.Size = New System.Drawing.Size(214, 20)
        Me.TRDcProgetto.TabIndex = 185
        Me.TRLabel22.Location = New System.Drawing.Point(8, 97)
        Me.TRLabel22.Name = "TRLabel22"
        Me.TRLabel22.Size = New System.Drawing.Size(150, 20)
        Me.TRLabel22.TabIndex = 186
        Me.TRLabel22.Text = "Branch"
        Me.TRComboSede.Location = New System.Drawing.Point(164, 94)
        Me.TRComboSede.Name = "TRComboSede"
        Me.TRComboSede.Size = New System.Drawing.Size(214, 20)
        Me.TRComboSede.TabIndex = 187
        Me.TRLabel24.Location = New System.Drawing.Point(8, 124)
        Me.TRLabel24.Name = "TRLabel24"
        Me.TRLabel24.Size = New System.Drawing.Size(150, 20)
        Me.TRLabel24.TabIndex = 188
        Me.TRLabel24.Text = "Field"
        Me.TRDCSedeAmm.Location = New System.Drawing.Point(164, 121)
        Me.TRDCSedeAmm.Name = "TRDCSedeAmm"
        Me.TRDCSedeAmm.Size = New System.Drawing.Size(214, 20)
        Me.TRDCSedeAmm.TabIndex = 189
        Me.TRLabel27.Location = New System.Drawing.Point(8, 151)
        Me.TRLabel27.Name = "TRLabel27"
        Me.TRLabel27.Size = New System.Drawing.Size(150, 20)
        Me.TRLabel27.TabIndex = 190
        Me.TRLabel27.Text = "BADGE"
        Me.TRDcContatto.Location = New System.Drawing.Point(164, 148)
        Me.TRDcContatto.Name = "TRDcContatto"
        Me.TRDcContatto.Size = New System.Drawing.Size(214, 20)
        Me.TRDcContatto.TabIndex = 191
        Me.TRLabel6.Location = New System.Drawing.Point(8, 178)
        Me.TRLabel6.Name = "TRLabel6"
        Me.TRLabel6.Size = New System.Drawing.Size(150, 20)
        Me.TRLabel6.TabIndex = 192
        Me.TRLabel6.Text = "Description"
        Me.TRDescrizione.Location = New System.Drawing.Point(164, 175)
        Me.TRDescrizione.Name = "TRDescrizione"
        Me.TRDescrizione.Size = New System.Drawing.Size(214, 20)
        Me.TRDescrizione.TabIndex = 193
        Me.TRLabel11.Location = New System.Drawing.Point(8, 205)
        Me.TRLabel11.Name = "TRLabel11"
        Me.TRLabel11.Size = New System.Drawing.Size(150, 20)
        Me.TRLabel11.TabIndex = 194
        Me.TRLabel11.Text = "Transaction No"
        Me.TRNumReg.Location = New System.Drawing.Point(164, 202)
        Me.TRNumReg.Name = "TRNumReg"
        Me.TRNumReg.Size = New System.Drawing.Size(214, 20)
        Me.TRNumReg.TabIndex = 195
        Me.TRLabel13.Location = New System.Drawing.Point(398, 43)
        Me.TRLabel13.Name = "TRLabel13"
        Me.TRLabel13.Size = New System.Drawing.Size(150, 20)
        Me.TRLabel13.TabIndex = 196
        Me.TRLabel13.Text = "Account to be debited"
        Me.TRDCBanca1.Location = New System.Drawing.Point(554, 40)
        Me.TRDCBanca1.Name = "TRDCBanca1"
        Me.TRDCBanca1.Size = New System.Drawing.Size(214, 20)
        Me.TRDCBanca1.TabIndex = 197
        Me.TRLabel20.Location = New System.Drawing.Point(398, 70)
        Me.TRLabel20.Name = "TRLabel20"
        Me.TRLabel20.Size = New System.Drawing.Size(150, 20)
        Me.TRLabel20.TabIndex = 198
        Me.TRLabel20.Text = "Account funds transfer"
        Me.TRCombo4.Location = New System.Drawing.Point(554, 67)
        Me.TRCombo4.Name = "TRCombo4"
        Me.TRCombo4.Size = New System.Drawing.Size(214, 20)
        Me.TRCombo4.TabIndex = 199
        Me.TRCombo4.ReadOnly = True
        Me.TRLabel12.Location = New System.Drawing.Point(398, 97)
        Me.TRLabel12.Name = "TRLabel12"
        Me.TRLabel12.Size = New System.Drawing.Size(150, 20)
        Me.TRLabel12.TabIndex = 200
        Me.TRLabel12.Text = "Expense account"
        Me.TRDcSpese.Location = New System.Drawing.Point(554, 94)
        Me.TRDcSpese.Name = "TRDcSpese"
        Me.TRDcSpese.Size = New System.Drawing.Size(214, 20)
        Me.TRDcSpese.TabIndex = 201
        Me.TRLabel8.Location = New System.Drawing.Point(398, 124)
        Me.TRLabel8.Name = "TRLabel8"
        Me.TRLabel8.Size = New System.Drawing.Size(150, 20)
        Me.TRLabel8.TabIndex = 202
        Me.TRLabel8.Text = "Currency"
        Me.TRDCValute.Location = New System.Drawing.Point(554, 121)
        Me.TRDCValute.Name = "TRDCValute"
        Me.TRDCValute.Size = New System.Drawing.Size(214, 20)
        Me.TRDCValute.TabIndex = 203
        Me.TRAmountInCurr.Location = New System.Drawing.Point(554, 148)
        Me.TRAmountInCurr.Name = "TRAmountInCurr"
        Me.TRAmountInCurr.Size = New System.Drawing.Size(214, 20)
        Me.TRAmountInCurr.TabIndex = 204
        Me.TRLabel16.Location = New System.Drawing.Point(398, 178)
        Me.TRLabel16.Name = "TRLabel16"
        Me.TRLabel16.Size = New System.Drawing.Size(150, 20)
        Me.TRLabel16.TabIndex = 205
        Me.TRLabel16.Text = "Charge in Curr"
        Me.TRTransfersChargeVal.Location = New System.Drawing.Point(554, 175)
        Me.TRTransfersChargeVal.Name = "TRTransfersChargeVal"
        Me.TRTransfersChargeVal.Size = New System.Drawing.Size(214, 20)
        Me.TRTransfersChargeVal.TabIndex = 206
        Me.TRLabel10.Location = New System.Drawing.Point(398, 205)
        Me.TRLabel10.Name = "TRLabel10"
        Me.TRLabel10.Size = New System.Drawing.Size(150, 20)
        Me.TRLabel10.TabIndex = 207
        Me.TRLabel10.Text = "Net sent"
        Me.TRNettoValuta.Location = New System.Drawing.Point(554, 202)
        Me.TRNettoValuta.Name = "TRNettoValuta"
        Me.TRNettoValuta.Size = New System.Drawing.Size(214, 20)
        Me.TRNettoValuta.TabIndex = 208
        Me.TRLabel9.Location = New System.Drawing.Point(398, 232)
        Me.TRLabel9.Name = "TRLabel9"
        Me.TRLabel9.Size = New System.Drawing.Size(150, 20)
        Me.TRLabel9.TabIndex = 209
        Me.TRLabel9.Text = "Change in " & ChrW(&H20AC)
        Me.TRExcRate.Location = New System.Drawing.Point(554, 229)
        Me.TRExcRate.Name = "TRExcRate"
        Me.TRExcRate.Size = New System.Drawing.Size(214, 20)
        Me.TRExcRate.TabIndex = 210
        Me.TRFrame1.Location = New System.Drawing.Point(788, 40)
        Me.TRFrame1.Name = "TRFrame1"
        Me.TRFrame1.Size = New System.Drawing.Size(380, 136)
        Me.TRFrame1.TabIndex = 211
        Me.TRFrame1.Text = "Euro"
        Me.TRLabel3.Location = New System.Drawing.Point(6, 25)
        Me.TRLabel3.Name = "TRLabel3"
        Me.TRLabel3.Size = New System.Drawing.Size(150, 20)
        Me.TRLabel3.TabIndex = 212
        Me.TRLabel3.Text = "Gross charged"
        Me.TRGrossTransferred.Location = New System.Drawing.Point(162, 22)
        Me.TRGrossTransferred.Name = "TRGrossTransferred"
        Me.TRGrossTransferred.Size = New System.Drawing.Size(214, 20)
        Me.TRGrossTransferred.TabIndex = 213
        Me.TRLabel4.Location = New System.Drawing.Point(6, 52)
        Me.TRLabel4.Name = "TRLabel4"
        Me.TRLabel4.Size = New System.Drawing.Size(150, 20)
        Me.TRLabel4.TabIndex = 214
        Me.TRLabel4.Text = "Expend. in Italy"
        Me.TRTransfercharges.Location = New System.Drawing.Point(162, 49)
        Me.TRTransfercharges.Name = "TRTransfercharges"
        Me.TRTransfercharges.Size = New System.Drawing.Size(214, 20)
        Me.TRTransfercharges.TabIndex = 215
        Me.TRLabel5.Location = New System.Drawing.Point(6, 79)
        Me.TRLabel5.Name = "TRLabel5"
        Me.TRLabel5.Size = New System.Drawing.Size(150, 20)
        Me.TRLabel5.TabIndex = 216
        Me.TRLabel5.Text = "Expend. in Italy"
        Me.TRLabel7.Location = New System.Drawing.Point(6, 106)
        Me.TRLabel7.Name = "TRLabel7"
        Me.TRLabel7.Size = New System.Drawing.Size(150, 20)
        Me.TRLabel7.TabIndex = 217
        Me.TRLabel7.Text = ChrW(&H20AC) & " net sent"
        Me.TRNetTransferred.Location = New System.Drawing.Point(162, 103)
        Me.TRNetTransferred.Name = "TRNetTransferred"
        Me.TRNetTransferred.Size = New System.Drawing.Size(214, 20)
        Me.TRNetTransferred.TabIndex = 218
        Me.RadioButton1.Location = New System.Drawing.Point(788, 180)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(300, 24)
        Me.RadioButton1.TabIndex = 219
        Me.RadioButton1.Text = "View: Digit B.Items"
        Me.RadioButton2.Location = New System.Drawing.Point(788, 207)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(300, 24)
        Me.RadioButton2.TabIndex = 220
        Me.RadioButton2.Text = "Only B.Items Project A---->Z"
        Me.RadioButton3.Location = New System.Drawing.Point(788, 234)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(300, 24)
        Me.RadioButton3.TabIndex = 221
        Me.RadioButton3.Text = "Clear filters"
        Me.TabPage19.Name = "TabPage19"
        Me.TabPage19.TabIndex = 222
        Me.TabPage19.Text = "Transfers Received"
        Me.TabPage19.UseVisualStyleBackColor = True
        Me.FRLLabel21.Location = New System.Drawing.Point(8, 8)
        Me.FRLLabel21.Name = "FRLLabel21"
        Me.FRLLabel21.Size = New System.Drawing.Size(600, 20)
        Me.FRLLabel21.TabIndex = 223
        Me.FRLLabel21.Text = "Transfers"
        Me.FRLLabel21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.FRLLabel1.Location = New System.Drawing.Point(8, 43)
        Me.FRLLabel1.Name = "FRLLabel1"
        Me.FRLLabel1.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel1.TabIndex = 224
        Me.FRLLabel1.Text = "Report Date"
        Me.FRLIddate.Location = New System.Drawing.Point(164, 40)
        Me.FRLIddate.Name = "FRLIddate"
        Me.FRLIddate.Size = New System.Drawing.Size(214, 20)
        Me.FRLIddate.TabIndex = 225
        Me.FRLLabel9.Location = New System.Drawing.Point(8, 70)
        Me.FRLLabel9.Name = "FRLLabel9"
        Me.FRLLabel9.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel9.TabIndex = 226
        Me.FRLLabel9.Text = "Date Accounting"
        Me.FRLLabel2.Location = New System.Drawing.Point(8, 97)
        Me.FRLLabel2.Name = "FRLLabel2"
        Me.FRLLabel2.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel2.TabIndex = 227
        Me.FRLLabel2.Text = "Project"
        Me.FRLDcProgetto.Location = New System.Drawing.Point(164, 94)
        Me.FRLDcProgetto.Name = "FRLDcProgetto"
        Me.FRLDcProgetto.Size = New System.Drawing.Size(214, 20)
        Me.FRLDcProgetto.TabIndex = 228
        Me.FRLLabel22.Location = New System.Drawing.Point(8, 124)
        Me.FRLLabel22.Name = "FRLLabel22"
        Me.FRLLabel22.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel22.TabIndex = 229
        Me.FRLLabel22.Text = "Branch"
        Me.FRLDcSede.Location = New System.Drawing.Point(164, 121)
        Me.FRLDcSede.Name = "FRLDcSede"
        Me.FRLDcSede.Size = New System.Drawing.Size(214, 20)
        Me.FRLDcSede.TabIndex = 230
        Me.FRLLabel24.Location = New System.Drawing.Point(8, 151)
        Me.FRLLabel24.Name = "FRLLabel24"
        Me.FRLLabel24.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel24.TabIndex = 231
        Me.FRLLabel24.Text = "Field"
        Me.FRLCSedeAmm.Location = New System.Drawing.Point(164, 148)
        Me.FRLCSedeAmm.Name = "FRLCSedeAmm"
        Me.FRLCSedeAmm.Size = New System.Drawing.Size(214, 20)
        Me.FRLCSedeAmm.TabIndex = 232
        Me.FRLLabel14.Location = New System.Drawing.Point(8, 178)
        Me.FRLLabel14.Name = "FRLLabel14"
        Me.FRLLabel14.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel14.TabIndex = 233
        Me.FRLLabel14.Text = "Deb/Creditor"
        Me.FRLDCDestin.Location = New System.Drawing.Point(164, 175)
        Me.FRLDCDestin.Name = "FRLDCDestin"
        Me.FRLDCDestin.Size = New System.Drawing.Size(214, 20)
        Me.FRLDCDestin.TabIndex = 234
        Me.FRLLabel5.Location = New System.Drawing.Point(8, 205)
        Me.FRLLabel5.Name = "FRLLabel5"
        Me.FRLLabel5.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel5.TabIndex = 235
        Me.FRLLabel5.Text = "Description"
        Me.FRLDescription.Location = New System.Drawing.Point(164, 202)
        Me.FRLDescription.Name = "FRLDescription"
        Me.FRLDescription.Size = New System.Drawing.Size(214, 20)
        Me.FRLDescription.TabIndex = 236
        Me.FRLLabel11.Location = New System.Drawing.Point(8, 232)
        Me.FRLLabel11.Name = "FRLLabel11"
        Me.FRLLabel11.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel11.TabIndex = 237
        Me.FRLLabel11.Text = "Transaction No"
        Me.FRLNumTr.Location = New System.Drawing.Point(164, 229)
        Me.FRLNumTr.Name = "FRLNumTr"
        Me.FRLNumTr.Size = New System.Drawing.Size(214, 20)
        Me.FRLNumTr.TabIndex = 238
        Me.FRLLabel13.Location = New System.Drawing.Point(398, 43)
        Me.FRLLabel13.Name = "FRLLabel13"
        Me.FRLLabel13.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel13.TabIndex = 239
        Me.FRLLabel13.Text = "Account to be credited"
        Me.FRLDCBanca1.Location = New System.Drawing.Point(554, 40)
        Me.FRLDCBanca1.Name = "FRLDCBanca1"
        Me.FRLDCBanca1.Size = New System.Drawing.Size(214, 20)
        Me.FRLDCBanca1.TabIndex = 240
        Me.FRLLabel20.Location = New System.Drawing.Point(398, 70)
        Me.FRLLabel20.Name = "FRLLabel20"
        Me.FRLLabel20.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel20.TabIndex = 241
        Me.FRLLabel20.Text = "Account funds transfer"
        Me.FRLCombo7.Location = New System.Drawing.Point(554, 67)
        Me.FRLCombo7.Name = "FRLCombo7"
        Me.FRLCombo7.Size = New System.Drawing.Size(214, 20)
        Me.FRLCombo7.TabIndex = 242
        Me.FRLCombo7.ReadOnly = True
        Me.FRLLabel18.Location = New System.Drawing.Point(398, 97)
        Me.FRLLabel18.Name = "FRLLabel18"
        Me.FRLLabel18.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel18.TabIndex = 243
        Me.FRLLabel18.Text = "Currency"
        Me.FRLDcValute.Location = New System.Drawing.Point(554, 94)
        Me.FRLDcValute.Name = "FRLDcValute"
        Me.FRLDcValute.Size = New System.Drawing.Size(214, 20)
        Me.FRLDcValute.TabIndex = 244
        Me.FRLLabel4.Location = New System.Drawing.Point(398, 124)
        Me.FRLLabel4.Name = "FRLLabel4"
        Me.FRLLabel4.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel4.TabIndex = 245
        Me.FRLLabel4.Text = "Gross received"
        Me.FRLgrossbirr.Location = New System.Drawing.Point(554, 121)
        Me.FRLgrossbirr.Name = "FRLgrossbirr"
        Me.FRLgrossbirr.Size = New System.Drawing.Size(214, 20)
        Me.FRLgrossbirr.TabIndex = 246
        Me.FRLLabel6.Location = New System.Drawing.Point(398, 151)
        Me.FRLLabel6.Name = "FRLLabel6"
        Me.FRLLabel6.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel6.TabIndex = 247
        Me.FRLLabel6.Text = "Local Expenditures"
        Me.FRLBankcharges.Location = New System.Drawing.Point(554, 148)
        Me.FRLBankcharges.Name = "FRLBankcharges"
        Me.FRLBankcharges.Size = New System.Drawing.Size(214, 20)
        Me.FRLBankcharges.TabIndex = 248
        Me.FRLLabel12.Location = New System.Drawing.Point(398, 178)
        Me.FRLLabel12.Name = "FRLLabel12"
        Me.FRLLabel12.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel12.TabIndex = 249
        Me.FRLLabel12.Text = "Expenditures"
        Me.FRLDcSpese.Location = New System.Drawing.Point(554, 175)
        Me.FRLDcSpese.Name = "FRLDcSpese"
        Me.FRLDcSpese.Size = New System.Drawing.Size(214, 20)
        Me.FRLDcSpese.TabIndex = 250
        Me.FRLLabel8.Location = New System.Drawing.Point(398, 205)
        Me.FRLLabel8.Name = "FRLLabel8"
        Me.FRLLabel8.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel8.TabIndex = 251
        Me.FRLLabel8.Text = "Net received"
        Me.FRLreceived.Location = New System.Drawing.Point(554, 202)
        Me.FRLreceived.Name = "FRLreceived"
        Me.FRLreceived.Size = New System.Drawing.Size(214, 20)
        Me.FRLreceived.TabIndex = 252
        Me.FRLLabel7.Location = New System.Drawing.Point(398, 232)
        Me.FRLLabel7.Name = "FRLLabel7"
        Me.FRLLabel7.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel7.TabIndex = 253
        Me.FRLLabel7.Text = ChrW(&H20AC) & " net sent"
        Me.FRLNetTransferred.Location = New System.Drawing.Point(554, 229)
        Me.FRLNetTransferred.Name = "FRLNetTransferred"
        Me.FRLNetTransferred.Size = New System.Drawing.Size(214, 20)
        Me.FRLNetTransferred.TabIndex = 254
        Me.FRLLabel19.Location = New System.Drawing.Point(398, 259)
        Me.FRLLabel19.Name = "FRLLabel19"
        Me.FRLLabel19.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel19.TabIndex = 255
        Me.FRLLabel19.Text = "Rate computed"
        Me.FRLExchangeRate.Location = New System.Drawing.Point(554, 256)
        Me.FRLExchangeRate.Name = "FRLExchangeRate"
        Me.FRLExchangeRate.Size = New System.Drawing.Size(214, 20)
        Me.FRLExchangeRate.TabIndex = 256
        Me.FRLLabel3.Location = New System.Drawing.Point(788, 43)
        Me.FRLLabel3.Name = "FRLLabel3"
        Me.FRLLabel3.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel3.TabIndex = 257
        Me.FRLLabel3.Text = "Use InforEuro"
        Me.FRLCheck1.Location = New System.Drawing.Point(944, 40)
        Me.FRLCheck1.Name = "FRLCheck1"
        Me.FRLCheck1.Size = New System.Drawing.Size(214, 20)
        Me.FRLCheck1.TabIndex = 258
        Me.FRLLabel32.Location = New System.Drawing.Point(788, 70)
        Me.FRLLabel32.Name = "FRLLabel32"
        Me.FRLLabel32.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel32.TabIndex = 259
        Me.FRLLabel32.Text = "Val. InforEuro"
        Me.FRLCambiatiInforEuro.Location = New System.Drawing.Point(944, 67)
        Me.FRLCambiatiInforEuro.Name = "FRLCambiatiInforEuro"
        Me.FRLCambiatiInforEuro.Size = New System.Drawing.Size(214, 20)
        Me.FRLCambiatiInforEuro.TabIndex = 260
        Me.FRLLabel31.Location = New System.Drawing.Point(788, 97)
        Me.FRLLabel31.Name = "FRLLabel31"
        Me.FRLLabel31.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel31.TabIndex = 261
        Me.FRLLabel31.Text = "Exchange Diff. InforEuro"
        Me.FRLDiffCambioCambiati.Location = New System.Drawing.Point(944, 94)
        Me.FRLDiffCambioCambiati.Name = "FRLDiffCambioCambiati"
        Me.FRLDiffCambioCambiati.Size = New System.Drawing.Size(214, 20)
        Me.FRLDiffCambioCambiati.TabIndex = 262
        Me.FRLLabel30.Location = New System.Drawing.Point(788, 124)
        Me.FRLLabel30.Name = "FRLLabel30"
        Me.FRLLabel30.Size = New System.Drawing.Size(150, 20)
        Me.FRLLabel30.TabIndex = 263
        Me.FRLLabel30.Text = "Exchange difference"
        Me.FRLDcDCambio.Location = New System.Drawing.Point(944, 121)
        Me.FRLDcDCambio.Name = "FRLDcDCambio"
        Me.FRLDcDCambio.Size = New System.Drawing.Size(214, 20)
        Me.FRLDcDCambio.TabIndex = 264
        Me.TabPage20.Name = "TabPage20"
        Me.TabPage20.TabIndex = 265
        Me.TabPage20.Text = "Change of Currency/Project Loan"
        Me.TabPage20.UseVisualStyleBackColor = True
        Me.CNGCLabel21.Location = New System.Drawing.Point(8, 8)
        Me.CNGCLabel21.Name = "CNGCLabel21"
        Me.CNGCLabel21.Size = New System.Drawing.Size(600, 20)
        Me.CNGCLabel21.TabIndex = 266
        Me.CNGCLabel21.Text = "Exchange of currency"
        Me.CNGCLabel21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.CNGCLabel1.Location = New System.Drawing.Point(8, 43)
        Me.CNGCLabel1.Name = "CNGCLabel1"
        Me.CNGCLabel1.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel1.TabIndex = 267
        Me.CNGCLabel1.Text = "Date"
        Me.CNGCIddate.Location = New System.Drawing.Point(164, 40)
        Me.CNGCIddate.Name = "CNGCIddate"
        Me.CNGCIddate.Size = New System.Drawing.Size(214, 20)
        Me.CNGCIddate.TabIndex = 268
        Me.CNGCLabel5.Location = New System.Drawing.Point(8, 70)
        Me.CNGCLabel5.Name = "CNGCLabel5"
        Me.CNGCLabel5.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel5.TabIndex = 269
        Me.CNGCLabel5.Text = "Description"
        Me.CNGCDescrizione.Location = New System.Drawing.Point(164, 67)
        Me.CNGCDescrizione.Name = "CNGCDescrizione"
        Me.CNGCDescrizione.Size = New System.Drawing.Size(214, 20)
        Me.CNGCDescrizione.TabIndex = 270
        Me.CNGCLabel13.Location = New System.Drawing.Point(8, 97)
        Me.CNGCLabel13.Name = "CNGCLabel13"
        Me.CNGCLabel13.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel13.TabIndex = 271
        Me.CNGCLabel13.Text = "Account"
        Me.CNGCCombo4.Location = New System.Drawing.Point(164, 94)
        Me.CNGCCombo4.Name = "CNGCCombo4"
        Me.CNGCCombo4.Size = New System.Drawing.Size(214, 20)
        Me.CNGCCombo4.TabIndex = 272
        Me.CNGCCombo4.ReadOnly = True
        Me.CNGCLabel26.Location = New System.Drawing.Point(8, 124)
        Me.CNGCLabel26.Name = "CNGCLabel26"
        Me.CNGCLabel26.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel26.TabIndex = 273
        Me.CNGCLabel26.Text = "Rkd Nr."
        Me.CNGCNumTr_S.Location = New System.Drawing.Point(164, 121)
        Me.CNGCNumTr_S.Name = "CNGCNumTr_S"
        Me.CNGCNumTr_S.Size = New System.Drawing.Size(214, 20)
        Me.CNGCNumTr_S.TabIndex = 274
        Me.CNGCNumTr_C.Location = New System.Drawing.Point(164, 148)
        Me.CNGCNumTr_C.Name = "CNGCNumTr_C"
        Me.CNGCNumTr_C.Size = New System.Drawing.Size(214, 20)
        Me.CNGCNumTr_C.TabIndex = 275
        Me.CNGCNumTr_DC.Location = New System.Drawing.Point(164, 175)
        Me.CNGCNumTr_DC.Name = "CNGCNumTr_DC"
        Me.CNGCNumTr_DC.Size = New System.Drawing.Size(214, 20)
        Me.CNGCNumTr_DC.TabIndex = 276
        Me.CNGCNumTrGcS.Location = New System.Drawing.Point(164, 202)
        Me.CNGCNumTrGcS.Name = "CNGCNumTrGcS"
        Me.CNGCNumTrGcS.Size = New System.Drawing.Size(214, 20)
        Me.CNGCNumTrGcS.TabIndex = 277
        Me.CNGCNumTrGcC.Location = New System.Drawing.Point(164, 229)
        Me.CNGCNumTrGcC.Name = "CNGCNumTrGcC"
        Me.CNGCNumTrGcC.Size = New System.Drawing.Size(214, 20)
        Me.CNGCNumTrGcC.TabIndex = 278
        Me.CNGCLabel7.Location = New System.Drawing.Point(8, 259)
        Me.CNGCLabel7.Name = "CNGCLabel7"
        Me.CNGCLabel7.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel7.TabIndex = 279
        Me.CNGCLabel7.Text = "Use InforEuro/OER"
        Me.CNGCLabel32.Location = New System.Drawing.Point(8, 286)
        Me.CNGCLabel32.Name = "CNGCLabel32"
        Me.CNGCLabel32.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel32.TabIndex = 280
        Me.CNGCLabel32.Text = "InforEuro F10"
        Me.CNGCCambiatiInforEuro.Location = New System.Drawing.Point(164, 283)
        Me.CNGCCambiatiInforEuro.Name = "CNGCCambiatiInforEuro"
        Me.CNGCCambiatiInforEuro.Size = New System.Drawing.Size(214, 20)
        Me.CNGCCambiatiInforEuro.TabIndex = 281
        Me.CNGCLabel31.Location = New System.Drawing.Point(8, 313)
        Me.CNGCLabel31.Name = "CNGCLabel31"
        Me.CNGCLabel31.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel31.TabIndex = 282
        Me.CNGCLabel31.Text = "Difference"
        Me.CNGCDiffCambioCambiati.Location = New System.Drawing.Point(164, 310)
        Me.CNGCDiffCambioCambiati.Name = "CNGCDiffCambioCambiati"
        Me.CNGCDiffCambioCambiati.Size = New System.Drawing.Size(214, 20)
        Me.CNGCDiffCambioCambiati.TabIndex = 283
        Me.CNGCLabel30.Location = New System.Drawing.Point(8, 340)
        Me.CNGCLabel30.Name = "CNGCLabel30"
        Me.CNGCLabel30.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel30.TabIndex = 284
        Me.CNGCLabel30.Text = "Change difference"
        Me.CNGCDcDCambio.Location = New System.Drawing.Point(164, 337)
        Me.CNGCDcDCambio.Name = "CNGCDcDCambio"
        Me.CNGCDcDCambio.Size = New System.Drawing.Size(214, 20)
        Me.CNGCDcDCambio.TabIndex = 285
        Me.CNGCCommand1.Location = New System.Drawing.Point(8, 364)
        Me.CNGCCommand1.Name = "CNGCCommand1"
        Me.CNGCCommand1.Size = New System.Drawing.Size(120, 26)
        Me.CNGCCommand1.TabIndex = 286
        Me.CNGCFrame5.Location = New System.Drawing.Point(398, 40)
        Me.CNGCFrame5.Name = "CNGCFrame5"
        Me.CNGCFrame5.Size = New System.Drawing.Size(380, 271)
        Me.CNGCFrame5.TabIndex = 287
        Me.CNGCFrame5.Text = "Change"
        Me.CNGCLabel2.Location = New System.Drawing.Point(6, 25)
        Me.CNGCLabel2.Name = "CNGCLabel2"
        Me.CNGCLabel2.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel2.TabIndex = 288
        Me.CNGCLabel2.Text = "Project"
        Me.CNGCDcProgetto.Location = New System.Drawing.Point(162, 22)
        Me.CNGCDcProgetto.Name = "CNGCDcProgetto"
        Me.CNGCDcProgetto.Size = New System.Drawing.Size(214, 20)
        Me.CNGCDcProgetto.TabIndex = 289
        Me.CNGCLabel22.Location = New System.Drawing.Point(6, 52)
        Me.CNGCLabel22.Name = "CNGCLabel22"
        Me.CNGCLabel22.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel22.TabIndex = 290
        Me.CNGCLabel22.Text = "Branch"
        Me.CNGCDcSede.Location = New System.Drawing.Point(162, 49)
        Me.CNGCDcSede.Name = "CNGCDcSede"
        Me.CNGCDcSede.Size = New System.Drawing.Size(214, 20)
        Me.CNGCDcSede.TabIndex = 291
        Me.CNGCLabel10.Location = New System.Drawing.Point(6, 79)
        Me.CNGCLabel10.Name = "CNGCLabel10"
        Me.CNGCLabel10.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel10.TabIndex = 292
        Me.CNGCLabel10.Text = "Field"
        Me.CNGCDcSedeAmm.Location = New System.Drawing.Point(162, 76)
        Me.CNGCDcSedeAmm.Name = "CNGCDcSedeAmm"
        Me.CNGCDcSedeAmm.Size = New System.Drawing.Size(214, 20)
        Me.CNGCDcSedeAmm.TabIndex = 293
        Me.CNGCLabel4.Location = New System.Drawing.Point(6, 106)
        Me.CNGCLabel4.Name = "CNGCLabel4"
        Me.CNGCLabel4.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel4.TabIndex = 294
        Me.CNGCLabel4.Text = "Currency"
        Me.CNGCDcValute1.Location = New System.Drawing.Point(162, 103)
        Me.CNGCDcValute1.Name = "CNGCDcValute1"
        Me.CNGCDcValute1.Size = New System.Drawing.Size(214, 20)
        Me.CNGCDcValute1.TabIndex = 295
        Me.CNGCLabel25.Location = New System.Drawing.Point(6, 133)
        Me.CNGCLabel25.Name = "CNGCLabel25"
        Me.CNGCLabel25.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel25.TabIndex = 296
        Me.CNGCLabel25.Text = "Credit to"
        Me.CNGCDCBanca1.Location = New System.Drawing.Point(162, 130)
        Me.CNGCDCBanca1.Name = "CNGCDCBanca1"
        Me.CNGCDCBanca1.Size = New System.Drawing.Size(214, 20)
        Me.CNGCDCBanca1.TabIndex = 297
        Me.CNGCLabel6.Location = New System.Drawing.Point(6, 160)
        Me.CNGCLabel6.Name = "CNGCLabel6"
        Me.CNGCLabel6.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel6.TabIndex = 298
        Me.CNGCLabel6.Text = "Amount in Currency"
        Me.CNGCAmountInCurrency.Location = New System.Drawing.Point(162, 157)
        Me.CNGCAmountInCurrency.Name = "CNGCAmountInCurrency"
        Me.CNGCAmountInCurrency.Size = New System.Drawing.Size(214, 20)
        Me.CNGCAmountInCurrency.TabIndex = 299
        Me.CNGCLabel12.Location = New System.Drawing.Point(6, 187)
        Me.CNGCLabel12.Name = "CNGCLabel12"
        Me.CNGCLabel12.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel12.TabIndex = 300
        Me.CNGCLabel12.Text = "Exchange Rate"
        Me.CNGCExchangeRate.Location = New System.Drawing.Point(162, 184)
        Me.CNGCExchangeRate.Name = "CNGCExchangeRate"
        Me.CNGCExchangeRate.Size = New System.Drawing.Size(214, 20)
        Me.CNGCExchangeRate.TabIndex = 301
        Me.CNGCLabel8.Location = New System.Drawing.Point(6, 214)
        Me.CNGCLabel8.Name = "CNGCLabel8"
        Me.CNGCLabel8.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel8.TabIndex = 302
        Me.CNGCLabel8.Text = "Contra Value in " & ChrW(&H20AC) & " F10 - F11"
        Me.CNGCNetTransferred.Location = New System.Drawing.Point(162, 211)
        Me.CNGCNetTransferred.Name = "CNGCNetTransferred"
        Me.CNGCNetTransferred.Size = New System.Drawing.Size(214, 20)
        Me.CNGCNetTransferred.TabIndex = 303
        Me.CNGCLabel9.Location = New System.Drawing.Point(6, 241)
        Me.CNGCLabel9.Name = "CNGCLabel9"
        Me.CNGCLabel9.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel9.TabIndex = 304
        Me.CNGCLabel9.Text = "Contra Value LiFo  in " & ChrW(&H20AC)
        Me.CNGCFrame7.Location = New System.Drawing.Point(788, 40)
        Me.CNGCFrame7.Name = "CNGCFrame7"
        Me.CNGCFrame7.Size = New System.Drawing.Size(380, 298)
        Me.CNGCFrame7.TabIndex = 305
        Me.CNGCFrame7.Text = "Currency received"
        Me.CNGCLabel16.Location = New System.Drawing.Point(6, 25)
        Me.CNGCLabel16.Name = "CNGCLabel16"
        Me.CNGCLabel16.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel16.TabIndex = 306
        Me.CNGCLabel16.Text = "Project"
        Me.CNGCDcProgetto1.Location = New System.Drawing.Point(162, 22)
        Me.CNGCDcProgetto1.Name = "CNGCDcProgetto1"
        Me.CNGCDcProgetto1.Size = New System.Drawing.Size(214, 20)
        Me.CNGCDcProgetto1.TabIndex = 307
        Me.CNGCLabel3.Location = New System.Drawing.Point(6, 52)
        Me.CNGCLabel3.Name = "CNGCLabel3"
        Me.CNGCLabel3.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel3.TabIndex = 308
        Me.CNGCLabel3.Text = "Branch"
        Me.CNGCDcSede1.Location = New System.Drawing.Point(162, 49)
        Me.CNGCDcSede1.Name = "CNGCDcSede1"
        Me.CNGCDcSede1.Size = New System.Drawing.Size(214, 20)
        Me.CNGCDcSede1.TabIndex = 309
        Me.CNGCLabel11.Location = New System.Drawing.Point(6, 79)
        Me.CNGCLabel11.Name = "CNGCLabel11"
        Me.CNGCLabel11.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel11.TabIndex = 310
        Me.CNGCLabel11.Text = "Field"
        Me.CNGCDcSedeAmm1.Location = New System.Drawing.Point(162, 76)
        Me.CNGCDcSedeAmm1.Name = "CNGCDcSedeAmm1"
        Me.CNGCDcSedeAmm1.Size = New System.Drawing.Size(214, 20)
        Me.CNGCDcSedeAmm1.TabIndex = 311
        Me.CNGCLabel23.Location = New System.Drawing.Point(6, 106)
        Me.CNGCLabel23.Name = "CNGCLabel23"
        Me.CNGCLabel23.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel23.TabIndex = 312
        Me.CNGCLabel23.Text = "Currency"
        Me.CNGCDcValute2.Location = New System.Drawing.Point(162, 103)
        Me.CNGCDcValute2.Name = "CNGCDcValute2"
        Me.CNGCDcValute2.Size = New System.Drawing.Size(214, 20)
        Me.CNGCDcValute2.TabIndex = 313
        Me.CNGCLabel14.Location = New System.Drawing.Point(6, 133)
        Me.CNGCLabel14.Name = "CNGCLabel14"
        Me.CNGCLabel14.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel14.TabIndex = 314
        Me.CNGCLabel14.Text = "Debit to"
        Me.CNGCDcBanca2.Location = New System.Drawing.Point(162, 130)
        Me.CNGCDcBanca2.Name = "CNGCDcBanca2"
        Me.CNGCDcBanca2.Size = New System.Drawing.Size(214, 20)
        Me.CNGCDcBanca2.TabIndex = 315
        Me.CNGCLabel20.Location = New System.Drawing.Point(6, 160)
        Me.CNGCLabel20.Name = "CNGCLabel20"
        Me.CNGCLabel20.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel20.TabIndex = 316
        Me.CNGCLabel20.Text = "Received"
        Me.CNGCgrossbirr.Location = New System.Drawing.Point(162, 157)
        Me.CNGCgrossbirr.Name = "CNGCgrossbirr"
        Me.CNGCgrossbirr.Size = New System.Drawing.Size(214, 20)
        Me.CNGCgrossbirr.TabIndex = 317
        Me.CNGCLabel18.Location = New System.Drawing.Point(6, 187)
        Me.CNGCLabel18.Name = "CNGCLabel18"
        Me.CNGCLabel18.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel18.TabIndex = 318
        Me.CNGCLabel18.Text = "Local Expenditure"
        Me.CNGCBankcharges.Location = New System.Drawing.Point(162, 184)
        Me.CNGCBankcharges.Name = "CNGCBankcharges"
        Me.CNGCBankcharges.Size = New System.Drawing.Size(214, 20)
        Me.CNGCBankcharges.TabIndex = 319
        Me.CNGCLabel24.Location = New System.Drawing.Point(6, 214)
        Me.CNGCLabel24.Name = "CNGCLabel24"
        Me.CNGCLabel24.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel24.TabIndex = 320
        Me.CNGCLabel24.Text = "Expenditure"
        Me.CNGCDcSpese.Location = New System.Drawing.Point(162, 211)
        Me.CNGCDcSpese.Name = "CNGCDcSpese"
        Me.CNGCDcSpese.Size = New System.Drawing.Size(214, 20)
        Me.CNGCDcSpese.TabIndex = 321
        Me.CNGCLabel17.Location = New System.Drawing.Point(6, 241)
        Me.CNGCLabel17.Name = "CNGCLabel17"
        Me.CNGCLabel17.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel17.TabIndex = 322
        Me.CNGCLabel17.Text = "Net received"
        Me.CNGCreceived.Location = New System.Drawing.Point(162, 238)
        Me.CNGCreceived.Name = "CNGCreceived"
        Me.CNGCreceived.Size = New System.Drawing.Size(214, 20)
        Me.CNGCreceived.TabIndex = 323
        Me.CNGCLabel19.Location = New System.Drawing.Point(6, 268)
        Me.CNGCLabel19.Name = "CNGCLabel19"
        Me.CNGCLabel19.Size = New System.Drawing.Size(150, 20)
        Me.CNGCLabel19.TabIndex = 324
        Me.CNGCLabel19.Text = "Exchange Rate"
        Me.CNGCExchangeRate_C.Location = New System.Drawing.Point(162, 265)
        Me.CNGCExchangeRate_C.Name = "CNGCExchangeRate_C"
        Me.CNGCExchangeRate_C.Size = New System.Drawing.Size(214, 20)
        Me.CNGCExchangeRate_C.TabIndex = 325
        Me.TabPage21.Name = "TabPage21"
        Me.TabPage21.TabIndex = 326
        Me.TabPage21.Text = "Refund to ONG"
        Me.TabPage21.UseVisualStyleBackColor = True
        Me.TONGLabel21.Location = New System.Drawing.Point(8, 8)
        Me.TONGLabel21.Name = "TONGLabel21"
        Me.TONGLabel21.Size = New System.Drawing.Size(600, 20)
        Me.TONGLabel21.TabIndex = 327
        Me.TONGLabel21.Text = "Reimbursement to Ong  advanced exp."
        Me.TONGLabel21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.TONGLabel1.Location = New System.Drawing.Point(8, 43)
        Me.TONGLabel1.Name = "TONGLabel1"
        Me.TONGLabel1.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel1.TabIndex = 328
        Me.TONGLabel1.Text = "Date"
        Me.TONGIddate.Location = New System.Drawing.Point(164, 40)
        Me.TONGIddate.Name = "TONGIddate"
        Me.TONGIddate.Size = New System.Drawing.Size(214, 20)
        Me.TONGIddate.TabIndex = 329
        Me.TONGLabel9.Location = New System.Drawing.Point(8, 70)
        Me.TONGLabel9.Name = "TONGLabel9"
        Me.TONGLabel9.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel9.TabIndex = 330
        Me.TONGLabel9.Text = "Description"
        Me.TONGDescription.Location = New System.Drawing.Point(164, 67)
        Me.TONGDescription.Name = "TONGDescription"
        Me.TONGDescription.Size = New System.Drawing.Size(214, 20)
        Me.TONGDescription.TabIndex = 331
        Me.TONGLabel27.Location = New System.Drawing.Point(8, 97)
        Me.TONGLabel27.Name = "TONGLabel27"
        Me.TONGLabel27.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel27.TabIndex = 332
        Me.TONGLabel27.Text = "Donor"
        Me.TONGDcContatto.Location = New System.Drawing.Point(164, 94)
        Me.TONGDcContatto.Name = "TONGDcContatto"
        Me.TONGDcContatto.Size = New System.Drawing.Size(214, 20)
        Me.TONGDcContatto.TabIndex = 333
        Me.TONGLabel26.Location = New System.Drawing.Point(8, 124)
        Me.TONGLabel26.Name = "TONGLabel26"
        Me.TONGLabel26.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel26.TabIndex = 334
        Me.TONGLabel26.Text = "Rkd Nr."
        Me.TONGNumTr_S.Location = New System.Drawing.Point(164, 121)
        Me.TONGNumTr_S.Name = "TONGNumTr_S"
        Me.TONGNumTr_S.Size = New System.Drawing.Size(214, 20)
        Me.TONGNumTr_S.TabIndex = 335
        Me.TONGNumTr_C.Location = New System.Drawing.Point(164, 148)
        Me.TONGNumTr_C.Name = "TONGNumTr_C"
        Me.TONGNumTr_C.Size = New System.Drawing.Size(214, 20)
        Me.TONGNumTr_C.TabIndex = 336
        Me.TONGNumTr_D.Location = New System.Drawing.Point(164, 175)
        Me.TONGNumTr_D.Name = "TONGNumTr_D"
        Me.TONGNumTr_D.Size = New System.Drawing.Size(214, 20)
        Me.TONGNumTr_D.TabIndex = 337
        Me.TONGLabel7.Location = New System.Drawing.Point(8, 205)
        Me.TONGLabel7.Name = "TONGLabel7"
        Me.TONGLabel7.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel7.TabIndex = 338
        Me.TONGLabel7.Text = "Use InforEuro"
        Me.TONGLabel32.Location = New System.Drawing.Point(8, 232)
        Me.TONGLabel32.Name = "TONGLabel32"
        Me.TONGLabel32.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel32.TabIndex = 339
        Me.TONGLabel32.Text = "InforEuro"
        Me.TONGCInforEuro.Location = New System.Drawing.Point(164, 229)
        Me.TONGCInforEuro.Name = "TONGCInforEuro"
        Me.TONGCInforEuro.Size = New System.Drawing.Size(214, 20)
        Me.TONGCInforEuro.TabIndex = 340
        Me.TONGLabel31.Location = New System.Drawing.Point(8, 259)
        Me.TONGLabel31.Name = "TONGLabel31"
        Me.TONGLabel31.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel31.TabIndex = 341
        Me.TONGLabel31.Text = "Exchange Diff."
        Me.TONGDiffCCambiati.Location = New System.Drawing.Point(164, 256)
        Me.TONGDiffCCambiati.Name = "TONGDiffCCambiati"
        Me.TONGDiffCCambiati.Size = New System.Drawing.Size(214, 20)
        Me.TONGDiffCCambiati.TabIndex = 342
        Me.TONGLabel30.Location = New System.Drawing.Point(8, 286)
        Me.TONGLabel30.Name = "TONGLabel30"
        Me.TONGLabel30.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel30.TabIndex = 343
        Me.TONGLabel30.Text = "Exchange difference"
        Me.TONGDcDCambio.Location = New System.Drawing.Point(164, 283)
        Me.TONGDcDCambio.Name = "TONGDcDCambio"
        Me.TONGDcDCambio.Size = New System.Drawing.Size(214, 20)
        Me.TONGDcDCambio.TabIndex = 344
        Me.TONGCommand1.Location = New System.Drawing.Point(8, 310)
        Me.TONGCommand1.Name = "TONGCommand1"
        Me.TONGCommand1.Size = New System.Drawing.Size(120, 26)
        Me.TONGCommand1.TabIndex = 345
        Me.TONGFrame5.Location = New System.Drawing.Point(398, 40)
        Me.TONGFrame5.Name = "TONGFrame5"
        Me.TONGFrame5.Size = New System.Drawing.Size(380, 271)
        Me.TONGFrame5.TabIndex = 346
        Me.TONGFrame5.Text = "Payment"
        Me.TONGLabel2.Location = New System.Drawing.Point(6, 25)
        Me.TONGLabel2.Name = "TONGLabel2"
        Me.TONGLabel2.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel2.TabIndex = 347
        Me.TONGLabel2.Text = "Project"
        Me.TONGDcProgetto.Location = New System.Drawing.Point(162, 22)
        Me.TONGDcProgetto.Name = "TONGDcProgetto"
        Me.TONGDcProgetto.Size = New System.Drawing.Size(214, 20)
        Me.TONGDcProgetto.TabIndex = 348
        Me.TONGLabel22.Location = New System.Drawing.Point(6, 52)
        Me.TONGLabel22.Name = "TONGLabel22"
        Me.TONGLabel22.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel22.TabIndex = 349
        Me.TONGLabel22.Text = "Branch"
        Me.TONGComboSede.Location = New System.Drawing.Point(162, 49)
        Me.TONGComboSede.Name = "TONGComboSede"
        Me.TONGComboSede.Size = New System.Drawing.Size(214, 20)
        Me.TONGComboSede.TabIndex = 350
        Me.TONGLabel10.Location = New System.Drawing.Point(6, 79)
        Me.TONGLabel10.Name = "TONGLabel10"
        Me.TONGLabel10.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel10.TabIndex = 351
        Me.TONGLabel10.Text = "Field"
        Me.TONGComboSedeAmm.Location = New System.Drawing.Point(162, 76)
        Me.TONGComboSedeAmm.Name = "TONGComboSedeAmm"
        Me.TONGComboSedeAmm.Size = New System.Drawing.Size(214, 20)
        Me.TONGComboSedeAmm.TabIndex = 352
        Me.TONGLabel4.Location = New System.Drawing.Point(6, 106)
        Me.TONGLabel4.Name = "TONGLabel4"
        Me.TONGLabel4.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel4.TabIndex = 353
        Me.TONGLabel4.Text = "Currency"
        Me.TONGDcValute1.Location = New System.Drawing.Point(162, 103)
        Me.TONGDcValute1.Name = "TONGDcValute1"
        Me.TONGDcValute1.Size = New System.Drawing.Size(214, 20)
        Me.TONGDcValute1.TabIndex = 354
        Me.TONGLabel14.Location = New System.Drawing.Point(6, 133)
        Me.TONGLabel14.Name = "TONGLabel14"
        Me.TONGLabel14.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel14.TabIndex = 355
        Me.TONGLabel14.Text = "Debit account"
        Me.TONGDCBanca1.Location = New System.Drawing.Point(162, 130)
        Me.TONGDCBanca1.Name = "TONGDCBanca1"
        Me.TONGDCBanca1.Size = New System.Drawing.Size(214, 20)
        Me.TONGDCBanca1.TabIndex = 356
        Me.TONGLabel6.Location = New System.Drawing.Point(6, 160)
        Me.TONGLabel6.Name = "TONGLabel6"
        Me.TONGLabel6.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel6.TabIndex = 357
        Me.TONGLabel6.Text = "Amount in Currency"
        Me.TONGAmountInCurrency.Location = New System.Drawing.Point(162, 157)
        Me.TONGAmountInCurrency.Name = "TONGAmountInCurrency"
        Me.TONGAmountInCurrency.Size = New System.Drawing.Size(214, 20)
        Me.TONGAmountInCurrency.TabIndex = 358
        Me.TONGLabel12.Location = New System.Drawing.Point(6, 187)
        Me.TONGLabel12.Name = "TONGLabel12"
        Me.TONGLabel12.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel12.TabIndex = 359
        Me.TONGLabel12.Text = "Exchange Rate"
        Me.TONGExcRate.Location = New System.Drawing.Point(162, 184)
        Me.TONGExcRate.Name = "TONGExcRate"
        Me.TONGExcRate.Size = New System.Drawing.Size(214, 20)
        Me.TONGExcRate.TabIndex = 360
        Me.TONGLabel8.Location = New System.Drawing.Point(6, 214)
        Me.TONGLabel8.Name = "TONGLabel8"
        Me.TONGLabel8.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel8.TabIndex = 361
        Me.TONGLabel8.Text = "Value"
        Me.TONGNetTransferred.Location = New System.Drawing.Point(162, 211)
        Me.TONGNetTransferred.Name = "TONGNetTransferred"
        Me.TONGNetTransferred.Size = New System.Drawing.Size(214, 20)
        Me.TONGNetTransferred.TabIndex = 362
        Me.TONGLabel15.Location = New System.Drawing.Point(6, 241)
        Me.TONGLabel15.Name = "TONGLabel15"
        Me.TONGLabel15.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel15.TabIndex = 363
        Me.TONGLabel15.Text = "Contra Value LiFo  in " & ChrW(&H20AC)
        Me.TONGLifo.Location = New System.Drawing.Point(162, 238)
        Me.TONGLifo.Name = "TONGLifo"
        Me.TONGLifo.Size = New System.Drawing.Size(214, 20)
        Me.TONGLifo.TabIndex = 364
        Me.TONGFrame7.Location = New System.Drawing.Point(788, 40)
        Me.TONGFrame7.Name = "TONGFrame7"
        Me.TONGFrame7.Size = New System.Drawing.Size(380, 298)
        Me.TONGFrame7.TabIndex = 365
        Me.TONGFrame7.Text = "Income"
        Me.TONGLabel16.Location = New System.Drawing.Point(6, 25)
        Me.TONGLabel16.Name = "TONGLabel16"
        Me.TONGLabel16.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel16.TabIndex = 366
        Me.TONGLabel16.Text = "Project"
        Me.TONGCombo51.Location = New System.Drawing.Point(162, 22)
        Me.TONGCombo51.Name = "TONGCombo51"
        Me.TONGCombo51.Size = New System.Drawing.Size(214, 20)
        Me.TONGCombo51.TabIndex = 367
        Me.TONGCombo51.ReadOnly = True
        Me.TONGLabel3.Location = New System.Drawing.Point(6, 52)
        Me.TONGLabel3.Name = "TONGLabel3"
        Me.TONGLabel3.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel3.TabIndex = 368
        Me.TONGLabel3.Text = "Branch"
        Me.TONGComboSede1.Location = New System.Drawing.Point(162, 49)
        Me.TONGComboSede1.Name = "TONGComboSede1"
        Me.TONGComboSede1.Size = New System.Drawing.Size(214, 20)
        Me.TONGComboSede1.TabIndex = 369
        Me.TONGLabel11.Location = New System.Drawing.Point(6, 79)
        Me.TONGLabel11.Name = "TONGLabel11"
        Me.TONGLabel11.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel11.TabIndex = 370
        Me.TONGLabel11.Text = "Field"
        Me.TONGComboSedeAmm1.Location = New System.Drawing.Point(162, 76)
        Me.TONGComboSedeAmm1.Name = "TONGComboSedeAmm1"
        Me.TONGComboSedeAmm1.Size = New System.Drawing.Size(214, 20)
        Me.TONGComboSedeAmm1.TabIndex = 371
        Me.TONGLabel23.Location = New System.Drawing.Point(6, 106)
        Me.TONGLabel23.Name = "TONGLabel23"
        Me.TONGLabel23.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel23.TabIndex = 372
        Me.TONGLabel23.Text = "Currency"
        Me.TONGDcValute2.Location = New System.Drawing.Point(162, 103)
        Me.TONGDcValute2.Name = "TONGDcValute2"
        Me.TONGDcValute2.Size = New System.Drawing.Size(214, 20)
        Me.TONGDcValute2.TabIndex = 373
        Me.TONGLabel25.Location = New System.Drawing.Point(6, 133)
        Me.TONGLabel25.Name = "TONGLabel25"
        Me.TONGLabel25.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel25.TabIndex = 374
        Me.TONGLabel25.Text = "Income Credit"
        Me.TONGDCBanca2.Location = New System.Drawing.Point(162, 130)
        Me.TONGDCBanca2.Name = "TONGDCBanca2"
        Me.TONGDCBanca2.Size = New System.Drawing.Size(214, 20)
        Me.TONGDCBanca2.TabIndex = 375
        Me.TONGLabel20.Location = New System.Drawing.Point(6, 160)
        Me.TONGLabel20.Name = "TONGLabel20"
        Me.TONGLabel20.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel20.TabIndex = 376
        Me.TONGLabel20.Text = "Cashed"
        Me.TONGGrossBirr.Location = New System.Drawing.Point(162, 157)
        Me.TONGGrossBirr.Name = "TONGGrossBirr"
        Me.TONGGrossBirr.Size = New System.Drawing.Size(214, 20)
        Me.TONGGrossBirr.TabIndex = 377
        Me.TONGLabel18.Location = New System.Drawing.Point(6, 187)
        Me.TONGLabel18.Name = "TONGLabel18"
        Me.TONGLabel18.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel18.TabIndex = 378
        Me.TONGLabel18.Text = "Expenses"
        Me.TONGBankcharges.Location = New System.Drawing.Point(162, 184)
        Me.TONGBankcharges.Name = "TONGBankcharges"
        Me.TONGBankcharges.Size = New System.Drawing.Size(214, 20)
        Me.TONGBankcharges.TabIndex = 379
        Me.TONGLabel24.Location = New System.Drawing.Point(6, 214)
        Me.TONGLabel24.Name = "TONGLabel24"
        Me.TONGLabel24.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel24.TabIndex = 380
        Me.TONGLabel24.Text = "Expenses"
        Me.TONGDcSpese.Location = New System.Drawing.Point(162, 211)
        Me.TONGDcSpese.Name = "TONGDcSpese"
        Me.TONGDcSpese.Size = New System.Drawing.Size(214, 20)
        Me.TONGDcSpese.TabIndex = 381
        Me.TONGLabel17.Location = New System.Drawing.Point(6, 241)
        Me.TONGLabel17.Name = "TONGLabel17"
        Me.TONGLabel17.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel17.TabIndex = 382
        Me.TONGLabel17.Text = "Net received"
        Me.TONGReceived.Location = New System.Drawing.Point(162, 238)
        Me.TONGReceived.Name = "TONGReceived"
        Me.TONGReceived.Size = New System.Drawing.Size(214, 20)
        Me.TONGReceived.TabIndex = 383
        Me.TONGLabel19.Location = New System.Drawing.Point(6, 268)
        Me.TONGLabel19.Name = "TONGLabel19"
        Me.TONGLabel19.Size = New System.Drawing.Size(150, 20)
        Me.TONGLabel19.TabIndex = 384
        Me.TONGLabel19.Text = "Exch. Rate"
        Me.TONGExcRate_C.Location = New System.Drawing.Point(162, 265)
        Me.TONGExcRate_C.Name = "TONGExcRate_C"
        Me.TONGExcRate_C.Size = New System.Drawing.Size(214, 20)
        Me.TONGExcRate_C.TabIndex = 385
        Me.TabPage22.Name = "TabPage22"
        Me.TabPage22.TabIndex = 386
        Me.TabPage22.Text = "Send funds to HQ"
        Me.TabPage22.UseVisualStyleBackColor = True
        Me.THqHqLabel21.Location = New System.Drawing.Point(8, 8)
        Me.THqHqLabel21.Name = "THqHqLabel21"
        Me.THqHqLabel21.Size = New System.Drawing.Size(600, 20)
        Me.THqHqLabel21.TabIndex = 387
        Me.THqHqLabel21.Text = "Transfers Sent between Office"
        Me.THqHqLabel21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.THqHqLabel1.Location = New System.Drawing.Point(8, 43)
        Me.THqHqLabel1.Name = "THqHqLabel1"
        Me.THqHqLabel1.Size = New System.Drawing.Size(150, 20)
        Me.THqHqLabel1.TabIndex = 388
        Me.THqHqLabel1.Text = "Date"
        Me.THqHqIdDate.Location = New System.Drawing.Point(164, 40)
        Me.THqHqIdDate.Name = "THqHqIdDate"
        Me.THqHqIdDate.Size = New System.Drawing.Size(214, 20)
        Me.THqHqIdDate.TabIndex = 389
        Me.THqHqLabel15.Location = New System.Drawing.Point(8, 70)
        Me.THqHqLabel15.Name = "THqHqLabel15"
        Me.THqHqLabel15.Size = New System.Drawing.Size(150, 20)
        Me.THqHqLabel15.TabIndex = 390
        Me.THqHqLabel15.Text = "Report Date"
        Me.THqHqIdDataBil.Location = New System.Drawing.Point(164, 67)
        Me.THqHqIdDataBil.Name = "THqHqIdDataBil"
        Me.THqHqIdDataBil.Size = New System.Drawing.Size(214, 20)
        Me.THqHqIdDataBil.TabIndex = 391
        Me.THqHqLabel2.Location = New System.Drawing.Point(8, 97)
        Me.THqHqLabel2.Name = "THqHqLabel2"
        Me.THqHqLabel2.Size = New System.Drawing.Size(150, 20)
        Me.THqHqLabel2.TabIndex = 392
        Me.THqHqLabel2.Text = "Project"
        Me.THqHqDcProgetto.Location = New System.Drawing.Point(164, 94)
        Me.THqHqDcProgetto.Name = "THqHqDcProgetto"
        Me.THqHqDcProgetto.Size = New System.Drawing.Size(214, 20)
        Me.THqHqDcProgetto.TabIndex = 393
        Me.THqHqLabel22.Location = New System.Drawing.Point(8, 124)
        Me.THqHqLabel22.Name = "THqHqLabel22"
        Me.THqHqLabel22.Size = New System.Drawing.Size(150, 20)
        Me.THqHqLabel22.TabIndex = 394
        Me.THqHqLabel22.Text = "Office Charged"
        Me.THqHqDcSede.Location = New System.Drawing.Point(164, 121)
        Me.THqHqDcSede.Name = "THqHqDcSede"
        Me.THqHqDcSede.Size = New System.Drawing.Size(214, 20)
        Me.THqHqDcSede.TabIndex = 395
        Me.THqHqLabel14.Location = New System.Drawing.Point(8, 151)
        Me.THqHqLabel14.Name = "THqHqLabel14"
        Me.THqHqLabel14.Size = New System.Drawing.Size(150, 20)
        Me.THqHqLabel14.TabIndex = 396
        Me.THqHqLabel14.Text = "Field charged"
        Me.THqHqDcSedeAmm.Location = New System.Drawing.Point(164, 148)
        Me.THqHqDcSedeAmm.Name = "THqHqDcSedeAmm"
        Me.THqHqDcSedeAmm.Size = New System.Drawing.Size(214, 20)
        Me.THqHqDcSedeAmm.TabIndex = 397
        Me.THqHqLabel18.Location = New System.Drawing.Point(8, 178)
        Me.THqHqLabel18.Name = "THqHqLabel18"
        Me.THqHqLabel18.Size = New System.Drawing.Size(150, 20)
        Me.THqHqLabel18.TabIndex = 398
        Me.THqHqLabel18.Text = "Currency"
        Me.THqHqDcValute.Location = New System.Drawing.Point(164, 175)
        Me.THqHqDcValute.Name = "THqHqDcValute"
        Me.THqHqDcValute.Size = New System.Drawing.Size(214, 20)
        Me.THqHqDcValute.TabIndex = 399
        Me.THqHqLabel3.Location = New System.Drawing.Point(8, 205)
        Me.THqHqLabel3.Name = "THqHqLabel3"
        Me.THqHqLabel3.Size = New System.Drawing.Size(150, 20)
        Me.THqHqLabel3.TabIndex = 400
        Me.THqHqLabel3.Text = "Description"
        Me.THqHqDescription.Location = New System.Drawing.Point(164, 202)
        Me.THqHqDescription.Name = "THqHqDescription"
        Me.THqHqDescription.Size = New System.Drawing.Size(214, 20)
        Me.THqHqDescription.TabIndex = 401
        Me.THqHqLabel9.Location = New System.Drawing.Point(8, 232)
        Me.THqHqLabel9.Name = "THqHqLabel9"
        Me.THqHqLabel9.Size = New System.Drawing.Size(150, 20)
        Me.THqHqLabel9.TabIndex = 402
        Me.THqHqLabel9.Text = "BADGE"
        Me.THqHqDcContatto.Location = New System.Drawing.Point(164, 229)
        Me.THqHqDcContatto.Name = "THqHqDcContatto"
        Me.THqHqDcContatto.Size = New System.Drawing.Size(214, 20)
        Me.THqHqDcContatto.TabIndex = 403
        Me.THqHqLabel11.Location = New System.Drawing.Point(8, 259)
        Me.THqHqLabel11.Name = "THqHqLabel11"
        Me.THqHqLabel11.Size = New System.Drawing.Size(150, 20)
        Me.THqHqLabel11.TabIndex = 404
        Me.THqHqLabel11.Text = "Record no."
        Me.THqHqNrTr.Location = New System.Drawing.Point(164, 256)
        Me.THqHqNrTr.Name = "THqHqNrTr"
        Me.THqHqNrTr.Size = New System.Drawing.Size(214, 20)
        Me.THqHqNrTr.TabIndex = 405
        Me.THqHqLabel13.Location = New System.Drawing.Point(398, 43)
        Me.THqHqLabel13.Name = "THqHqLabel13"
        Me.THqHqLabel13.Size = New System.Drawing.Size(150, 20)
        Me.THqHqLabel13.TabIndex = 406
        Me.THqHqLabel13.Text = "From  Account"
        Me.THqHqDCBanca1.Location = New System.Drawing.Point(554, 40)
        Me.THqHqDCBanca1.Name = "THqHqDCBanca1"
        Me.THqHqDCBanca1.Size = New System.Drawing.Size(214, 20)
        Me.THqHqDCBanca1.TabIndex = 407
        Me.THqHqLabel20.Location = New System.Drawing.Point(398, 70)
        Me.THqHqLabel20.Name = "THqHqLabel20"
        Me.THqHqLabel20.Size = New System.Drawing.Size(150, 20)
        Me.THqHqLabel20.TabIndex = 408
        Me.THqHqLabel20.Text = "Account for Transfers"
        Me.THqHqDcTransfer.Location = New System.Drawing.Point(554, 67)
        Me.THqHqDcTransfer.Name = "THqHqDcTransfer"
        Me.THqHqDcTransfer.Size = New System.Drawing.Size(214, 20)
        Me.THqHqDcTransfer.TabIndex = 409
        Me.THqHqLabel4.Location = New System.Drawing.Point(398, 97)
        Me.THqHqLabel4.Name = "THqHqLabel4"
        Me.THqHqLabel4.Size = New System.Drawing.Size(150, 20)
        Me.THqHqLabel4.TabIndex = 410
        Me.THqHqLabel4.Text = "GrossAmount"
        Me.THqHqGrossbirr.Location = New System.Drawing.Point(554, 94)
        Me.THqHqGrossbirr.Name = "THqHqGrossbirr"
        Me.THqHqGrossbirr.Size = New System.Drawing.Size(214, 20)
        Me.THqHqGrossbirr.TabIndex = 411
        Me.THqHqLabel19.Location = New System.Drawing.Point(398, 124)
        Me.THqHqLabel19.Name = "THqHqLabel19"
        Me.THqHqLabel19.Size = New System.Drawing.Size(150, 20)
        Me.THqHqLabel19.TabIndex = 412
        Me.THqHqLabel19.Text = "Rate"
        Me.THqHqExchangeRate.Location = New System.Drawing.Point(554, 121)
        Me.THqHqExchangeRate.Name = "THqHqExchangeRate"
        Me.THqHqExchangeRate.Size = New System.Drawing.Size(214, 20)
        Me.THqHqExchangeRate.TabIndex = 413
        Me.THqHqLabel7.Location = New System.Drawing.Point(398, 151)
        Me.THqHqLabel7.Name = "THqHqLabel7"
        Me.THqHqLabel7.Size = New System.Drawing.Size(150, 20)
        Me.THqHqLabel7.TabIndex = 414
        Me.THqHqLabel7.Text = "Net " & ChrW(&H20AC)
        Me.THqHqNetTransferred.Location = New System.Drawing.Point(554, 148)
        Me.THqHqNetTransferred.Name = "THqHqNetTransferred"
        Me.THqHqNetTransferred.Size = New System.Drawing.Size(214, 20)
        Me.THqHqNetTransferred.TabIndex = 415
        Me.THqHqLabel8.Location = New System.Drawing.Point(398, 178)
        Me.THqHqLabel8.Name = "THqHqLabel8"
        Me.THqHqLabel8.Size = New System.Drawing.Size(150, 20)
        Me.THqHqLabel8.TabIndex = 416
        Me.THqHqLabel8.Text = "Net Amount"
        Me.THqHqLabel10.Location = New System.Drawing.Point(398, 205)
        Me.THqHqLabel10.Name = "THqHqLabel10"
        Me.THqHqLabel10.Size = New System.Drawing.Size(150, 20)
        Me.THqHqLabel10.TabIndex = 417
        Me.THqHqLabel10.Text = "Received"
        Me.THqHqreceived.Location = New System.Drawing.Point(554, 202)
        Me.THqHqreceived.Name = "THqHqreceived"
        Me.THqHqreceived.Size = New System.Drawing.Size(214, 20)
        Me.THqHqreceived.TabIndex = 418
        Me.THqHqLabel6.Location = New System.Drawing.Point(398, 232)
        Me.THqHqLabel6.Name = "THqHqLabel6"
        Me.THqHqLabel6.Size = New System.Drawing.Size(150, 20)
        Me.THqHqLabel6.TabIndex = 419
        Me.THqHqLabel6.Text = "Local Expenses"
        Me.THqHqBankcharges.Location = New System.Drawing.Point(554, 229)
        Me.THqHqBankcharges.Name = "THqHqBankcharges"
        Me.THqHqBankcharges.Size = New System.Drawing.Size(214, 20)
        Me.THqHqBankcharges.TabIndex = 420
        Me.THqHqCheck3.Location = New System.Drawing.Point(398, 256)
        Me.THqHqCheck3.Name = "THqHqCheck3"
        Me.THqHqCheck3.Size = New System.Drawing.Size(300, 24)
        Me.THqHqCheck3.TabIndex = 421
        Me.THqHqLabel12.Location = New System.Drawing.Point(398, 286)
        Me.THqHqLabel12.Name = "THqHqLabel12"
        Me.THqHqLabel12.Size = New System.Drawing.Size(150, 20)
        Me.THqHqLabel12.TabIndex = 422
        Me.THqHqLabel12.Text = "Expenses"
        Me.THqHqDcSpese.Location = New System.Drawing.Point(554, 283)
        Me.THqHqDcSpese.Name = "THqHqDcSpese"
        Me.THqHqDcSpese.Size = New System.Drawing.Size(214, 20)
        Me.THqHqDcSpese.TabIndex = 423
        Me.TabPage23.Name = "TabPage23"
        Me.TabPage23.TabIndex = 424
        Me.TabPage23.Text = "Compensazioni"
        Me.TabPage23.UseVisualStyleBackColor = True
        Me.TCOMLabel21.Location = New System.Drawing.Point(8, 8)
        Me.TCOMLabel21.Name = "TCOMLabel21"
        Me.TCOMLabel21.Size = New System.Drawing.Size(600, 20)
        Me.TCOMLabel21.TabIndex = 425
        Me.TCOMLabel21.Text = "Compensazioni"
        Me.TCOMLabel21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.TCOMLabel1.Location = New System.Drawing.Point(8, 43)
        Me.TCOMLabel1.Name = "TCOMLabel1"
        Me.TCOMLabel1.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel1.TabIndex = 426
        Me.TCOMLabel1.Text = "Date"
        Me.TCOMIddate.Location = New System.Drawing.Point(164, 40)
        Me.TCOMIddate.Name = "TCOMIddate"
        Me.TCOMIddate.Size = New System.Drawing.Size(214, 20)
        Me.TCOMIddate.TabIndex = 427
        Me.TCOMLabel5.Location = New System.Drawing.Point(8, 70)
        Me.TCOMLabel5.Name = "TCOMLabel5"
        Me.TCOMLabel5.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel5.TabIndex = 428
        Me.TCOMLabel5.Text = "Description"
        Me.TCOMDescrizione.Location = New System.Drawing.Point(164, 67)
        Me.TCOMDescrizione.Name = "TCOMDescrizione"
        Me.TCOMDescrizione.Size = New System.Drawing.Size(214, 20)
        Me.TCOMDescrizione.TabIndex = 429
        Me.TCOMLabel13.Location = New System.Drawing.Point(8, 97)
        Me.TCOMLabel13.Name = "TCOMLabel13"
        Me.TCOMLabel13.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel13.TabIndex = 430
        Me.TCOMLabel13.Text = "Account"
        Me.TCOMCombo4.Location = New System.Drawing.Point(164, 94)
        Me.TCOMCombo4.Name = "TCOMCombo4"
        Me.TCOMCombo4.Size = New System.Drawing.Size(214, 20)
        Me.TCOMCombo4.TabIndex = 431
        Me.TCOMCombo4.ReadOnly = True
        Me.TCOMCombo7.Location = New System.Drawing.Point(164, 121)
        Me.TCOMCombo7.Name = "TCOMCombo7"
        Me.TCOMCombo7.Size = New System.Drawing.Size(214, 20)
        Me.TCOMCombo7.TabIndex = 432
        Me.TCOMCombo7.ReadOnly = True
        Me.TCOMLabel26.Location = New System.Drawing.Point(8, 151)
        Me.TCOMLabel26.Name = "TCOMLabel26"
        Me.TCOMLabel26.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel26.TabIndex = 433
        Me.TCOMLabel26.Text = "Rkd Nr."
        Me.TCOMNumTr_S.Location = New System.Drawing.Point(164, 148)
        Me.TCOMNumTr_S.Name = "TCOMNumTr_S"
        Me.TCOMNumTr_S.Size = New System.Drawing.Size(214, 20)
        Me.TCOMNumTr_S.TabIndex = 434
        Me.TCOMNumTr_C.Location = New System.Drawing.Point(164, 175)
        Me.TCOMNumTr_C.Name = "TCOMNumTr_C"
        Me.TCOMNumTr_C.Size = New System.Drawing.Size(214, 20)
        Me.TCOMNumTr_C.TabIndex = 435
        Me.TCOMNumTrGc_Dc.Location = New System.Drawing.Point(164, 202)
        Me.TCOMNumTrGc_Dc.Name = "TCOMNumTrGc_Dc"
        Me.TCOMNumTrGc_Dc.Size = New System.Drawing.Size(214, 20)
        Me.TCOMNumTrGc_Dc.TabIndex = 436
        Me.TCOMNumTrGcS.Location = New System.Drawing.Point(164, 229)
        Me.TCOMNumTrGcS.Name = "TCOMNumTrGcS"
        Me.TCOMNumTrGcS.Size = New System.Drawing.Size(214, 20)
        Me.TCOMNumTrGcS.TabIndex = 437
        Me.TCOMNumTrGcC.Location = New System.Drawing.Point(164, 256)
        Me.TCOMNumTrGcC.Name = "TCOMNumTrGcC"
        Me.TCOMNumTrGcC.Size = New System.Drawing.Size(214, 20)
        Me.TCOMNumTrGcC.TabIndex = 438
        Me.TCOMLabel7.Location = New System.Drawing.Point(8, 286)
        Me.TCOMLabel7.Name = "TCOMLabel7"
        Me.TCOMLabel7.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel7.TabIndex = 439
        Me.TCOMLabel7.Text = "Use InforEuro"
        Me.TCOMLabel32.Location = New System.Drawing.Point(8, 313)
        Me.TCOMLabel32.Name = "TCOMLabel32"
        Me.TCOMLabel32.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel32.TabIndex = 440
        Me.TCOMLabel32.Text = "InforEuro"
        Me.TCOMChanged.Location = New System.Drawing.Point(164, 310)
        Me.TCOMChanged.Name = "TCOMChanged"
        Me.TCOMChanged.Size = New System.Drawing.Size(214, 20)
        Me.TCOMChanged.TabIndex = 441
        Me.TCOMLabel31.Location = New System.Drawing.Point(8, 340)
        Me.TCOMLabel31.Name = "TCOMLabel31"
        Me.TCOMLabel31.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel31.TabIndex = 442
        Me.TCOMLabel31.Text = "Difference"
        Me.TCOMDifCChanged.Location = New System.Drawing.Point(164, 337)
        Me.TCOMDifCChanged.Name = "TCOMDifCChanged"
        Me.TCOMDifCChanged.Size = New System.Drawing.Size(214, 20)
        Me.TCOMDifCChanged.TabIndex = 443
        Me.TCOMLabel30.Location = New System.Drawing.Point(8, 367)
        Me.TCOMLabel30.Name = "TCOMLabel30"
        Me.TCOMLabel30.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel30.TabIndex = 444
        Me.TCOMLabel30.Text = "Change difference"
        Me.TCOMDcDCambio.Location = New System.Drawing.Point(164, 364)
        Me.TCOMDcDCambio.Name = "TCOMDcDCambio"
        Me.TCOMDcDCambio.Size = New System.Drawing.Size(214, 20)
        Me.TCOMDcDCambio.TabIndex = 445
        Me.TCOMFrame5.Location = New System.Drawing.Point(398, 40)
        Me.TCOMFrame5.Name = "TCOMFrame5"
        Me.TCOMFrame5.Size = New System.Drawing.Size(380, 271)
        Me.TCOMFrame5.TabIndex = 446
        Me.TCOMFrame5.Text = "Change"
        Me.TCOMLabel2.Location = New System.Drawing.Point(6, 25)
        Me.TCOMLabel2.Name = "TCOMLabel2"
        Me.TCOMLabel2.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel2.TabIndex = 447
        Me.TCOMLabel2.Text = "Project"
        Me.TCOMDcProgetto.Location = New System.Drawing.Point(162, 22)
        Me.TCOMDcProgetto.Name = "TCOMDcProgetto"
        Me.TCOMDcProgetto.Size = New System.Drawing.Size(214, 20)
        Me.TCOMDcProgetto.TabIndex = 448
        Me.TCOMLabel22.Location = New System.Drawing.Point(6, 52)
        Me.TCOMLabel22.Name = "TCOMLabel22"
        Me.TCOMLabel22.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel22.TabIndex = 449
        Me.TCOMLabel22.Text = "Branch"
        Me.TCOMDcSede.Location = New System.Drawing.Point(162, 49)
        Me.TCOMDcSede.Name = "TCOMDcSede"
        Me.TCOMDcSede.Size = New System.Drawing.Size(214, 20)
        Me.TCOMDcSede.TabIndex = 450
        Me.TCOMLabel10.Location = New System.Drawing.Point(6, 79)
        Me.TCOMLabel10.Name = "TCOMLabel10"
        Me.TCOMLabel10.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel10.TabIndex = 451
        Me.TCOMLabel10.Text = "Field"
        Me.TCOMDcSedeAmm.Location = New System.Drawing.Point(162, 76)
        Me.TCOMDcSedeAmm.Name = "TCOMDcSedeAmm"
        Me.TCOMDcSedeAmm.Size = New System.Drawing.Size(214, 20)
        Me.TCOMDcSedeAmm.TabIndex = 452
        Me.TCOMLabel4.Location = New System.Drawing.Point(6, 106)
        Me.TCOMLabel4.Name = "TCOMLabel4"
        Me.TCOMLabel4.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel4.TabIndex = 453
        Me.TCOMLabel4.Text = "Currency"
        Me.TCOMDcValute1.Location = New System.Drawing.Point(162, 103)
        Me.TCOMDcValute1.Name = "TCOMDcValute1"
        Me.TCOMDcValute1.Size = New System.Drawing.Size(214, 20)
        Me.TCOMDcValute1.TabIndex = 454
        Me.TCOMLabel25.Location = New System.Drawing.Point(6, 133)
        Me.TCOMLabel25.Name = "TCOMLabel25"
        Me.TCOMLabel25.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel25.TabIndex = 455
        Me.TCOMLabel25.Text = "Credit to"
        Me.TCOMDCBanca1.Location = New System.Drawing.Point(162, 130)
        Me.TCOMDCBanca1.Name = "TCOMDCBanca1"
        Me.TCOMDCBanca1.Size = New System.Drawing.Size(214, 20)
        Me.TCOMDCBanca1.TabIndex = 456
        Me.TCOMLabel6.Location = New System.Drawing.Point(6, 160)
        Me.TCOMLabel6.Name = "TCOMLabel6"
        Me.TCOMLabel6.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel6.TabIndex = 457
        Me.TCOMLabel6.Text = "Amount in Currency"
        Me.TCOMAmountInCurrency.Location = New System.Drawing.Point(162, 157)
        Me.TCOMAmountInCurrency.Name = "TCOMAmountInCurrency"
        Me.TCOMAmountInCurrency.Size = New System.Drawing.Size(214, 20)
        Me.TCOMAmountInCurrency.TabIndex = 458
        Me.TCOMLabel12.Location = New System.Drawing.Point(6, 187)
        Me.TCOMLabel12.Name = "TCOMLabel12"
        Me.TCOMLabel12.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel12.TabIndex = 459
        Me.TCOMLabel12.Text = "Exchange Rate"
        Me.TCOMExchangeRate.Location = New System.Drawing.Point(162, 184)
        Me.TCOMExchangeRate.Name = "TCOMExchangeRate"
        Me.TCOMExchangeRate.Size = New System.Drawing.Size(214, 20)
        Me.TCOMExchangeRate.TabIndex = 460
        Me.TCOMLabel8.Location = New System.Drawing.Point(6, 214)
        Me.TCOMLabel8.Name = "TCOMLabel8"
        Me.TCOMLabel8.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel8.TabIndex = 461
        Me.TCOMLabel8.Text = "Contra Value in " & ChrW(&H20AC)
        Me.TCOMNetTransferred.Location = New System.Drawing.Point(162, 211)
        Me.TCOMNetTransferred.Name = "TCOMNetTransferred"
        Me.TCOMNetTransferred.Size = New System.Drawing.Size(214, 20)
        Me.TCOMNetTransferred.TabIndex = 462
        Me.TCOMLabel9.Location = New System.Drawing.Point(6, 241)
        Me.TCOMLabel9.Name = "TCOMLabel9"
        Me.TCOMLabel9.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel9.TabIndex = 463
        Me.TCOMLabel9.Text = "Contra Value LiFo  in " & ChrW(&H20AC)
        Me.TCOMFrame7.Location = New System.Drawing.Point(788, 40)
        Me.TCOMFrame7.Name = "TCOMFrame7"
        Me.TCOMFrame7.Size = New System.Drawing.Size(380, 298)
        Me.TCOMFrame7.TabIndex = 464
        Me.TCOMFrame7.Text = "Currency received"
        Me.TCOMLabel16.Location = New System.Drawing.Point(6, 25)
        Me.TCOMLabel16.Name = "TCOMLabel16"
        Me.TCOMLabel16.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel16.TabIndex = 465
        Me.TCOMLabel16.Text = "Project"
        Me.TCOMDcProgetto1.Location = New System.Drawing.Point(162, 22)
        Me.TCOMDcProgetto1.Name = "TCOMDcProgetto1"
        Me.TCOMDcProgetto1.Size = New System.Drawing.Size(214, 20)
        Me.TCOMDcProgetto1.TabIndex = 466
        Me.TCOMLabel3.Location = New System.Drawing.Point(6, 52)
        Me.TCOMLabel3.Name = "TCOMLabel3"
        Me.TCOMLabel3.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel3.TabIndex = 467
        Me.TCOMLabel3.Text = "Branch"
        Me.TCOMDcSede1.Location = New System.Drawing.Point(162, 49)
        Me.TCOMDcSede1.Name = "TCOMDcSede1"
        Me.TCOMDcSede1.Size = New System.Drawing.Size(214, 20)
        Me.TCOMDcSede1.TabIndex = 468
        Me.TCOMLabel11.Location = New System.Drawing.Point(6, 79)
        Me.TCOMLabel11.Name = "TCOMLabel11"
        Me.TCOMLabel11.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel11.TabIndex = 469
        Me.TCOMLabel11.Text = "Field"
        Me.TCOMDcSedeAmm1.Location = New System.Drawing.Point(162, 76)
        Me.TCOMDcSedeAmm1.Name = "TCOMDcSedeAmm1"
        Me.TCOMDcSedeAmm1.Size = New System.Drawing.Size(214, 20)
        Me.TCOMDcSedeAmm1.TabIndex = 470
        Me.TCOMLabel23.Location = New System.Drawing.Point(6, 106)
        Me.TCOMLabel23.Name = "TCOMLabel23"
        Me.TCOMLabel23.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel23.TabIndex = 471
        Me.TCOMLabel23.Text = "Currency"
        Me.TCOMDcValute2.Location = New System.Drawing.Point(162, 103)
        Me.TCOMDcValute2.Name = "TCOMDcValute2"
        Me.TCOMDcValute2.Size = New System.Drawing.Size(214, 20)
        Me.TCOMDcValute2.TabIndex = 472
        Me.TCOMLabel14.Location = New System.Drawing.Point(6, 133)
        Me.TCOMLabel14.Name = "TCOMLabel14"
        Me.TCOMLabel14.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel14.TabIndex = 473
        Me.TCOMLabel14.Text = "Debit to"
        Me.TCOMDcBanca2.Location = New System.Drawing.Point(162, 130)
        Me.TCOMDcBanca2.Name = "TCOMDcBanca2"
        Me.TCOMDcBanca2.Size = New System.Drawing.Size(214, 20)
        Me.TCOMDcBanca2.TabIndex = 474
        Me.TCOMLabel20.Location = New System.Drawing.Point(6, 160)
        Me.TCOMLabel20.Name = "TCOMLabel20"
        Me.TCOMLabel20.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel20.TabIndex = 475
        Me.TCOMLabel20.Text = "Received"
        Me.TCOMGrossbirr.Location = New System.Drawing.Point(162, 157)
        Me.TCOMGrossbirr.Name = "TCOMGrossbirr"
        Me.TCOMGrossbirr.Size = New System.Drawing.Size(214, 20)
        Me.TCOMGrossbirr.TabIndex = 476
        Me.TCOMLabel18.Location = New System.Drawing.Point(6, 187)
        Me.TCOMLabel18.Name = "TCOMLabel18"
        Me.TCOMLabel18.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel18.TabIndex = 477
        Me.TCOMLabel18.Text = "Local Expenditure"
        Me.TCOMBankcharges.Location = New System.Drawing.Point(162, 184)
        Me.TCOMBankcharges.Name = "TCOMBankcharges"
        Me.TCOMBankcharges.Size = New System.Drawing.Size(214, 20)
        Me.TCOMBankcharges.TabIndex = 478
        Me.TCOMLabel24.Location = New System.Drawing.Point(6, 214)
        Me.TCOMLabel24.Name = "TCOMLabel24"
        Me.TCOMLabel24.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel24.TabIndex = 479
        Me.TCOMLabel24.Text = "Expenditure"
        Me.TCOMDcSpese.Location = New System.Drawing.Point(162, 211)
        Me.TCOMDcSpese.Name = "TCOMDcSpese"
        Me.TCOMDcSpese.Size = New System.Drawing.Size(214, 20)
        Me.TCOMDcSpese.TabIndex = 480
        Me.TCOMLabel17.Location = New System.Drawing.Point(6, 241)
        Me.TCOMLabel17.Name = "TCOMLabel17"
        Me.TCOMLabel17.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel17.TabIndex = 481
        Me.TCOMLabel17.Text = "Net Received"
        Me.TCOMReceived.Location = New System.Drawing.Point(162, 238)
        Me.TCOMReceived.Name = "TCOMReceived"
        Me.TCOMReceived.Size = New System.Drawing.Size(214, 20)
        Me.TCOMReceived.TabIndex = 482
        Me.TCOMLabel19.Location = New System.Drawing.Point(6, 268)
        Me.TCOMLabel19.Name = "TCOMLabel19"
        Me.TCOMLabel19.Size = New System.Drawing.Size(150, 20)
        Me.TCOMLabel19.TabIndex = 483
        Me.TCOMLabel19.Text = "Exchange Rate"
        Me.TCOMExcRate_C.Location = New System.Drawing.Point(162, 265)
        Me.TCOMExcRate_C.Name = "TCOMExcRate_C"
        Me.TCOMExcRate_C.Size = New System.Drawing.Size(214, 20)
        Me.TCOMExcRate_C.TabIndex = 484
        Me.TabPage25.Name = "TabPage25"
        Me.TabPage25.TabIndex = 485
        Me.TabPage25.Text = "Loans between Branches"
        Me.TabPage25.UseVisualStyleBackColor = True
        Me.TLHQLabel21.Location = New System.Drawing.Point(8, 8)
        Me.TLHQLabel21.Name = "TLHQLabel21"
        Me.TLHQLabel21.Size = New System.Drawing.Size(600, 20)
        Me.TLHQLabel21.TabIndex = 486
        Me.TLHQLabel21.Text = "Loan Sent to Branch"
        Me.TLHQLabel21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.TLHQLabel1.Location = New System.Drawing.Point(8, 43)
        Me.TLHQLabel1.Name = "TLHQLabel1"
        Me.TLHQLabel1.Size = New System.Drawing.Size(150, 20)
        Me.TLHQLabel1.TabIndex = 487
        Me.TLHQLabel1.Text = "Date"
        Me.TLHQIddate.Location = New System.Drawing.Point(164, 40)
        Me.TLHQIddate.Name = "TLHQIddate"
        Me.TLHQIddate.Size = New System.Drawing.Size(214, 20)
        Me.TLHQIddate.TabIndex = 488
        Me.TLHQLabel15.Location = New System.Drawing.Point(8, 70)
        Me.TLHQLabel15.Name = "TLHQLabel15"
        Me.TLHQLabel15.Size = New System.Drawing.Size(150, 20)
        Me.TLHQLabel15.TabIndex = 489
        Me.TLHQLabel15.Text = "Report Date"
        Me.TLHQIdDataBil.Location = New System.Drawing.Point(164, 67)
        Me.TLHQIdDataBil.Name = "TLHQIdDataBil"
        Me.TLHQIdDataBil.Size = New System.Drawing.Size(214, 20)
        Me.TLHQIdDataBil.TabIndex = 490
        Me.TLHQLabel2.Location = New System.Drawing.Point(8, 97)
        Me.TLHQLabel2.Name = "TLHQLabel2"
        Me.TLHQLabel2.Size = New System.Drawing.Size(150, 20)
        Me.TLHQLabel2.TabIndex = 491
        Me.TLHQLabel2.Text = "Project"
        Me.TLHQDcProgetto.Location = New System.Drawing.Point(164, 94)
        Me.TLHQDcProgetto.Name = "TLHQDcProgetto"
        Me.TLHQDcProgetto.Size = New System.Drawing.Size(214, 20)
        Me.TLHQDcProgetto.TabIndex = 492
        Me.TLHQLabel22.Location = New System.Drawing.Point(8, 124)
        Me.TLHQLabel22.Name = "TLHQLabel22"
        Me.TLHQLabel22.Size = New System.Drawing.Size(150, 20)
        Me.TLHQLabel22.TabIndex = 493
        Me.TLHQLabel22.Text = "Office Charged"
        Me.TLHQDcSede.Location = New System.Drawing.Point(164, 121)
        Me.TLHQDcSede.Name = "TLHQDcSede"
        Me.TLHQDcSede.Size = New System.Drawing.Size(214, 20)
        Me.TLHQDcSede.TabIndex = 494
        Me.TLHQLabel14.Location = New System.Drawing.Point(8, 151)
        Me.TLHQLabel14.Name = "TLHQLabel14"
        Me.TLHQLabel14.Size = New System.Drawing.Size(150, 20)
        Me.TLHQLabel14.TabIndex = 495
        Me.TLHQLabel14.Text = "Field charged"
        Me.TLHQDcSedeAmm.Location = New System.Drawing.Point(164, 148)
        Me.TLHQDcSedeAmm.Name = "TLHQDcSedeAmm"
        Me.TLHQDcSedeAmm.Size = New System.Drawing.Size(214, 20)
        Me.TLHQDcSedeAmm.TabIndex = 496
        Me.TLHQLabel18.Location = New System.Drawing.Point(8, 178)
        Me.TLHQLabel18.Name = "TLHQLabel18"
        Me.TLHQLabel18.Size = New System.Drawing.Size(150, 20)
        Me.TLHQLabel18.TabIndex = 497
        Me.TLHQLabel18.Text = "Currency"
        Me.TLHQDcValute.Location = New System.Drawing.Point(164, 175)
        Me.TLHQDcValute.Name = "TLHQDcValute"
        Me.TLHQDcValute.Size = New System.Drawing.Size(214, 20)
        Me.TLHQDcValute.TabIndex = 498
        Me.TLHQLabel3.Location = New System.Drawing.Point(8, 205)
        Me.TLHQLabel3.Name = "TLHQLabel3"
        Me.TLHQLabel3.Size = New System.Drawing.Size(150, 20)
        Me.TLHQLabel3.TabIndex = 499
        Me.TLHQLabel3.Text = "Description"
        Me.TLHQDescription.Location = New System.Drawing.Point(164, 202)
        Me.TLHQDescription.Name = "TLHQDescription"
        Me.TLHQDescription.Size = New System.Drawing.Size(214, 20)
        Me.TLHQDescription.TabIndex = 500
        Me.TLHQLabel11.Location = New System.Drawing.Point(8, 232)
        Me.TLHQLabel11.Name = "TLHQLabel11"
        Me.TLHQLabel11.Size = New System.Drawing.Size(150, 20)
        Me.TLHQLabel11.TabIndex = 501
        Me.TLHQLabel11.Text = "Record no."
        Me.TLHQNrTr.Location = New System.Drawing.Point(164, 229)
        Me.TLHQNrTr.Name = "TLHQNrTr"
        Me.TLHQNrTr.Size = New System.Drawing.Size(214, 20)
        Me.TLHQNrTr.TabIndex = 502
        Me.TLHQLabel13.Location = New System.Drawing.Point(398, 43)
        Me.TLHQLabel13.Name = "TLHQLabel13"
        Me.TLHQLabel13.Size = New System.Drawing.Size(150, 20)
        Me.TLHQLabel13.TabIndex = 503
        Me.TLHQLabel13.Text = "From  Account"
        Me.TLHQDCBanca1.Location = New System.Drawing.Point(554, 40)
        Me.TLHQDCBanca1.Name = "TLHQDCBanca1"
        Me.TLHQDCBanca1.Size = New System.Drawing.Size(214, 20)
        Me.TLHQDCBanca1.TabIndex = 504
        Me.TLHQLabel20.Location = New System.Drawing.Point(398, 70)
        Me.TLHQLabel20.Name = "TLHQLabel20"
        Me.TLHQLabel20.Size = New System.Drawing.Size(150, 20)
        Me.TLHQLabel20.TabIndex = 505
        Me.TLHQLabel20.Text = "Account for Transfers"
        Me.TLHQDcTransfer.Location = New System.Drawing.Point(554, 67)
        Me.TLHQDcTransfer.Name = "TLHQDcTransfer"
        Me.TLHQDcTransfer.Size = New System.Drawing.Size(214, 20)
        Me.TLHQDcTransfer.TabIndex = 506
        Me.TLHQLabel4.Location = New System.Drawing.Point(398, 97)
        Me.TLHQLabel4.Name = "TLHQLabel4"
        Me.TLHQLabel4.Size = New System.Drawing.Size(150, 20)
        Me.TLHQLabel4.TabIndex = 507
        Me.TLHQLabel4.Text = "GrossAmount"
        Me.TLHQGrossbirr.Location = New System.Drawing.Point(554, 94)
        Me.TLHQGrossbirr.Name = "TLHQGrossbirr"
        Me.TLHQGrossbirr.Size = New System.Drawing.Size(214, 20)
        Me.TLHQGrossbirr.TabIndex = 508
        Me.TLHQLabel19.Location = New System.Drawing.Point(398, 124)
        Me.TLHQLabel19.Name = "TLHQLabel19"
        Me.TLHQLabel19.Size = New System.Drawing.Size(150, 20)
        Me.TLHQLabel19.TabIndex = 509
        Me.TLHQLabel19.Text = "Rate"
        Me.TLHQExchangeRate.Location = New System.Drawing.Point(554, 121)
        Me.TLHQExchangeRate.Name = "TLHQExchangeRate"
        Me.TLHQExchangeRate.Size = New System.Drawing.Size(214, 20)
        Me.TLHQExchangeRate.TabIndex = 510
        Me.TLHQLabel7.Location = New System.Drawing.Point(398, 151)
        Me.TLHQLabel7.Name = "TLHQLabel7"
        Me.TLHQLabel7.Size = New System.Drawing.Size(150, 20)
        Me.TLHQLabel7.TabIndex = 511
        Me.TLHQLabel7.Text = "Net " & ChrW(&H20AC)
        Me.TLHQNetTransferred.Location = New System.Drawing.Point(554, 148)
        Me.TLHQNetTransferred.Name = "TLHQNetTransferred"
        Me.TLHQNetTransferred.Size = New System.Drawing.Size(214, 20)
        Me.TLHQNetTransferred.TabIndex = 512
        Me.TLHQCheck3.Location = New System.Drawing.Point(398, 175)
        Me.TLHQCheck3.Name = "TLHQCheck3"
        Me.TLHQCheck3.Size = New System.Drawing.Size(300, 24)
        Me.TLHQCheck3.TabIndex = 513
        Me.TLHQFrame4.Location = New System.Drawing.Point(788, 40)
        Me.TLHQFrame4.Name = "TLHQFrame4"
        Me.TLHQFrame4.Size = New System.Drawing.Size(380, 82)
        Me.TLHQFrame4.TabIndex = 514
        Me.TLHQLabel10.Location = New System.Drawing.Point(6, 25)
        Me.TLHQLabel10.Name = "TLHQLabel10"
        Me.TLHQLabel10.Size = New System.Drawing.Size(150, 20)
        Me.TLHQLabel10.TabIndex = 515
        Me.TLHQLabel10.Text = "Received"
        Me.TLHQReceived.Location = New System.Drawing.Point(162, 22)
        Me.TLHQReceived.Name = "TLHQReceived"
        Me.TLHQReceived.Size = New System.Drawing.Size(214, 20)
        Me.TLHQReceived.TabIndex = 516
        Me.TLHQLabel8.Location = New System.Drawing.Point(6, 52)
        Me.TLHQLabel8.Name = "TLHQLabel8"
        Me.TLHQLabel8.Size = New System.Drawing.Size(150, 20)
        Me.TLHQLabel8.TabIndex = 517
        Me.TLHQLabel8.Text = "Net Amount"
        Me.TLHQFrame5.Location = New System.Drawing.Point(788, 126)
        Me.TLHQFrame5.Name = "TLHQFrame5"
        Me.TLHQFrame5.Size = New System.Drawing.Size(380, 82)
        Me.TLHQFrame5.TabIndex = 518
        Me.TLHQLabel6.Location = New System.Drawing.Point(6, 25)
        Me.TLHQLabel6.Name = "TLHQLabel6"
        Me.TLHQLabel6.Size = New System.Drawing.Size(150, 20)
        Me.TLHQLabel6.TabIndex = 519
        Me.TLHQLabel6.Text = "Expend."
        Me.TLHQBankcharges.Location = New System.Drawing.Point(162, 22)
        Me.TLHQBankcharges.Name = "TLHQBankcharges"
        Me.TLHQBankcharges.Size = New System.Drawing.Size(214, 20)
        Me.TLHQBankcharges.TabIndex = 520
        Me.TLHQLabel12.Location = New System.Drawing.Point(6, 52)
        Me.TLHQLabel12.Name = "TLHQLabel12"
        Me.TLHQLabel12.Size = New System.Drawing.Size(150, 20)
        Me.TLHQLabel12.TabIndex = 521
        Me.TLHQLabel12.Text = "Expenses"
        Me.TLHQDcSpese.Location = New System.Drawing.Point(162, 49)
        Me.TLHQDcSpese.Name = "TLHQDcSpese"
        Me.TLHQDcSpese.Size = New System.Drawing.Size(214, 20)
        Me.TLHQDcSpese.TabIndex = 522
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.TabIndex = 523
        Me.TabPage3.Text = "Views"
        Me.TabPage3.UseVisualStyleBackColor = True
        Me.Label43.Location = New System.Drawing.Point(8, 8)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(600, 20)
        Me.Label43.TabIndex = 524
        Me.Label43.Text = "Balances"
        Me.Label43.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label42.Location = New System.Drawing.Point(8, 43)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(150, 20)
        Me.Label42.TabIndex = 525
        Me.Label42.Text = "From"
        Me.Label29.Location = New System.Drawing.Point(8, 70)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(150, 20)
        Me.Label29.TabIndex = 526
        Me.Label29.Text = "To"
        Me.Label38.Location = New System.Drawing.Point(8, 97)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(150, 20)
        Me.Label38.TabIndex = 527
        Me.Label38.Text = "Branch"
        Me.VDcSede.Location = New System.Drawing.Point(164, 94)
        Me.VDcSede.Name = "VDcSede"
        Me.VDcSede.Size = New System.Drawing.Size(214, 20)
        Me.VDcSede.TabIndex = 528
        Me.Label31.Location = New System.Drawing.Point(8, 124)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(150, 20)
        Me.Label31.TabIndex = 529
        Me.Label31.Text = "Field"
        Me.VDcSedeAmm.Location = New System.Drawing.Point(164, 121)
        Me.VDcSedeAmm.Name = "VDcSedeAmm"
        Me.VDcSedeAmm.Size = New System.Drawing.Size(214, 20)
        Me.VDcSedeAmm.TabIndex = 530
        Me.Label30.Location = New System.Drawing.Point(8, 151)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(150, 20)
        Me.Label30.TabIndex = 531
        Me.Label30.Text = "Currency"
        Me.VDCValute.Location = New System.Drawing.Point(164, 148)
        Me.VDCValute.Name = "VDCValute"
        Me.VDCValute.Size = New System.Drawing.Size(214, 20)
        Me.VDCValute.TabIndex = 532
        Me.Label39.Location = New System.Drawing.Point(8, 178)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(150, 20)
        Me.Label39.TabIndex = 533
        Me.Label39.Text = "Project"
        Me.VDcProgetto.Location = New System.Drawing.Point(164, 175)
        Me.VDcProgetto.Name = "VDcProgetto"
        Me.VDcProgetto.Size = New System.Drawing.Size(214, 20)
        Me.VDcProgetto.TabIndex = 534
        Me.Label37.Location = New System.Drawing.Point(8, 205)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(150, 20)
        Me.Label37.TabIndex = 535
        Me.Label37.Text = "String"
        Me.Label40.Location = New System.Drawing.Point(8, 232)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(150, 20)
        Me.Label40.TabIndex = 536
        Me.Label40.Text = "Amount"
        Me.ViewRB1.Location = New System.Drawing.Point(398, 40)
        Me.ViewRB1.Name = "ViewRB1"
        Me.ViewRB1.Size = New System.Drawing.Size(300, 24)
        Me.ViewRB1.TabIndex = 537
        Me.ViewRB1.Text = "Transfers to Field"
        Me.ViewRB2.Location = New System.Drawing.Point(398, 67)
        Me.ViewRB2.Name = "ViewRB2"
        Me.ViewRB2.Size = New System.Drawing.Size(300, 24)
        Me.ViewRB2.TabIndex = 538
        Me.ViewRB2.Text = "Exchange"
        Me.ViewRB3.Location = New System.Drawing.Point(398, 94)
        Me.ViewRB3.Name = "ViewRB3"
        Me.ViewRB3.Size = New System.Drawing.Size(300, 24)
        Me.ViewRB3.TabIndex = 539
        Me.ViewRB3.Text = "Installments"
        Me.ViewRB4.Location = New System.Drawing.Point(398, 121)
        Me.ViewRB4.Name = "ViewRB4"
        Me.ViewRB4.Size = New System.Drawing.Size(300, 24)
        Me.ViewRB4.TabIndex = 540
        Me.ViewRB4.Text = "Compensations"
        Me.ViewRB5.Location = New System.Drawing.Point(398, 148)
        Me.ViewRB5.Name = "ViewRB5"
        Me.ViewRB5.Size = New System.Drawing.Size(300, 24)
        Me.ViewRB5.TabIndex = 541
        Me.ViewRB5.Text = "Loans between Projects"
        Me.ViewRB6.Location = New System.Drawing.Point(398, 175)
        Me.ViewRB6.Name = "ViewRB6"
        Me.ViewRB6.Size = New System.Drawing.Size(300, 24)
        Me.ViewRB6.TabIndex = 542
        Me.ViewRB6.Text = "Transfers Received"
        Me.ViewRB7.Location = New System.Drawing.Point(398, 202)
        Me.ViewRB7.Name = "ViewRB7"
        Me.ViewRB7.Size = New System.Drawing.Size(300, 24)
        Me.ViewRB7.TabIndex = 543
        Me.ViewRB7.Text = "Loan to HQ"
        Me.ViewRB8.Location = New System.Drawing.Point(398, 229)
        Me.ViewRB8.Name = "ViewRB8"
        Me.ViewRB8.Size = New System.Drawing.Size(300, 24)
        Me.ViewRB8.TabIndex = 544
        Me.ViewRB8.Text = "Transfers to NGO"
        Me.ViewCommand5.Location = New System.Drawing.Point(398, 256)
        Me.ViewCommand5.Name = "ViewCommand5"
        Me.ViewCommand5.Size = New System.Drawing.Size(120, 26)
        Me.ViewCommand5.TabIndex = 545
        Me.ViewCommand5.Text = "View"
        Me.ViewCommand6.Location = New System.Drawing.Point(398, 283)
        Me.ViewCommand6.Name = "ViewCommand6"
        Me.ViewCommand6.Size = New System.Drawing.Size(120, 26)
        Me.ViewCommand6.TabIndex = 546
        Me.ViewCommand6.Text = "Records"
        Me.Label24.Location = New System.Drawing.Point(788, 43)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(150, 20)
        Me.Label24.TabIndex = 547
        Me.Label24.Text = "Movements of Project Funds"
        Me.Label25.Location = New System.Drawing.Point(788, 70)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(150, 20)
        Me.Label25.TabIndex = 548
        Me.Label25.Text = "Loans Between Pr."
        Me.Label26.Location = New System.Drawing.Point(788, 97)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(150, 20)
        Me.Label26.TabIndex = 549
        Me.Label26.Text = "Funds Transferred To Hq"
        Me.Label27.Location = New System.Drawing.Point(788, 124)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(150, 20)
        Me.Label27.TabIndex = 550
        Me.Label27.Text = "Funds Av. In Foreign Currency"
        Me.Label28.Location = New System.Drawing.Point(788, 151)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(150, 20)
        Me.Label28.TabIndex = 551
        Me.Label28.Text = "Funds Allocated To Projects"
        Me.Label32.Location = New System.Drawing.Point(788, 178)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(150, 20)
        Me.Label32.TabIndex = 552
        Me.Label32.Text = "Balances Cash from Donor"
        Me.Label33.Location = New System.Drawing.Point(788, 205)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(150, 20)
        Me.Label33.TabIndex = 553
        Me.Label33.Text = "Transfers"
        Me.Label34.Location = New System.Drawing.Point(788, 232)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(150, 20)
        Me.Label34.TabIndex = 554
        Me.Label34.Text = "Available Currencies"
        Me.Label35.Location = New System.Drawing.Point(788, 259)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(150, 20)
        Me.Label35.TabIndex = 555
        Me.Label35.Text = "Reimburse to NGO"
        Me.Label36.Location = New System.Drawing.Point(788, 286)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(150, 20)
        Me.Label36.TabIndex = 556
        Me.Label36.Text = "Transfers to Branch"
        Me.TabControl2.Location = New System.Drawing.Point(8, 36)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.Size = New System.Drawing.Size(1184, 560)
        Me.TabControl2.TabIndex = 557
        Me.Label21.Location = New System.Drawing.Point(8, 8)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(400, 20)
        Me.Label21.TabIndex = 558
        Me.Label21.Text = "Double entry"
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label41.Location = New System.Drawing.Point(8, 610)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(120, 20)
        Me.Label41.TabIndex = 559
        Me.Label41.Text = "Last Rcd. Number"
        Me.LastNrPn.Location = New System.Drawing.Point(130, 607)
        Me.LastNrPn.Name = "LastNrPn"
        Me.LastNrPn.Size = New System.Drawing.Size(90, 20)
        Me.LastNrPn.TabIndex = 560
        Me.LastNrPn.ReadOnly = True
        Me.CheckT.Location = New System.Drawing.Point(240, 607)
        Me.CheckT.Name = "CheckT"
        Me.CheckT.Size = New System.Drawing.Size(90, 24)
        Me.CheckT.TabIndex = 561
        Me.CheckT.Text = "Check"
        Me.Button1.Location = New System.Drawing.Point(340, 604)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(140, 28)
        Me.Button1.TabIndex = 562
        Me.Button1.Text = "Sitgen"
        Me.Button25.Location = New System.Drawing.Point(490, 604)
        Me.Button25.Name = "Button25"
        Me.Button25.Size = New System.Drawing.Size(140, 28)
        Me.Button25.TabIndex = 563
        Me.Button25.Text = "Sitgen"
        Me.Button5.Location = New System.Drawing.Point(640, 604)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(140, 28)
        Me.Button5.TabIndex = 564
        Me.Button5.Text = "Sitgen"
        Me.Button3.Location = New System.Drawing.Point(790, 604)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(140, 28)
        Me.Button3.TabIndex = 565
        Me.Button3.Text = "Accounts By Branches"
        Me.Button4.Location = New System.Drawing.Point(940, 604)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(140, 28)
        Me.Button4.TabIndex = 566
        Me.Button4.Text = "Book-Keeping"
        Me.Button6.Location = New System.Drawing.Point(1090, 604)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(140, 28)
        Me.Button6.TabIndex = 567
        Me.Button6.Text = "Enable Tabs"
        Me.TabControl2.Controls.Add(Me.TabPage1)
        Me.TabControl2.Controls.Add(Me.TabPage2)
        Me.TabControl2.Controls.Add(Me.TabPage14)
        Me.TabControl2.Controls.Add(Me.TabPage15)
        Me.TabControl2.Controls.Add(Me.TabPage16)
        Me.TabControl2.Controls.Add(Me.TabPage17)
        Me.TabControl2.Controls.Add(Me.TabPage18)
        Me.TabControl2.Controls.Add(Me.TabPage19)
        Me.TabControl2.Controls.Add(Me.TabPage20)
        Me.TabControl2.Controls.Add(Me.TabPage21)
        Me.TabControl2.Controls.Add(Me.TabPage22)
        Me.TabControl2.Controls.Add(Me.TabPage23)
        Me.TabControl2.Controls.Add(Me.TabPage25)
        Me.TabControl2.Controls.Add(Me.TabPage3)
        Me.TabPage1.Controls.Add(Me.IPR_Label21)
        Me.TabPage1.Controls.Add(Me.IPR_Label1)
        Me.TabPage1.Controls.Add(Me.IPR_Iddate)
        Me.TabPage1.Controls.Add(Me.IPR_Label15)
        Me.TabPage1.Controls.Add(Me.IPR_IddataBilancio)
        Me.TabPage1.Controls.Add(Me.IPR_Label2)
        Me.TabPage1.Controls.Add(Me.IPR_DcProgetto)
        Me.TabPage1.Controls.Add(Me.IPR_Label22)
        Me.TabPage1.Controls.Add(Me.IPR_DcSede)
        Me.TabPage1.Controls.Add(Me.IPR_Label14)
        Me.TabPage1.Controls.Add(Me.IPR_DcSedeAmm)
        Me.TabPage1.Controls.Add(Me.IPR_Label18)
        Me.TabPage1.Controls.Add(Me.IPR_DcValute)
        Me.TabPage1.Controls.Add(Me.IPR_Label3)
        Me.TabPage1.Controls.Add(Me.IPR_Description)
        Me.TabPage1.Controls.Add(Me.IPR_Label11)
        Me.TabPage1.Controls.Add(Me.IPR_NrTr)
        Me.TabPage1.Controls.Add(Me.IPR_Label13)
        Me.TabPage1.Controls.Add(Me.IPR_DCBanca1)
        Me.TabPage1.Controls.Add(Me.IPR_Label20)
        Me.TabPage1.Controls.Add(Me.IPR_DcTransfer)
        Me.TabPage1.Controls.Add(Me.IPR_Label4)
        Me.TabPage1.Controls.Add(Me.IPR_Grossbirr)
        Me.TabPage1.Controls.Add(Me.IPR_Label19)
        Me.TabPage1.Controls.Add(Me.IPR_ExcRate)
        Me.TabPage1.Controls.Add(Me.IPR_Label7)
        Me.TabPage1.Controls.Add(Me.IPR_NetTransferred)
        Me.TabPage1.Controls.Add(Me.IPR_Label8)
        Me.TabPage1.Controls.Add(Me.IPR_Label10)
        Me.TabPage1.Controls.Add(Me.IPR_Received)
        Me.TabPage1.Controls.Add(Me.IPR_Label6)
        Me.TabPage1.Controls.Add(Me.IPR_Bankcharges)
        Me.TabPage1.Controls.Add(Me.IPR_Check3)
        Me.TabPage1.Controls.Add(Me.IPR_Label12)
        Me.TabPage1.Controls.Add(Me.IPR_DcSpese)
        Me.TabPage2.Controls.Add(Me.FhqLabel21)
        Me.TabPage2.Controls.Add(Me.FhqLabel1)
        Me.TabPage2.Controls.Add(Me.FhqIddate)
        Me.TabPage2.Controls.Add(Me.FhqLabel15)
        Me.TabPage2.Controls.Add(Me.FhqIdDataBil)
        Me.TabPage2.Controls.Add(Me.FhqLabel2)
        Me.TabPage2.Controls.Add(Me.FhqDcProgetto)
        Me.TabPage2.Controls.Add(Me.FhqLabel22)
        Me.TabPage2.Controls.Add(Me.FhqDcSede)
        Me.TabPage2.Controls.Add(Me.FhqLabel14)
        Me.TabPage2.Controls.Add(Me.FhqDcSedeAmm)
        Me.TabPage2.Controls.Add(Me.FhqLabel18)
        Me.TabPage2.Controls.Add(Me.FhqDcValute)
        Me.TabPage2.Controls.Add(Me.FhqLabel3)
        Me.TabPage2.Controls.Add(Me.FhqDescription)
        Me.TabPage2.Controls.Add(Me.FhqLabel13)
        Me.TabPage2.Controls.Add(Me.FhqDCBanca1)
        Me.TabPage2.Controls.Add(Me.FhqLabel20)
        Me.TabPage2.Controls.Add(Me.FhqDcTransfer)
        Me.TabPage2.Controls.Add(Me.FhqLabel4)
        Me.TabPage2.Controls.Add(Me.FhqGrossbirr)
        Me.TabPage2.Controls.Add(Me.FhqLabel19)
        Me.TabPage2.Controls.Add(Me.FhqExchangeRate)
        Me.TabPage2.Controls.Add(Me.FhqLabel7)
        Me.TabPage2.Controls.Add(Me.FhqNetTransferred)
        Me.TabPage2.Controls.Add(Me.FhqLabel11)
        Me.TabPage2.Controls.Add(Me.FhqNrTr)
        Me.TabPage14.Controls.Add(Me.FPLabel21)
        Me.TabPage14.Controls.Add(Me.FPLabel2)
        Me.TabPage14.Controls.Add(Me.FPData)
        Me.TabPage14.Controls.Add(Me.FPLabel1)
        Me.TabPage14.Controls.Add(Me.FPDcProgetto)
        Me.TabPage14.Controls.Add(Me.FPLabel22)
        Me.TabPage14.Controls.Add(Me.FPComboSede)
        Me.TabPage14.Controls.Add(Me.FPLabel23)
        Me.TabPage14.Controls.Add(Me.FPDCSedeAmm)
        Me.TabPage14.Controls.Add(Me.FPLabel3)
        Me.TabPage14.Controls.Add(Me.FPDcValuta)
        Me.TabPage14.Controls.Add(Me.FPLabel11)
        Me.TabPage14.Controls.Add(Me.FPDescription)
        Me.TabPage14.Controls.Add(Me.FPLabel4)
        Me.TabPage14.Controls.Add(Me.FPDCData1)
        Me.TabPage14.Controls.Add(Me.FPLabel5)
        Me.TabPage14.Controls.Add(Me.FPDCData2)
        Me.TabPage14.Controls.Add(Me.FPLabel8)
        Me.TabPage14.Controls.Add(Me.FPDcData3)
        Me.TabPage14.Controls.Add(Me.FPLabel6)
        Me.TabPage14.Controls.Add(Me.FPContratto)
        Me.TabPage14.Controls.Add(Me.FPCommand1)
        Me.TabPage15.Controls.Add(Me.IDLabel21)
        Me.TabPage15.Controls.Add(Me.IDLabel1)
        Me.TabPage15.Controls.Add(Me.IDIddate)
        Me.TabPage15.Controls.Add(Me.IDLabel2)
        Me.TabPage15.Controls.Add(Me.IDDcProgetto)
        Me.TabPage15.Controls.Add(Me.IDLabel22)
        Me.TabPage15.Controls.Add(Me.IDCBSede)
        Me.TabPage15.Controls.Add(Me.IDLabel24)
        Me.TabPage15.Controls.Add(Me.IDCBSedeAmm)
        Me.TabPage15.Controls.Add(Me.IDLabel5)
        Me.TabPage15.Controls.Add(Me.IDDataCombo2)
        Me.TabPage15.Controls.Add(Me.IDLabel18)
        Me.TabPage15.Controls.Add(Me.IDDataCombo3)
        Me.TabPage15.Controls.Add(Me.IDLabel9)
        Me.TabPage15.Controls.Add(Me.IDDescription)
        Me.TabPage15.Controls.Add(Me.IDLabel13)
        Me.TabPage15.Controls.Add(Me.IDContoAvereDonor)
        Me.TabPage15.Controls.Add(Me.IDDCBItem2)
        Me.TabPage15.Controls.Add(Me.IDLabel3)
        Me.TabPage15.Controls.Add(Me.IDGrossBirr)
        Me.TabPage15.Controls.Add(Me.IDLabel19)
        Me.TabPage15.Controls.Add(Me.IdExchRate)
        Me.TabPage15.Controls.Add(Me.IDLabel7)
        Me.TabPage15.Controls.Add(Me.IdNetTransferred)
        Me.TabPage15.Controls.Add(Me.IDLabel8)
        Me.TabPage15.Controls.Add(Me.IDLabel11)
        Me.TabPage15.Controls.Add(Me.IDNumTr)
        Me.TabPage15.Controls.Add(Me.IDLabel4)
        Me.TabPage15.Controls.Add(Me.IDNumTrIncasso)
        Me.TabPage16.Controls.Add(Me.IDLLabel21)
        Me.TabPage16.Controls.Add(Me.IDLLabel1)
        Me.TabPage16.Controls.Add(Me.IDLIddate)
        Me.TabPage16.Controls.Add(Me.IDLLabel2)
        Me.TabPage16.Controls.Add(Me.IDLDcProgetto)
        Me.TabPage16.Controls.Add(Me.IDLLabel22)
        Me.TabPage16.Controls.Add(Me.IDLDCSede)
        Me.TabPage16.Controls.Add(Me.IDLLabel5)
        Me.TabPage16.Controls.Add(Me.IDLDCSedeAmm)
        Me.TabPage16.Controls.Add(Me.IDLLabel6)
        Me.TabPage16.Controls.Add(Me.IDLDataCombo2)
        Me.TabPage16.Controls.Add(Me.IDLLabel7)
        Me.TabPage16.Controls.Add(Me.IDLDcValuta)
        Me.TabPage16.Controls.Add(Me.IDLLabel9)
        Me.TabPage16.Controls.Add(Me.IDLDescription)
        Me.TabPage16.Controls.Add(Me.IDLLabel13)
        Me.TabPage16.Controls.Add(Me.IDLDCBanca1)
        Me.TabPage16.Controls.Add(Me.IDLLabel3)
        Me.TabPage16.Controls.Add(Me.IDLCombo7)
        Me.TabPage16.Controls.Add(Me.IDLLabel8)
        Me.TabPage16.Controls.Add(Me.IDLGrossBirr)
        Me.TabPage16.Controls.Add(Me.IDLLabel19)
        Me.TabPage16.Controls.Add(Me.IDLExchRate)
        Me.TabPage16.Controls.Add(Me.IDLLabel99)
        Me.TabPage16.Controls.Add(Me.IDLNetTransferred)
        Me.TabPage16.Controls.Add(Me.IDLLabel11)
        Me.TabPage16.Controls.Add(Me.IDLNumTr)
        Me.TabPage16.Controls.Add(Me.IDLLabel4)
        Me.TabPage16.Controls.Add(Me.IDLNumTrIncasso)
        Me.TabPage17.Controls.Add(Me.ACVLabel21)
        Me.TabPage17.Controls.Add(Me.ACVLabel1)
        Me.TabPage17.Controls.Add(Me.ACVIddate)
        Me.TabPage17.Controls.Add(Me.ACVLabel2)
        Me.TabPage17.Controls.Add(Me.ACVDcProgetto)
        Me.TabPage17.Controls.Add(Me.ACVLabel22)
        Me.TabPage17.Controls.Add(Me.ACVComboSede)
        Me.TabPage17.Controls.Add(Me.ACVLabel10)
        Me.TabPage17.Controls.Add(Me.ACVComboSedeAmm)
        Me.TabPage17.Controls.Add(Me.ACVLabel27)
        Me.TabPage17.Controls.Add(Me.ACVDcContatto)
        Me.TabPage17.Controls.Add(Me.ACVLabel23)
        Me.TabPage17.Controls.Add(Me.ACVDcValuta)
        Me.TabPage17.Controls.Add(Me.ACVLabel20)
        Me.TabPage17.Controls.Add(Me.ACVGrossbirr)
        Me.TabPage17.Controls.Add(Me.ACVLabel25)
        Me.TabPage17.Controls.Add(Me.AVCDCBanca1)
        Me.TabPage17.Controls.Add(Me.ACVLabel14)
        Me.TabPage17.Controls.Add(Me.ACVDcBanca2)
        Me.TabPage17.Controls.Add(Me.ACVLabel6)
        Me.TabPage17.Controls.Add(Me.AVCAmountInEuro)
        Me.TabPage17.Controls.Add(Me.ACVLabel18)
        Me.TabPage17.Controls.Add(Me.ACVBankcharges)
        Me.TabPage17.Controls.Add(Me.ACVLabel24)
        Me.TabPage17.Controls.Add(Me.ACVDcSpese)
        Me.TabPage17.Controls.Add(Me.ACVLabel3)
        Me.TabPage17.Controls.Add(Me.ACVNettoCambiato)
        Me.TabPage17.Controls.Add(Me.ACVLabel15)
        Me.TabPage17.Controls.Add(Me.ACVNumerotransazione_S)
        Me.TabPage17.Controls.Add(Me.ACVLabel26)
        Me.TabPage17.Controls.Add(Me.ACVNumerotransazione_C)
        Me.TabPage18.Controls.Add(Me.TRLabel21)
        Me.TabPage18.Controls.Add(Me.TRLabel1)
        Me.TabPage18.Controls.Add(Me.TRIddate)
        Me.TabPage18.Controls.Add(Me.TRLabel2)
        Me.TabPage18.Controls.Add(Me.TRDcProgetto)
        Me.TabPage18.Controls.Add(Me.TRLabel22)
        Me.TabPage18.Controls.Add(Me.TRComboSede)
        Me.TabPage18.Controls.Add(Me.TRLabel24)
        Me.TabPage18.Controls.Add(Me.TRDCSedeAmm)
        Me.TabPage18.Controls.Add(Me.TRLabel27)
        Me.TabPage18.Controls.Add(Me.TRDcContatto)
        Me.TabPage18.Controls.Add(Me.TRLabel6)
        Me.TabPage18.Controls.Add(Me.TRDescrizione)
        Me.TabPage18.Controls.Add(Me.TRLabel11)
        Me.TabPage18.Controls.Add(Me.TRNumReg)
        Me.TabPage18.Controls.Add(Me.TRLabel13)
        Me.TabPage18.Controls.Add(Me.TRDCBanca1)
        Me.TabPage18.Controls.Add(Me.TRLabel20)
        Me.TabPage18.Controls.Add(Me.TRCombo4)
        Me.TabPage18.Controls.Add(Me.TRLabel12)
        Me.TabPage18.Controls.Add(Me.TRDcSpese)
        Me.TabPage18.Controls.Add(Me.TRLabel8)
        Me.TabPage18.Controls.Add(Me.TRDCValute)
        Me.TabPage18.Controls.Add(Me.TRAmountInCurr)
        Me.TabPage18.Controls.Add(Me.TRLabel16)
        Me.TabPage18.Controls.Add(Me.TRTransfersChargeVal)
        Me.TabPage18.Controls.Add(Me.TRLabel10)
        Me.TabPage18.Controls.Add(Me.TRNettoValuta)
        Me.TabPage18.Controls.Add(Me.TRLabel9)
        Me.TabPage18.Controls.Add(Me.TRExcRate)
        Me.TabPage18.Controls.Add(Me.TRFrame1)
        Me.TabPage18.Controls.Add(Me.RadioButton1)
        Me.TabPage18.Controls.Add(Me.RadioButton2)
        Me.TabPage18.Controls.Add(Me.RadioButton3)
        Me.TRFrame1.Controls.Add(Me.TRLabel3)
        Me.TRFrame1.Controls.Add(Me.TRGrossTransferred)
        Me.TRFrame1.Controls.Add(Me.TRLabel4)
        Me.TRFrame1.Controls.Add(Me.TRTransfercharges)
        Me.TRFrame1.Controls.Add(Me.TRLabel5)
        Me.TRFrame1.Controls.Add(Me.TRLabel7)
        Me.TRFrame1.Controls.Add(Me.TRNetTransferred)
        Me.TabPage19.Controls.Add(Me.FRLLabel21)
        Me.TabPage19.Controls.Add(Me.FRLLabel1)
        Me.TabPage19.Controls.Add(Me.FRLIddate)
        Me.TabPage19.Controls.Add(Me.FRLLabel9)
        Me.TabPage19.Controls.Add(Me.FRLLabel2)
        Me.TabPage19.Controls.Add(Me.FRLDcProgetto)
        Me.TabPage19.Controls.Add(Me.FRLLabel22)
        Me.TabPage19.Controls.Add(Me.FRLDcSede)
        Me.TabPage19.Controls.Add(Me.FRLLabel24)
        Me.TabPage19.Controls.Add(Me.FRLCSedeAmm)
        Me.TabPage19.Controls.Add(Me.FRLLabel14)
        Me.TabPage19.Controls.Add(Me.FRLDCDestin)
        Me.TabPage19.Controls.Add(Me.FRLLabel5)
        Me.TabPage19.Controls.Add(Me.FRLDescription)
        Me.TabPage19.Controls.Add(Me.FRLLabel11)
        Me.TabPage19.Controls.Add(Me.FRLNumTr)
        Me.TabPage19.Controls.Add(Me.FRLLabel13)
        Me.TabPage19.Controls.Add(Me.FRLDCBanca1)
        Me.TabPage19.Controls.Add(Me.FRLLabel20)
        Me.TabPage19.Controls.Add(Me.FRLCombo7)
        Me.TabPage19.Controls.Add(Me.FRLLabel18)
        Me.TabPage19.Controls.Add(Me.FRLDcValute)
        Me.TabPage19.Controls.Add(Me.FRLLabel4)
        Me.TabPage19.Controls.Add(Me.FRLgrossbirr)
        Me.TabPage19.Controls.Add(Me.FRLLabel6)
        Me.TabPage19.Controls.Add(Me.FRLBankcharges)
        Me.TabPage19.Controls.Add(Me.FRLLabel12)
        Me.TabPage19.Controls.Add(Me.FRLDcSpese)
        Me.TabPage19.Controls.Add(Me.FRLLabel8)
        Me.TabPage19.Controls.Add(Me.FRLreceived)
        Me.TabPage19.Controls.Add(Me.FRLLabel7)
        Me.TabPage19.Controls.Add(Me.FRLNetTransferred)
        Me.TabPage19.Controls.Add(Me.FRLLabel19)
        Me.TabPage19.Controls.Add(Me.FRLExchangeRate)
        Me.TabPage19.Controls.Add(Me.FRLLabel3)
        Me.TabPage19.Controls.Add(Me.FRLCheck1)
        Me.TabPage19.Controls.Add(Me.FRLLabel32)
        Me.TabPage19.Controls.Add(Me.FRLCambiatiInforEuro)
        Me.TabPage19.Controls.Add(Me.FRLLabel31)
        Me.TabPage19.Controls.Add(Me.FRLDiffCambioCambiati)
        Me.TabPage19.Controls.Add(Me.FRLLabel30)
        Me.TabPage19.Controls.Add(Me.FRLDcDCambio)
        Me.TabPage20.Controls.Add(Me.CNGCLabel21)
        Me.TabPage20.Controls.Add(Me.CNGCLabel1)
        Me.TabPage20.Controls.Add(Me.CNGCIddate)
        Me.TabPage20.Controls.Add(Me.CNGCLabel5)
        Me.TabPage20.Controls.Add(Me.CNGCDescrizione)
        Me.TabPage20.Controls.Add(Me.CNGCLabel13)
        Me.TabPage20.Controls.Add(Me.CNGCCombo4)
        Me.TabPage20.Controls.Add(Me.CNGCLabel26)
        Me.TabPage20.Controls.Add(Me.CNGCNumTr_S)
        Me.TabPage20.Controls.Add(Me.CNGCNumTr_C)
        Me.TabPage20.Controls.Add(Me.CNGCNumTr_DC)
        Me.TabPage20.Controls.Add(Me.CNGCNumTrGcS)
        Me.TabPage20.Controls.Add(Me.CNGCNumTrGcC)
        Me.TabPage20.Controls.Add(Me.CNGCLabel7)
        Me.TabPage20.Controls.Add(Me.CNGCLabel32)
        Me.TabPage20.Controls.Add(Me.CNGCCambiatiInforEuro)
        Me.TabPage20.Controls.Add(Me.CNGCLabel31)
        Me.TabPage20.Controls.Add(Me.CNGCDiffCambioCambiati)
        Me.TabPage20.Controls.Add(Me.CNGCLabel30)
        Me.TabPage20.Controls.Add(Me.CNGCDcDCambio)
        Me.TabPage20.Controls.Add(Me.CNGCCommand1)
        Me.TabPage20.Controls.Add(Me.CNGCFrame5)
        Me.TabPage20.Controls.Add(Me.CNGCFrame7)
        Me.CNGCFrame5.Controls.Add(Me.CNGCLabel2)
        Me.CNGCFrame5.Controls.Add(Me.CNGCDcProgetto)
        Me.CNGCFrame5.Controls.Add(Me.CNGCLabel22)
        Me.CNGCFrame5.Controls.Add(Me.CNGCDcSede)
        Me.CNGCFrame5.Controls.Add(Me.CNGCLabel10)
        Me.CNGCFrame5.Controls.Add(Me.CNGCDcSedeAmm)
        Me.CNGCFrame5.Controls.Add(Me.CNGCLabel4)
        Me.CNGCFrame5.Controls.Add(Me.CNGCDcValute1)
        Me.CNGCFrame5.Controls.Add(Me.CNGCLabel25)
        Me.CNGCFrame5.Controls.Add(Me.CNGCDCBanca1)
        Me.CNGCFrame5.Controls.Add(Me.CNGCLabel6)
        Me.CNGCFrame5.Controls.Add(Me.CNGCAmountInCurrency)
        Me.CNGCFrame5.Controls.Add(Me.CNGCLabel12)
        Me.CNGCFrame5.Controls.Add(Me.CNGCExchangeRate)
        Me.CNGCFrame5.Controls.Add(Me.CNGCLabel8)
        Me.CNGCFrame5.Controls.Add(Me.CNGCNetTransferred)
        Me.CNGCFrame5.Controls.Add(Me.CNGCLabel9)
        Me.CNGCFrame7.Controls.Add(Me.CNGCLabel16)
        Me.CNGCFrame7.Controls.Add(Me.CNGCDcProgetto1)
        Me.CNGCFrame7.Controls.Add(Me.CNGCLabel3)
        Me.CNGCFrame7.Controls.Add(Me.CNGCDcSede1)
        Me.CNGCFrame7.Controls.Add(Me.CNGCLabel11)
        Me.CNGCFrame7.Controls.Add(Me.CNGCDcSedeAmm1)
        Me.CNGCFrame7.Controls.Add(Me.CNGCLabel23)
        Me.CNGCFrame7.Controls.Add(Me.CNGCDcValute2)
        Me.CNGCFrame7.Controls.Add(Me.CNGCLabel14)
        Me.CNGCFrame7.Controls.Add(Me.CNGCDcBanca2)
        Me.CNGCFrame7.Controls.Add(Me.CNGCLabel20)
        Me.CNGCFrame7.Controls.Add(Me.CNGCgrossbirr)
        Me.CNGCFrame7.Controls.Add(Me.CNGCLabel18)
        Me.CNGCFrame7.Controls.Add(Me.CNGCBankcharges)
        Me.CNGCFrame7.Controls.Add(Me.CNGCLabel24)
        Me.CNGCFrame7.Controls.Add(Me.CNGCDcSpese)
        Me.CNGCFrame7.Controls.Add(Me.CNGCLabel17)
        Me.CNGCFrame7.Controls.Add(Me.CNGCreceived)
        Me.CNGCFrame7.Controls.Add(Me.CNGCLabel19)
        Me.CNGCFrame7.Controls.Add(Me.CNGCExchangeRate_C)
        Me.TabPage21.Controls.Add(Me.TONGLabel21)
        Me.TabPage21.Controls.Add(Me.TONGLabel1)
        Me.TabPage21.Controls.Add(Me.TONGIddate)
        Me.TabPage21.Controls.Add(Me.TONGLabel9)
        Me.TabPage21.Controls.Add(Me.TONGDescription)
        Me.TabPage21.Controls.Add(Me.TONGLabel27)
        Me.TabPage21.Controls.Add(Me.TONGDcContatto)
        Me.TabPage21.Controls.Add(Me.TONGLabel26)
        Me.TabPage21.Controls.Add(Me.TONGNumTr_S)
        Me.TabPage21.Controls.Add(Me.TONGNumTr_C)
        Me.TabPage21.Controls.Add(Me.TONGNumTr_D)
        Me.TabPage21.Controls.Add(Me.TONGLabel7)
        Me.TabPage21.Controls.Add(Me.TONGLabel32)
        Me.TabPage21.Controls.Add(Me.TONGCInforEuro)
        Me.TabPage21.Controls.Add(Me.TONGLabel31)
        Me.TabPage21.Controls.Add(Me.TONGDiffCCambiati)
        Me.TabPage21.Controls.Add(Me.TONGLabel30)
        Me.TabPage21.Controls.Add(Me.TONGDcDCambio)
        Me.TabPage21.Controls.Add(Me.TONGCommand1)
        Me.TabPage21.Controls.Add(Me.TONGFrame5)
        Me.TabPage21.Controls.Add(Me.TONGFrame7)
        Me.TONGFrame5.Controls.Add(Me.TONGLabel2)
        Me.TONGFrame5.Controls.Add(Me.TONGDcProgetto)
        Me.TONGFrame5.Controls.Add(Me.TONGLabel22)
        Me.TONGFrame5.Controls.Add(Me.TONGComboSede)
        Me.TONGFrame5.Controls.Add(Me.TONGLabel10)
        Me.TONGFrame5.Controls.Add(Me.TONGComboSedeAmm)
        Me.TONGFrame5.Controls.Add(Me.TONGLabel4)
        Me.TONGFrame5.Controls.Add(Me.TONGDcValute1)
        Me.TONGFrame5.Controls.Add(Me.TONGLabel14)
        Me.TONGFrame5.Controls.Add(Me.TONGDCBanca1)
        Me.TONGFrame5.Controls.Add(Me.TONGLabel6)
        Me.TONGFrame5.Controls.Add(Me.TONGAmountInCurrency)
        Me.TONGFrame5.Controls.Add(Me.TONGLabel12)
        Me.TONGFrame5.Controls.Add(Me.TONGExcRate)
        Me.TONGFrame5.Controls.Add(Me.TONGLabel8)
        Me.TONGFrame5.Controls.Add(Me.TONGNetTransferred)
        Me.TONGFrame5.Controls.Add(Me.TONGLabel15)
        Me.TONGFrame5.Controls.Add(Me.TONGLifo)
        Me.TONGFrame7.Controls.Add(Me.TONGLabel16)
        Me.TONGFrame7.Controls.Add(Me.TONGCombo51)
        Me.TONGFrame7.Controls.Add(Me.TONGLabel3)
        Me.TONGFrame7.Controls.Add(Me.TONGComboSede1)
        Me.TONGFrame7.Controls.Add(Me.TONGLabel11)
        Me.TONGFrame7.Controls.Add(Me.TONGComboSedeAmm1)
        Me.TONGFrame7.Controls.Add(Me.TONGLabel23)
        Me.TONGFrame7.Controls.Add(Me.TONGDcValute2)
        Me.TONGFrame7.Controls.Add(Me.TONGLabel25)
        Me.TONGFrame7.Controls.Add(Me.TONGDCBanca2)
        Me.TONGFrame7.Controls.Add(Me.TONGLabel20)
        Me.TONGFrame7.Controls.Add(Me.TONGGrossBirr)
        Me.TONGFrame7.Controls.Add(Me.TONGLabel18)
        Me.TONGFrame7.Controls.Add(Me.TONGBankcharges)
        Me.TONGFrame7.Controls.Add(Me.TONGLabel24)
        Me.TONGFrame7.Controls.Add(Me.TONGDcSpese)
        Me.TONGFrame7.Controls.Add(Me.TONGLabel17)
        Me.TONGFrame7.Controls.Add(Me.TONGReceived)
        Me.TONGFrame7.Controls.Add(Me.TONGLabel19)
        Me.TONGFrame7.Controls.Add(Me.TONGExcRate_C)
        Me.TabPage22.Controls.Add(Me.THqHqLabel21)
        Me.TabPage22.Controls.Add(Me.THqHqLabel1)
        Me.TabPage22.Controls.Add(Me.THqHqIdDate)
        Me.TabPage22.Controls.Add(Me.THqHqLabel15)
        Me.TabPage22.Controls.Add(Me.THqHqIdDataBil)
        Me.TabPage22.Controls.Add(Me.THqHqLabel2)
        Me.TabPage22.Controls.Add(Me.THqHqDcProgetto)
        Me.TabPage22.Controls.Add(Me.THqHqLabel22)
        Me.TabPage22.Controls.Add(Me.THqHqDcSede)
        Me.TabPage22.Controls.Add(Me.THqHqLabel14)
        Me.TabPage22.Controls.Add(Me.THqHqDcSedeAmm)
        Me.TabPage22.Controls.Add(Me.THqHqLabel18)
        Me.TabPage22.Controls.Add(Me.THqHqDcValute)
        Me.TabPage22.Controls.Add(Me.THqHqLabel3)
        Me.TabPage22.Controls.Add(Me.THqHqDescription)
        Me.TabPage22.Controls.Add(Me.THqHqLabel9)
        Me.TabPage22.Controls.Add(Me.THqHqDcContatto)
        Me.TabPage22.Controls.Add(Me.THqHqLabel11)
        Me.TabPage22.Controls.Add(Me.THqHqNrTr)
        Me.TabPage22.Controls.Add(Me.THqHqLabel13)
        Me.TabPage22.Controls.Add(Me.THqHqDCBanca1)
        Me.TabPage22.Controls.Add(Me.THqHqLabel20)
        Me.TabPage22.Controls.Add(Me.THqHqDcTransfer)
        Me.TabPage22.Controls.Add(Me.THqHqLabel4)
        Me.TabPage22.Controls.Add(Me.THqHqGrossbirr)
        Me.TabPage22.Controls.Add(Me.THqHqLabel19)
        Me.TabPage22.Controls.Add(Me.THqHqExchangeRate)
        Me.TabPage22.Controls.Add(Me.THqHqLabel7)
        Me.TabPage22.Controls.Add(Me.THqHqNetTransferred)
        Me.TabPage22.Controls.Add(Me.THqHqLabel8)
        Me.TabPage22.Controls.Add(Me.THqHqLabel10)
        Me.TabPage22.Controls.Add(Me.THqHqreceived)
        Me.TabPage22.Controls.Add(Me.THqHqLabel6)
        Me.TabPage22.Controls.Add(Me.THqHqBankcharges)
        Me.TabPage22.Controls.Add(Me.THqHqCheck3)
        Me.TabPage22.Controls.Add(Me.THqHqLabel12)
        Me.TabPage22.Controls.Add(Me.THqHqDcSpese)
        Me.TabPage23.Controls.Add(Me.TCOMLabel21)
        Me.TabPage23.Controls.Add(Me.TCOMLabel1)
        Me.TabPage23.Controls.Add(Me.TCOMIddate)
        Me.TabPage23.Controls.Add(Me.TCOMLabel5)
        Me.TabPage23.Controls.Add(Me.TCOMDescrizione)
        Me.TabPage23.Controls.Add(Me.TCOMLabel13)
        Me.TabPage23.Controls.Add(Me.TCOMCombo4)
        Me.TabPage23.Controls.Add(Me.TCOMCombo7)
        Me.TabPage23.Controls.Add(Me.TCOMLabel26)
        Me.TabPage23.Controls.Add(Me.TCOMNumTr_S)
        Me.TabPage23.Controls.Add(Me.TCOMNumTr_C)
        Me.TabPage23.Controls.Add(Me.TCOMNumTrGc_Dc)
        Me.TabPage23.Controls.Add(Me.TCOMNumTrGcS)
        Me.TabPage23.Controls.Add(Me.TCOMNumTrGcC)
        Me.TabPage23.Controls.Add(Me.TCOMLabel7)
        Me.TabPage23.Controls.Add(Me.TCOMLabel32)
        Me.TabPage23.Controls.Add(Me.TCOMChanged)
        Me.TabPage23.Controls.Add(Me.TCOMLabel31)
        Me.TabPage23.Controls.Add(Me.TCOMDifCChanged)
        Me.TabPage23.Controls.Add(Me.TCOMLabel30)
        Me.TabPage23.Controls.Add(Me.TCOMDcDCambio)
        Me.TabPage23.Controls.Add(Me.TCOMFrame5)
        Me.TabPage23.Controls.Add(Me.TCOMFrame7)
        Me.TCOMFrame5.Controls.Add(Me.TCOMLabel2)
        Me.TCOMFrame5.Controls.Add(Me.TCOMDcProgetto)
        Me.TCOMFrame5.Controls.Add(Me.TCOMLabel22)
        Me.TCOMFrame5.Controls.Add(Me.TCOMDcSede)
        Me.TCOMFrame5.Controls.Add(Me.TCOMLabel10)
        Me.TCOMFrame5.Controls.Add(Me.TCOMDcSedeAmm)
        Me.TCOMFrame5.Controls.Add(Me.TCOMLabel4)
        Me.TCOMFrame5.Controls.Add(Me.TCOMDcValute1)
        Me.TCOMFrame5.Controls.Add(Me.TCOMLabel25)
        Me.TCOMFrame5.Controls.Add(Me.TCOMDCBanca1)
        Me.TCOMFrame5.Controls.Add(Me.TCOMLabel6)
        Me.TCOMFrame5.Controls.Add(Me.TCOMAmountInCurrency)
        Me.TCOMFrame5.Controls.Add(Me.TCOMLabel12)
        Me.TCOMFrame5.Controls.Add(Me.TCOMExchangeRate)
        Me.TCOMFrame5.Controls.Add(Me.TCOMLabel8)
        Me.TCOMFrame5.Controls.Add(Me.TCOMNetTransferred)
        Me.TCOMFrame5.Controls.Add(Me.TCOMLabel9)
        Me.TCOMFrame7.Controls.Add(Me.TCOMLabel16)
        Me.TCOMFrame7.Controls.Add(Me.TCOMDcProgetto1)
        Me.TCOMFrame7.Controls.Add(Me.TCOMLabel3)
        Me.TCOMFrame7.Controls.Add(Me.TCOMDcSede1)
        Me.TCOMFrame7.Controls.Add(Me.TCOMLabel11)
        Me.TCOMFrame7.Controls.Add(Me.TCOMDcSedeAmm1)
        Me.TCOMFrame7.Controls.Add(Me.TCOMLabel23)
        Me.TCOMFrame7.Controls.Add(Me.TCOMDcValute2)
        Me.TCOMFrame7.Controls.Add(Me.TCOMLabel14)
        Me.TCOMFrame7.Controls.Add(Me.TCOMDcBanca2)
        Me.TCOMFrame7.Controls.Add(Me.TCOMLabel20)
        Me.TCOMFrame7.Controls.Add(Me.TCOMGrossbirr)
        Me.TCOMFrame7.Controls.Add(Me.TCOMLabel18)
        Me.TCOMFrame7.Controls.Add(Me.TCOMBankcharges)
        Me.TCOMFrame7.Controls.Add(Me.TCOMLabel24)
        Me.TCOMFrame7.Controls.Add(Me.TCOMDcSpese)
        Me.TCOMFrame7.Controls.Add(Me.TCOMLabel17)
        Me.TCOMFrame7.Controls.Add(Me.TCOMReceived)
        Me.TCOMFrame7.Controls.Add(Me.TCOMLabel19)
        Me.TCOMFrame7.Controls.Add(Me.TCOMExcRate_C)
        Me.TabPage25.Controls.Add(Me.TLHQLabel21)
        Me.TabPage25.Controls.Add(Me.TLHQLabel1)
        Me.TabPage25.Controls.Add(Me.TLHQIddate)
        Me.TabPage25.Controls.Add(Me.TLHQLabel15)
        Me.TabPage25.Controls.Add(Me.TLHQIdDataBil)
        Me.TabPage25.Controls.Add(Me.TLHQLabel2)
        Me.TabPage25.Controls.Add(Me.TLHQDcProgetto)
        Me.TabPage25.Controls.Add(Me.TLHQLabel22)
        Me.TabPage25.Controls.Add(Me.TLHQDcSede)
        Me.TabPage25.Controls.Add(Me.TLHQLabel14)
        Me.TabPage25.Controls.Add(Me.TLHQDcSedeAmm)
        Me.TabPage25.Controls.Add(Me.TLHQLabel18)
        Me.TabPage25.Controls.Add(Me.TLHQDcValute)
        Me.TabPage25.Controls.Add(Me.TLHQLabel3)
        Me.TabPage25.Controls.Add(Me.TLHQDescription)
        Me.TabPage25.Controls.Add(Me.TLHQLabel11)
        Me.TabPage25.Controls.Add(Me.TLHQNrTr)
        Me.TabPage25.Controls.Add(Me.TLHQLabel13)
        Me.TabPage25.Controls.Add(Me.TLHQDCBanca1)
        Me.TabPage25.Controls.Add(Me.TLHQLabel20)
        Me.TabPage25.Controls.Add(Me.TLHQDcTransfer)
        Me.TabPage25.Controls.Add(Me.TLHQLabel4)
        Me.TabPage25.Controls.Add(Me.TLHQGrossbirr)
        Me.TabPage25.Controls.Add(Me.TLHQLabel19)
        Me.TabPage25.Controls.Add(Me.TLHQExchangeRate)
        Me.TabPage25.Controls.Add(Me.TLHQLabel7)
        Me.TabPage25.Controls.Add(Me.TLHQNetTransferred)
        Me.TabPage25.Controls.Add(Me.TLHQCheck3)
        Me.TabPage25.Controls.Add(Me.TLHQFrame4)
        Me.TabPage25.Controls.Add(Me.TLHQFrame5)
        Me.TLHQFrame4.Controls.Add(Me.TLHQLabel10)
        Me.TLHQFrame4.Controls.Add(Me.TLHQReceived)
        Me.TLHQFrame4.Controls.Add(Me.TLHQLabel8)
        Me.TLHQFrame5.Controls.Add(Me.TLHQLabel6)
        Me.TLHQFrame5.Controls.Add(Me.TLHQBankcharges)
        Me.TLHQFrame5.Controls.Add(Me.TLHQLabel12)
        Me.TLHQFrame5.Controls.Add(Me.TLHQDcSpese)
        Me.TabPage3.Controls.Add(Me.Label43)
        Me.TabPage3.Controls.Add(Me.Label42)
        Me.TabPage3.Controls.Add(Me.Label29)
        Me.TabPage3.Controls.Add(Me.Label38)
        Me.TabPage3.Controls.Add(Me.VDcSede)
        Me.TabPage3.Controls.Add(Me.Label31)
        Me.TabPage3.Controls.Add(Me.VDcSedeAmm)
        Me.TabPage3.Controls.Add(Me.Label30)
        Me.TabPage3.Controls.Add(Me.VDCValute)
        Me.TabPage3.Controls.Add(Me.Label39)
        Me.TabPage3.Controls.Add(Me.VDcProgetto)
        Me.TabPage3.Controls.Add(Me.Label37)
        Me.TabPage3.Controls.Add(Me.Label40)
        Me.TabPage3.Controls.Add(Me.ViewRB1)
        Me.TabPage3.Controls.Add(Me.ViewRB2)
        Me.TabPage3.Controls.Add(Me.ViewRB3)
        Me.TabPage3.Controls.Add(Me.ViewRB4)
        Me.TabPage3.Controls.Add(Me.ViewRB5)
        Me.TabPage3.Controls.Add(Me.ViewRB6)
        Me.TabPage3.Controls.Add(Me.ViewRB7)
        Me.TabPage3.Controls.Add(Me.ViewRB8)
        Me.TabPage3.Controls.Add(Me.ViewCommand5)
        Me.TabPage3.Controls.Add(Me.ViewCommand6)
        Me.TabPage3.Controls.Add(Me.Label24)
        Me.TabPage3.Controls.Add(Me.Label25)
        Me.TabPage3.Controls.Add(Me.Label26)
        Me.TabPage3.Controls.Add(Me.Label27)
        Me.TabPage3.Controls.Add(Me.Label28)
        Me.TabPage3.Controls.Add(Me.Label32)
        Me.TabPage3.Controls.Add(Me.Label33)
        Me.TabPage3.Controls.Add(Me.Label34)
        Me.TabPage3.Controls.Add(Me.Label35)
        Me.TabPage3.Controls.Add(Me.Label36)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(1200, 644)
        Me.Controls.Add(Me.TabControl2)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label41)
        Me.Controls.Add(Me.LastNrPn)
        Me.Controls.Add(Me.CheckT)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button25)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button6)
        Me.Name = "I_PD_Fondi"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Npw - Non Profit World"
        Me.TRFrame1.ResumeLayout(False)
        Me.TRFrame1.PerformLayout()
        Me.TONGFrame7.ResumeLayout(False)
        Me.TONGFrame7.PerformLayout()
        Me.TONGFrame5.ResumeLayout(False)
        Me.TONGFrame5.PerformLayout()
        Me.TLHQFrame5.ResumeLayout(False)
        Me.TLHQFrame5.PerformLayout()
        Me.TLHQFrame4.ResumeLayout(False)
        Me.TLHQFrame4.PerformLayout()
        Me.TCOMFrame7.ResumeLayout(False)
        Me.TCOMFrame7.PerformLayout()
        Me.TCOMFrame5.ResumeLayout(False)
        Me.TCOMFrame5.PerformLayout()
        Me.CNGCFrame7.ResumeLayout(False)
        Me.CNGCFrame7.PerformLayout()
        Me.CNGCFrame5.ResumeLayout(False)
        Me.CNGCFrame5.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage25.ResumeLayout(False)
        Me.TabPage25.PerformLayout()
        Me.TabPage23.ResumeLayout(False)
        Me.TabPage23.PerformLayout()
        Me.TabPage22.ResumeLayout(False)
        Me.TabPage22.PerformLayout()
        Me.TabPage21.ResumeLayout(False)
        Me.TabPage21.PerformLayout()
        Me.TabPage20.ResumeLayout(False)
        Me.TabPage20.PerformLayout()
        Me.TabPage19.ResumeLayout(False)
        Me.TabPage19.PerformLayout()
        Me.TabPage18.ResumeLayout(False)
        Me.TabPage18.PerformLayout()
        Me.TabPage17.ResumeLayout(False)
        Me.TabPage17.PerformLayout()
        Me.TabPage16.ResumeLayout(False)
        Me.TabPage16.PerformLayout()
        Me.TabPage15.ResumeLayout(False)
        Me.TabPage15.PerformLayout()
        Me.TabPage14.ResumeLayout(False)
        Me.TabPage14.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabControl2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
