' Declares the controls and form-level working fields of a Windows Forms form, plus its
' constructor and disposal. The constructor builds the controls, and Dispose releases the
' component container before handing cleanup to the base form.
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class ChiusuraPAtrimonialiaOng
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As ToolTip
    ''' <summary>
    ''' WithEvents lets event handlers attach to these controls through Handles clauses.
    ''' </summary>
    Public WithEvents ButCPO11 As Button
    Public WithEvents ButCPO12 As Button
    Public WithEvents ComboLingua As ComboBox
    Public WithEvents Check2CPO As CheckBox
    Public WithEvents ButCPO9 As Button
    Public WithEvents Command4 As Button
    Public WithEvents ButCPO2 As Button
    Public WithEvents ButCPO8 As Button
    Public WithEvents ButCPO10 As Button
    Public WithEvents ButCPO7 As Button
    Public WithEvents ButCPO6 As Button
    Public WithEvents ButCPO3 As Button
    Public WithEvents ButCPO4 As Button
    Public WithEvents BalanceCPO As TextBox
    Public WithEvents SaldoCPO As TextBox
    Public WithEvents TDareCPO As TextBox
    Public WithEvents TAvereCPO As TextBox
    Public WithEvents DescrizioneCPO As TextBox
    Public WithEvents DataReg As TextBox
    Public WithEvents DataFine As TextBox
    Public WithEvents Nr_RecordTCPO As TextBox
    ''' <summary>
    ''' Created by its initializer, so the DataTable already exists before the constructor body
    ''' runs.
    ''' </summary>
    Public WithEvents righe As New DataTable
    Public WithEvents ProgressBar1 As ProgressBar
    Public WithEvents DcProgettoL As ComboBox
    Public WithEvents DCSede As ComboBox
    Public WithEvents Label11 As Label
    Public WithEvents Label8 As Label
    Public WithEvents Label6 As Label
    Friend WithEvents DataGridCPO As DataGridView


#Region "Dichiarazione variabili"


    Dim valida As Boolean
    Dim Risposta As Boolean

    'Variabili da usare nel programma---------------------------------------------------------------------------
    Dim C_Progetto As Double
    Dim iii As Double
    Dim C_Sede As Double
    Dim PassiBarra As Double

    Dim PosizioneBarra As Decimal
    Dim Inizio As Integer
    Dim Fine As Integer
    Dim y As Integer
    Dim x As Integer
    Dim z As Integer
    Dim Euro As Double
    Dim importo As Double
    Dim DValuta As Double
    Dim SalvaValoreCPO As String

    Dim C_rigaCPO As Double
    Dim nr_recordCPO As Double
    Dim N_TransCPO1 As Double
    Dim N_TransCPO2 As Double
    Dim N_rigaCPO As Integer
    Dim NomeCellaCPO As String
    ''' <summary>
    ''' One SqlCommand instance is created with the form and kept as a field for its whole lifetime.
    ''' </summary>
    Dim CommandCPO As New SqlCommand
    Dim PosDgvCPO1 As Integer
    Dim PosStartCPO1 As Integer
    Dim StringaExportCPO1 As String
    Dim NomeTabellaCPO As String


    ''' <summary>
    ''' The ampersand in the text marks A as the label's mnemonic character.
    ''' </summary>
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")


#End Region

    ''' <summary>
    ''' The debugger steps over this constructor instead of stopping inside it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is true only for an explicit Dispose call; on the finalizer path the owned
        ' components are left alone.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Called whether or not Disposing is true, so the base form always completes its own
        ' cleanup.
        MyBase.Dispose(Disposing)
    End Sub

End Class
