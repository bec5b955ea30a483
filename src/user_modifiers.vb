''' <summary>
''' Keeps discount or commission modifiers in insertion order and returns the first one tied to a
''' given entity or faction.
''' </summary>
Public Class user_modifiers
    Private mModifiers As Collection

    Public Sub Clear()
        If mModifiers Is Nothing Then
            mModifiers = New Collection
        Else
            mModifiers.Clear()
        End If
    End Sub

    Public Sub Add(ByVal entity As String, ByVal name As String, ByVal type As user_modifier.ModifierType, ByVal amount As Single, ByVal faction As String)
        ' Clear doubles as lazy creation while the collection is still Nothing.
        If mModifiers Is Nothing Then Me.Clear()
        mModifiers.Add(New user_modifier With {.Entity = entity, .Name = name, .Type = type, .Amount = amount, .Faction = faction})
    End Sub

    Public Function GetModifier(ByVal entityORfaction As String) As user_modifier
        ' An empty or Nothing argument returns Nothing, so blank Entity or Faction fields are
        ' never matched.
        If entityORfaction = "" Then Return Nothing

        If mModifiers Is Nothing Then Return Nothing


        For Each modifier As user_modifier In mModifiers
            ' Either field may match, and when several modifiers match, the one added first wins.
            If modifier.Entity = entityORfaction Or modifier.Faction = entityORfaction Then
                Return modifier
            End If
        Next

        Return Nothing
    End Function

    Public Sub New()
        mModifiers = New Collection
    End Sub
End Class
