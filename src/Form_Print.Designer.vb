<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Print
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel_Buttons = New System.Windows.Forms.Panel()
        Me.Button_Preview = New System.Windows.Forms.Button()
        Me.Button_Print = New System.Windows.Forms.Button()
        Me.Button_Cancel = New System.Windows.Forms.Button()
        Me.Tab_Print = New System.Windows.Forms.TabControl()
        Me.Page_Complex = New System.Windows.Forms.TabPage()
        Me.Panel_Complex = New System.Windows.Forms.Panel()
        Me.Check_OnlyUsedStationItems = New System.Windows.Forms.CheckBox()
        Me.Check_StationTree = New System.Windows.Forms.CheckBox()
        Me.Check_OnlyUsedStation = New System.Windows.Forms.CheckBox()
        Me.Radio_Complex_Tree = New System.Windows.Forms.RadioButton()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Check_Complex_Resources = New System.Windows.Forms.CheckBox()
        Me.Check_Complex_Products = New System.Windows.Forms.CheckBox()
        Me.Check_Complex_Wares = New System.Windows.Forms.CheckBox()
        Me.Radio_Complex_Balance = New System.Windows.Forms.RadioButton()
        Me.Page_Station = New System.Windows.Forms.TabPage()
        Me.Radio_S_Table = New System.Windows.Forms.RadioButton()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Check_S_Cargo = New System.Windows.Forms.CheckBox()
        Me.Check_S_Upgrades = New System.Windows.Forms.CheckBox()
        Me.Check_S_BuildResources = New System.Windows.Forms.CheckBox()
        Me.Check_S_ForNewOnly = New System.Windows.Forms.CheckBox()
        Me.Radio_S_Building = New System.Windows.Forms.RadioButton()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.Check_S_Others = New System.Windows.Forms.CheckBox()
        Me.Check_S_Storage = New System.Windows.Forms.CheckBox()
        Me.Check_S_Fabrics = New System.Windows.Forms.CheckBox()
        Me.Check_S_Components = New System.Windows.Forms.CheckBox()
        Me.Check_S_OnlyUsed = New System.Windows.Forms.CheckBox()
        Me.Radio_S_Tree = New System.Windows.Forms.RadioButton()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Check_S_Storages = New System.Windows.Forms.CheckBox()
        Me.Check_S_Resources = New System.Windows.Forms.CheckBox()
        Me.Check_S_Products = New System.Windows.Forms.CheckBox()
        Me.Check_S_Wares = New System.Windows.Forms.CheckBox()
        Me.Radio_S_Production = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Check_ColorPrint = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Combo_PageSize = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Check_Landscape = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Combo_Printers = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label_Printer_Status = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel_Buttons.SuspendLayout()
        Me.Tab_Print.SuspendLayout()
        Me.Page_Complex.SuspendLayout()
        Me.Panel_Complex.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Page_Station.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_Buttons
        '
        Me.Panel_Buttons.Controls.Add(Me.Button_Preview)
        Me.Panel_Buttons.Controls.Add(Me.Button_Print)
        Me.Panel_Buttons.Controls.Add(Me.Button_Cancel)
        Me.Panel_Buttons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_Buttons.Location = New System.Drawing.Point(10, 399)
        Me.Panel_Buttons.Name = "Panel_Buttons"
        Me.Panel_Buttons.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Panel_Buttons.Size = New System.Drawing.Size(524, 36)
        Me.Panel_Buttons.TabIndex = 0
        '
        'Button_Preview
        '
        Me.Button_Preview.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_Preview.Location = New System.Drawing.Point(0, 10)
        Me.Button_Preview.Name = "Button_Preview"
        Me.Button_Preview.Size = New System.Drawing.Size(180, 26)
        Me.Button_Preview.TabIndex = 2
        Me.Button_Preview.Text = "[3,48]"
        Me.Button_Preview.UseVisualStyleBackColor = True
        '
        'Button_Print
        '
        Me.Button_Print.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Print.Location = New System.Drawing.Point(324, 10)
        Me.Button_Print.Name = "Button_Print"
        Me.Button_Print.Size = New System.Drawing.Size(100, 26)
        Me.Button_Print.TabIndex = 1
        Me.Button_Print.Text = "[3,47]"
        Me.Button_Print.UseVisualStyleBackColor = True
        '
        'Button_Cancel
        '
        Me.Button_Cancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Cancel.Location = New System.Drawing.Point(424, 10)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(100, 26)
        Me.Button_Cancel.TabIndex = 0
        Me.Button_Cancel.Text = "[3,41]"
        Me.Button_Cancel.UseVisualStyleBackColor = True
        '
        'Tab_Print
        '
        Me.Tab_Print.Controls.Add(Me.Page_Complex)
        Me.Tab_Print.Controls.Add(Me.Page_Station)
        Me.Tab_Print.Dock = System.Windows.Forms.DockStyle.Top
        Me.Tab_Print.Location = New System.Drawing.Point(10, 119)
        Me.Tab_Print.Name = "Tab_Print"
        Me.Tab_Print.SelectedIndex = 0
        Me.Tab_Print.Size = New System.Drawing.Size(524, 284)
        Me.Tab_Print.TabIndex = 1
        '
        'Page_Complex
        '
        Me.Page_Complex.Controls.Add(Me.Panel_Complex)
        Me.Page_Complex.Controls.Add(Me.Radio_Complex_Tree)
        Me.Page_Complex.Controls.Add(Me.Panel5)
        Me.Page_Complex.Controls.Add(Me.Radio_Complex_Balance)
        Me.Page_Complex.Location = New System.Drawing.Point(4, 22)
        Me.Page_Complex.Name = "Page_Complex"
        Me.Page_Complex.Padding = New System.Windows.Forms.Padding(10)
        Me.Page_Complex.Size = New System.Drawing.Size(516, 258)
        Me.Page_Complex.TabIndex = 0
        Me.Page_Complex.Text = "[2,10]"
        Me.Page_Complex.ToolTipText = "test"
        Me.Page_Complex.UseVisualStyleBackColor = True
        '
        'Panel_Complex
        '
        Me.Panel_Complex.AutoSize = True
        Me.Panel_Complex.Controls.Add(Me.Check_OnlyUsedStationItems)
        Me.Panel_Complex.Controls.Add(Me.Check_StationTree)
        Me.Panel_Complex.Controls.Add(Me.Check_OnlyUsedStation)
        Me.Panel_Complex.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Complex.Location = New System.Drawing.Point(10, 80)
        Me.Panel_Complex.Name = "Panel_Complex"
        Me.Panel_Complex.Padding = New System.Windows.Forms.Padding(20, 5, 0, 0)
        Me.Panel_Complex.Size = New System.Drawing.Size(496, 71)
        Me.Panel_Complex.TabIndex = 1
        '
        'Check_OnlyUsedStationItems
        '
        Me.Check_OnlyUsedStationItems.AutoSize = True
        Me.Check_OnlyUsedStationItems.Dock = System.Windows.Forms.DockStyle.Top
        Me.Check_OnlyUsedStationItems.Location = New System.Drawing.Point(20, 49)
        Me.Check_OnlyUsedStationItems.Name = "Check_OnlyUsedStationItems"
        Me.Check_OnlyUsedStationItems.Padding = New System.Windows.Forms.Padding(20, 0, 0, 5)
        Me.Check_OnlyUsedStationItems.Size = New System.Drawing.Size(476, 22)
        Me.Check_OnlyUsedStationItems.TabIndex = 2
        Me.Check_OnlyUsedStationItems.Text = "[8,17]"
        Me.Check_OnlyUsedStationItems.UseVisualStyleBackColor = True
        '
        'Check_StationTree
        '
        Me.Check_StationTree.AutoSize = True
        Me.Check_StationTree.Dock = System.Windows.Forms.DockStyle.Top
        Me.Check_StationTree.Location = New System.Drawing.Point(20, 27)
        Me.Check_StationTree.Name = "Check_StationTree"
        Me.Check_StationTree.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.Check_StationTree.Size = New System.Drawing.Size(476, 22)
        Me.Check_StationTree.TabIndex = 3
        Me.Check_StationTree.Text = "[2,18]:"
        Me.Check_StationTree.UseVisualStyleBackColor = True
        '
        'Check_OnlyUsedStation
        '
        Me.Check_OnlyUsedStation.AutoSize = True
        Me.Check_OnlyUsedStation.Dock = System.Windows.Forms.DockStyle.Top
        Me.Check_OnlyUsedStation.Location = New System.Drawing.Point(20, 5)
        Me.Check_OnlyUsedStation.Name = "Check_OnlyUsedStation"
        Me.Check_OnlyUsedStation.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.Check_OnlyUsedStation.Size = New System.Drawing.Size(476, 22)
        Me.Check_OnlyUsedStation.TabIndex = 1
        Me.Check_OnlyUsedStation.Text = "[8,16]"
        Me.Check_OnlyUsedStation.UseVisualStyleBackColor = True
        '
        'Radio_Complex_Tree
        '
        Me.Radio_Complex_Tree.AutoSize = True
        Me.Radio_Complex_Tree.Dock = System.Windows.Forms.DockStyle.Top
        Me.Radio_Complex_Tree.Location = New System.Drawing.Point(10, 53)
        Me.Radio_Complex_Tree.Name = "Radio_Complex_Tree"
        Me.Radio_Complex_Tree.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Radio_Complex_Tree.Size = New System.Drawing.Size(496, 27)
        Me.Radio_Complex_Tree.TabIndex = 0
        Me.Radio_Complex_Tree.Text = "[2,17]:"
        Me.Radio_Complex_Tree.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Check_Complex_Resources)
        Me.Panel5.Controls.Add(Me.Check_Complex_Products)
        Me.Panel5.Controls.Add(Me.Check_Complex_Wares)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(10, 27)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Padding = New System.Windows.Forms.Padding(20, 5, 0, 0)
        Me.Panel5.Size = New System.Drawing.Size(496, 26)
        Me.Panel5.TabIndex = 3
        '
        'Check_Complex_Resources
        '
        Me.Check_Complex_Resources.AutoSize = True
        Me.Check_Complex_Resources.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_Complex_Resources.Location = New System.Drawing.Point(166, 5)
        Me.Check_Complex_Resources.Name = "Check_Complex_Resources"
        Me.Check_Complex_Resources.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.Check_Complex_Resources.Size = New System.Drawing.Size(73, 21)
        Me.Check_Complex_Resources.TabIndex = 3
        Me.Check_Complex_Resources.Text = "[7,19]"
        Me.Check_Complex_Resources.UseVisualStyleBackColor = True
        '
        'Check_Complex_Products
        '
        Me.Check_Complex_Products.AutoSize = True
        Me.Check_Complex_Products.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_Complex_Products.Location = New System.Drawing.Point(93, 5)
        Me.Check_Complex_Products.Name = "Check_Complex_Products"
        Me.Check_Complex_Products.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.Check_Complex_Products.Size = New System.Drawing.Size(73, 21)
        Me.Check_Complex_Products.TabIndex = 2
        Me.Check_Complex_Products.Text = "[7,18]"
        Me.Check_Complex_Products.UseVisualStyleBackColor = True
        '
        'Check_Complex_Wares
        '
        Me.Check_Complex_Wares.AutoSize = True
        Me.Check_Complex_Wares.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_Complex_Wares.Location = New System.Drawing.Point(20, 5)
        Me.Check_Complex_Wares.Name = "Check_Complex_Wares"
        Me.Check_Complex_Wares.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.Check_Complex_Wares.Size = New System.Drawing.Size(73, 21)
        Me.Check_Complex_Wares.TabIndex = 4
        Me.Check_Complex_Wares.Text = "[2,13]"
        Me.Check_Complex_Wares.UseVisualStyleBackColor = True
        '
        'Radio_Complex_Balance
        '
        Me.Radio_Complex_Balance.AutoSize = True
        Me.Radio_Complex_Balance.Checked = True
        Me.Radio_Complex_Balance.Dock = System.Windows.Forms.DockStyle.Top
        Me.Radio_Complex_Balance.Location = New System.Drawing.Point(10, 10)
        Me.Radio_Complex_Balance.Name = "Radio_Complex_Balance"
        Me.Radio_Complex_Balance.Size = New System.Drawing.Size(496, 17)
        Me.Radio_Complex_Balance.TabIndex = 2
        Me.Radio_Complex_Balance.TabStop = True
        Me.Radio_Complex_Balance.Text = "[2,14]:"
        Me.Radio_Complex_Balance.UseVisualStyleBackColor = True
        '
        'Page_Station
        '
        Me.Page_Station.Controls.Add(Me.Radio_S_Table)
        Me.Page_Station.Controls.Add(Me.Panel8)
        Me.Page_Station.Controls.Add(Me.Radio_S_Building)
        Me.Page_Station.Controls.Add(Me.Panel6)
        Me.Page_Station.Controls.Add(Me.Radio_S_Tree)
        Me.Page_Station.Controls.Add(Me.Panel7)
        Me.Page_Station.Controls.Add(Me.Radio_S_Production)
        Me.Page_Station.Location = New System.Drawing.Point(4, 22)
        Me.Page_Station.Name = "Page_Station"
        Me.Page_Station.Padding = New System.Windows.Forms.Padding(10)
        Me.Page_Station.Size = New System.Drawing.Size(516, 258)
        Me.Page_Station.TabIndex = 1
        Me.Page_Station.Text = "[2,12]"
        Me.Page_Station.UseVisualStyleBackColor = True
        '
        'Radio_S_Table
        '
        Me.Radio_S_Table.AutoSize = True
        Me.Radio_S_Table.Dock = System.Windows.Forms.DockStyle.Top
        Me.Radio_S_Table.Location = New System.Drawing.Point(10, 221)
        Me.Radio_S_Table.Name = "Radio_S_Table"
        Me.Radio_S_Table.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Radio_S_Table.Size = New System.Drawing.Size(496, 27)
        Me.Radio_S_Table.TabIndex = 10
        Me.Radio_S_Table.Text = "[3,31]"
        Me.Radio_S_Table.UseVisualStyleBackColor = True
        '
        'Panel8
        '
        Me.Panel8.AutoSize = True
        Me.Panel8.Controls.Add(Me.Panel9)
        Me.Panel8.Controls.Add(Me.Check_S_ForNewOnly)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(10, 177)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Padding = New System.Windows.Forms.Padding(20, 5, 0, 0)
        Me.Panel8.Size = New System.Drawing.Size(496, 44)
        Me.Panel8.TabIndex = 9
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.Check_S_Cargo)
        Me.Panel9.Controls.Add(Me.Check_S_Upgrades)
        Me.Panel9.Controls.Add(Me.Check_S_BuildResources)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel9.Location = New System.Drawing.Point(20, 22)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(476, 22)
        Me.Panel9.TabIndex = 8
        '
        'Check_S_Cargo
        '
        Me.Check_S_Cargo.AutoSize = True
        Me.Check_S_Cargo.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_S_Cargo.Location = New System.Drawing.Point(146, 0)
        Me.Check_S_Cargo.Name = "Check_S_Cargo"
        Me.Check_S_Cargo.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.Check_S_Cargo.Size = New System.Drawing.Size(73, 22)
        Me.Check_S_Cargo.TabIndex = 4
        Me.Check_S_Cargo.Text = "[7,39]"
        Me.Check_S_Cargo.UseVisualStyleBackColor = True
        '
        'Check_S_Upgrades
        '
        Me.Check_S_Upgrades.AutoSize = True
        Me.Check_S_Upgrades.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_S_Upgrades.Location = New System.Drawing.Point(73, 0)
        Me.Check_S_Upgrades.Name = "Check_S_Upgrades"
        Me.Check_S_Upgrades.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.Check_S_Upgrades.Size = New System.Drawing.Size(73, 22)
        Me.Check_S_Upgrades.TabIndex = 3
        Me.Check_S_Upgrades.Text = "[7,38]"
        Me.Check_S_Upgrades.UseVisualStyleBackColor = True
        '
        'Check_S_BuildResources
        '
        Me.Check_S_BuildResources.AutoSize = True
        Me.Check_S_BuildResources.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_S_BuildResources.Location = New System.Drawing.Point(0, 0)
        Me.Check_S_BuildResources.Name = "Check_S_BuildResources"
        Me.Check_S_BuildResources.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.Check_S_BuildResources.Size = New System.Drawing.Size(73, 22)
        Me.Check_S_BuildResources.TabIndex = 2
        Me.Check_S_BuildResources.Text = "[7,37]"
        Me.Check_S_BuildResources.UseVisualStyleBackColor = True
        '
        'Check_S_ForNewOnly
        '
        Me.Check_S_ForNewOnly.AutoSize = True
        Me.Check_S_ForNewOnly.Dock = System.Windows.Forms.DockStyle.Top
        Me.Check_S_ForNewOnly.Location = New System.Drawing.Point(20, 5)
        Me.Check_S_ForNewOnly.Name = "Check_S_ForNewOnly"
        Me.Check_S_ForNewOnly.Size = New System.Drawing.Size(476, 17)
        Me.Check_S_ForNewOnly.TabIndex = 1
        Me.Check_S_ForNewOnly.Text = "[2,26]"
        Me.Check_S_ForNewOnly.UseVisualStyleBackColor = True
        '
        'Radio_S_Building
        '
        Me.Radio_S_Building.AutoSize = True
        Me.Radio_S_Building.Dock = System.Windows.Forms.DockStyle.Top
        Me.Radio_S_Building.Location = New System.Drawing.Point(10, 150)
        Me.Radio_S_Building.Name = "Radio_S_Building"
        Me.Radio_S_Building.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Radio_S_Building.Size = New System.Drawing.Size(496, 27)
        Me.Radio_S_Building.TabIndex = 8
        Me.Radio_S_Building.Text = "[2,20]:"
        Me.Radio_S_Building.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.AutoSize = True
        Me.Panel6.Controls.Add(Me.Panel10)
        Me.Panel6.Controls.Add(Me.Check_S_Components)
        Me.Panel6.Controls.Add(Me.Check_S_OnlyUsed)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(10, 80)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Padding = New System.Windows.Forms.Padding(20, 5, 0, 0)
        Me.Panel6.Size = New System.Drawing.Size(496, 70)
        Me.Panel6.TabIndex = 5
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.Check_S_Others)
        Me.Panel10.Controls.Add(Me.Check_S_Storage)
        Me.Panel10.Controls.Add(Me.Check_S_Fabrics)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10.Location = New System.Drawing.Point(20, 44)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.Panel10.Size = New System.Drawing.Size(476, 26)
        Me.Panel10.TabIndex = 8
        '
        'Check_S_Others
        '
        Me.Check_S_Others.AutoSize = True
        Me.Check_S_Others.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_S_Others.Location = New System.Drawing.Point(166, 0)
        Me.Check_S_Others.Name = "Check_S_Others"
        Me.Check_S_Others.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.Check_S_Others.Size = New System.Drawing.Size(73, 26)
        Me.Check_S_Others.TabIndex = 4
        Me.Check_S_Others.Text = "[8,20]"
        Me.Check_S_Others.UseVisualStyleBackColor = True
        '
        'Check_S_Storage
        '
        Me.Check_S_Storage.AutoSize = True
        Me.Check_S_Storage.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_S_Storage.Location = New System.Drawing.Point(93, 0)
        Me.Check_S_Storage.Name = "Check_S_Storage"
        Me.Check_S_Storage.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.Check_S_Storage.Size = New System.Drawing.Size(73, 26)
        Me.Check_S_Storage.TabIndex = 3
        Me.Check_S_Storage.Text = "[7,40]"
        Me.Check_S_Storage.UseVisualStyleBackColor = True
        '
        'Check_S_Fabrics
        '
        Me.Check_S_Fabrics.AutoSize = True
        Me.Check_S_Fabrics.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_S_Fabrics.Location = New System.Drawing.Point(20, 0)
        Me.Check_S_Fabrics.Name = "Check_S_Fabrics"
        Me.Check_S_Fabrics.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.Check_S_Fabrics.Size = New System.Drawing.Size(73, 26)
        Me.Check_S_Fabrics.TabIndex = 2
        Me.Check_S_Fabrics.Text = "[8,19]"
        Me.Check_S_Fabrics.UseVisualStyleBackColor = True
        '
        'Check_S_Components
        '
        Me.Check_S_Components.AutoSize = True
        Me.Check_S_Components.Dock = System.Windows.Forms.DockStyle.Top
        Me.Check_S_Components.Location = New System.Drawing.Point(20, 27)
        Me.Check_S_Components.Name = "Check_S_Components"
        Me.Check_S_Components.Size = New System.Drawing.Size(476, 17)
        Me.Check_S_Components.TabIndex = 3
        Me.Check_S_Components.Text = "[8,18]:"
        Me.Check_S_Components.UseVisualStyleBackColor = True
        '
        'Check_S_OnlyUsed
        '
        Me.Check_S_OnlyUsed.AutoSize = True
        Me.Check_S_OnlyUsed.Dock = System.Windows.Forms.DockStyle.Top
        Me.Check_S_OnlyUsed.Location = New System.Drawing.Point(20, 5)
        Me.Check_S_OnlyUsed.Name = "Check_S_OnlyUsed"
        Me.Check_S_OnlyUsed.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.Check_S_OnlyUsed.Size = New System.Drawing.Size(476, 22)
        Me.Check_S_OnlyUsed.TabIndex = 1
        Me.Check_S_OnlyUsed.Text = "[8,17]"
        Me.Check_S_OnlyUsed.UseVisualStyleBackColor = True
        '
        'Radio_S_Tree
        '
        Me.Radio_S_Tree.AutoSize = True
        Me.Radio_S_Tree.Dock = System.Windows.Forms.DockStyle.Top
        Me.Radio_S_Tree.Location = New System.Drawing.Point(10, 53)
        Me.Radio_S_Tree.Name = "Radio_S_Tree"
        Me.Radio_S_Tree.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Radio_S_Tree.Size = New System.Drawing.Size(496, 27)
        Me.Radio_S_Tree.TabIndex = 4
        Me.Radio_S_Tree.Text = "[2,18]:"
        Me.Radio_S_Tree.UseVisualStyleBackColor = True
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Check_S_Storages)
        Me.Panel7.Controls.Add(Me.Check_S_Resources)
        Me.Panel7.Controls.Add(Me.Check_S_Products)
        Me.Panel7.Controls.Add(Me.Check_S_Wares)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(10, 27)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Padding = New System.Windows.Forms.Padding(20, 5, 0, 0)
        Me.Panel7.Size = New System.Drawing.Size(496, 26)
        Me.Panel7.TabIndex = 7
        '
        'Check_S_Storages
        '
        Me.Check_S_Storages.AutoSize = True
        Me.Check_S_Storages.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_S_Storages.Location = New System.Drawing.Point(239, 5)
        Me.Check_S_Storages.Name = "Check_S_Storages"
        Me.Check_S_Storages.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.Check_S_Storages.Size = New System.Drawing.Size(73, 21)
        Me.Check_S_Storages.TabIndex = 4
        Me.Check_S_Storages.Text = "[7,40]"
        Me.Check_S_Storages.UseVisualStyleBackColor = True
        '
        'Check_S_Resources
        '
        Me.Check_S_Resources.AutoSize = True
        Me.Check_S_Resources.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_S_Resources.Location = New System.Drawing.Point(166, 5)
        Me.Check_S_Resources.Name = "Check_S_Resources"
        Me.Check_S_Resources.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.Check_S_Resources.Size = New System.Drawing.Size(73, 21)
        Me.Check_S_Resources.TabIndex = 3
        Me.Check_S_Resources.Text = "[7,19]"
        Me.Check_S_Resources.UseVisualStyleBackColor = True
        '
        'Check_S_Products
        '
        Me.Check_S_Products.AutoSize = True
        Me.Check_S_Products.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_S_Products.Location = New System.Drawing.Point(93, 5)
        Me.Check_S_Products.Name = "Check_S_Products"
        Me.Check_S_Products.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.Check_S_Products.Size = New System.Drawing.Size(73, 21)
        Me.Check_S_Products.TabIndex = 2
        Me.Check_S_Products.Text = "[7,18]"
        Me.Check_S_Products.UseVisualStyleBackColor = True
        '
        'Check_S_Wares
        '
        Me.Check_S_Wares.AutoSize = True
        Me.Check_S_Wares.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_S_Wares.Location = New System.Drawing.Point(20, 5)
        Me.Check_S_Wares.Name = "Check_S_Wares"
        Me.Check_S_Wares.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.Check_S_Wares.Size = New System.Drawing.Size(73, 21)
        Me.Check_S_Wares.TabIndex = 5
        Me.Check_S_Wares.Text = "[7,11]"
        Me.Check_S_Wares.UseVisualStyleBackColor = True
        '
        'Radio_S_Production
        '
        Me.Radio_S_Production.AutoSize = True
        Me.Radio_S_Production.Checked = True
        Me.Radio_S_Production.Dock = System.Windows.Forms.DockStyle.Top
        Me.Radio_S_Production.Location = New System.Drawing.Point(10, 10)
        Me.Radio_S_Production.Name = "Radio_S_Production"
        Me.Radio_S_Production.Size = New System.Drawing.Size(496, 17)
        Me.Radio_S_Production.TabIndex = 6
        Me.Radio_S_Production.TabStop = True
        Me.Radio_S_Production.Text = "[2,19]:"
        Me.Radio_S_Production.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.AutoSize = True
        Me.GroupBox1.Controls.Add(Me.Panel4)
        Me.GroupBox1.Controls.Add(Me.Panel2)
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(10, 3, 10, 10)
        Me.GroupBox1.Size = New System.Drawing.Size(524, 99)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "[8,10]"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Check_ColorPrint)
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(10, 63)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Panel4.Size = New System.Drawing.Size(504, 26)
        Me.Panel4.TabIndex = 3
        '
        'Check_ColorPrint
        '
        Me.Check_ColorPrint.AutoSize = True
        Me.Check_ColorPrint.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_ColorPrint.Location = New System.Drawing.Point(80, 5)
        Me.Check_ColorPrint.Name = "Check_ColorPrint"
        Me.Check_ColorPrint.Padding = New System.Windows.Forms.Padding(0, 2, 20, 0)
        Me.Check_ColorPrint.Size = New System.Drawing.Size(73, 21)
        Me.Check_ColorPrint.TabIndex = 8
        Me.Check_ColorPrint.Text = "[8,15]"
        Me.Check_ColorPrint.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label3.Location = New System.Drawing.Point(0, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 21)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "[8,13]:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Combo_PageSize)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.Check_Landscape)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(10, 37)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Panel2.Size = New System.Drawing.Size(504, 26)
        Me.Panel2.TabIndex = 2
        '
        'Combo_PageSize
        '
        Me.Combo_PageSize.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Combo_PageSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_PageSize.FormattingEnabled = True
        Me.Combo_PageSize.Location = New System.Drawing.Point(80, 5)
        Me.Combo_PageSize.Name = "Combo_PageSize"
        Me.Combo_PageSize.Size = New System.Drawing.Size(304, 21)
        Me.Combo_PageSize.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.Location = New System.Drawing.Point(0, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 21)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "[8,12]:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Check_Landscape
        '
        Me.Check_Landscape.Dock = System.Windows.Forms.DockStyle.Right
        Me.Check_Landscape.Location = New System.Drawing.Point(384, 5)
        Me.Check_Landscape.Name = "Check_Landscape"
        Me.Check_Landscape.Padding = New System.Windows.Forms.Padding(10, 2, 0, 0)
        Me.Check_Landscape.Size = New System.Drawing.Size(120, 21)
        Me.Check_Landscape.TabIndex = 6
        Me.Check_Landscape.Text = "[8,14]"
        Me.Check_Landscape.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Combo_Printers)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Label_Printer_Status)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(10, 16)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(504, 21)
        Me.Panel1.TabIndex = 1
        '
        'Combo_Printers
        '
        Me.Combo_Printers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Combo_Printers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Printers.FormattingEnabled = True
        Me.Combo_Printers.Location = New System.Drawing.Point(80, 0)
        Me.Combo_Printers.Name = "Combo_Printers"
        Me.Combo_Printers.Size = New System.Drawing.Size(304, 21)
        Me.Combo_Printers.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 21)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "[8,11]:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_Printer_Status
        '
        Me.Label_Printer_Status.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label_Printer_Status.Location = New System.Drawing.Point(384, 0)
        Me.Label_Printer_Status.Name = "Label_Printer_Status"
        Me.Label_Printer_Status.Padding = New System.Windows.Forms.Padding(10, 4, 0, 0)
        Me.Label_Printer_Status.Size = New System.Drawing.Size(120, 21)
        Me.Label_Printer_Status.TabIndex = 6
        Me.Label_Printer_Status.Text = "Label_Printer_Status"
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(10, 109)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(524, 10)
        Me.Panel3.TabIndex = 2
        '
        'Form_Print
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(544, 445)
        Me.Controls.Add(Me.Tab_Print)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel_Buttons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Print"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "[3,16]"
        Me.Panel_Buttons.ResumeLayout(False)
        Me.Tab_Print.ResumeLayout(False)
        Me.Page_Complex.ResumeLayout(False)
        Me.Page_Complex.PerformLayout()
        Me.Panel_Complex.ResumeLayout(False)
        Me.Panel_Complex.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Page_Station.ResumeLayout(False)
        Me.Page_Station.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel_Buttons As System.Windows.Forms.Panel
    Friend WithEvents Tab_Print As System.Windows.Forms.TabControl
    Friend WithEvents Page_Complex As System.Windows.Forms.TabPage
    Friend WithEvents Button_Print As System.Windows.Forms.Button
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Combo_Printers As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label_Printer_Status As System.Windows.Forms.Label
    Friend WithEvents Combo_PageSize As System.Windows.Forms.ComboBox
    Friend WithEvents Check_Landscape As System.Windows.Forms.CheckBox
    Friend WithEvents Radio_Complex_Tree As System.Windows.Forms.RadioButton
    Friend WithEvents Radio_Complex_Balance As System.Windows.Forms.RadioButton
    Friend WithEvents Check_OnlyUsedStation As System.Windows.Forms.CheckBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Check_Complex_Resources As System.Windows.Forms.CheckBox
    Friend WithEvents Check_Complex_Products As System.Windows.Forms.CheckBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Check_ColorPrint As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel_Complex As System.Windows.Forms.Panel
    Friend WithEvents Check_OnlyUsedStationItems As System.Windows.Forms.CheckBox
    Friend WithEvents Check_StationTree As System.Windows.Forms.CheckBox
    Friend WithEvents Button_Preview As System.Windows.Forms.Button
    Friend WithEvents Page_Station As System.Windows.Forms.TabPage
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Check_S_Components As System.Windows.Forms.CheckBox
    Friend WithEvents Check_S_OnlyUsed As System.Windows.Forms.CheckBox
    Friend WithEvents Radio_S_Tree As System.Windows.Forms.RadioButton
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Check_S_Resources As System.Windows.Forms.CheckBox
    Friend WithEvents Check_S_Products As System.Windows.Forms.CheckBox
    Friend WithEvents Radio_S_Production As System.Windows.Forms.RadioButton
    Friend WithEvents Check_S_Storages As System.Windows.Forms.CheckBox
    Friend WithEvents Radio_S_Building As System.Windows.Forms.RadioButton
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Check_S_ForNewOnly As System.Windows.Forms.CheckBox
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Check_S_Cargo As System.Windows.Forms.CheckBox
    Friend WithEvents Check_S_Upgrades As System.Windows.Forms.CheckBox
    Friend WithEvents Check_S_BuildResources As System.Windows.Forms.CheckBox
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Check_S_Others As System.Windows.Forms.CheckBox
    Friend WithEvents Check_S_Storage As System.Windows.Forms.CheckBox
    Friend WithEvents Check_S_Fabrics As System.Windows.Forms.CheckBox
    Friend WithEvents Radio_S_Table As System.Windows.Forms.RadioButton
    Friend WithEvents Check_Complex_Wares As System.Windows.Forms.CheckBox
    Friend WithEvents Check_S_Wares As System.Windows.Forms.CheckBox
End Class
