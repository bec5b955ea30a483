''' <summary>
''' Groups the printer, the page manager and the per-section print options. The constructor turns on
''' complex printing and links the page manager back here, so NewPage can read the printer.
''' </summary>
Public Class print_setting

    Public Printer As New print_printer()
    Public PageManager As print_manager

    Public Print_Complex As Boolean
    Public Print_Station As Boolean
    Public Print_Component As Boolean

    Public Print_ComplexSettings As New print_complex
    Public Print_StationSettings As New print_Station

    Public Sub New()
        Print_Complex = True
        PageManager = New print_manager()
        PageManager.Parent = Me
    End Sub
End Class
