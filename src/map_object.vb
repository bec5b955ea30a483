''' <summary>
''' Holds a screen rectangle, a name and any attached object.
''' </summary>
Public Class map_object

    Public CursorRect As System.Drawing.Rectangle
    Public Tag As Object
    Public Name As String

End Class
