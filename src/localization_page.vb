''' <summary>
''' Holds one page's texts as localization_text objects in a Collection keyed by text id, created on
''' the first AddText. AddText overwrites an existing entry instead of adding another, and Text
''' returns Nothing for an unknown id.
''' </summary>
Public Class localization_page
    Private mTextes As Collection = Nothing
    Private mId As String
    Private mDescription As String

    Public Property Id() As String
        Get
            Return mId
        End Get
        Set(ByVal value As String)
            mId = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return mDescription
        End Get
        Set(ByVal value As String)
            mDescription = value
        End Set
    End Property

    Public Sub AddText(ByVal textId As String, ByVal text As String)
        Dim isfound As Boolean = False
        Dim res As localization_text = Nothing

        If mTextes Is Nothing Then mTextes = New Collection

        ' res is declared outside the loop, so after Exit For it still points at the matching
        ' entry that is updated below.
        For Each res In Me.mTextes
            ' Matching ignores case here, and an attached debugger stops on every such repeat.
            If String.Equals(res.Id, textId, StringComparison.OrdinalIgnoreCase) Then
                If Debugger.IsAttached Then Debugger.Break()
                isfound = True
                Exit For
            End If
        Next

        If isfound Then
            res.Text = text
        Else
            Me.mTextes.Add(New localization_text With {.Id = textId, .Text = text}, textId)
        End If
    End Sub

    Public Function Text(ByVal textId) As String
        If Not mTextes Is Nothing Then
            For Each res As localization_text In mTextes
                If res.Id = textId Then
                    Return res.Text
                End If
            Next
        End If
        Return Nothing
    End Function
End Class
