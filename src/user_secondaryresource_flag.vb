''' <summary>
''' Holds an id and a used flag behind plain properties with no checks, plus a public Initialized
''' field; these start as an empty string, false and false.
''' </summary>
Public Class user_secondaryresource_flag

    Private mId As String = ""
    Public Property Id() As String
        Get
            Return mId
        End Get
        Set(ByVal value As String)
            mId = value
        End Set
    End Property

    Private mUsed As Boolean = False
    Public Property Used() As Boolean
        Get
            Return mUsed
        End Get
        Set(ByVal value As Boolean)
            mUsed = value
        End Set
    End Property

    Public Initialized As Boolean = False
End Class
