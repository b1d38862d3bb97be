' A Windows form whose constructor builds its controls through InitializeComponent; Dispose frees
' the designer's component container before the base form's own cleanup. The form also holds a
' private SQL command and a file-name string.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Avvio_utilities
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Components are released only on an explicit dispose; a false value skips them.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base form's cleanup runs whether or not Disposing is true.
        MyBase.Dispose(Disposing)
    End Sub
    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents Command7 As System.Windows.Forms.Button
    Public WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
#End Region

    ''' <summary>
    ''' This is a private field, created new with each form instance, with no connection or command
    ''' text set here.
    ''' </summary>
    Dim CommandD As New SqlClient.SqlCommand
    Dim NomeFile As String
End Class
