''' <summary>
''' Records one rectangle-drawing call: the outline pen, the bounds and the fill brush.
''' </summary>
Public Class print_drawrectangle
    Public Pen As System.Drawing.Pen
    Public Rectangle As System.Drawing.Rectangle
    Public Brush As System.Drawing.Brush
End Class
