<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class I_Contratto
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed members, including the component container, are released only on an explicit
        ' dispose; a finalizer call (Disposing False) skips them.
        If Disposing Then
            ' The container can be Nothing when no component needed one, so it is checked before
            ' use.
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' The base form is disposed in both cases, after the container.
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared without WithEvents, so no Handles clause can bind to this tooltip's events.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets handler methods bind to this control's events through Handles clauses;
    ''' assigning a new control to the field moves those bindings to it.
    ''' </summary>
    Public WithEvents Contratto As System.Windows.Forms.TextBox
    Public WithEvents Data As System.Windows.Forms.TextBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents ContributoEf As System.Windows.Forms.TextBox
    Public WithEvents ContributoCP As System.Windows.Forms.TextBox
    Public WithEvents ContributoONG As System.Windows.Forms.TextBox
    Public WithEvents ContributoAL As System.Windows.Forms.TextBox
    Public WithEvents ContributoOngV As System.Windows.Forms.TextBox
    Public WithEvents Data4 As System.Windows.Forms.ComboBox
    Public WithEvents Data6 As System.Windows.Forms.ComboBox
    Public WithEvents Data9 As System.Windows.Forms.ComboBox
    Public WithEvents Data12 As System.Windows.Forms.ComboBox
    Public WithEvents Data13 As System.Windows.Forms.ComboBox
    Public WithEvents Data11 As System.Windows.Forms.ComboBox
    Public WithEvents Data7 As System.Windows.Forms.ComboBox
    Public WithEvents Data10 As System.Windows.Forms.ComboBox
    Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' These private fields hold no value until assigned: each Double starts at 0 and the String at
    ''' Nothing, so a read before assignment sees those defaults.
    ''' </summary>
    Dim C_Progetto As Double
    Dim C_Sede As Double
    Dim C_SedeAmm As Double
    Dim C_Valuta As Double
    Dim C_ContattoD As Double
    Dim C_ContattoP As Double
    Dim C_ContattoA As Double
    Dim C_descrizione As String
    Dim C_ContoDd As Double
    Dim C_ContoAd As Double
    Dim C_ContoDCp As Double
    Dim C_ContoACp As Double
    Dim C_ContoDA As Double
    Dim C_ContoAA As Double
    Dim C_ContoDOv As Double
    Dim C_ContoAOv As Double
    Dim C_ContoDO As Double
    Dim C_ContoAO As Double
End Class
