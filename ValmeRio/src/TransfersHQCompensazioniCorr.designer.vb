Friend Partial Class TransfersHQCompensazioniCorr
    Inherits System.Windows.Forms.Form

    Public WithEvents Label10 As Label
    Public WithEvents Label21 As Label
End Class
