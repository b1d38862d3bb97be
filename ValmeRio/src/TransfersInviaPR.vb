' Declares a designer-built Windows Forms dialog: the constructor lays out its controls through
' InitializeComponent, and Dispose releases the designer's component container before handing off
' to the base form. Public WithEvents fields expose the controls, while private fields hold the
' form's flags, strings, Decimal amounts and Double values.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class TransfersInviaPR
    Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Only an explicit dispose (Disposing True) touches the container; on the finalizer path
        ' managed objects are left alone, and components can be Nothing when no component was
        ' registered.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Runs in both paths, so the base form always releases its own resources after the
        ' container.
        MyBase.Dispose(Disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared without WithEvents, so no Handles clause can bind to its events, unlike the
    ''' controls below.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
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
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
#End Region

    Dim Inserimento As Boolean
    ''' <summary>
    ''' Both names take the trailing As String in this single Dim.
    ''' </summary>
    Dim CassaLoco, Cassa As String
    Dim Banca, BancaLoco As String
    ''' <summary>
    ''' Decimal keeps base-ten amounts exact, whereas the Double fields below are binary floating
    ''' point and can't represent every decimal fraction.
    ''' </summary>
    Dim C_Transferred As Decimal
    Dim C_received As Decimal
    Dim C_bank As Decimal
    Dim C_progetto_C As Double
    ''' <summary>
    ''' In VB.NET every name in this list without its own As clause takes the final As Double, so
    ''' all seven are Double.
    ''' </summary>
    Dim Id_Conto_C, C_progetto_Crendiconto_C, C_SedeC, C_ContoBanca_C, C_ContoSpese_C, CC_Cassaloco_C, CC_Bancaloco_C As Double
    Dim xRate_C As Decimal
    Dim C_Valuta_1_C, C_Valuta_2_C, C_SedeAmm As Double
    Dim valida As Boolean
    Dim Val_Data As String
    Dim ValoreBanca As Decimal
    ''' <summary>
    ''' All three names are Double through the shared trailing type.
    ''' </summary>
    Dim C_contatto, C_SedeOrigine, C_SedeDestino As Double

End Class
