''' <summary>
''' Wraps a localization file name and derives a numeric language id and a display name from it.
''' </summary>
Public Class localization_file
    Private mFile As String = ""

    Public Property File() As String
        Get
            Return mFile
        End Get
        Set(ByVal value As String)
            mFile = value
        End Set
    End Property

    Public ReadOnly Property Id() As Integer
        Get
            If Len(mFile) = 0 Then Return 0
            ' For "lang-L49.xml" the positions are 5 and 9, so Mid from 7 for 2 characters gives
            ' 49, shown by Name as German.
            Dim pos1 As Integer = InStrRev(mFile, "-L")
            Dim pos2 As Integer = InStrRev(mFile, ".xml")

            ' "-L" must come after the first character, with at least one character before ".xml";
            ' otherwise the id is 0. CInt throws if that part is not numeric.
            If pos1 > 1 And pos2 > pos1 + 2 Then
                Return CInt(Mid(mFile, pos1 + 2, (pos2 - pos1 - 2)))
            End If

            Return 0
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Dim result As String = ""

            Select Case Id
                Case 7 : result = "Russian"
                Case 33 : result = "French"
                Case 34 : result = "Spanish"
                Case 39 : result = "Italian"
                Case 44 : result = "English"
                Case 49 : result = "German"
                Case 82 : result = "Korean"
                Case 86 : result = "Chinese"
                Case 88 : result = "Japanese"
                ' Unlisted ids, 0 included, give the number followed by " (undefined)".
                Case Else : result = CStr(Id) & " (undefined)"
            End Select

            Return result
        End Get
    End Property
End Class
