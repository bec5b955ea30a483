' Asks for a complex file when the form loads, then loads it through the user module and, if its
' settings ask for it, imports a save game, with progress shown on the form's bar. All of this
' runs inside the Load handler, and the outcome is reported only through DialogResult. The Cancel
' button and the load share the user.CancelOperation flag.
Imports xr

Public Class Form_LoadingComplex

    Public complex As user_complex = Nothing
    Public ComplexFilePath As String = Nothing

#Region "Form_Loading_Load()"
    Private Sub Form_Loading_Load( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles MyBase.Load

        Me.Font = System.Drawing.SystemFonts.DialogFont

        Me.ProgBar.Value = 0
        Me.LabelOperation.Text = ""
        Me.Button_Cancel.Text = Localize.Text("[3,41]")
        Me.Text = Localize.Text("[3,11]")

        Dim t As String
        ' The dialog starts in the folder stored under Folders/LastSavedPath in the application's
        ' settings, or an empty path if none is stored.
        t = GetSetting(Application.ProductName, "Folders", _
            "LastSavedPath", "")

        Dim ofd As New OpenFileDialog
        ofd.Title = Localize.Text("[3,11]...")
        ' The localized template must put a description before each placeholder, so "XML %%1All
        ' %%2" becomes "XML (*.xml)|*.xml|All (*.*)|*.*".
        ofd.Filter = Replace( _
          Replace(Localize.Text("[1001,2]"), _
          "%%1", "(*.xml)|*.xml|"), _
          "%%2", "(*.*)|*.*")
        ofd.FilterIndex = 1
        ofd.DefaultExt = "xml"
        ofd.RestoreDirectory = True
        ofd.InitialDirectory = t

        If (ofd.ShowDialog = Windows.Forms.DialogResult.OK) Then

            Me.complex = New user_complex With _
                {.FilePath = ofd.FileName}

            ' The form is shown before loading so the bar and Cancel stay visible while the load
            ' runs.
            Me.Show()
            Me.Button_Cancel.Focus()
            LoadComplex()

        Else

            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()

        End If

    End Sub
#End Region

#Region "LoadComplex()"
    Private Sub LoadComplex()

        ' Cleared first so a Cancel left over from an earlier run doesn't stop this one.
        user.CancelOperation = False
        Me.LabelOperation.Text = Localize.Text("[7,63]")
        Me.Refresh()
        If (user.Complex_Load(Me.complex, Me.ProgBar) _
            <> user.OperationStatus.Succesful) Then

            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Exit Sub

        End If


        ' Second phase reuses the bar from 0. DialogResult becomes OK whenever the load succeeded,
        ' whether or not this step ran.
        If Me.complex.ImportSettings.AutoImport = True Then

            Me.LabelOperation.Text = Localize.Text("[7,64]")
            Me.ProgBar.Value = 0
            Me.Refresh()
            user.ImportSaveGame(Me.complex, Me.ProgBar)

        End If


        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub
#End Region

#Region "Button_Cancel_Click()"
    Private Sub Button_Cancel_Click( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles Button_Cancel.Click

        ' LoadComplex clears this shared flag at its next start.
        user.CancelOperation = True
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub
#End Region

End Class
