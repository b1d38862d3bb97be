Partial Class Avvio_stampe
    Inherits System.Windows.Forms.Form

    Public WithEvents Command55 As System.Windows.Forms.Button
    Public WithEvents Command54 As System.Windows.Forms.Button
    Public WithEvents Command53 As System.Windows.Forms.Button
    Public WithEvents Command51 As System.Windows.Forms.Button
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Public WithEvents Command27 As System.Windows.Forms.Button
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents Label21 As System.Windows.Forms.Label

End Class
