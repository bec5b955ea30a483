''' <summary>
''' Records one text-drawing call, with its font, brush, layout rectangle and format.
''' </summary>
Public Class print_drawstring
    Public Text As String
    Public Font As System.Drawing.Font
    Public Brush As System.Drawing.Brush
    Public Rectangle As System.Drawing.RectangleF
    Public Format As System.Drawing.StringFormat
End Class
