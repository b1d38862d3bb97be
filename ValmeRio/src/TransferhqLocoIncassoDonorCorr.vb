<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class TransferhqLocoIncassoDonorCorr
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Required by the Windows Form Designer
#End Region 
	''' <summary>
	''' These Double fields are per-instance state shared between the form's event handlers; each
	''' open window keeps its own values.
	''' </summary>
	Dim C_Progetto As Double 'VARIABILI PER PASSAGGIO ID_PROGETTO
	Dim Id_conto As Double
	Dim C_ProgettoRendiconto As Double
	Dim C_sede_1 As Double
	Dim C_SedeCompetenza As Double
	Dim Cassa As Double
	Dim Banca As Double
	Dim CassaLoco As Double
	Dim BancaLoco As Double
	Dim C_ContoTransfers As Double
	Dim C_ContoInvio As Double
	Dim C_Contatto As Double
	Dim C_contobanca As Double
	Dim C_Valuta_2 As Double
	Dim valida As Boolean
	Dim Val_Data As String
	''' <summary>
	''' Decimal holds the rate exactly in base ten, so amounts multiplied by it avoid the binary
	''' rounding a Double would add.
	''' </summary>
	Dim xRate As Decimal
	Dim C_SedeAmm As Double
	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Managed components are released only on an explicit Dispose call, never from the
		' finalizer path.
		If Disposing Then
			' components stays Nothing when no designer component needed a container, so this
			' check prevents a NullReferenceException.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base call must run in both cases so the window handle and child controls are
		' released.
		MyBase.Dispose(Disposing)
	End Sub
End Class
