''' <summary>
''' Holds the chosen printer's name, paper name and size, printable area, orientation and colour
''' mode.
''' </summary>
Public Class print_printer

    Public PrinterName As String = ""
    Public ColorPrint As Boolean = True
    Public PageName As String = ""
    Public PageSize As New System.Drawing.SizeF()
    Public PrintableArea As New System.Drawing.RectangleF()
    Public Landscape As Boolean = False

End Class
