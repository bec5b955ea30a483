Option Explicit On
Option Infer Off
Option Strict On

Imports System.Math
Imports System.Drawing

Public Class StoragesReserveItem

    Public Sub New()
        ' This call is required by the designer.
        MyClass.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Font = SystemFonts.DialogFont

        Dim g As Graphics = Me.CreateGraphics
        ' Eighteen zeros size both value labels and the caption height from the dialog font.
        Dim SampleString As String = New String("0"c, 18)
        Dim s As SizeF = g.MeasureString(SampleString, Me.Font)
        g.Dispose()
        Me.PanelCaption.Height = CInt(s.Height + 4)
        Me.LabelReserve.Width = CInt(s.Width)
        Me.LabelAmount.Width = CInt(s.Width)
        Me.HSeparator1.LeftPadding = Me.PanelCaption.Padding.Left
        Me.Height = Me.PanelCaption.Height + Me.HSeparator1.Height
        s = Nothing
    End Sub

    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Height = Me.PanelCaption.Height + Me.HSeparator1.Height
    End Sub

    ''' <summary>
    ''' Factor is read as hours with a fraction. For example, 2.5 gives "02:30:00", and 0.5 gives
    ''' "0:30:00" because a zero hour part is written as one digit.
    ''' </summary>
    Public Sub SetValues(ByVal Volume As Long, ByVal Factor As Double)

        ' Set fonts
        Dim fontStyleBold As New Font(Me.Font, FontStyle.Bold)

        ' Set name
        LabelCaption.Text = xr.Localize.Text("[99,17]")
        LabelCaption.Font = fontStyleBold

        ' Set amount
        LabelAmount.Text = Format(Volume, "### ### ### ###") & " m³"
        LabelAmount.Font = fontStyleBold

        ' Set reserve
        Dim s As String = ""
        Dim d As Double = Factor
        ' Only an exact zero gets the two-digit hour form.
        If d = 0 Then
            s = "00:00:00"
        Else
            For i As Integer = 1 To 3
                Dim v As Integer = 0

                ' Get hours, minutes or seconds
                If i = 1 Then
                    v = CInt(Truncate(Round(d, 9)))
                    d -= v
                Else
                    ' Each later pass scales the leftover fraction by 60 and truncates, so minutes
                    ' and seconds are never rounded up. Rounding to 9 places first drops the binary
                    ' error, so 1.2 hours gives 01:12:00 and not 01:11:59.
                    v = CInt(Truncate(Round(60 * d, 9)))
                    d = 60 * d - v
                End If

                ' Add to string
                If v = 0 Then
                    If i = 1 Then
                        s = "0"
                    Else
                        s &= ":00"
                    End If
                Else
                    If i = 1 Then
                        s = Format(v, "0#")
                    Else
                        s &= ":" & Format(v, "0#")
                    End If
                End If

            Next
        End If
        LabelReserve.Text = s
        ' The reserve uses the regular font and grey, unlike the bold caption and amount.
        LabelReserve.ForeColor = SystemColors.GrayText
        LabelReserve.Font = Me.Font
    End Sub
End Class
