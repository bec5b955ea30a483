' Sizes the splash form to the splash_screen image and fills its version label from a localized
' template; SetLoadingStatus shows progress text.
Imports xr

Public Class Form_Load

#Region "New"
    Private Sub Me_Load( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles MyBase.Load

        Me.Width = My.Resources.splash_screen.Width
        Me.Height = My.Resources.splash_screen.Height

        SetLocalization()

    End Sub
#End Region

#Region "SetLoadingStatus()"
    Public Sub SetLoadingStatus(ByVal StatusText As String)

        Me.Label_Status.Text = StatusText
        ' Refresh repaints at once, so the text shows even while the caller keeps the UI thread
        ' busy.
        Me.Label_Status.Refresh()

    End Sub
#End Region

#Region "SetLocalization()"
    Private Sub SetLocalization()

        Dim VersionText As String
        VersionText = My.Application.Info.Version.Major & "." & _
            CInt(My.Application.Info.Version.Minor)
        Dim buildText As String
        buildText = My.Application.Info.Version.Build

        Dim templ As String
        ' The label's Tag holds the localization key. %%1 gets major.minor and %%2 gets the build,
        ' so version 2.5.130 fills in "2.5" and "130".
        templ = Localize.Text(Me.LabelVersion.Tag)
        templ = Replace(templ, "%%1", VersionText)
        templ = Replace(templ, "%%2", buildText)
        Me.LabelVersion.Text = templ

    End Sub
#End Region

End Class
