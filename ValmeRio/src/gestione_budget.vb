' Declares the budget management window as a Windows Forms form, whose constructor builds its
' controls through InitializeComponent, whose Dispose releases the component container, and whose
' class-level fields hold the SQL commands, table and counters its methods share.
Imports System.Management
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Runtime
Imports System.Data.SqlClient
Imports System.Windows

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Friend Partial Class Gestione_budget
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Components are released only on explicit disposal; during finalization only the base
        ' call runs.
        If Disposing Then
            ' The container stays Nothing when no container-owned components exist, so this check
            ' avoids a null reference.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call always runs, so the form's own resources are released on both paths.
        MyBase.Dispose(Disposing)
    End Sub

    'Richiesto da Progettazione Windows Form.
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents s_budgetapprovedValuta As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Created with the instance, so Elenco is an empty table rather than Nothing.
    ''' </summary>
    Public WithEvents Elenco As System.Data.DataTable = New System.Data.DataTable()
#End Region

    Dim Passo_attuale As Double
    Dim Passi As Double
    Dim iii As Double
    ''' <summary>
    ''' Each form instance gets its own commands, with no connection or text set here.
    ''' </summary>
    Dim Command As New System.Data.SqlClient.SqlCommand
    Dim Comtab2 As New System.Data.SqlClient.SqlCommand
    Dim StringaExportDataGrid1 As String
    Dim StringaExportDataGrid2 As String
    Dim PosStart1 As Double
    Dim PosDgv1 As Double
    ''' <summary>
    ''' VB bounds are inclusive, so DateArray(13) holds fourteen dates, indices 0 to 13.
    ''' </summary>
    Dim DateArray(13) As Date
    Dim Colonne_Renamed As Integer
    Dim C_Conto As Integer
    Dim Durata As Decimal
    Dim DurataMassima As Decimal
    Dim LastPeriod As Integer
    Dim SommaColonne As Double
    Dim CalcoloPeriodo As Decimal
    Dim C_Valuta As Integer
    Dim ImportoConVirgola As String
    Dim C_Progetto As Double
    Private WithEvents ShowAllLabel As System.Windows.Forms.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel("Show &All")

End Class
