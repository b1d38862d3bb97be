' Designer-managed half of a partial Windows Forms class: it declares the form's public controls,
' a data table, an ADO recordset, a SQL command and many numeric and string working fields. The
' constructor builds the controls, and Dispose releases the component container before handing off
' to the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class M_Ripartisci
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As ToolTip
    ''' <summary>
    ''' WithEvents on these public fields lets Handles clauses bind their events, and assigning a
    ''' new control to a field moves those handlers to it.
    ''' </summary>
    Public WithEvents Option12 As RadioButton
    Public WithEvents Option11 As RadioButton
    Public WithEvents Option10 As RadioButton
    Public WithEvents Perc As TextBox
    Public WithEvents DescrMovimento As TextBox
    Public WithEvents S_budget As TextBox
    Public WithEvents Saldo1 As TextBox
    Public WithEvents Data_report As TextBox
    Public WithEvents Importo As TextBox
    Public WithEvents DataCombo2 As ComboBox
    ''' <summary>
    ''' Created with the form instance, so this table exists before InitializeComponent runs.
    ''' </summary>
    Public WithEvents Elenco_tmp As New DataTable

    ''' <summary>
    ''' Both data objects are built once per form and shared by every method of the instance.
    ''' </summary>
    Dim rcd As New ADODB.Recordset
    Dim Command01 As New SqlClient.SqlCommand

    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim StringaExportDataGrid1 As String

    Dim RappRip As Double
    Dim N_Storno As Double
    Dim C_SedeAmm As Double
    Dim C_sedeAmmOrigine As Double

    Dim ImportoDaRipartire As Double
    Dim Stringa_sql As String
    Dim N_riga As Double
    Dim AmountOrigine As Decimal
    Dim C_Sede As Double
    Dim C_SedeC As Double
    Dim C_IdGruppo As Double
    Dim IsBustaPaga As Boolean = False
    Dim C_Conto As Double
    Dim C_Contatto As Double
    Dim C_val As Double = 0
    Dim C_progettorendicontoOrigine As Double
    Dim C_Valuta As Double
    Dim C_Progetto As Double
    Dim C_ProgettoRendiconto As Double
    Dim C_SedeCompetenzaOrigine As Double
    Dim C_contattoOrigine As Double
    Dim C_ValutaOrigine As Double
    Dim C_IdGruppoTransitorio As Double
    Dim C_contoTransitorio As Double
    Dim C_progettoOrigine As Double
    Dim iii As Double
    Dim C_descrizione As String
    Dim Passi As Double
    Dim C_Donor As Double

    Dim NregI As Double 'numero registrazione riga
    Dim NRegF As Double 'numero registrazione riga

    Dim Absolute_Positione As Decimal

    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call, not when the finalizer
        ' runs.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths so the form's own resources are always freed.
        MyBase.Dispose(Disposing)
    End Sub

End Class
