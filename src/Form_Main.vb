' Declares the main window's shared state and its designer-created controls. Selected station,
' complex and universe objects are held in WithEvents fields so that handlers declared with
' Handles follow whichever object is currently assigned. Two parallel sets of map state are kept,
' one for the ware map and one for the universe map. Each set has a view level, a vertical axis, a
' zoom factor, an object collection, the selected cluster/sector/zone keys, an off-screen drawing
' buffer and mouse drag offsets. The constructor builds the controls.
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form_Main
    Inherits System.Windows.Forms.Form

    Private VersionTag As String = "." & CStr(My.Application.Info.Version.MajorRevision) & "." & CStr(My.Application.Info.Version.Build)
    ''' <summary>
    ''' Starts False for every new form instance.
    ''' </summary>
    Private Initialized As Boolean = False
    ''' <summary>
    ''' Being WithEvents, assigning a different object here moves any Handles-bound handlers to the
    ''' new object; assigning Nothing detaches them.
    ''' </summary>
    Public WithEvents SelectedStation As user_station
    Public WithEvents SelectedComplex As user_complex = Nothing
    Public WithEvents SelectedUniverse As user_universe = Nothing
    Private SelectedWare As xr_ware = Nothing

    Private Button_Accept_Station As user_station = Nothing
    Public StationClipboard As user_station = Nothing

    '==========================================================================================

    Public Enum VerticalAxis
        ''' <summary>
        ''' Three of the four names share value 0, so Z and XZ compare equal to Axis_Z and match a
        ''' Case Axis_Z. Converting 0 back to a name may yield any one of them.
        ''' </summary>
        Axis_Z = 0
        Axis_Y = 1
        Z = Axis_Z
        XZ = Axis_Z
    End Enum
    Public Enum Map_Views
        ''' <summary>
        ''' Ordered from widest to narrowest view; values run 0 to 3 in declaration order.
        ''' </summary>
        Galaxy
        Cluster
        Sector
        Zone
    End Enum
    Public Structure Map_Selected_View
        ''' <summary>
        ''' Assigning Nothing to a variable of this structure leaves all three keys Nothing rather
        ''' than empty strings.
        ''' </summary>
        Public ClusterKey As String
        Public SectorKey As String
        Public ZoneKey As String
    End Structure
    Public Structure STRUCT_Mouse_MapDx
        ''' <summary>
        ''' Every field is an Integer that defaults to 0.
        ''' </summary>
        Public X, Y, DX, DY, PX, PY As Integer
    End Structure

    'Ware Universe Map VARiables
    Private WareMap_VerticalAxis As VerticalAxis = VerticalAxis.Axis_Z
    ''' <summary>
    ''' Both maps open at Galaxy level with a zoom of 1.7.
    ''' </summary>
    Private WareMap_View As Map_Views = Map_Views.Galaxy
    Private WareMap_UserScale As Single = 1.7F
    ''' <summary>
    ''' This is a Visual Basic Collection with 1-based indexing. It is Nothing until created, so Add
    ''' or For Each on it fails until then.
    ''' </summary>
    Private WareMap_Objects As Collection = Nothing
    Public WareMap_Currents As Map_Selected_View = Nothing
    ''' <summary>
    ''' A BufferedGraphics buffer drawn from this context is sized for the surface it was allocated
    ''' against. It has to be allocated again after that surface changes size.
    ''' </summary>
    Private UniverseWareContext As BufferedGraphicsContext
    Private UniverseWareBuffer As BufferedGraphics
    ''' <summary>
    ''' Only X and Y are set explicitly; DX, DY, PX and PY start at 0 by default anyway.
    ''' </summary>
    Private WareMap_MouseDx As STRUCT_Mouse_MapDx = New STRUCT_Mouse_MapDx With {.X = 0, .Y = 0}

    'Universe Map VARiables
    Private Map_VerticalAxis As VerticalAxis = VerticalAxis.Axis_Z
    Private Map_View As Map_Views = Map_Views.Galaxy
    Private Map_UserScale As Single = 1.7F
    Private Map_Objects As Collection = Nothing
    Public Map_Currents As Map_Selected_View = Nothing
    Private UniverseContext As BufferedGraphicsContext
    Private UniverseBuffer As BufferedGraphics
    Private Map_MouseDx As STRUCT_Mouse_MapDx = New STRUCT_Mouse_MapDx With {.X = 0, .Y = 0}

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Private memoryImage As Bitmap
    ''' <summary>
    ''' Declared WithEvents and created here, so PrintDocument events can be bound with Handles
    ''' clauses without creating the object in code.
    ''' </summary>
    Public WithEvents printDoc As New PrintDocument  'New object for print operations
    Public PrintSettings As New print_setting 'New object with print info

    '==========================================================================================

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Panel_Caption As System.Windows.Forms.Panel
    Friend WithEvents Panel_Tab As System.Windows.Forms.Panel
    Friend WithEvents TabMain As System.Windows.Forms.TabControl
    Friend WithEvents TabPage_Station As System.Windows.Forms.TabPage
    Friend WithEvents TabPage_Wares As System.Windows.Forms.TabPage
    Friend WithEvents Split_Stages As System.Windows.Forms.SplitContainer
    Friend WithEvents StationTree_Panel As System.Windows.Forms.Panel
    Friend WithEvents TabPage_Complex As System.Windows.Forms.TabPage
    Friend WithEvents Panel_Bar As System.Windows.Forms.Panel
    Friend WithEvents ComboBox_Station As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Builders As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabStaion As System.Windows.Forms.TabControl
    Friend WithEvents Page_Production As System.Windows.Forms.TabPage
    Friend WithEvents Page_Build As System.Windows.Forms.TabPage
    Friend WithEvents InfoPanel_Build As System.Windows.Forms.Panel
    Friend WithEvents Split_Wares As System.Windows.Forms.SplitContainer
    Friend WithEvents WaresInfo_Panel As System.Windows.Forms.Panel
    Friend WithEvents Label_StationTree As System.Windows.Forms.Label
    Friend WithEvents Label_WareList As System.Windows.Forms.Label
    Friend WithEvents Split_Complex As System.Windows.Forms.SplitContainer
    Friend WithEvents Complex_Tree_Panel As System.Windows.Forms.Panel
    Friend WithEvents Label_ComlexTree As System.Windows.Forms.Label
    Friend WithEvents Buttons_Panel As System.Windows.Forms.Panel
    Friend WithEvents Button_Accept As System.Windows.Forms.Button
    Friend WithEvents Complex_Balance_Panel As System.Windows.Forms.Panel
    Friend WithEvents Complex_Panel As System.Windows.Forms.Panel
    Friend WithEvents Button_Station_Delete As System.Windows.Forms.Button
    Friend WithEvents TabComplex As System.Windows.Forms.TabControl
    Friend WithEvents Page_Balance As System.Windows.Forms.TabPage
    Friend WithEvents Page_Universe As System.Windows.Forms.TabPage
    Friend WithEvents Universe_Map_Panel As System.Windows.Forms.Panel
    Friend WithEvents Label_Map_Description As System.Windows.Forms.Label
    Friend WithEvents Panel_Map As System.Windows.Forms.Panel
    Friend WithEvents Label_Legend As System.Windows.Forms.Label
    Friend WithEvents Button_Map_Back As System.Windows.Forms.Button
    Friend WithEvents Panel_Universe As System.Windows.Forms.Panel
    Friend WithEvents Label_Map As System.Windows.Forms.Label
    Friend WithEvents Check_Building_ForNew As System.Windows.Forms.CheckBox
    Friend WithEvents Button_Station_New As System.Windows.Forms.Button
    Friend WithEvents Button_Station_Property As System.Windows.Forms.Button
    Friend WithEvents Label_Map_Resources As System.Windows.Forms.Label
    Friend WithEvents Button_PrintPreview As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents InfoPanel_Production As System.Windows.Forms.Panel
    ''' <summary>
    ''' Controls typed from the XRB namespace are the application's own page and tree controls,
    ''' created along with the standard ones.
    ''' </summary>
    Friend WithEvents LevelProduction As XRB.LevelProductionPage
    Friend WithEvents StationProduction As XRB.StationProductionPage
    Friend WithEvents LabelNoProduction As System.Windows.Forms.Label
    Friend WithEvents StationBuild As XRB.StationBuildPage
    Friend WithEvents LevelBuild As XRB.LevelBuildPage
    Friend WithEvents ComponentProduction As XRB.ComponentProductionPage
    Friend WithEvents ComplexBalance As XRB.ComplexBalancePage
    Friend WithEvents StationBalance As XRB.StationBalancePage
    Friend WithEvents WarePage As XRB.WarePage
    Friend WithEvents WaresList As XRB.WareList
    Friend WithEvents StationTree As XRB.StationTree
    Friend WithEvents LabelStationDescription As System.Windows.Forms.Label
    Friend WithEvents ComplexTree As XRB.ComplexTree
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Check_WareOffers As System.Windows.Forms.CheckBox
    Friend WithEvents Button_Settings As System.Windows.Forms.Button
    Friend WithEvents Button_OnFabrics As System.Windows.Forms.Button
    Friend WithEvents Check_AllFabrics As System.Windows.Forms.CheckBox
    Friend WithEvents Check_AllFabrics_Complex As System.Windows.Forms.CheckBox
    Friend WithEvents Check_AllFabrics_Station As System.Windows.Forms.CheckBox
    Friend WithEvents Combo_OfferFilter As System.Windows.Forms.ComboBox
    Friend WithEvents Button_Reputation As System.Windows.Forms.Button
    Friend WithEvents Check_WareReputation As System.Windows.Forms.CheckBox
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Check_Reputation As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' InitializeComponent creates every control field declared above. Until it runs they are
    ''' Nothing, so no code may touch the controls before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
