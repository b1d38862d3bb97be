<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Gestionebustepagadipendenti_14
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim StringaExportDataGrid1 As String
    Dim C_Contatto As Double
    Dim C_Conto As Integer
    Dim c_conto1 As Integer
    Dim Cd_conto As Double
    Dim C_spese As Integer
    Dim C_Valuta As Integer
    Dim TipoAnagrafica As Double
    Dim C_ProgettoRendiconto As Double
    Dim C_ProgettoRendicontoOld As Double
    Dim TitoloOld As String
    Dim C_SedeAmm As Double
    Dim Cd_descrizione As String
    Dim TipoCollaboratore As Double
    Dim Id_busta_dettaglio As Double
    Dim Stringa As String
    Dim ImportoConVirgola As String
    Dim Errore_Dati As Boolean
    Dim collaboratore As String
    Dim Descrizione_Busta As String
    Dim C_Donor As Double
    Dim ArrContoIrpef0 As Double
    Dim ArrContoIrpef1 As Double
    Dim ArrContoIrpef2 As Double
    Dim ArrContoIrpef3 As Double
    Dim ArrContoIrpef4 As Double
    Dim ArrContoIrpef5 As Double
    Dim ArrContoIrpef6 As Double
    Dim ArrContoIrpef7 As Double
End Class
