''' <summary>
''' Mutable three-dimensional point whose X, Y and Z start at zero.
''' </summary>
Public Class xr_universe_position
    Public X As Double
    Public Y As Double
    Public Z As Double

    Public Sub New()

    End Sub
End Class
