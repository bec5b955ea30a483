' Dialog for choosing a time in whole hours on a track bar. myTime holds the choice in seconds,
' and it is written back to user_interface.UserTime only when Apply is clicked.
Imports System.Windows.Forms

Public Class Form_Time
    Private myTime As Integer = user_interface.UserTime

    Private Sub Form_Time_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Font = SystemFonts.DialogFont()

        Me.Text = xr.Localize.Text("[6,13]")

        Me.Button_Cancel.Text = xr.Localize.Text("[3,41]")
        Me.Button_Apply.Text = xr.Localize.Text("[3,40]")

        myTime = user_interface.UserTime
        ' CInt rounds halves to even, so 5400 seconds (1.5 hours) gives 2 and 9000 seconds (2.5
        ' hours) also gives 2.
        Me.Track_Time.Value = CInt(myTime / 3600)
        ' An unchanged value raises no ValueChanged, so the label is filled here as well.
        Track_Time_ValueChanged(Me.Track_Time, EventArgs.Empty)

        ' Only the height changes: it ends at the bottom of the button panel plus the form's
        ' bottom padding.
        Me.ClientSize = New Size() With { _
            .Width = Me.ClientSize.Width, _
            .Height = Me.Panel_Buttons.Top + Me.Panel_Buttons.Height + Me.Padding.Bottom _
        }
    End Sub

    Private Sub Track_Time_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Track_Time.ValueChanged
        ' Each track bar step is one hour, so a value of 3 gives 10800 seconds.
        myTime = Me.Track_Time.Value * 3600
        Me.Label_Time.Text = xr.Localize.Text("[2,30]: ") & user.FormatTime(myTime)
    End Sub

    Private Sub Button_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Cancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button_Import_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Apply.Click
        user_interface.UserTime = myTime
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
