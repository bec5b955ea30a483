''' <summary>
''' Holds a name, a method string and a collection of ships.
''' </summary>
Public Class xr_buildmodule_ships
    Public Name As String = ""
    Public Method As String = ""
    Public Ships As Collection = Nothing
End Class
