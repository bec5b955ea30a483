''' <summary>
''' Four Long volume counters, one per cargo kind, without logic.
''' </summary>
Public Class user_CargoVolumes
    Public Container As Long
    Public Bulk As Long
    Public Liquid As Long
    Public EnergyFuel As Long
End Class
