' Stand-in for Windows' management service (WMI), which can't be had here. The printer form's
' GetObject("winmgmts://...") binds to this module instead of Visual Basic's Interaction.GetObject;
' InstancesOf("win32_Printer") lists the installed printers, each with its status as the print
' host (CUPS, through lpstat) reports it, in Win32_Printer's PrinterStatus values.
Public Module WmiStandIn
    Public Function GetObject(ByVal PathName As String) As Object
        If Not PathName.StartsWith("winmgmts:", StringComparison.OrdinalIgnoreCase) Then Return Interaction.GetObject(PathName)
        Return New WmiService
    End Function

    Public Class WmiService
        Public Function InstancesOf(ByVal ClassName As String) As Collection
            Dim printers As New Collection
            For Each name As String In Printing.PrinterSettings.InstalledPrinters
                printers.Add(New Win32Printer With {.Name = name, .PrinterStatus = StatusOf(name)})
            Next
            Return printers
        End Function

        ' 3 idle, 4 printing, 7 offline, 2 unknown.
        Private Shared Function StatusOf(ByVal name As String) As Integer
            Try
                Dim info As New ProcessStartInfo("lpstat", "-p " & name) With {.UseShellExecute = False, .RedirectStandardOutput = True}
                info.EnvironmentVariables("LC_ALL") = "C"   ' lpstat words its states in the user's language
                Dim lpstat As Process = Process.Start(info)
                Dim state As String = lpstat.StandardOutput.ReadToEnd()
                lpstat.WaitForExit()
                If state.Contains("disabled") Then Return 7
                If state.Contains("now printing") Then Return 4
                If state.Contains("is idle") Then Return 3
            Catch ex As ComponentModel.Win32Exception
            End Try
            Return 2
        End Function
    End Class

    Public Class Win32Printer
        Public Property Name As String
        Public Property PrinterStatus As Integer
    End Class
End Module
