''' <summary>
''' Shows a caption and a colored, formatted price followed by a credit name, with an HSeparator
''' underneath. The constructor sizes the price label and caption panel from the dialog font, and
''' Type switches between a plain and a bold look. Price and CreditName only store values, and the
''' label shows them once Refresh is called.
''' </summary>
Public Class PriceItem

    Private mCreditName As String = "Cr"

    Private mType As PriceItemStyles = PriceItemStyles.Total

    Public Enum PriceItemStyles
        Total = 0
        Final = 1
    End Enum

    Private mPrice As Long = 0

    Public Sub New()
        Me.InitializeComponent()

        Me.Font = SystemFonts.DialogFont

        ' Eighteen zeros are measured on a throwaway 1x1 bitmap, so the price label fits a long
        ' formatted value and the caption panel fits one text line plus 4 pixels.
        Dim g As Graphics = Graphics.FromImage(New Bitmap(1, 1))
        Dim daStr As String = New String("0", 18)
        Dim SizeF As SizeF = g.MeasureString(daStr, Me.Font)
        g.Dispose()

        Me.LabelPrice.Width = CInt(SizeF.Width)
        Me.PanelCaption.Height = CInt(SizeF.Height + 4)
        Me.HSeparator1.LeftPadding = Me.PanelCaption.Padding.Left

        ' Height is the caption panel plus the separator, and the Resize handler reapplies this
        ' sum after every size change.
        Me.Height = Me.PanelCaption.Height + Me.HSeparator1.Height

        SizeF = Nothing

        Me.LabelPrice.Text = "10 000 " & Me.mCreditName
        Me.LabelPrice.ForeColor = Color.Green

    End Sub

    Public Property Type As PriceItemStyles
        Get
            Return Me.mType
        End Get
        Set(ByVal value As PriceItemStyles)
            Me.mType = value

            Select Case Me.mType
                Case PriceItemStyles.Total
                    Me.LabelPrice.Font = Me.Font
                    Me.LabelCaption.Font = Me.Font
                    Me.LabelCaption.ForeColor = SystemColors.GrayText
                Case PriceItemStyles.Final
                    ' Final gives both labels a bold copy of the control font and gives the
                    ' caption normal window text color instead of gray.
                    Dim pFont As New Font(Me.Font, FontStyle.Bold)
                    Me.LabelPrice.Font = pFont
                    Me.LabelCaption.Font = pFont
                    Me.LabelCaption.ForeColor = SystemColors.WindowText
            End Select
        End Set
    End Property

    Public Property Price As Long
        Get
            Return Me.mPrice
        End Get
        Set(ByVal value As Long)
            Me.mPrice = value
        End Set
    End Property

    Public Property CreditName As String
        Get
            Return Me.mCreditName
        End Get
        Set(value As String)
            Me.mCreditName = value
        End Set
    End Property

    Public Overrides Sub Refresh()
        ' Positive prices are green, negative ones dark red and zero gray; the digits are grouped
        ' in threes with spaces, and the credit name follows.
        Select Case Me.mPrice
            Case Is > 0
                Me.LabelPrice.ForeColor = Color.Green
            Case Is < 0
                Me.LabelPrice.ForeColor = Color.DarkRed
            Case Is = 0
                Me.LabelPrice.ForeColor = SystemColors.GrayText
        End Select
        Me.LabelPrice.Text = Format(Me.mPrice, "### ### ### ###") & " " & Me.mCreditName
    End Sub

    Private Sub PriceItem_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Me.Height = Me.PanelCaption.Height + Me.HSeparator1.Height
    End Sub

End Class
