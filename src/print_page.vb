''' <summary>
''' Buffers drawing commands for one printed page and replays them onto a Graphics object.
''' DrawString, DrawLine and DrawRectangle only append command records to a private collection.
''' Print later draws them in the order they were added, shifting them by the printable-area origin
''' in preview. When colour printing is off, it substitutes black pens and brushes, with white
''' fills.
''' </summary>
Public Class print_page

    Public Index As Integer = 0
    Public PageSize As System.Drawing.SizeF = Nothing
    Public PrintableArea As System.Drawing.RectangleF = Nothing
    Public ColorPrint As Boolean = True

    ''' <summary>
    ''' Insertion order is drawing order, so later items paint over earlier ones.
    ''' </summary>
    Private mGraphics As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection

    Public Sub Print(ByVal Graphics As System.Drawing.Graphics, ByVal IsPreview As Boolean)
        'Zeichnet die Seite auf das gegeben Graphics Object
        Dim x_off As Single = 0
        Dim y_off As Single = 0

        ' Preview shifts every coordinate by the printable-area origin; for example, a string at
        ' (10,20) with the area at (25,30) lands at (35,50). A real print applies no shift.
        If IsPreview Then
            x_off = PrintableArea.X
            y_off = PrintableArea.Y
        End If

        ' Each item is matched by type, and items of any other type are skipped.
        For Each G As Object In mGraphics
            If TypeOf G Is print_drawstring Then
                '--- Drawstring
                Dim StringItem As print_drawstring = G
                Dim Rect As System.Drawing.RectangleF = Nothing
                Rect.X = StringItem.Rectangle.X + x_off
                Rect.Y = StringItem.Rectangle.Y + y_off
                Rect.Width = StringItem.Rectangle.Width
                Rect.Height = StringItem.Rectangle.Height

                Dim Brush As System.Drawing.Brush = StringItem.Brush
                ' Monochrome output ignores the stored brush and draws the text in black.
                If ColorPrint = False Then Brush = System.Drawing.Brushes.Black
                Graphics.DrawString(StringItem.Text, StringItem.Font, Brush, Rect, StringItem.Format)
            End If
            If TypeOf G Is print_drawline Then
                '--- Drawline
                Dim LineItem As print_drawline = G
                Dim Pen As System.Drawing.Pen = G.pen
                If ColorPrint = False Then Pen = System.Drawing.Pens.Black
                Graphics.DrawLine(Pen, LineItem.X1 + x_off, LineItem.Y1 + y_off, LineItem.X2 + x_off, LineItem.Y2 + y_off)
            End If
            If TypeOf G Is print_drawrectangle Then
                '--- DrawRectangle
                Dim RectangleItem As print_drawrectangle = G
                Dim Rect As System.Drawing.Rectangle = Nothing
                ' Rect holds integers, so the Single sum of position and offset is converted back
                ' to a whole number.
                Rect.X = RectangleItem.Rectangle.X + x_off
                Rect.Y = RectangleItem.Rectangle.Y + y_off
                Rect.Width = RectangleItem.Rectangle.Width
                Rect.Height = RectangleItem.Rectangle.Height
                Dim Pen As System.Drawing.Pen = G.pen
                Dim Brush As System.Drawing.Brush = RectangleItem.Brush
                If ColorPrint = False Then
                    Pen = System.Drawing.Pens.Black
                    ' In monochrome, filled areas print white with a black outline.
                    Brush = System.Drawing.Brushes.White
                End If
                ' Filling first keeps the fill from covering the outline drawn next.
                Graphics.FillRectangle(Brush, Rect)
                Graphics.DrawRectangle(Pen, Rect)
            End If
        Next

    End Sub

    Public Sub DrawString(ByVal Text As String, ByVal Font As System.Drawing.Font, ByVal Brush As System.Drawing.Brush, ByVal Rectangle As System.Drawing.RectangleF, ByVal Format As System.Drawing.StringFormat)
        mGraphics.Add(New XRB.print_drawstring With {.Text = Text, .Font = Font, .Brush = Brush, .Rectangle = Rectangle, .Format = Format})
    End Sub

    Public Sub DrawLine(ByVal Pen As System.Drawing.Pen, ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single)
        mGraphics.Add(New XRB.print_drawline With {.Pen = Pen, .X1 = X1, .Y1 = Y1, .X2 = X2, .Y2 = Y2})
    End Sub

    Public Sub DrawRectangle(ByVal Pen As System.Drawing.Pen, ByVal Rectagle As System.Drawing.Rectangle, ByVal Fill As System.Drawing.Brush)
        mGraphics.Add(New XRB.print_drawrectangle With {.Pen = Pen, .Rectangle = Rectagle, .Brush = Fill})
    End Sub

End Class
