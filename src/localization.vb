''' <summary>
''' Stores translated texts in two levels: localization_page objects keyed by page id, each holding
''' texts by text id. Add creates a page on first use and hands the text to it, while the
''' two-argument Text finds a text through Page. The one-argument Text parses a reference such as
''' "[page,text]" followed by an optional suffix, looks it up, unescapes the result and appends the
''' suffix. Until the first Add there are no pages, and both Text overloads return Nothing.
''' </summary>
Public Class localization
    Private mPages As Collection = Nothing
    Private mId As String
    Private mName As String
    Private mAuthor As String

    Public Property Id() As String
        Get
            Return mId
        End Get
        Set(ByVal value As String)
            mId = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    Public Property Author() As String
        Get
            Return mAuthor
        End Get
        Set(ByVal value As String)
            mAuthor = value
        End Set
    End Property

    Public Sub Add(ByVal PageId As String, ByVal TextId As String, ByVal text As String)
        Dim locPage As localization_page
        ' The page collection is created lazily, so Add is the only member that can make a lookup
        ' succeed.
        If mPages Is Nothing Then mPages = New Collection

        locPage = Me.Page(PageId)
        If locPage Is Nothing Then
            ' New pages are keyed by their id; reading through Page again yields the same
            ' instance, which then receives the text.
            mPages.Add(New localization_page With {.Id = PageId}, PageId)
            locPage = Me.Page(PageId)
        End If
        locPage.AddText(TextId, text)
    End Sub

    Public Function Text(ByVal PageId As String, ByVal TextId As String) As String
        If Not mPages Is Nothing Then
            Dim locPage As localization_page = Me.Page(PageId)
            If Not locPage Is Nothing Then Return locPage.Text(TextId)
        End If
        ' Nothing comes back both for an unknown page and, through localization_page.Text, for an
        ' unknown text.
        Return Nothing
    End Function

    Public Function Text(ByVal LocalizationString As String) As String
        If Not mPages Is Nothing Then
            Dim result As String
            Dim pos As Integer
            Dim words As String = ""
            Dim lastClosedBracketPosition As Integer = 0
            Dim rest As String = ""

            ' A string without a bracket passes through unchanged, but only once at least one page
            ' exists.
            If InStr(LocalizationString, "[") = 0 Then
                Return LocalizationString
            Else
                ' Everything after the last closing bracket is kept as rest and appended at the
                ' end: "[menu,save]!" gives rest "!".
                lastClosedBracketPosition = InStrRev(LocalizationString, "]")
                If Not lastClosedBracketPosition = Len(LocalizationString) Then
                    rest = Strings.Mid(LocalizationString, lastClosedBracketPosition + 1, Len(LocalizationString) - lastClosedBracketPosition)
                End If
            End If

            ' Strips the outer brackets: in "[menu,save]!" the last ] is at 11, so Mid from 2 for
            ' 9 characters yields "menu,save".
            result = Strings.Mid(Trim(LocalizationString), 2, lastClosedBracketPosition - 2)
            pos = InStr(result, ",")
            If pos = 0 Then
                Return LocalizationString
            End If

            ' The split is at the first comma, so a page id cannot contain a comma but a text id
            ' can.
            Dim pageId As String = Trim(Strings.Mid(result, 1, pos - 1))
            Dim textId As String = Trim(Strings.Mid(result, pos + 1, Len(result)))
            If result = "" Then Return LocalizationString

            result = Text(pageId, textId)
            ' A missing text comes back as Nothing, which VB compares equal to "", so the original
            ' reference is returned untouched.
            If result = "" Then Return LocalizationString
            If InStr(result, "[") > 0 Then
                ' Each piece of the looked-up text up to and including a ] goes to xr.Get_Lang,
                ' and the results are joined with single spaces; anything after the last ] is
                ' dropped.
                Do While InStr(result, "]") > 0
                    pos = InStr(result, "]")
                    words = words & " " & xr.Get_Lang(Strings.Mid(result, 1, pos))
                    result = Strings.Mid(result, pos + 1, Len(result))
                Loop
                result = Trim(words)
            End If

            ' "\n" must become a line break before the remaining backslashes are removed, or it
            ' would end up as a plain n.
            result = Replace(result, "\n", vbCrLf)
            result = Replace(result, "\", "")
            result = Replace(result, "''", """")
            result = Replace(result, ")(", ") (")

            ' Only text holding both a { and a } goes through xr.Get_Lang a second time.
            If InStr(result, "{") > 0 And InStr(result, "}") > 0 Then
                result = xr.Get_Lang(result)
            End If

            Return result & rest
        Else
            Return Nothing
        End If
    End Function

    Public Function Page(ByVal pageId) As localization_page
        If Not mPages Is Nothing Then
            ' A linear scan comparing Id with =, so the first page that matches is returned.
            For Each res As localization_page In mPages
                If res.Id = pageId Then
                    Return res
                End If
            Next
        End If
        Return Nothing
    End Function
End Class
