''' <summary>
''' Records one line-drawing call, with its pen and endpoints, for later replay.
''' </summary>
Public Class print_drawline
    Public Pen As System.Drawing.Pen
    Public X1 As Single
    Public Y1 As Single
    Public X2 As Single
    Public Y2 As Single
End Class
