' Shows one ware resource as a row: a caption with the ware's localized name and a bold, dark-red
' amount. Setting Ware fills both labels through the xr lookups, and clicking the caption raises
' WareClicked with the ware record fetched again from xr.Wares. Height is pinned to the caption
' panel plus separator, both at construction and on every resize. Hovering underlines the caption.
Imports X_Rebirth_Wiki_Builder.XR

Public Class WareMethodItem

#Region "Events"
    Public Event WareClicked(ByVal ware As xr_ware)
#End Region

#Region "Private variables"
    Private mWare As xr_ware_resource = Nothing
#End Region

#Region "Interface"
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Font = System.Drawing.SystemFonts.DialogFont
        Dim FontBold As New Font(Me.Font, FontStyle.Bold)

        ' Measure string width
        Dim g As Graphics = Me.CreateGraphics
        ' The width of eighteen zeros is the reference: the spacer gets all of it, and the amount
        ' label gets it divided by 1.4, so 126 pixels gives 90.
        Dim str As String = StrDup(18, "0")
        Dim sf As SizeF = g.MeasureString(str, Me.Font)

        g.Dispose()

        ' Breite der Beschriftungen festlegen
        Me.PanelCaption.Height = sf.Height + 4
        Me.LabelSpacer.Width = sf.Width
        Me.LabelAmount.Width = sf.Width / 1.4
        Me.LabelAmount.Font = FontBold
        Me.HSeparator1.LeftPadding = Me.PanelCaption.Padding.Left
        Me.Height = Me.PanelCaption.Height + Me.HSeparator1.Height

        sf = Nothing

    End Sub

    Public Property Ware() As xr_ware_resource
        Set(value As xr_ware_resource)
            mWare = value

            ' A Nothing value only clears the stored field, so the labels keep their earlier text.
            If Not IsNothing(mWare) Then
                Dim w As xr_ware = xr.Wares(mWare.Ware)

                Me.LabelCaption.Text = xr.Get_Lang(w.Name)
                ' The amount is shown negated, so an Amount of 5 displays as -5.
                Me.LabelAmount.Text = -mWare.Amount
                Me.LabelAmount.ForeColor = Color.DarkRed
            End If
        End Set
        Get
            Return mWare
        End Get
    End Property
#End Region

#Region "Controlhandles"
    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Resizing can change the width, but the height is always forced back to the caption panel
        ' plus the separator.
        Me.Height = Me.PanelCaption.Height + Me.HSeparator1.Height
    End Sub

    Private Sub LabelCaption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelCaption.Click
        If Not IsNothing(mWare) Then
            ' The ware is looked up again by its key on each click, so the event carries the full
            ' ware record rather than the resource.
            RaiseEvent WareClicked(xr.Wares(mWare.Ware))
        End If
    End Sub

    Private Sub LabelCaption_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelCaption.MouseEnter
        Dim UnderlineFont As New Font(Me.LabelCaption.Font, System.Drawing.FontStyle.Underline)

        Me.LabelCaption.Font = UnderlineFont
        ' Hovering also moves focus to the control.
        Me.Focus()
    End Sub

    Private Sub LabelCaption_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelCaption.MouseLeave
        Dim RegularFont As New Font(Me.LabelCaption.Font, System.Drawing.FontStyle.Regular)

        Me.LabelCaption.Font = RegularFont
    End Sub
#End Region

End Class
