Partial Class TransfersHQCambiaValutaIECorr
    Inherits System.Windows.Forms.Form

    Public WithEvents Label21 As System.Windows.Forms.Label
End Class
