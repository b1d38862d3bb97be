Partial Class Avvio_budget
    Inherits System.Windows.Forms.Form

    Public WithEvents ProgressBar2 As ProgressBar
    Public WithEvents Label25 As Label
End Class
