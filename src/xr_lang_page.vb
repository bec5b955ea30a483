' Holds one language page: an id plus a Collection of texts, read either as a whole or by key with
' an empty-string fallback.
#Region " xr_lang_page "

Public Class xr_lang_page

#Region " Lokale Variablen "

  Private mId As String
  Private mText As New Collection

#End Region

#Region "Eigenschaften "
  Public Property Id() As String
    Get
      Return mId
    End Get
    Set(ByVal Value As String)
      mId = Value
    End Set
  End Property

  Public ReadOnly Property Text() As Collection
    Get
      Return mText
    End Get
  End Property

  Public ReadOnly Property Text(ByVal Key As String) As String
    Get
      ' If the key is missing, Item raises an error, execution resumes at the next line, and the
      ' empty string is returned instead.
      On Error Resume Next

      Return CType(mText.Item(Key), String)

      Return ""
    End Get
  End Property

#End Region

#Region " Methoden "

  Public Sub New()
    ' macht nix
  End Sub

#End Region

End Class

#End Region
