''' <summary>
''' Shows one stored ware as a fixed-height row with its localized name, existing amount and
''' reserved amount. Setting WareReserve fills the labels. When more exists than is reserved, the
''' amount is shown bold with an icon that depends on whether the ware is a product or a resource.
''' The height is always the caption plus the separator, and it is reapplied on every resize.
''' </summary>
Public Class WareReserveItem

    ' Wird gefeuert, wenn man einden Ware anklickt.
    Event WareClicked(ByVal ware As xr_ware)

    Dim mWareReserve As user_storage_ware = Nothing

    Public Sub New()
        InitializeComponent() ' Required by the Windows Form Designer

        ' Add any initialization after the InitializeComponent() call.
        Me.Font = SystemFonts.DialogFont
        Dim tGraph As Graphics = Me.CreateGraphics
        ' The amount columns are sized to the width of eighteen zeros in the dialog font, so the
        ' columns line up across rows.
        Dim tText As String = New String("0", 18)
        Dim tSize As SizeF = tGraph.MeasureString(tText, Me.Font)
        tGraph.Dispose()

        Me.PanelCaption.Height = CInt(tSize.Height + 4)
        LabelReserve.Width = CInt(tSize.Width)
        LabelAmount.Width = CInt(tSize.Width)
        HSeparator1.LeftPadding = Me.PanelCaption.Padding.Left
        Me.Height = PanelCaption.Height + HSeparator1.Height

        tSize = Nothing

    End Sub

    ' Liest oder setzt den stationsgebundenen Stationsbestand
    Public Property WareReserve() As user_storage_ware
        Get
            Return mWareReserve
        End Get
        Set(ByVal value As user_storage_ware)
            mWareReserve = value
            ' Assigning Nothing stores it but leaves the previous texts and styling on the labels.
            If Not mWareReserve Is Nothing Then
                LabelCaption.Text = xr.Get_Lang(mWareReserve.Ware.Name)
                ' The format groups digits in threes with spaces and shows at most one decimal,
                ' e.g. 1234567 becomes "1 234 567".
                LabelAmount.Text = Format(mWareReserve.Exists, "### ### ### ##0.#")
                LabelReserve.Text = Format(mWareReserve.Reserved, "### ### ### ##0.#")

                ' For example, Exists 120 and Reserved 100 give bold text with an icon, while 100
                ' and 100 fall back to the plain font with no image.
                If mWareReserve.Exists > mWareReserve.Reserved Then
                    Dim tFont As New Font(Me.Font, FontStyle.Bold)
                    LabelAmount.Font = tFont
                    If mWareReserve.IsProduct Then
                        LabelAmount.Image = My.Resources.reserve_over_product
                    Else
                        LabelAmount.Image = My.Resources.reserve_over_resource
                    End If
                Else
                    LabelAmount.Font = Me.Font
                    LabelAmount.Image = Nothing
                End If

            End If
        End Set
    End Property

    Private Sub Me_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        ' Resetting the height here keeps docking or the parent layout from stretching the row.
        Me.Height = PanelCaption.Height + HSeparator1.Height
    End Sub


End Class
