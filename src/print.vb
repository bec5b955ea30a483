''' <summary>
''' Lays out and prints reports on the complex or station selected in Form_Main. Layout routines
''' measure text on a Graphics and record strings and rectangles onto print_page objects from
''' PrintSettings.PageManager, starting a new page when the next line would not fit. DoPrint resets
''' the counters, the first PrintPage event of a job runs the chosen layout, and each event prints
''' the next stored page. The table helpers share a column scheme measured from strings of zeros and
''' take the page and cursor ByRef, so callers continue below them. Build-table mode instead sizes
''' the table in Set_BuildTable and draws directly through Draw_BuildTable.
''' </summary>
Module print
    '########################
    '    Процедуры печати
    '########################
    Public Structure PreviewPage
        Dim Scale As Single
        Dim dx As Single
        Dim dy As Single
    End Structure

    ''' <summary>
    ''' Initialised from Form_Main.PrintSettings. Every routine here reads its report flags, printer
    ''' options and PageManager through this field.
    ''' </summary>
    Private PrintSettings As print_setting = Form_Main.PrintSettings    ' Настройки печати
    ''' <summary>
    ''' The helper routines below declare ByRef parameters named dx and dy. Inside those routines
    ''' the parameters hide this module-level dy, so their cursor moves never touch it.
    ''' </summary>
    Private dy, height As Integer
    ''' <summary>
    ''' Declared WithEvents on Form_Main's PrintDocument so that printDoc_PrintPage, through its
    ''' Handles clause, receives every page request of a job started by DoPrint.
    ''' </summary>
    Private WithEvents printDoc As Drawing.Printing.PrintDocument = Form_Main.printDoc
    ''' <summary>
    ''' Number of pages already sent in the current job. The next page printed is
    ''' PageManager(LastPrintingPage + 1), because the page manager is indexed from 1 here.
    ''' </summary>
    Private LastPrintingPage As Integer = 0
    ''' <summary>
    ''' Set once the first PrintPage event of a job has run the layout, so later events of the same
    ''' job print stored pages instead of rebuilding them.
    ''' </summary>
    Private PagesInitialized As Boolean = False
    ''' <summary>
    ''' Build-table metrics, written only by Set_BuildTable. iWidth is one column's width, iHeight
    ''' is one row's height including 8 units of padding, and captionHeight is the depth of the
    ''' rotated header band. The caption and body routines read them, so Set_BuildTable has to run
    ''' first with the same font.
    ''' </summary>
    Private iHeight As Integer
    Private iHeightDouble As Integer
    Private iWidth As Integer
    Private iWidthBig As Integer
    Private captionHeight As Integer
    ''' <summary>
    ''' Distinct transport types of the included build resources and upgrades, in first-seen order
    ''' and keyed by the type itself. Set_BuildTable fills it, and it fixes how many cargo columns
    ''' the build table has and their order.
    ''' </summary>
    Private Cargos As Collection

    ''' <summary>
    ''' Starts a print job. Clearing the counters makes the first page event rebuild the layout from
    ''' the current selection rather than reuse pages left from an earlier job.
    ''' </summary>
    Sub DoPrint()
        '   Пуск процедуры печати
        LastPrintingPage = 0
        PagesInitialized = False
        ' Orientation has to be set before Print(), which begins requesting pages.
        printDoc.DefaultPageSettings.Landscape = PrintSettings.Printer.Landscape
        printDoc.DocumentName = "X Rebirth build 2"
        ' Print() raises printDoc_PrintPage once per page and keeps going while the handler sets
        ' HasMorePages.
        printDoc.Print()
    End Sub

    '   Событие печати страницы
    Private Sub printDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles printDoc.PrintPage

        ' libgdiplus (Mono) draws text on a printer in points but lines in Display's hundredths of an
        ' inch; points scaled by 0.72 are hundredths of an inch for both, as Display is on a printer.
        e.Graphics.Transform = New Drawing2D.Matrix(0.72, 0, 0, 0.72, 0, 0)
        ' Point units combined with the 0.72 scale above are the units each page is printed in.
        ' The layout routines below switch to Display for their measuring.
        e.Graphics.PageUnit = GraphicsUnit.Point
        '   Проверка на первоначальную инициализацию страниц
        If Not PagesInitialized Then
            '   Список страниц не загружен - заполняем его
            '   Проверка вида печати
            '       Печать структуры комплекса
            If PrintSettings.Print_Complex Then
                ' Only one complex report is laid out. Balance wins over Tree when both are set,
                ' and with neither set no complex pages are produced.
                If PrintSettings.Print_ComplexSettings.Balance Then
                    Print_Comlex_Balance(e.Graphics)
                ElseIf PrintSettings.Print_ComplexSettings.Tree Then
                    Print_Complex_Tree(e.Graphics)
                End If
            End If

            '       Печать станции
            If PrintSettings.Print_Station Then
                ' One station report is picked, in the order Production, Tree, Building, Table.
                ' Each layout routine starts with ResetPages, so when both complex and station
                ' printing are on, the station pages replace the complex ones laid out just above.
                If PrintSettings.Print_StationSettings.Production Then
                    Print_Station_Production(e.Graphics)
                ElseIf PrintSettings.Print_StationSettings.Tree Then
                    Print_Station_Tree(e.Graphics)
                ElseIf PrintSettings.Print_StationSettings.Building Then
                    Print_Station_Building(e.Graphics)
                ElseIf PrintSettings.Print_StationSettings.Table Then
                    ' Table mode draws straight onto this event's Graphics rather than into a
                    ' page, so its drawing happens only during the first event. Set_BuildTable
                    ' creates page 1 and the table metrics; printing without a preview needs it here.
                    Set_BuildTable(e.Graphics, New Font("Arial", 8))
                    ' Set_BuildTable has just reset the manager and added one page, so index 1
                    ' exists here.
                    Dim Page As print_page = PrintSettings.PageManager(1)
                    Dim px As Single = Page.PrintableArea.X
                    Dim py As Single = Page.PrintableArea.Y
                    ' The table is drawn at the origin of this event's Graphics with the printer's
                    ' colour option. The common code below then still prints page 1, the page
                    ' Set_BuildTable created, on the same Graphics.
                    Draw_BuildTable(e.Graphics, 0, 0, New Font("Arial", 8), PrintSettings.Printer.ColorPrint)
                End If
            End If

            ' Marks the layout as done for this job; DoPrint clears the flag for the next job.
            PagesInitialized = True
        End If

        '   Печать страницы с указанным номером
        e.Graphics.PageUnit = GraphicsUnit.Point    ' the layout above sets Display
        ' The layout routines only record text and shapes on print_page objects. This call renders
        ' the next stored page onto the printer Graphics, and then the counter moves on.
        PrintSettings.PageManager(LastPrintingPage + 1).Print(e.Graphics, False)
        LastPrintingPage += 1

        '   Проверка наличия ещё страниц для печати
        If LastPrintingPage < PrintSettings.PageManager.Pages.Count Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If
    End Sub

    '   Рисование страницы
    Sub DrawPage(ByVal g As Graphics)
        '   Очерчиваем границы страницы

        Dim rect As New Rectangle
        rect.X = 0
        rect.Y = 0
        rect.Width = PrintSettings.Printer.PageSize.Width
        rect.Height = PrintSettings.Printer.PageSize.Height
        g.FillRectangle(New SolidBrush(Color.White), rect)
    End Sub
    '   Печать сводного баланса
    Sub Print_Comlex_Balance(ByVal g As Graphics)
        Dim cx As Single = 0
        Dim cy As Single = 0
        Dim Page As print_page = Nothing
        Dim Text As String = ""
        Dim Rect As New RectangleF
        Dim Sz As SizeF = New SizeF

        '   Присвоение переменных
        Dim Cplx As user_complex = Form_Main.SelectedComplex

        '   Инициализация страниц
        Dim Balance As Collection      ' Баланс
        Dim StorageS As New user.StoragesBalance    ' Забитость хранилищ
        Dim totalBalance As Long = 0
        Dim ProductLine As Long = 0

        ' Drops pages from any earlier layout and creates page 1 before anything is recorded.
        PrintSettings.PageManager.ResetPages()
        Page = PrintSettings.PageManager.NewPage()
        Dim fBoldArial10 As New Font("Arial", 10, FontStyle.Bold)
        Dim fArial10 As New Font("Arial", 10)
        '   Стринг формат

        Dim sf As New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Near}
        Dim sfCenter As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Near}
        Dim sfFar As New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Near}
        '   Название комплекса
        cx = 0
        ' Measurements are taken in Display units; printDoc_PrintPage switches back to Point
        ' before it prints.
        g.PageUnit = GraphicsUnit.Display
        Text = Localize.Text("[8,22]: ")
        Sz = g.MeasureString(Text, fBoldArial10)
        Rect = New RectangleF With {.X = cx, .Y = cy, .Width = Sz.Width, .Height = Sz.Height}
        Page.DrawString(Text, fBoldArial10, Brushes.Black, Rect, sf)
        ' The complex name starts right after the bold label, on the same line.
        cx += Sz.Width
        '   Название комплекса
        Text = Cplx.Name
        ' Limiting the width to what is left of the line lets a long name wrap. The measured
        ' height then grows with the extra lines.
        Sz = g.MeasureString(Text, fArial10, Page.PrintableArea.Width - cx, sf)
        Rect = New RectangleF With {.X = cx, .Y = cy, .Width = Sz.Width, .Height = Sz.Height}
        Page.DrawString(Text, fArial10, Brushes.Green, Rect, sf)
        ' Back to the left margin, two units below the measured name.
        cx = 0 : cy += (Sz.Height + 2)
        '   Производство
        Balance = Cplx.Productions(True)
        If Not IsNothing(Balance) Then
            ' The height of the last line drawn stands in for the next line's height when testing
            ' whether it still fits.
            If cy + Rect.Height > Page.PrintableArea.Height Then
                Page = PrintSettings.PageManager.NewPage()
                cy = 0
            End If
            '       Заголовок
            Text = Localize.Text("[2,30]: ")
            Sz = g.MeasureString(Text, fBoldArial10, Page.PrintableArea.Width - cx, sf)
            Rect = New RectangleF With {.X = cx, .Y = cy, .Width = Sz.Width, .Height = Sz.Height}
            Page.DrawString(Text, fBoldArial10, Brushes.Black, Rect, sf)
            cx += Sz.Width
            '       За какой промежуток времени
            Dim tcycle As Integer = 0
            ' Picks the span heading and tcycle, the span passed to Balance_New. When none of the
            ' three cases matches, tcycle stays 0. The Hour case uses a fixed 3600.
            Select Case user.UsedProductionTime
                Case user.UsingProductionTime.Cycle
                    ' The %%1 placeholder in the localized pattern is replaced by the formatted
                    ' user cycle time.
                    Text = Replace(Localize.Text("[6,14]"), "%%1", user.FormatTime(user_interface.UserTime))
                    tcycle = user_interface.UserTime
                Case user.UsingProductionTime.Hour
                    Text = user.FormatTime(3600)
                    tcycle = 3600
                Case user.UsingProductionTime.OtherCycle
                    Text = user.FormatTime(Cplx.ProductionTime(True))
                    tcycle = Cplx.ProductionTime(True)
            End Select
            Sz = g.MeasureString(Text, fArial10, Page.PrintableArea.Width - cx, sf)
            Rect = New RectangleF With {.X = cx, .Y = cy, .Width = Sz.Width, .Height = Sz.Height}
            Page.DrawString(Text, fArial10, Brushes.Black, Rect, sf)
            cx = 0 : cy += (Sz.Height + 2)
            ' Other carries the complex production time, which Print_ResourceGroup uses in
            ' OtherCycle mode.
            Dim tm As New user.ProductionTimes With {.Cycle = user_interface.UserTime, .Hour = 3600, .Other = Cplx.ProductionTime(True)}
            '   Вывод товаров
            If PrintSettings.Print_ComplexSettings.Wares Then
                ' Wares balance over the chosen span, sorted by balance before Print_WaresGroup
                ' lays it out.
                Dim WaresBalance As Collection = Cplx.Balance_New(tcycle, True)
                user_interface.SortBalance(WaresBalance, user_interface.SortingBalanceMethod.ByBalance)
                Print_WaresGroup(WaresBalance, Page, g, cx, cy)
                ' A 20-unit gap separates consecutive tables.
                cy += 20
            End If
            If PrintSettings.Print_ComplexSettings.Products Then
                ' ProductLine is passed ByRef and receives the money sum of the products table. It
                ' is 0 here, so after the call it holds exactly that sum.
                Print_ResourceGroup(user.WaresGroup.Products, Balance, ProductLine, StorageS, tm, Page, g, cx, cy)
                totalBalance += ProductLine
                cy += 20
            End If
            '   Сырьё
            If PrintSettings.Print_ComplexSettings.Resources Then
                Dim AllResources As Collection = Cplx.Resources(True) ' Все ресурсы
                If Not IsNothing(AllResources) Then
                    ' Reset so the resources sum is not added on top of the products sum. Example:
                    ' products 500 and resources -300 give ProductLine 500, then -300 after the
                    ' reset, and totalBalance 200.
                    ProductLine = 0
                    Print_ResourceGroup(user.WaresGroup.AllResources, AllResources, ProductLine, StorageS, tm, Page, g, cx, cy)
                    totalBalance += ProductLine
                End If
            End If
            ' The grand total appears only when both the products and the resources tables were
            ' requested. And evaluates both flags.
            If PrintSettings.Print_ComplexSettings.Products And PrintSettings.Print_ComplexSettings.Resources Then
                Print_Total_Item(Localize.Text("[99,17]"), totalBalance, g, Page, 0, cy)
            End If
        End If
    End Sub
    '   Печать структуры комплекса
    Sub Print_Complex_Tree(ByVal g As Graphics)
        ' Both start at 0, the default for Single locals.
        Dim px, py As Single
        Dim Page As print_page = Nothing
        Dim Text As String = ""
        Dim Rect As New RectangleF
        Dim Font As Font = Nothing
        Dim sf As StringFormat = Nothing
        Dim Sz As SizeF
        Dim TextBrush As System.Drawing.Brush = Nothing

        '   Присвоение переменных
        Dim Cplx As user_complex = Form_Main.SelectedComplex
        Dim St As user_station = Nothing
        Dim Sequence As user_sequence = Nothing
        Dim Stg As user_stage = Nothing
        Dim Spec As user_specialist = Nothing
        Dim SubTitle As Boolean = False
        '   Инициализация страниц
        PrintSettings.PageManager.ResetPages()
        Page = PrintSettings.PageManager.NewPage()
        ' ------------ Название комплекса ---------------
        sf = New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Near}
        Font = New Font("Arial", 10, FontStyle.Bold)
        Text = Localize.Text("[2,17]: ")
        g.PageUnit = GraphicsUnit.Display
        Sz = g.MeasureString(Text, Font)
        Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
        Page.DrawString(Text, Font, Brushes.Black, Rect, sf)
        px += Sz.Width
        Text = Cplx.Name
        Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
        Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
        Page.DrawString(Text, Font, Brushes.Green, Rect, sf)
        px = 0 : py += (Sz.Height + 3)
        For Each St In Cplx.Stations
            ' Unused stations are skipped only when OnlyUsedStations is set.
            If Not St.Used And PrintSettings.Print_ComplexSettings.OnlyUsedStations Then Continue For
            '   Проверяем, если следующая строка не будет видна целиком, то начинаем новую страницу
            If py + Rect.Height > Page.PrintableArea.Height Then
                '   Новая страница
                Page = PrintSettings.PageManager.NewPage()
                py = 0
            End If
            px = 10
            ' ------------- Область комплекса ------------
            Font = New Font("Arial", 10, FontStyle.Bold)
            Text = Localize.Text("[2,12]:")
            Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
            Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
            Page.DrawString(Text, Font, Brushes.Black, Rect, sf)
            px += Sz.Width
            ' ------------- Область комплекса ------------
            Text = Get_Lang(St.Name)
            Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
            Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
            Page.DrawString(Text, Font, Brushes.Blue, Rect, sf)
            px += Sz.Width
            Font = New Font("Arial", 10)
            '   Проверяем, использованна ли станция?
            If St.Used Then
                '   Да, использованна. Смотрим свойства направления спутника
                If Not IsNothing(St.Buildcon) Then
                    '   Есть расположение
                    Text = Get_Lang(St.Cluster.Name) & " > " & Get_Lang(St.Sector.Name) & " > " & Get_Lang(St.Zone.Name)
                    Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
                    Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
                    Page.DrawString(Text, Font, Brushes.Black, Rect, sf)
                End If
            Else
                Font = New Font("Arial", 10, FontStyle.Bold)
                Text = Localize.Text("[5,22]")
                Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
                Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
                Page.DrawString(Text, Font, Brushes.DarkRed, Rect, sf)
            End If
            ' Advances by the last measured text: the location, the unused label, or the station
            ' name when a used station has no Buildcon.
            py += Sz.Height + 3
            If PrintSettings.Print_ComplexSettings.StationTree Then
                '   Печатаем структуру спутника с помощью итератора
                SubTitle = False
                If Not IsNothing(St.Specialists) Then
                    For Each Spec In St.Specialists
                        ' The specialist with Id "engineer" is never listed.
                        If Spec.Id = "engineer" Then Continue For
                        If Not Spec.Used And PrintSettings.Print_ComplexSettings.OnlyUsedStationItems Then Continue For
                        If Not SubTitle Then
                            '   Вывод заголовка секции
                            If py + Rect.Height > Page.PrintableArea.Height Then
                                Page = PrintSettings.PageManager.NewPage()
                                py = 0
                            End If
                            px = 30
                            Font = New Font("Arial", 10, FontStyle.Bold)
                            Text = Localize.Text("[5,16]:")
                            Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
                            Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
                            Page.DrawString(Text, Font, Brushes.Green, Rect, sf)
                            py += Sz.Height + 3
                            SubTitle = True
                        End If
                        If py + Rect.Height > Page.PrintableArea.Height Then
                            '   Новая страница
                            Page = PrintSettings.PageManager.NewPage()
                            py = 0
                        End If
                        px = 50
                        Text = Spec.Name
                        ' Keeps the part before the first "(". For "Abc (d)" InStr gives 5, so Mid
                        ' keeps "Abc ", which then becomes "Abc : ". A name starting with "("
                        ' becomes empty.
                        If InStr(Text, "(") Then Text = Mid(Text, 1, InStr(Text, "(") - 1)
                        Text &= ": "
                        Font = New Font("Arial", 10)
                        Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
                        Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
                        Page.DrawString(Text, Font, Brushes.Black, Rect, sf)
                        px += Sz.Width
                        If Spec.Used Then
                            TextBrush = Brushes.Green
                            Text = user.Specialist_GetEffects(Spec)
                        Else
                            TextBrush = Brushes.DarkRed
                            Text = Localize.Text("[5,26]")
                        End If
                        Font = New Font("Arial", 10, FontStyle.Bold)
                        Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
                        Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
                        Page.DrawString(Text, Font, TextBrush, Rect, sf)
                        py += Sz.Height + 3
                    Next
                End If

                ' Sequences are fetched by letter, A for the first; the Choose list covers twenty
                ' letters.
                For ind As Integer = 1 To St.Sequences.Count
                    Dim seqs As String = Choose(ind, "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T")
                    Sequence = St(seqs)
                    Dim Title As String = seqs & ". " & Sequence.Name
                    SubTitle = False
                    For sti As Integer = 1 To Sequence.Stages.Count
                        ' Stages are read by their 1-based position within the sequence.
                        Stg = Sequence(sti)
                        If Not Stg.Used And PrintSettings.Print_ComplexSettings.OnlyUsedStationItems Then Continue For
                        If Not SubTitle Then
                            '   Проверяем, если следующая строка не будет видна целиком, то начинаем новую страницу
                            If py + Rect.Height > Page.PrintableArea.Height Then
                                Page = PrintSettings.PageManager.NewPage()
                                py = 0
                            End If
                            px = 30
                            Font = New Font("Arial", 10, FontStyle.Bold)
                            Text = Title
                            Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
                            Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
                            Page.DrawString(Text, Font, Brushes.Green, Rect, sf)
                            py += Sz.Height + 3
                            SubTitle = True
                        End If
                        '   Проверяем, если следующая строка не будет видна целиком, то начинаем новую страницу
                        If py + Rect.Height > Page.PrintableArea.Height Then
                            Page = PrintSettings.PageManager.NewPage()
                            py = 0
                        End If
                        px = 50
                        Font = New Font("Arial", 10)
                        ' A localized stage label followed by the stage's own Index.
                        Text = Localize.Text("[7,52] ") & CStr(Stg.Index) & ": "
                        Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
                        Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
                        Page.DrawString(Text, Font, Brushes.Black, Rect, sf)
                        px += Sz.Width
                        If Stg.Used Then
                            TextBrush = Brushes.Green
                            Text = Localize.Text("[5,25]")
                        Else
                            TextBrush = Brushes.DarkRed
                            Text = Localize.Text("[5,26]")
                        End If
                        Font = New Font("Arial", 10, FontStyle.Bold)
                        Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
                        Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
                        Page.DrawString(Text, Font, TextBrush, Rect, sf)
                        py += Sz.Height + 3
                    Next
                Next
            End If
        Next
    End Sub
    '   Печать баланса станции
    Sub Print_Station_Production(ByVal g As Graphics)
        Dim px As Single = 0, py As Single = 0
        Dim Page As print_page = Nothing
        Dim Text As String = ""
        Dim Rect As New RectangleF
        Dim Font As Font = Nothing
        Dim sf As StringFormat = Nothing
        Dim Sz As SizeF

        '   Присвоение переменных
        Dim St As user_station = Form_Main.SelectedStation
        Dim time As Integer = Form_Main.SelectedComplex.ProductionTime(True)
        ' Unlike the complex report, the Other span here is the station's own production time.
        Dim Times As New user.ProductionTimes With {.Cycle = user_interface.UserTime, .Hour = 3600, .Other = St.ProductionTime(True)}

        '   Инициализация страниц
        Dim Balance As Collection      ' Баланс
        Dim StorageS As New user.StoragesBalance    ' Забитость хранилищ
        Dim totalBalance As Long = 0
        Dim ProductLine As Long = 0

        PrintSettings.PageManager.ResetPages()
        Page = PrintSettings.PageManager.NewPage()
        '   Стринг формат
        sf = New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center}
        ' ------------ Название станции -----------------
        Font = New Font("Arial", 10, FontStyle.Bold)
        Text = Localize.Text("[7,15]:")
        g.PageUnit = GraphicsUnit.Display
        Sz = g.MeasureString(Text, Font)
        Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
        Page.DrawString(Text, Font, Brushes.Black, Rect, sf)
        px += Sz.Width
        Text = St.Name
        Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
        Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
        Page.DrawString(Text, Font, Brushes.Green, Rect, sf)
        px = 0 : py += (Sz.Height + 3)
        ' If this is Nothing, every section below is skipped, including storages.
        Balance = St.Products(True)

        ' ------------ Производство ---------------------
        '   Проверяем, если степень или производство не были рассчитаны, то прерываем формирование производства
        If Not IsNothing(Balance) Then
            If py + Rect.Height > Page.PrintableArea.Height Then
                Page = PrintSettings.PageManager.NewPage()
                py = 0
            End If
            ' The heading still uses the bold title font; the regular font is set only for the
            ' span text after it.
            Text = Localize.Text("[2,30]: ")
            Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
            Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
            Page.DrawString(Text, Font, Brushes.Black, Rect, sf)
            px += Sz.Width
            '   Единица времени
            Dim tcycle As Integer = 0
            ' The heading and the wares table follow user_interface.SelectedTime, while
            ' Print_ResourceGroup computes its rates from user.UsedProductionTime.
            Select Case user_interface.SelectedTime
                Case user_interface.SelectedTimes.Cycle
                    Text = Replace(Localize.Text("[6,14]"), "%%1", user.FormatTime(user_interface.UserTime))
                    tcycle = user_interface.UserTime
                Case user_interface.SelectedTimes.Hour
                    Text = user.FormatTime(3600)
                    tcycle = 3600
                Case user_interface.SelectedTimes.Other
                    ' The Other case adds the station's production time in parentheses after its
                    ' label.
                    Text = Localize.Text("[6,17] ") & "(" & user.FormatTime(St.ProductionTime(True)) & ")"
                    tcycle = St.ProductionTime(True)
            End Select
            Font = New Font("Arial", 10)
            Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
            Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
            Page.DrawString(Text, Font, Brushes.Black, Rect, sf)
            px = 0 : py += (Sz.Height + 2)

            '       Вывод товаров
            Dim Resources As Collection
            If PrintSettings.Print_StationSettings.Wares Then
                ' Station wares for tcycle, sorted by balance before printing.
                Resources = St.Balance_New(tcycle, False, True)
                user_interface.SortBalance(Resources, user_interface.SortingBalanceMethod.ByBalance)
                Print_WaresGroup(Resources, Page, g, px, py)
                py += 20
            End If
            '       Вывод продукции
            If PrintSettings.Print_StationSettings.Products Then
                ' ProductLine is 0 here, so after the ByRef call it holds the products sum.
                Print_ResourceGroup(user.WaresGroup.Products, Balance, ProductLine, StorageS, Times, Page, g, px, py)
                totalBalance += ProductLine
            End If
            '       Вывод сырья
            Dim PrimaryRes As Collection
            PrimaryRes = St.Primary(True)
            ' Primary(True) is evaluated even when resources are not requested. The 20-unit gap
            ' before this table is added only if a products table precedes it.
            If Not IsNothing(PrimaryRes) And PrintSettings.Print_StationSettings.Resources Then
                If PrintSettings.Print_StationSettings.Products Then
                    py += 20
                End If
                ProductLine = 0
                Print_ResourceGroup(user.WaresGroup.PrimaryResources, PrimaryRes, ProductLine, StorageS, Times, Page, g, px, py)
                totalBalance += ProductLine
            End If
            Dim SecondaryRes As Collection
            SecondaryRes = St.Secondary(True)
            If Not IsNothing(SecondaryRes) And PrintSettings.Print_StationSettings.Resources Then
                ' The secondary table gets its 20-unit gap whether or not a table precedes it.
                py += 20
                ProductLine = 0
                Print_ResourceGroup(user.WaresGroup.SecondaryResources, SecondaryRes, ProductLine, StorageS, Times, Page, g, px, py)
                totalBalance += ProductLine
            End If
            If PrintSettings.Print_StationSettings.Products And PrintSettings.Print_StationSettings.Resources Then
                Print_Total_Item(Localize.Text("[99,17]"), totalBalance, g, Page, 0, py)
            End If
            ' ------------ Хранилища и ёмкость ---------------------
            If PrintSettings.Print_StationSettings.Storages Then
                ' StorageS now holds the net volume per transport type, summed by
                ' Print_ResourceGroup over included lines: produced volume counts as positive and
                ' consumed volume as negative.
                py += 20
                Dim Storage As Collection = St.Storages
                Print_Storages_Caption(g, Page, 0, py)
                If Not IsNothing(Storage) Then
                    For Each ws As xr_part_cargobay In Storage
                        '           Проверка на наличие в расчётах текущего вида груза
                        Dim Busyness As Integer = 0
                        ' Each bay takes the accumulated volume of its type and zeroes it, so only
                        ' the first bay of a type shows the demand. Example: container 1200 with
                        ' two container bays gives 1200, then 0. The three energy-like names share
                        ' one counter.
                        Select Case ws.Type
                            Case "container"
                                Busyness = StorageS.Container
                                StorageS.Container = 0
                            Case "bulk"
                                Busyness = StorageS.Bulk
                                StorageS.Bulk = 0
                            Case "liquid"
                                Busyness = StorageS.Liquid
                                StorageS.Liquid = 0
                            Case "energy", "energy fuel", "fuel"
                                Busyness = StorageS.Energy
                                StorageS.Energy = 0
                        End Select
                        ' Prints the bay's type, its share of the volume and its Cargo capacity.
                        Print_Storages_Item(ws.Type, Busyness, ws.Cargo, g, Page, 0, py)
                    Next
                End If
                ' Any type still non-zero had no matching bay and is printed as a warning row.
                ' Example: liquid 300 with no liquid bay gives one such row.
                If StorageS.Container <> 0 Then Print_Storages_NonExitItem("container", StorageS.Container, g, Page, 0, py)
                If StorageS.Bulk <> 0 Then Print_Storages_NonExitItem("bulk", StorageS.Bulk, g, Page, 0, py)
                If StorageS.Liquid <> 0 Then Print_Storages_NonExitItem("liquid", StorageS.Liquid, g, Page, 0, py)
                If StorageS.Energy <> 0 Then Print_Storages_NonExitItem("energy", StorageS.Energy, g, Page, 0, py)
            End If
        End If
    End Sub
    '   Печать структуры станции
    Sub Print_Station_Tree(ByVal g As Graphics)
        Dim px, py As Single
        Dim Page As print_page = Nothing
        Dim Text As String = ""
        Dim Rect As New RectangleF
        Dim Font As Font = Nothing
        Dim sf As StringFormat = Nothing
        Dim Sz As SizeF
        Dim TextBrush As System.Drawing.Brush = Nothing

        '   Присвоение переменных
        Dim Cplx As user_complex = Form_Main.SelectedComplex
        Dim St As user_station = Form_Main.SelectedStation
        Dim Sequence As user_sequence = Nothing
        Dim Stg As user_stage = Nothing
        Dim Spec As user_specialist = Nothing
        Dim SubTitle As Boolean = False
        '   Инициализация страниц
        PrintSettings.PageManager.ResetPages()
        Page = PrintSettings.PageManager.NewPage()
        ' ------------ Название станции ---------------
        sf = New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Near}
        Font = New Font("Arial", 10, FontStyle.Bold)
        Text = Localize.Text("[2,18]: ")
        g.PageUnit = GraphicsUnit.Display
        Sz = g.MeasureString(Text, Font)
        Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
        Page.DrawString(Text, Font, Brushes.Black, Rect, sf)
        px += Sz.Width
        Text = St.Name
        Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
        Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
        Page.DrawString(Text, Font, Brushes.Green, Rect, sf)
        px = 0 : py += (Sz.Height + 3)

        '   Печатаем задействованных специалистов с помощью итератора
        For Each Spec In St.Specialists
            ' OnlyUsed drops unused specialists; the engineer is dropped in every case.
            If Not Spec.Used And PrintSettings.Print_StationSettings.OnlyUsed Then Continue For
            If Spec.Id = "engineer" Then Continue For
            If Not SubTitle Then
                '   Вывод заголовка секции
                If py + Rect.Height > Page.PrintableArea.Height Then
                    Page = PrintSettings.PageManager.NewPage()
                    py = 0
                End If
                px = 30
                Font = New Font("Arial", 10, FontStyle.Bold)
                Text = Localize.Text("[5,16]:")
                Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
                Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
                Page.DrawString(Text, Font, Brushes.Green, Rect, sf)
                py += Sz.Height + 3
                SubTitle = True
            End If
            If py + Rect.Height > Page.PrintableArea.Height Then
                '   Новая страница
                Page = PrintSettings.PageManager.NewPage()
                py = 0
            End If
            px = 50
            Text = Spec.Name
            If InStr(Text, "(") Then Text = Mid(Text, 1, InStr(Text, "(") - 1)
            Text &= ": "
            Font = New Font("Arial", 10)
            Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
            Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
            Page.DrawString(Text, Font, Brushes.Black, Rect, sf)
            px += Sz.Width
            If Spec.Used Then
                TextBrush = Brushes.Green
                Text = user.Specialist_GetEffects(Spec)
            Else
                TextBrush = Brushes.DarkRed
                Text = Localize.Text("[5,26]")
            End If
            Font = New Font("Arial", 10, FontStyle.Bold)
            Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
            Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
            Page.DrawString(Text, Font, TextBrush, Rect, sf)
            py += Sz.Height + 3
        Next
        ' Sequence letters map as in the complex tree, A for the first, up to twenty.
        For ind As Integer = 1 To St.Sequences.Count
            Dim seqs As String = Choose(ind, "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T")
            Sequence = St(seqs)
            Dim Title As String = seqs & ". " & Sequence.Name
            SubTitle = False
            For sti As Integer = 1 To Sequence.Stages.Count
                Stg = Sequence(sti)
                ' OnlyUsed also drops unused stages here.
                If Not Stg.Used And PrintSettings.Print_StationSettings.OnlyUsed Then Continue For
                If Not SubTitle Then
                    '   Проверяем, если следующая строка не будет видна целиком, то начинаем новую страницу
                    If py + Rect.Height > Page.PrintableArea.Height Then
                        Page = PrintSettings.PageManager.NewPage()
                        py = 0
                    End If
                    px = 30
                    Font = New Font("Arial", 10, FontStyle.Bold)
                    Text = Title
                    Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
                    Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
                    Page.DrawString(Text, Font, Brushes.Green, Rect, sf)
                    py += Sz.Height + 3
                    SubTitle = True
                End If
                '   Проверяем, если следующая строка не будет видна целиком, то начинаем новую страницу
                If py + Rect.Height > Page.PrintableArea.Height Then
                    Page = PrintSettings.PageManager.NewPage()
                    py = 0
                End If
                px = 50
                Font = New Font("Arial", 10)
                Text = Localize.Text("[7,52] ") & CStr(Stg.Index) & ": "
                Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
                Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
                Page.DrawString(Text, Font, Brushes.Black, Rect, sf)
                px += Sz.Width
                If Stg.Used Then
                    TextBrush = Brushes.Green
                    Text = Localize.Text("[5,25]")
                Else
                    TextBrush = Brushes.DarkRed
                    Text = Localize.Text("[5,26]")
                End If
                Font = New Font("Arial", 10, FontStyle.Bold)
                Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
                Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
                Page.DrawString(Text, Font, TextBrush, Rect, sf)
                py += Sz.Height + 3

                '   Печатаем компоненты спутника, вошедшие в терракад
                If PrintSettings.Print_StationSettings.Components Then
                    '   Затребованные компоненты
                    Dim RequiredStage As xr_stage = user.Station_GetById(St.Id)(seqs)(CStr(sti))
                    ' RequiredStage comes from the station definition found by St.Id, keyed by
                    ' sequence letter and then by the stage number as a string. Its components are
                    ' read by their 1-based position.
                    For ci As Integer = 1 To RequiredStage.Components.Count
                        Dim RComponent As xr_component = RequiredStage(ci)
                        ' Only components whose Name contains "{" are printed.
                        If InStr(RComponent.Name, "{") Then
                            Select Case RComponent.ComponentClass
                                ' Production components print their name, the first product's
                                ' Effect as a percentage and all product names, when
                                ' FabricComponents allows it.
                                Case "production"
                                    ' Проверим на разрешение выводить компоненты завода
                                    If Not PrintSettings.Print_StationSettings.FabricComponents Then Continue For
                                    If py + Rect.Height > Page.PrintableArea.Height Then
                                        Page = PrintSettings.PageManager.NewPage()
                                        py = 0
                                    End If
                                    px = 70
                                    TextBrush = Brushes.DarkSalmon
                                    '   Выводим название и свойство
                                    Font = New Font("Arial", 10, FontStyle.Bold)
                                    Text = Get_Lang(RComponent.Name) & ":"
                                    Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
                                    Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
                                    Page.DrawString(Text, Font, TextBrush, Rect, sf)
                                    px += Sz.Width
                                    '   Выписываем производимые товары
                                    Dim CmpProducts As Collection = user.Component_Products(St, RComponent)
                                    ' CmpProducts(1) is the first entry of the 1-based Collection;
                                    ' its Effect is printed with a % sign.
                                    Text = CType(CmpProducts(1), user_product).Effect & "%"
                                    Font = New Font("Arial", 10)
                                    Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
                                    Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
                                    Page.DrawString(Text, Font, Brushes.Black, Rect, sf)
                                    px += Sz.Width
                                    Text = ""
                                    ' Joins the product names with ", ", so two wares named A and
                                    ' B give "A, B". Len(Text) is non-zero, and so True, once the
                                    ' first name is in.
                                    For Each Producted As user_product In CmpProducts
                                        If Len(Text) Then
                                            Text &= ", " & Get_Lang(Producted.Ware.Name)
                                        Else
                                            Text = Get_Lang(Producted.Ware.Name)
                                        End If
                                    Next
                                    Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
                                    Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
                                    Page.DrawString(Text, Font, Brushes.Blue, Rect, sf)
                                    px += Sz.Width
                                    py += Sz.Height + 3
                                Case "storage"
                                    ' Storage components print only when StorageComponents is set.
                                    If Not PrintSettings.Print_StationSettings.StorageComponents Then Continue For
                                    If py + Rect.Height > Page.PrintableArea.Height Then
                                        Page = PrintSettings.PageManager.NewPage()
                                        py = 0
                                    End If
                                    px = 70
                                    Font = New Font("Arial", 10, FontStyle.Bold)
                                    Text = Get_Lang(RComponent.Name) & ":"
                                    Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
                                    Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
                                    Page.DrawString(Text, Font, Brushes.Green, Rect, sf)
                                    px += Sz.Width
                                    '   Выводим хранилище, вошедшее в состав узла
                                    For Each Part In RComponent.Parts
                                        ' Only the first cargo bay among the parts is described;
                                        ' Exit For stops the search there.
                                        If TypeOf (Part) Is xr_part_cargobay Then
                                            Dim Bay As xr_part_cargobay = Part
                                            Text = Bay.GetTypeName & " "
                                            ' The format groups digits in threes with spaces, and
                                            ' Trim drops the leading ones, so 45000 prints as "45
                                            ' 000 m³".
                                            Text &= Trim(Format(Bay.Cargo, "### ### ###")) & " m³"
                                            Select Case Bay.Type
                                                Case "container"
                                                    TextBrush = Brushes.Black
                                                Case "bulk"
                                                    TextBrush = Brushes.Sienna
                                                Case "liquid"
                                                    TextBrush = Brushes.SteelBlue
                                                ' The three energy-like type names share one colour,
                                                ' as they share one counter elsewhere; other types
                                                ' are grey.
                                                Case "energy", "energy fuel", "fuel"
                                                    TextBrush = Brushes.DarkOrange
                                                Case Else
                                                    TextBrush = Brushes.LightGray
                                            End Select
                                            Exit For
                                        End If
                                    Next
                                    Font = New Font("Arial", 10)
                                    Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
                                    Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
                                    Page.DrawString(Text, Font, TextBrush, Rect, sf)
                                    px += Sz.Width
                                    py += Sz.Height + 3
                                Case Else
                                    ' Components of any other class print only when
                                    ' OtherComponents is set.
                                    If Not PrintSettings.Print_StationSettings.OtherComponents Then Continue For
                                    If py + Rect.Height > Page.PrintableArea.Height Then
                                        Page = PrintSettings.PageManager.NewPage()
                                        py = 0
                                    End If
                                    px = 70
                                    Text = ""
                                    Select Case RComponent.ComponentClass
                                        Case "destructible"
                                            ' The component with this exact Id is dark red with no
                                            ' colon. Other destructibles get a black name followed
                                            ' by ":".
                                            If RComponent.Id = "struct_econ_science_weaponplatform_macro" Then
                                                TextBrush = Brushes.DarkRed
                                            Else
                                                TextBrush = Brushes.Black
                                                Text = ":"
                                            End If
                                        ' Drone launch pads and radars get their own colours.
                                        Case "dronelaunchpad"
                                            TextBrush = Brushes.MediumVioletRed
                                        Case "radar"
                                            TextBrush = Brushes.DarkMagenta
                                    End Select
                                    Font = New Font("Arial", 10, FontStyle.Bold)
                                    ' Text holds "" or ":" from the class switch, so the name goes
                                    ' in front of it.
                                    Text = Get_Lang(RComponent.Name) & Text
                                    Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
                                    Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
                                    Page.DrawString(Text, Font, TextBrush, Rect, sf)
                                    px += Sz.Width
                                    ' Destructibles with a positive Efficiency add a bonus after
                                    ' the name.
                                    If RComponent.ComponentClass = "destructible" And RComponent.Efficiency > 0 Then
                                        ' The "0%" format multiplies by 100, so 0.25 prints as
                                        ' "+25%".
                                        Text = "+" & Format(RComponent.Efficiency, "0%")
                                        Font = New Font("Arial", 10)
                                        Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
                                        Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
                                        Page.DrawString(Text, Font, TextBrush, Rect, sf)
                                        px += Sz.Width
                                    End If
                                    py += Sz.Height + 3
                            End Select
                        End If
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Lays out the build-cost report for the selected station: build resources and upgrades tables
    ''' priced by the chosen price source, combined totals, and a cargo table. The cargo table shows
    ''' the volumes those tables accumulated per transport type.
    ''' </summary>
    Sub Print_Station_Building(ByVal g As Graphics)
        Dim px, py As Single    ' Координаты формирования страницы первичные и вторичные (рабочие)
        Dim Page As print_page = Nothing
        Dim Text As String = ""
        Dim Rect As New RectangleF
        Dim Font As Font = Nothing
        Dim sf As StringFormat = Nothing
        Dim Sz As SizeF

        '   Присвоение переменных
        Dim St As user_station = Form_Main.SelectedStation   ' Указатель на станцию   
        Dim Cplx As user_complex = Form_Main.SelectedComplex
        Dim time As Integer = Cplx.ProductionTime(True)

        '   Инициализация страниц
        Dim StorageS As New user.StoragesBalance        ' Забитость хранилищ
        Dim totalBalance As Long = 0
        Dim ProductLine As Long = 0
        Dim AvBalance As New user.ProductionTimes       ' Время за которое собирается производительность

        ' With a complex production time of 0, the Cycle span falls back to the station's time.
        ' Other is the station's time either way.
        If time = 0 Then
            AvBalance = New user.ProductionTimes With {.Cycle = St.ProductionTime(True), .Hour = 3600, .Other = St.ProductionTime(True)}
        Else
            AvBalance = New user.ProductionTimes With {.Cycle = Cplx.ProductionTime(True), .Hour = 3600, .Other = St.ProductionTime(True)}
        End If

        PrintSettings.PageManager.ResetPages()
        Page = PrintSettings.PageManager.NewPage()
        sf = New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center}
        ' ------------ Название станции ---------------
        Font = New Font("Arial", 10, FontStyle.Bold)
        Text = Localize.Text("[2,20]: ")
        g.PageUnit = GraphicsUnit.Display
        Sz = g.MeasureString(Text, Font)
        Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
        Page.DrawString(Text, Font, Brushes.Black, Rect, sf)
        px += Sz.Width
        Text = St.Name
        Sz = g.MeasureString(Text, Font, Page.PrintableArea.Width - px, sf)
        Rect = New RectangleF With {.X = px, .Y = py, .Width = Sz.Width, .Height = Sz.Height}
        Page.DrawString(Text, Font, Brushes.Green, Rect, sf)
        px = 0 : py += (Sz.Height + 3)
        ' ------------------- Ресурсы ---------------------
        Dim BuildResources As Collection = Nothing
        Dim Upgrades As Collection = Nothing
        ' New-stage amounts are used only when ForNewOnly is set and the station has new stages;
        ' otherwise the full amounts are used.
        If PrintSettings.Print_StationSettings.ForNewOnly And St.HasNewStages Then
            BuildResources = St.BuildResources(True)
            Upgrades = St.Upgrades(True)
        Else
            BuildResources = St.BuildResources(False)
            Upgrades = St.Upgrades(False)
        End If
        ' Rebuilds the flag collection for the current ware list. A ware keeps its earlier
        ' UsedOnCalc. A ware missing from the old collection makes the keyed lookup throw and
        ' defaults to True. Flags for wares no longer listed are dropped.
        If Not IsNothing(BuildResources) Then
            Dim flags As New Collection()
            For Each ur As user_resource In BuildResources
                Dim used As Boolean = True
                If Not IsNothing(user.BuildResourcesFlags) Then
                    Try
                        used = user.BuildResourcesFlags(ur.Ware.Id).UsedOnCalc
                    Catch ex As Exception
                        '   Для новых товаров
                        used = True
                    End Try
                End If
                ' Collection keys must be unique, so a ware id appearing twice in the list would
                ' make Add throw.
                flags.Add(New user_calc_flag With {.UsedOnCalc = used}, ur.Ware.Id)
            Next
            user.BuildResourcesFlags = flags
        End If
        ' The same rebuild, applied to the upgrade flags.
        If Not IsNothing(Upgrades) Then
            Dim flags As New Collection()
            For Each ur As user_resource In Upgrades
                Dim used As Boolean = True
                If Not IsNothing(user.UpgradesFlags) Then
                    Try
                        used = user.UpgradesFlags(ur.Ware.Id).UsedOnCalc
                    Catch ex As Exception
                        '   Для новых товаров
                        used = True
                    End Try
                End If
                flags.Add(New user_calc_flag With {.UsedOnCalc = used}, ur.Ware.Id)
            Next
            user.UpgradesFlags = flags
        End If
        If Not IsNothing(BuildResources) And PrintSettings.Print_StationSettings.BuildResources Then
            ' totalBalance is still 0, so the ByRef sum it receives is exactly the build resources
            ' total.
            Print_ResourceGroup(user.WaresGroup.BuildResources, BuildResources, totalBalance, StorageS, AvBalance, Page, g, px, py)
        End If
        If Not IsNothing(Upgrades) And PrintSettings.Print_StationSettings.Upgrades Then
            ' A 10-unit gap, added only when a build resources table came first.
            If PrintSettings.Print_StationSettings.BuildResources Then py += 10
            ProductLine = 0
            Print_ResourceGroup(user.WaresGroup.Upgrades, Upgrades, ProductLine, StorageS, AvBalance, Page, g, px, py)
            totalBalance += ProductLine
        End If
        ' The totals appear only when both tables are requested.
        If PrintSettings.Print_StationSettings.BuildResources And PrintSettings.Print_StationSettings.Upgrades Then
            py += 1
            Print_Total_Item(Localize.Text("[99,17]"), totalBalance, g, Page, 0, py)
            ' The second total is the first times 1.15, converted back to Long, so 1 000 000
            ' becomes 1 150 000.
            Print_Total_Item(Localize.Text("[99,18]"), totalBalance * 1.15, g, Page, 0, py)
        End If
        If PrintSettings.Print_StationSettings.Cargo Then
            ' Cargo volumes come from StorageS, which Print_ResourceGroup filled from included
            ' lines only. Types with no positive volume get no row.
            If PrintSettings.Print_StationSettings.BuildResources Or PrintSettings.Print_StationSettings.Upgrades Then py += 10
            Print_Cargo_Caption(g, Page, 0, py)
            If StorageS.Container > 0 Then Print_Cargo_Item("container", StorageS.Container, g, Page, 0, py)
            If StorageS.Bulk > 0 Then Print_Cargo_Item("bulk", StorageS.Bulk, g, Page, 0, py)
            If StorageS.Liquid > 0 Then Print_Cargo_Item("liquid", StorageS.Liquid, g, Page, 0, py)
            If StorageS.Energy > 0 Then Print_Cargo_Item("energy", StorageS.Energy, g, Page, 0, py)
        End If
    End Sub


    ''' <summary>
    ''' Draws a four-column wares table of name, debit, credit and balance, with a header row on
    ''' WhiteSmoke and one row per balance item. Columns have fixed widths measured from zero
    ''' strings, not from their content. Page and dy are ByRef, so a page break here carries over to
    ''' the caller; dx ends at 0.
    ''' </summary>
    Private Sub Print_WaresGroup(ByVal Balance As Collection, ByRef Page As print_page, ByVal g As Graphics, ByRef dx As Single, ByRef dy As Single)
        '   Печать группы сырья
        Dim Cell As New Rectangle
        Dim cell_border As New Rectangle
        Dim TextBrush As System.Drawing.Brush = Nothing
        Dim BoldFont As New Font("Arial", 10, FontStyle.Bold)
        Dim NormalFont As New Font("Arial", 10, FontStyle.Regular)
        '   Стринг формат
        Dim sf As New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Near}
        Dim sfCenter As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Near}
        Dim sfFar As New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Near}
        ' The name column is as wide as 35 bold zeros, and each number column as wide as 20
        ' regular zeros, limited to the printable width.
        Dim sizeWare As SizeF = g.MeasureString(New String("0", 35), BoldFont, Page.PrintableArea.Width, sf)
        Dim sizeDebit As SizeF = g.MeasureString(New String("0", 20), NormalFont, Page.PrintableArea.Width, sfCenter)
        dx = 0
        '   Проверяем, если следующая строка не будет видна целиком, то начинаем новую страницу
        If dy + sizeWare.Height + 2 > Page.PrintableArea.Height Then
            '   Новая страница
            Page = PrintSettings.PageManager.NewPage()
            dy = 0
        End If
        ' Each cell is a border two units taller than the text, with the text box set two units
        ' down inside it.
        Cell_border = New Rectangle() With {.X = dx, .Y = dy, .Width = sizeWare.Width, .Height = sizeWare.Height + 2}
        Page.DrawRectangle(Pens.Black, Cell_border, Brushes.WhiteSmoke)
        Cell = New Rectangle() With {.X = dx, .Y = dy + 2, .Width = sizeWare.Width, .Height = sizeWare.Height}
        Page.DrawString(Localize.Text("[2,13]"), BoldFont, Brushes.Black, Cell, sf)
        dx += sizeWare.Width
        Cell_border = New Rectangle() With {.X = dx, .Y = dy, .Width = sizeDebit.Width, .Height = sizeDebit.Height + 2}
        Page.DrawRectangle(Pens.Black, Cell_border, Brushes.WhiteSmoke)
        Cell = New Rectangle() With {.X = dx, .Y = dy + 2, .Width = sizeDebit.Width, .Height = sizeDebit.Height}
        Page.DrawString(Localize.Text("[2,19]"), NormalFont, Brushes.Black, Cell, sfCenter)
        dx += sizeDebit.Width
        Cell_border = New Rectangle() With {.X = dx, .Y = dy, .Width = sizeDebit.Width, .Height = sizeDebit.Height + 2}
        Page.DrawRectangle(Pens.Black, Cell_border, Brushes.WhiteSmoke)
        Cell = New Rectangle() With {.X = dx, .Y = dy + 2, .Width = sizeDebit.Width, .Height = sizeDebit.Height}
        Page.DrawString(Localize.Text("[7,16]"), NormalFont, Brushes.Black, Cell, sfCenter)
        dx += sizeDebit.Width
        Cell_border = New Rectangle() With {.X = dx, .Y = dy, .Width = sizeDebit.Width, .Height = sizeDebit.Height + 2}
        Page.DrawRectangle(Pens.Black, Cell_border, Brushes.WhiteSmoke)
        Cell = New Rectangle() With {.X = dx, .Y = dy + 2, .Width = sizeDebit.Width, .Height = sizeDebit.Height}
        Page.DrawString(Localize.Text("[2,14]"), NormalFont, Brushes.Black, Cell, sfCenter)
        ' Row height is the number columns' height plus the 2-unit border margin.
        dy += sizeDebit.Height + 2
        For Each bi As user_balance_item In Balance
            ' Each row starts at the left edge. Whether it fits is tested with the height of the
            ' last text cell drawn.
            dx = 0
            '   Проверяем, если следующая строка не будет видна целиком, то начинаем новую страницу
            If dy + Cell.Height > Page.PrintableArea.Height Then
                '   Новая страница
                Page = PrintSettings.PageManager.NewPage()
                dy = 0
            End If
            TextBrush = Brushes.Black
            ' Colour printing uses the ware's cargo colour for its name; otherwise the name is
            ' black.
            If PrintSettings.Printer.ColorPrint Then
                TextBrush = New SolidBrush(user_interface.GetWareCargoColor(bi.Ware.Id))
            End If
            Cell_border = New Rectangle() With {.X = dx, .Y = dy, .Width = sizeWare.Width, .Height = sizeWare.Height + 2}
            Page.DrawRectangle(Pens.Black, Cell_border, Brushes.White)
            Cell = New Rectangle() With {.X = dx, .Y = dy + 2, .Width = sizeWare.Width, .Height = sizeWare.Height}
            Page.DrawString(Get_Lang(bi.Ware.Name), NormalFont, TextBrush, Cell, sf)
            dx += sizeWare.Width
            Cell_border = New Rectangle() With {.X = dx, .Y = dy, .Width = sizeDebit.Width, .Height = sizeDebit.Height + 2}
            Page.DrawRectangle(Pens.Black, Cell_border, Brushes.White)
            ' A zero debit or credit leaves its cell empty apart from the border.
            If bi.Debit <> 0 Then
                Cell = New Rectangle() With {.X = dx, .Y = dy + 2, .Width = sizeDebit.Width, .Height = sizeDebit.Height}
                TextBrush = Brushes.Black
                If PrintSettings.Printer.ColorPrint Then
                    TextBrush = Brushes.Green
                End If
                Page.DrawString(bi.DebitText, BoldFont, TextBrush, Cell, sfFar)
            End If
            dx += sizeDebit.Width
            Cell_border = New Rectangle() With {.X = dx, .Y = dy, .Width = sizeDebit.Width, .Height = sizeDebit.Height + 2}
            Page.DrawRectangle(Pens.Black, Cell_border, Brushes.White)
            If bi.Credit <> 0 Then
                Cell = New Rectangle() With {.X = dx, .Y = dy + 2, .Width = sizeDebit.Width, .Height = sizeDebit.Height}
                TextBrush = Brushes.Black
                If PrintSettings.Printer.ColorPrint Then
                    TextBrush = Brushes.DarkRed
                End If
                Page.DrawString(bi.CreditText, BoldFont, TextBrush, Cell, sfFar)
            End If
            dx += sizeDebit.Width
            Cell_border = New Rectangle() With {.X = dx, .Y = dy, .Width = sizeDebit.Width, .Height = sizeDebit.Height + 2}
            Page.DrawRectangle(Pens.Black, Cell_border, Brushes.White)
            Cell = New Rectangle() With {.X = dx, .Y = dy + 2, .Width = sizeDebit.Width, .Height = sizeDebit.Height}
            TextBrush = Brushes.Black
            If PrintSettings.Printer.ColorPrint Then
                ' In colour, the balance is green when positive, dark red when negative and grey
                ' at zero.
                Select Case bi.Balance
                    Case Is > 0
                        TextBrush = Brushes.Green
                    Case Is < 0
                        TextBrush = Brushes.DarkRed
                    Case 0
                        TextBrush = Brushes.Gray
                End Select
            End If
            Page.DrawString(bi.BalanceText, BoldFont, TextBrush, Cell, sfFar)
            dx += sizeDebit.Width
            dy += (sizeDebit.Height + 2)
        Next
        dx = 0
    End Sub
    ''' <summary>
    ''' Draws one resource table with columns for name, amount, volume and price, then a sum row,
    ''' plus a second sum times 1.15 for build groups. For each line it derives an amount for the
    ''' chosen span and prices it. Included prices go into the sum and included volumes go into
    ''' StBalance by transport type. Summary, StBalance, Page, dx and dy are ByRef and updated for
    ''' the caller.
    ''' </summary>
    Private Sub Print_ResourceGroup(ByVal ResourceType As user.WaresGroup, ByVal Resources As Collection, ByRef Summary As Long, ByRef StBalance As user.StoragesBalance, ByVal Times As user.ProductionTimes, ByRef Page As print_page, ByVal g As Graphics, ByRef dx As Single, ByRef dy As Single)
        Dim Cplx As user_complex = Form_Main.SelectedComplex        '   Указатель на комплекс
        Dim St As user_station = Form_Main.SelectedStation          '   Указатель на станцию   
        Dim text As String = ""
        Dim Cell As New Rectangle
        Dim cell_border As New Rectangle
        Dim sf As StringFormat = Nothing
        Dim Sz As SizeF                                             ' Текстовые размеры
        Dim TextBrush As System.Drawing.Brush = Nothing             ' Кисть для вывода текста
        Dim TimeNow As Integer
        If Cplx.ProductionTime(True) = 0 Then
            TimeNow = St.ProductionTime(True)
        Else
            TimeNow = Cplx.ProductionTime(True)
        End If
        Dim Line_summary As Long = 0        '   Сумма по Products
        Dim sngAvBl As Single = 0           ' Среднестатистическая производительность продукта
        ' Overwritten by the group switch below; a group not listed there keeps the User price
        ' source.
        Dim prices As user.ProductPrices = user.ProductPrices.User

        dx = 0 '   Отступ по оси OX

        Dim Font As New Font("Arial", 10, FontStyle.Bold)
        sf = New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Near}
        ' Header cell widths follow the same zero-string scheme as the wares table: 35 bold zeros
        ' for the name and 20 regular zeros for the rest.
        text = New String("0", 35)
        Sz = g.MeasureString(text, Font, Page.PrintableArea.Width - dx, sf)
        '   Проверяем, если следующая строка не будет видна целиком, то начинаем новую страницу
        If dy + Sz.Height + 2 > Page.PrintableArea.Height Then
            '   Новая страница
            Page = PrintSettings.PageManager.NewPage()
            dy = 0
        End If
        ' Each group chooses its own price setting and caption; AllResources uses the primary
        ' resources setting.
        Select Case ResourceType
            Case user.WaresGroup.Products
                prices = user.UsedProductPrice
                text = Localize.Text("[7,18]")
            Case user.WaresGroup.PrimaryResources
                prices = user.UsedPrimaryResourcesPrice
                text = Localize.Text("[7,23]")
            Case user.WaresGroup.SecondaryResources
                prices = user.UsedSecondaryResourcesPrice
                text = Localize.Text("[7,24]")
            Case user.WaresGroup.BuildResources
                prices = user.UsedBuildResourcesPrice
                text = Localize.Text("[7,37]")
                ' Build resources and upgrades rebuild their flag collection here as well, so the
                ' UsedOnCalc lookups in the row loop find every listed ware.
                If Not IsNothing(Resources) Then
                    Dim flags As New Collection()
                    For Each ur As user_resource In Resources
                        Dim used As Boolean = True
                        If Not IsNothing(user.BuildResourcesFlags) Then
                            Try
                                used = user.BuildResourcesFlags(ur.Ware.Id).UsedOnCalc
                            Catch ex As Exception
                                '   Для новых товаров
                                used = True
                            End Try
                        End If
                        flags.Add(New user_calc_flag With {.UsedOnCalc = used}, ur.Ware.Id)
                    Next
                    user.BuildResourcesFlags = flags
                End If
            Case user.WaresGroup.Upgrades
                prices = user.UsedUpgradesPrice
                text = Localize.Text("[7,38]")
                If Not IsNothing(Resources) Then
                    Dim flags As New Collection()
                    For Each ur As user_resource In Resources
                        Dim used As Boolean = True
                        If Not IsNothing(user.UpgradesFlags) Then
                            Try
                                used = user.UpgradesFlags(ur.Ware.Id).UsedOnCalc
                            Catch ex As Exception
                                '   Для новых товаров
                                used = True
                            End Try
                        End If
                        flags.Add(New user_calc_flag With {.UsedOnCalc = used}, ur.Ware.Id)
                    Next
                    user.UpgradesFlags = flags
                End If
            ' AllResources shares the primary price setting but has its own caption.
            Case user.WaresGroup.AllResources
                prices = user.UsedPrimaryResourcesPrice
                text = Localize.Text("[7,19]")
        End Select
        Cell_border = New Rectangle() With {.X = dx, .Y = dy, .Width = Sz.Width, .Height = Sz.Height + 2}
        Page.DrawRectangle(Pens.Black, Cell_border, Brushes.WhiteSmoke)
        Cell = New Rectangle() With {.X = dx, .Y = dy + 2, .Width = Sz.Width, .Height = Sz.Height}
        Page.DrawString(text, Font, Brushes.Black, Cell, sf)
        dx += Sz.Width
        Font = New Font("Arial", 10)
        sf = New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Near}

        ' The three value headers share one width and are centred.
        text = New String("0", 20)
        Sz = g.MeasureString(text, Font, Page.PrintableArea.Width - dx, sf)
        Cell_border = New Rectangle() With {.X = dx, .Y = dy, .Width = Sz.Width, .Height = Sz.Height + 2}
        Page.DrawRectangle(Pens.Black, Cell_border, Brushes.WhiteSmoke)
        text = Localize.Text("[7,20]")
        Cell = New Rectangle() With {.X = dx, .Y = dy + 2, .Width = Sz.Width, .Height = Sz.Height}
        Page.DrawString(text, Font, Brushes.Black, Cell, sf)
        dx += Sz.Width
        Cell_border = New Rectangle() With {.X = dx, .Y = dy, .Width = Sz.Width, .Height = Sz.Height + 2}
        Page.DrawRectangle(Pens.Black, Cell_border, Brushes.WhiteSmoke)
        text = Localize.Text("[7,21]")
        Cell = New Rectangle() With {.X = dx, .Y = dy + 2, .Width = Sz.Width, .Height = Sz.Height}
        Page.DrawString(text, Font, Brushes.Black, Cell, sf)
        dx += Sz.Width
        Cell_border = New Rectangle() With {.X = dx, .Y = dy, .Width = Sz.Width, .Height = Sz.Height + 2}
        Page.DrawRectangle(Pens.Black, Cell_border, Brushes.WhiteSmoke)
        ' The price column heading names the price source in use.
        Select Case prices
            Case user.ProductPrices.User
                text = Localize.Text("[99,11]")
            Case user.ProductPrices.Min
                text = Localize.Text("[99,12]")
            Case user.ProductPrices.Average
                text = Localize.Text("[99,13]")
            Case user.ProductPrices.Max
                text = Localize.Text("[99,14]")
            Case user.ProductPrices.OnShipYard
                text = Localize.Text("[99,15]")
        End Select
        Cell = New Rectangle() With {.X = dx, .Y = dy + 2, .Width = Sz.Width, .Height = Sz.Height}
        Page.DrawString(text, Font, Brushes.Black, Cell, sf)
        dy += Sz.Height + 2

        '           Создаём новый список выводимых ресурсов
        For Each sr In Resources
            ' sr is late-bound. Each entry is read for Ware and Amount, and, in the rate groups,
            ' for Time.
            Dim ResourceName As String = Get_Lang(sr.Ware.Name)
            Dim Line_Balance As Single = 0                                          '   Производительность линии производства с учетом производственного времени
            Dim Line_Used As Boolean = True                                         '   Используется ли для потребления
            Select Case ResourceType
                Case user.WaresGroup.Products, user.WaresGroup.PrimaryResources, user.WaresGroup.SecondaryResources, user.WaresGroup.AllResources
                    '   Считаем средневзвешенное колическтво в час
                    Select Case user.UsedProductionTime
                        ' sngAvBl is the number of production runs in the span. Example: the Hour
                        ' case with Time 600 gives 3600 / 600 = 6, so Amount 40 becomes 240.0.
                        Case user.UsingProductionTime.Cycle
                            sngAvBl = Times.Cycle / sr.Time
                        Case user.UsingProductionTime.Hour
                            sngAvBl = Times.Hour / sr.Time
                        Case user.UsingProductionTime.OtherCycle
                            sngAvBl = Times.Other / sr.Time
                    End Select
                    ' Amounts are rounded to one decimal.
                    If sr.Amount >= 0 Then
                        Line_Balance = Math.Round(sr.Amount * sngAvBl, 1)
                    Else
                        Dim tm As Long = sr.Amount * sngAvBl
                        Line_Balance = Math.Round(sr.Amount * sngAvBl, 1)
                        ' For wares whose group is 0, the line takes the Long conversion instead,
                        ' which rounds half to even to a whole number. Example: Amount -7 with
                        ' sngAvBl 2.5 is -17.5, which becomes -18.
                        If CType(xr.Wares(sr.Ware.Id), xr_ware).Group = 0 Then Line_Balance = tm
                    End If
                Case user.WaresGroup.BuildResources
                    ' Build and upgrade lines use the amount as it is. Inclusion comes from the
                    ' flags rebuilt above for this same list, so every ware has a flag.
                    Line_Used = user.BuildResourcesFlags(sr.Ware.Id).UsedOnCalc
                    Line_Balance = sr.Amount
                Case user.WaresGroup.Upgrades
                    Line_Used = user.UpgradesFlags(sr.Ware.Id).UsedOnCalc
                    Line_Balance = sr.Amount
            End Select
            Dim Price As Single = 0
            Select Case prices
                Case user.ProductPrices.User
                    ' With user prices, products use the station's sell price and every other
                    ' group uses its buy price.
                    If ResourceType = user.WaresGroup.Products Then Price = St.Price_Sell(sr.Ware.Id) Else Price = St.Price_Buy(sr.Ware.Id)
                Case user.ProductPrices.Min
                    Price = xr.Wares(sr.Ware.Id).Price.Min
                Case user.ProductPrices.Average
                    Price = xr.Wares(sr.Ware.Id).Price.Average
                Case user.ProductPrices.Max
                    Price = xr.Wares(sr.Ware.Id).Price.Max
                Case user.ProductPrices.OnShipYard
                    ' The OnShipYard source is half the average price.
                    Price = xr.Wares(sr.Ware.Id).Price.Average / 2
            End Select
            ' Line_Price is rounded to Integer on assignment, so 240 units at 12.5 give 3000.
            Dim Line_Price As Integer = Line_Balance * Price
            ' Excluded lines are shown but left out of the sum and of the storage volumes.
            If Line_Used Then Line_summary += Line_Price
            ' Volume has the same sign as the line, so produced and consumed volumes of one
            ' transport type net out in StBalance. Example: +240 units and -90 units, both of
            ' volume 10, leave 1500.
            Dim Volume As Integer = Line_Balance * xr.Wares(sr.Ware.Id).Volume
            If Not IsNothing(StBalance) Then
                If Line_Used Then
                    ' The three energy-like transport names share the Energy counter.
                    Select Case xr.Wares(sr.Ware.Id).Transport
                        Case "container"
                            StBalance.Container += Volume
                        Case "bulk"
                            StBalance.Bulk += Volume
                        Case "liquid"
                            StBalance.Liquid += Volume
                        Case "energy", "energy fuel", "fuel"
                            StBalance.Energy += Volume
                    End Select
                End If
            End If
            '       Проверяем, если следующая строка не будет видна целиком, то начинаем новую страницу
            dx = 0
            sf = New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Near}
            text = New String("0", 35)
            ' The row's name column is remeasured with bold zeros so that its width matches the
            ' header.
            Sz = g.MeasureString(text, New Font("Arial", 10, FontStyle.Bold), Page.PrintableArea.Width - dx, sf)
            ' Whether the row fits is tested with the previous cell's height.
            If dy + Cell.Height > Page.PrintableArea.Height Then
                '   Новая страница
                Page = PrintSettings.PageManager.NewPage()
                dy = 0
            End If
            Cell_border = New Rectangle() With {.X = dx, .Y = dy, .Width = Sz.Width, .Height = Sz.Height + 2}
            Page.DrawRectangle(Pens.Black, Cell_border, Brushes.White)
            Font = New Font("Arial", 10)
            text = ResourceName
            Cell = New Rectangle() With {.X = dx, .Y = dy + 2, .Width = Sz.Width, .Height = Sz.Height}
            Page.DrawString(text, Font, Brushes.Blue, Cell, sf)
            dx += Sz.Width
            Font = New Font("Arial", 10)
            sf = New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Near}
            text = New String("0", 20)
            Sz = g.MeasureString(text, Font, Page.PrintableArea.Width - dx, sf)
            Cell_border = New Rectangle() With {.X = dx, .Y = dy, .Width = Sz.Width, .Height = Sz.Height + 2}
            Page.DrawRectangle(Pens.Black, Cell_border, Brushes.White)
            Font = New Font("Arial", 10, FontStyle.Bold)
            TextBrush = Brushes.Green
            If Line_Balance < 0 Then
                TextBrush = Brushes.DarkRed
            End If
            text = ""
            ' Positive values get an explicit +. Negatives are formatted from their absolute value
            ' with a - in front. Zero prints plainly in grey.
            Select Case Line_Balance
                Case Is > 0
                    text = "+" & Trim(Format(Line_Balance, "### ### ### ###.#"))
                    TextBrush = Brushes.Green
                Case Is < 0
                    text = "-" & Trim(Format(-Line_Balance, "### ### ### ###.#"))
                    TextBrush = Brushes.DarkRed
                Case 0
                    text = "0"
                    TextBrush = Brushes.Gray
            End Select
            ' Excluded lines show "---" in grey in every value column.
            If Not Line_Used Then
                TextBrush = Brushes.Gray
                text = "---"
            End If
            Cell = New Rectangle() With {.X = dx, .Y = dy + 2, .Width = Sz.Width, .Height = Sz.Height}
            Page.DrawString(text, Font, TextBrush, Cell, sf)
            dx += Sz.Width

            Cell_border = New Rectangle() With {.X = dx, .Y = dy, .Width = Sz.Width, .Height = Sz.Height + 2}
            Page.DrawRectangle(Pens.Black, Cell_border, Brushes.White)
            Font = New Font("Arial", 10)
            text = Format(Volume, "### ### ### ###") & " m³"
            ' The volume text uses the ware's cargo colour even when colour printing is off.
            TextBrush = New SolidBrush(user_interface.GetWareCargoColor(sr.Ware.Id))
            If Not Line_Used Then
                TextBrush = Brushes.Gray
                text = "---"
            End If
            Cell = New Rectangle() With {.X = dx, .Y = dy + 2, .Width = Sz.Width, .Height = Sz.Height}
            Page.DrawString(text, Font, TextBrush, Cell, sf)
            dx += Sz.Width
            '       Цена продукта
            Cell_border = New Rectangle() With {.X = dx, .Y = dy, .Width = Sz.Width, .Height = Sz.Height + 2}
            Page.DrawRectangle(Pens.Black, Cell_border, Brushes.White)
            text = Format(Line_Price, "### ### ### ###") & " " & Localize.Text("[99,10]")
            TextBrush = Brushes.Black
            If Not Line_Used Then
                TextBrush = Brushes.Gray
                text = "---"
            End If
            Cell = New Rectangle() With {.X = dx, .Y = dy + 2, .Width = Sz.Width, .Height = Sz.Height}
            Page.DrawString(text, Font, TextBrush, Cell, sf)
            dy += Sz.Height + 2
        Next
        If dy + Cell.Height > Page.PrintableArea.Height Then
            '   Новая страница
            Page = PrintSettings.PageManager.NewPage()
            dy = 0
        End If
        ' Cell_border.X is the left edge of the last column, the price column, so the sum label
        ' spans the first three columns and the value sits under the prices. With a name column of
        ' width N and value columns of width V, that edge is N + 2V.
        Dim table_max_len As Integer = Cell_border.X
        Cell_border = New Rectangle() With {.X = 0, .Y = dy, .Width = table_max_len, .Height = Sz.Height + 2}
        Page.DrawRectangle(Pens.Black, Cell_border, Brushes.WhiteSmoke)
        text = Localize.Text("[99,16]")
        Cell = New Rectangle() With {.X = 0, .Y = dy + 2, .Width = table_max_len, .Height = Sz.Height}
        Page.DrawString(text, Font, Brushes.Black, Cell, sf)
        Cell_border = New Rectangle() With {.X = table_max_len, .Y = dy, .Width = Sz.Width, .Height = Sz.Height + 2}
        Page.DrawRectangle(Pens.Black, Cell_border, Brushes.White)
        ' A zero sum prints "---".
        If Line_summary = 0 Then
            text = "---"
        Else
            text = Format(Line_summary, "### ### ### ###") & " " & Localize.Text("[99,10]")
        End If
        Cell = New Rectangle() With {.X = table_max_len, .Y = dy + 2, .Width = Sz.Width, .Height = Sz.Height}
        Page.DrawString(text, Font, Brushes.Gray, Cell, sf)
        dy += Sz.Height + 2
        ' Build resources and upgrades get a second sum row at 1.15 times the first, so a sum of
        ' 200 000 prints 230 000.
        Select Case ResourceType
            Case user.WaresGroup.BuildResources, user.WaresGroup.Upgrades
                If dy + Cell.Height > Page.PrintableArea.Height Then
                    '   Новая страница
                    Page = PrintSettings.PageManager.NewPage()
                    dy = 0
                End If
                Cell_border = New Rectangle() With {.X = 0, .Y = dy, .Width = table_max_len, .Height = Sz.Height + 2}
                Page.DrawRectangle(Pens.Black, Cell_border, Brushes.WhiteSmoke)
                text = Localize.Text("[99,18]")
                Cell = New Rectangle() With {.X = 0, .Y = dy + 2, .Width = table_max_len, .Height = Sz.Height}
                Page.DrawString(text, Font, Brushes.Black, Cell, sf)
                Cell_border = New Rectangle() With {.X = table_max_len, .Y = dy, .Width = Sz.Width, .Height = Sz.Height + 2}
                Page.DrawRectangle(Pens.Black, Cell_border, Brushes.White)
                If Line_summary = 0 Then
                    text = "---"
                Else
                    text = Format(Line_summary * 1.15, "### ### ### ###") & " " & Localize.Text("[99,10]")
                End If
                Cell = New Rectangle() With {.X = table_max_len, .Y = dy + 2, .Width = Sz.Width, .Height = Sz.Height}
                Page.DrawString(text, Font, Brushes.Gray, Cell, sf)
                dy += Sz.Height + 2
        End Select
        ' Adds to whatever the caller's sum already holds; callers reset it when they want this
        ' table's sum alone.
        Summary += Line_summary
        '   Возвращаемся к началу строки
        dx = table_max_len
    End Sub
    ''' <summary>
    ''' Prints a two-cell total row. The caption is right-aligned in a cell as wide as the name
    ''' column plus two value columns, and the value goes in a fourth cell. Both widths are measured
    ''' in the bold font. A zero value prints "---" in black; otherwise the value is green when
    ''' positive and dark red when negative.
    ''' </summary>
    Private Sub Print_Total_Item(ByVal Caption As String, ByVal Value As Long, ByVal g As Graphics, ByRef page As print_page, ByRef dx As Single, ByRef dy As Single)
        Dim Font As Font = Nothing
        Dim sf As StringFormat = Nothing
        Dim text As String = ""
        Dim Cell As New Rectangle
        Dim cell_border As New Rectangle
        Dim Sz As SizeF
        Dim TextBrush As System.Drawing.Brush = Nothing

        dx = 0

        Font = New Font("Arial", 10, FontStyle.Bold)
        sf = New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Near}
        text = New String("0", 35)
        Sz = g.MeasureString(text, Font, page.PrintableArea.Width - dx, sf)
        ' dx becomes the name-column width N, and then N + 2V once two value columns are added
        ' below.
        dx = Sz.Width
        If dy + Sz.Height + 2 > Page.PrintableArea.Height Then
            '   Новая страница
            page = PrintSettings.PageManager.NewPage()
            dy = 0
        End If
        text = New String("0", 20)
        Sz = g.MeasureString(text, Font, Page.PrintableArea.Width - dx, sf)
        dx += Sz.Width * 2
        Font = New Font("Arial", 10, FontStyle.Bold)

        cell_border = New Rectangle With {.X = 0, .Y = CInt(dy), .Width = CInt(dx), .Height = CInt(Sz.Height + 2)}
        page.DrawRectangle(Pens.Black, cell_border, Brushes.WhiteSmoke)
        text = Caption
        Cell = New Rectangle With {.X = 0, .Y = CInt(dy) + 2, .Width = CInt(dx), .Height = CInt(Sz.Height)}
        sf = New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
        page.DrawString(text, Font, Brushes.Black, Cell, sf)

        cell_border = New Rectangle With {.X = CInt(dx), .Y = CInt(dy), .Width = CInt(Sz.Width), .Height = CInt(Sz.Height + 2)}
        page.DrawRectangle(Pens.Black, cell_border, Brushes.White)
        If Value = 0 Then
            text = "---"
            TextBrush = Brushes.Black
        Else
            text = Format(Value, "### ### ### ###") + " " + Localize.Text("[99,10]")
            If Value > 0 Then
                TextBrush = Brushes.Green
            Else
                TextBrush = Brushes.DarkRed
            End If

        End If
        Cell = New Rectangle With {.X = CInt(dx), .Y = CInt(dy) + 2, .Width = CInt(Sz.Width), .Height = CInt(Sz.Height)}
        page.DrawString(text, Font, TextBrush, Cell, sf)

        dy += Sz.Height + 2
    End Sub
    ''' <summary>
    ''' Prints the storages header: a wide label cell, a centred column for the volume the tables
    ''' require and one for bay capacity. With a name column N and value column V, the cells span 0
    ''' to N+V, N+V to N+2V, and N+2V to N+3V.
    ''' </summary>
    Private Sub Print_Storages_Caption(ByVal g As Graphics, ByRef page As print_page, ByRef dx As Single, ByRef dy As Single)
        '   Вывод заголовка таблицы
        Dim Font As Font = Nothing
        Dim sf As StringFormat = Nothing
        Dim text As String = ""
        Dim Cell As New RectangleF
        Dim Sz As SizeF
        Dim cell_border As New Rectangle

        dx = 0

        Font = New Font("Arial", 10, FontStyle.Bold)
        sf = New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center}
        text = New String("0", 35)
        Sz = g.MeasureString(text, Font, page.PrintableArea.Width - dx, sf)
        '   Проверяем, если следующая строка не будет видна целиком, то начинаем новую страницу
        If dy + Sz.Height + 2 > Page.PrintableArea.Height Then
            '   Новая страница
            page = PrintSettings.PageManager.NewPage()
            dy = 0
        End If
        dx += Sz.Width
        Font = New Font("Arial", 10)
        sf = New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
        text = New String("0", 20)
        Sz = g.MeasureString(text, Font, Page.PrintableArea.Width - dx, sf)
        dx += Sz.Width * 2
        ' dx has moved to N + 2V, so dx - Sz.Width marks where the middle column begins.
        cell_border = New Rectangle With {.X = 0, .Y = CInt(dy), .Width = CInt(dx - Sz.Width), .Height = CInt(Sz.Height + 2)}
        Page.DrawRectangle(Pens.Black, cell_border, Brushes.WhiteSmoke)
        Font = New Font("Arial", 10, FontStyle.Bold)
        sf = New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center}
        text = Localize.Text("[7,25]")
        Cell = New Rectangle With {.X = 0, .Y = CInt(dy) + 2, .Width = CInt(dx - Sz.Width), .Height = CInt(Sz.Height)}
        Page.DrawString(text, Font, Brushes.Black, Cell, sf)
        cell_border = New Rectangle With {.X = CInt(dx - Sz.Width), .Y = CInt(dy), .Width = CInt(Sz.Width), .Height = CInt(Sz.Height + 2)}
        Page.DrawRectangle(Pens.Black, cell_border, Brushes.WhiteSmoke)
        Font = New Font("Arial", 10)
        sf = New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
        text = Localize.Text("[7,17]")
        Cell = New Rectangle With {.X = CInt(dx - Sz.Width), .Y = CInt(dy) + 2, .Width = CInt(Sz.Width), .Height = CInt(Sz.Height)}
        Page.DrawString(text, Font, Brushes.Black, Cell, sf)

        cell_border = New Rectangle With {.X = CInt(dx), .Y = CInt(dy), .Width = CInt(Sz.Width), .Height = CInt(Sz.Height + 2)}
        Page.DrawRectangle(Pens.Black, cell_border, Brushes.WhiteSmoke)
        text = Localize.Text("[7,28]")
        Cell = New Rectangle With {.X = CInt(dx), .Y = CInt(dy) + 2, .Width = CInt(Sz.Width), .Height = CInt(Sz.Height)}
        Page.DrawString(text, Font, Brushes.Black, Cell, sf)
        dy += Sz.Height + 2
    End Sub
    ''' <summary>
    ''' Prints one storage row in the storage type's colour: its name, Value (the volume assigned
    ''' from the tables) and Volume (the capacity), both in m³. It uses the caption's column
    ''' positions.
    ''' </summary>
    Private Sub Print_Storages_Item(ByVal CargoType As String, ByVal Value As Integer, ByVal Volume As Integer, ByVal g As Graphics, ByRef page As print_page, ByRef dx As Single, ByRef dy As Single)
        Dim Font As Font = Nothing
        Dim sf As StringFormat = Nothing
        Dim text As String = ""
        Dim Cell As New Rectangle
        Dim cell_border As New Rectangle
        Dim Sz As SizeF
        Dim TextBrush As System.Drawing.Brush = New SolidBrush(user_interface.GetStorageColor(CargoType))
        Dim Name As String = user_interface.GetStorageTypeName(CargoType)

        dx = 0

        Font = New Font("Arial", 10, FontStyle.Bold)
        sf = New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center}
        text = New String("0", 35)
        Sz = g.MeasureString(text, Font, Page.PrintableArea.Width - dx, sf)
        '   Проверяем, если следующая строка не будет видна целиком, то начинаем новую страницу
        If dy + Sz.Height + 2 > Page.PrintableArea.Height Then
            '   Новая страница
            page = PrintSettings.PageManager.NewPage()
            dy = 0
        End If
        dx += Sz.Width
        Font = New Font("Arial", 10)
        sf = New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
        text = New String("0", 20)
        Sz = g.MeasureString(text, Font, Page.PrintableArea.Width - dx, sf)
        dx += Sz.Width * 2
        cell_border = New Rectangle With {.X = 0, .Y = CInt(dy), .Width = CInt(dx - Sz.Width), .Height = CInt(Sz.Height + 2)}
        Page.DrawRectangle(Pens.Black, cell_border, Brushes.White)
        Font = New Font("Arial", 10)
        sf = New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center}
        text = Name
        Cell = New Rectangle With {.X = 0, .Y = CInt(dy) + 2, .Width = CInt(dx - Sz.Width), .Height = CInt(Sz.Height)}
        Page.DrawString(text, Font, TextBrush, Cell, sf)
        cell_border = New Rectangle With {.X = CInt(dx - Sz.Width), .Y = CInt(dy), .Width = CInt(Sz.Width), .Height = CInt(Sz.Height + 2)}
        Page.DrawRectangle(Pens.Black, cell_border, Brushes.White)
        Font = New Font("Arial", 10)
        sf = New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
        text = Format(Value, "### ### ### ###") & " m³"
        Cell = New Rectangle With {.X = CInt(dx - Sz.Width), .Y = CInt(dy) + 2, .Width = CInt(Sz.Width), .Height = CInt(Sz.Height)}
        Page.DrawString(text, Font, TextBrush, Cell, sf)
        cell_border = New Rectangle With {.X = CInt(dx), .Y = CInt(dy), .Width = CInt(Sz.Width), .Height = CInt(Sz.Height + 2)}
        Page.DrawRectangle(Pens.Black, cell_border, Brushes.White)
        text = Format(Volume, "### ### ### ###") & " m³"
        Cell = New Rectangle With {.X = CInt(dx), .Y = CInt(dy) + 2, .Width = CInt(Sz.Width), .Height = CInt(Sz.Height)}
        Page.DrawString(text, Font, TextBrush, Cell, sf)
        dy += Sz.Height + 2
    End Sub
    ''' <summary>
    ''' Works like Print_Storages_Item, but for a transport type that no bay holds. The capacity
    ''' column carries a red warning label instead of a number, and the row leaves 3 units of space
    ''' instead of 2.
    ''' </summary>
    Private Sub Print_Storages_NonExitItem(ByVal CargoType As String, ByVal Value As Integer, ByVal g As Graphics, ByRef page As print_page, ByRef dx As Single, ByRef dy As Single)
        Dim Font As Font = Nothing
        Dim sf As StringFormat = Nothing
        Dim text As String = ""
        Dim Cell As New RectangleF
        Dim Sz As SizeF
        Dim cell_border As New Rectangle
        Dim TextBrush As System.Drawing.Brush = New SolidBrush(user_interface.GetStorageColor(CargoType))
        Dim Name As String = user_interface.GetStorageTypeName(CargoType)

        dx = 0

        Font = New Font("Arial", 10, FontStyle.Bold)
        sf = New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center}
        text = New String("0", 35)
        Sz = g.MeasureString(text, Font, Page.PrintableArea.Width - dx, sf)
        '   Проверяем, если следующая строка не будет видна целиком, то начинаем новую страницу
        If dy + Sz.Height + 2 > Page.PrintableArea.Height Then
            '   Новая страница
            page = PrintSettings.PageManager.NewPage()
            dy = 0
        End If
        dx += Sz.Width
        Font = New Font("Arial", 10)
        sf = New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
        text = New String("0", 20)
        Sz = g.MeasureString(text, Font, Page.PrintableArea.Width - dx, sf)
        dx += Sz.Width * 2
        cell_border = New Rectangle With {.X = 0, .Y = CInt(dy), .Width = CInt(dx - Sz.Width), .Height = CInt(Sz.Height + 2)}
        Page.DrawRectangle(Pens.Black, cell_border, Brushes.White)
        Font = New Font("Arial", 10)
        sf = New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center}
        text = Name
        Cell = New Rectangle With {.X = 0, .Y = CInt(dy) + 2, .Width = CInt(dx - Sz.Width), .Height = CInt(Sz.Height)}
        Page.DrawString(text, Font, TextBrush, Cell, sf)
        cell_border = New Rectangle With {.X = CInt(dx - Sz.Width), .Y = CInt(dy), .Width = CInt(Sz.Width), .Height = CInt(Sz.Height + 2)}
        Page.DrawRectangle(Pens.Black, cell_border, Brushes.White)
        Font = New Font("Arial", 10)
        sf = New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
        text = Format(Value, "### ### ### ###") & " m³"
        Cell = New Rectangle With {.X = CInt(dx - Sz.Width), .Y = CInt(dy) + 2, .Width = CInt(Sz.Width), .Height = CInt(Sz.Height)}
        Page.DrawString(text, Font, TextBrush, Cell, sf)
        cell_border = New Rectangle With {.X = CInt(dx), .Y = CInt(dy), .Width = CInt(Sz.Width), .Height = CInt(Sz.Height + 2)}
        Page.DrawRectangle(Pens.Black, cell_border, Brushes.White)
        Font = New Font("Arial", 10, FontStyle.Bold)
        sf = New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
        text = Localize.Text("[5,40]")
        Cell = New Rectangle With {.X = CInt(dx), .Y = CInt(dy) + 2, .Width = CInt(Sz.Width), .Height = CInt(Sz.Height)}
        Page.DrawString(text, Font, Brushes.Red, Cell, sf)
        dy += Sz.Height + 3
    End Sub
    ''' <summary>
    ''' Header for the build cargo table, with the same three-column layout as the storages caption.
    ''' dx is not reset but taken as the starting offset; the caller here passes 0.
    ''' </summary>
    Public Sub Print_Cargo_Caption(ByVal g As Graphics, ByRef page As print_page, ByRef dx As Single, ByRef dy As Single)
        Dim Font As Font = Nothing
        Dim sf As StringFormat = Nothing
        Dim text As String = ""
        Dim Cell As New RectangleF
        Dim Sz As SizeF
        Dim cell_border As New Rectangle

        Font = New Font("Arial", 10, FontStyle.Bold)
        sf = New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center}
        text = New String("0", 35)
        Sz = g.MeasureString(text, Font, Page.PrintableArea.Width - dx, sf)
        '   Проверяем, если следующая строка не будет видна целиком, то начинаем новую страницу
        If dy + Sz.Height + 2 > Page.PrintableArea.Height Then
            '   Новая страница
            page = PrintSettings.PageManager.NewPage()
            dy = 0
        End If
        dx += Sz.Width
        Font = New Font("Arial", 10)
        sf = New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
        text = New String("0", 20)
        Sz = g.MeasureString(text, Font, Page.PrintableArea.Width - dx, sf)
        dx += Sz.Width * 2
        cell_border = New Rectangle With {.X = 0, .Y = CInt(dy), .Width = CInt(dx - Sz.Width), .Height = CInt(Sz.Height + 2)}
        Page.DrawRectangle(Pens.Black, cell_border, Brushes.WhiteSmoke)
        Font = New Font("Arial", 10, FontStyle.Bold)
        sf = New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center}
        text = Localize.Text("[7,39]")
        Cell = New Rectangle With {.X = 0, .Y = CInt(dy) + 2, .Width = CInt(dx - Sz.Width), .Height = CInt(Sz.Height)}
        Page.DrawString(text, Font, Brushes.Black, Cell, sf)
        cell_border = New Rectangle With {.X = CInt(dx - Sz.Width), .Y = CInt(dy), .Width = CInt(Sz.Width), .Height = CInt(Sz.Height + 2)}
        Page.DrawRectangle(Pens.Black, cell_border, Brushes.WhiteSmoke)
        Font = New Font("Arial", 10)
        sf = New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
        text = Localize.Text("[7,21]")
        Cell = New Rectangle With {.X = CInt(dx - Sz.Width), .Y = CInt(dy) + 2, .Width = CInt(Sz.Width), .Height = CInt(Sz.Height)}
        Page.DrawString(text, Font, Brushes.Black, Cell, sf)

        cell_border = New Rectangle With {.X = CInt(dx), .Y = CInt(dy), .Width = CInt(Sz.Width), .Height = CInt(Sz.Height + 2)}
        Page.DrawRectangle(Pens.Black, cell_border, Brushes.WhiteSmoke)
        text = Localize.Text("[7,66]")
        Cell = New Rectangle With {.X = CInt(dx), .Y = CInt(dy) + 2, .Width = CInt(Sz.Width), .Height = CInt(Sz.Height)}
        Page.DrawString(text, Font, Brushes.Black, Cell, sf)
        dy += Sz.Height + 2
    End Sub
    ''' <summary>
    ''' Prints one cargo row in the storage colour; a zero volume prints "---" in black. The third
    ''' cell is drawn with an empty string.
    ''' </summary>
    Public Sub Print_Cargo_Item(ByVal CargoType As String, ByVal Volume As Integer, ByVal g As Graphics, ByRef page As print_page, ByRef dx As Single, ByRef dy As Single)
        Dim Font As Font = Nothing
        Dim sf As StringFormat = Nothing
        Dim text As String = ""
        Dim Cell As New RectangleF
        Dim Sz As SizeF
        Dim cell_border As New Rectangle
        Dim TextBrush As System.Drawing.Brush = New SolidBrush(user_interface.GetStorageColor(CargoType))
        Dim Name As String = user_interface.GetStorageTypeName(CargoType)

        Font = New Font("Arial", 10, FontStyle.Bold)
        sf = New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center}
        text = New String("0", 35)
        Sz = g.MeasureString(text, Font, Page.PrintableArea.Width - dx, sf)
        '   Проверяем, если следующая строка не будет видна целиком, то начинаем новую страницу
        If dy + Sz.Height + 2 > Page.PrintableArea.Height Then
            '   Новая страница
            page = PrintSettings.PageManager.NewPage()
            dy = 0
        End If
        dx += Sz.Width
        Font = New Font("Arial", 10)
        sf = New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
        text = New String("0", 20)
        Sz = g.MeasureString(text, Font, Page.PrintableArea.Width - dx, sf)
        dx += Sz.Width * 2
        cell_border = New Rectangle With {.X = 0, .Y = CInt(dy), .Width = CInt(dx - Sz.Width), .Height = CInt(Sz.Height + 2)}
        Page.DrawRectangle(Pens.Black, cell_border, Brushes.White)
        Font = New Font("Arial", 10)
        sf = New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center}
        text = Name
        Cell = New Rectangle With {.X = 0, .Y = CInt(dy) + 2, .Width = CInt(dx - Sz.Width), .Height = CInt(Sz.Height)}
        Page.DrawString(text, Font, TextBrush, Cell, sf)
        cell_border = New Rectangle With {.X = CInt(dx - Sz.Width), .Y = CInt(dy), .Width = CInt(Sz.Width), .Height = CInt(Sz.Height + 2)}
        Page.DrawRectangle(Pens.Black, cell_border, Brushes.White)
        sf = New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
        If Volume = 0 Then
            TextBrush = Brushes.Black
            text = "---"
        Else
            text = Format(Volume, "### ### ### ###") & " m³"
        End If
        Cell = New Rectangle With {.X = CInt(dx - Sz.Width), .Y = CInt(dy) + 2, .Width = CInt(Sz.Width), .Height = CInt(Sz.Height)}
        Page.DrawString(text, Font, TextBrush, Cell, sf)
        cell_border = New Rectangle With {.X = CInt(dx), .Y = CInt(dy), .Width = CInt(Sz.Width), .Height = CInt(Sz.Height + 2)}
        Page.DrawRectangle(Pens.Black, cell_border, Brushes.White)
        text = ""
        Cell = New Rectangle With {.X = CInt(dx), .Y = CInt(dy) + 2, .Width = CInt(Sz.Width), .Height = CInt(Sz.Height)}
        Page.DrawString(text, Font, TextBrush, Cell, sf)
        dy += Sz.Height + 2
    End Sub

    ''' <summary>
    ''' Per-ware accumulator of the build table. Amount and Volume sum over all drawn stages and
    ''' feed the bottom totals rows. Cargo records the ware's transport type when the ware is drawn,
    ''' so the totals can use its colour.
    ''' </summary>
    Private Class Resource_Row
        Public WareId As String
        Public Amount As Long
        Public Volume As Long
        Public Cargo As String
    End Class
    ''' <summary>
    ''' Per-transport column of the build table. Volume is reset for every stage row, while
    ''' Total_Volume keeps the sum over all stages.
    ''' </summary>
    Private Class Cargo_column
        Public Cargo As String
        Public Volume As Long
        Public Total_Volume As Long
        Public Total_Amount As Long
    End Class
    ''' <summary>
    ''' Prepares the build table. It resets the pages to a single page, rebuilds the inclusion flags
    ''' and collects the transport types of included wares into Cargos. It then measures the column
    ''' width, row height and caption depth, and returns the table's size in g's units.
    ''' </summary>
    Public Function Set_BuildTable(ByVal g As Graphics, ByVal font As Font) As Size
        Dim Station As user_station = Form_Main.SelectedStation
        Dim BuildResources As Collection = Nothing
        Dim Upgrades As Collection = Nothing
        PrintSettings.PageManager.ResetPages()
        PrintSettings.PageManager.NewPage()
        ' Follows the form's check box, not PrintSettings, in choosing new-stage amounts.
        If Form_Main.Check_Building_ForNew.Checked Then
            BuildResources = Station.BuildResources(True)
            Upgrades = Station.Upgrades(True)
        Else
            BuildResources = Station.BuildResources(False)
            Upgrades = Station.Upgrades(False)
        End If
        Dim StagesCount As Integer = 0
        Dim text As String = ""
        Dim sz As SizeF
        Dim CargoVolume As Integer = 0

        Dim size As New Size
        Dim ForNew As Boolean = False
        ' CargoVolume counts the stage rows the body will draw, by the same rule Print_BuildTable
        ' uses: used and not built when the check box is on, used otherwise.
        If Form_Main.Check_Building_ForNew.Checked Then
            For Each sequ As user_sequence In Station.Sequences
                For Each st As user_stage In sequ.Stages
                    If st.Used And Not st.Builded Then
                        CargoVolume += 1
                    End If
                Next
            Next
        Else
            For Each sequ As user_sequence In Station.Sequences
                For Each st As user_stage In sequ.Stages
                    If st.Used Then
                        CargoVolume += 1
                    End If
                Next
            Next
        End If
        ' The same flag rebuild as elsewhere: earlier choices are kept and new wares default to
        ' included.
        If Not IsNothing(BuildResources) Then
            Dim flags As New Collection()
            For Each ur As user_resource In BuildResources
                Dim used As Boolean = True
                If Not IsNothing(user.BuildResourcesFlags) Then
                    Try
                        used = user.BuildResourcesFlags(ur.Ware.Id).UsedOnCalc
                    Catch ex As Exception
                        used = True
                    End Try
                End If
                flags.Add(New user_calc_flag With {.UsedOnCalc = used}, ur.Ware.Id)
            Next
            user.BuildResourcesFlags = flags
        End If
        If Not IsNothing(Upgrades) Then
            Dim flags As New Collection()
            For Each ur As user_resource In Upgrades
                Dim used As Boolean = True
                If Not IsNothing(user.UpgradesFlags) Then
                    Try
                        used = user.UpgradesFlags(ur.Ware.Id).UsedOnCalc
                    Catch ex As Exception
                        used = True
                    End Try
                End If

                flags.Add(New user_calc_flag With {.UsedOnCalc = used}, ur.Ware.Id)
            Next
            user.UpgradesFlags = flags
        End If
        ' Cargos is rebuilt on each call, so transport types from an earlier station do not add
        ' columns.
        Cargos = New Collection()
        Dim r_cargo As String
        For Each ur As user_resource In BuildResources
            If CBool(user.BuildResourcesFlags(ur.Ware.Id).UsedOnCalc) Then
                StagesCount += 1
                r_cargo = xr.Wares(ur.Ware.Id).Transport
                ForNew = False
                ' A linear search for a type already collected. A new type is added with itself as
                ' the key, so the order of first appearance fixes the cargo column order.
                For Each _cargo As String In Cargos
                    If _cargo = r_cargo Then
                        ForNew = True
                        Exit For
                    End If
                Next
                If Not ForNew Then Cargos.Add(r_cargo, r_cargo)
            End If
        Next
        If Not IsNothing(Upgrades) Then
            For Each ur As user_resource In Upgrades
                If CBool(user.UpgradesFlags(ur.Ware.Id).UsedOnCalc) Then
                    StagesCount += 1
                    r_cargo = xr.Wares(ur.Ware.Id).Transport
                    ForNew = False
                    For Each _cargo As String In Cargos
                        If _cargo = r_cargo Then
                            ForNew = True
                            Exit For
                        End If
                    Next
                    If Not ForNew Then Cargos.Add(r_cargo, r_cargo)
                End If
            Next
        End If
        text = "00000000"
        sz = g.MeasureString(text, font)
        iWidth = sz.Width
        ' A column fits eight zeros; a row is the text height plus 8 units of padding.
        iHeight = sz.Height + 8
        text = "Общий объём, м.куб."
        sz = g.MeasureString(text, font)
        ' The header band's depth is the width of this sample heading plus 10, because headings
        ' are written rotated and run vertically.
        captionHeight = sz.Width + 10
        text = "Плазма/" & vbLf & "РДО турель"
        sz = g.MeasureString(text, font)
        ' Height of a two-line sample text.
        iHeightDouble = sz.Height
        ' Columns: sequence and stage, one per included ware, one per transport type, then total
        ' volume and two cost columns, giving wares + cargos + 5. Example: 6 wares and 2 types
        ' give 13 columns.
        size.Width = iWidth * (StagesCount + 5 + Cargos.Count)
        ' The height is the header band, one row per stage plus two totals rows, two title lines
        ' of about iHeight - 8 each, and the 8-unit gap after them. Example: captionHeight 120,
        ' iHeight 22 and 6 stages give 120 + 176 + 28 + 8 = 332.
        size.Height = captionHeight + iHeight * (CargoVolume + 2) + (iHeight - 8) * 2 + 8
        Return size
    End Function
    ''' <summary>
    ''' Draws the build table directly onto g at dx, dy: a station name line, a location line, then
    ''' the rotated caption and the stage rows. dx and dy are ByRef and advance as it draws.
    ''' Set_BuildTable must have run first to provide the metrics and Cargos.
    ''' </summary>
    Public Sub Draw_BuildTable(ByVal g As Graphics, ByRef dx As Integer, ByRef dy As Integer, ByVal font As Font, Optional ByVal colorPrint As Boolean = True)
        Dim sz As New SizeF
        Dim Station As user_station = Form_Main.SelectedStation
        Dim lineHeight As Integer = 0
        Dim text As String = ""
        Dim BoldFont As New Font(font, FontStyle.Bold)
        Dim TextBrush As New SolidBrush(Color.Black)
        ' Line height for the two title lines, taken from a bold sample with tall and descending
        ' letters.
        sz = g.MeasureString("ACpq", BoldFont)
        lineHeight = sz.Height
        '       Заголовок
        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Near
        text = Localize.Text("[2,12]:")
        sz = g.MeasureString(text, BoldFont)
        g.DrawString(text, BoldFont, TextBrush, dx, dy, sf)
        text = " " & Station.Name
        If Form_Main.Check_Building_ForNew.Checked Then
            text &= " (" & Localize.Text("[2,26])")
        End If
        g.DrawString(text, font, TextBrush, dx + sz.Width, dy, sf)
        dy += lineHeight
        text = Localize.Text("[2,15]:")
        sz = g.MeasureString(text, BoldFont)
        g.DrawString(text, BoldFont, TextBrush, dx, dy, sf)
        ' The location is the zone's cluster > sector > zone path; a station without a zone gets a
        ' localized placeholder.
        If Not Station.Zone Is Nothing Then
            text = " " & Get_Lang(Station.Zone.Sector.Cluster.Name) & " > " & Get_Lang(Station.Zone.Sector.Name) & " > " & Get_Lang(Station.Zone.Name)
        Else
            text = " " & Localize.Text("[5,18]")
        End If
        g.DrawString(text, font, TextBrush, dx + sz.Width, dy, sf)
        ' 8 extra units separate the titles from the table.
        dy += lineHeight + 8
        ' The order matters. The caption fills Buildres_Rows, Upgrades_Rows and Cargo_Rows and
        ' moves dy below the header band, and Print_BuildTable relies on both.
        Print_BuildTable_Caption(g, dx, dy, font, colorPrint)
        Print_BuildTable(g, dx, dy, font, colorPrint)
    End Sub

    ''' <summary>
    ''' Column models shared by the caption and body routines and recreated on every caption call.
    ''' Rows are keyed by ware id and cargo columns by transport type.
    ''' </summary>
    Dim Buildres_Rows As Collection
    Dim Upgrades_Rows As Collection
    Dim Cargo_Rows As Collection

    ''' <summary>
    ''' Draws the table header: sequence and stage headings, one heading per included ware, upgrade
    ''' and transport type, and three trailing headings. All of them are rotated to run upward in
    ''' cells iWidth wide and captionHeight deep, with horizontal group labels above the ware
    ''' headings. It also creates the row and column collections that the body fills.
    ''' </summary>
    Private Sub Print_BuildTable_Caption(g As System.Drawing.Graphics, ByRef dx As Integer, ByRef dy As Integer, font As System.Drawing.Font, Optional colorPrint As Boolean = True)
        '   Печатаем требуемые ресурсы
        Dim Station As user_station = Form_Main.SelectedStation
        Dim BuildResources As Collection = Nothing
        Dim Upgrades As Collection = Nothing
        Buildres_Rows = New Collection
        Upgrades_Rows = New Collection
        If Form_Main.Check_Building_ForNew.Checked Then
            BuildResources = Station.BuildResources(True)
            Upgrades = Station.Upgrades(True)
        Else
            BuildResources = Station.BuildResources(False)
            Upgrades = Station.Upgrades(False)
        End If
        If Not IsNothing(BuildResources) Then
            Dim flags As New Collection()
            For Each ur As user_resource In BuildResources
                Dim used As Boolean = True
                If Not IsNothing(user.BuildResourcesFlags) Then
                    Try
                        used = user.BuildResourcesFlags(ur.Ware.Id).UsedOnCalc
                    Catch ex As Exception
                        used = True
                    End Try
                End If
                flags.Add(New user_calc_flag With {.UsedOnCalc = used}, ur.Ware.Id)
            Next
            user.BuildResourcesFlags = flags
        End If
        If Not IsNothing(Upgrades) Then
            Dim flags As New Collection()
            For Each ur As user_resource In Upgrades
                Dim used As Boolean = True
                If Not IsNothing(user.UpgradesFlags) Then
                    Try
                        used = user.UpgradesFlags(ur.Ware.Id).UsedOnCalc
                    Catch ex As Exception
                        used = True
                    End Try
                End If

                flags.Add(New user_calc_flag With {.UsedOnCalc = used}, ur.Ware.Id)
            Next
            user.UpgradesFlags = flags
        End If

        Dim textFont As Font = font
        Dim fillBrush As New SolidBrush(Color.Black)
        Dim backBrush As New SolidBrush(Color.WhiteSmoke)
        Dim linePen As New Pen(Color.DarkGray)
        Dim text As String = ""

        Dim sf As New StringFormat()
        ' Colour printing uses an AliceBlue header fill with grey lines; monochrome uses white
        ' with black lines.
        Select Case colorPrint
            Case True
                backBrush = New SolidBrush(Color.AliceBlue)
                linePen = New Pen(Color.DarkGray)
            Case False
                backBrush = New SolidBrush(Color.White)
                linePen = New Pen(Color.Black)
        End Select
        ' tb_height is minus the header depth. Used as the X of a rotated rectangle, it places
        ' that rectangle's far edge at the table's top.
        Dim cl_height As Integer = captionHeight
        Dim tb_height As Integer = 0 - cl_height
        Dim fields_height As Integer = cl_height
        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center
        ' Background of the first two columns, drawn before the rotation.
        Dim rct As New Rectangle(dx, dy, iWidth * 2, cl_height)
        g.FillRectangle(backBrush, rct)
        ' RotateTransform composes with the existing transform. After a 270° turn, a rectangle at
        ' X = -captionHeight - dy, Y = dx + iWidth·i, with width captionHeight and height iWidth,
        ' lands on screen at x = dx + iWidth·i, y = dy. On screen it is iWidth wide and
        ' captionHeight tall, with its text running upward.
        g.RotateTransform(270)
        rct = New Rectangle(tb_height - dy, dx, fields_height, iWidth)
        g.DrawRectangle(linePen, rct)
        ' Adding 5 to X lifts the text 5 units above the cell's lower edge.
        rct = New Rectangle(tb_height - dy + 5, dx, fields_height, iWidth)
        g.DrawString(Localize.Text("[7,51]"), textFont, fillBrush, rct, sf)
        rct = New Rectangle(tb_height - dy, dx + iWidth, fields_height, iWidth)
        g.DrawRectangle(linePen, rct)
        rct = New Rectangle(tb_height - dy + 5, dx + iWidth, fields_height, iWidth)
        g.DrawString(Localize.Text("[7,52]"), textFont, fillBrush, rct, sf)

        '           Заголовок таблицы
        text = ""
        ' i counts columns. It starts at 1, so the first ware heading goes in column 2, after
        ' sequence and stage.
        Dim i As Integer = 1
        Dim cargoWidth As Integer = 0
        For Each ur As user_resource In BuildResources
            If CBool(user.BuildResourcesFlags(ur.Ware.Id).UsedOnCalc) Then
                Buildres_Rows.Add(New Resource_Row With {.WareId = ur.Ware.Id, .Amount = 0, .Volume = 0}, ur.Ware.Id)
                i += 1
                cargoWidth += iWidth
                text = Get_Lang(ur.Ware.Name)
                ' Ware headings are iHeight shorter than the band, leaving a strip at the top for
                ' the group label drawn after the rotation.
                rct = New Rectangle(tb_height - dy, dx + iWidth * i, cl_height - iHeight, iWidth)
                g.DrawRectangle(linePen, rct)
                ' The text box is inset 5 units at each end, so on screen it runs from dy +
                ' iHeight + 5 to dy + captionHeight - 5.
                rct = New Rectangle(tb_height - dy + 5, dx + iWidth * i, cl_height - iHeight - 10, iWidth)
                Select Case colorPrint
                    Case True
                        fillBrush = New SolidBrush(GetWareCargoColor(ur.Ware.Id))
                    Case False
                        fillBrush = New SolidBrush(Color.Black)
                End Select
                g.DrawString(text, textFont, fillBrush, rct, sf)
            End If
        Next
        Dim UpgradeWidth As Integer = 0
        If Not IsNothing(Upgrades) Then
            For Each ur As user_resource In Upgrades
                If CBool(user.UpgradesFlags(ur.Ware.Id).UsedOnCalc) Then
                    Upgrades_Rows.Add(New Resource_Row With {.WareId = ur.Ware.Id, .Amount = 0, .Volume = 0}, ur.Ware.Id)
                    i += 1
                    UpgradeWidth += iWidth
                    text = Get_Lang(ur.Ware.Name)
                    rct = New Rectangle(tb_height - dy, dx + iWidth * i, cl_height - iHeight, iWidth)
                    g.DrawRectangle(linePen, rct)
                    rct = New Rectangle(tb_height - dy + 5, dx + iWidth * i, cl_height - iHeight - 10, iWidth)
                    Select Case colorPrint
                        Case True
                            fillBrush = New SolidBrush(GetWareCargoColor(ur.Ware.Id))
                        Case False
                            fillBrush = New SolidBrush(Color.Black)
                    End Select
                    g.DrawString(text, textFont, fillBrush, rct, sf)
                End If
            Next
        End If
        ' One cargo column per type in Cargos, keyed by type so the body can find it from a ware's
        ' Transport.
        Cargo_Rows = New Collection()
        For Each crg As String In Cargos
            Cargo_Rows.Add(New Cargo_column With {.Cargo = crg, .Volume = 0}, crg)
            i += 1
            Dim cargoName As String = Get_Lang(xr.AddInfo(crg).Name)
            ' The %%1 in the localized pattern is replaced by the transport type's display name.
            text = Localize.Text("[7,21] ") & "(%%1), m³"
            text = Replace(text, "%%1", cargoName)
            Select Case colorPrint
                Case True
                    fillBrush = New SolidBrush(GetStorageColor(crg))
                Case False
                    fillBrush = New SolidBrush(Color.Black)
            End Select
            rct = New Rectangle(tb_height - dy, dx + iWidth * i, cl_height, iWidth)
            g.DrawRectangle(linePen, rct)
            rct = New Rectangle(tb_height - dy + 5, dx + iWidth * i, cl_height - 10, iWidth)
            g.DrawString(text, textFont, fillBrush, rct, sf)
        Next
        '   Графики выработки и прогнозный гравиплазменные турели
        For n As Integer = 0 To 2
            '           Заголовок таблицы
            Select Case n
                Case 0
                    text = Localize.Text("[7,67] ") & ", m³"
                    fillBrush = New SolidBrush(Color.Black)
                Case 1
                    text = Localize.Text("[99,16], ") & Localize.Text("[99,28]")
                    Select Case colorPrint
                        Case True
                            fillBrush = New SolidBrush(Color.DarkGreen)
                        Case False
                            fillBrush = New SolidBrush(Color.Black)
                    End Select
                Case 2
                    text = Localize.Text("[99,18], ") & Localize.Text("[99,28]")
                    Select Case colorPrint
                        Case True
                            fillBrush = New SolidBrush(Color.Blue)
                        Case False
                            fillBrush = New SolidBrush(Color.Black)
                    End Select
            End Select
            ' Three trailing full-height headings for the total volume and the two cost columns,
            ' matching the last three body cells of each row.
            i += 1
            rct = New Rectangle(tb_height - dy, dx + iWidth * i, cl_height, iWidth)
            g.DrawRectangle(linePen, rct)
            rct = New Rectangle(tb_height - dy + 5, dx + iWidth * i, cl_height - 10, iWidth)
            g.DrawString(text, textFont, fillBrush, rct, sf)
        Next
        ' Turning back by 90° completes 360°, restoring the orientation for horizontal text.
        g.RotateTransform(90)
        ' g2 refers to the same Graphics object as g.
        Dim g2 As Graphics = g

        sf.Alignment = StringAlignment.Center
        Select Case colorPrint
            Case True
                backBrush = New SolidBrush(Color.WhiteSmoke)
            Case False
                backBrush = New SolidBrush(Color.White)
        End Select
        fillBrush = New SolidBrush(Color.Black)
        '   Этапы строительства
        If cargoWidth > 0 Then
            ' Group label over the build resource headings. It starts at the third column, is as
            ' wide as all of them, and sits in the strip left free above.
            rct = New Rectangle(dx + iWidth * 2, dy, cargoWidth, iHeight)
            g.FillRectangle(backBrush, rct)
            g.DrawRectangle(linePen, rct)
            g2.DrawString(Localize.Text("[7,37]"), textFont, fillBrush, rct, sf)
        End If
        '   Апгрейды
        If UpgradeWidth > 0 Then
            ' The upgrades label starts right after the build resource columns.
            rct = New Rectangle(dx + iWidth * 2 + cargoWidth, dy, UpgradeWidth, iHeight)
            g.FillRectangle(backBrush, rct)
            g.DrawRectangle(linePen, rct)
            g2.DrawString(Localize.Text("[7,38]"), textFont, fillBrush, rct, sf)
        End If
        g2 = Nothing
        ' The body starts below the full header band.
        dy += captionHeight
    End Sub

    ''' <summary>
    ''' Draws one row per stage to be built, grouped by sequence. Each row holds the stage number,
    ''' each ware's amount or a shaded empty cell, and the per-transport volumes. It ends with the
    ''' row's total volume and its cost in millions, plain and times 1.15, and two totals rows
    ''' follow. Columns follow the caption's order because both walk the same collections.
    ''' </summary>
    Private Sub Print_BuildTable(g As System.Drawing.Graphics, ByRef dx As Integer, ByRef dy As Integer, font As System.Drawing.Font, Optional colorPrint As Boolean = True)
        '   Основные вызовы функции печати таблицы
        Dim Station As user_station = Form_Main.SelectedStation
        Dim BuildResources As Collection = Nothing
        Dim Upgrades As Collection = Nothing
        Dim fntText As Font = font
        Dim fntTextBold As New Font(font, FontStyle.Bold)
        Dim fillBrush As New SolidBrush(Color.Black)
        Dim backBrush As New SolidBrush(Color.WhiteSmoke)
        Dim linePen As New Pen(Color.DarkGray)
        Dim text As String = ""
        Dim cell As Rectangle
        Dim sf As New StringFormat()

        Dim iHeightStyle As Integer = 0
        Dim drawAt As Boolean
        Dim ur As user_resource = Nothing
        '           Заголовок таблицы
        Dim rowHeight As Integer = 0
        Dim summary As Single = 0   ' Стоимость производства одного цикла
        Dim Summary_Cost As Single = 0

        Select Case colorPrint
            Case True
                linePen = New Pen(Color.DarkGray)
            Case False
                linePen = New Pen(Color.Black)
        End Select
        Dim cargoWidth As Integer = 0
        ' Sequences are read by letter, as in the layout routines. The stage rows of one sequence
        ' are stacked at dy + iHeight·iHeightStyle, and dy moves only after the sequence is done.
        For ind As Integer = 1 To Station.Sequences.Count
            rowHeight = 0
            iHeightStyle = 0
            Dim SequName As String = Choose(ind, "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T")
            Dim sequ As user_sequence = Station(SequName)
            For sti As Integer = 1 To sequ.Stages.Count
                cargoWidth = 0
                summary = 0
                Dim st As user_stage = sequ(sti)
                '       Проверяем, чтобы не печатались этапы строительства, которые никогда не будут построены
                drawAt = False
                ' The same row rule Set_BuildTable used to count rows, so the number of drawn rows
                ' matches the reported size.
                If Form_Main.Check_Building_ForNew.Checked Then
                    '       В случае включения в расчёт производства новых станций
                    If st.Used And Not st.Builded Then
                        drawAt = True
                    End If
                Else
                    '       В случае включения в расчёт производства только новых станций
                    If st.Used Then
                        drawAt = True
                    End If
                End If

                If drawAt Then
                    '       Стандартная отрисовка
                    Select Case colorPrint
                        Case True
                            fillBrush = New SolidBrush(Color.Black)
                            backBrush = New SolidBrush(Color.AliceBlue)
                        Case False
                            fillBrush = New SolidBrush(Color.Black)
                            backBrush = New SolidBrush(Color.White)
                    End Select
                    sf.Alignment = StringAlignment.Center
                    sf.LineAlignment = StringAlignment.Center
                    BuildResources = st.BuildResources(True)
                    Upgrades = st.Upgrades(True)
                    '           Пишем стадию строительства
                    cell = New Rectangle(dx + iWidth, dy + iHeight * iHeightStyle, iWidth, iHeight)
                    ' Stage number cell in the second column, on this stage's row.
                    g.FillRectangle(backBrush, cell)
                    g.DrawRectangle(linePen, cell)
                    g.DrawString(CStr(sti), fntTextBold, fillBrush, cell, sf)
                    rowHeight += iHeight
                    '           Обнуляем таблицу грузовых отсеков
                    For Each cc As Cargo_column In Cargo_Rows
                        ' Per-stage cargo volumes restart at 0 for each row.
                        cc.Volume = 0
                    Next
                    '           Заполняем ресурсы на строительство
                    For Each bldr As Resource_Row In Buildres_Rows
                        ' cargoWidth is the running column index, so the first ware lands at dx +
                        ' iWidth·2, matching the caption.
                        cargoWidth += 1
                        drawAt = False
                        cell = New Rectangle(dx + iWidth * (1 + cargoWidth), dy + iHeight * iHeightStyle, iWidth, iHeight)
                        If Not IsNothing(BuildResources) Then
                            '       Перебираем ресурсы в таблице Buildres_Rows
                            For Each ur In BuildResources
                                ' ur is declared outside the loop, so after Exit For it still
                                ' refers to the matching resource used below.
                                If ur.Ware.Id = bldr.WareId Then
                                    drawAt = True
                                    Exit For
                                End If
                            Next
                        End If
                        Select Case drawAt
                            Case True
                                g.DrawRectangle(linePen, cell)
                                ' Running per-ware totals for the bottom rows.
                                bldr.Amount += ur.Amount
                                bldr.Volume += ur.Amount * ur.Ware.Volume
                                ' Row cost under the build-resource price setting; a setting
                                ' without a case here adds nothing.
                                Select Case user.UsedBuildResourcesPrice
                                    Case user.ProductPrices.User
                                        summary += ur.Amount * Station.Price_Buy(ur.Ware.Id)
                                    Case user.ProductPrices.Min
                                        summary += ur.Amount * ur.Ware.Price.Min
                                    Case user.ProductPrices.Average
                                        summary += ur.Amount * ur.Ware.Price.Average
                                    Case user.ProductPrices.Max
                                        summary += ur.Amount * ur.Ware.Price.Max
                                End Select
                                text = ur.Amount.ToString
                                '       Пишем объём грузовых отсеков
                                Dim ut_type As String = xr.Wares.Item(ur.Ware.Id).Transport
                                ' Set_BuildTable collected the transport of every included ware,
                                ' so this key exists. Both the stage volume and the overall volume
                                ' of that transport grow.
                                Dim _ctk As print.Cargo_column = Cargo_Rows.Item(ut_type)
                                _ctk.Volume += ur.Amount * ur.Ware.Volume
                                _ctk.Total_Volume += ur.Amount * ur.Ware.Volume
                                bldr.Cargo = ut_type
                                Select Case colorPrint
                                    Case True
                                        fillBrush = New SolidBrush(GetStorageColor(ut_type))
                                    Case False
                                        fillBrush = New SolidBrush(Color.Black)
                                End Select
                                g.DrawString(text, fntText, fillBrush, cell, sf)
                            Case False
                                Select Case colorPrint
                                    Case True
                                        backBrush = New SolidBrush(Color.WhiteSmoke)
                                    Case False
                                        backBrush = New SolidBrush(Color.LightGray)
                                End Select
                                g.FillRectangle(backBrush, cell)
                                g.DrawRectangle(linePen, cell)
                        End Select
                    Next
                    ' Upgrades fill the columns after the build resources in the same way, but are
                    ' priced by the upgrade setting.
                    For Each bldr As Resource_Row In Upgrades_Rows
                        cargoWidth += 1
                        drawAt = False
                        cell = New Rectangle(dx + iWidth * (1 + cargoWidth), dy + iHeight * iHeightStyle, iWidth, iHeight)
                        If Not IsNothing(Upgrades) Then

                            For Each ur In Upgrades
                                If ur.Ware.Id = bldr.WareId Then
                                    drawAt = True
                                    Exit For
                                End If
                            Next
                        End If
                        Select Case drawAt
                            Case True
                                g.DrawRectangle(linePen, cell)
                                bldr.Amount += ur.Amount
                                bldr.Volume += ur.Amount * ur.Ware.Volume
                                Select Case user.UsedUpgradesPrice
                                    Case user.ProductPrices.User
                                        summary += ur.Amount * Station.Price_Buy(ur.Ware.Id)
                                    Case user.ProductPrices.Min
                                        summary += ur.Amount * ur.Ware.Price.Min
                                    Case user.ProductPrices.Average
                                        summary += ur.Amount * ur.Ware.Price.Average
                                    Case user.ProductPrices.Max
                                        summary += ur.Amount * ur.Ware.Price.Max
                                End Select
                                text = ur.Amount.ToString
                                '       Пишем объём грузовых отсеков
                                Dim ut_type As String = xr.Wares.Item(ur.Ware.Id).Transport
                                Dim _ctk As print.Cargo_column = Cargo_Rows.Item(ut_type)
                                _ctk.Volume += ur.Amount * ur.Ware.Volume
                                _ctk.Total_Volume += ur.Amount * ur.Ware.Volume
                                bldr.Cargo = ut_type
                                Select Case colorPrint
                                    Case True
                                        fillBrush = New SolidBrush(GetStorageColor(ut_type))
                                    Case False
                                        fillBrush = New SolidBrush(Color.Black)
                                End Select
                                g.DrawString(text, fntText, fillBrush, cell, sf)
                            Case False
                                Select Case colorPrint
                                    Case True
                                        backBrush = New SolidBrush(Color.WhiteSmoke)
                                    Case False
                                        backBrush = New SolidBrush(Color.LightGray)
                                End Select
                                g.FillRectangle(backBrush, cell)
                                g.DrawRectangle(linePen, cell)
                        End Select
                    Next

                    ' ------------ Фиксированные данные --------------
                    fntText = New Font(font, FontStyle.Bold)
                    '   Общий объём грузовых отсеков
                    Dim Volume As Long = 0
                    ' Per-stage cargo volumes, shown only when above 0 and summed into Volume for
                    ' the next cell.
                    For Each ctk As Cargo_column In Cargo_Rows
                        cargoWidth += 1
                        cell = New Rectangle(dx + iWidth * (1 + cargoWidth), dy + iHeight * iHeightStyle, iWidth, iHeight)
                        g.DrawRectangle(linePen, cell)
                        Volume += ctk.Volume
                        If ctk.Volume > 0 Then
                            Select Case colorPrint
                                Case True
                                    fillBrush = New SolidBrush(GetStorageColor(ctk.Cargo))
                                Case False
                                    fillBrush = New SolidBrush(Color.Black)
                            End Select
                            g.DrawString(ctk.Volume, fntText, fillBrush, cell, sf)
                        End If
                    Next
                    '       Тотал объёма грузовых отсеков локации
                    cargoWidth += 1
                    ' Total volume of this stage row.
                    fillBrush = New SolidBrush(Color.Black)
                    cell = New Rectangle(dx + iWidth * (1 + cargoWidth), dy + iHeight * iHeightStyle, iWidth, iHeight)
                    g.DrawRectangle(linePen, cell)
                    g.DrawString(Volume, fntText, fillBrush, cell, sf)
                    '           Выводим стоимость производимого продукта
                    cargoWidth += 1
                    Select Case colorPrint
                        Case True
                            fillBrush = New SolidBrush(Color.DarkGreen)
                        Case False
                            fillBrush = New SolidBrush(Color.Black)
                    End Select
                    cell = New Rectangle(dx + iWidth * (1 + cargoWidth), dy + iHeight * iHeightStyle, iWidth, iHeight)
                    g.DrawRectangle(linePen, cell)
                    ' Cost in millions with two decimals; if that rounds to 0, three decimals are
                    ' used. Example: 1 234 567 gives 1.23, while 4 000 gives 0 and then 0.004. The
                    ' comparison with 0 is numeric.
                    text = Math.Round(summary / 1000000.0!, 2)
                    If text = 0 Then
                        text = Math.Round(summary / 1000000.0!, 3)
                    End If
                    g.DrawString(text, fntText, fillBrush, cell, sf)
                    cargoWidth += 1
                    Select Case colorPrint
                        Case True
                            fillBrush = New SolidBrush(Color.Blue)
                        Case False
                            fillBrush = New SolidBrush(Color.Black)
                    End Select
                    cell = New Rectangle(dx + iWidth * (1 + cargoWidth), dy + iHeight * iHeightStyle, iWidth, iHeight)
                    g.DrawRectangle(linePen, cell)
                    ' The same figure times 1.15, so 1 234 567 gives 1.42.
                    text = Math.Round(summary / 1000000.0! * 1.15, 2)
                    If text = 0 Then
                        text = Math.Round(summary / 1000000.0! * 1.15, 3)
                    End If

                    g.DrawString(text, fntText, fillBrush, cell, sf)
                    ' Accumulates the unscaled row cost for the totals row.
                    Summary_Cost += (summary)
                    fntText = font
                    ' The next stage row of this sequence goes one row lower.
                    iHeightStyle += 1
                End If
            Next
            ' A sequence with no drawn stages adds no cell and no height.
            If rowHeight > 0 Then
                fillBrush = New SolidBrush(Color.Black)

                Select Case colorPrint
                    Case True
                        backBrush = New SolidBrush(Color.AliceBlue)
                    Case False
                        backBrush = New SolidBrush(Color.White)
                End Select
                ' The sequence letter cell spans all of that sequence's stage rows in the first
                ' column.
                cell = New Rectangle(dx, dy, iWidth, rowHeight)
                g.FillRectangle(backBrush, cell)
                g.DrawRectangle(linePen, cell)
                g.DrawString(SequName, fntTextBold, fillBrush, cell, sf)

                dy += rowHeight
            End If
        Next
        '   Печатаем последнюю строку
        fntText = New Font(font, FontStyle.Bold)
        '   Выводим технические данные
        cell = New Rectangle(dx, dy, iWidth, iHeight * 2)
        ' Two totals rows follow. The label spans both rows in the first column, and the second
        ' column names them volume and amount.
        g.DrawRectangle(linePen, cell)
        g.DrawString(Localize.Text("[99,16]"), fntText, fillBrush, cell, sf)
        cell = New Rectangle(dx + iWidth, dy, iWidth, iHeight)
        g.DrawRectangle(linePen, cell)
        g.DrawString("m³", fntText, fillBrush, cell, sf)
        cell = New Rectangle(dx + iWidth, dy + iHeight, iWidth, iHeight)
        g.DrawRectangle(linePen, cell)
        g.DrawString(Localize.Text("[7,68]"), fntText, fillBrush, cell, sf)
        '       Общий объём ресурсов
        cargoWidth = 0
        ' Per-ware totals over all drawn stages: volume on the first row and amount on the second,
        ' coloured by the transport recorded while drawing.
        For Each res As Resource_Row In Buildres_Rows
            cargoWidth += 1
            Select Case colorPrint
                Case True
                    fillBrush = New SolidBrush(GetStorageColor(res.Cargo))
                Case False
                    fillBrush = New SolidBrush(Color.Black)
            End Select
            cell = New Rectangle(dx + iWidth * (1 + cargoWidth), dy, iWidth, iHeight)
            g.DrawRectangle(linePen, cell)
            text = res.Volume
            g.DrawString(text, fntText, fillBrush, cell, sf)
            cell = New Rectangle(dx + iWidth * (1 + cargoWidth), dy + iHeight, iWidth, iHeight)
            g.DrawRectangle(linePen, cell)
            text = res.Amount
            g.DrawString(text, fntText, fillBrush, cell, sf)
        Next
        For Each res As Resource_Row In Upgrades_Rows
            cargoWidth += 1
            Select Case colorPrint
                Case True
                    fillBrush = New SolidBrush(GetStorageColor(res.Cargo))
                Case False
                    fillBrush = New SolidBrush(Color.Black)
            End Select
            cell = New Rectangle(dx + iWidth * (1 + cargoWidth), dy, iWidth, iHeight)
            g.DrawRectangle(linePen, cell)
            text = res.Volume
            g.DrawString(text, fntText, fillBrush, cell, sf)
            cell = New Rectangle(dx + iWidth * (1 + cargoWidth), dy + iHeight, iWidth, iHeight)
            g.DrawRectangle(linePen, cell)
            text = res.Amount
            g.DrawString(text, fntText, fillBrush, cell, sf)
        Next
        Dim full_cargo As Long = 0
        Dim mlen As Integer = 0
        ' left is where the first cargo column starts; after N ware and upgrade columns it is dx +
        ' iWidth·(2 + N).
        Dim left As Integer = dx + iWidth * (2 + cargoWidth)
        For Each ctk As Cargo_column In Cargo_Rows
            cargoWidth += 1
            ' Total_Volume sums over every stage, and full_cargo adds these up for the overall
            ' figure. mlen widens by one column per transport.
            full_cargo += ctk.Total_Volume
            mlen += iWidth
            Select Case colorPrint
                Case True
                    fillBrush = New SolidBrush(GetStorageColor(ctk.Cargo))
                Case False
                    fillBrush = New SolidBrush(Color.Black)
            End Select
            cell = New Rectangle(dx + iWidth * (1 + cargoWidth), dy, iWidth, iHeight)
            g.DrawRectangle(linePen, cell)
            text = ctk.Total_Volume
            g.DrawString(text, fntText, fillBrush, cell, sf)
        Next
        '       Заполняем тотал объёмов
        cargoWidth += 1
        fillBrush = New SolidBrush(Color.Black)
        cell = New Rectangle(dx + iWidth * (1 + cargoWidth), dy, iWidth, iHeight)
        g.DrawRectangle(linePen, cell)
        text = full_cargo
        g.DrawString(text, fntText, fillBrush, cell, sf)
        ' mlen now spans the cargo columns plus the total volume column.
        mlen += iWidth
        '... цена строительства
        cargoWidth += 1
        Select Case colorPrint
            Case True
                fillBrush = New SolidBrush(Color.DarkGreen)
            Case False
                fillBrush = New SolidBrush(Color.Black)
        End Select

        ' The two cost cells span both totals rows.
        cell = New Rectangle(dx + iWidth * (1 + cargoWidth), dy, iWidth, iHeight * 2)
        g.DrawRectangle(linePen, cell)
        text = Math.Round(Summary_Cost / 1000000.0!, 2)
        ' Here the rounded value is compared with the string "0"; with three decimals, a small
        ' cost still shows.
        If text = "0" Then
            text = Math.Round(Summary_Cost / 1000000.0!, 3)
        End If
        g.DrawString(text, fntText, fillBrush, cell, sf)

        cargoWidth += 1
        Select Case colorPrint
            Case True
                fillBrush = New SolidBrush(Color.Blue)
            Case False
                fillBrush = New SolidBrush(Color.Black)
        End Select
        cell = New Rectangle(dx + iWidth * (1 + cargoWidth), dy, iWidth, iHeight * 2)
        g.DrawRectangle(linePen, cell)
        text = Math.Round(Summary_Cost / 1000000.0! * 1.15, 2)
        If text = "0" Then
            text = Math.Round(Summary_Cost / 1000000.0! * 1.15, 3)
        End If
        g.DrawString(text, fntText, fillBrush, cell, sf)

        sf.Alignment = StringAlignment.Far
        fillBrush = New SolidBrush(Color.Black)
        ' The label sits under the cargo and total columns, right-aligned on the second totals
        ' row.
        cell = New Rectangle(left, dy + iHeight, mlen, iHeight)
        g.DrawRectangle(linePen, cell)
        text = Localize.Text("[99,17], ") & Localize.Text("[99,28]")
        g.DrawString(text, fntText, fillBrush, cell, sf)
    End Sub
End Module
