' Designer-generated partial form: the constructor builds its controls through
' InitializeComponent, and the Dispose override releases the shared components container before
' letting the base Form finish disposal.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class CespitiInserimento
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Private C_Stato As Double
    Private C_Progetto As Double
    Private C_Contatto As Double
    Private C_ContoContatto As Double
    Private C_SedeAmm As Double
    Private C_ContoFondo As Double
    Private C_Conto As Double
    Private C_sedeComp As Double
    Private C_ContoQuota As Double
    Private C_Valuta As Double
    Private C_Conservazione As Double
    Private C_Procedura As Double
    Private iii As Double

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only when Disposing is True, meaning an explicit Dispose
        ' call rather than finalization.
        If Disposing Then
            ' Components may still be Nothing, so the check avoids a NullReferenceException.
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' The base Form is disposed whether or not Disposing is True.
        MyBase.Dispose(Disposing)
    End Sub
End Class
