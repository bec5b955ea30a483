''' <summary>
''' Keeps a named, identified collection whose Items getter re-sorts the contents by each item's
''' translated Name on every read.
''' </summary>
Public Class user_sorted_collection

    Public Id As String
    Public Name As String

    Private mCollection As Object = New Microsoft.VisualBasic.Collection
    Public Property Items() As Microsoft.VisualBasic.Collection
        Get
            If mCollection.count > 0 Then
                ' Sorts by xr.Get_Lang of each item's Name. Two items with the same translated
                ' name make SortedList.Add throw, and duplicate ids make Collection.Add throw
                ' further down.
                Dim tmplist As New System.Collections.Generic.SortedList(Of String, Object)
                For Each o As Object In mCollection
                    tmplist.Add(xr.Get_Lang(o.Name), o)
                Next

                ' A new collection replaces the old one, so collections read earlier, or set
                ' through the setter, keep their previous order.
                mCollection = New Microsoft.VisualBasic.Collection
                For Each kvp As System.Collections.Generic.KeyValuePair(Of String, Object) In tmplist
                    mCollection.Add(kvp.Value, kvp.Value.id)
                Next

                Return mCollection
            Else
                Return mCollection
            End If
        End Get
        Set(ByVal value As Microsoft.VisualBasic.Collection)
            mCollection = value
        End Set
    End Property
End Class
