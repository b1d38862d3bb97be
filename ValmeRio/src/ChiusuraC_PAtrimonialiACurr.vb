' Declares the controls and the per-instance working state of a Windows Forms form, along with its
' constructor and disposal. The constructor calls InitializeComponent before returning, so the
' WithEvents control fields are only usable after construction finishes. The fields declared with
' As New (righe, Command01GV, ShowAllLabel) exist as soon as the form is created. Dispose releases
' the components container first and then always hands off to the base Form.
Imports System.ComponentModel ' BackgroundWorker
Imports System.Data.SqlClient ' per SQL
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ChiusuraC_PAtrimonialiACurr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Container that Dispose releases; it may stay Nothing, which is why Dispose checks it first.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Button10GV As System.Windows.Forms.Button
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents Button4GV As System.Windows.Forms.Button
    Public WithEvents Button2GV As System.Windows.Forms.Button
    Public WithEvents BalanceGV As System.Windows.Forms.TextBox
    Public WithEvents SaldoGV As System.Windows.Forms.TextBox
    Public WithEvents TDareGV As System.Windows.Forms.TextBox
    Public WithEvents TAvereGV As System.Windows.Forms.TextBox
    Public WithEvents DescrizioneGV As System.Windows.Forms.TextBox
    Public WithEvents DataTransazione As System.Windows.Forms.TextBox
    Public WithEvents DataFine As System.Windows.Forms.TextBox
    Public WithEvents Nr_RecordTGV As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Created with the form, so righe is never Nothing once the form exists; WithEvents lets
    ''' Handles clauses attach to its events.
    ''' </summary>
    Public WithEvents righe As New System.Data.DataTable
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents DcProgettoL As System.Windows.Forms.ComboBox
    Public WithEvents DCSede As System.Windows.Forms.ComboBox
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    ''' <summary>
    ''' Friend rather than Public like the other controls, so only code in the same assembly can
    ''' reach it.
    ''' </summary>
    Friend WithEvents DataGridGV As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Class-level Dim makes these Private fields, one copy per form instance, shared by every
    ''' method of the form.
    ''' </summary>
    Dim valida, Risposta As Boolean
    Dim C_Progetto, C_Riga, iii As Double
    Dim C_Sede, C_Conto As Double
    Dim SalvaValore As String
    Dim PassiBarra As Double
    Private PosizioneBarra As Decimal
    Dim Inizio, Fine As Integer
    Dim nr_record As Double
    Dim N_RigaGV As Integer
    Dim Euro As Double
    Dim importo As Double
    Dim DValuta As Double
    Dim N_TransGV1, N_TransGV2 As Double
    Dim PosDgv1GV, PosStart1GV As Integer
    Dim StringaExportDataGridGV As String
    ''' <summary>
    ''' Created once with the form rather than per call, so every method sees the same command
    ''' object.
    ''' </summary>
    Dim Command01GV As New System.Data.SqlClient.SqlCommand
    'cambio moneta
    Dim C_ValutaOr, C_ValutaDest, C_ValutaReport As Double
    Dim NomeTabellaGv As String
    Dim C_tassoOrGV, C_tassoDes As Double
    Dim y As Integer
    Dim x As Integer

    ''' <summary>
    ''' The &amp; before A marks A as the access key character in the label text.
    ''' </summary>
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' The debugger steps over this code instead of stopping in it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' True only for an explicit Dispose call, not finalization; managed components are
        ' released only then.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs whatever Disposing is, so the base Form always releases its own resources.
        MyBase.Dispose(Disposing)
    End Sub
End Class
