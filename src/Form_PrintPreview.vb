''' <summary>
''' Previews the pages set up in the main form's print settings, one at a time, scaled to fit a
''' panel. Load runs the layout routine those settings choose. Activated and Shown fill the page
''' list and start at page 1. Every repaint goes through CreatePreview, which draws the current page
''' into a bitmap and scales it onto the panel. CurrentPage is the state shared by the buttons, the
''' combo box and painting; it is 1-based, so combo index 0 is page 1.
''' </summary>
Public Class Form_PrintPreview
    Private myContext As BufferedGraphicsContext
    Private myBuffer As BufferedGraphics
    Private PrintSettings As print_setting = Form_Main.PrintSettings
    Private PreviewSettings As print.PreviewPage
    ''' <summary>
    ''' Starts at 0 and is set to 1 by Activated or Shown.
    ''' </summary>
    Private CurrentPage As Integer = 0

    Private Sub CreatePreview(ByVal g As Graphics)
        Dim page_size As SizeF = PrintSettings.Printer.PageSize
        Dim x As Integer = g.VisibleClipBounds.Width
        Dim y As Integer = g.VisibleClipBounds.Height
        ' The scale fits the page plus a 20-unit margin into the visible area, and the smaller
        ' ratio wins so both sides fit: for a 600x800 area and an 827x1169 page, 600/847 ≈ 0.708
        ' and 800/1189 ≈ 0.673, so 0.673 is used.
        Dim scale1 As Single = (x) / (page_size.Width + 20)
        Dim scale2 As Single = (y) / (page_size.Height + 20)
        If scale1 <= scale2 Then
            PreviewSettings.Scale = scale1
        Else
            PreviewSettings.Scale = scale2
        End If

        ' Centres the scaled page: with the figures above, dx = (600 − 827×0.673)/2 ≈ 22 and dy =
        ' (800 − 1169×0.673)/2 ≈ 7.
        PreviewSettings.dx = (x - page_size.Width * PreviewSettings.Scale) / 2
        PreviewSettings.dy = (y - page_size.Height * PreviewSettings.Scale) / 2
        Dim m As New System.Drawing.Drawing2D.Matrix
        m.Translate(PreviewSettings.dx, PreviewSettings.dy)
        ' Scale is prepended to Translate, so a page point is scaled first and then shifted, which
        ' puts the page origin at (dx, dy).
        m.Scale(PreviewSettings.Scale, PreviewSettings.Scale)
        g.Transform = m
        ' Clear ignores the transform, so the whole buffer gets the dark grey surround.
        g.Clear(Color.DarkGray)
        g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        ' The page is laid out unscaled, and libgdiplus draws text wider under a scale, where it
        ' wraps and loses its second line; so the page is drawn unscaled and then scaled as a picture.
        Dim image As New Bitmap(CInt(page_size.Width), CInt(page_size.Height))
        Dim pg As Graphics = Graphics.FromImage(image)
        Dim pp As print_page
        print.DrawPage(pg)

        If PrintSettings.Print_Station And PrintSettings.Print_StationSettings.Table Then
            ' The table is placed at the printable area of page 1, whatever CurrentPage is.
            pp = PrintSettings.PageManager.Page(1)
            ' In parentheses the origin goes by value: Draw_BuildTable moves its ByRef dy down the
            ' table, which would otherwise move the page's printable area at every repaint.
            print.Draw_BuildTable(pg, (pp.PrintableArea.X), (pp.PrintableArea.Y), New Font("Arial", 8), PrintSettings.Printer.ColorPrint)
        Else
            ' Other layouts print the page numbered CurrentPage, the same 1-based number shown in
            ' the combo box.
            PrintSettings.PageManager.Page(CurrentPage).Print(pg, True)
        End If
        g.DrawImage(image, 0, 0)
        pg.Dispose() : image.Dispose()
        g.ResetTransform()
    End Sub

    Private Sub Panel_Preview_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel_Preview.Paint
        myContext = BufferedGraphicsManager.Current
        ' Draws through CreateGraphics instead of e.Graphics, so the page buttons and the combo
        ' box can call this handler with Nothing for both arguments.
        Dim panelGraphics As Graphics = Panel_Preview.CreateGraphics()
        myBuffer = myContext.Allocate(panelGraphics, _
              Panel_Preview.DisplayRectangle)
        Call CreatePreview(myBuffer.Graphics)
        myBuffer.Render(panelGraphics)
        myBuffer.Dispose()
        panelGraphics.Dispose()
        myContext.Dispose()
        SetButtons()
    End Sub

    Private Sub SetButtons()
        ' The previous button is disabled on the first page and the next button on the last, and
        ' the combo box is moved to match CurrentPage.
        If CurrentPage = 1 Then
            tbButton_PreviuosPage.Enabled = False
        Else
            tbButton_PreviuosPage.Enabled = True
        End If
        If CurrentPage = PrintSettings.PageManager.Pages.Count Then
            tbButton_NextPage.Enabled = False
        Else
            tbButton_NextPage.Enabled = True
        End If
        tbCombo_Pages.SelectedIndex = CurrentPage - 1
    End Sub

    Private Sub Form_PrintPreview_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated, Me.Shown
        Dim s As String
        Dim pp As print_page

        ' Activated fires every time the window regains focus, so the preview returns to page 1
        ' each time. Shown sets the first page before the first paint where Activated comes
        ' later or not at all (Mono, and no window manager).
        CurrentPage = 1
        tbCombo_Pages.Items.Clear()
        ' The build table gets a single list entry, page 1; otherwise each page adds one entry,
        ' with its Index put in place of %%1 in the localized text.
        If PrintSettings.Print_Station And PrintSettings.Print_StationSettings.Table Then
            s = Replace(xr.Localize.Text("[8,21]"), "%%1", 1)
            tbCombo_Pages.Items.Add(s)
        Else
            For Each pp In PrintSettings.PageManager.Pages
                s = Replace(xr.Localize.Text("[8,21]"), "%%1", pp.Index)
                tbCombo_Pages.Items.Add(s)
            Next
            tbCombo_Pages.SelectedIndex = CurrentPage - 1
        End If
        SetButtons()
    End Sub

    Private Sub Form_PrintPreview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = xr.Localize.Text("[3,48]")
        tbButton_Print.Text = xr.Localize.Text("[3,16]")
        ' Each group runs at most one layout routine, the first flag set in its order; the complex
        ' and station groups are checked separately.
        If PrintSettings.Print_Complex Then
            If PrintSettings.Print_ComplexSettings.Balance Then
                print.Print_Comlex_Balance(Me.CreateGraphics)
            ElseIf PrintSettings.Print_ComplexSettings.Tree Then
                print.Print_Complex_Tree(Me.CreateGraphics)
            End If
        End If
        If PrintSettings.Print_Station Then
            If PrintSettings.Print_StationSettings.Production Then
                print.Print_Station_Production(Me.CreateGraphics)
            ElseIf PrintSettings.Print_StationSettings.Tree Then
                print.Print_Station_Tree(Me.CreateGraphics)
            ElseIf PrintSettings.Print_StationSettings.Building Then
                print.Print_Station_Building(Me.CreateGraphics)
            ElseIf PrintSettings.Print_StationSettings.Table Then
                ' Arial 8 is also the font CreatePreview draws the table with, so the measured
                ' layout matches what is drawn.
                print.Set_BuildTable(Me.CreateGraphics, New Font("Arial", 8))
            End If
        End If
    End Sub

    Private Sub tbButton_NextPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbButton_NextPage.Click
        CurrentPage += 1
        Call Panel_Preview_Paint(Nothing, Nothing)
        SetButtons()
    End Sub

    Private Sub tbButton_PreviuosPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbButton_PreviuosPage.Click
        CurrentPage -= 1
        Call Panel_Preview_Paint(Nothing, Nothing)
        SetButtons()
    End Sub

    Private Sub tbCombo_Pages_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbCombo_Pages.SelectedIndexChanged
        CurrentPage = tbCombo_Pages.SelectedIndex + 1
        Call Panel_Preview_Paint(Nothing, Nothing)
        SetButtons()
    End Sub

    Private Sub Panel_Preview_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel_Preview.Resize
        ' Refresh repaints the whole panel, so CreatePreview recomputes the scale and offsets for
        ' the new size.
        Panel_Preview.Refresh()
    End Sub

    Private Sub tbButton_Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbButton_Print.Click
        Call print.DoPrint()
        ' Setting DialogResult closes the form when it was shown as a dialog.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
