''' <summary>
''' Holds the loaded galaxy untouched and works on a separate copy, so edits can be discarded
''' with Restore.
''' </summary>
Public Class user_universe
    ''' <summary>
    ''' Галактика-источник
    ''' </summary>
    Private mSourceGalaxy As xr_universe_galaxy = Nothing

    ''' <summary>
    ''' Текущая галактика (измененная)
    ''' </summary>
    Private mGalaxy As xr_universe_galaxy = Nothing

    Private mHasChanged As Boolean = False
    Private mName As String = Nothing
    Private mFilePath As String

    ''' <summary>
    ''' Событие о том, что галактика была изменена.
    ''' </summary>
    ''' <param name="universe">Вселенная</param>
    Public Event Changed(ByVal universe As user_universe)

    ''' <summary>
    ''' Возвращает или устанавливает значение, которое указывает, были ли внесены какие-нибудь изменения.
    ''' </summary>
    Public Property HasChanged() As Boolean
        Get
            Return mHasChanged
        End Get

        Set(ByVal value As Boolean)
            ' Changed fires only when the flag actually flips. Setting True repeatedly raises
            ' it once.
            If mHasChanged = value Then Exit Property

            mHasChanged = value
            RaiseEvent Changed(Me)
        End Set
    End Property

    ''' <summary>
    ''' Возвращает или устанавливает название вселенной.
    ''' </summary>
    Public Property Name() As String
        Get
            ' For example, "Alpha" reads as "Alpha*" while there are unsaved changes. Use
            ' ClearName for the raw value.
            If mHasChanged = True Then
                Return mName & "*"
            Else
                Return mName
            End If
        End Get

        Set(ByVal value As String)
            ' Renaming does not set HasChanged or raise Changed.
            If mName <> value Then
                mName = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Возвращает чистое название вселенной.
    ''' </summary>
    Public ReadOnly Property ClearName() As String
        Get
            Return mName
        End Get
    End Property

    Public ReadOnly Property Galaxy() As xr_universe_galaxy
        Get
            Return mGalaxy
        End Get
    End Property

    Public Sub Restore()
        'Чистим 
        mGalaxy = Nothing
        ' Copies the source again, so the source is never edited and Restore can be repeated.
        ' It leaves HasChanged unchanged and raises no event.
        mGalaxy = user.Copy_Galaxy(mSourceGalaxy)
    End Sub

    Public Sub New(ByVal sourceGalaxy As xr_universe_galaxy)
        mSourceGalaxy = sourceGalaxy

        mGalaxy = user.Copy_Galaxy(sourceGalaxy)
        ' Sets the field directly, so no Changed event fires during construction.
        mHasChanged = False
    End Sub

    ''' <summary>
    ''' Файл, из которого был загружен этот мир
    ''' </summary>
    Public Property FilePath() As String
        Get
            Return mFilePath
        End Get

        Set(ByVal value As String)
            mFilePath = value
            ' A non-empty path marks the universe as saved. An empty or Nothing path leaves
            ' the flag as it is.
            If Len(mFilePath) <> 0 Then
                HasChanged = False
            End If
        End Set
    End Property
End Class
