' A Windows Forms form with a constructor that runs InitializeComponent, a Dispose override that
' frees the components container, public button and tooltip fields, and two private Double fields.
Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Avvio_stampe
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Only explicit disposal (Disposing True) touches components; during finalization the
        ' container is left alone.
        If Disposing Then
            ' This guards against components never having been assigned.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Base disposal runs on both paths and comes last, after the container is released.
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets Handles clauses in the class bind to these buttons, and assigning a new
    ''' button to a field moves those handlers to it.
    ''' </summary>
    Public WithEvents Command82 As System.Windows.Forms.Button
    Public WithEvents Command12 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Command43 As System.Windows.Forms.Button
    Public WithEvents Command42 As System.Windows.Forms.Button
    Public WithEvents Command10 As System.Windows.Forms.Button
    Public WithEvents Command17 As System.Windows.Forms.Button
    Public WithEvents Command22 As System.Windows.Forms.Button
    Public WithEvents Command21 As System.Windows.Forms.Button
    Public WithEvents Command20 As System.Windows.Forms.Button
#End Region

    ''' <summary>
    ''' At class level Dim makes both fields Private to each form instance, and as Doubles they
    ''' start at 0.
    ''' </summary>
    Dim PP, P As Double

End Class
