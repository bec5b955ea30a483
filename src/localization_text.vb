''' <summary>
''' Holds one translated text under its id; localization_page stores these keyed by that id and
''' returns Text on lookup.
''' </summary>
Public Class localization_text
    Private mId As String
    Private mText As String

    Public Property Id() As String
        Get
            Return mId
        End Get
        Set(ByVal value As String)
            mId = value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal value As String)
            mText = value
        End Set
    End Property
End Class
