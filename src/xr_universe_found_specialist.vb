''' <summary>
''' Wraps an info id. Name looks the id up through xr.AddInfo, falls back to an empty string if that
''' throws, localizes the result with xr.Get_Lang, and cuts everything from the first "(" onward.
''' </summary>
Public Class xr_universe_found_specialist
    Public Id As String = ""

    Public ReadOnly Property Name() As String
        Get
            Dim tmp As String = ""

            Try
                tmp = xr.AddInfo(Id).Name
            Catch ex As Exception
                tmp = ""
            End Try

            If Len(tmp) Then tmp = xr.Get_Lang(tmp)

            Dim premainder As Integer = InStr(tmp, "(")
            If premainder > 0 Then tmp = Left(tmp, premainder - 1)

            Return tmp
        End Get
    End Property
End Class
