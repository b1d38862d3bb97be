' Holds module-level state for this partial module. As module fields, the values last for the
' whole application run and keep whatever a previous call left in them.
Partial Module Per_Excel_Conti
    Private RigaInizioSConto As Integer
    Private RigaInizioProgetto As Integer
    Private rigaInizioValuta As Integer
    Private rigaInizioSede As Integer
    ''' <summary>
    ''' Declared with upper bound 500, so each of these two arrays has 501 entries, indexes 0 to
    ''' 500. Any index above 500 throws IndexOutOfRangeException.
    ''' </summary>
    Private ArrayRigheTotaliMastri(500) As Integer
    Private ArrayRigheTotaliConti(500) As Integer
    ''' <summary>
    ''' No size is given, so this array is Nothing until a ReDim or an assignment sets it, and
    ''' indexing it before then fails.
    ''' </summary>
    Private ArrayRigheTotaloni() As Integer

    Private memoria_SConto As String
    Private memoria_SSConto As String
    Private MemoriaSedeAmm As Integer
    Private z2 As Short
    Private z3 As Short
    Private Colonna As Integer
    ''' <summary>
    ''' Being Private, these Double amounts start at 0 and can be changed only by code of this
    ''' module.
    ''' </summary>
    Private RipMastroDv As Double
    Private RipMastroAv As Double
    Private RipMastroDB As Double
    Private RipMastroAB As Double
    Private RipMastroD As Double
    Private RipMastroA As Double
    Private RipSConto As Double
    Private RipSContoB As Double
    Private RipSContoDv As Double
    Private RipSContoAv As Double
    Private RipSContoDB As Double
    Private RipSContoAB As Double
    Private RipSContoD As Double
    Private RipSContoA As Double
    Private RipSContoV As Double
    Private ParSContoDv As Double
    Private ParSContoAv As Double
    Private ParSContoDB As Double
    Private ParSContoAB As Double
    Private ParSContoD As Double
    Private ParSContoA As Double
    Private ParSContoV As Double
    Private RipContoD As Double
    Private RipContoA As Double
    Private RipConto As Double
    Private RipContoDv As Double
    Private RipContoAv As Double
    Private RipContoDB As Double
    Private RipContoAB As Double
    Private RipContoV As Double
    Private RipContoB As Double
    Private SuperTotale As Double
    Private SuperTotaleB As Double
    Private Segue As Double
    Private Ffflag As Double
    Private Stringa5 As String
    Private Stringa6 As String
    Private IdCassa As Double
    Private IdBanca As Double
    Private IdTerzi As Double
    Private IdTerzi1 As Double
    Private IdDonor As Integer
    Private idTransf As Double
    Private idTransf1 As Double
    Private C_Stato As Integer
End Module
