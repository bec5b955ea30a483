''' <summary>
''' A user control that shows one offer as a row of four labels: ware caption, amount, percentage
''' adjustment and price. The constructor sizes the labels from the measured text width and fills
''' them with sample values. Assigning Offer calls Restore, which replaces those values with data
''' from the offer and from the ware looked up by its id. Restore reads OffersType only when it
''' runs, so OffersType has to be set before Offer, or Restore called again afterwards. The Resize
''' handler pins the height to the caption panel plus the separator.
''' </summary>
Public Class OfferItem

#Region "Member"
    Private mOffer As user_offers_item = Nothing
    Private mOffersType As Integer = 0
#End Region

#Region "Constructor"
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Font = System.Drawing.SystemFonts.DialogFont

        ' The price label is sized to fit eighteen zeros in the dialog font, and the caption
        ' height follows the measured line height.
        Dim boldFont As New Font(Me.Font, FontStyle.Bold)
        Dim g As Graphics = Me.CreateGraphics
        Dim measure As New String("0"c, 18)
        Dim size As SizeF = g.MeasureString(measure, Me.Font)
        g.Dispose()
        Me.LabelPrice.Width = CInt(size.Width)
        Me.LabelPrice.Font = boldFont

        ' The amount and adjustment labels get that width divided by 1.4, so a measured width of
        ' 126 px gives 90 px.
        Me.LabelAdjustment.Width = CInt(size.Width / 1.4)
        Me.LabelAmount.Width = CInt(size.Width / 1.4)

        Me.PanelCaption.Height = CInt(size.Height + 4)

        Me.HSeparator1.LeftPadding = Me.PanelCaption.Padding.Left
        Me.Height = Me.PanelCaption.Height + Me.HSeparator1.Height

        size = Nothing

        Me.LabelCaption.Text = "Ware"
        Me.LabelCaption.ForeColor = Color.Sienna

        Me.LabelAmount.Text = "100"
        Me.LabelAdjustment.Text = "- 40"
        Me.LabelPrice.Text = "60"

    End Sub
#End Region

#Region "Properties"
    Public Property OffersType() As Integer
        Get
            Return Me.mOffersType
        End Get
        Set(ByVal value As Integer)
            Me.mOffersType = value
            ' Values outside 0 to 1 fall back to 0, the desired amount, so setting 5 stores 0.
            If Me.mOffersType < 0 Or Me.mOffersType > 1 Then
                Me.mOffersType = 0
            End If
        End Set
    End Property
    Public Property Offer() As user_offers_item
        Get
            Return Me.mOffer
        End Get
        Set(ByVal value As user_offers_item)
            Me.mOffer = value
            Me.Restore()
        End Set
    End Property
#End Region

#Region "Functions"
    Public Sub Restore()
        ' Without an offer, the labels keep whatever text they already had.
        If Not IsNothing(Me.Offer) Then
            Dim ware As xr_ware = xr.Wares.Item(mOffer.WareId)
            Dim price As Single = ware.Price.Average
            Dim adjustment As Single = mOffer.Discount()
            Dim amount As Long = 0
            Select Case mOffersType
                Case 0  'offers_desired
                    amount = mOffer.Desired
                Case 1  'offer_amount
                    amount = mOffer.Amount
            End Select

            'consider modifiers
            Dim modifier As user_modifier = user.PlayerModifiers.GetModifier(mOffer.Entity)
            If Not IsNothing(modifier) Then
                Select Case modifier.Type
                    Case user_modifier.ModifierType.Discouint
                    Case Else
                End Select
            End If

            Me.LabelCaption.Text = xr.Get_Lang(ware.Name)
            Me.LabelCaption.ForeColor = user_interface.GetStorageColor(ware.Transport)
            Me.LabelAmount.Text = Trim(Format(amount, "### ### ### ##0.#"))

            ' Format with a percent sign multiplies by 100, so 0.15 shows as "+15%". A negative
            ' value already carries its own minus sign.
            If adjustment > 0.0! Then
                Me.LabelAdjustment.Text = "+" & Format(adjustment, "##0%")
            Else
                Me.LabelAdjustment.Text = Format(adjustment, "##0%")
            End If
            Me.LabelPrice.Text = Trim(Format(Me.Offer.Price, "### ### ### ##0.00") & " " & xr.Localize.Text("[99,10]"))

        End If

    End Sub
#End Region

#Region "Eventhandler"
    Private Sub BalanceGroup_Item_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Resetting the height here keeps the control from being stretched vertically by its
        ' container.
        Me.Height = Me.PanelCaption.Height + Me.HSeparator1.Height

    End Sub

    ' Workaround: Label verschluckt MouseWheel-event:
    Private Sub LabelCaption_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelCaption.MouseEnter
        Me.Focus()
    End Sub
#End Region

End Class
