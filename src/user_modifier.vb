''' <summary>
''' Plain record of one price modifier for an entity or faction, with a signed Single amount.
''' </summary>
Public Class user_modifier
    Public Entity As String
    Public Name As String
    Public Type As ModifierType
    Public Amount As Single
    Public Faction As String

    Public Enum ModifierType
        None = 0
        Discouint = 1
        Commission = 2
    End Enum
End Class
