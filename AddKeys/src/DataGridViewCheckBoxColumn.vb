''' <summary>
''' Empty DataGridView column subclass with a toolbox bitmap and parameterless constructor.
''' </summary>
<ToolboxBitmap(GetType(DataGridViewCheckBoxColumn), "DataGridViewCheckBoxColumn.bmp")> Public Class DataGridViewCheckBoxColumn
    Inherits DataGridViewColumn
    Public Sub New()
    End Sub
End Class
