' Sizes the parts of a trade row from the measured dialog font, so the layout follows the system
' font size. The constructor does this once, after the designer has built the controls.
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Windows.Forms
Imports System.Math

Public Class TradesItem

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Font = SystemFonts.DialogFont

        Dim MyBoldFont As New Font(Me.Font, FontStyle.Bold)
        Dim MyGraphics As Graphics = Me.CreateGraphics
        ' Eighteen zeros give a sample width for the sell and buy columns, and a sample text
        ' height for the caption.
        Dim SampleString As New String("0", 18)
        Dim SampleSize As SizeF = MyGraphics.MeasureString(SampleString, Me.Font)
        MyGraphics.Dispose()
        PanelCaption.Height = SampleSize.Height + 5
        HSeparator1.LeftPadding = PanelCaption.Padding.Left

        LabelSell.Width = SampleSize.Width
        LabelBuy.Width = SampleSize.Width
        ' For example, a sample 126 pixels wide gives 126 / 2.2 ≈ 57.3, which becomes 57 when
        ' stored in the integer Width.
        LabelAmount.Width = SampleSize.Width / 2.2

        Me.Height = PanelCaption.Height + HSeparator1.Height

        SampleSize = Nothing
        MyBoldFont.Dispose()
    End Sub

End Class
