''' <summary>
''' Shows a station's build table in a window sized to fit it, and lets Ctrl+C put a screenshot of
''' the window's client area on the clipboard. Load measures the table with print.Set_BuildTable and
''' sizes the form from that size. The Paint handler draws the table through print.Draw_BuildTable
''' at a 10-pixel offset, and the 20-pixel additions in Load leave room for that offset.
''' </summary>
Public Class Form_BuildTable
    Private myContext As BufferedGraphicsContext
    Private myBuffer As BufferedGraphics

    Private Sub Form_BuildTable_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Pixels are copied from the screen rather than redrawn, so anything covering the client
        ' area at that moment also ends up in the image; Handled stops the key from going further.
        If e.Control And e.KeyCode = Keys.C Then
            'модель в буфере обмена
            Dim g As Graphics
            Dim clentSize As Size
            Dim SaveImage As Bitmap
            Dim SaveGraph As Graphics
            Dim WinRect, ScreenRect As Rectangle
            g = Me.CreateGraphics
            clentSize = Me.ClientSize
            SaveImage = New Bitmap(clentSize.Width, clentSize.Height, g)
            SaveGraph = Graphics.FromImage(SaveImage)
            WinRect = Me.ClientRectangle
            ScreenRect = Me.RectangleToScreen(WinRect)
            SaveGraph.CopyFromScreen(ScreenRect.X, ScreenRect.Y, _
                                      0, 0, clentSize)
            Clipboard.SetImage(SaveImage)
            SaveGraph.Dispose()
            e.Handled = True
        End If
    End Sub

    Private Sub Form_BuildTable_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With no selected station there is nothing to show, so the form closes itself before any
        ' sizing.
        Dim st As user_station = Form_Main.SelectedStation
        If IsNothing(st) Then
            Me.Close()
            Exit Sub
        End If

        Font = SystemFonts.DialogFont
        Dim TableSize As Size = print.Set_BuildTable(Panel_Table.CreateGraphics, Font)
        Panel_Table.Height = TableSize.Height + 20
        Dim FormSize As New Size
        FormSize.Width = TableSize.Width + 20
        FormSize.Height = TableSize.Height + 20

        Me.ClientSize = FormSize
        StartPosition = FormStartPosition.CenterScreen
        Me.Text = xr.Localize.Text("[3,31]: ") & st.Name
        ' Centres this form on the main form: with the main form at Top 100 and Height 600 and
        ' this form 200 high, Top becomes 100 + (600 − 200)/2 = 300.
        Me.Top = Form_Main.Top + (Form_Main.Height - Me.Height) / 2
        Me.Left = Form_Main.Left + (Form_Main.Width - Me.Width) / 2
    End Sub


    Private Sub Panel_Table_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel_Table.Paint
        myContext = BufferedGraphicsManager.Current
        ' Drawing into an off-screen buffer and rendering it once keeps the table from flickering
        ' while it is painted.
        myBuffer = myContext.Allocate(e.Graphics, _
              Panel_Table.DisplayRectangle)
        Dim g As Graphics = myBuffer.Graphics
        g.Clear(Color.White)
        Call print.Draw_BuildTable(g, 10, 10, Panel_Table.Font, True)
        myBuffer.Render(e.Graphics)
        myBuffer.Dispose()
        myContext.Dispose()
    End Sub
End Class
