' Holds the designer-side declarations of a Windows Forms window. The constructor builds the
' controls through InitializeComponent, and Dispose releases the component container before the
' base form cleans up. The fields keep the form's controls, plus form-level working values shared
' across its methods. Controls declared WithEvents can bind handlers with Handles clauses.
Imports VB = Microsoft.VisualBasic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ReportProgetti
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call, when Disposing is
        ' True, not on the finalizer path.
        If Disposing Then
            ' The check avoids calling Dispose on a container that is Nothing.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths, so the form's own resources are always released.
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Command30 As Button
    Public WithEvents Command15 As Button
    Public WithEvents Command21 As Button
    Public WithEvents Command22 As Button
    Public WithEvents Command37 As Button
    Public WithEvents Command23 As Button
    Public WithEvents Command11 As Button
    Public WithEvents Command25 As Button
    Public WithEvents Colonne As TextBox
    Public WithEvents Revisions As TextBox
    Public WithEvents Command5 As Button
    Public WithEvents Command4 As Button
    Public WithEvents Command6 As Button
    Public WithEvents Command16 As Button
    Public WithEvents Command7 As Button
    Public WithEvents Command1 As Button
    Public WithEvents Command3 As Button
    Public WithEvents Command8 As Button
    Public WithEvents Command9 As Button
    Public WithEvents MeseAnnoFiscale As TextBox
    Public WithEvents Datainiziotrans As TextBox
    Public WithEvents DataProroga As TextBox
    Public WithEvents Inizio As TextBox
    Public WithEvents DataCombo3 As ComboBox
    Public WithEvents DcProgettoL As ComboBox

    ''' <summary>
    ''' These fields keep their values between calls for the life of each form instance.
    ''' </summary>
    Dim Id_periodo As Integer
    Dim C_Sede As Double
    Dim rrcd1_RecordCount As Integer
    Dim DataInizio As Date
    Dim DataFine As Date
    Dim Stringa As String
    ''' <summary>
    ''' Holds 21 strings, indexes 0 through 20.
    ''' </summary>
    Dim DateArray1(0 To 20) As String
    Dim DataComodo As Date
    Dim valida As Boolean
    Dim C_Progetto As Double
    Dim N_Interim As Integer
    Dim StringaNome As String
    Dim Esiste As Boolean
End Class
