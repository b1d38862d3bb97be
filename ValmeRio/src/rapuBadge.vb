''' <summary>
''' The badge report's supplier heading, which MovimentiFiltri_PdExtra clears whenever it shows its
''' filters. No file of the first commit declares it.
''' </summary>
Module rapuBadge
    Public RPtestfornitore As String
End Module
