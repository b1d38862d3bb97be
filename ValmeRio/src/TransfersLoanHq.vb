' Partial Windows Forms class that declares the controls of a transfer form and private working
' fields for its state. The constructor calls InitializeComponent before anything else. Dispose
' releases the designer's component container only when called with Disposing true, and in every
' case passes control on to the base Form.
Imports System.Data.OleDb
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class TransfersLoanHq
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is False on the finalizer path, where other managed objects may already be
        ' finalized and must not be touched.
        If Disposing Then
            ' components stays Nothing when no designer component needed a container, so this
            ' check avoids a NullReferenceException.
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' Runs in both paths so the Form still releases its own window handle and child controls.
        MyBase.Dispose(Disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared without WithEvents, unlike the controls below, so no Handles clause can bind to its
    ''' events.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to this control's events, and being Public lets code
    ''' outside the form reach it directly.
    ''' </summary>
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Numerotransazione As System.Windows.Forms.TextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Check3 As System.Windows.Forms.CheckBox
    Public WithEvents V_sede As System.Windows.Forms.TextBox
    Public WithEvents v_progetto As System.Windows.Forms.TextBox
    Public WithEvents v_Valuta As System.Windows.Forms.TextBox
    Public WithEvents Description As System.Windows.Forms.TextBox
    Public WithEvents DCBanca1 As System.Windows.Forms.ComboBox
    Public WithEvents DcSpese As System.Windows.Forms.ComboBox
    Public WithEvents DcTransfer As System.Windows.Forms.ComboBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents Iddate As System.Windows.Forms.TextBox
    Public WithEvents IdDataBilancio As System.Windows.Forms.TextBox
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Frame2 As System.Windows.Forms.GroupBox

    Dim Inserimento As Boolean
    Dim CassaLoco As String
    Dim Cassa As String
    Dim Banca As String
    Dim BancaLoco As String
    ''' <summary>
    ''' Decimal keeps amounts exact in base 10, while the Double fields below are binary, where
    ''' whole numbers compare exactly only up to 2^53.
    ''' </summary>
    Dim C_Transferred As Decimal
    Dim C_received As Decimal
    Dim C_bank As Decimal
    Dim C_progetto_C As Double
    Dim Id_Conto_C As Double
    Dim C_progetto_Crendiconto_C As Double
    Dim C_SedeC As Double
    Dim C_ContoBanca_C As Double
    Dim C_ContoSpese_C As Double
    Dim CC_Cassaloco_C As Double
    Dim CC_Bancaloco_C As Double
    Dim xRate_C As Decimal
    Dim C_Valuta_1_C As Double
    Dim C_Valuta_2_C As Double
    Dim C_SedeAmm As Double
    Dim valida As Boolean
    Dim Val_Data As String
    Dim C_Contatto As Double
    Dim ValoreBanca As Decimal
    Dim C_SedeOrigine As Double
    Dim C_SedeDestino As Double

    ''' <summary>
    ''' The debugger steps over this constructor by default.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
