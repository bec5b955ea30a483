''' <summary>
''' Dialog that edits the print settings and print document it takes from Form_Main, then previews
''' or prints. On load it localizes the controls, fills the printer list, and copies the stored
''' settings into the controls, in that order. Each control's change handler writes its value
''' straight back to printSettings, so there is no separate apply step. Radio buttons and checkboxes
''' enable or disable the options that depend on them, and SetSettings calls several of those
''' handlers directly so the enabled states match the loaded values. Choosing a printer refills the
''' paper list, and choosing a paper recomputes page size and printable area through the landscape
''' handler.
''' </summary>
Public Class Form_Print

    ''' <summary>
    ''' Read from Form_Main once, when the form instance is built. An open dialog does not see a
    ''' later assignment to Form_Main.PrintSettings; every handler below writes into this field.
    ''' </summary>
    Dim printSettings As print_setting = Form_Main.PrintSettings
    ''' <summary>
    ''' Printer name and paper size chosen here are written into this document's PrinterSettings.
    ''' </summary>
    Dim printDoc As Printing.PrintDocument = Form_Main.printDoc

    Private Sub SetFormLocalization()
        ' The form's own caption is translated here; each top-level control is passed to
        ' SetLocalization.
        Me.Text = xr.Localize.Text(Me.Text)
        If Me.HasChildren Then
            For Each c As Control In Me.Controls
                SetLocalization(c)
            Next
        End If

    End Sub


    Private Sub Form_Print_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, whether by Cancel, Print or Preview, so the page manager's pages
        ' are dropped each time the dialog ends.
        printSettings.PageManager.Pages = Nothing

    End Sub
    '''<summary>Loads form</summary>
    Private Sub Form_Print_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set before localizing and loading so that text and layout use the system dialog font.
        Me.Font = System.Drawing.SystemFonts.DialogFont
        SetFormLocalization()
        ' Printers must be loaded before SetSettings. Selecting a printer runs
        ' Combo_Printers_SelectedIndexChanged, which fills the paper list and recomputes page
        ' geometry from the stored landscape flag.
        Load_Printers()
        SetSettings()
    End Sub
    '''<summary>Sets current print settings to form</summary>
    Private Sub SetSettings()
        ' Setting Checked fires each control's CheckedChanged handler, which writes the same value
        ' back. Checked raises no event when the value does not change, so the radio handlers are
        ' also called directly. Otherwise enabled states would stay as the designer left them
        ' whenever a stored value equals the default.
        With printSettings
            'Tab
            If IsNothing(Form_Main.SelectedStation) Then
                Page_Station.Enabled = False
                Tab_Print.SelectedIndex = 0
            Else
                Page_Station.Enabled = True
                Tab_Print.SelectedIndex = 1
            End If
            'Printer
            With .Printer
                Check_Landscape.Checked = .Landscape
                Check_ColorPrint.Checked = .ColorPrint
            End With
            ' Called directly because SelectedIndex raises no event when it already holds the
            ' chosen index. The handler ignores its arguments, so Nothing is passed.
            Tab_Print_SelectedIndexChanged(Nothing, Nothing)
            'Complex
            With .Print_ComplexSettings
                Radio_Complex_Balance.Checked = .Balance
                Radio_Complex_Balance_CheckedChanged(Me, New System.EventArgs)
                Check_Complex_Wares.Checked = .Wares
                Check_Complex_Products.Checked = .Products
                Check_Complex_Resources.Checked = .Resources
                Radio_Complex_Tree.Checked = .Tree
                Radio_Complex_Tree_CheckedChanged(Me, New System.EventArgs)
                Check_OnlyUsedStation.Checked = .OnlyUsedStations
                Check_StationTree.Checked = .StationTree
                Check_OnlyUsedStationItems.Checked = .OnlyUsedStationItems
            End With
            'Station
            With .Print_StationSettings
                Radio_S_Production.Checked = .Production
                Radio_S_Production_CheckedChanged(Me, New System.EventArgs)
                Check_S_Wares.Checked = .Wares
                Check_S_Products.Checked = .Products
                Check_S_Resources.Checked = .Resources
                Check_S_Storages.Checked = .Storages
                Radio_S_Tree.Checked = .Tree
                Radio_S_Tree_CheckedChanged(Me, New System.EventArgs)
                Check_S_OnlyUsed.Checked = .OnlyUsed
                Check_S_Components.Checked = .Components
                Check_S_Fabrics.Checked = .FabricComponents
                Check_S_Storage.Checked = .StorageComponents
                Check_S_Others.Checked = .OtherComponents
                Radio_S_Building.Checked = .Building
                Radio_S_Building_CheckedChanged(Me, New System.EventArgs)
                ' ForNewOnly is recomputed on every load and the stored value is ignored. It is
                ' True only when a station is selected and HasNewStages is True; it is False when
                ' there is no station or the station has no new stages.
                Dim station As user_station = Form_Main.SelectedStation
                .ForNewOnly = False
                If IsNothing(station) = False Then
                    If station.HasNewStages Then
                        .ForNewOnly = True
                    End If
                End If
                Check_S_ForNewOnly.Checked = .ForNewOnly
                Check_S_BuildResources.Checked = .BuildResources
                Check_S_Upgrades.Checked = .Upgrades
                Check_S_Cargo.Checked = .Cargo
            End With
        End With

    End Sub
    '''<summary>Loads printers to form and selects currently used printer</summary>
    Private Sub Load_Printers()

        ' A new PrintDocument starts on the system's default printer, so its PrinterName is the
        ' default printer's name.
        Dim docu As New Printing.PrintDocument
        Dim defaultprinter As String = docu.PrinterSettings.PrinterName

        Combo_Printers.Items.Clear()

        For Each strprinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            Combo_Printers.Items.Add(strprinter)
            ' With no stored printer name, the default printer is selected; otherwise only an
            ' exact match of the stored name is. If the stored printer is no longer installed,
            ' nothing is selected, SelectedIndex stays -1 and the paper list is left unfilled.
            If printSettings.Printer.PrinterName = "" Then
                If strprinter = defaultprinter Then
                    ' Setting SelectedIndex runs Combo_Printers_SelectedIndexChanged at once,
                    ' inside this loop.
                    Combo_Printers.SelectedIndex = Combo_Printers.Items.IndexOf(strprinter)
                End If
            ElseIf strprinter = printSettings.Printer.PrinterName Then
                Combo_Printers.SelectedIndex = Combo_Printers.Items.IndexOf(strprinter)
            End If
        Next
    End Sub
    '''<summary>Selects print to print</summary>
    Private Sub Tab_Print_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tab_Print.SelectedIndexChanged
        ' b enables or disables Preview and Print. Tab 0 selects the complex print. Tab 1 selects
        ' the station print only when a station exists; without one, the buttons are disabled and
        ' the flags keep their previous values. Any other index changes no flags and leaves the
        ' buttons enabled.
        Dim b As Boolean = True

        Select Case Tab_Print.SelectedIndex
            Case 0
                printSettings.Print_Complex = True
                printSettings.Print_Station = False
                printSettings.Print_Component = False
                b = True
            Case 1
                If IsNothing(Form_Main.SelectedStation) = False Then
                    printSettings.Print_Complex = False
                    printSettings.Print_Station = True
                    printSettings.Print_Component = False
                    b = True
                Else
                    b = False
                End If

        End Select
        Button_Preview.Enabled = b
        Button_Print.Enabled = b
    End Sub
    '''<summary>Sets selected printer to print</summary>
    Private Sub Combo_Printers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo_Printers.SelectedIndexChanged

        'Document setzen
        If Combo_Printers.SelectedIndex <> -1 Then

            ' The combo text is the installed printer name added by Load_Printers.
            printDoc.PrinterSettings.PrinterName = Combo_Printers.Text
            Dim StatusStr As String = ""
            Dim computer As String = "localhost"
            ' Late-bound WMI query for all Win32_Printer instances on the local machine.
            ' objPrinter.Name and objPrinter.PrinterStatus below are resolved at run time, which
            ' needs Option Strict Off.
            Dim objWMIService As Object = GetObject("winmgmts://" & computer).InstancesOf("win32_Printer")

            For Each objPrinter As Object In objWMIService
                ' Matched by exact name. If no instance matches, StatusStr stays empty and the
                ' status label is blank.
                If objPrinter.Name = printDoc.PrinterSettings.PrinterName Then
                    ' Each status code maps to its own localization key, except that codes 1 and 2
                    ' share one key. Any code outside 1 to 18 uses the last key as a fallback.
                    Select Case objPrinter.PrinterStatus
                        Case 1, 2
                            StatusStr = xr.Localize.Text("[8,80]")
                        Case 3
                            StatusStr = xr.Localize.Text("[8,81]")
                        Case 4
                            StatusStr = xr.Localize.Text("[8,82]")
                        Case 5
                            StatusStr = xr.Localize.Text("[8,83]")
                        Case 6
                            StatusStr = xr.Localize.Text("[8,84]")
                        Case 7
                            StatusStr = xr.Localize.Text("[8,85]")
                        Case 8
                            StatusStr = xr.Localize.Text("[8,86]")
                        Case 9
                            StatusStr = xr.Localize.Text("[8,87]")
                        Case 10
                            StatusStr = xr.Localize.Text("[8,88]")
                        Case 11
                            StatusStr = xr.Localize.Text("[8,89]")
                        Case 12
                            StatusStr = xr.Localize.Text("[8,90]")
                        Case 13
                            StatusStr = xr.Localize.Text("[8,91]")
                        Case 14
                            StatusStr = xr.Localize.Text("[8,92]")
                        Case 15
                            StatusStr = xr.Localize.Text("[8,93]")
                        Case 16
                            StatusStr = xr.Localize.Text("[8,94]")
                        Case 17
                            StatusStr = xr.Localize.Text("[8,95]")
                        Case 18
                            StatusStr = xr.Localize.Text("[8,96]")
                        Case Else
                            StatusStr = xr.Localize.Text("[8,97]")
                    End Select

                End If
                ' Puts the stored color flag back into the box; its handler then writes that same
                ' value back, so the setting is unchanged.
                Check_ColorPrint.Checked = printSettings.Printer.ColorPrint
            Next
            Label_Printer_Status.Text = StatusStr

            'Lädt die Papier Größen in den Printerdialog
            Combo_PageSize.Items.Clear()

            ' First preselects whichever paper the document currently uses as its default.
            For Each size As System.Drawing.Printing.PaperSize In printDoc.PrinterSettings.PaperSizes
                Dim sizeName As String = size.PaperName
                Combo_PageSize.Items.Add(sizeName)
                If printDoc.DefaultPageSettings.PaperSize.PaperName = size.PaperName Then
                    Combo_PageSize.SelectedIndex = Combo_PageSize.Items.IndexOf(sizeName)
                End If
            Next

            ' The stored paper name overrides that default only when the stored printer is the one
            ' just chosen. For example, stored printer A with PageName A4: choosing A again
            ' selects A4, while choosing B keeps B's default paper. If the name is not in the
            ' list, IndexOf gives -1 and the selection is cleared.
            With printSettings.Printer
                If .PrinterName = printDoc.PrinterSettings.PrinterName Then
                    Combo_PageSize.SelectedIndex = Combo_PageSize.Items.IndexOf(.PageName)
                End If
                ' Recorded after the comparison above; doing it first would make the stored paper
                ' apply to every printer.
                .PrinterName = printDoc.PrinterSettings.PrinterName
            End With
        End If
    End Sub
    '''<summary>Sets landscape setting</summary>
    Private Sub Check_Landscape_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_Landscape.CheckedChanged
        ' The paper combo calls this too, before SetSettings has put the stored flag in the box.
        If sender Is Check_Landscape Then printSettings.Printer.Landscape = Check_Landscape.Checked
        ' Mono leaves PrintableArea empty and draws from the paper's corner, so there the whole
        ' paper is the printable area; its Bounds are the paper less the margins.
        Dim paper As Printing.PaperSize = printDoc.PrinterSettings.DefaultPageSettings.PaperSize
        Dim area As RectangleF = printDoc.PrinterSettings.DefaultPageSettings.PrintableArea
        If area.IsEmpty Then area = New RectangleF(0, 0, paper.Width, paper.Height)
        ' Landscape swaps X with Y and Width with Height. For example, an area at 25,30 of size
        ' 777x1109 becomes an area at 30,25 of size 1109x777.
        If printSettings.Printer.Landscape = True Then
            Dim r As New RectangleF
            r.X = area.Y
            r.Y = area.X
            r.Width = area.Height
            r.Height = area.Width
            printSettings.Printer.PrintableArea = r
            ' The page size comes from the paper size, swapped the same way: paper of 827x1169
            ' gives a landscape PageSize of 1169x827.
            printSettings.Printer.PageSize = New SizeF(paper.Height, paper.Width)
        Else
            ' Portrait keeps the printer's printable area and paper size unchanged, in the units
            ' the paper size reports.
            printSettings.Printer.PrintableArea = area
            printSettings.Printer.PageSize = New SizeF(paper.Width, paper.Height)
        End If
    End Sub
    '''<summary>Sets colorprint setting</summary>
    Private Sub Check_ColorPrint_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_ColorPrint.CheckedChanged
        printSettings.Printer.ColorPrint = Check_ColorPrint.Checked
    End Sub
    '''<summary>selects paper size</summary>
    Private Sub Combo_PageSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo_PageSize.SelectedIndexChanged
        ' Finds the chosen paper by name. Each match stores the name, makes that paper the
        ' document's default and recomputes the geometry, so with duplicate names the last match
        ' wins. A cleared selection (Nothing) matches nothing and changes nothing.
        For Each size As Printing.PaperSize In printDoc.PrinterSettings.PaperSizes
            If size.PaperName = Combo_PageSize.SelectedItem Then
                printSettings.Printer.PageName = size.PaperName
                printDoc.PrinterSettings.DefaultPageSettings.PaperSize = size
                ' The combo is passed as sender, so the landscape handler keeps the stored flag
                ' rather than reading the checkbox.
                Check_Landscape_CheckedChanged(sender, e)
            End If
        Next
    End Sub
    '''<summary>Open printpreview</summary>
    Private Sub Button_Preview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Preview.Click
        ' The preview opens modally. If it returns OK, this dialog also closes with OK; any other
        ' result leaves this dialog open.
        If Form_PrintPreview.ShowDialog() = Windows.Forms.DialogResult.OK Then DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Cancel.Click
        ' Setting DialogResult closes the modal dialog, which also runs the FormClosing handler
        ' above.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button_Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Print.Click
        ' The dialog closes with OK only after DoPrint returns.
        print.DoPrint()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' The balance choice enables the wares, products and resources boxes. Their checked values
    ''' stay in the settings even while they are disabled.
    ''' </summary>
    Private Sub Radio_Complex_Balance_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio_Complex_Balance.CheckedChanged
        Dim b As Boolean = Radio_Complex_Balance.Checked
        printSettings.Print_ComplexSettings.Balance = b
        Check_Complex_Wares.Enabled = b
        Check_Complex_Products.Enabled = b
        Check_Complex_Resources.Enabled = b

    End Sub

    Private Sub Check_Complex_Wares_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_Complex_Wares.CheckedChanged
        printSettings.Print_ComplexSettings.Wares = Check_Complex_Wares.Checked
    End Sub
    Private Sub Check_Complex_Products_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_Complex_Products.CheckedChanged
        printSettings.Print_ComplexSettings.Products = Check_Complex_Products.Checked
    End Sub

    Private Sub Check_Complex_Resources_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_Complex_Resources.CheckedChanged
        printSettings.Print_ComplexSettings.Resources = Check_Complex_Resources.Checked
    End Sub

    Private Sub Radio_Complex_Tree_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio_Complex_Tree.CheckedChanged
        ' Enabling the two boxes here also fires their EnabledChanged handlers. Those carry the
        ' state on to the station-tree and used-items boxes.
        Dim b As Boolean = Radio_Complex_Tree.Checked
        printSettings.Print_ComplexSettings.Tree = b
        Check_OnlyUsedStation.Enabled = b
        Check_StationTree.Enabled = b

    End Sub

    Private Sub Check_OnlyUsedStation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_OnlyUsedStation.CheckedChanged
        printSettings.Print_ComplexSettings.OnlyUsedStations = Check_OnlyUsedStation.Checked
    End Sub

    Private Sub Check_OnlyUsedStation_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_OnlyUsedStation.EnabledChanged

        ' The station-tree box follows this box's enabled state, which in turn runs
        ' Check_StationTree_EnabledChanged.
        Check_StationTree.Enabled = Check_OnlyUsedStation.Enabled
    End Sub

    Private Sub Check_StationTree_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_StationTree.CheckedChanged
        Dim b As Boolean = Check_StationTree.Checked
        ' The used-items box is usable only while the station tree is checked.
        printSettings.Print_ComplexSettings.StationTree = b
        Check_OnlyUsedStationItems.Enabled = b

    End Sub
    '''<summary>Ändert das enable des weiteren Kastens</summary>
    Private Sub Check_StationTree_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_StationTree.EnabledChanged

        ' When re-enabled, the used-items box again follows the station-tree checkmark. When
        ' disabled, the used-items box is disabled whatever the checkmark. This completes the
        ' chain from the tree radio button down to OnlyUsedStationItems.
        If Check_StationTree.Enabled = True Then
            Check_StationTree_CheckedChanged(sender, e)
        Else
            Check_OnlyUsedStationItems.Enabled = False
        End If
    End Sub

    Private Sub Check_OnlyUsedStationItems_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_OnlyUsedStationItems.CheckedChanged
        printSettings.Print_ComplexSettings.OnlyUsedStationItems = Check_OnlyUsedStationItems.Checked
    End Sub

    Private Sub Radio_S_Production_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio_S_Production.CheckedChanged
        ' The production choice gates four content boxes, read back from the value just stored.
        printSettings.Print_StationSettings.Production = Radio_S_Production.Checked
        Check_S_Wares.Enabled = printSettings.Print_StationSettings.Production
        Check_S_Products.Enabled = printSettings.Print_StationSettings.Production
        Check_S_Resources.Enabled = printSettings.Print_StationSettings.Production
        Check_S_Storages.Enabled = printSettings.Print_StationSettings.Production
    End Sub

    Private Sub Radio_S_Tree_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio_S_Tree.CheckedChanged
        printSettings.Print_StationSettings.Tree = Radio_S_Tree.Checked
        ' Enabling or disabling the components box fires Check_S_Components_EnabledChanged, which
        ' gates the three component-type boxes.
        Check_S_OnlyUsed.Enabled = printSettings.Print_StationSettings.Tree
        Check_S_Components.Enabled = printSettings.Print_StationSettings.Tree

    End Sub

    Private Sub Radio_S_Building_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio_S_Building.CheckedChanged

        Dim b As Boolean = Radio_S_Building.Checked
        printSettings.Print_StationSettings.Building = b
        Dim station As user_station = Form_Main.SelectedStation
        ' Without a selected station the new-only box keeps its current enabled state. The three
        ' build boxes below still follow the radio button.
        If IsNothing(station) = False Then
            If station.HasNewStages Then
                ' The new-only option is offered only for a station with new stages, and only
                ' while the building print is chosen.
                If b Then
                    Check_S_ForNewOnly.Enabled = True
                Else
                    Check_S_ForNewOnly.Enabled = False
                End If
            Else
                Check_S_ForNewOnly.Enabled = False
            End If
        End If
        Check_S_BuildResources.Enabled = b
        Check_S_Upgrades.Enabled = b
        Check_S_Cargo.Enabled = b
    End Sub
    Private Sub Radio_S_Table_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio_S_Table.CheckedChanged
        ' SetSettings does not load this radio button, so the Table flag changes only when this
        ' button's checked state changes.
        Dim b As Boolean = Radio_S_Table.Checked
        printSettings.Print_StationSettings.Table = b
    End Sub
    Private Sub Check_S_Wares_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_S_Wares.CheckedChanged
        printSettings.Print_StationSettings.Wares = Check_S_Wares.Checked
    End Sub

    Private Sub Check_S_Products_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_S_Products.CheckedChanged
        printSettings.Print_StationSettings.Products = Check_S_Products.Checked
    End Sub

    Private Sub Check_S_Resources_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_S_Resources.CheckedChanged
        printSettings.Print_StationSettings.Resources = Check_S_Resources.Checked
    End Sub

    Private Sub Check_S_Storages_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_S_Storages.CheckedChanged
        printSettings.Print_StationSettings.Storages = Check_S_Storages.Checked
    End Sub

    Private Sub Check_S_OnlyUsed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_S_OnlyUsed.CheckedChanged
        printSettings.Print_StationSettings.OnlyUsed = Check_S_OnlyUsed.Checked
    End Sub

    Private Sub Check_S_Components_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_S_Components.CheckedChanged
        printSettings.Print_StationSettings.Components = Check_S_Components.Checked
        ' Called directly because checking or unchecking changes no Enabled value, so the sub-box
        ' gates would not otherwise update.
        Check_S_Components_EnabledChanged(sender, e)
    End Sub

    Private Sub Check_S_Components_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_S_Components.EnabledChanged
        Dim b As Boolean
        ' The component-type boxes are usable only when components is checked and its box is
        ' itself enabled. For example, checked but disabled by the tree radio button gives False.
        If printSettings.Print_StationSettings.Components = True And Check_S_Components.Enabled = True Then
            b = True
        Else
            b = False
        End If
        Check_S_Fabrics.Enabled = b
        Check_S_Storage.Enabled = b
        Check_S_Others.Enabled = b
    End Sub

    Private Sub Check_S_Fabrics_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_S_Fabrics.CheckedChanged
        printSettings.Print_StationSettings.FabricComponents = Check_S_Fabrics.Checked
    End Sub

    Private Sub Check_S_Storage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_S_Storage.CheckedChanged
        printSettings.Print_StationSettings.StorageComponents = Check_S_Storage.Checked
    End Sub

    Private Sub Check_S_Others_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_S_Others.CheckedChanged
        printSettings.Print_StationSettings.OtherComponents = Check_S_Others.Checked
    End Sub

    Private Sub Check_S_ForNewOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_S_ForNewOnly.CheckedChanged
        ' SetSettings overwrites this flag on every load, so the choice made here lasts only until
        ' the dialog is opened again.
        printSettings.Print_StationSettings.ForNewOnly = Check_S_ForNewOnly.Checked
    End Sub

    Private Sub Check_S_BuildResources_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_S_BuildResources.CheckedChanged
        ' Like the upgrades and cargo boxes below, this box is usable only while the building
        ' radio button is checked.
        printSettings.Print_StationSettings.BuildResources = Check_S_BuildResources.Checked
    End Sub

    Private Sub Check_S_Upgrades_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_S_Upgrades.CheckedChanged
        printSettings.Print_StationSettings.Upgrades = Check_S_Upgrades.Checked
    End Sub
    Private Sub Check_S_Cargo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_S_Cargo.CheckedChanged
        printSettings.Print_StationSettings.Cargo = Check_S_Cargo.Checked
    End Sub

End Class
