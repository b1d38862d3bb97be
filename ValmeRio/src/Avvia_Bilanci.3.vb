' Declares designer-built buttons, labels and check boxes for the form, and copies the Check1
' check box into the shared VariabiliComuni.Escluso flag on each click, so the flag follows the
' box's state after every click.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "
    ''' <summary>
    ''' These controls are declared WithEvents so that methods with Handles clauses can receive
    ''' their events.
    ''' </summary>
    Public WithEvents Button4 As System.Windows.Forms.Button
    Public WithEvents Button5 As System.Windows.Forms.Button
    Public WithEvents Button6 As System.Windows.Forms.Button
    Public WithEvents Button7 As System.Windows.Forms.Button
    Public WithEvents Command41 As System.Windows.Forms.Button
    Public WithEvents Button8 As System.Windows.Forms.Button
    Public WithEvents Button3 As System.Windows.Forms.Button
    Public WithEvents Button9 As System.Windows.Forms.Button
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Public WithEvents Button10 As System.Windows.Forms.Button
    Public WithEvents Button11 As System.Windows.Forms.Button
    Public WithEvents CheckCD As System.Windows.Forms.CheckBox
    Public WithEvents Label13 As System.Windows.Forms.Label
#End Region

    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click

        ' Resetting to False first means both Unchecked and Indeterminate leave Escluso False, and
        ' only Checked sets it True.
        VariabiliComuni.Escluso = False
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            VariabiliComuni.Escluso = True
        End If

    End Sub

End Class
