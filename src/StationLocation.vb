' A row control showing a bold caption with a delete label beside it. A click on the label is
' passed to the parent through an event, and the row's height is fixed from the caption.
Imports System.Windows.Forms

Public Class StationLocation
    Event DeleteLocation_Click()

    Public Sub New()
        InitializeComponent()

        Me.Font = SystemFonts.DialogFont()

        Dim myFont As System.Drawing.Font = New System.Drawing.Font(Me.Font, FontStyle.Bold)

        Me.LabelCaption.Font = myFont
        ' The panel is sized to the caption's height, and the delete label takes that height as
        ' its width, making it square.
        Me.PanelLocation.Height = Me.LabelCaption.Height
        Me.LabelDelete.Width = Me.PanelLocation.Height

        Me.Height = Me.PanelLocation.Height + Me.Padding.Top

    End Sub

    Private Sub StationLocation_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Runs on every resize, so a parent can change the row's width but its height always snaps
        ' back.
        Me.Height = Me.PanelLocation.Height + Me.Padding.Top
    End Sub

    Private Sub LabelDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelDelete.Click
        ' The event has no arguments, so a listener tells rows apart only by which instance's
        ' handler fired.
        RaiseEvent DeleteLocation_Click()
    End Sub

    Private Sub LabelDelete_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelDelete.MouseEnter
        Me.LabelDelete.Image = My.Resources.delete
    End Sub

    Private Sub LabelDelete_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelDelete.MouseLeave
        Me.LabelDelete.Image = My.Resources.delete_disable
    End Sub
End Class
