''' <summary>
''' Plain record of a ware id with amount, desired and existing counts.
''' </summary>
Public Class user_reserved
    Public WareId As String = ""
    Public Amount As Long = 0
    Public Desired As Long = 0
    Public Exist As Long = 0
End Class
