''' -----------------------------------------------------------------------------------------------------------
''' <summary>
''' A form to select a save game file to import
''' </summary>
''' <remarks></remarks>
''' -----------------------------------------------------------------------------------------------------------
Public Class Form_Import
#Region "Public variables"
    ''' <summary>
    ''' Must be assigned by the caller before the form loads, or the form cancels itself at once;
    ''' after a successful import it is replaced by the imported clone, so the caller reads the
    ''' result from here.
    ''' </summary>
    Public complex As user_complex
    ''' <summary>
    ''' Working copy of complex.ImportSettings that the controls edit; the original is left
    ''' untouched unless an import succeeds.
    ''' </summary>
    Private ImportSettings As user_import_settings
#End Region

#Region "Form methods"
    Private Sub Form_Import_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If IsNothing(complex) Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Exit Sub
        End If

        ' Set localization
        SetFormLocalization()

        ' Copy settings
        ImportSettings = complex.ImportSettings.Clone()

        ' Set font
        Me.Font = SystemFonts.DialogFont

        ' Import File
        SetSaveGameFile()

        ' General
        Group_File.Enabled = True
        Group_Import.Enabled = True

        ' This is provisional: the checkbox handlers called below end in SetImportStatus, which
        ' disables the button again when no file is chosen or neither import option is on.
        Button_Import.Enabled = True
        ProgBar.Hide()

        ' Set check values
        Check_AutoImport.Checked = ImportSettings.AutoImport

        Check_UpdatingUniverse.Checked = ImportSettings.UpdatingUniverse
        Check_ImportingUserStations.Checked = ImportSettings.ImportingUserStations
        ' The handler is called directly because assigning Checked fires CheckedChanged only when
        ' the value changes; this makes the enabled state of Check_UpdateUserStation and the
        ' import button match the loaded settings either way.
        Check_ImportingUserStations_CheckedChanged(Nothing, Nothing)
        Check_UpdateUserStation.Checked = ImportSettings.UpdatingUserStations
        Check_UpdatingUniverse_CheckedChanged(Nothing, Nothing)

        ' Exceptions
        Select Case ImportSettings.ExceptionsHandlings

            ' A value matching no case leaves every radio unchecked, and ExceptionsHandlings keeps
            ' its loaded value.
            Case user_import_settings.ImportExceptionsHandling.Confirmation
                Radio_ExConfirmation.Checked = True

            Case user_import_settings.ImportExceptionsHandling.DeleteStationLocation
                Radio_ExDeleteStationLocation.Checked = True

            Case user_import_settings.ImportExceptionsHandling.OverloadStations
                Radio_ExOverloadStations.Checked = True

        End Select
        
        ' Only the height changes: it is set so the button panel ends one bottom padding above the
        ' client edge, e.g. top 200 + height 40 + padding 8 gives 248.
        Me.ClientSize = New Size() With {.Width = Me.ClientSize.Width, .Height = Panel_Buttons.Top + Panel_Buttons.Height + Me.Padding.Bottom}

    End Sub

    Private Sub SetFormLocalization()

        ' Form caption
        Me.Text = xr.Localize.Text("[3,15]")

        ' Set all buttons text
        Dim iControl As Control
        ' Each direct child control of the form is passed to user_interface.SetLocalization.
        If Me.HasChildren Then
            For Each iControl In Me.Controls
                user_interface.SetLocalization(iControl)
            Next
        End If
    End Sub
#End Region

#Region "Checks"
    ''' <summary>
    ''' The checkbox and radio handlers write straight into the working copy, so the settings always
    ''' follow the controls.
    ''' </summary>
    Private Sub Check_AutoImport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_AutoImport.CheckedChanged
        Dim c_temp As Boolean
        c_temp = Check_AutoImport.Checked
        ImportSettings.AutoImport = c_temp
    End Sub

    Private Sub Check_UpdatingUniverse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_UpdatingUniverse.CheckedChanged
        Dim c_temp As Boolean
        c_temp = Check_UpdatingUniverse.Checked
        ImportSettings.UpdatingUniverse = c_temp
        SetImportStatus()
    End Sub

    Private Sub Check_ImportingUserStations_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_ImportingUserStations.CheckedChanged
        Dim c_temp As Boolean
        c_temp = Check_ImportingUserStations.Checked
        ImportSettings.ImportingUserStations = c_temp
        ' Disabling Check_UpdateUserStation raises its EnabledChanged handler, which disables the
        ' exception radios as well.
        Check_UpdateUserStation.Enabled = c_temp
        SetImportStatus()
    End Sub
#End Region

#Region "Users Stations Exceptions"
    Private Sub Check_UpdateUserStation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_UpdateUserStation.CheckedChanged
        Dim c_temp As Boolean
        c_temp = Check_UpdateUserStation.Checked
        ImportSettings.UpdatingUserStations = c_temp
        ' Enabled has not changed here, so the EnabledChanged handler is called by hand to update
        ' the radios.
        Check_UpdateUserStation_EnabledChanged(sender, e)
    End Sub

    Private Sub Check_UpdateUserStation_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_UpdateUserStation.EnabledChanged
        Dim c_temp As Boolean
        c_temp = Check_UpdateUserStation.Checked
        ' The radios are enabled only when the update box is both enabled and checked, so
        ' unchecking user-station import greys them out even if the update box stays checked.
        If Check_UpdateUserStation.Enabled = False Then
            c_temp = False
        End If
        Radio_ExConfirmation.Enabled = c_temp
        Radio_ExDeleteStationLocation.Enabled = c_temp
        Radio_ExOverloadStations.Enabled = c_temp
    End Sub

    Private Sub Radio_ExOverloadStations_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio_ExOverloadStations.CheckedChanged
        ' Changing the selection fires this event on both the old and the new radio; the Checked
        ' test lets only the newly selected one write the setting.
        If Radio_ExOverloadStations.Checked = True Then
            ImportSettings.ExceptionsHandlings = user_import_settings.ImportExceptionsHandling.OverloadStations
        End If
    End Sub

    Private Sub Radio_ExDeleteStationLocation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio_ExDeleteStationLocation.CheckedChanged
        If Radio_ExDeleteStationLocation.Checked = True Then
            ImportSettings.ExceptionsHandlings = user_import_settings.ImportExceptionsHandling.DeleteStationLocation
        End If
    End Sub

    Private Sub Radio_ExConfirmation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio_ExConfirmation.CheckedChanged
        If Radio_ExConfirmation.Checked = True Then
            ImportSettings.ExceptionsHandlings = user_import_settings.ImportExceptionsHandling.Confirmation
        End If
    End Sub
#End Region

#Region "File selection"
    Private Sub Button_SelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_SelectFile.Click
        Dim s_temp As String = ""
        ' The last used folder is read from the application's stored settings, and an empty string
        ' is the default when none is saved.
        Dim s_Path As String = GetSetting(Application.ProductName, "Folders", "SaveGamePath", "")
        Dim ofd As New OpenFileDialog()

        ' Common prompt functions
        ofd.Filter = Replace(Replace(xr.Localize.Text("[1001,1]"), "%%1", "(*.xml; *.gz)|*.xml;*.gz|"), "%%2", "(*.*)|*.*")
        ofd.FilterIndex = 1
        ofd.DefaultExt = "xml; gz"
        ofd.RestoreDirectory = True
        ofd.InitialDirectory = s_Path
        ofd.CheckFileExists = True
        ofd.CheckPathExists = True


        If ofd.ShowDialog() = DialogResult.OK Then
            s_temp = ofd.FileName

            ImportSettings.SaveGameFile = s_temp
            SetSaveGameFile()

            ' Save path
            s_Path = Mid(s_temp, 1, InStrRev(s_temp, IO.Path.DirectorySeparatorChar))
            ' s_Path now holds the folder including its trailing separator, e.g.
            ' "C:\Games\save.xml" gives "C:\Games\", and it becomes the starting folder next time.
            SaveSetting(Application.ProductName, "Folders", "SaveGamePath", s_Path)

        End If

        ' This runs even when the dialog was cancelled, which leaves the earlier file and button
        ' state as they were.
        SetImportStatus()
    End Sub

    Private Sub SetImportStatus()

        ' Import is possible only with a file and at least one of the universe or user-station
        ' options on.
        If Len(ImportSettings.SaveGameFile) > 0 Then

            ' Import of the universe not required
            If Check_UpdatingUniverse.Checked = False And Check_ImportingUserStations.Checked = False Then
                Button_Import.Enabled = False
            Else
                Button_Import.Enabled = True
            End If

        Else ' No file, cannot continue

            Button_Import.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' InStrRev returns 0 when there is no separator, so Mid then keeps the whole string.
    ''' </summary>
    Private Sub SetSaveGameFile()
        Dim s_file As String = ImportSettings.SaveGameFile
        ' Remove path
        s_file = Mid(s_file, InStrRev(s_file, IO.Path.DirectorySeparatorChar) + 1)

        ' Set file text
        Label_SaveGameFile.Text = s_file

        ' A path ending in a separator yields an empty name here and so also disables auto import.
        Check_AutoImport.Enabled = (Len(s_file) > 0)
    End Sub
#End Region

#Region "Actions buttons"

    Private Sub Button_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Cancel.Click
        ' This sets the shared cancel flag, which Button_Import_Click clears before each import.
        user.CancelOperation = True
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button_Import_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Import.Click
        ' The inputs stay locked during the import, and nothing in this form unlocks them again
        ' because every outcome closes the dialog.
        Group_File.Enabled = False
        Group_Import.Enabled = False

        ProgBar.Show()
        Button_Import.Enabled = False
        ProgBar.Value = 0
        user.CancelOperation = False

        ' The import runs on a clone, so a failed or cancelled import leaves complex and its
        ' settings unchanged.
        Dim newComplex As user_complex = complex.Clone()

        newComplex.ImportSettings = ImportSettings

        ' Any status other than Succesful closes the form with Cancel and discards the clone.
        Select Case user.ImportSaveGame(newComplex, ProgBar)

            Case user.OperationStatus.Succesful
                complex = newComplex
                DialogResult = Windows.Forms.DialogResult.OK

            Case Else
                DialogResult = Windows.Forms.DialogResult.Cancel

        End Select

    End Sub
#End Region
End Class
