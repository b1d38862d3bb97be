''' <summary>
''' Empty DataGridViewColumn subclass whose only addition is a toolbox icon taken from an embedded
''' bitmap.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(DataGridViewCheckBoxColumn), "DataGridViewCheckBoxColumn.bmp")> Public Class DataGridViewCheckBoxColumn
    Inherits DataGridViewColumn

    Public Sub New()

    End Sub
End Class
