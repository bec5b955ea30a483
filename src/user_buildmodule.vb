''' <summary>
''' Plain record of a fabric with ship and resource collections, all initially Nothing.
''' </summary>
Public Class user_buildmodule
    Public Fabric As user_fabric = Nothing
    Public Ships As Collection = Nothing
    Public Resources As Collection = Nothing
End Class
