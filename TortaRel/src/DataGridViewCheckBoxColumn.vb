''' <summary>
''' Contiene un oggetto DataGridViewCheckBoxColumn definito
''' </summary>
<Global.System.Drawing.ToolboxBitmap(GetType(DataGridViewCheckBoxColumn), "DataGridViewCheckBoxColumn.bmp")> _
Public Class DataGridViewCheckBoxColumn
    Inherits DataGridViewColumn

    ''' <summary>
    ''' Costruttore
    ''' </summary>
    Public Sub New()
    End Sub

End Class
