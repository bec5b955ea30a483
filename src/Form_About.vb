''' <summary>
''' Builds the About dialog's text when the form loads. It makes a localized version line, then five
''' labeled credit lines, and joins them with line feeds into one string shown in Label1. An author
''' line is added only when one is available. The window title is a localized prefix followed by the
''' product name.
''' </summary>
Public Class Form_About

    ''' <summary>
    ''' Empty until Form_Load fills it from the localized version template.
    ''' </summary>
    Private sVersionName As String = ""
    Private sIdea As String = "userBravo."
    Private sInterface As String = "userAlpha, userBravo, userCharlie, userDelta."
    Private sBuild As String = "userAlpha, userEcho, userBravo, userCharlie, userFoxtrot, userGolf, userDelta, userHotel, userIndia, userJuliett."
    Private sProg As String = "userAlpha."
    Private sTest As String = "www.fansite.example"


    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sAll As String = ""

        ' %%1 becomes Major.Minor and %%2 becomes Build, so Major 2, Minor 0,
        ' Build 5 gives "2.0" and "5".
        sVersionName = Replace(Replace(xr.Localize.Text("[1,20]"), "%%1", My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor), "%%2", My.Application.Info.Version.Build)

        sAll = sVersionName & vbLf & vbLf
        sAll = sAll & xr.Localize.Text("[2,33]: ") & sIdea & vbLf
        sAll = sAll & xr.Localize.Text("[2,34]: ") & sInterface & vbLf
        sAll = sAll & xr.Localize.Text("[2,35]: ") & sBuild & vbLf
        sAll = sAll & xr.Localize.Text("[2,36]: ") & sProg & vbLf
        sAll = sAll & xr.Localize.Text("[2,37]: ") & sTest & vbLf
        ' The author line is added only when the localized author text is non-empty, and unlike
        ' the lines above it gets no trailing line feed.
        If Len(xr.Localize.Author) <> 0 Then
            sAll = sAll & xr.Localize.Text("[2,38]: ") & xr.Localize.Author
        End If

        Me.Font = SystemFonts.DialogFont

        ' Sizes the picture box to the logo resource's width plus 10 pixels, so a 200-pixel logo
        ' gives 210.
        PictureBox1.Width = My.Resources.Resources.logo_elite_games.Width + 10
        Me.Text = xr.Localize.Text("[2,31] ") & Application.ProductName
        Label1.Text = sAll
    End Sub
End Class
