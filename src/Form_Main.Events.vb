' Sets up, drives and tears down the main window, and keeps its controls consistent with the
' current complex, station and ware. Startup loads game data, localizes and docks the hidden
' content pages, fills the builder, universe and ware selectors, opens an empty complex and
' restores the saved window bounds; closing asks about unsaved complexes and writes the bounds
' back. The shared flag CanChangeValue gates the combo handlers, so code can set a selection
' without running the handler's side effects. SelectedComplex, SelectedStation and
' Button_Accept_Station carry state between the handlers, and several handlers call each other or
' call paint handlers directly to refresh views. Keyboard shortcuts copy the panel under the mouse
' to the clipboard, reset the stored game path or save localization.
Imports System.Drawing.Printing
Partial Public Class Form_Main
    Inherits System.Windows.Forms.Form
    Private Sub SetFormLocalization()
        ' Each direct child of the form goes to SetLocalization; the HasChildren guard skips the
        ' loop when the form holds no controls.
        If Me.HasChildren Then
            For Each C As Control In Me.Controls
                SetLocalization(C)
            Next
        End If
    End Sub
    Private Sub Form_Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Game data has to be loaded first, because the specialist combo, builder list, wares list
        ' and universe below are all filled from it.
        LoadGameData()
        Form_Load.SetLoadingStatus(Localize.Text("[1,19]"))
        FillSearchSpecialistCombo()
        Form_Load.Refresh()
        Me.Font = System.Drawing.SystemFonts.DialogFont
        Panel_Caption.Height = My.Resources.caption_main.Height

        SetFormLocalization()
        'set DLC
        Set_DLC()

        'Prepare dynamic page Systembalance
        With Me.SystemBalance
            .SetLocalization()
            .Dock = DockStyle.Fill
            .Hide()
        End With
        'Prepare dynamic page Complexbalance
        With Me.ComplexBalance
            .SetLocalization()
            .Dock = DockStyle.Fill
            .Hide()
        End With
        'Prepare dynamic page Stationbalance
        With Me.StationBalance
            .SetLocalization()
            .Dock = DockStyle.Fill
            .Hide()
        End With
        'Prepare dynamic page StationProduction
        With Me.StationProduction
            .SetLocalization()
            .Dock = DockStyle.Fill
            .Hide()
        End With
        'Prepare dynamic page LevelProduction
        With Me.LevelProduction
            .SetLocalization()
            .Dock = DockStyle.Fill
            .Hide()
        End With
        'Prepare dynamic page Component Production
        With Me.ComponentProduction
            .SetLocalization()
            .Dock = DockStyle.Fill
            .Hide()
        End With
        'Prepare dynamic page No Production
        With Me.LabelNoProduction
            .Dock = DockStyle.Fill
            .Hide()
        End With
        'Prepare dynamic page StationBuild
        With Me.StationBuild
            .SetLocalization()
            .Dock = DockStyle.Fill
            .Hide()
        End With
        'Prepare dynamic page LevelBuild
        With Me.LevelBuild
            .SetLocalization()
            .Dock = DockStyle.Fill
            .Hide()
        End With
        'Prepare dynamic Page WareInfo
        With Me.WarePage

            .Dock = DockStyle.Fill
            .Hide()
        End With
        ' The offer filter is set to its first entry with CanChangeValue off, so its change
        ' handler ignores this start-up selection; the flag is then left True for the selections
        ' that follow.
        With Me.Combo_OfferFilter
            CanChangeValue = False
            .SelectedIndex = 0
            CanChangeValue = True
        End With
        'Set Time selector
        With TimeSelector_Ware
            'Set secondary captions
            .LabelCaption.Text = Localize.Text("[2,30]:")
            .LabelCaption.Font = System.Drawing.SystemFonts.DialogFont
        End With
        'Set Universe
        Dim Universe As New user_universe(StandartGalaxy)
        ' The default universe is built from StandartGalaxy and marked unchanged, so it starts
        ' with nothing pending.
        With Universe
            .HasChanged = False
            .Name = Localize.Text("[4,28]")
        End With
        With Combo_Universe
            .DisplayMember = "Name"
            .Items.Add(Universe)
            .SelectedIndex = .Items.IndexOf(Universe)
        End With
        'Sort Complex_SortedWares
        WaresList.FillSortedWaresList(Wares)
        WaresList.SelectedIndex = 3
        Me.ComboBox_Builders.Items.Clear()
        ' The builders combo holds only builder names, and later handlers find the builder again
        ' by comparing names.
        For Each B As xr_builder In Builders
            Me.ComboBox_Builders.Items.Add(B.Name)
        Next
        ' CanChangeValue was set back to True above, so choosing the first builder runs
        ' Builders_SelectedIndexChanged, which fills the station combo and through it creates the
        ' first SelectedStation.
        If Me.ComboBox_Builders.Items.Count > 0 Then Me.ComboBox_Builders.SelectedIndex = 0
        ' Initialized is raised only after every selector is filled, just before the first empty
        ' complex is created and selected.
        Initialized = True
        Complex_New()
        Form_Load.Close()
        ' Width and height default to -1, so a first run with nothing stored always falls into the
        ' default-size branch below.
        Dim T As Integer = GetSetting(Application.ProductName, "MainWindow", "Top", 0), L As Integer = GetSetting(Application.ProductName, "MainWindow", "Left", 0), W As Integer = GetSetting(Application.ProductName, "MainWindow", "Width", -1), H As Integer = GetSetting(Application.ProductName, "MainWindow", "Height", -1)
        ' A stored size below 1024 by 768 in either dimension is replaced by exactly 1024 by 768,
        ' centred in the primary working area; for a 1920 by 1040 area Left becomes (1920-1024)/2
        ' = 448 and Top becomes (1040-768)/2 = 136.
        If W < 1024 Or H < 768 Then
            W = 1024
            H = 768
            L = (Screen.PrimaryScreen.WorkingArea.Width - W) / 2
            T = (Screen.PrimaryScreen.WorkingArea.Height - H) / 2
        End If
        Me.Top = T
        Me.Left = L
        Me.Width = W
        Me.Height = H
    End Sub
#Region "DLCs"
    ''' <summary>
    ''' Each enabled DLC adds its own right-docked panel to the caption bar, showing its image
    ''' centred; the width is the image width plus 5 pixels of margin.
    ''' </summary>
    Private Sub Set_DLC()
        If DLC1Enabled Then
            Dim Panel_DLC1 As New Panel With {.Name = "dlc1panel", .Anchor = AnchorStyles.Right, .Dock = DockStyle.Right}
            With Panel_DLC1
                .BackgroundImage = My.Resources.DLC1
                .BackgroundImageLayout = ImageLayout.Center

                .Width = My.Resources.DLC1.Width + 5
                .Cursor = DefaultCursor
            End With
            Panel_Caption.Controls.Add(Panel_DLC1)
        End If
        If DLC2Enabled Then
            Dim Panel_DLC2 As New Panel With {.Name = "dlc2panel", .Anchor = AnchorStyles.Right, .Dock = DockStyle.Right}
            With Panel_DLC2
                .BackgroundImage = My.Resources.DLC2
                .BackgroundImageLayout = ImageLayout.Center

                .Width = My.Resources.DLC2.Width + 5
                .Cursor = DefaultCursor
            End With
            Panel_Caption.Controls.Add(Panel_DLC2)
        End If
    End Sub
#End Region
    ''' <summary>
    ''' The combo is cleared and refilled sorted; when WaresSpecialists is set it must hold at least
    ''' one entry, because index 0 is selected without checking the count.
    ''' </summary>
    Private Sub FillSearchSpecialistCombo()
        With Combo_Specialists
            .Items.Clear()
            .DisplayMember = "Name"
            .Sorted = True
            If Not IsNothing(WaresSpecialists) Then
                For Each S As xr_universe_found_specialist In WaresSpecialists
                    .Items.Add(S)
                Next
                .SelectedIndex = 0
            End If
        End With
    End Sub
    ''' <summary>
    ''' Each complex marked IsChanged gets a Yes/No/Cancel prompt naming it in place of "%%1": Yes
    ''' saves it, No leaves it unsaved, and Cancel stops the close at once, so any complexes after
    ''' it are never asked about.
    ''' </summary>
    Private Sub Form_Main_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not Combo_Complex.Items Is Nothing Then
            ' ToList takes a snapshot of the combo items, so the loop is not disturbed if saving
            ' removes and reinserts items, as Complex_Changed does.
            For Each C As user_complex In Combo_Complex.Items.Cast(Of user_complex).ToList
                If C.IsChanged = True Then
                    Dim Result As DialogResult = MsgBox(Replace(Localize.Text("[1001,100]") & Chr(13) & Chr(10) & Localize.Text("[1001,200]"), "%%1", C.Name), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question)
                    If Result = DialogResult.Cancel Then
                        e.Cancel = True
                        Exit Sub
                    ElseIf Result = DialogResult.Yes Then
                        Complex_Save(C)
                    End If
                End If
            Next
        End If

        ' Bounds and UserTime are written only after every prompt has been answered; a cancelled
        ' close returns before this point and saves nothing.
        SaveSetting(Application.ProductName, "MainWindow", "Top", Me.Top)
        SaveSetting(Application.ProductName, "MainWindow", "Left", Me.Left)
        SaveSetting(Application.ProductName, "MainWindow", "Width", Me.Width)
        SaveSetting(Application.ProductName, "MainWindow", "Height", Me.Height)
        SaveSetting(Application.ProductName, "Settings", "UserTime", UserTime)
    End Sub
    Private Sub Form_Main_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'Capture Windows
        If e.Control And e.KeyCode = Keys.C Then
            Dim T As Control = Nothing, Pos As Point = Nothing, CopyControl As Control = Nothing
            Clipboard.Clear()

            Select Case TabMain.SelectedTab.Name
                Case "TabPage_Complex" 'Complex
                    T = Complex_Tree_Panel
                    Pos = T.PointToClient(MousePosition)
                    If T.ClientRectangle.Contains(Pos) Then CopyControl = T
                    Select Case TabComplex.SelectedTab.Name
                        Case "Page_Balance"
                            T = Complex_Balance_Panel
                            Pos = T.PointToClient(MousePosition)
                            If T.ClientRectangle.Contains(Pos) Then CopyControl = T
                        Case "Page_Universe"
                            T = Universe_Map_Panel
                            Pos = T.PointToClient(MousePosition)
                            If T.ClientRectangle.Contains(Pos) Then CopyControl = T
                    End Select
                Case "TabPage_Station" 'Station
                    T = StationTree
                    Pos = T.PointToClient(MousePosition)
                    If T.ClientRectangle.Contains(Pos) Then CopyControl = T
                    Select Case TabStaion.SelectedTab.Name
                        Case "Page_Production"
                            T = InfoPanel_Production
                            Pos = T.PointToClient(MousePosition)
                            If T.ClientRectangle.Contains(Pos) Then CopyControl = T
                        Case "Page_Build"
                            T = InfoPanel_Build
                            Pos = T.PointToClient(MousePosition)
                            If T.ClientRectangle.Contains(Pos) Then CopyControl = T
                    End Select
                Case "TabPage_Wares" 'Wares
                    T = WaresList
                    Pos = T.PointToClient(MousePosition)
                    If T.ClientRectangle.Contains(Pos) Then CopyControl = T
                    Select Case Tab_Ware.SelectedTab.Name
                        Case "Page_WareInfo"
                            T = WaresInfo_Panel
                            Pos = T.PointToClient(MousePosition)
                            If T.ClientRectangle.Contains(Pos) Then CopyControl = T
                        Case "Page_WareUniverse"
                            T = Panel_UniverseWare
                            Pos = T.PointToClient(MousePosition)
                            If T.ClientRectangle.Contains(Pos) Then CopyControl = T
                    End Select
            End Select
            'defined Control to copy

            If Not IsNothing(CopyControl) Then
                ' The bitmap takes the client size of the chosen control, and CopyFromScreen
                ' copies the on-screen pixels of its client rectangle into it, so what is captured
                ' is whatever the screen shows at that spot.
                Dim g As Graphics = CopyControl.CreateGraphics()
                memoryImage = New Bitmap(CopyControl.ClientSize.Width, CopyControl.ClientSize.Height, g)
                Dim memoryGraphics As Graphics = Graphics.FromImage(memoryImage)
                memoryGraphics.CopyFromScreen(CopyControl.RectangleToScreen(CopyControl.ClientRectangle).X, CopyControl.RectangleToScreen(CopyControl.ClientRectangle).Y, 0, 0, CopyControl.ClientSize)
                Clipboard.SetImage(memoryImage)
                memoryGraphics.Dispose()
                ' Handled is set only when an image was actually copied; a Ctrl+C over none of the
                ' listed panels leaves the key event unhandled and the clipboard cleared.
                e.Handled = True
            End If
        End If
        ' Ctrl+Alt+R, once confirmed, stores an empty GamePath under Folders, and Ctrl+Alt+L saves
        ' the localization.
        If e.Control And e.Alt And e.KeyCode = Keys.R Then
            If MsgBox(Localize.Text("[1001,101]"), MsgBoxStyle.YesNo, Application.ProductName) = MsgBoxResult.Yes Then
                SaveSetting(Application.ProductName, "Folders", "GamePath", "")
            End If
        End If
        If e.Control And e.Alt And e.KeyCode = Keys.L Then Save_Localization_Soft()
    End Sub
    ''' <summary>
    ''' The complex selector is kept at the top right of Panel_Tab on every resize; with a client
    ''' width of 1000, a selector width of 300 and a right padding of 4, Left becomes 696.
    ''' </summary>
    Private Sub Form_Main_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Panel_ComplexSelector.Top = 2
        Panel_ComplexSelector.Left = Panel_Tab.ClientSize.Width - Panel_ComplexSelector.Width - Panel_Tab.Padding.Right
        Panel_ComplexSelector.Height = 26
    End Sub

#Region "Station Selectors"
    ''' <summary>
    ''' The station combo is rebuilt from the builder whose Name equals the selected text and shows
    ''' localized station names. Selecting index 0 then raises Station_SelectedIndexChanged, which
    ''' creates the station. If two builders shared a name, each match would refill the list and the
    ''' last one would stay.
    ''' </summary>
    Private Sub Builders_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Builders.SelectedIndexChanged
        If CanChangeValue Then
            For Each B As xr_builder In Builders
                If ComboBox_Builders.SelectedItem = B.Name Then
                    Me.ComboBox_Station.Items.Clear()
                    For Each S As xr_station In B.Buildmodule.Stations
                        ComboBox_Station.Items.Add(Get_Lang(S.Name))
                    Next
                    If Me.ComboBox_Station.Items.Count > 0 Then Me.ComboBox_Station.SelectedIndex = 0
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' The station is found by comparing the localized name shown in the combo, so when two
    ''' stations of the builder share a display name the first one wins. Complex_CreateStation
    ''' builds a new station from its Id, and the result becomes SelectedStation.
    ''' </summary>
    Private Sub Station_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Station.SelectedIndexChanged
        If CanChangeValue Then
            For Each B As xr_builder In Builders
                If ComboBox_Builders.SelectedItem = B.Name Then
                    For Each S As xr_station In B.Buildmodule.Stations
                        If Get_Lang(S.Name) = ComboBox_Station.SelectedItem Then
                            SelectedStation = Complex_CreateStation(S.Id)
                            Exit Sub
                        End If
                    Next
                End If
            Next
        End If
    End Sub
#End Region
    ''' <summary>
    ''' On entering the station tab with no SelectedStation and an empty tree, the current combo
    ''' selection is used to create a station; in every other case SelectedStation is taken from the
    ''' tree.
    ''' </summary>
    Private Sub TabMain_Selected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles TabMain.Selected
        Select Case TabMain.SelectedTab.Name
            Case "TabPage_Station"
                If IsNothing(SelectedStation) Then
                    If IsNothing(StationTree.Station) Then
                        Station_SelectedIndexChanged(sender, e)
                    Else
                        SelectedStation = StationTree.Station
                    End If
                Else
                    SelectedStation = StationTree.Station
                End If

            Case "TabPage_Complex"
                ' Back on the complex tab, the station is selected in ComplexTree only if it
                ' belongs to a complex, since a station that was never added has no node there.
                If Not IsNothing(SelectedStation) Then If Not IsNothing(SelectedStation.Complex) Then ComplexTree.SelectedItem = SelectedStation
        End Select
    End Sub
    ''' <summary>
    ''' The checkbox value is stored in Building_ForNew and the build view is redrawn for whatever
    ''' the station tree has selected. A sequence or a station is shown through its own routine, and
    ''' any other selection is left as it is.
    ''' </summary>
    Private Sub Check_Building_ForNew_CheckedChanged(ByVal sender As System.Windows.Forms.CheckBox, ByVal e As System.EventArgs) Handles Check_Building_ForNew.CheckedChanged
        If CanChangeValue Then
            Building_ForNew = sender.Checked
            For Each S As user_sequence In SelectedStation.Sequences
            Next
            Dim Treeobject = StationTree.SelectedItem
            If Not IsNothing(Treeobject) Then
                If TypeOf (Treeobject) Is user_sequence Then
                    Sequence_Building(Treeobject)
                ElseIf TypeOf (Treeobject) Is user_station Then
                    Station_Building(Treeobject)
                End If
            End If
        End If
    End Sub

    Private Sub LabelStationDescription_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelStationDescription.Resize
        Dim g As Graphics = CreateGraphics()
        Dim s As SizeF
        ' The description text is measured wrapped at the label's width, and the label grows to
        ' fit it; a measured height of 45.3 gives 47.3, stored as 47.
        s = g.MeasureString(LabelStationDescription.Text, Me.Font, LabelStationDescription.Width)
        LabelStationDescription.Height = s.Height + 2
        g.Dispose()
        s = Nothing
    End Sub

    Private Sub Panel_Caption_Click(sender As Object, e As EventArgs) Handles Panel_Caption.Click
        Form_About.ShowDialog()
    End Sub
    ''' <summary>
    ''' The ware page is hidden while its ware is replaced and then shown again. The universe ware
    ''' panel is repainted by calling its paint handler with Nothing arguments, so that handler must
    ''' not depend on sender or e.
    ''' </summary>
    Private Sub WaresList_SelectedChanged(ware As xr_ware) Handles WaresList.SelectedChanged
        WarePage.Hide()
        SelectedWare = ware

        With WarePage
            .Ware = ware
            .Show()
        End With

        Panel_UniverseWare_Paint(Nothing, Nothing)

    End Sub
    ''' <summary>
    ''' A ware picked on the ware page is selected in the wares list, and the main tab control
    ''' switches to its third page.
    ''' </summary>
    Private Sub WareSelected(ByVal ware As xr_ware) Handles WarePage.WareSelected
        WaresList.SelectedItem = ware
        TabMain.SelectedIndex = 2
    End Sub

    Private Sub Combo_Complex_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo_Complex.SelectedIndexChanged
        ' Complex_Set runs only while CanChangeValue is True; code that sets the combo selection
        ' itself clears the flag first to skip this.
        If CanChangeValue Then Complex_Set(Combo_Complex.SelectedItem)
    End Sub
    ''' <summary>
    ''' Button states follow from SelectedComplex and SelectedStation. Save is enabled only for a
    ''' changed complex and fabric handling only when the complex holds stations. Delete,
    ''' properties, copy and cut need a selected station, and paste needs only a filled
    ''' StationClipboard.
    ''' </summary>
    Private Sub Complex_SetButtons()
        If SelectedComplex IsNot Nothing Then

            Button_SaveComplex.Enabled = SelectedComplex.IsChanged
            Button_SaveAsComplex.Enabled = True
            Dim Active_Stations As Boolean = False
            If Not SelectedComplex.Stations Is Nothing Then If SelectedComplex.Stations.Count > 0 Then Active_Stations = True
            Button_OnFabrics.Enabled = Active_Stations
            If IsNothing(SelectedStation) Then
                Button_Station_Delete.Enabled = False
                Button_Station_Property.Enabled = False
                Button_Copy.Enabled = False
                Button_Cut.Enabled = False
                If Not IsNothing(StationClipboard) Then
                    Button_Paste.Enabled = True
                Else
                    Button_Paste.Enabled = False
                End If
            Else
                Button_Station_Delete.Enabled = True
                Button_Station_Property.Enabled = True
                Button_Copy.Enabled = True
                Button_Cut.Enabled = True
                If Not IsNothing(StationClipboard) Then
                    Button_Paste.Enabled = True
                Else
                    Button_Paste.Enabled = False
                End If
            End If
            Dim FilePath As String = SelectedComplex.FilePath
            ' Len is 0 for an empty or Nothing path, so an unsaved complex shows only product name
            ' and version tag in the title, with no " - " suffix.
            If Len(FilePath) Then FilePath = " - " & FilePath
            Me.Text = Application.ProductName() & VersionTag & FilePath
            Button_CloseComplex.Enabled = True
            Combo_Complex.Enabled = True
            Button_Import.Enabled = True
            Button_Station_New.Enabled = True
            Button_PrintPreview.Enabled = True
        Else
            ' With no complex, the complex and balance views are hidden, both selections are
            ' cleared and every complex or station button is disabled.
            ComplexTree.Hide()
            ComplexBalance.Hide()
            StationBalance.Hide()
            SystemBalance.Hide()
            SelectedComplex = Nothing
            SelectedStation = Nothing
            Combo_Complex.Enabled = False
            Button_CloseComplex.Enabled = False
            Button_SaveComplex.Enabled = False
            Button_SaveAsComplex.Enabled = False
            Button_Import.Enabled = False
            Button_Station_New.Enabled = False
            Button_Station_Delete.Enabled = False
            Button_Station_Property.Enabled = False
            Button_PrintPreview.Enabled = False
            Button_Copy.Enabled = False
            Button_Cut.Enabled = False
            Button_Paste.Enabled = False
            Button_OnFabrics.Enabled = False
            Me.Text = Application.ProductName() & VersionTag
        End If
    End Sub
    ''' <summary>
    ''' The new empty complex is added to the combo, made current and then used to refresh the
    ''' buttons, in that order, so the buttons reflect the new complex.
    ''' </summary>
    Private Sub Complex_New()
        Dim C As New user_complex
        Add_Complex(C)
        Complex_Set(C)
        Complex_SetButtons()
    End Sub
    Private Sub Add_Complex(Complex As user_complex)
        ' The item is added while CanChangeValue is True, and the flag is left False afterwards,
        ' so guarded combo handlers stay inactive until code such as Complex_Changed sets it back.
        CanChangeValue = True
        With Combo_Complex
            .DisplayMember = "Name"
            .Items.Add(Complex)
            CanChangeValue = False
        End With
    End Sub

    Private Sub Complex_Changed(Complex As user_complex) Handles SelectedComplex.Changed
        With Combo_Complex
            Dim Ind As Integer = .Items.IndexOf(Complex)
            If Ind > -1 Then
                ' Selection is restored with CanChangeValue off so
                ' Combo_Complex_SelectedIndexChanged does not call Complex_Set again for the same
                ' complex (Mono raises it on the removal too).
                CanChangeValue = False
                .Items.RemoveAt(Ind)
                .Items.Insert(Ind, Complex)
                .SelectedIndex = .Items.IndexOf(Complex)
                CanChangeValue = True
                Complex_SetButtons()
            End If

        End With
    End Sub
    ''' <summary>
    ''' Once its buildcon is released, the station is removed from the complex by key and production
    ''' is rebuilt without it. The complex tree drops its node and the complex is marked changed;
    ''' the universe map and ware map are then repainted through their paint handlers.
    ''' </summary>
    Public Sub Complex_RemoveStation(Complex As user_complex, Station As user_station)
        If Not IsNothing(Station.Buildcon) Then
            With Station.Buildcon
                .Station = Nothing
                ' A buildcon with NotDefault = 1 is dropped by key from the zone at the same
                ' position in StandartGalaxy and in the selected universe's galaxy, and from its
                ' own zone, so none of these copies keeps it; a missing sector or zone, or one that
                ' holds no buildcon of that key (often the same zone twice), is skipped.
                ' Other buildcons only lose their station link.
                If .NotDefault = 1 Then
                    Dim S = StandartGalaxy.GetSectorByConnection(.Zone.Sector.Key)
                    If Not S Is Nothing Then
                        Dim Z As xr_universe_zone = S.GetZoneByPosition(.Zone.Position)
                        If Not Z Is Nothing AndAlso Z.Buildcons.Contains(.Key) Then
                            Z.Buildcons.Remove(.Key)
                        End If
                    End If
                    S = SelectedUniverse.Galaxy.GetSectorByConnection(.Zone.Sector.Key)
                    If Not S Is Nothing Then
                        Dim Z As xr_universe_zone = S.GetZoneByPosition(.Zone.Position)
                        If Not Z Is Nothing AndAlso Z.Buildcons.Contains(.Key) Then
                            Z.Buildcons.Remove(.Key)
                        End If
                    End If
                    If .Zone.Buildcons.Contains(.Key) Then .Zone.Buildcons.Remove(.Key)
                End If
            End With
        End If
        ' Stations are keyed by Station.Key, so removal relies on the station's key still matching
        ' the one used when it was added.
        Complex.Stations.Remove(Station.Key)
        Complex.InitializeProduction()
        Me.ComplexTree.RemoveStation(Station)
        Complex.IsChanged = True
        Station = Nothing
        Universe_Map_Panel_Paint(Nothing, Nothing)
        Panel_UniverseWare_Paint(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Station must not be Nothing, because And evaluates Station.HasChanged even when the tab test
    ''' is False. On the station tab, a changed station enables Accept, and the new-building
    ''' checkbox becomes available only when SelectedStation.BuildResources(True) returns something.
    ''' </summary>
    Private Sub SelectedStation_Changed(ByVal Station As user_station) Handles SelectedStation.Changed
        If TabMain.SelectedTab.Name = "TabPage_Station" And Station.HasChanged = True Then
            Button_Accept.Enabled = True
            If Not IsNothing(SelectedStation.BuildResources(True)) Then
                Building_ForNew = True
            Else
                Building_ForNew = False
            End If
            Check_Building_ForNew.Enabled = Building_ForNew
        End If
        ' The station tree view is refreshed on every change. On the complex tab the owning
        ' complex is also marked changed, so the save prompt and the Save button pick the change
        ' up.
        StationTree_SelectedChange(StationTree.SelectedItem)
        If TabMain.SelectedTab.Name = "TabPage_Complex" Then
            If Not IsNothing(Station.Complex) Then Station.Complex.IsChanged = True
        End If
    End Sub


    ''' <summary>
    ''' A station in the tree that belongs to no complex is added to SelectedComplex. Editing then
    ''' continues on the Clone of the instance the complex now holds, and that held instance is kept
    ''' in Button_Accept_Station for the next accept.
    ''' </summary>
    Private Sub Button_Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Accept.Click
        If IsNothing(StationTree.Station.Complex) Then
            'just add the station to the selected complex.
            Complex_AddStation(StationTree.Station)
            Dim S As user_station = SelectedComplex.Station(StationTree.Station.Key)
            If Not IsNothing(S) Then
                Dim C As user_station = S.Clone
                SelectedStation = C
                ' HasChanged is reset and the change handler is called by hand, so the view
                ' refreshes, and Accept is disabled with its caption changed until the next edit.
                SelectedStation.HasChanged = False
                SelectedStation_Changed(C)
                StationTree.Station = SelectedStation
                With Button_Accept
                    .Text = Localize.Text("[3,34]")
                    .Enabled = False
                End With
                Button_Accept_Station = S
            End If
        Else
            ' TypeOf is False for Nothing, so a click before any station was accepted does
            ' nothing. Otherwise the accepted station is looked up again by key in the current
            ' complex: a missing complex stops with a message, a missing station list or station
            ' asks whether to add SelectedStation, and a found station gets the tree's edits
            ' applied.
            If TypeOf Button_Accept_Station Is user_station Then
                If IsNothing(SelectedComplex) Then
                    MsgBox(Localize.Text("[1001,103]"), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question)
                    Exit Sub
                ElseIf IsNothing(SelectedComplex.Stations) Then
                    Dim Result As DialogResult = MsgBox(Localize.Text("[1001,102]"), MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question)
                    If Result = MsgBoxResult.Yes Then
                        Complex_AddStation(SelectedStation)
                    End If
                    Exit Sub
                End If
                Dim S As user_station = SelectedComplex.Station(Button_Accept_Station.Key)
                If IsNothing(S) Then
                    Dim Result As DialogResult = MsgBox(Localize.Text("[1001,102]"), MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question)
                    If Result = MsgBoxResult.Yes Then Complex_AddStation(SelectedStation)
                    Exit Sub
                Else
                    Station_ApplyChange(S, StationTree.Station)
                End If
                ' After applying the edits, the tree again works on a clone, so the stored station
                ' changes only through the next Accept.
                Dim C As user_station = S.Clone
                SelectedStation = C
                SelectedStation.HasChanged = False
                SelectedStation_Changed(C)
                StationTree.Station = SelectedStation
                With Button_Accept
                    .Text = Localize.Text("[3,34]")
                    .Enabled = False
                End With
                Button_Accept_Station = S
            End If
        End If
    End Sub
End Class
