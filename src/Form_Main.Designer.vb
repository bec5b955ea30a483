Partial Class Form_Main
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Main))
        Me.Panel_Tab = New System.Windows.Forms.Panel()
        Me.TabMain = New System.Windows.Forms.TabControl()
        Me.TabPage_Complex = New System.Windows.Forms.TabPage()
        Me.ImageList_Buttons = New System.Windows.Forms.ImageList(Me.components)
        Me.TabPage_Station = New System.Windows.Forms.TabPage()
        Me.Split_Stages = New System.Windows.Forms.SplitContainer()
        Me.StationTree_Panel = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button_StagesAll = New System.Windows.Forms.Button()
        Me.Button_StageA1 = New System.Windows.Forms.Button()
        Me.Label_StationTree = New System.Windows.Forms.Label()
        Me.TabStaion = New System.Windows.Forms.TabControl()
        Me.Page_Production = New System.Windows.Forms.TabPage()
        Me.InfoPanel_Production = New System.Windows.Forms.Panel()
        Me.LabelNoProduction = New System.Windows.Forms.Label()
        Me.Check_AllFabrics_Station = New System.Windows.Forms.CheckBox()
        Me.Page_Build = New System.Windows.Forms.TabPage()
        Me.InfoPanel_Build = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.ButtonBuildTable = New System.Windows.Forms.Button()
        Me.ButtonShipLoading = New System.Windows.Forms.Button()
        Me.Check_Building_ForNew = New System.Windows.Forms.CheckBox()
        Me.Panel_Bar = New System.Windows.Forms.Panel()
        Me.ComboBox_Station = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox_Builders = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Buttons_Panel = New System.Windows.Forms.Panel()
        Me.Button_Accept = New System.Windows.Forms.Button()
        Me.LabelStationDescription = New System.Windows.Forms.Label()
        Me.TabPage_Wares = New System.Windows.Forms.TabPage()
        Me.Split_Wares = New System.Windows.Forms.SplitContainer()
        Me.Label_WareList = New System.Windows.Forms.Label()
        Me.Tab_Ware = New System.Windows.Forms.TabControl()
        Me.Page_WareInfo = New System.Windows.Forms.TabPage()
        Me.WaresInfo_Panel = New System.Windows.Forms.Panel()
        Me.Page_WareUniverse = New System.Windows.Forms.TabPage()
        Me.Panel_UniverseWare = New System.Windows.Forms.Panel()
        Me.Label_MapWare_Resources = New System.Windows.Forms.Label()
        Me.Label_MapWare_Description = New System.Windows.Forms.Label()
        Me.Group_Ware = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Check_WithUserStations_Ware = New System.Windows.Forms.CheckBox()
        Me.Check_WithNPCStations_Ware = New System.Windows.Forms.CheckBox()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Check_WareReputation = New System.Windows.Forms.CheckBox()
        Me.Check_AllFabrics = New System.Windows.Forms.CheckBox()
        Me.Combo_OfferFilter = New System.Windows.Forms.ComboBox()
        Me.Check_WareOffers = New System.Windows.Forms.CheckBox()
        Me.Panel_MapWare = New System.Windows.Forms.Panel()
        Me.Label_LegendWare = New System.Windows.Forms.Label()
        Me.Button_MapWare_Back = New System.Windows.Forms.Button()
        Me.Label_MapWare = New System.Windows.Forms.Label()
        Me.Panel_ComplexSelector = New System.Windows.Forms.Panel()
        Me.Button_Reputation = New System.Windows.Forms.Button()
        Me.Button_UniverseProperty = New System.Windows.Forms.Button()
        Me.Button_UniverseSave = New System.Windows.Forms.Button()
        Me.Button_UniverseClose = New System.Windows.Forms.Button()
        Me.Button_UniverseLoad = New System.Windows.Forms.Button()
        Me.Button_UniverseNew = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Combo_Universe = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button_Settings = New System.Windows.Forms.Button()
        Me.Button_PrintPreview = New System.Windows.Forms.Button()
        Me.Button_Import = New System.Windows.Forms.Button()
        Me.Button_SaveAsComplex = New System.Windows.Forms.Button()
        Me.Button_SaveComplex = New System.Windows.Forms.Button()
        Me.Button_CloseComplex = New System.Windows.Forms.Button()
        Me.Button_LoadComplex = New System.Windows.Forms.Button()
        Me.Button_NewComplex = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Combo_Complex = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel_Caption = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Split_Complex = New System.Windows.Forms.SplitContainer()
        Me.Complex_Tree_Panel = New System.Windows.Forms.Panel()
        Me.ComplexTree = New ComplexTree()
        Me.Complex_Panel = New System.Windows.Forms.Panel()
        Me.Button_Station_New = New System.Windows.Forms.Button()
        Me.Button_Copy = New System.Windows.Forms.Button()
        Me.Button_Cut = New System.Windows.Forms.Button()
        Me.Button_Paste = New System.Windows.Forms.Button()
        Me.Button_Station_Delete = New System.Windows.Forms.Button()
        Me.Label_ComlexTree = New System.Windows.Forms.Label()
        Me.Button_Station_Property = New System.Windows.Forms.Button()
        Me.Button_OnFabrics = New System.Windows.Forms.Button()
        Me.TabComplex = New System.Windows.Forms.TabControl()
        Me.Page_Balance = New System.Windows.Forms.TabPage()
        Me.Complex_Balance_Panel = New System.Windows.Forms.Panel()
        Me.SystemBalance = New SystemBalancePage()
        Me.StationBalance = New StationBalancePage()
        Me.ComplexBalance = New ComplexBalancePage()
        Me.Check_AllFabrics_Complex = New System.Windows.Forms.CheckBox()
        Me.Page_Universe = New System.Windows.Forms.TabPage()
        Me.Universe_Map_Panel = New System.Windows.Forms.Panel()
        Me.Label_Map_Resources = New System.Windows.Forms.Label()
        Me.Label_Map_Description = New System.Windows.Forms.Label()
        Me.GroupSearchSpecialists = New System.Windows.Forms.GroupBox()
        Me.Combo_Specialists = New System.Windows.Forms.ComboBox()
        Me.Panel_SearchSeparator = New System.Windows.Forms.Panel()
        Me.Button_Specialists = New System.Windows.Forms.Button()
        Me.Check_SearchSpecialist = New System.Windows.Forms.CheckBox()
        Me.Panel_Universe = New System.Windows.Forms.Panel()
        Me.Button_Balance = New System.Windows.Forms.Button()
        Me.Label_Map = New System.Windows.Forms.Label()
        Me.Panel_Map = New System.Windows.Forms.Panel()
        Me.Label_Legend = New System.Windows.Forms.Label()
        Me.Button_Map_Back = New System.Windows.Forms.Button()
        Me.StationTree = New StationTree()
        Me.ComponentProduction = New ComponentProductionPage()
        Me.LevelProduction = New LevelProductionPage()
        Me.StationProduction = New StationProductionPage()
        Me.LevelBuild = New LevelBuildPage()
        Me.StationBuild = New StationBuildPage()
        Me.WaresList = New WareList()
        Me.WarePage = New WarePage()
        Me.TimeSelector_Ware = New TimeSelector()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Check_Reputation = New System.Windows.Forms.CheckBox()
        Me.Panel_Tab.SuspendLayout()
        Me.TabMain.SuspendLayout()
        Me.TabPage_Complex.SuspendLayout()
        Me.TabPage_Station.SuspendLayout()
        CType(Me.Split_Stages, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Split_Stages.Panel1.SuspendLayout()
        Me.Split_Stages.Panel2.SuspendLayout()
        Me.Split_Stages.SuspendLayout()
        Me.StationTree_Panel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabStaion.SuspendLayout()
        Me.Page_Production.SuspendLayout()
        Me.InfoPanel_Production.SuspendLayout()
        Me.Page_Build.SuspendLayout()
        Me.InfoPanel_Build.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel_Bar.SuspendLayout()
        Me.Buttons_Panel.SuspendLayout()
        Me.TabPage_Wares.SuspendLayout()
        CType(Me.Split_Wares, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Split_Wares.Panel1.SuspendLayout()
        Me.Split_Wares.Panel2.SuspendLayout()
        Me.Split_Wares.SuspendLayout()
        Me.Tab_Ware.SuspendLayout()
        Me.Page_WareInfo.SuspendLayout()
        Me.WaresInfo_Panel.SuspendLayout()
        Me.Page_WareUniverse.SuspendLayout()
        Me.Panel_UniverseWare.SuspendLayout()
        Me.Group_Ware.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel_MapWare.SuspendLayout()
        Me.Panel_ComplexSelector.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.Split_Complex, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Split_Complex.Panel1.SuspendLayout()
        Me.Split_Complex.Panel2.SuspendLayout()
        Me.Split_Complex.SuspendLayout()
        Me.Complex_Tree_Panel.SuspendLayout()
        Me.Complex_Panel.SuspendLayout()
        Me.TabComplex.SuspendLayout()
        Me.Page_Balance.SuspendLayout()
        Me.Complex_Balance_Panel.SuspendLayout()
        Me.Page_Universe.SuspendLayout()
        Me.Universe_Map_Panel.SuspendLayout()
        Me.GroupSearchSpecialists.SuspendLayout()
        Me.Panel_Universe.SuspendLayout()
        Me.Panel_Map.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_Tab
        '
        Me.Panel_Tab.Controls.Add(Me.TabMain)
        Me.Panel_Tab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Tab.Location = New System.Drawing.Point(0, 97)
        Me.Panel_Tab.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel_Tab.Name = "Panel_Tab"
        Me.Panel_Tab.Padding = New System.Windows.Forms.Padding(10, 5, 10, 10)
        Me.Panel_Tab.Size = New System.Drawing.Size(1008, 635)
        Me.Panel_Tab.TabIndex = 3
        '
        'TabMain
        '
        Me.TabMain.Controls.Add(Me.TabPage_Complex)
        Me.TabMain.Controls.Add(Me.TabPage_Station)
        Me.TabMain.Controls.Add(Me.TabPage_Wares)
        Me.TabMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabMain.ItemSize = New System.Drawing.Size(71, 18)
        Me.TabMain.Location = New System.Drawing.Point(10, 5)
        Me.TabMain.Margin = New System.Windows.Forms.Padding(0)
        Me.TabMain.Multiline = True
        Me.TabMain.Name = "TabMain"
        Me.TabMain.SelectedIndex = 0
        Me.TabMain.Size = New System.Drawing.Size(988, 620)
        Me.TabMain.TabIndex = 0
        '
        'TabPage_Complex
        '
        Me.TabPage_Complex.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage_Complex.Controls.Add(Me.Split_Complex)
        Me.TabPage_Complex.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Complex.Name = "TabPage_Complex"
        Me.TabPage_Complex.Padding = New System.Windows.Forms.Padding(10)
        Me.TabPage_Complex.Size = New System.Drawing.Size(980, 594)
        Me.TabPage_Complex.TabIndex = 3
        Me.TabPage_Complex.Text = "[2,10]"
        '
        'ImageList_Buttons
        '
        Me.ImageList_Buttons.ImageStream = CType(resources.GetObject("ImageList_Buttons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList_Buttons.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList_Buttons.Images.SetKeyName(0, "save_file.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(1, "save_as_file.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(2, "property_station.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(3, "paste.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(4, "new_station.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(5, "delete.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(6, "delete_station.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(7, "cut.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(8, "copy.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(9, "back1.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(10, "balance.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(11, "open_file.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(12, "close_file.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(13, "print.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(14, "stages_all.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(15, "stages_one.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(16, "gal_open.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(17, "gal_save.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(18, "gal_close.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(19, "gal_prop.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(20, "import_file.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(21, "gal_new.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(22, "new_complex.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(23, "loading.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(24, "building.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(25, "search_npc.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(26, "specialist_list.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(27, "lang.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(28, "turn_on.bmp")
        Me.ImageList_Buttons.Images.SetKeyName(29, "factions.bmp")
        '
        'TabPage_Station
        '
        Me.TabPage_Station.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage_Station.Controls.Add(Me.Split_Stages)
        Me.TabPage_Station.Controls.Add(Me.Panel_Bar)
        Me.TabPage_Station.Controls.Add(Me.LabelStationDescription)
        Me.TabPage_Station.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Station.Name = "TabPage_Station"
        Me.TabPage_Station.Padding = New System.Windows.Forms.Padding(10)
        Me.TabPage_Station.Size = New System.Drawing.Size(980, 594)
        Me.TabPage_Station.TabIndex = 0
        Me.TabPage_Station.Text = "[2,12]"
        '
        'Split_Stages
        '
        Me.Split_Stages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Split_Stages.Location = New System.Drawing.Point(10, 38)
        Me.Split_Stages.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Split_Stages.Name = "Split_Stages"
        '
        'Split_Stages.Panel1
        '
        Me.Split_Stages.Panel1.Controls.Add(Me.StationTree_Panel)
        Me.Split_Stages.Panel1.Controls.Add(Me.Panel1)
        Me.Split_Stages.Panel1MinSize = 400
        '
        'Split_Stages.Panel2
        '
        Me.Split_Stages.Panel2.AutoScroll = True
        Me.Split_Stages.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Split_Stages.Panel2.Controls.Add(Me.TabStaion)
        Me.Split_Stages.Panel2.Margin = New System.Windows.Forms.Padding(4)
        Me.Split_Stages.Panel2.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Split_Stages.Panel2MinSize = 400
        Me.Split_Stages.Size = New System.Drawing.Size(960, 505)
        Me.Split_Stages.SplitterDistance = 408
        Me.Split_Stages.SplitterWidth = 10
        Me.Split_Stages.TabIndex = 0
        '
        'StationTree_Panel
        '
        Me.StationTree_Panel.BackColor = System.Drawing.SystemColors.Window
        Me.StationTree_Panel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.StationTree_Panel.Controls.Add(Me.StationTree)
        Me.StationTree_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StationTree_Panel.Location = New System.Drawing.Point(0, 34)
        Me.StationTree_Panel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.StationTree_Panel.Name = "StationTree_Panel"
        Me.StationTree_Panel.Size = New System.Drawing.Size(408, 471)
        Me.StationTree_Panel.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button_StagesAll)
        Me.Panel1.Controls.Add(Me.Button_StageA1)
        Me.Panel1.Controls.Add(Me.Label_StationTree)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(0, 0, 0, 8)
        Me.Panel1.Size = New System.Drawing.Size(408, 34)
        Me.Panel1.TabIndex = 2
        '
        'Button_StagesAll
        '
        Me.Button_StagesAll.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_StagesAll.ImageKey = "stages_all.bmp"
        Me.Button_StagesAll.ImageList = Me.ImageList_Buttons
        Me.Button_StagesAll.Location = New System.Drawing.Point(356, 0)
        Me.Button_StagesAll.Name = "Button_StagesAll"
        Me.Button_StagesAll.Size = New System.Drawing.Size(26, 26)
        Me.Button_StagesAll.TabIndex = 3
        Me.Button_StagesAll.Tag = "[3,29]"
        Me.Button_StagesAll.UseVisualStyleBackColor = True
        '
        'Button_StageA1
        '
        Me.Button_StageA1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_StageA1.ImageKey = "stages_one.bmp"
        Me.Button_StageA1.ImageList = Me.ImageList_Buttons
        Me.Button_StageA1.Location = New System.Drawing.Point(382, 0)
        Me.Button_StageA1.Name = "Button_StageA1"
        Me.Button_StageA1.Size = New System.Drawing.Size(26, 26)
        Me.Button_StageA1.TabIndex = 2
        Me.Button_StageA1.Tag = "[3,30]"
        Me.Button_StageA1.UseVisualStyleBackColor = True
        '
        'Label_StationTree
        '
        Me.Label_StationTree.AutoSize = True
        Me.Label_StationTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label_StationTree.Location = New System.Drawing.Point(0, 0)
        Me.Label_StationTree.Name = "Label_StationTree"
        Me.Label_StationTree.Padding = New System.Windows.Forms.Padding(0, 6, 0, 5)
        Me.Label_StationTree.Size = New System.Drawing.Size(37, 24)
        Me.Label_StationTree.TabIndex = 1
        Me.Label_StationTree.Text = "[2,18]:"
        '
        'TabStaion
        '
        Me.TabStaion.Controls.Add(Me.Page_Production)
        Me.TabStaion.Controls.Add(Me.Page_Build)
        Me.TabStaion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabStaion.Location = New System.Drawing.Point(5, 0)
        Me.TabStaion.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabStaion.Name = "TabStaion"
        Me.TabStaion.SelectedIndex = 0
        Me.TabStaion.Size = New System.Drawing.Size(537, 505)
        Me.TabStaion.TabIndex = 2
        '
        'Page_Production
        '
        Me.Page_Production.Controls.Add(Me.InfoPanel_Production)
        Me.Page_Production.Controls.Add(Me.Check_AllFabrics_Station)
        Me.Page_Production.Location = New System.Drawing.Point(4, 22)
        Me.Page_Production.Name = "Page_Production"
        Me.Page_Production.Padding = New System.Windows.Forms.Padding(10, 10, 10, 3)
        Me.Page_Production.Size = New System.Drawing.Size(529, 479)
        Me.Page_Production.TabIndex = 0
        Me.Page_Production.Text = "[2,19]"
        '
        'InfoPanel_Production
        '
        Me.InfoPanel_Production.AutoScroll = True
        Me.InfoPanel_Production.BackColor = System.Drawing.SystemColors.Window
        Me.InfoPanel_Production.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.InfoPanel_Production.Controls.Add(Me.ComponentProduction)
        Me.InfoPanel_Production.Controls.Add(Me.LabelNoProduction)
        Me.InfoPanel_Production.Controls.Add(Me.LevelProduction)
        Me.InfoPanel_Production.Controls.Add(Me.StationProduction)
        Me.InfoPanel_Production.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InfoPanel_Production.Location = New System.Drawing.Point(10, 10)
        Me.InfoPanel_Production.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.InfoPanel_Production.Name = "InfoPanel_Production"
        Me.InfoPanel_Production.Size = New System.Drawing.Size(509, 444)
        Me.InfoPanel_Production.TabIndex = 0
        '
        'LabelNoProduction
        '
        Me.LabelNoProduction.ForeColor = System.Drawing.Color.Gray
        Me.LabelNoProduction.Location = New System.Drawing.Point(28, 334)
        Me.LabelNoProduction.Name = "LabelNoProduction"
        Me.LabelNoProduction.Size = New System.Drawing.Size(457, 62)
        Me.LabelNoProduction.TabIndex = 2
        Me.LabelNoProduction.Text = "LabelNoProduction"
        Me.LabelNoProduction.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Check_AllFabrics_Station
        '
        Me.Check_AllFabrics_Station.AutoSize = True
        Me.Check_AllFabrics_Station.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Check_AllFabrics_Station.Location = New System.Drawing.Point(10, 454)
        Me.Check_AllFabrics_Station.Name = "Check_AllFabrics_Station"
        Me.Check_AllFabrics_Station.Padding = New System.Windows.Forms.Padding(10, 5, 0, 0)
        Me.Check_AllFabrics_Station.Size = New System.Drawing.Size(509, 22)
        Me.Check_AllFabrics_Station.TabIndex = 4
        Me.Check_AllFabrics_Station.Text = "[7,80]"
        Me.Check_AllFabrics_Station.UseVisualStyleBackColor = True
        '
        'Page_Build
        '
        Me.Page_Build.Controls.Add(Me.InfoPanel_Build)
        Me.Page_Build.Controls.Add(Me.Panel5)
        Me.Page_Build.Location = New System.Drawing.Point(4, 22)
        Me.Page_Build.Name = "Page_Build"
        Me.Page_Build.Padding = New System.Windows.Forms.Padding(10)
        Me.Page_Build.Size = New System.Drawing.Size(529, 479)
        Me.Page_Build.TabIndex = 1
        Me.Page_Build.Text = "[2,20]"
        '
        'InfoPanel_Build
        '
        Me.InfoPanel_Build.AutoScroll = True
        Me.InfoPanel_Build.BackColor = System.Drawing.SystemColors.Window
        Me.InfoPanel_Build.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.InfoPanel_Build.Controls.Add(Me.LevelBuild)
        Me.InfoPanel_Build.Controls.Add(Me.StationBuild)
        Me.InfoPanel_Build.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InfoPanel_Build.Location = New System.Drawing.Point(10, 44)
        Me.InfoPanel_Build.Margin = New System.Windows.Forms.Padding(0)
        Me.InfoPanel_Build.Name = "InfoPanel_Build"
        Me.InfoPanel_Build.Size = New System.Drawing.Size(509, 425)
        Me.InfoPanel_Build.TabIndex = 0
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.ButtonBuildTable)
        Me.Panel5.Controls.Add(Me.ButtonShipLoading)
        Me.Panel5.Controls.Add(Me.Check_Building_ForNew)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(10, 10)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Padding = New System.Windows.Forms.Padding(0, 0, 0, 8)
        Me.Panel5.Size = New System.Drawing.Size(509, 34)
        Me.Panel5.TabIndex = 5
        '
        'ButtonBuildTable
        '
        Me.ButtonBuildTable.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonBuildTable.ImageKey = "building.bmp"
        Me.ButtonBuildTable.ImageList = Me.ImageList_Buttons
        Me.ButtonBuildTable.Location = New System.Drawing.Point(457, 0)
        Me.ButtonBuildTable.Name = "ButtonBuildTable"
        Me.ButtonBuildTable.Size = New System.Drawing.Size(26, 26)
        Me.ButtonBuildTable.TabIndex = 6
        Me.ButtonBuildTable.Tag = "[3,31]"
        Me.ButtonBuildTable.UseVisualStyleBackColor = True
        '
        'ButtonShipLoading
        '
        Me.ButtonShipLoading.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonShipLoading.ImageKey = "loading.bmp"
        Me.ButtonShipLoading.ImageList = Me.ImageList_Buttons
        Me.ButtonShipLoading.Location = New System.Drawing.Point(483, 0)
        Me.ButtonShipLoading.Name = "ButtonShipLoading"
        Me.ButtonShipLoading.Size = New System.Drawing.Size(26, 26)
        Me.ButtonShipLoading.TabIndex = 5
        Me.ButtonShipLoading.Tag = "[3,32]"
        Me.ButtonShipLoading.UseVisualStyleBackColor = True
        '
        'Check_Building_ForNew
        '
        Me.Check_Building_ForNew.AutoSize = True
        Me.Check_Building_ForNew.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_Building_ForNew.Location = New System.Drawing.Point(0, 0)
        Me.Check_Building_ForNew.Name = "Check_Building_ForNew"
        Me.Check_Building_ForNew.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.Check_Building_ForNew.Size = New System.Drawing.Size(53, 26)
        Me.Check_Building_ForNew.TabIndex = 4
        Me.Check_Building_ForNew.Text = "[2,26]"
        Me.Check_Building_ForNew.UseVisualStyleBackColor = True
        '
        'Panel_Bar
        '
        Me.Panel_Bar.Controls.Add(Me.ComboBox_Station)
        Me.Panel_Bar.Controls.Add(Me.Label2)
        Me.Panel_Bar.Controls.Add(Me.ComboBox_Builders)
        Me.Panel_Bar.Controls.Add(Me.Label1)
        Me.Panel_Bar.Controls.Add(Me.Buttons_Panel)
        Me.Panel_Bar.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Bar.Location = New System.Drawing.Point(10, 10)
        Me.Panel_Bar.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel_Bar.Name = "Panel_Bar"
        Me.Panel_Bar.Size = New System.Drawing.Size(960, 28)
        Me.Panel_Bar.TabIndex = 3
        '
        'ComboBox_Station
        '
        Me.ComboBox_Station.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComboBox_Station.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Station.DropDownWidth = 400
        Me.ComboBox_Station.FormattingEnabled = True
        Me.ComboBox_Station.Location = New System.Drawing.Point(411, 0)
        Me.ComboBox_Station.Margin = New System.Windows.Forms.Padding(0)
        Me.ComboBox_Station.MaxDropDownItems = 30
        Me.ComboBox_Station.Name = "ComboBox_Station"
        Me.ComboBox_Station.Size = New System.Drawing.Size(373, 21)
        Me.ComboBox_Station.Sorted = True
        Me.ComboBox_Station.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.Location = New System.Drawing.Point(364, 0)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Padding = New System.Windows.Forms.Padding(10, 4, 0, 0)
        Me.Label2.Size = New System.Drawing.Size(47, 17)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "[2,12]:"
        '
        'ComboBox_Builders
        '
        Me.ComboBox_Builders.Dock = System.Windows.Forms.DockStyle.Left
        Me.ComboBox_Builders.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Builders.Location = New System.Drawing.Point(37, 0)
        Me.ComboBox_Builders.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBox_Builders.MaxDropDownItems = 30
        Me.ComboBox_Builders.Name = "ComboBox_Builders"
        Me.ComboBox_Builders.Size = New System.Drawing.Size(327, 21)
        Me.ComboBox_Builders.Sorted = True
        Me.ComboBox_Builders.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label1.Size = New System.Drawing.Size(37, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "[2,16]:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Buttons_Panel
        '
        Me.Buttons_Panel.Controls.Add(Me.Button_Accept)
        Me.Buttons_Panel.Dock = System.Windows.Forms.DockStyle.Right
        Me.Buttons_Panel.Location = New System.Drawing.Point(784, 0)
        Me.Buttons_Panel.Name = "Buttons_Panel"
        Me.Buttons_Panel.Padding = New System.Windows.Forms.Padding(20, 0, 0, 4)
        Me.Buttons_Panel.Size = New System.Drawing.Size(176, 28)
        Me.Buttons_Panel.TabIndex = 5
        '
        'Button_Accept
        '
        Me.Button_Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button_Accept.Location = New System.Drawing.Point(20, 0)
        Me.Button_Accept.Name = "Button_Accept"
        Me.Button_Accept.Size = New System.Drawing.Size(156, 24)
        Me.Button_Accept.TabIndex = 0
        Me.Button_Accept.Text = "Button_Accept"
        Me.Button_Accept.UseVisualStyleBackColor = True
        '
        'LabelStationDescription
        '
        Me.LabelStationDescription.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LabelStationDescription.Location = New System.Drawing.Point(10, 543)
        Me.LabelStationDescription.Name = "LabelStationDescription"
        Me.LabelStationDescription.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.LabelStationDescription.Size = New System.Drawing.Size(960, 41)
        Me.LabelStationDescription.TabIndex = 4
        Me.LabelStationDescription.Text = "LabelDescription"
        '
        'TabPage_Wares
        '
        Me.TabPage_Wares.Controls.Add(Me.Split_Wares)
        Me.TabPage_Wares.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Wares.Name = "TabPage_Wares"
        Me.TabPage_Wares.Padding = New System.Windows.Forms.Padding(10)
        Me.TabPage_Wares.Size = New System.Drawing.Size(980, 594)
        Me.TabPage_Wares.TabIndex = 2
        Me.TabPage_Wares.Text = "[2,13]"
        '
        'Split_Wares
        '
        Me.Split_Wares.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Split_Wares.Location = New System.Drawing.Point(10, 10)
        Me.Split_Wares.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Split_Wares.Name = "Split_Wares"
        '
        'Split_Wares.Panel1
        '
        Me.Split_Wares.Panel1.Controls.Add(Me.WaresList)
        Me.Split_Wares.Panel1.Controls.Add(Me.Label_WareList)
        Me.Split_Wares.Panel1MinSize = 400
        '
        'Split_Wares.Panel2
        '
        Me.Split_Wares.Panel2.Controls.Add(Me.Tab_Ware)
        Me.Split_Wares.Panel2.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Split_Wares.Panel2MinSize = 400
        Me.Split_Wares.Size = New System.Drawing.Size(960, 574)
        Me.Split_Wares.SplitterDistance = 454
        Me.Split_Wares.SplitterWidth = 9
        Me.Split_Wares.TabIndex = 0
        '
        'Label_WareList
        '
        Me.Label_WareList.AutoSize = True
        Me.Label_WareList.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label_WareList.Location = New System.Drawing.Point(0, 0)
        Me.Label_WareList.Name = "Label_WareList"
        Me.Label_WareList.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.Label_WareList.Size = New System.Drawing.Size(37, 23)
        Me.Label_WareList.TabIndex = 1
        Me.Label_WareList.Text = "[2,21]:"
        '
        'Tab_Ware
        '
        Me.Tab_Ware.Controls.Add(Me.Page_WareInfo)
        Me.Tab_Ware.Controls.Add(Me.Page_WareUniverse)
        Me.Tab_Ware.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tab_Ware.Location = New System.Drawing.Point(5, 0)
        Me.Tab_Ware.Name = "Tab_Ware"
        Me.Tab_Ware.SelectedIndex = 0
        Me.Tab_Ware.Size = New System.Drawing.Size(492, 574)
        Me.Tab_Ware.TabIndex = 1
        '
        'Page_WareInfo
        '
        Me.Page_WareInfo.BackColor = System.Drawing.SystemColors.Control
        Me.Page_WareInfo.Controls.Add(Me.WaresInfo_Panel)
        Me.Page_WareInfo.Location = New System.Drawing.Point(4, 22)
        Me.Page_WareInfo.Name = "Page_WareInfo"
        Me.Page_WareInfo.Padding = New System.Windows.Forms.Padding(10)
        Me.Page_WareInfo.Size = New System.Drawing.Size(484, 548)
        Me.Page_WareInfo.TabIndex = 0
        Me.Page_WareInfo.Text = "[2,22]"
        '
        'WaresInfo_Panel
        '
        Me.WaresInfo_Panel.AutoScroll = True
        Me.WaresInfo_Panel.BackColor = System.Drawing.SystemColors.Window
        Me.WaresInfo_Panel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.WaresInfo_Panel.Controls.Add(Me.WarePage)
        Me.WaresInfo_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WaresInfo_Panel.Location = New System.Drawing.Point(10, 10)
        Me.WaresInfo_Panel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.WaresInfo_Panel.Name = "WaresInfo_Panel"
        Me.WaresInfo_Panel.Size = New System.Drawing.Size(464, 528)
        Me.WaresInfo_Panel.TabIndex = 0
        '
        'Page_WareUniverse
        '
        Me.Page_WareUniverse.BackColor = System.Drawing.SystemColors.Control
        Me.Page_WareUniverse.Controls.Add(Me.Panel_UniverseWare)
        Me.Page_WareUniverse.Controls.Add(Me.Group_Ware)
        Me.Page_WareUniverse.Controls.Add(Me.Panel_MapWare)
        Me.Page_WareUniverse.Controls.Add(Me.Label_MapWare)
        Me.Page_WareUniverse.Location = New System.Drawing.Point(4, 22)
        Me.Page_WareUniverse.Name = "Page_WareUniverse"
        Me.Page_WareUniverse.Padding = New System.Windows.Forms.Padding(10)
        Me.Page_WareUniverse.Size = New System.Drawing.Size(484, 548)
        Me.Page_WareUniverse.TabIndex = 1
        Me.Page_WareUniverse.Text = "[2,23]"
        '
        'Panel_UniverseWare
        '
        Me.Panel_UniverseWare.AutoScroll = True
        Me.Panel_UniverseWare.BackColor = System.Drawing.Color.Black
        Me.Panel_UniverseWare.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_UniverseWare.Controls.Add(Me.Label_MapWare_Resources)
        Me.Panel_UniverseWare.Controls.Add(Me.Label_MapWare_Description)
        Me.Panel_UniverseWare.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_UniverseWare.Location = New System.Drawing.Point(10, 33)
        Me.Panel_UniverseWare.Name = "Panel_UniverseWare"
        Me.Panel_UniverseWare.Size = New System.Drawing.Size(464, 370)
        Me.Panel_UniverseWare.TabIndex = 7
        '
        'Label_MapWare_Resources
        '
        Me.Label_MapWare_Resources.AutoEllipsis = True
        Me.Label_MapWare_Resources.BackColor = System.Drawing.Color.Black
        Me.Label_MapWare_Resources.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label_MapWare_Resources.ForeColor = System.Drawing.Color.Silver
        Me.Label_MapWare_Resources.Location = New System.Drawing.Point(0, 350)
        Me.Label_MapWare_Resources.Name = "Label_MapWare_Resources"
        Me.Label_MapWare_Resources.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label_MapWare_Resources.Size = New System.Drawing.Size(460, 16)
        Me.Label_MapWare_Resources.TabIndex = 2
        Me.Label_MapWare_Resources.Text = "Label_MapWare_Resources"
        '
        'Label_MapWare_Description
        '
        Me.Label_MapWare_Description.AutoEllipsis = True
        Me.Label_MapWare_Description.BackColor = System.Drawing.Color.Black
        Me.Label_MapWare_Description.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label_MapWare_Description.ForeColor = System.Drawing.Color.Silver
        Me.Label_MapWare_Description.Location = New System.Drawing.Point(0, 0)
        Me.Label_MapWare_Description.Name = "Label_MapWare_Description"
        Me.Label_MapWare_Description.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label_MapWare_Description.Size = New System.Drawing.Size(460, 16)
        Me.Label_MapWare_Description.TabIndex = 0
        Me.Label_MapWare_Description.Text = "Label_MapWare_Description"
        '
        'Group_Ware
        '
        Me.Group_Ware.AutoSize = True
        Me.Group_Ware.Controls.Add(Me.Panel2)
        Me.Group_Ware.Controls.Add(Me.TimeSelector_Ware)
        Me.Group_Ware.Controls.Add(Me.Panel6)
        Me.Group_Ware.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Group_Ware.Location = New System.Drawing.Point(10, 403)
        Me.Group_Ware.Name = "Group_Ware"
        Me.Group_Ware.Padding = New System.Windows.Forms.Padding(10, 3, 10, 5)
        Me.Group_Ware.Size = New System.Drawing.Size(464, 104)
        Me.Group_Ware.TabIndex = 9
        Me.Group_Ware.TabStop = False
        Me.Group_Ware.Text = "[2,27]:"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Check_WithUserStations_Ware)
        Me.Panel2.Controls.Add(Me.Check_WithNPCStations_Ware)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(10, 71)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Panel2.Size = New System.Drawing.Size(444, 28)
        Me.Panel2.TabIndex = 9
        '
        'Check_WithUserStations_Ware
        '
        Me.Check_WithUserStations_Ware.AutoSize = True
        Me.Check_WithUserStations_Ware.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_WithUserStations_Ware.Location = New System.Drawing.Point(53, 10)
        Me.Check_WithUserStations_Ware.Name = "Check_WithUserStations_Ware"
        Me.Check_WithUserStations_Ware.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.Check_WithUserStations_Ware.Size = New System.Drawing.Size(73, 18)
        Me.Check_WithUserStations_Ware.TabIndex = 1
        Me.Check_WithUserStations_Ware.Text = "[2,29]"
        Me.Check_WithUserStations_Ware.UseVisualStyleBackColor = True
        '
        'Check_WithNPCStations_Ware
        '
        Me.Check_WithNPCStations_Ware.AutoSize = True
        Me.Check_WithNPCStations_Ware.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_WithNPCStations_Ware.Location = New System.Drawing.Point(0, 10)
        Me.Check_WithNPCStations_Ware.Name = "Check_WithNPCStations_Ware"
        Me.Check_WithNPCStations_Ware.Size = New System.Drawing.Size(53, 18)
        Me.Check_WithNPCStations_Ware.TabIndex = 0
        Me.Check_WithNPCStations_Ware.Text = "[2,28]"
        Me.Check_WithNPCStations_Ware.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Check_WareReputation)
        Me.Panel6.Controls.Add(Me.Check_AllFabrics)
        Me.Panel6.Controls.Add(Me.Combo_OfferFilter)
        Me.Panel6.Controls.Add(Me.Check_WareOffers)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(10, 16)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Panel6.Size = New System.Drawing.Size(444, 28)
        Me.Panel6.TabIndex = 10
        '
        'Check_WareReputation
        '
        Me.Check_WareReputation.AutoSize = True
        Me.Check_WareReputation.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_WareReputation.Location = New System.Drawing.Point(172, 5)
        Me.Check_WareReputation.Name = "Check_WareReputation"
        Me.Check_WareReputation.Size = New System.Drawing.Size(53, 23)
        Me.Check_WareReputation.TabIndex = 4
        Me.Check_WareReputation.Text = "[7,89]"
        Me.Check_WareReputation.UseVisualStyleBackColor = True
        '
        'Check_AllFabrics
        '
        Me.Check_AllFabrics.AutoSize = True
        Me.Check_AllFabrics.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_AllFabrics.Location = New System.Drawing.Point(109, 5)
        Me.Check_AllFabrics.Name = "Check_AllFabrics"
        Me.Check_AllFabrics.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Check_AllFabrics.Size = New System.Drawing.Size(63, 23)
        Me.Check_AllFabrics.TabIndex = 1
        Me.Check_AllFabrics.Text = "[7,80]"
        Me.Check_AllFabrics.UseVisualStyleBackColor = True
        '
        'Combo_OfferFilter
        '
        Me.Combo_OfferFilter.Dock = System.Windows.Forms.DockStyle.Left
        Me.Combo_OfferFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_OfferFilter.Enabled = False
        Me.Combo_OfferFilter.FormattingEnabled = True
        Me.Combo_OfferFilter.Items.AddRange(New Object() {"<=>", "<", "<=", "=", "=>", ">", "<>"})
        Me.Combo_OfferFilter.Location = New System.Drawing.Point(53, 5)
        Me.Combo_OfferFilter.Name = "Combo_OfferFilter"
        Me.Combo_OfferFilter.Size = New System.Drawing.Size(56, 21)
        Me.Combo_OfferFilter.TabIndex = 3
        Me.Combo_OfferFilter.Tag = "[7,81]"
        '
        'Check_WareOffers
        '
        Me.Check_WareOffers.AutoSize = True
        Me.Check_WareOffers.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_WareOffers.Location = New System.Drawing.Point(0, 5)
        Me.Check_WareOffers.Name = "Check_WareOffers"
        Me.Check_WareOffers.Size = New System.Drawing.Size(53, 23)
        Me.Check_WareOffers.TabIndex = 0
        Me.Check_WareOffers.Text = "[7,79]"
        Me.Check_WareOffers.UseVisualStyleBackColor = True
        '
        'Panel_MapWare
        '
        Me.Panel_MapWare.Controls.Add(Me.Label_LegendWare)
        Me.Panel_MapWare.Controls.Add(Me.Button_MapWare_Back)
        Me.Panel_MapWare.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_MapWare.Location = New System.Drawing.Point(10, 507)
        Me.Panel_MapWare.Name = "Panel_MapWare"
        Me.Panel_MapWare.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Panel_MapWare.Size = New System.Drawing.Size(464, 31)
        Me.Panel_MapWare.TabIndex = 6
        '
        'Label_LegendWare
        '
        Me.Label_LegendWare.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label_LegendWare.Location = New System.Drawing.Point(0, 5)
        Me.Label_LegendWare.Margin = New System.Windows.Forms.Padding(3)
        Me.Label_LegendWare.Name = "Label_LegendWare"
        Me.Label_LegendWare.Size = New System.Drawing.Size(322, 26)
        Me.Label_LegendWare.TabIndex = 1
        Me.Label_LegendWare.Text = "[2,24]"
        Me.Label_LegendWare.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button_MapWare_Back
        '
        Me.Button_MapWare_Back.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_MapWare_Back.Location = New System.Drawing.Point(322, 5)
        Me.Button_MapWare_Back.Name = "Button_MapWare_Back"
        Me.Button_MapWare_Back.Size = New System.Drawing.Size(142, 26)
        Me.Button_MapWare_Back.TabIndex = 2
        Me.Button_MapWare_Back.Text = "Button_MapWare_Back"
        Me.Button_MapWare_Back.UseVisualStyleBackColor = True
        '
        'Label_MapWare
        '
        Me.Label_MapWare.AutoSize = True
        Me.Label_MapWare.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label_MapWare.Location = New System.Drawing.Point(10, 10)
        Me.Label_MapWare.Name = "Label_MapWare"
        Me.Label_MapWare.Padding = New System.Windows.Forms.Padding(0, 0, 0, 10)
        Me.Label_MapWare.Size = New System.Drawing.Size(86, 23)
        Me.Label_MapWare.TabIndex = 0
        Me.Label_MapWare.Text = "Label_MapWare"
        Me.Label_MapWare.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel_ComplexSelector
        '
        Me.Panel_ComplexSelector.BackColor = System.Drawing.Color.Transparent
        Me.Panel_ComplexSelector.Controls.Add(Me.Button_Reputation)
        Me.Panel_ComplexSelector.Controls.Add(Me.Button_UniverseProperty)
        Me.Panel_ComplexSelector.Controls.Add(Me.Button_UniverseSave)
        Me.Panel_ComplexSelector.Controls.Add(Me.Button_UniverseClose)
        Me.Panel_ComplexSelector.Controls.Add(Me.Button_UniverseLoad)
        Me.Panel_ComplexSelector.Controls.Add(Me.Button_UniverseNew)
        Me.Panel_ComplexSelector.Controls.Add(Me.Panel4)
        Me.Panel_ComplexSelector.Controls.Add(Me.Button_Settings)
        Me.Panel_ComplexSelector.Controls.Add(Me.Button_PrintPreview)
        Me.Panel_ComplexSelector.Controls.Add(Me.Button_Import)
        Me.Panel_ComplexSelector.Controls.Add(Me.Button_SaveAsComplex)
        Me.Panel_ComplexSelector.Controls.Add(Me.Button_SaveComplex)
        Me.Panel_ComplexSelector.Controls.Add(Me.Button_CloseComplex)
        Me.Panel_ComplexSelector.Controls.Add(Me.Button_LoadComplex)
        Me.Panel_ComplexSelector.Controls.Add(Me.Button_NewComplex)
        Me.Panel_ComplexSelector.Controls.Add(Me.Panel3)
        Me.Panel_ComplexSelector.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_ComplexSelector.Location = New System.Drawing.Point(0, 71)
        Me.Panel_ComplexSelector.Name = "Panel_ComplexSelector"
        Me.Panel_ComplexSelector.Size = New System.Drawing.Size(1008, 26)
        Me.Panel_ComplexSelector.TabIndex = 1
        '
        'Button_Reputation
        '
        Me.Button_Reputation.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button_Reputation.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_Reputation.ImageKey = "factions.bmp"
        Me.Button_Reputation.ImageList = Me.ImageList_Buttons
        Me.Button_Reputation.Location = New System.Drawing.Point(970, 0)
        Me.Button_Reputation.Name = "Button_Reputation"
        Me.Button_Reputation.Size = New System.Drawing.Size(26, 26)
        Me.Button_Reputation.TabIndex = 26
        Me.Button_Reputation.Tag = "[3,54]..."
        Me.Button_Reputation.UseVisualStyleBackColor = True
        '
        'Button_UniverseProperty
        '
        Me.Button_UniverseProperty.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button_UniverseProperty.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_UniverseProperty.ImageKey = "gal_prop.bmp"
        Me.Button_UniverseProperty.ImageList = Me.ImageList_Buttons
        Me.Button_UniverseProperty.Location = New System.Drawing.Point(944, 0)
        Me.Button_UniverseProperty.Name = "Button_UniverseProperty"
        Me.Button_UniverseProperty.Size = New System.Drawing.Size(26, 26)
        Me.Button_UniverseProperty.TabIndex = 23
        Me.Button_UniverseProperty.Tag = "[3,21]"
        Me.Button_UniverseProperty.UseVisualStyleBackColor = True
        '
        'Button_UniverseSave
        '
        Me.Button_UniverseSave.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button_UniverseSave.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_UniverseSave.ImageKey = "gal_save.bmp"
        Me.Button_UniverseSave.ImageList = Me.ImageList_Buttons
        Me.Button_UniverseSave.Location = New System.Drawing.Point(918, 0)
        Me.Button_UniverseSave.Name = "Button_UniverseSave"
        Me.Button_UniverseSave.Size = New System.Drawing.Size(26, 26)
        Me.Button_UniverseSave.TabIndex = 22
        Me.Button_UniverseSave.Tag = "[3,20]..."
        Me.Button_UniverseSave.UseVisualStyleBackColor = True
        '
        'Button_UniverseClose
        '
        Me.Button_UniverseClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button_UniverseClose.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_UniverseClose.ImageKey = "gal_close.bmp"
        Me.Button_UniverseClose.ImageList = Me.ImageList_Buttons
        Me.Button_UniverseClose.Location = New System.Drawing.Point(892, 0)
        Me.Button_UniverseClose.Name = "Button_UniverseClose"
        Me.Button_UniverseClose.Size = New System.Drawing.Size(26, 26)
        Me.Button_UniverseClose.TabIndex = 21
        Me.Button_UniverseClose.Tag = "[3,19]"
        Me.Button_UniverseClose.UseVisualStyleBackColor = True
        '
        'Button_UniverseLoad
        '
        Me.Button_UniverseLoad.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button_UniverseLoad.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_UniverseLoad.ImageKey = "gal_open.bmp"
        Me.Button_UniverseLoad.ImageList = Me.ImageList_Buttons
        Me.Button_UniverseLoad.Location = New System.Drawing.Point(866, 0)
        Me.Button_UniverseLoad.Name = "Button_UniverseLoad"
        Me.Button_UniverseLoad.Size = New System.Drawing.Size(26, 26)
        Me.Button_UniverseLoad.TabIndex = 20
        Me.Button_UniverseLoad.Tag = "[3,18]..."
        Me.Button_UniverseLoad.UseVisualStyleBackColor = True
        '
        'Button_UniverseNew
        '
        Me.Button_UniverseNew.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button_UniverseNew.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_UniverseNew.ImageKey = "gal_new.bmp"
        Me.Button_UniverseNew.ImageList = Me.ImageList_Buttons
        Me.Button_UniverseNew.Location = New System.Drawing.Point(840, 0)
        Me.Button_UniverseNew.Name = "Button_UniverseNew"
        Me.Button_UniverseNew.Size = New System.Drawing.Size(26, 26)
        Me.Button_UniverseNew.TabIndex = 24
        Me.Button_UniverseNew.Tag = "[3,17]"
        Me.Button_UniverseNew.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Combo_Universe)
        Me.Panel4.Controls.Add(Me.Label4)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.Location = New System.Drawing.Point(524, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Padding = New System.Windows.Forms.Padding(10, 3, 2, 0)
        Me.Panel4.Size = New System.Drawing.Size(316, 26)
        Me.Panel4.TabIndex = 19
        '
        'Combo_Universe
        '
        Me.Combo_Universe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Combo_Universe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Universe.FormattingEnabled = True
        Me.Combo_Universe.Location = New System.Drawing.Point(47, 3)
        Me.Combo_Universe.Name = "Combo_Universe"
        Me.Combo_Universe.Size = New System.Drawing.Size(267, 21)
        Me.Combo_Universe.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label4.Location = New System.Drawing.Point(10, 3)
        Me.Label4.Name = "Label4"
        Me.Label4.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label4.Size = New System.Drawing.Size(37, 17)
        Me.Label4.TabIndex = 1
        Me.Label4.Tag = ""
        Me.Label4.Text = "[2,11]:"
        '
        'Button_Settings
        '
        Me.Button_Settings.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button_Settings.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_Settings.ImageKey = "lang.bmp"
        Me.Button_Settings.ImageList = Me.ImageList_Buttons
        Me.Button_Settings.Location = New System.Drawing.Point(498, 0)
        Me.Button_Settings.Name = "Button_Settings"
        Me.Button_Settings.Size = New System.Drawing.Size(26, 26)
        Me.Button_Settings.TabIndex = 25
        Me.Button_Settings.Tag = "[3,50]..."
        Me.Button_Settings.UseVisualStyleBackColor = True
        '
        'Button_PrintPreview
        '
        Me.Button_PrintPreview.AutoSize = True
        Me.Button_PrintPreview.BackColor = System.Drawing.Color.Transparent
        Me.Button_PrintPreview.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button_PrintPreview.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_PrintPreview.ImageKey = "print.bmp"
        Me.Button_PrintPreview.ImageList = Me.ImageList_Buttons
        Me.Button_PrintPreview.Location = New System.Drawing.Point(472, 0)
        Me.Button_PrintPreview.Name = "Button_PrintPreview"
        Me.Button_PrintPreview.Size = New System.Drawing.Size(26, 26)
        Me.Button_PrintPreview.TabIndex = 0
        Me.Button_PrintPreview.Tag = "[3,16]..."
        Me.Button_PrintPreview.UseVisualStyleBackColor = False
        '
        'Button_Import
        '
        Me.Button_Import.BackColor = System.Drawing.Color.Transparent
        Me.Button_Import.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_Import.ImageKey = "import_file.bmp"
        Me.Button_Import.ImageList = Me.ImageList_Buttons
        Me.Button_Import.Location = New System.Drawing.Point(446, 0)
        Me.Button_Import.Name = "Button_Import"
        Me.Button_Import.Size = New System.Drawing.Size(26, 26)
        Me.Button_Import.TabIndex = 16
        Me.Button_Import.Tag = "[3,15]..."
        Me.Button_Import.UseVisualStyleBackColor = False
        '
        'Button_SaveAsComplex
        '
        Me.Button_SaveAsComplex.BackColor = System.Drawing.Color.Transparent
        Me.Button_SaveAsComplex.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button_SaveAsComplex.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_SaveAsComplex.ImageKey = "save_as_file.bmp"
        Me.Button_SaveAsComplex.ImageList = Me.ImageList_Buttons
        Me.Button_SaveAsComplex.Location = New System.Drawing.Point(420, 0)
        Me.Button_SaveAsComplex.Name = "Button_SaveAsComplex"
        Me.Button_SaveAsComplex.Size = New System.Drawing.Size(26, 26)
        Me.Button_SaveAsComplex.TabIndex = 13
        Me.Button_SaveAsComplex.Tag = "[3,14]..."
        Me.Button_SaveAsComplex.UseVisualStyleBackColor = False
        '
        'Button_SaveComplex
        '
        Me.Button_SaveComplex.BackColor = System.Drawing.Color.Transparent
        Me.Button_SaveComplex.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button_SaveComplex.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_SaveComplex.ImageKey = "save_file.bmp"
        Me.Button_SaveComplex.ImageList = Me.ImageList_Buttons
        Me.Button_SaveComplex.Location = New System.Drawing.Point(394, 0)
        Me.Button_SaveComplex.Name = "Button_SaveComplex"
        Me.Button_SaveComplex.Size = New System.Drawing.Size(26, 26)
        Me.Button_SaveComplex.TabIndex = 12
        Me.Button_SaveComplex.Tag = "[3,13]"
        Me.Button_SaveComplex.UseVisualStyleBackColor = False
        '
        'Button_CloseComplex
        '
        Me.Button_CloseComplex.BackColor = System.Drawing.Color.Transparent
        Me.Button_CloseComplex.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_CloseComplex.ImageKey = "close_file.bmp"
        Me.Button_CloseComplex.ImageList = Me.ImageList_Buttons
        Me.Button_CloseComplex.Location = New System.Drawing.Point(368, 0)
        Me.Button_CloseComplex.Name = "Button_CloseComplex"
        Me.Button_CloseComplex.Size = New System.Drawing.Size(26, 26)
        Me.Button_CloseComplex.TabIndex = 17
        Me.Button_CloseComplex.Tag = "[3,12]"
        Me.Button_CloseComplex.UseVisualStyleBackColor = False
        '
        'Button_LoadComplex
        '
        Me.Button_LoadComplex.BackColor = System.Drawing.Color.Transparent
        Me.Button_LoadComplex.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button_LoadComplex.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_LoadComplex.ImageKey = "open_file.bmp"
        Me.Button_LoadComplex.ImageList = Me.ImageList_Buttons
        Me.Button_LoadComplex.Location = New System.Drawing.Point(342, 0)
        Me.Button_LoadComplex.Name = "Button_LoadComplex"
        Me.Button_LoadComplex.Size = New System.Drawing.Size(26, 26)
        Me.Button_LoadComplex.TabIndex = 14
        Me.Button_LoadComplex.Tag = "[3,11]..."
        Me.Button_LoadComplex.UseVisualStyleBackColor = False
        '
        'Button_NewComplex
        '
        Me.Button_NewComplex.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button_NewComplex.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_NewComplex.ImageKey = "new_complex.bmp"
        Me.Button_NewComplex.ImageList = Me.ImageList_Buttons
        Me.Button_NewComplex.Location = New System.Drawing.Point(316, 0)
        Me.Button_NewComplex.Name = "Button_NewComplex"
        Me.Button_NewComplex.Size = New System.Drawing.Size(26, 26)
        Me.Button_NewComplex.TabIndex = 15
        Me.Button_NewComplex.Tag = "[3,10]"
        Me.Button_NewComplex.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Combo_Complex)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(10, 3, 2, 0)
        Me.Panel3.Size = New System.Drawing.Size(316, 26)
        Me.Panel3.TabIndex = 18
        '
        'Combo_Complex
        '
        Me.Combo_Complex.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Combo_Complex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Complex.FormattingEnabled = True
        Me.Combo_Complex.Location = New System.Drawing.Point(47, 3)
        Me.Combo_Complex.Name = "Combo_Complex"
        Me.Combo_Complex.Size = New System.Drawing.Size(267, 21)
        Me.Combo_Complex.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label3.Location = New System.Drawing.Point(10, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label3.Size = New System.Drawing.Size(37, 17)
        Me.Label3.TabIndex = 1
        Me.Label3.Tag = ""
        Me.Label3.Text = "[2,10]:"
        '
        'Panel_Caption
        '
        Me.Panel_Caption.BackColor = System.Drawing.Color.Black
        Me.Panel_Caption.BackgroundImage = My.Resources.Resources.caption_main
        Me.Panel_Caption.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Panel_Caption.Cursor = System.Windows.Forms.Cursors.Help
        Me.Panel_Caption.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Caption.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Caption.Margin = New System.Windows.Forms.Padding(10)
        Me.Panel_Caption.Name = "Panel_Caption"
        Me.Panel_Caption.Padding = New System.Windows.Forms.Padding(10)
        Me.Panel_Caption.Size = New System.Drawing.Size(1008, 71)
        Me.Panel_Caption.TabIndex = 0
        Me.Panel_Caption.Tag = "[2,31]..."
        '
        'Split_Complex
        '
        Me.Split_Complex.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Split_Complex.Location = New System.Drawing.Point(10, 10)
        Me.Split_Complex.Name = "Split_Complex"
        '
        'Split_Complex.Panel1
        '
        Me.Split_Complex.Panel1.Controls.Add(Me.Complex_Tree_Panel)
        Me.Split_Complex.Panel1.Controls.Add(Me.Complex_Panel)
        Me.Split_Complex.Panel1MinSize = 400
        '
        'Split_Complex.Panel2
        '
        Me.Split_Complex.Panel2.Controls.Add(Me.TabComplex)
        Me.Split_Complex.Panel2.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Split_Complex.Panel2MinSize = 400
        Me.Split_Complex.Size = New System.Drawing.Size(960, 574)
        Me.Split_Complex.SplitterDistance = 448
        Me.Split_Complex.SplitterWidth = 10
        Me.Split_Complex.TabIndex = 0
        '
        'Complex_Tree_Panel
        '
        Me.Complex_Tree_Panel.AutoScroll = True
        Me.Complex_Tree_Panel.BackColor = System.Drawing.SystemColors.Window
        Me.Complex_Tree_Panel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Complex_Tree_Panel.Controls.Add(Me.ComplexTree)
        Me.Complex_Tree_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Complex_Tree_Panel.Location = New System.Drawing.Point(0, 34)
        Me.Complex_Tree_Panel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Complex_Tree_Panel.Name = "Complex_Tree_Panel"
        Me.Complex_Tree_Panel.Size = New System.Drawing.Size(448, 540)
        Me.Complex_Tree_Panel.TabIndex = 3
        '
        'ComplexTree
        '
        Me.ComplexTree.AutoScroll = True
        Me.ComplexTree.BackColor = System.Drawing.SystemColors.Window
        Me.ComplexTree.Complex = Nothing
        Me.ComplexTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComplexTree.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ComplexTree.Location = New System.Drawing.Point(0, 0)
        Me.ComplexTree.Name = "ComplexTree"
        Me.ComplexTree.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.ComplexTree.SelectedItem = Nothing
        Me.ComplexTree.Size = New System.Drawing.Size(444, 536)
        Me.ComplexTree.TabIndex = 0
        '
        'Complex_Panel
        '
        Me.Complex_Panel.Controls.Add(Me.Button_Station_New)
        Me.Complex_Panel.Controls.Add(Me.Button_Copy)
        Me.Complex_Panel.Controls.Add(Me.Button_Cut)
        Me.Complex_Panel.Controls.Add(Me.Button_Paste)
        Me.Complex_Panel.Controls.Add(Me.Button_Station_Delete)
        Me.Complex_Panel.Controls.Add(Me.Label_ComlexTree)
        Me.Complex_Panel.Controls.Add(Me.Button_Station_Property)
        Me.Complex_Panel.Controls.Add(Me.Button_OnFabrics)
        Me.Complex_Panel.Dock = System.Windows.Forms.DockStyle.Top
        Me.Complex_Panel.Location = New System.Drawing.Point(0, 0)
        Me.Complex_Panel.Name = "Complex_Panel"
        Me.Complex_Panel.Padding = New System.Windows.Forms.Padding(0, 0, 0, 8)
        Me.Complex_Panel.Size = New System.Drawing.Size(448, 34)
        Me.Complex_Panel.TabIndex = 4
        '
        'Button_Station_New
        '
        Me.Button_Station_New.BackColor = System.Drawing.Color.Transparent
        Me.Button_Station_New.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Station_New.ImageKey = "new_station.bmp"
        Me.Button_Station_New.ImageList = Me.ImageList_Buttons
        Me.Button_Station_New.Location = New System.Drawing.Point(266, 0)
        Me.Button_Station_New.Name = "Button_Station_New"
        Me.Button_Station_New.Size = New System.Drawing.Size(26, 26)
        Me.Button_Station_New.TabIndex = 8
        Me.Button_Station_New.Tag = "[3,25]"
        Me.Button_Station_New.UseVisualStyleBackColor = False
        '
        'Button_Copy
        '
        Me.Button_Copy.BackColor = System.Drawing.Color.Transparent
        Me.Button_Copy.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Copy.ImageKey = "copy.bmp"
        Me.Button_Copy.ImageList = Me.ImageList_Buttons
        Me.Button_Copy.Location = New System.Drawing.Point(292, 0)
        Me.Button_Copy.Name = "Button_Copy"
        Me.Button_Copy.Size = New System.Drawing.Size(26, 26)
        Me.Button_Copy.TabIndex = 14
        Me.Button_Copy.Tag = "[3,22]"
        Me.Button_Copy.UseVisualStyleBackColor = False
        '
        'Button_Cut
        '
        Me.Button_Cut.BackColor = System.Drawing.Color.Transparent
        Me.Button_Cut.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Cut.ImageKey = "cut.bmp"
        Me.Button_Cut.ImageList = Me.ImageList_Buttons
        Me.Button_Cut.Location = New System.Drawing.Point(318, 0)
        Me.Button_Cut.Name = "Button_Cut"
        Me.Button_Cut.Size = New System.Drawing.Size(26, 26)
        Me.Button_Cut.TabIndex = 13
        Me.Button_Cut.Tag = "[3,23]"
        Me.Button_Cut.UseVisualStyleBackColor = False
        '
        'Button_Paste
        '
        Me.Button_Paste.BackColor = System.Drawing.Color.Transparent
        Me.Button_Paste.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Paste.ImageKey = "paste.bmp"
        Me.Button_Paste.ImageList = Me.ImageList_Buttons
        Me.Button_Paste.Location = New System.Drawing.Point(344, 0)
        Me.Button_Paste.Name = "Button_Paste"
        Me.Button_Paste.Size = New System.Drawing.Size(26, 26)
        Me.Button_Paste.TabIndex = 12
        Me.Button_Paste.Tag = "[3,24]"
        Me.Button_Paste.UseVisualStyleBackColor = False
        '
        'Button_Station_Delete
        '
        Me.Button_Station_Delete.AutoSize = True
        Me.Button_Station_Delete.BackColor = System.Drawing.Color.Transparent
        Me.Button_Station_Delete.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Station_Delete.ImageKey = "delete_station.bmp"
        Me.Button_Station_Delete.ImageList = Me.ImageList_Buttons
        Me.Button_Station_Delete.Location = New System.Drawing.Point(370, 0)
        Me.Button_Station_Delete.Name = "Button_Station_Delete"
        Me.Button_Station_Delete.Size = New System.Drawing.Size(26, 26)
        Me.Button_Station_Delete.TabIndex = 3
        Me.Button_Station_Delete.Tag = "[3,27]"
        Me.Button_Station_Delete.UseVisualStyleBackColor = False
        '
        'Label_ComlexTree
        '
        Me.Label_ComlexTree.AutoSize = True
        Me.Label_ComlexTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label_ComlexTree.Location = New System.Drawing.Point(0, 0)
        Me.Label_ComlexTree.Name = "Label_ComlexTree"
        Me.Label_ComlexTree.Padding = New System.Windows.Forms.Padding(0, 6, 0, 5)
        Me.Label_ComlexTree.Size = New System.Drawing.Size(37, 24)
        Me.Label_ComlexTree.TabIndex = 2
        Me.Label_ComlexTree.Text = "[2,10]:"
        '
        'Button_Station_Property
        '
        Me.Button_Station_Property.BackColor = System.Drawing.Color.Transparent
        Me.Button_Station_Property.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Station_Property.ImageKey = "property_station.bmp"
        Me.Button_Station_Property.ImageList = Me.ImageList_Buttons
        Me.Button_Station_Property.Location = New System.Drawing.Point(396, 0)
        Me.Button_Station_Property.Name = "Button_Station_Property"
        Me.Button_Station_Property.Size = New System.Drawing.Size(26, 26)
        Me.Button_Station_Property.TabIndex = 9
        Me.Button_Station_Property.Tag = "[3,26]..."
        Me.Button_Station_Property.UseVisualStyleBackColor = False
        '
        'Button_OnFabrics
        '
        Me.Button_OnFabrics.BackColor = System.Drawing.Color.Transparent
        Me.Button_OnFabrics.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_OnFabrics.ImageKey = "turn_on.bmp"
        Me.Button_OnFabrics.ImageList = Me.ImageList_Buttons
        Me.Button_OnFabrics.Location = New System.Drawing.Point(422, 0)
        Me.Button_OnFabrics.Name = "Button_OnFabrics"
        Me.Button_OnFabrics.Size = New System.Drawing.Size(26, 26)
        Me.Button_OnFabrics.TabIndex = 15
        Me.Button_OnFabrics.Tag = "[7,71]"
        Me.Button_OnFabrics.UseVisualStyleBackColor = False
        '
        'TabComplex
        '
        Me.TabComplex.Controls.Add(Me.Page_Balance)
        Me.TabComplex.Controls.Add(Me.Page_Universe)
        Me.TabComplex.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabComplex.Location = New System.Drawing.Point(5, 0)
        Me.TabComplex.Name = "TabComplex"
        Me.TabComplex.SelectedIndex = 0
        Me.TabComplex.Size = New System.Drawing.Size(497, 574)
        Me.TabComplex.TabIndex = 4
        '
        'Page_Balance
        '
        Me.Page_Balance.Controls.Add(Me.Complex_Balance_Panel)
        Me.Page_Balance.Controls.Add(Me.Panel7)
        Me.Page_Balance.Location = New System.Drawing.Point(4, 22)
        Me.Page_Balance.Name = "Page_Balance"
        Me.Page_Balance.Padding = New System.Windows.Forms.Padding(10, 10, 10, 3)
        Me.Page_Balance.Size = New System.Drawing.Size(489, 548)
        Me.Page_Balance.TabIndex = 0
        Me.Page_Balance.Text = "[2,14]"
        '
        'Complex_Balance_Panel
        '
        Me.Complex_Balance_Panel.AutoScroll = True
        Me.Complex_Balance_Panel.BackColor = System.Drawing.SystemColors.Window
        Me.Complex_Balance_Panel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Complex_Balance_Panel.Controls.Add(Me.SystemBalance)
        Me.Complex_Balance_Panel.Controls.Add(Me.StationBalance)
        Me.Complex_Balance_Panel.Controls.Add(Me.ComplexBalance)
        Me.Complex_Balance_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Complex_Balance_Panel.Location = New System.Drawing.Point(10, 10)
        Me.Complex_Balance_Panel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Complex_Balance_Panel.Name = "Complex_Balance_Panel"
        Me.Complex_Balance_Panel.Size = New System.Drawing.Size(469, 503)
        Me.Complex_Balance_Panel.TabIndex = 2
        '
        'SystemBalance
        '
        Me.SystemBalance.AutoScroll = True
        Me.SystemBalance.BackColor = System.Drawing.SystemColors.Window
        Me.SystemBalance.CheckReputation = False
        Me.SystemBalance.Complex = Nothing
        Me.SystemBalance.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.SystemBalance.Location = New System.Drawing.Point(7, 327)
        Me.SystemBalance.Name = "SystemBalance"
        Me.SystemBalance.OnlyProducingFabrics = True
        Me.SystemBalance.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.SystemBalance.Size = New System.Drawing.Size(451, 102)
        Me.SystemBalance.TabIndex = 2
        Me.SystemBalance.UniverseItem = Nothing
        '
        'StationBalance
        '
        Me.StationBalance.AutoScroll = True
        Me.StationBalance.BackColor = System.Drawing.SystemColors.Window
        Me.StationBalance.ComplexTime = 0
        Me.StationBalance.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.StationBalance.Location = New System.Drawing.Point(7, 170)
        Me.StationBalance.Name = "StationBalance"
        Me.StationBalance.OnlyProducingFabrics = True
        Me.StationBalance.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.StationBalance.Size = New System.Drawing.Size(451, 111)
        Me.StationBalance.Station = Nothing
        Me.StationBalance.TabIndex = 1
        '
        'ComplexBalance
        '
        Me.ComplexBalance.AutoScroll = True
        Me.ComplexBalance.BackColor = System.Drawing.SystemColors.Window
        Me.ComplexBalance.Complex = Nothing
        Me.ComplexBalance.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ComplexBalance.Location = New System.Drawing.Point(7, 22)
        Me.ComplexBalance.Name = "ComplexBalance"
        Me.ComplexBalance.OnlyProducingFabrics = True
        Me.ComplexBalance.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.ComplexBalance.Size = New System.Drawing.Size(451, 100)
        Me.ComplexBalance.TabIndex = 0
        '
        'Check_AllFabrics_Complex
        '
        Me.Check_AllFabrics_Complex.AutoSize = True
        Me.Check_AllFabrics_Complex.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_AllFabrics_Complex.Location = New System.Drawing.Point(0, 0)
        Me.Check_AllFabrics_Complex.Name = "Check_AllFabrics_Complex"
        Me.Check_AllFabrics_Complex.Padding = New System.Windows.Forms.Padding(10, 5, 0, 0)
        Me.Check_AllFabrics_Complex.Size = New System.Drawing.Size(63, 32)
        Me.Check_AllFabrics_Complex.TabIndex = 3
        Me.Check_AllFabrics_Complex.Text = "[7,80]"
        Me.Check_AllFabrics_Complex.UseVisualStyleBackColor = True
        '
        'Page_Universe
        '
        Me.Page_Universe.Controls.Add(Me.Universe_Map_Panel)
        Me.Page_Universe.Controls.Add(Me.GroupSearchSpecialists)
        Me.Page_Universe.Controls.Add(Me.Panel_Universe)
        Me.Page_Universe.Controls.Add(Me.Panel_Map)
        Me.Page_Universe.Location = New System.Drawing.Point(4, 22)
        Me.Page_Universe.Name = "Page_Universe"
        Me.Page_Universe.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Page_Universe.Size = New System.Drawing.Size(489, 548)
        Me.Page_Universe.TabIndex = 3
        Me.Page_Universe.Text = "[2,15]"
        '
        'Universe_Map_Panel
        '
        Me.Universe_Map_Panel.AutoScroll = True
        Me.Universe_Map_Panel.BackColor = System.Drawing.Color.Black
        Me.Universe_Map_Panel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Universe_Map_Panel.Controls.Add(Me.Label_Map_Resources)
        Me.Universe_Map_Panel.Controls.Add(Me.Label_Map_Description)
        Me.Universe_Map_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Universe_Map_Panel.Location = New System.Drawing.Point(10, 46)
        Me.Universe_Map_Panel.Name = "Universe_Map_Panel"
        Me.Universe_Map_Panel.Size = New System.Drawing.Size(469, 407)
        Me.Universe_Map_Panel.TabIndex = 4
        '
        'Label_Map_Resources
        '
        Me.Label_Map_Resources.AutoEllipsis = True
        Me.Label_Map_Resources.BackColor = System.Drawing.Color.Black
        Me.Label_Map_Resources.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label_Map_Resources.ForeColor = System.Drawing.Color.Silver
        Me.Label_Map_Resources.Location = New System.Drawing.Point(0, 387)
        Me.Label_Map_Resources.Name = "Label_Map_Resources"
        Me.Label_Map_Resources.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label_Map_Resources.Size = New System.Drawing.Size(465, 16)
        Me.Label_Map_Resources.TabIndex = 1
        Me.Label_Map_Resources.Text = "Label_Map_Resources"
        '
        'Label_Map_Description
        '
        Me.Label_Map_Description.AutoEllipsis = True
        Me.Label_Map_Description.BackColor = System.Drawing.Color.Black
        Me.Label_Map_Description.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label_Map_Description.ForeColor = System.Drawing.Color.Silver
        Me.Label_Map_Description.Location = New System.Drawing.Point(0, 0)
        Me.Label_Map_Description.Name = "Label_Map_Description"
        Me.Label_Map_Description.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label_Map_Description.Size = New System.Drawing.Size(465, 16)
        Me.Label_Map_Description.TabIndex = 0
        Me.Label_Map_Description.Text = "Label_Map_Description"
        '
        'GroupSearchSpecialists
        '
        Me.GroupSearchSpecialists.Controls.Add(Me.Combo_Specialists)
        Me.GroupSearchSpecialists.Controls.Add(Me.Panel_SearchSeparator)
        Me.GroupSearchSpecialists.Controls.Add(Me.Button_Specialists)
        Me.GroupSearchSpecialists.Controls.Add(Me.Check_SearchSpecialist)
        Me.GroupSearchSpecialists.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupSearchSpecialists.Location = New System.Drawing.Point(10, 453)
        Me.GroupSearchSpecialists.Name = "GroupSearchSpecialists"
        Me.GroupSearchSpecialists.Padding = New System.Windows.Forms.Padding(10, 7, 10, 10)
        Me.GroupSearchSpecialists.Size = New System.Drawing.Size(469, 54)
        Me.GroupSearchSpecialists.TabIndex = 6
        Me.GroupSearchSpecialists.TabStop = False
        Me.GroupSearchSpecialists.Text = "[2,25]:"
        '
        'Combo_Specialists
        '
        Me.Combo_Specialists.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Combo_Specialists.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Specialists.FormattingEnabled = True
        Me.Combo_Specialists.Location = New System.Drawing.Point(10, 20)
        Me.Combo_Specialists.Name = "Combo_Specialists"
        Me.Combo_Specialists.Size = New System.Drawing.Size(391, 21)
        Me.Combo_Specialists.TabIndex = 0
        '
        'Panel_SearchSeparator
        '
        Me.Panel_SearchSeparator.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel_SearchSeparator.Location = New System.Drawing.Point(401, 20)
        Me.Panel_SearchSeparator.Name = "Panel_SearchSeparator"
        Me.Panel_SearchSeparator.Size = New System.Drawing.Size(10, 24)
        Me.Panel_SearchSeparator.TabIndex = 2
        '
        'Button_Specialists
        '
        Me.Button_Specialists.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Specialists.ImageKey = "specialist_list.bmp"
        Me.Button_Specialists.ImageList = Me.ImageList_Buttons
        Me.Button_Specialists.Location = New System.Drawing.Point(411, 20)
        Me.Button_Specialists.Name = "Button_Specialists"
        Me.Button_Specialists.Size = New System.Drawing.Size(24, 24)
        Me.Button_Specialists.TabIndex = 3
        Me.Button_Specialists.Tag = "[3,35]..."
        Me.Button_Specialists.UseVisualStyleBackColor = True
        '
        'Check_SearchSpecialist
        '
        Me.Check_SearchSpecialist.Appearance = System.Windows.Forms.Appearance.Button
        Me.Check_SearchSpecialist.Dock = System.Windows.Forms.DockStyle.Right
        Me.Check_SearchSpecialist.ImageKey = "search_npc.bmp"
        Me.Check_SearchSpecialist.ImageList = Me.ImageList_Buttons
        Me.Check_SearchSpecialist.Location = New System.Drawing.Point(435, 20)
        Me.Check_SearchSpecialist.Name = "Check_SearchSpecialist"
        Me.Check_SearchSpecialist.Size = New System.Drawing.Size(24, 24)
        Me.Check_SearchSpecialist.TabIndex = 1
        Me.Check_SearchSpecialist.Tag = "[3,36]"
        Me.Check_SearchSpecialist.UseVisualStyleBackColor = True
        '
        'Panel_Universe
        '
        Me.Panel_Universe.Controls.Add(Me.Button_Balance)
        Me.Panel_Universe.Controls.Add(Me.Label_Map)
        Me.Panel_Universe.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Universe.Location = New System.Drawing.Point(10, 10)
        Me.Panel_Universe.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel_Universe.Name = "Panel_Universe"
        Me.Panel_Universe.Padding = New System.Windows.Forms.Padding(0, 0, 0, 10)
        Me.Panel_Universe.Size = New System.Drawing.Size(469, 36)
        Me.Panel_Universe.TabIndex = 3
        '
        'Button_Balance
        '
        Me.Button_Balance.AutoSize = True
        Me.Button_Balance.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Balance.ImageKey = "balance.bmp"
        Me.Button_Balance.ImageList = Me.ImageList_Buttons
        Me.Button_Balance.Location = New System.Drawing.Point(444, 0)
        Me.Button_Balance.Name = "Button_Balance"
        Me.Button_Balance.Size = New System.Drawing.Size(25, 26)
        Me.Button_Balance.TabIndex = 1
        Me.Button_Balance.Tag = "[3,28]"
        Me.Button_Balance.UseVisualStyleBackColor = True
        '
        'Label_Map
        '
        Me.Label_Map.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label_Map.Location = New System.Drawing.Point(0, 0)
        Me.Label_Map.Name = "Label_Map"
        Me.Label_Map.Size = New System.Drawing.Size(469, 26)
        Me.Label_Map.TabIndex = 0
        Me.Label_Map.Text = "Label_Map"
        Me.Label_Map.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel_Map
        '
        Me.Panel_Map.Controls.Add(Me.Label_Legend)
        Me.Panel_Map.Controls.Add(Me.Button_Map_Back)
        Me.Panel_Map.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_Map.Location = New System.Drawing.Point(10, 507)
        Me.Panel_Map.Name = "Panel_Map"
        Me.Panel_Map.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Panel_Map.Size = New System.Drawing.Size(469, 36)
        Me.Panel_Map.TabIndex = 5
        '
        'Label_Legend
        '
        Me.Label_Legend.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label_Legend.Location = New System.Drawing.Point(0, 10)
        Me.Label_Legend.Margin = New System.Windows.Forms.Padding(3)
        Me.Label_Legend.Name = "Label_Legend"
        Me.Label_Legend.Size = New System.Drawing.Size(327, 26)
        Me.Label_Legend.TabIndex = 1
        Me.Label_Legend.Text = "[2,24]"
        Me.Label_Legend.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button_Map_Back
        '
        Me.Button_Map_Back.AutoEllipsis = True
        Me.Button_Map_Back.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Map_Back.Location = New System.Drawing.Point(327, 10)
        Me.Button_Map_Back.Name = "Button_Map_Back"
        Me.Button_Map_Back.Size = New System.Drawing.Size(142, 26)
        Me.Button_Map_Back.TabIndex = 2
        Me.Button_Map_Back.Text = "Button_Map_Back"
        Me.Button_Map_Back.UseVisualStyleBackColor = True
        '
        'StationTree
        '
        Me.StationTree.AutoScroll = True
        Me.StationTree.BackColor = System.Drawing.SystemColors.Window
        Me.StationTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StationTree.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.StationTree.Location = New System.Drawing.Point(0, 0)
        Me.StationTree.Name = "StationTree"
        Me.StationTree.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.StationTree.Size = New System.Drawing.Size(404, 467)
        Me.StationTree.Station = Nothing
        Me.StationTree.TabIndex = 0
        '
        'ComponentProduction
        '
        Me.ComponentProduction.AutoScroll = True
        Me.ComponentProduction.BackColor = System.Drawing.SystemColors.Window
        Me.ComponentProduction.Component = Nothing
        Me.ComponentProduction.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ComponentProduction.Location = New System.Drawing.Point(35, 272)
        Me.ComponentProduction.Name = "ComponentProduction"
        Me.ComponentProduction.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.ComponentProduction.SelectedProduct = Nothing
        Me.ComponentProduction.Size = New System.Drawing.Size(454, 77)
        Me.ComponentProduction.Station = Nothing
        Me.ComponentProduction.TabIndex = 3
        '
        'LevelProduction
        '
        Me.LevelProduction.AutoScroll = True
        Me.LevelProduction.BackColor = System.Drawing.SystemColors.Window
        Me.LevelProduction.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LevelProduction.Level = Nothing
        Me.LevelProduction.Location = New System.Drawing.Point(31, 175)
        Me.LevelProduction.Name = "LevelProduction"
        Me.LevelProduction.OnlyProducingFabrics = True
        Me.LevelProduction.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.LevelProduction.Size = New System.Drawing.Size(454, 91)
        Me.LevelProduction.TabIndex = 1
        '
        'StationProduction
        '
        Me.StationProduction.AutoScroll = True
        Me.StationProduction.BackColor = System.Drawing.SystemColors.Window
        Me.StationProduction.ComplexTime = 0
        Me.StationProduction.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.StationProduction.Location = New System.Drawing.Point(31, 17)
        Me.StationProduction.Name = "StationProduction"
        Me.StationProduction.OnlyProducingFabrics = True
        Me.StationProduction.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.StationProduction.Size = New System.Drawing.Size(454, 116)
        Me.StationProduction.Station = Nothing
        Me.StationProduction.TabIndex = 0
        '
        'LevelBuild
        '
        Me.LevelBuild.AutoScroll = True
        Me.LevelBuild.BackColor = System.Drawing.SystemColors.Window
        Me.LevelBuild.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LevelBuild.ForNewOnly = False
        Me.LevelBuild.Level = Nothing
        Me.LevelBuild.Location = New System.Drawing.Point(33, 117)
        Me.LevelBuild.Name = "LevelBuild"
        Me.LevelBuild.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.LevelBuild.Size = New System.Drawing.Size(453, 88)
        Me.LevelBuild.Station = Nothing
        Me.LevelBuild.TabIndex = 1
        '
        'StationBuild
        '
        Me.StationBuild.AutoScroll = True
        Me.StationBuild.BackColor = System.Drawing.SystemColors.Window
        Me.StationBuild.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.StationBuild.ForNewOnly = False
        Me.StationBuild.Location = New System.Drawing.Point(30, 17)
        Me.StationBuild.Name = "StationBuild"
        Me.StationBuild.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.StationBuild.Size = New System.Drawing.Size(456, 81)
        Me.StationBuild.Station = Nothing
        Me.StationBuild.TabIndex = 0
        '
        'WaresList
        '
        Me.WaresList.AutoScroll = True
        Me.WaresList.BackColor = System.Drawing.SystemColors.Window
        Me.WaresList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.WaresList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WaresList.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.WaresList.Location = New System.Drawing.Point(0, 23)
        Me.WaresList.Name = "WaresList"
        Me.WaresList.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.WaresList.SelectedIndex = 0
        Me.WaresList.SelectedItem = Nothing
        Me.WaresList.Size = New System.Drawing.Size(454, 551)
        Me.WaresList.TabIndex = 2
        '
        'WarePage
        '
        Me.WarePage.AutoScroll = True
        Me.WarePage.BackColor = System.Drawing.SystemColors.Window
        Me.WarePage.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.WarePage.Location = New System.Drawing.Point(39, 66)
        Me.WarePage.Name = "WarePage"
        Me.WarePage.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.WarePage.Size = New System.Drawing.Size(224, 173)
        Me.WarePage.TabIndex = 0
        Me.WarePage.Ware = Nothing
        '
        'TimeSelector_Ware
        '
        Me.TimeSelector_Ware.Dock = System.Windows.Forms.DockStyle.Top
        Me.TimeSelector_Ware.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.TimeSelector_Ware.Location = New System.Drawing.Point(10, 44)
        Me.TimeSelector_Ware.Name = "TimeSelector_Ware"
        Me.TimeSelector_Ware.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.TimeSelector_Ware.Size = New System.Drawing.Size(444, 27)
        Me.TimeSelector_Ware.TabIndex = 8
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Check_Reputation)
        Me.Panel7.Controls.Add(Me.Check_AllFabrics_Complex)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel7.Location = New System.Drawing.Point(10, 513)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(469, 32)
        Me.Panel7.TabIndex = 4
        '
        'Check_Reputation
        '
        Me.Check_Reputation.AutoSize = True
        Me.Check_Reputation.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_Reputation.Location = New System.Drawing.Point(63, 0)
        Me.Check_Reputation.Name = "Check_Reputation"
        Me.Check_Reputation.Padding = New System.Windows.Forms.Padding(10, 5, 0, 0)
        Me.Check_Reputation.Size = New System.Drawing.Size(63, 32)
        Me.Check_Reputation.TabIndex = 17
        Me.Check_Reputation.Text = "[7,89]"
        Me.Check_Reputation.UseVisualStyleBackColor = True
        '
        'Form_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 732)
        Me.Controls.Add(Me.Panel_Tab)
        Me.Controls.Add(Me.Panel_ComplexSelector)
        Me.Controls.Add(Me.Panel_Caption)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MinimumSize = New System.Drawing.Size(1024, 768)
        Me.Name = "Form_Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Form_Main"
        Me.Panel_Tab.ResumeLayout(False)
        Me.TabMain.ResumeLayout(False)
        Me.TabPage_Complex.ResumeLayout(False)
        Me.TabPage_Station.ResumeLayout(False)
        Me.Split_Stages.Panel1.ResumeLayout(False)
        Me.Split_Stages.Panel2.ResumeLayout(False)
        CType(Me.Split_Stages, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Split_Stages.ResumeLayout(False)
        Me.StationTree_Panel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabStaion.ResumeLayout(False)
        Me.Page_Production.ResumeLayout(False)
        Me.Page_Production.PerformLayout()
        Me.InfoPanel_Production.ResumeLayout(False)
        Me.Page_Build.ResumeLayout(False)
        Me.InfoPanel_Build.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel_Bar.ResumeLayout(False)
        Me.Panel_Bar.PerformLayout()
        Me.Buttons_Panel.ResumeLayout(False)
        Me.TabPage_Wares.ResumeLayout(False)
        Me.Split_Wares.Panel1.ResumeLayout(False)
        Me.Split_Wares.Panel1.PerformLayout()
        Me.Split_Wares.Panel2.ResumeLayout(False)
        CType(Me.Split_Wares, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Split_Wares.ResumeLayout(False)
        Me.Tab_Ware.ResumeLayout(False)
        Me.Page_WareInfo.ResumeLayout(False)
        Me.WaresInfo_Panel.ResumeLayout(False)
        Me.Page_WareUniverse.ResumeLayout(False)
        Me.Page_WareUniverse.PerformLayout()
        Me.Panel_UniverseWare.ResumeLayout(False)
        Me.Group_Ware.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel_MapWare.ResumeLayout(False)
        Me.Panel_ComplexSelector.ResumeLayout(False)
        Me.Panel_ComplexSelector.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Split_Complex.Panel1.ResumeLayout(False)
        Me.Split_Complex.Panel2.ResumeLayout(False)
        CType(Me.Split_Complex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Split_Complex.ResumeLayout(False)
        Me.Complex_Tree_Panel.ResumeLayout(False)
        Me.Complex_Panel.ResumeLayout(False)
        Me.Complex_Panel.PerformLayout()
        Me.TabComplex.ResumeLayout(False)
        Me.Page_Balance.ResumeLayout(False)
        Me.Complex_Balance_Panel.ResumeLayout(False)
        Me.Page_Universe.ResumeLayout(False)
        Me.Universe_Map_Panel.ResumeLayout(False)
        Me.GroupSearchSpecialists.ResumeLayout(False)
        Me.Panel_Universe.ResumeLayout(False)
        Me.Panel_Universe.PerformLayout()
        Me.Panel_Map.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
