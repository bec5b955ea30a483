''' <summary>
''' Holds a component and a Wrecked flag. Clone is shallow and shares Component, and Connection
''' needs Component to be set.
''' </summary>
Public Class user_module

    'Ìîäóëü

    Public Component As xr_component = Nothing 'xrcomponent

    ReadOnly Property Connection As String
        Get
            Return Component.Connection
        End Get
    End Property

    Public Wrecked As Boolean = False 'ïîâðåæäåí

    Public Shadows Function Clone() As user_module

        Return MemberwiseClone()
    End Function

End Class
