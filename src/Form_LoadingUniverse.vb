' Asks for a universe file when the form loads, then loads it through user.Universe_Load, with
' progress shown on the form's bar. The load runs inside the Load handler, and success or failure
' is reported only through DialogResult. The Cancel button and the load share the
' user.CancelOperation flag.
Imports xr

Public Class Form_LoadingUniverse

    Public universe As user_universe = Nothing
    Public universeFile As String = Nothing

#Region "Form_Loading_Load()"
    Private Sub Form_LoadingUniverse_Load( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles MyBase.Load

        Me.Font = System.Drawing.SystemFonts.DialogFont

        Me.ProgBar.Value = 0
        Me.LabelOperation.Text = ""
        Me.Button_Cancel.Text = Localize.Text("[3,41]")
        Me.Text = Localize.Text("[3,18]")

        Dim t As String
        ' It uses its own settings key, so universe and complex dialogs remember separate folders.
        t = GetSetting(Application.ProductName, "Folders", _
            "LastSavedUniversePath", "")

        Dim ofd As New OpenFileDialog
        ofd.Title = Localize.Text("[3,18]...")
        ofd.Filter = Replace( _
          Replace(Localize.Text("[1001,3]"), _
          "%%1", "(*.xml)|*.xml|"), _
          "%%2", "(*.*)|*.*")
        ofd.FilterIndex = 1
        ofd.DefaultExt = "xml"
        ofd.RestoreDirectory = True
        ofd.InitialDirectory = t

        If (ofd.ShowDialog = Windows.Forms.DialogResult.OK) Then

            ' Only the path is stored here; no universe object is created before loading.
            Me.universeFile = ofd.FileName
            Me.Show()
            Me.Button_Cancel.Focus()
            LoadUniverse()

        Else

            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()

        End If

    End Sub
#End Region

#Region "LoadUniverse()"
    Private Sub LoadUniverse()

        ' Cleared first so an earlier Cancel doesn't stop this load.
        user.CancelOperation = False
        Me.LabelOperation.Text = Localize.Text("[7,65]")
        Me.Refresh()
        ' Me.universe is passed as it stands, which is Nothing unless the caller set it, along
        ' with the chosen path and the bar. Any status other than Succesful gives Cancel.
        If (user.Universe_Load( _
            Me.universe, _
            Me.universeFile, Me.ProgBar) _
            <> user.OperationStatus.Succesful) Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub
#End Region

#Region "Button_Cancel_Click()"
    Private Sub Button_Cancel_Click( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles Button_Cancel.Click

        ' Same shared flag that LoadUniverse clears at its start; the dialog result becomes Cancel
        ' at once.
        user.CancelOperation = True
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub
#End Region

End Class
