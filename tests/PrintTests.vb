''' <summary>
''' Printing through the print dialog, as Button_PrintPreview opens it, on the print host's PDF
''' printer (the file is read back with poppler's tools) or to a preview controller, whose pages
''' can be counted and looked at.
''' </summary>
Public Class PrintTests
    Implements IDisposable
    ''' <summary>
    ''' Before and BeforeStation keep the selection that Program.Start made, so Dispose can put it
    ''' back.
    ''' </summary>
    Private ReadOnly Before As user_complex
    Private ReadOnly BeforeStation As user_station

    ''' <summary>
    ''' Selects a complex of two stations, every stage used, each added as Button_Accept adds a new
    ''' station (Complex_AddStation); the last one is the selected station.
    ''' </summary>
    Public Sub New()
        Program.Start()
        Before = Main.SelectedComplex
        BeforeStation = Main.SelectedStation
        ' xUnit runs the constructor before each test, so every test gets its own new two-station
        ' complex.
        Main.SelectedComplex = New user_complex With {.Name = "Print test"}
        For Each id As String In {"station_energy_macro", "station_metals_macro"}
            Dim station As user_station = user.Station_New(id)
            For Each sequence As user_sequence In station.Sequences
                For Each stage As user_stage In sequence.Stages
                    stage.Used = True
                Next
            Next
            station.Complex = Main.SelectedComplex
            ' Stations are keyed by station.Key, the key that Main.SelectedStation.Key looks them
            ' up by elsewhere.
            Main.SelectedComplex.Stations.Add(station, station.Key)
            ' Production is initialized again after each add, so it covers every station added so
            ' far.
            Main.SelectedComplex.InitializeProduction()
            ' After the loop the second macro's station, the metals one, stays selected.
            Main.SelectedStation = station
        Next
        ' The build table of the whole station, not only of its new stages.
        Main.Check_Building_ForNew.Checked = False
    End Sub

    ''' <summary>Gives the program back its selection, so the other tests find it as it was.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Main.SelectedComplex = Before
        Main.SelectedStation = BeforeStation
    End Sub

    ''' <summary>
    ''' A PreviewPrintController makes Button_Print render the pages into images in memory instead
    ''' of sending them to a printer. GetPreviewPageInfo then returns one entry per printed page.
    ''' </summary>
    Private Shared Function PrintPages(dialog As Form_Print) As Drawing.Printing.PreviewPageInfo()
        Dim controller As New Drawing.Printing.PreviewPrintController
        Main.printDoc.PrintController = controller
        dialog.Button_Print.PerformClick()
        Return controller.GetPreviewPageInfo()
    End Function

    ''' <summary>True when the page's top left corner holds anything but white.</summary>
    Private Shared Function Drawn(page As Drawing.Printing.PreviewPageInfo) As Boolean
        Dim image As Drawing.Bitmap = page.Image
        ' The scan covers a 201 by 21 pixel block, since both loop bounds are inclusive. One
        ' non-white pixel is enough to return True.
        For x As Integer = 0 To 200
            For y As Integer = 0 To 20
                If image.GetPixel(x, y).ToArgb <> Drawing.Color.White.ToArgb Then Return True
            Next
        Next
        Return False
    End Function

    ''' <summary>Runs a poppler tool and returns what it prints.</summary>
    Private Shared Function Run(command As String, arguments As String) As String
        ' RedirectStandardOutput requires UseShellExecute False. UTF-8 decoding matches
        ' pdftotext's -enc UTF-8, so localized text compares correctly.
        Dim info As New Diagnostics.ProcessStartInfo(command, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
        Using tool As Diagnostics.Process = Diagnostics.Process.Start(info)
            ' ReadToEnd blocks until the tool closes its output, so the whole result is read
            ' before the process is disposed.
            Return tool.StandardOutput.ReadToEnd()
        End Using
    End Function

    <Fact>
    Public Sub PrintDialog_ShowsTheInstalledPrinterWithItsStatus()
        ' This is the form's default instance, the one the program's own code uses.
        Dim dialog As Form_Print = XRB.My.MyProject.Forms.Form_Print
        dialog.Show()
        Try
            Assert.Equal("PDF", dialog.Combo_Printers.Text)
            ' A printer that is ready shows the localized text [8,81] as its status.
            Assert.Equal(xr.Localize.Text("[8,81]"), dialog.Label_Printer_Status.Text)
        Finally
            dialog.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PrintDialog_KeepsTheStoredLandscapeOrientation()
        ' The setting is stored before Show, so the dialog reads it as it loads.
        Main.PrintSettings.Printer.Landscape = True
        Dim dialog As Form_Print = XRB.My.MyProject.Forms.Form_Print
        dialog.Show()
        Try
            Assert.True(dialog.Check_Landscape.Checked)
            Assert.True(Main.PrintSettings.Printer.PageSize.Width > Main.PrintSettings.Printer.PageSize.Height)
        Finally
            dialog.Close()
            ' Orientation is reset in Finally so the other tests print in portrait even if an
            ' assert fails.
            Main.PrintSettings.Printer.Landscape = False
        End Try
    End Sub

    <Fact>
    Public Sub Complex_BalanceOfTwoStationsPrintsOnOnePdfPage()
        Assert.Equal(2, Main.SelectedComplex.Stations.Count)
        ' The PDF printer writes its files into a PDF folder under the HOME directory.
        Dim folder As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        ' The window starts one second back, so a file stamped within the same second as the print
        ' still counts.
        Dim since As Date = Date.Now.AddSeconds(-1)
        Dim dialog As Form_Print = XRB.My.MyProject.Forms.Form_Print
        dialog.Show()
        Try
            dialog.Tab_Print.SelectedIndex = 0
            dialog.Radio_Complex_Balance.Checked = True
            ' The standard controller sends the job to the real printer. It replaces any preview
            ' controller that an earlier test left on printDoc.
            Main.printDoc.PrintController = New Drawing.Printing.StandardPrintController
            dialog.Button_Print.PerformClick()
        Finally
            dialog.Close()
        End Try
        Dim pdf As String = Nothing
        ' The PDF appears asynchronously, so the folder is polled up to 60 times at 500 ms, about
        ' 30 s. The loop stops once pdfinfo can read a page count from the new file.
        For wait As Integer = 1 To 60
            If IO.Directory.Exists(folder) Then pdf = IO.Directory.GetFiles(folder, "*.pdf").FirstOrDefault(Function(f) IO.File.GetLastWriteTime(f) >= since)
            If pdf IsNot Nothing AndAlso Run("pdfinfo", """" & pdf & """").Contains("Pages:") Then Exit For
            Threading.Thread.Sleep(500)
        Next
        ' pdfinfo prints a line such as "Pages:          1". The \n in the pattern ends the
        ' number, so 10 or 12 do not match.
        Assert.Matches("Pages:\s+1\n", Run("pdfinfo", """" & pdf & """"))
        ' The trailing "-" makes pdftotext write the text to standard output, which Run returns.
        Dim text As String = Run("pdftotext", "-enc UTF-8 """ & pdf & """ -")
        ' The page header holds the localized label [8,22], a colon and the complex's name.
        Assert.Contains(xr.Localize.Text("[8,22]") & ":" & Main.SelectedComplex.Name, text)
    End Sub

    <Fact>
    Public Sub Station_PrintsProductionAndTableWithoutPreview()
        Dim dialog As Form_Print = XRB.My.MyProject.Forms.Form_Print
        dialog.Show()
        Try
            For Each mode As RadioButton In {dialog.Radio_S_Production, dialog.Radio_S_Table}
                ' The station tab is selected again in every pass, before the mode button is
                ' checked.
                dialog.Tab_Print.SelectedIndex = 1
                mode.Checked = True
                Dim pages As Drawing.Printing.PreviewPageInfo() = PrintPages(dialog)
                ' Each station mode must print exactly one page, and that page must have something
                ' drawn at its top left corner.
                Assert.Equal(1, pages.Length)
                Assert.True(Drawn(pages(0)))
            Next
        Finally
            dialog.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Station_TablePreviewOpensOnItsPageAndStaysAtTheTop()
        Dim dialog As Form_Print = XRB.My.MyProject.Forms.Form_Print
        Dim preview As Form_PrintPreview = XRB.My.MyProject.Forms.Form_PrintPreview
        dialog.Show()
        Try
            dialog.Tab_Print.SelectedIndex = 1
            dialog.Radio_S_Table.Checked = True
            preview.Show()
            ' DoEvents lets the preview's pending load and layout messages run. Refresh then
            ' paints the panel at once, so the page list and page manager are filled.
            Application.DoEvents()
            preview.Panel_Preview.Refresh()
            Assert.Equal(1, preview.tbCombo_Pages.Items.Count)
            ' The table's page opens at its top, so its printable area starts at Y 0.
            Assert.Equal(0.0F, Main.PrintSettings.PageManager(1).PrintableArea.Y)
        Finally
            preview.Close()
            dialog.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Complex_BalancePreviewShowsTheWholeTwoWordName()
        Dim dialog As Form_Print = XRB.My.MyProject.Forms.Form_Print
        Dim preview As Form_PrintPreview = XRB.My.MyProject.Forms.Form_PrintPreview
        ' A name of two words shows whether the header wraps it and keeps only its first word.
        Main.SelectedComplex.Name = "Orbit Forge"
        dialog.Show()
        Try
            dialog.Tab_Print.SelectedIndex = 0
            dialog.Radio_Complex_Balance.Checked = True
            preview.Show()
            Application.DoEvents()
            preview.Panel_Preview.Refresh()
            Dim shot As New Drawing.Bitmap(preview.Panel_Preview.Width, preview.Panel_Preview.Height)
            Using g As Drawing.Graphics = Drawing.Graphics.FromImage(shot)
                ' CopyFromScreen reads whatever is on screen, so the preview panel must be visible
                ' and not covered by another window.
                g.CopyFromScreen(preview.Panel_Preview.PointToScreen(Drawing.Point.Empty), Drawing.Point.Empty, shot.Size)
            End Using
            ' Read off the screen: the white page gives the preview's scale, and the name is the
            ' first line's green text, as wide as measured on the preview form (wrapped, only
            ' "Orbit" stayed).
            Dim white As Integer() = Enumerable.Range(0, shot.Width).Where(Function(x) shot.GetPixel(x, shot.Height \ 2).ToArgb = Drawing.Color.White.ToArgb).ToArray
            ' The white pixels along the middle row span the page on screen. Dividing their count
            ' by the page width gives pixels per page unit; for example, 425 white pixels on an
            ' 850-wide page give a scale of 0.5.
            Dim scale As Single = white.Length / Main.PrintSettings.Printer.PageSize.Width
            ' The first white pixel down the middle column marks the page's top edge.
            Dim top As Integer = Enumerable.Range(0, shot.Height).First(Function(y) shot.GetPixel(shot.Width \ 2, y).ToArgb = Drawing.Color.White.ToArgb)
            ' Only the first 12 units of the page are scanned, scaled to pixels. A pixel counts as
            ' green when G exceeds both R and B by more than 30, and its x is kept.
            Dim green As Integer() = (From x In Enumerable.Range(0, shot.Width) From y In Enumerable.Range(top, CInt(12 * scale)) Let c = shot.GetPixel(x, y) Where c.G > c.R + 30 AndAlso c.G > c.B + 30 Select x).ToArray
            Dim width As Single = preview.CreateGraphics.MeasureString(Main.SelectedComplex.Name, New Drawing.Font("Arial", 10)).Width
            ' The green span must reach at least 80% of the name's measured width. For example, a
            ' width of 80 at scale 0.5 needs at least 32 pixels.
            Assert.True(green.Max - green.Min >= 0.8 * width * scale, $"{green.Max - green.Min} px of {width * scale}")
        Finally
            preview.Close()
            dialog.Close()
        End Try
    End Sub
End Class
