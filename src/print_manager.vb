''' <summary>
''' Keeps the numbered pages of a print job. NewPage numbers each page from 1 and copies the page
''' size, printable area and colour mode from Parent's printer, so Parent must be set first.
''' </summary>
Public Class print_manager

    Public Parent As print_setting

    Private mPages As Microsoft.VisualBasic.Collection
    Public Property Pages() As Microsoft.VisualBasic.Collection
        Get
            Return mPages
        End Get
        Set(ByVal value As Microsoft.VisualBasic.Collection)
            mPages = value
        End Set
    End Property

    ''' <summary>
    ''' Matches each page's own Index field rather than its position in the collection, scanning in
    ''' order; it returns Nothing when there is no collection or no match.
    ''' </summary>
    Default Public ReadOnly Property Page(ByVal Index As Integer) As print_page
        Get
            If IsNothing(mPages) Then Return Nothing
            For Each _Page As XRB.print_page In mPages
                If _Page.Index = Index Then Return _Page
            Next
            Return Nothing
        End Get
    End Property

    Public Sub ResetPages()
        ' With the collection gone, the next NewPage starts a fresh one, so numbering restarts at
        ' 1.
        mPages = Nothing
    End Sub

    Public Function NewPage() As print_page
        If IsNothing(mPages) Then mPages = New Microsoft.VisualBasic.Collection
        Dim Page As New XRB.print_page
        ' Gives the third page added Index 3; pages supplied through the Pages setter keep
        ' whatever indices they already carry.
        Page.Index = mPages.Count + 1
        Page.PageSize = Parent.Printer.PageSize
        Page.PrintableArea = Parent.Printer.PrintableArea
        Page.ColorPrint = Parent.Printer.ColorPrint
        mPages.Add(Page)
        Return Page
    End Function

End Class
