Option Strict Off
Option Explicit On
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
	
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Dim XpTaskBarBox As Syncfusion.Windows.Forms.Tools.XPTaskBarBox
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Doors"}, 3, System.Drawing.SystemColors.MenuText, System.Drawing.SystemColors.Control, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Inputs"}, 6, System.Drawing.SystemColors.MenuText, System.Drawing.SystemColors.Control, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Outputs"}, 5, System.Drawing.SystemColors.MenuText, System.Drawing.SystemColors.Control, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Cameras"}, 2, System.Drawing.SystemColors.MenuText, System.Drawing.SystemColors.Control, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
        Dim GridColumnDescriptor1 As Syncfusion.Windows.Forms.Grid.Grouping.GridColumnDescriptor = New Syncfusion.Windows.Forms.Grid.Grouping.GridColumnDescriptor
        Dim GridColumnDescriptor2 As Syncfusion.Windows.Forms.Grid.Grouping.GridColumnDescriptor = New Syncfusion.Windows.Forms.Grid.Grouping.GridColumnDescriptor
        Dim GridColumnDescriptor3 As Syncfusion.Windows.Forms.Grid.Grouping.GridColumnDescriptor = New Syncfusion.Windows.Forms.Grid.Grouping.GridColumnDescriptor
        Dim GridColumnDescriptor4 As Syncfusion.Windows.Forms.Grid.Grouping.GridColumnDescriptor = New Syncfusion.Windows.Forms.Grid.Grouping.GridColumnDescriptor
        Dim GridColumnDescriptor5 As Syncfusion.Windows.Forms.Grid.Grouping.GridColumnDescriptor = New Syncfusion.Windows.Forms.Grid.Grouping.GridColumnDescriptor
        Dim GridColumnDescriptor6 As Syncfusion.Windows.Forms.Grid.Grouping.GridColumnDescriptor = New Syncfusion.Windows.Forms.Grid.Grouping.GridColumnDescriptor
        Dim GridConditionalFormatDescriptor1 As Syncfusion.Windows.Forms.Grid.Grouping.GridConditionalFormatDescriptor = New Syncfusion.Windows.Forms.Grid.Grouping.GridConditionalFormatDescriptor
        Dim GridConditionalFormatDescriptor2 As Syncfusion.Windows.Forms.Grid.Grouping.GridConditionalFormatDescriptor = New Syncfusion.Windows.Forms.Grid.Grouping.GridConditionalFormatDescriptor
        Me.lstvLayers = New System.Windows.Forms.ListView
        Me.ilstLayers = New System.Windows.Forms.ImageList(Me.components)
        Me.diagram1 = New Syncfusion.Windows.Forms.Diagram.Controls.Diagram(Me.components)
        Me.document = New Syncfusion.Windows.Forms.Diagram.Model(Me.components)
        Me.splitContainerAdv1 = New Syncfusion.Windows.Forms.Tools.SplitContainerAdv
        Me.XpTaskBar1 = New Syncfusion.Windows.Forms.Tools.XPTaskBar
        Me.taskBarBoxSearch = New Syncfusion.Windows.Forms.Tools.XPTaskBarBox
        Me.GradientPanelSearch = New Syncfusion.Windows.Forms.Tools.GradientPanel
        Me.cboSearchName = New Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete
        Me.cboSearchType = New Syncfusion.Windows.Forms.Tools.ComboBoxAdv
        Me.lblSearchName = New System.Windows.Forms.Label
        Me.lblSearchType = New System.Windows.Forms.Label
        Me.btnSearch = New Syncfusion.Windows.Forms.ButtonAdv
        Me.gpnlOverview = New Syncfusion.Windows.Forms.Tools.GradientPanel
        Me.overviewControl1 = New Syncfusion.Windows.Forms.Diagram.Controls.OverviewControl(Me.components)
        Me.trackBarExZoom = New Syncfusion.Windows.Forms.Tools.TrackBarEx(25, 500)
        Me.gpnlLayers = New Syncfusion.Windows.Forms.Tools.GradientPanel
        Me.gbiMap = New Syncfusion.Windows.Forms.Tools.GroupBarItem
        Me.mainFrameBarManager1 = New Syncfusion.Windows.Forms.Tools.XPMenus.MainFrameBarManager(Me)
        Me.mapsBar = New Syncfusion.Windows.Forms.Tools.XPMenus.Bar(Me.mainFrameBarManager1, "Maps")
        Me.biRefresh = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.ilAm5 = New System.Windows.Forms.ImageList(Me.components)
        Me.sbiMap = New Syncfusion.Windows.Forms.Tools.XPMenus.StaticBarItem
        Me.biComboMaps = New Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
        Me.pbiView = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.biLayers = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biAlarmTable = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biPanAndZoom = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biConfirmAll = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.imglBarItems = New System.Windows.Forms.ImageList(Me.components)
        Me.biSelect = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biPan = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biZoom = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cboMagnification = New Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
        Me.biAutoSelectLastAlarm = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.sbiNumOfActiveAlarms = New Syncfusion.Windows.Forms.Tools.XPMenus.StaticBarItem
        Me.sbiNumOfAcknowledgedAlarms = New Syncfusion.Windows.Forms.Tools.XPMenus.StaticBarItem
        Me.sbiLastRefreshTime = New Syncfusion.Windows.Forms.Tools.XPMenus.StaticBarItem
        Me.txtBarItemLastRefreshTime = New Syncfusion.Windows.Forms.Tools.XPMenus.TextBoxBarItem
        Me.pbiActions = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.biAcknowledge = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biConfirm = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biReturnToNormalMode = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biInputDeactivation = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biReturnRelayToNormalMode = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biConstantOff = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biConstantOn = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biActivateRelayForXSeconds = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biOpenReaderProperties = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biOpenProperties = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biOpenRelayProperties = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biOpenControllerProperties = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biOpenCameraProperties = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biOpenNetworkProperties = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biDocumentExplorer = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.ComboBoxBarItem1 = New Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
        Me.biReadIOXML = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biAAXML = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biGet_aaXML = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biShowMsgs = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biShowIOXML = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.BarItem1 = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biSetRelayOn = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biSetRelayOff = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biOpen = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biClean = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biCommError = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.sbiSearch = New Syncfusion.Windows.Forms.Tools.XPMenus.StaticBarItem
        Me.biComboSearchValues = New Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
        Me.ComboBoxBarItem2 = New Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
        Me.StaticBarItem1 = New Syncfusion.Windows.Forms.Tools.XPMenus.StaticBarItem
        Me.splitContainerAdv2 = New Syncfusion.Windows.Forms.Tools.SplitContainerAdv
        Me.SplitContainerAdv3 = New Syncfusion.Windows.Forms.Tools.SplitContainerAdv
        Me.gridAlarms = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
        Me.GridContextMenuStrip = New Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
        Me.miGridAcknowledge = New System.Windows.Forms.ToolStripMenuItem
        Me.miGridConfirm = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.miGridReturnToNormalMode = New System.Windows.Forms.ToolStripMenuItem
        Me.miGridInputDeactivation = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.miGridOpenInputProperty = New System.Windows.Forms.ToolStripMenuItem
        Me.PaletteGroupBar1 = New Syncfusion.Windows.Forms.Diagram.Controls.PaletteGroupBar(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.glblInstruction = New Syncfusion.Windows.Forms.Tools.GradientLabel
        Me.rtxtInstruction = New System.Windows.Forms.RichTextBox
        Me.InputContextMenuStrip = New Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
        Me.miInputAcknowledge = New System.Windows.Forms.ToolStripMenuItem
        Me.miInputConfirm = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.miInputDeactivation = New System.Windows.Forms.ToolStripMenuItem
        Me.miInputReturnToNormalMode = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.miInputOpenProperties = New System.Windows.Forms.ToolStripMenuItem
        Me.ParentBarItem2 = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.TimerSpread = New System.Windows.Forms.Timer(Me.components)
        Me.OutputContextMenuStrip = New Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
        Me.miOutputActivateDuring = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.miOutputActivateContinuously = New System.Windows.Forms.ToolStripMenuItem
        Me.miOutputDeactivateContinuously = New System.Windows.Forms.ToolStripMenuItem
        Me.miOutputReturnToNormalMode = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.miOutputOpenProperties = New System.Windows.Forms.ToolStripMenuItem
        Me.ControllerContextMenuStrip = New Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
        Me.miControllerOpenProperties = New System.Windows.Forms.ToolStripMenuItem
        Me.DoorContextMenuStrip = New Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
        Me.miDoorAcknowledge = New System.Windows.Forms.ToolStripMenuItem
        Me.miDoorConfirm = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.miDoorInputDeactivation = New System.Windows.Forms.ToolStripMenuItem
        Me.miDoorReturnInputToNormalMode = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.miDoorActivateOutputDuring = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.miDoorActivateOutputContinuously = New System.Windows.Forms.ToolStripMenuItem
        Me.miDoorDeactivateOutputContinuously = New System.Windows.Forms.ToolStripMenuItem
        Me.miDoorReturnOutputToNormalMode = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator
        Me.miDoorOpenReaderProperty = New System.Windows.Forms.ToolStripMenuItem
        Me.CameraContextMenuStrip = New Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
        Me.miCameraActivate = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.miCameraOpenProperties = New System.Windows.Forms.ToolStripMenuItem
        Me.NetworkContextMenuStrip = New Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
        Me.miNetworkOpenProperties = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MapContextMenuStrip = New Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
        Me.miMapOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.miMapOpenProperties = New System.Windows.Forms.ToolStripMenuItem
        Me.InputsGroupContextMenuStrip = New Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
        Me.miInputsGroupOpenProperties = New System.Windows.Forms.ToolStripMenuItem
        Me.FreeContextMenuStrip = New Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
        Me.miFreeDoubleClickOption = New System.Windows.Forms.ToolStripMenuItem
        Me.TimerBlink = New System.Windows.Forms.Timer(Me.components)
        Me.TimerGrid = New System.Windows.Forms.Timer(Me.components)
        Me.gradientPanel2 = New Syncfusion.Windows.Forms.Tools.GradientPanel
        Me.label1 = New System.Windows.Forms.Label
        Me.textBoxExt1 = New Syncfusion.Windows.Forms.Tools.TextBoxExt
        Me.label2 = New System.Windows.Forms.Label
        Me.comboBoxAdv2 = New Syncfusion.Windows.Forms.Tools.ComboBoxAdv
        Me.searchButtonAdv = New Syncfusion.Windows.Forms.ButtonAdv
        Me.GradientPanel3 = New Syncfusion.Windows.Forms.Tools.GradientPanel
        Me.Label5 = New System.Windows.Forms.Label
        Me.TextBoxExt3 = New Syncfusion.Windows.Forms.Tools.TextBoxExt
        Me.Label6 = New System.Windows.Forms.Label
        Me.ComboBoxAdv1 = New Syncfusion.Windows.Forms.Tools.ComboBoxAdv
        Me.ButtonAdv2 = New Syncfusion.Windows.Forms.ButtonAdv
        Me.GradientPanel4 = New Syncfusion.Windows.Forms.Tools.GradientPanel
        Me.Label7 = New System.Windows.Forms.Label
        Me.TextBoxExt4 = New Syncfusion.Windows.Forms.Tools.TextBoxExt
        Me.Label8 = New System.Windows.Forms.Label
        Me.ComboBoxAdv3 = New Syncfusion.Windows.Forms.Tools.ComboBoxAdv
        Me.ButtonAdv3 = New Syncfusion.Windows.Forms.ButtonAdv
        Me.GradientPanel5 = New Syncfusion.Windows.Forms.Tools.GradientPanel
        Me.Label9 = New System.Windows.Forms.Label
        Me.TextBoxExt5 = New Syncfusion.Windows.Forms.Tools.TextBoxExt
        Me.Label10 = New System.Windows.Forms.Label
        Me.ComboBoxAdv4 = New Syncfusion.Windows.Forms.Tools.ComboBoxAdv
        Me.ButtonAdv4 = New Syncfusion.Windows.Forms.ButtonAdv
        XpTaskBarBox = New Syncfusion.Windows.Forms.Tools.XPTaskBarBox
        CType(Me.diagram1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.document, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.splitContainerAdv1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitContainerAdv1.Panel1.SuspendLayout()
        Me.splitContainerAdv1.Panel2.SuspendLayout()
        Me.splitContainerAdv1.SuspendLayout()
        CType(Me.XpTaskBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XpTaskBar1.SuspendLayout()
        Me.taskBarBoxSearch.SuspendLayout()
        CType(Me.GradientPanelSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GradientPanelSearch.SuspendLayout()
        CType(Me.cboSearchType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gpnlOverview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpnlOverview.SuspendLayout()
        Me.overviewControl1.SuspendLayout()
        CType(Me.gpnlLayers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpnlLayers.SuspendLayout()
        CType(Me.mainFrameBarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.biComboMaps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboMagnification, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxBarItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.biComboSearchValues, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxBarItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.splitContainerAdv2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitContainerAdv2.Panel1.SuspendLayout()
        Me.splitContainerAdv2.Panel2.SuspendLayout()
        Me.splitContainerAdv2.SuspendLayout()
        CType(Me.SplitContainerAdv3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerAdv3.Panel1.SuspendLayout()
        Me.SplitContainerAdv3.Panel2.SuspendLayout()
        Me.SplitContainerAdv3.SuspendLayout()
        CType(Me.gridAlarms, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GridContextMenuStrip.SuspendLayout()
        CType(Me.PaletteGroupBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PaletteGroupBar1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.InputContextMenuStrip.SuspendLayout()
        Me.OutputContextMenuStrip.SuspendLayout()
        Me.ControllerContextMenuStrip.SuspendLayout()
        Me.DoorContextMenuStrip.SuspendLayout()
        Me.CameraContextMenuStrip.SuspendLayout()
        Me.NetworkContextMenuStrip.SuspendLayout()
        Me.MapContextMenuStrip.SuspendLayout()
        Me.InputsGroupContextMenuStrip.SuspendLayout()
        Me.FreeContextMenuStrip.SuspendLayout()
        CType(Me.gradientPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gradientPanel2.SuspendLayout()
        CType(Me.textBoxExt1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.comboBoxAdv2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GradientPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GradientPanel3.SuspendLayout()
        CType(Me.TextBoxExt3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxAdv1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GradientPanel4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GradientPanel4.SuspendLayout()
        CType(Me.TextBoxExt4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxAdv3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GradientPanel5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GradientPanel5.SuspendLayout()
        CType(Me.TextBoxExt5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxAdv4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'XpTaskBarBox
        '
        XpTaskBarBox.HeaderBackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(248, Byte), Integer))
        XpTaskBarBox.HeaderImageIndex = -1
        XpTaskBarBox.HitTaskBoxArea = False
        XpTaskBarBox.ItemBackColor = System.Drawing.Color.Transparent
        XpTaskBarBox.Location = New System.Drawing.Point(0, 0)
        XpTaskBarBox.Name = "XPTaskBarBoxlayers"
        XpTaskBarBox.PreferredChildPanelHeight = 115
        XpTaskBarBox.ShowCollapseButton = False
        XpTaskBarBox.Size = New System.Drawing.Size(172, 27)
        XpTaskBarBox.TabIndex = 0
        XpTaskBarBox.Text = "Layers"
        XpTaskBarBox.Visible = False
        AddHandler XpTaskBarBox.CollapsedStateChanged, AddressOf Me.XPTaskBarBoxlayers_CollapsedStateChanged
        AddHandler XpTaskBarBox.ItemClick, AddressOf Me.XPTaskBarBoxlayers_ItemClick
        '
        'lstvLayers
        '
        Me.lstvLayers.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.lstvLayers.AutoArrange = False
        Me.lstvLayers.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lstvLayers.BackgroundImage = CType(resources.GetObject("lstvLayers.BackgroundImage"), System.Drawing.Image)
        Me.lstvLayers.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstvLayers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstvLayers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstvLayers.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstvLayers.HideSelection = False
        ListViewItem1.Checked = True
        ListViewItem1.StateImageIndex = 1
        ListViewItem1.Tag = "0"
        ListViewItem2.Checked = True
        ListViewItem2.StateImageIndex = 1
        ListViewItem2.Tag = "1"
        ListViewItem3.Checked = True
        ListViewItem3.StateImageIndex = 1
        ListViewItem3.Tag = "2"
        ListViewItem4.Checked = True
        ListViewItem4.StateImageIndex = 1
        ListViewItem4.Tag = "4"
        Me.lstvLayers.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4})
        Me.lstvLayers.LargeImageList = Me.ilstLayers
        Me.lstvLayers.Location = New System.Drawing.Point(0, 0)
        Me.lstvLayers.MultiSelect = False
        Me.lstvLayers.Name = "lstvLayers"
        Me.lstvLayers.Size = New System.Drawing.Size(185, 74)
        Me.lstvLayers.SmallImageList = Me.ilstLayers
        Me.lstvLayers.StateImageList = Me.ilstLayers
        Me.lstvLayers.TabIndex = 3
        Me.lstvLayers.UseCompatibleStateImageBehavior = False
        Me.lstvLayers.View = System.Windows.Forms.View.SmallIcon
        '
        'ilstLayers
        '
        Me.ilstLayers.ImageStream = CType(resources.GetObject("ilstLayers.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilstLayers.TransparentColor = System.Drawing.Color.Transparent
        Me.ilstLayers.Images.SetKeyName(0, "Choix False.ico")
        Me.ilstLayers.Images.SetKeyName(1, "Choix True.ico")
        Me.ilstLayers.Images.SetKeyName(2, "9006_Layer_Camera.ico")
        Me.ilstLayers.Images.SetKeyName(3, "9003_Layer_Door.ico")
        Me.ilstLayers.Images.SetKeyName(4, "Refresh.ico")
        Me.ilstLayers.Images.SetKeyName(5, "9004_Layer_Output.ico")
        Me.ilstLayers.Images.SetKeyName(6, "9005_Layer_Input.ico")
        Me.ilstLayers.Images.SetKeyName(7, "")
        Me.ilstLayers.Images.SetKeyName(8, "Controller.gif")
        Me.ilstLayers.Images.SetKeyName(9, "")
        Me.ilstLayers.Images.SetKeyName(10, "")
        Me.ilstLayers.Images.SetKeyName(11, "network.gif")
        Me.ilstLayers.Images.SetKeyName(12, "")
        Me.ilstLayers.Images.SetKeyName(13, "")
        Me.ilstLayers.Images.SetKeyName(14, "RelayOn.ico")
        Me.ilstLayers.Images.SetKeyName(15, "930_LauchVideo.png")
        '
        'diagram1
        '
        Me.diagram1.AllowDrop = True
        Me.diagram1.Controller.PasteOffset = New System.Drawing.SizeF(10.0!, 10.0!)
        Me.diagram1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.diagram1.HScroll = True
        Me.diagram1.LayoutManager = Nothing
        Me.diagram1.Location = New System.Drawing.Point(0, 0)
        Me.diagram1.Model = Me.document
        Me.diagram1.Name = "diagram1"
        Me.diagram1.ScrollVirtualBounds = CType(resources.GetObject("diagram1.ScrollVirtualBounds"), System.Drawing.RectangleF)
        Me.diagram1.ShowRulers = False
        Me.diagram1.Size = Me.splitContainerAdv1.ClientSize
        Me.diagram1.SmartSizeBox = False
        Me.diagram1.TabIndex = 0
        Me.diagram1.View.Grid.HorizontalSpacing = 10.0!
        Me.diagram1.View.Grid.VerticalSpacing = 10.0!
        Me.diagram1.View.HandleSize = 5
        Me.diagram1.View.MouseTrackingEnabled = False
        Me.diagram1.View.ScrollVirtualBounds = CType(resources.GetObject("diagram1.View.ScrollVirtualBounds"), System.Drawing.RectangleF)
        Me.diagram1.VScroll = True
        '
        'document
        '
        Me.document.BackgroundStyle.Color = System.Drawing.Color.White
        Me.document.BackgroundStyle.PathBrushStyle = Syncfusion.Windows.Forms.Diagram.PathGradientBrushStyle.Rectangular
        Me.document.BackgroundStyle.TextureWrapMode = System.Drawing.Drawing2D.WrapMode.Clamp
        Me.document.CanUngroup = False
        Me.document.DocumentScale.DisplayName = "No Scale"
        Me.document.DocumentScale.Height = 1.0!
        Me.document.DocumentScale.Width = 1.0!
        Me.document.DocumentSize.Height = 649.6063!
        Me.document.DocumentSize.Width = 454.7244!
        Me.document.LineStyle.DashPattern = Nothing
        Me.document.LineStyle.LineColor = System.Drawing.Color.Black
        Me.document.LogicalSize = New System.Drawing.SizeF(454.7244!, 649.6063!)
        Me.document.OptimizeLineBridging = False
        Me.document.ShadowStyle.Color = System.Drawing.Color.DimGray
        Me.document.ShadowStyle.ColorAlphaFactor = 255
        Me.document.ShadowStyle.ForeColor = System.Drawing.Color.DimGray
        Me.document.ShadowStyle.ForeColorAlphaFactor = 255
        Me.document.SizeToContent = True
        '
        'splitContainerAdv1
        '
        Me.splitContainerAdv1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitContainerAdv1.FixedPanel = Syncfusion.Windows.Forms.Tools.Enums.FixedPanel.Panel1
        Me.splitContainerAdv1.GripDark = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.Salmon)
        Me.splitContainerAdv1.GripLight = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.Yellow)
        Me.splitContainerAdv1.HotGripDark = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.BackwardDiagonal, System.Drawing.SystemColors.Info, System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer)))
        Me.splitContainerAdv1.HotGripLight = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.PatternStyle.Vertical, System.Drawing.SystemColors.WindowText, System.Drawing.Color.Red)
        Me.splitContainerAdv1.Location = New System.Drawing.Point(0, 0)
        Me.splitContainerAdv1.Name = "splitContainerAdv1"
        '
        '
        '
        Me.splitContainerAdv1.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.splitContainerAdv1.Panel1.BackgroundColor = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.BackwardDiagonal, System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(252, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(255, Byte), Integer)))
        Me.splitContainerAdv1.Panel1.BackgroundImage = CType(resources.GetObject("splitContainerAdv1.Panel1.BackgroundImage"), System.Drawing.Image)
        Me.splitContainerAdv1.Panel1.Controls.Add(Me.XpTaskBar1)
        Me.splitContainerAdv1.Panel1.Controls.Add(Me.gpnlOverview)
        Me.splitContainerAdv1.Panel1.Controls.Add(Me.gpnlLayers)
        Me.splitContainerAdv1.Panel1.Controls.Add(XpTaskBarBox)
        '
        '
        '
        Me.splitContainerAdv1.Panel2.BackgroundColor = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.BackwardDiagonal, System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(252, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(255, Byte), Integer)))
        Me.splitContainerAdv1.Panel2.Controls.Add(Me.diagram1)
        Me.splitContainerAdv1.PanelToBeCollapsed = Syncfusion.Windows.Forms.Tools.Enums.CollapsedPanel.Panel1
        Me.splitContainerAdv1.Size = New System.Drawing.Size(1028, 464)
        Me.splitContainerAdv1.SplitterDistance = 185
        Me.splitContainerAdv1.Style = Syncfusion.Windows.Forms.Tools.Enums.Style.OneNote2007
        Me.splitContainerAdv1.TabIndex = 20
        Me.splitContainerAdv1.Text = "splitContainerAdv1"
        Me.splitContainerAdv1.ThemesEnabled = True
        '
        'XpTaskBar1
        '
        Me.XpTaskBar1.Controls.Add(Me.taskBarBoxSearch)
        Me.XpTaskBar1.Location = New System.Drawing.Point(8, 103)
        Me.XpTaskBar1.MinimumSize = New System.Drawing.Size(0, 0)
        Me.XpTaskBar1.Name = "XpTaskBar1"
        Me.XpTaskBar1.Size = New System.Drawing.Size(168, 113)
        Me.XpTaskBar1.TabIndex = 20
        '
        'taskBarBoxSearch
        '
        Me.taskBarBoxSearch.BackColor = System.Drawing.Color.Transparent
        Me.taskBarBoxSearch.Controls.Add(Me.GradientPanelSearch)
        Me.taskBarBoxSearch.DrawFocusRect = False
        Me.taskBarBoxSearch.FocusOnClick = False
        Me.taskBarBoxSearch.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.taskBarBoxSearch.ForeColor = System.Drawing.Color.Black
        Me.taskBarBoxSearch.HeaderBackColor = System.Drawing.Color.LightSteelBlue
        Me.taskBarBoxSearch.HeaderFont = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.taskBarBoxSearch.HeaderForeColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.taskBarBoxSearch.HeaderImageIndex = 1
        Me.taskBarBoxSearch.HeaderTextAlign = System.Drawing.StringAlignment.Center
        Me.taskBarBoxSearch.HitTaskBoxArea = False
        Me.taskBarBoxSearch.ItemBackColor = System.Drawing.Color.LightSteelBlue
        Me.taskBarBoxSearch.Location = New System.Drawing.Point(0, 0)
        Me.taskBarBoxSearch.Name = "taskBarBoxSearch"
        Me.taskBarBoxSearch.PreferredChildPanelHeight = 125
        Me.taskBarBoxSearch.PropagateBackColorToItems = True
        Me.taskBarBoxSearch.ShowCollapseButton = False
        Me.taskBarBoxSearch.Size = New System.Drawing.Size(168, 139)
        Me.taskBarBoxSearch.TabIndex = 2
        '
        'GradientPanelSearch
        '
        Me.GradientPanelSearch.AutoSize = True
        Me.GradientPanelSearch.BackColor = System.Drawing.Color.Transparent
        Me.GradientPanelSearch.Border3DStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.GradientPanelSearch.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.GradientPanelSearch.BorderSingle = System.Windows.Forms.ButtonBorderStyle.None
        Me.GradientPanelSearch.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GradientPanelSearch.Controls.Add(Me.cboSearchName)
        Me.GradientPanelSearch.Controls.Add(Me.cboSearchType)
        Me.GradientPanelSearch.Controls.Add(Me.lblSearchName)
        Me.GradientPanelSearch.Controls.Add(Me.lblSearchType)
        Me.GradientPanelSearch.Controls.Add(Me.btnSearch)
        Me.GradientPanelSearch.Location = New System.Drawing.Point(2, 12)
        Me.GradientPanelSearch.Name = "GradientPanelSearch"
        Me.GradientPanelSearch.Size = New System.Drawing.Size(164, 125)
        Me.GradientPanelSearch.TabIndex = 0
        '
        'cboSearchName
        '
        Me.cboSearchName.AutoCompleteControl.AccessibleDescription = Nothing
        Me.cboSearchName.AutoCompleteControl.AccessibleName = Nothing
        Me.cboSearchName.AutoCompleteControl.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.cboSearchName.AutoCompleteControl.AdjustHeightToItemCount = True
        Me.cboSearchName.AutoCompleteControl.AllowListDelete = True
        Me.cboSearchName.AutoCompleteControl.AutoAddItem = False
        Me.cboSearchName.AutoCompleteControl.AutoSerialize = True
        Me.cboSearchName.AutoCompleteControl.CategoryName = ""
        Me.cboSearchName.AutoCompleteControl.ChangeDataManagerPosition = True
        Me.cboSearchName.AutoCompleteControl.OverrideCombo = True
        Me.cboSearchName.AutoCompleteControl.ParentForm = Me.GradientPanelSearch
        Me.cboSearchName.AutoCompleteControl.PreferredHeight = 200
        Me.cboSearchName.AutoCompleteControl.SelectedIndex = -1
        Me.cboSearchName.AutoCompleteControl.SelectedValue = ""
        Me.cboSearchName.AutoCompleteControl.ShowCloseButton = True
        Me.cboSearchName.AutoCompleteControl.ShowGripper = True
        Me.cboSearchName.DropDownWidth = 352
        Me.cboSearchName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboSearchName.ItemHeight = 18
        Me.cboSearchName.Location = New System.Drawing.Point(38, 32)
        Me.cboSearchName.Name = "cboSearchName"
        Me.cboSearchName.ParentForm = Me.splitContainerAdv1.Panel1
        Me.cboSearchName.Size = New System.Drawing.Size(120, 26)
        Me.cboSearchName.TabIndex = 10
        Me.cboSearchName.UpdateComboSelectionProperties = True
        '
        'cboSearchType
        '
        Me.cboSearchType.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.cboSearchType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSearchType.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSearchType.IgnoreThemeBackground = True
        Me.cboSearchType.Location = New System.Drawing.Point(38, 3)
        Me.cboSearchType.Name = "cboSearchType"
        Me.cboSearchType.Size = New System.Drawing.Size(120, 24)
        Me.cboSearchType.Style = Syncfusion.Windows.Forms.VisualStyle.Office2007Black
        Me.cboSearchType.TabIndex = 9
        '
        'lblSearchName
        '
        Me.lblSearchName.BackColor = System.Drawing.Color.Transparent
        Me.lblSearchName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSearchName.Location = New System.Drawing.Point(1, 32)
        Me.lblSearchName.Name = "lblSearchName"
        Me.lblSearchName.Size = New System.Drawing.Size(45, 23)
        Me.lblSearchName.TabIndex = 0
        Me.lblSearchName.Text = "Name:"
        '
        'lblSearchType
        '
        Me.lblSearchType.BackColor = System.Drawing.Color.Transparent
        Me.lblSearchType.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSearchType.Location = New System.Drawing.Point(1, 8)
        Me.lblSearchType.Name = "lblSearchType"
        Me.lblSearchType.Size = New System.Drawing.Size(45, 21)
        Me.lblSearchType.TabIndex = 2
        Me.lblSearchType.Text = "Type:"
        '
        'btnSearch
        '
        Me.btnSearch.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Office2007
        Me.btnSearch.Enabled = False
        Me.btnSearch.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.btnSearch.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.btnSearch.Location = New System.Drawing.Point(44, 60)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(80, 23)
        Me.btnSearch.TabIndex = 7
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyle = True
        '
        'gpnlOverview
        '
        Me.gpnlOverview.BackgroundColor = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.BackwardDiagonal, System.Drawing.Color.FromArgb(CType(CType(189, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(252, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(254, Byte), Integer)))
        Me.gpnlOverview.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.gpnlOverview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.gpnlOverview.Controls.Add(Me.overviewControl1)
        Me.gpnlOverview.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.gpnlOverview.Location = New System.Drawing.Point(0, 270)
        Me.gpnlOverview.Name = "gpnlOverview"
        Me.gpnlOverview.Size = New System.Drawing.Size(185, 194)
        Me.gpnlOverview.TabIndex = 19
        '
        'overviewControl1
        '
        Me.overviewControl1.AutoScroll = True
        Me.overviewControl1.AutoSize = True
        Me.overviewControl1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.overviewControl1.BackColor = System.Drawing.SystemColors.Control
        Me.overviewControl1.BackgroundImage = CType(resources.GetObject("overviewControl1.BackgroundImage"), System.Drawing.Image)
        Me.overviewControl1.Controls.Add(Me.trackBarExZoom)
        Me.overviewControl1.Diagram = Me.diagram1
        Me.overviewControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.overviewControl1.ForeColor = System.Drawing.Color.Red
        Me.overviewControl1.Location = New System.Drawing.Point(0, 0)
        Me.overviewControl1.Name = "overviewControl1"
        Me.overviewControl1.Size = New System.Drawing.Size(183, 192)
        Me.overviewControl1.TabIndex = 1
        '
        'trackBarExZoom
        '
        Me.trackBarExZoom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.trackBarExZoom.Location = New System.Drawing.Point(0, 172)
        Me.trackBarExZoom.Name = "trackBarExZoom"
        Me.trackBarExZoom.Size = New System.Drawing.Size(183, 20)
        Me.trackBarExZoom.SmallChange = 50
        Me.trackBarExZoom.TabIndex = 1
        Me.trackBarExZoom.Text = "TrackBarEx1"
        Me.trackBarExZoom.TimerInterval = 100
        Me.trackBarExZoom.Value = 50
        '
        'gpnlLayers
        '
        Me.gpnlLayers.BackgroundImage = CType(resources.GetObject("gpnlLayers.BackgroundImage"), System.Drawing.Image)
        Me.gpnlLayers.BorderColor = System.Drawing.Color.Transparent
        Me.gpnlLayers.BorderSingle = System.Windows.Forms.ButtonBorderStyle.None
        Me.gpnlLayers.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gpnlLayers.Controls.Add(Me.lstvLayers)
        Me.gpnlLayers.Dock = System.Windows.Forms.DockStyle.Top
        Me.gpnlLayers.Location = New System.Drawing.Point(0, 0)
        Me.gpnlLayers.Name = "gpnlLayers"
        Me.gpnlLayers.Size = New System.Drawing.Size(185, 74)
        Me.gpnlLayers.TabIndex = 19
        '
        'gbiMap
        '
        Me.gbiMap.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.gbiMap.Client = Nothing
        Me.gbiMap.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbiMap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gbiMap.Icon = CType(resources.GetObject("gbiMap.Icon"), System.Drawing.Icon)
        Me.gbiMap.Text = " Map"
        '
        'mainFrameBarManager1
        '
        Me.mainFrameBarManager1.AllowUserRenaming = False
        Me.mainFrameBarManager1.BarPositionInfo = CType(resources.GetObject("mainFrameBarManager1.BarPositionInfo"), System.IO.MemoryStream)
        Me.mainFrameBarManager1.Bars.Add(Me.mapsBar)
        Me.mainFrameBarManager1.Categories.Add("MainMenu")
        Me.mainFrameBarManager1.Categories.Add("ContextMenu")
        Me.mainFrameBarManager1.Categories.Add("View")
        Me.mainFrameBarManager1.Categories.Add("Zoom")
        Me.mainFrameBarManager1.Categories.Add("NotInUse")
        Me.mainFrameBarManager1.Categories.Add("Debug")
        Me.mainFrameBarManager1.Categories.Add("Search")
        Me.mainFrameBarManager1.CurrentBaseFormType = "System.Windows.Forms.Form"
        Me.mainFrameBarManager1.EnableCustomizing = False
        Me.mainFrameBarManager1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mainFrameBarManager1.Form = Me
        Me.mainFrameBarManager1.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.biAlarmTable, Me.biComboMaps, Me.sbiMap, Me.biPanAndZoom, Me.biConfirmAll, Me.sbiNumOfActiveAlarms, Me.sbiNumOfAcknowledgedAlarms, Me.biPan, Me.biSelect, Me.biZoom, Me.cboMagnification, Me.pbiActions, Me.biConfirm, Me.biOpenProperties, Me.biReturnToNormalMode, Me.sbiLastRefreshTime, Me.txtBarItemLastRefreshTime, Me.pbiView, Me.biLayers, Me.biDocumentExplorer, Me.ComboBoxBarItem1, Me.biReadIOXML, Me.biAAXML, Me.biGet_aaXML, Me.biShowMsgs, Me.biShowIOXML, Me.biAcknowledge, Me.BarItem1, Me.biInputDeactivation, Me.biSetRelayOn, Me.biSetRelayOff, Me.biOpen, Me.biClean, Me.biAutoSelectLastAlarm, Me.biReturnRelayToNormalMode, Me.biConstantOff, Me.biConstantOn, Me.biActivateRelayForXSeconds, Me.biOpenReaderProperties, Me.biOpenRelayProperties, Me.biOpenControllerProperties, Me.biOpenCameraProperties, Me.biOpenNetworkProperties, Me.biRefresh, Me.biCommError, Me.sbiSearch, Me.biComboSearchValues, Me.ComboBoxBarItem2, Me.StaticBarItem1})
        Me.mainFrameBarManager1.ResetCustomization = False
        Me.mainFrameBarManager1.Style = Syncfusion.Windows.Forms.VisualStyle.Office2003
        Me.mainFrameBarManager1.ThemesEnabled = True
        Me.mainFrameBarManager1.UpdateUIMFCStyle = True
        '
        'mapsBar
        '
        Me.mapsBar.AllowCustomizing = False
        Me.mapsBar.AllowHiding = False
        Me.mapsBar.AllowItemsReorderOnShrunk = False
        Me.mapsBar.AllowResizing = False
        Me.mapsBar.BarName = "Maps"
        Me.mapsBar.BarStyle = Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle.StatusBar
        Me.mapsBar.Caption = "Maps"
        Me.mapsBar.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.biRefresh, Me.sbiMap, Me.biComboMaps, Me.pbiView, Me.biConfirmAll, Me.biSelect, Me.biPan, Me.biZoom, Me.cboMagnification, Me.biAutoSelectLastAlarm, Me.sbiNumOfActiveAlarms, Me.sbiNumOfAcknowledgedAlarms, Me.sbiLastRefreshTime, Me.txtBarItemLastRefreshTime})
        Me.mapsBar.Manager = Me.mainFrameBarManager1
        Me.mapsBar.SeparatorIndices.AddRange(New Integer() {0, 4, 5, 9})
        '
        'biRefresh
        '
        Me.biRefresh.CategoryIndex = 0
        Me.biRefresh.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biRefresh.ID = "Refresh"
        Me.biRefresh.ImageIndex = 4
        Me.biRefresh.ImageList = Me.ilAm5
        Me.biRefresh.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.biRefresh.Text = "Refresh"
        '
        'ilAm5
        '
        Me.ilAm5.ImageStream = CType(resources.GetObject("ilAm5.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilAm5.TransparentColor = System.Drawing.Color.Transparent
        Me.ilAm5.Images.SetKeyName(0, "1029_AcknowledgeAlarms.png")
        Me.ilAm5.Images.SetKeyName(1, "1030_ActiveAlarms.png")
        Me.ilAm5.Images.SetKeyName(2, "1021_SelectLastAlarm.png")
        Me.ilAm5.Images.SetKeyName(3, "SelectLastAlarm2_22.ico")
        Me.ilAm5.Images.SetKeyName(4, "1003_Refresh.png")
        '
        'sbiMap
        '
        Me.sbiMap.CategoryIndex = 0
        Me.sbiMap.Customizable = False
        Me.sbiMap.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sbiMap.ID = "Select a Map:"
        Me.sbiMap.Text = "&Select a Map:"
        '
        'biComboMaps
        '
        Me.biComboMaps.CategoryIndex = 0
        Me.biComboMaps.Customizable = False
        Me.biComboMaps.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biComboMaps.Editable = False
        Me.biComboMaps.ID = "stam"
        Me.biComboMaps.MaxDropDownItems = 20
        Me.biComboMaps.MinWidth = 200
        '
        'pbiView
        '
        Me.pbiView.CategoryIndex = 2
        Me.pbiView.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pbiView.ID = "View"
        Me.pbiView.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.biLayers, Me.biAlarmTable, Me.biPanAndZoom})
        Me.pbiView.Text = "&View"
        '
        'biLayers
        '
        Me.biLayers.CategoryIndex = 2
        Me.biLayers.Checked = True
        Me.biLayers.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biLayers.ID = "Layers"
        Me.biLayers.Text = "View &Layers"
        '
        'biAlarmTable
        '
        Me.biAlarmTable.CategoryIndex = 2
        Me.biAlarmTable.Checked = True
        Me.biAlarmTable.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biAlarmTable.ID = "View Alarm Table"
        Me.biAlarmTable.Text = "View Alarm Table"
        '
        'biPanAndZoom
        '
        Me.biPanAndZoom.CategoryIndex = 2
        Me.biPanAndZoom.Checked = True
        Me.biPanAndZoom.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biPanAndZoom.ID = "View Pan And Zoom"
        Me.biPanAndZoom.Text = "View Pan And Zoom"
        '
        'biConfirmAll
        '
        Me.biConfirmAll.CategoryIndex = 1
        Me.biConfirmAll.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biConfirmAll.Enabled = False
        Me.biConfirmAll.ID = "Conform All"
        Me.biConfirmAll.ImageIndex = 3
        Me.biConfirmAll.ImageList = Me.imglBarItems
        Me.biConfirmAll.Text = "Confirm All"
        Me.biConfirmAll.Tooltip = "Confirm All"
        '
        'imglBarItems
        '
        Me.imglBarItems.ImageStream = CType(resources.GetObject("imglBarItems.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglBarItems.TransparentColor = System.Drawing.Color.Transparent
        Me.imglBarItems.Images.SetKeyName(0, "Choix True.ico")
        Me.imglBarItems.Images.SetKeyName(1, "property3.jpg")
        Me.imglBarItems.Images.SetKeyName(2, "Led Red On.ico")
        Me.imglBarItems.Images.SetKeyName(3, "1024_ConfirmAll.png")
        Me.imglBarItems.Images.SetKeyName(4, "refresh5.jpg")
        Me.imglBarItems.Images.SetKeyName(5, "Led Red Off.ico")
        Me.imglBarItems.Images.SetKeyName(6, "9001_Pan.PNG")
        Me.imglBarItems.Images.SetKeyName(7, "9000_select.PNG")
        Me.imglBarItems.Images.SetKeyName(8, "9002_Zoom.PNG")
        '
        'biSelect
        '
        Me.biSelect.CategoryIndex = 3
        Me.biSelect.Checked = True
        Me.biSelect.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biSelect.ID = "Select"
        Me.biSelect.ImageIndex = 7
        Me.biSelect.ImageList = Me.imglBarItems
        Me.biSelect.Text = "Select"
        '
        'biPan
        '
        Me.biPan.CategoryIndex = 3
        Me.biPan.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biPan.ID = "Pan"
        Me.biPan.ImageIndex = 6
        Me.biPan.ImageList = Me.imglBarItems
        Me.biPan.Text = "Pan"
        '
        'biZoom
        '
        Me.biZoom.CategoryIndex = 3
        Me.biZoom.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biZoom.ID = "Zoom"
        Me.biZoom.ImageIndex = 8
        Me.biZoom.ImageList = Me.imglBarItems
        Me.biZoom.Text = "Zoom"
        '
        'cboMagnification
        '
        Me.cboMagnification.CategoryIndex = 3
        Me.cboMagnification.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboMagnification.Editable = False
        Me.cboMagnification.ID = "Magnification"
        Me.cboMagnification.MinWidth = 60
        Me.cboMagnification.Text = "Magnification"
        Me.cboMagnification.TextBoxValue = "100%"
        '
        'biAutoSelectLastAlarm
        '
        Me.biAutoSelectLastAlarm.CategoryIndex = 0
        Me.biAutoSelectLastAlarm.Checked = True
        Me.biAutoSelectLastAlarm.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biAutoSelectLastAlarm.ID = "AutoSelectLastAlarm"
        Me.biAutoSelectLastAlarm.ImageIndex = 2
        Me.biAutoSelectLastAlarm.ImageList = Me.ilAm5
        Me.biAutoSelectLastAlarm.Text = "Auto Select Last Alarm - Off"
        Me.biAutoSelectLastAlarm.Tooltip = "Current mode"
        '
        'sbiNumOfActiveAlarms
        '
        Me.sbiNumOfActiveAlarms.CategoryIndex = 0
        Me.sbiNumOfActiveAlarms.CustomNormalTextColor = System.Drawing.SystemColors.MenuText
        Me.sbiNumOfActiveAlarms.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sbiNumOfActiveAlarms.ID = "NumOfActiveAlarms"
        Me.sbiNumOfActiveAlarms.ImageIndex = 1
        Me.sbiNumOfActiveAlarms.ImageList = Me.ilAm5
        Me.sbiNumOfActiveAlarms.ImageSize = New System.Drawing.Size(64, 64)
        Me.sbiNumOfActiveAlarms.PaintStyle = Syncfusion.Windows.Forms.Tools.XPMenus.PaintStyle.ImageAndTextOnlyWhenDocked
        Me.sbiNumOfActiveAlarms.Text = " 0 "
        Me.sbiNumOfActiveAlarms.Tooltip = "Number of Alarms "
        '
        'sbiNumOfAcknowledgedAlarms
        '
        Me.sbiNumOfAcknowledgedAlarms.CategoryIndex = 0
        Me.sbiNumOfAcknowledgedAlarms.CustomNormalTextColor = System.Drawing.SystemColors.MenuText
        Me.sbiNumOfAcknowledgedAlarms.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sbiNumOfAcknowledgedAlarms.ID = "NumOfAcknowledgedAlarms"
        Me.sbiNumOfAcknowledgedAlarms.ImageIndex = 0
        Me.sbiNumOfAcknowledgedAlarms.ImageList = Me.ilAm5
        Me.sbiNumOfAcknowledgedAlarms.ImageSize = New System.Drawing.Size(32, 32)
        Me.sbiNumOfAcknowledgedAlarms.PaintStyle = Syncfusion.Windows.Forms.Tools.XPMenus.PaintStyle.ImageAndTextOnlyWhenDocked
        Me.sbiNumOfAcknowledgedAlarms.Text = " 0 "
        Me.sbiNumOfAcknowledgedAlarms.Tooltip = "Number of Acknowledged alarms "
        '
        'sbiLastRefreshTime
        '
        Me.sbiLastRefreshTime.CategoryIndex = 0
        Me.sbiLastRefreshTime.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sbiLastRefreshTime.ID = "LastRefreshTime"
        Me.sbiLastRefreshTime.Text = "LastRefreshTime:"
        '
        'txtBarItemLastRefreshTime
        '
        Me.txtBarItemLastRefreshTime.CategoryIndex = 0
        Me.txtBarItemLastRefreshTime.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBarItemLastRefreshTime.ID = "LastRefreshTime_1"
        Me.txtBarItemLastRefreshTime.MinWidth = 120
        Me.txtBarItemLastRefreshTime.Text = "LastRefreshTime"
        Me.txtBarItemLastRefreshTime.TextBoxValue = "01.01.2008 09:00:00"
        Me.txtBarItemLastRefreshTime.Value = "01.01.2008 09:00:00"
        '
        'pbiActions
        '
        Me.pbiActions.CategoryIndex = 0
        Me.pbiActions.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pbiActions.ID = "Actions"
        Me.pbiActions.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.biConfirmAll, Me.biAcknowledge, Me.biConfirm, Me.biReturnToNormalMode, Me.biInputDeactivation, Me.biReturnRelayToNormalMode, Me.biConstantOff, Me.biConstantOn, Me.biActivateRelayForXSeconds, Me.biOpenReaderProperties, Me.biOpenProperties, Me.biOpenRelayProperties, Me.biOpenControllerProperties, Me.biOpenCameraProperties, Me.biOpenNetworkProperties})
        Me.pbiActions.Text = "Actions"
        '
        'biAcknowledge
        '
        Me.biAcknowledge.CategoryIndex = 1
        Me.biAcknowledge.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biAcknowledge.ID = "&Acknowledge"
        Me.biAcknowledge.ImageIndex = 1
        Me.biAcknowledge.ImageList = Me.ilstLayers
        Me.biAcknowledge.Text = "&Acknowledge"
        Me.biAcknowledge.Visible = False
        '
        'biConfirm
        '
        Me.biConfirm.CategoryIndex = 1
        Me.biConfirm.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biConfirm.ID = "Confirm"
        Me.biConfirm.ImageIndex = 12
        Me.biConfirm.ImageList = Me.ilstLayers
        Me.biConfirm.Text = "&Confirm"
        Me.biConfirm.Visible = False
        '
        'biReturnToNormalMode
        '
        Me.biReturnToNormalMode.CategoryIndex = 1
        Me.biReturnToNormalMode.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biReturnToNormalMode.ID = "Return To Normal Mode"
        Me.biReturnToNormalMode.ImageIndex = 2
        Me.biReturnToNormalMode.ImageList = Me.imglBarItems
        Me.biReturnToNormalMode.Text = "Return &Input To Normal Mode"
        Me.biReturnToNormalMode.Visible = False
        '
        'biInputDeactivation
        '
        Me.biInputDeactivation.CategoryIndex = 1
        Me.biInputDeactivation.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biInputDeactivation.ID = "Input Deactivation"
        Me.biInputDeactivation.ImageIndex = 5
        Me.biInputDeactivation.ImageList = Me.imglBarItems
        Me.biInputDeactivation.Text = "&Input Deactivation"
        Me.biInputDeactivation.Visible = False
        '
        'biReturnRelayToNormalMode
        '
        Me.biReturnRelayToNormalMode.CategoryIndex = 1
        Me.biReturnRelayToNormalMode.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biReturnRelayToNormalMode.ID = "Return &Relay To Normal Mode"
        Me.biReturnRelayToNormalMode.Text = "Return &Relay To Normal Mode"
        Me.biReturnRelayToNormalMode.Visible = False
        '
        'biConstantOff
        '
        Me.biConstantOff.CategoryIndex = 1
        Me.biConstantOff.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biConstantOff.ID = " &Deactivate Relay Continuously (Constant Off)"
        Me.biConstantOff.Text = " &Deactivate Relay Continuously (Constant Off)"
        Me.biConstantOff.Visible = False
        '
        'biConstantOn
        '
        Me.biConstantOn.CategoryIndex = 1
        Me.biConstantOn.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biConstantOn.ID = " &Activate Relay Continuously (Constant On)"
        Me.biConstantOn.Text = " &Activate Relay Continuously (Constant On)"
        Me.biConstantOn.Visible = False
        '
        'biActivateRelayForXSeconds
        '
        Me.biActivateRelayForXSeconds.CategoryIndex = 1
        Me.biActivateRelayForXSeconds.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biActivateRelayForXSeconds.ID = " A&ctivate Relay During  X Seconds"
        Me.biActivateRelayForXSeconds.Text = " A&ctivate Relay During  X Seconds"
        Me.biActivateRelayForXSeconds.Visible = False
        '
        'biOpenReaderProperties
        '
        Me.biOpenReaderProperties.CategoryIndex = 1
        Me.biOpenReaderProperties.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biOpenReaderProperties.ID = "Open Reader Properties"
        Me.biOpenReaderProperties.Text = "Open Reader Properties"
        Me.biOpenReaderProperties.Visible = False
        '
        'biOpenProperties
        '
        Me.biOpenProperties.CategoryIndex = 1
        Me.biOpenProperties.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biOpenProperties.ID = "OpenProperties"
        Me.biOpenProperties.ImageIndex = 1
        Me.biOpenProperties.ImageList = Me.imglBarItems
        Me.biOpenProperties.Text = "Open Input Properties"
        Me.biOpenProperties.Visible = False
        '
        'biOpenRelayProperties
        '
        Me.biOpenRelayProperties.CategoryIndex = 1
        Me.biOpenRelayProperties.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biOpenRelayProperties.ID = "Open Relay Properties"
        Me.biOpenRelayProperties.Text = "Open Relay Properties"
        Me.biOpenRelayProperties.Visible = False
        '
        'biOpenControllerProperties
        '
        Me.biOpenControllerProperties.CategoryIndex = 1
        Me.biOpenControllerProperties.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biOpenControllerProperties.ID = "Open Controller Properties"
        Me.biOpenControllerProperties.Text = "Open Controller Properties"
        Me.biOpenControllerProperties.Visible = False
        '
        'biOpenCameraProperties
        '
        Me.biOpenCameraProperties.CategoryIndex = 1
        Me.biOpenCameraProperties.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biOpenCameraProperties.ID = "Open Camera Properties"
        Me.biOpenCameraProperties.Text = "Open Camera Properties"
        Me.biOpenCameraProperties.Visible = False
        '
        'biOpenNetworkProperties
        '
        Me.biOpenNetworkProperties.CategoryIndex = 1
        Me.biOpenNetworkProperties.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biOpenNetworkProperties.ID = "Open Network Properties"
        Me.biOpenNetworkProperties.Text = "Open Network Properties"
        Me.biOpenNetworkProperties.Visible = False
        '
        'biDocumentExplorer
        '
        Me.biDocumentExplorer.CategoryIndex = 2
        Me.biDocumentExplorer.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biDocumentExplorer.ID = " Document Explorer"
        Me.biDocumentExplorer.Text = "View Document Explorer"
        Me.biDocumentExplorer.Visible = False
        '
        'ComboBoxBarItem1
        '
        Me.ComboBoxBarItem1.CategoryIndex = 0
        Me.ComboBoxBarItem1.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxBarItem1.ID = "WidthCombo"
        Me.ComboBoxBarItem1.Text = "WidthCombo"
        '
        'biReadIOXML
        '
        Me.biReadIOXML.CategoryIndex = 5
        Me.biReadIOXML.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biReadIOXML.ID = "ReadIOXML"
        Me.biReadIOXML.Text = "ReadIOXML"
        '
        'biAAXML
        '
        Me.biAAXML.CategoryIndex = 5
        Me.biAAXML.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biAAXML.ID = "ReadAAXML"
        Me.biAAXML.Text = "ReadAAXML"
        '
        'biGet_aaXML
        '
        Me.biGet_aaXML.CategoryIndex = 5
        Me.biGet_aaXML.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biGet_aaXML.ID = "Get_aaXML"
        Me.biGet_aaXML.Text = "Get_aaXML"
        '
        'biShowMsgs
        '
        Me.biShowMsgs.CategoryIndex = 5
        Me.biShowMsgs.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biShowMsgs.ID = "ShowMsgs"
        Me.biShowMsgs.Text = "ShowMsgs"
        '
        'biShowIOXML
        '
        Me.biShowIOXML.CategoryIndex = 5
        Me.biShowIOXML.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biShowIOXML.ID = "ShowIOXML"
        Me.biShowIOXML.Text = "ShowIOXML"
        '
        'BarItem1
        '
        Me.BarItem1.CategoryIndex = 4
        Me.BarItem1.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BarItem1.ID = "&Confirm"
        Me.BarItem1.Text = "&Confirm"
        '
        'biSetRelayOn
        '
        Me.biSetRelayOn.CategoryIndex = 5
        Me.biSetRelayOn.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biSetRelayOn.ID = "SetRelayOn"
        Me.biSetRelayOn.Text = "SetRelayOn"
        '
        'biSetRelayOff
        '
        Me.biSetRelayOff.CategoryIndex = 5
        Me.biSetRelayOff.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biSetRelayOff.ID = "SetRelayOff"
        Me.biSetRelayOff.Text = "SetRelayOff"
        '
        'biOpen
        '
        Me.biOpen.CategoryIndex = 5
        Me.biOpen.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biOpen.ID = "Open"
        Me.biOpen.Text = "Open-Close"
        '
        'biClean
        '
        Me.biClean.CategoryIndex = 5
        Me.biClean.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biClean.ID = "Clean"
        Me.biClean.Text = "Clean"
        Me.biClean.Visible = False
        '
        'biCommError
        '
        Me.biCommError.CategoryIndex = 0
        Me.biCommError.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.biCommError.ID = "CommError"
        Me.biCommError.Text = "CommError"
        '
        'sbiSearch
        '
        Me.sbiSearch.CategoryIndex = 6
        Me.sbiSearch.ID = "Search"
        Me.sbiSearch.Text = "Search:"
        '
        'biComboSearchValues
        '
        Me.biComboSearchValues.CategoryIndex = 6
        Me.biComboSearchValues.ChoiceList.AddRange(New String() {"i01 / Controller 001", "i02 / Controller 001", "Rdr01 / Controller 001", "Rdr02 / Controller 001"})
        Me.biComboSearchValues.ID = "SearchValue"
        Me.biComboSearchValues.MinWidth = 100
        Me.biComboSearchValues.Text = "SearchValue"
        '
        'ComboBoxBarItem2
        '
        Me.ComboBoxBarItem2.CategoryIndex = 6
        Me.ComboBoxBarItem2.ChoiceList.AddRange(New String() {"Door", "Input", "Output", "Camera", "InputsGroup", "Map", "Action", "Process"})
        Me.ComboBoxBarItem2.ID = "ComboTypes"
        Me.ComboBoxBarItem2.Text = "ComboTypes"
        '
        'StaticBarItem1
        '
        Me.StaticBarItem1.CategoryIndex = 6
        Me.StaticBarItem1.ID = "Type:"
        Me.StaticBarItem1.Text = "Type:"
        '
        'splitContainerAdv2
        '
        Me.splitContainerAdv2.BackgroundColor = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Vertical, System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer)))
        Me.splitContainerAdv2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitContainerAdv2.ExpandFill = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.Blue)
        Me.splitContainerAdv2.FixedPanel = Syncfusion.Windows.Forms.Tools.Enums.FixedPanel.Panel1
        Me.splitContainerAdv2.HotBackgroundColor = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Vertical, System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(61, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(184, Byte), Integer), CType(CType(94, Byte), Integer)))
        Me.splitContainerAdv2.HotExpandFill = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.Blue)
        Me.splitContainerAdv2.Location = New System.Drawing.Point(0, 27)
        Me.splitContainerAdv2.Name = "splitContainerAdv2"
        Me.splitContainerAdv2.Orientation = System.Windows.Forms.Orientation.Vertical
        '
        '
        '
        Me.splitContainerAdv2.Panel1.BackgroundColor = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.BackwardDiagonal, System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(252, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(255, Byte), Integer)))
        Me.splitContainerAdv2.Panel1.Controls.Add(Me.SplitContainerAdv3)
        '
        '
        '
        Me.splitContainerAdv2.Panel2.BackgroundColor = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.BackwardDiagonal, System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(252, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(255, Byte), Integer)))
        Me.splitContainerAdv2.Panel2.Controls.Add(Me.splitContainerAdv1)
        Me.splitContainerAdv2.PanelToBeCollapsed = Syncfusion.Windows.Forms.Tools.Enums.CollapsedPanel.Panel1
        Me.splitContainerAdv2.Size = New System.Drawing.Size(1028, 645)
        Me.splitContainerAdv2.SplitterDistance = 174
        Me.splitContainerAdv2.Style = Syncfusion.Windows.Forms.Tools.Enums.Style.OneNote2007
        Me.splitContainerAdv2.TabIndex = 21
        Me.splitContainerAdv2.Text = "splitContainerAdv2"
        Me.splitContainerAdv2.ThemesEnabled = True
        '
        'SplitContainerAdv3
        '
        Me.SplitContainerAdv3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerAdv3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerAdv3.Name = "SplitContainerAdv3"
        '
        '
        '
        Me.SplitContainerAdv3.Panel1.BackgroundColor = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.BackwardDiagonal, System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(252, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(255, Byte), Integer)))
        Me.SplitContainerAdv3.Panel1.Controls.Add(Me.gridAlarms)
        '
        '
        '
        Me.SplitContainerAdv3.Panel2.BackgroundColor = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.BackwardDiagonal, System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(252, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(255, Byte), Integer)))
        Me.SplitContainerAdv3.Panel2.Controls.Add(Me.PaletteGroupBar1)
        Me.SplitContainerAdv3.Panel2.Controls.Add(Me.rtxtInstruction)
        Me.SplitContainerAdv3.Panel2.Controls.Add(Me.glblInstruction)
        Me.SplitContainerAdv3.Size = New System.Drawing.Size(1028, 174)
        Me.SplitContainerAdv3.SplitterDistance = 134
        Me.SplitContainerAdv3.Style = Syncfusion.Windows.Forms.Tools.Enums.Style.OneNote2007
        Me.SplitContainerAdv3.TabIndex = 22
        Me.SplitContainerAdv3.Text = "SplitContainerAdv3"
        '
        'gridAlarms
        '
        Me.gridAlarms.Appearance.AnyCell.AutoSize = False
        Me.gridAlarms.Appearance.AnyHeaderCell.AllowEnter = False
        Me.gridAlarms.Appearance.AnyHeaderCell.AutoSize = False
        Me.gridAlarms.Appearance.ColumnHeaderCell.AllowEnter = False
        Me.gridAlarms.Appearance.ColumnHeaderCell.AutoSize = False
        Me.gridAlarms.BackColor = System.Drawing.SystemColors.Window
        Me.gridAlarms.ContextMenuStrip = Me.GridContextMenuStrip
        Me.gridAlarms.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridAlarms.Location = New System.Drawing.Point(0, 0)
        Me.gridAlarms.Name = "gridAlarms"
        Me.gridAlarms.Size = New System.Drawing.Size(134, 174)
        Me.gridAlarms.TabIndex = 21
        Me.gridAlarms.TableDescriptor.AllowEdit = False
        Me.gridAlarms.TableDescriptor.AllowNew = False
        Me.gridAlarms.TableDescriptor.AllowRemove = False
        Me.gridAlarms.TableDescriptor.Appearance.AddNewRecordFieldCell.DropDownStyle = Syncfusion.Windows.Forms.Grid.GridDropDownStyle.Exclusive
        Me.gridAlarms.TableDescriptor.Appearance.AnyCell.TextColor = System.Drawing.SystemColors.ControlText
        Me.gridAlarms.TableDescriptor.Appearance.AnyHeaderCell.AllowEnter = True
        Me.gridAlarms.TableDescriptor.Appearance.AnyHeaderCell.AutoSize = True
        GridColumnDescriptor1.HeaderText = "InputOfDesign Name"
        GridColumnDescriptor1.MappingName = INPUT_NAME
        GridColumnDescriptor1.Name = "dcName"
        GridColumnDescriptor1.ReadOnly = True
        GridColumnDescriptor1.Width = 250
        GridColumnDescriptor2.HeaderText = "Date"
        GridColumnDescriptor2.MappingName = ALARM_DATE
        GridColumnDescriptor2.Name = "dcDate"
        GridColumnDescriptor2.ReadOnly = True
        GridColumnDescriptor2.Width = 130
        GridColumnDescriptor3.HeaderText = "Priority"
        GridColumnDescriptor3.MappingName = "AlarmPriority"
        GridColumnDescriptor3.Name = "dcPriority"
        GridColumnDescriptor3.ReadOnly = True
        GridColumnDescriptor4.HeaderText = "Alarm Type"
        GridColumnDescriptor4.MappingName = ALARM_TYPE_NAME
        GridColumnDescriptor4.Name = "dcType"
        GridColumnDescriptor4.ReadOnly = True
        GridColumnDescriptor4.Width = 100
        GridColumnDescriptor5.Appearance.AnyRecordFieldCell.Enabled = False
        GridColumnDescriptor5.HeaderText = "Active Alarm Value"
        GridColumnDescriptor5.MappingName = "ActiveAlarmValue"
        GridColumnDescriptor5.Name = "dcActiveAlarmValue"
        GridColumnDescriptor5.ReadOnly = True
        GridColumnDescriptor5.Width = 0
        GridColumnDescriptor6.Appearance.AnyRecordFieldCell.Enabled = True
        GridColumnDescriptor6.HeaderText = "Input ID"
        GridColumnDescriptor6.MappingName = INPUT_ID
        GridColumnDescriptor6.Name = "dcInputID"
        GridColumnDescriptor6.ReadOnly = True
        GridColumnDescriptor6.Width = 0
        Me.gridAlarms.TableDescriptor.Columns.AddRange(New Syncfusion.Windows.Forms.Grid.Grouping.GridColumnDescriptor() {GridColumnDescriptor1, GridColumnDescriptor2, GridColumnDescriptor3, GridColumnDescriptor4, GridColumnDescriptor5, GridColumnDescriptor6})
        GridConditionalFormatDescriptor1.Appearance.AnyRecordFieldCell.TextColor = System.Drawing.Color.Green
        GridConditionalFormatDescriptor1.Expression = "[ActiveAlarmValue]  = '1'"
        GridConditionalFormatDescriptor1.Name = "ConditionalFormat 1"
        GridConditionalFormatDescriptor2.Appearance.AnyRecordFieldCell.TextColor = System.Drawing.Color.Red
        GridConditionalFormatDescriptor2.Expression = "[ActiveAlarmValue]  = '0'"
        GridConditionalFormatDescriptor2.Name = "ConditionalFormat 2"
        Me.gridAlarms.TableDescriptor.ConditionalFormats.Add(GridConditionalFormatDescriptor1)
        Me.gridAlarms.TableDescriptor.ConditionalFormats.Add(GridConditionalFormatDescriptor2)
        Me.gridAlarms.TableDescriptor.ForceEmptyRelations = True
        Me.gridAlarms.TableDescriptor.TableOptions.AllowSelection = CType((Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Row Or Syncfusion.Windows.Forms.Grid.GridSelectionFlags.AlphaBlend), Syncfusion.Windows.Forms.Grid.GridSelectionFlags)
        Me.gridAlarms.TableDescriptor.TableOptions.GridLineBorder = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.Etched, System.Drawing.Color.Red)
        Me.gridAlarms.TableDescriptor.TableOptions.ListBoxSelectionColorOptions = Syncfusion.Windows.Forms.Grid.Grouping.GridListBoxSelectionColorOptions.RowHeaderAndTextColor
        Me.gridAlarms.TableDescriptor.TableOptions.ListBoxSelectionOutlineBorder = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid, System.Drawing.Color.Gainsboro)
        Me.gridAlarms.TableDescriptor.TableOptions.SelectionBackColor = System.Drawing.Color.Transparent
        Me.gridAlarms.TableDescriptor.TableOptions.SelectionTextColor = System.Drawing.Color.Transparent
        Me.gridAlarms.TableDescriptor.TableOptions.TreeLineBorder = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid, System.Drawing.SystemColors.ControlDarkDark)
        Me.gridAlarms.TableDescriptor.VisibleColumns.AddRange(New Syncfusion.Windows.Forms.Grid.Grouping.GridVisibleColumnDescriptor() {New Syncfusion.Windows.Forms.Grid.Grouping.GridVisibleColumnDescriptor("dcName"), New Syncfusion.Windows.Forms.Grid.Grouping.GridVisibleColumnDescriptor("dcDate"), New Syncfusion.Windows.Forms.Grid.Grouping.GridVisibleColumnDescriptor("dcPriority"), New Syncfusion.Windows.Forms.Grid.Grouping.GridVisibleColumnDescriptor("dcType"), New Syncfusion.Windows.Forms.Grid.Grouping.GridVisibleColumnDescriptor("dcActiveAlarmValue"), New Syncfusion.Windows.Forms.Grid.Grouping.GridVisibleColumnDescriptor("dcInputID")})
        Me.gridAlarms.TableOptions.AllowDragColumns = False
        Me.gridAlarms.TableOptions.AllowDropDownCell = False
        Me.gridAlarms.TableOptions.AllowMultiColumnSort = False
        Me.gridAlarms.TableOptions.AllowSelection = Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Row
        Me.gridAlarms.TableOptions.DrawTextWithGdiInterop = False
        Me.gridAlarms.TableOptions.ListBoxSelectionMode = System.Windows.Forms.SelectionMode.One
        Me.gridAlarms.TableOptions.SelectionBackColor = System.Drawing.Color.Transparent
        Me.gridAlarms.TableOptions.SelectionTextColor = System.Drawing.Color.Black
        Me.gridAlarms.TableOptions.ShowTableRowHeaderAsCoveredRange = True
        Me.gridAlarms.Text = "gridAlarms"
        Me.gridAlarms.ThemesEnabled = False
        Me.gridAlarms.TopLevelGroupOptions.ShowAddNewRecordBeforeDetails = False
        Me.gridAlarms.TopLevelGroupOptions.ShowCaption = False
        Me.gridAlarms.UseOldListChangedHandler = True
        Me.gridAlarms.VersionInfo = "4.201.0.37"
        '
        'GridContextMenuStrip
        '
        Me.GridContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miGridAcknowledge, Me.miGridConfirm, Me.ToolStripSeparator9, Me.miGridReturnToNormalMode, Me.miGridInputDeactivation, Me.ToolStripSeparator10, Me.miGridOpenInputProperty})
        Me.GridContextMenuStrip.Name = "ContextMenuStripEx1"
        Me.GridContextMenuStrip.Size = New System.Drawing.Size(244, 136)
        '
        'miGridAcknowledge
        '
        Me.miGridAcknowledge.Enabled = False
        Me.miGridAcknowledge.Image = CType(resources.GetObject("miGridAcknowledge.Image"), System.Drawing.Image)
        Me.miGridAcknowledge.Name = "miGridAcknowledge"
        Me.miGridAcknowledge.Size = New System.Drawing.Size(243, 24)
        Me.miGridAcknowledge.Text = "&Acknowledge"
        '
        'miGridConfirm
        '
        Me.miGridConfirm.Enabled = False
        Me.miGridConfirm.Image = CType(resources.GetObject("miGridConfirm.Image"), System.Drawing.Image)
        Me.miGridConfirm.Name = "miGridConfirm"
        Me.miGridConfirm.Size = New System.Drawing.Size(243, 24)
        Me.miGridConfirm.Text = "&Confirm"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(240, 6)
        '
        'miGridReturnToNormalMode
        '
        Me.miGridReturnToNormalMode.Image = CType(resources.GetObject("miGridReturnToNormalMode.Image"), System.Drawing.Image)
        Me.miGridReturnToNormalMode.Name = "miGridReturnToNormalMode"
        Me.miGridReturnToNormalMode.Size = New System.Drawing.Size(243, 24)
        Me.miGridReturnToNormalMode.Text = "&Return To Normal Mode "
        '
        'miGridInputDeactivation
        '
        Me.miGridInputDeactivation.Image = CType(resources.GetObject("miGridInputDeactivation.Image"), System.Drawing.Image)
        Me.miGridInputDeactivation.Name = "miGridInputDeactivation"
        Me.miGridInputDeactivation.Size = New System.Drawing.Size(243, 24)
        Me.miGridInputDeactivation.Text = "&Input Deactivation"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(240, 6)
        '
        'miGridOpenInputProperty
        '
        Me.miGridOpenInputProperty.Image = My.Resources.Resources._933_OpenInput
        Me.miGridOpenInputProperty.Name = "miGridOpenInputProperty"
        Me.miGridOpenInputProperty.Size = New System.Drawing.Size(243, 24)
        Me.miGridOpenInputProperty.Text = "&Open Input Properties"
        '
        'PaletteGroupBar1
        '
        Me.PaletteGroupBar1.AllowDrop = True
        Me.PaletteGroupBar1.Controls.Add(Me.PictureBox1)
        Me.PaletteGroupBar1.EditMode = False
        Me.PaletteGroupBar1.Location = New System.Drawing.Point(485, 69)
        Me.PaletteGroupBar1.Name = "PaletteGroupBar1"
        Me.PaletteGroupBar1.PopupClientSize = New System.Drawing.Size(0, 0)
        Me.PaletteGroupBar1.Size = New System.Drawing.Size(75, 23)
        Me.PaletteGroupBar1.TabIndex = 22
        Me.PaletteGroupBar1.Text = "PaletteGroupBar1"
        Me.PaletteGroupBar1.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(-109, -3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(47, 28)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 75
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'glblInstruction
        '
        Me.glblInstruction.BackgroundColor = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.BackwardDiagonal, System.Drawing.Color.FromArgb(CType(CType(189, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(252, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(254, Byte), Integer)))
        Me.glblInstruction.BorderSides = CType((((System.Windows.Forms.Border3DSide.Left Or System.Windows.Forms.Border3DSide.Top) _
                    Or System.Windows.Forms.Border3DSide.Right) _
                    Or System.Windows.Forms.Border3DSide.Bottom), System.Windows.Forms.Border3DSide)
        Me.glblInstruction.BorderStyle = System.Windows.Forms.Border3DStyle.Bump
        Me.glblInstruction.Dock = System.Windows.Forms.DockStyle.Top
        Me.glblInstruction.Location = New System.Drawing.Point(0, 0)
        Me.glblInstruction.Name = "glblInstruction"
        Me.glblInstruction.Size = New System.Drawing.Size(887, 23)
        Me.glblInstruction.TabIndex = 22
        Me.glblInstruction.Text = "Instruction"
        Me.glblInstruction.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rtxtInstruction
        '
        Me.rtxtInstruction.AutoWordSelection = True
        Me.rtxtInstruction.BackColor = System.Drawing.SystemColors.Info
        Me.rtxtInstruction.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtxtInstruction.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.rtxtInstruction.ForeColor = System.Drawing.Color.Red
        Me.rtxtInstruction.Location = New System.Drawing.Point(0, 0)
        Me.rtxtInstruction.Name = "rtxtInstruction"
        Me.rtxtInstruction.Size = New System.Drawing.Size(887, 174)
        Me.rtxtInstruction.TabIndex = 21
        Me.rtxtInstruction.Text = ""
        '
        'InputContextMenuStrip
        '
        Me.InputContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miInputAcknowledge, Me.miInputConfirm, Me.ToolStripSeparator5, Me.miInputDeactivation, Me.miInputReturnToNormalMode, Me.ToolStripSeparator2, Me.miInputOpenProperties})
        Me.InputContextMenuStrip.Name = "ContextMenuStripEx1"
        Me.InputContextMenuStrip.Size = New System.Drawing.Size(244, 136)
        '
        'miInputAcknowledge
        '
        Me.miInputAcknowledge.Enabled = False
        Me.miInputAcknowledge.Image = My.Resources.Resources._1022_Acknowledge
        Me.miInputAcknowledge.Name = "miInputAcknowledge"
        Me.miInputAcknowledge.Size = New System.Drawing.Size(243, 24)
        Me.miInputAcknowledge.Text = "&Acknowledge"
        '
        'miInputConfirm
        '
        Me.miInputConfirm.Enabled = False
        Me.miInputConfirm.Image = My.Resources.Resources._1023_Confirm
        Me.miInputConfirm.Name = "miInputConfirm"
        Me.miInputConfirm.Size = New System.Drawing.Size(243, 24)
        Me.miInputConfirm.Text = "&Confirm"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(240, 6)
        '
        'miInputDeactivation
        '
        Me.miInputDeactivation.Image = CType(resources.GetObject("miInputDeactivation.Image"), System.Drawing.Image)
        Me.miInputDeactivation.Name = "miInputDeactivation"
        Me.miInputDeactivation.Size = New System.Drawing.Size(243, 24)
        Me.miInputDeactivation.Text = "&Input Deactivation"
        '
        'miInputReturnToNormalMode
        '
        Me.miInputReturnToNormalMode.Image = My.Resources.Resources._1032_ActivateInput
        Me.miInputReturnToNormalMode.Name = "miInputReturnToNormalMode"
        Me.miInputReturnToNormalMode.Size = New System.Drawing.Size(243, 24)
        Me.miInputReturnToNormalMode.Text = "&Return To Normal Mode "
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(240, 6)
        '
        'miInputOpenProperties
        '
        Me.miInputOpenProperties.Image = My.Resources.Resources._933_OpenInput
        Me.miInputOpenProperties.Name = "miInputOpenProperties"
        Me.miInputOpenProperties.Size = New System.Drawing.Size(243, 24)
        Me.miInputOpenProperties.Text = "&Open Input Properties"
        '
        'OutputContextMenuStrip
        '
        Me.OutputContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miOutputActivateDuring, Me.ToolStripSeparator6, Me.miOutputActivateContinuously, Me.miOutputDeactivateContinuously, Me.miOutputReturnToNormalMode, Me.ToolStripSeparator11, Me.miOutputOpenProperties})
        Me.OutputContextMenuStrip.Name = "ContextMenuStripEx1"
        Me.OutputContextMenuStrip.Size = New System.Drawing.Size(291, 136)
        '
        'miOutputActivateDuring
        '
        Me.miOutputActivateDuring.Name = "miOutputActivateDuring"
        Me.miOutputActivateDuring.Size = New System.Drawing.Size(290, 24)
        Me.miOutputActivateDuring.Text = "&Activate Relay during 4 Seconds"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(287, 6)
        '
        'miOutputActivateContinuously
        '
        Me.miOutputActivateContinuously.Name = "miOutputActivateContinuously"
        Me.miOutputActivateContinuously.Size = New System.Drawing.Size(290, 24)
        Me.miOutputActivateContinuously.Text = "Activate Relay &Continuously"
        '
        'miOutputDeactivateContinuously
        '
        Me.miOutputDeactivateContinuously.Name = "miOutputDeactivateContinuously"
        Me.miOutputDeactivateContinuously.Size = New System.Drawing.Size(290, 24)
        Me.miOutputDeactivateContinuously.Text = "&Deactivate Relay Continuously"
        '
        'miOutputReturnToNormalMode
        '
        Me.miOutputReturnToNormalMode.Name = "miOutputReturnToNormalMode"
        Me.miOutputReturnToNormalMode.Size = New System.Drawing.Size(290, 24)
        Me.miOutputReturnToNormalMode.Text = "&Return Relay To Normal Mode"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(287, 6)
        '
        'miOutputOpenProperties
        '
        Me.miOutputOpenProperties.Image = My.Resources.Resources._936_OpenOutput
        Me.miOutputOpenProperties.Name = "miOutputOpenProperties"
        Me.miOutputOpenProperties.Size = New System.Drawing.Size(290, 24)
        Me.miOutputOpenProperties.Text = "&Open Relay Properties"
        '
        'ControllerContextMenuStrip
        '
        Me.ControllerContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miControllerOpenProperties})
        Me.ControllerContextMenuStrip.Name = "ContextMenuStripEx1"
        Me.ControllerContextMenuStrip.Size = New System.Drawing.Size(260, 28)
        '
        'miControllerOpenProperties
        '
        Me.miControllerOpenProperties.Name = "miControllerOpenProperties"
        Me.miControllerOpenProperties.Size = New System.Drawing.Size(259, 24)
        Me.miControllerOpenProperties.Text = " &Open Controller Properties"
        '
        'DoorContextMenuStrip
        '
        Me.DoorContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miDoorAcknowledge, Me.miDoorConfirm, Me.ToolStripSeparator1, Me.miDoorInputDeactivation, Me.miDoorReturnInputToNormalMode, Me.ToolStripSeparator4, Me.miDoorActivateOutputDuring, Me.ToolStripSeparator3, Me.miDoorActivateOutputContinuously, Me.miDoorDeactivateOutputContinuously, Me.miDoorReturnOutputToNormalMode, Me.ToolStripSeparator12, Me.miDoorOpenReaderProperty})
        Me.DoorContextMenuStrip.Name = "ContextMenuStripEx1"
        Me.DoorContextMenuStrip.Size = New System.Drawing.Size(282, 244)
        '
        'miDoorAcknowledge
        '
        Me.miDoorAcknowledge.Enabled = False
        Me.miDoorAcknowledge.Image = CType(resources.GetObject("miDoorAcknowledge.Image"), System.Drawing.Image)
        Me.miDoorAcknowledge.Name = "miDoorAcknowledge"
        Me.miDoorAcknowledge.Size = New System.Drawing.Size(281, 24)
        Me.miDoorAcknowledge.Text = "&Acknowledge"
        '
        'miDoorConfirm
        '
        Me.miDoorConfirm.Enabled = False
        Me.miDoorConfirm.Image = CType(resources.GetObject("miDoorConfirm.Image"), System.Drawing.Image)
        Me.miDoorConfirm.Name = "miDoorConfirm"
        Me.miDoorConfirm.Size = New System.Drawing.Size(281, 24)
        Me.miDoorConfirm.Text = "&Confirm"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(278, 6)
        '
        'miDoorInputDeactivation
        '
        Me.miDoorInputDeactivation.Image = CType(resources.GetObject("miDoorInputDeactivation.Image"), System.Drawing.Image)
        Me.miDoorInputDeactivation.Name = "miDoorInputDeactivation"
        Me.miDoorInputDeactivation.Size = New System.Drawing.Size(281, 24)
        Me.miDoorInputDeactivation.Text = "&Input Deactivation"
        '
        'miDoorReturnInputToNormalMode
        '
        Me.miDoorReturnInputToNormalMode.Image = My.Resources.Resources._1032_ActivateInput
        Me.miDoorReturnInputToNormalMode.Name = "miDoorReturnInputToNormalMode"
        Me.miDoorReturnInputToNormalMode.Size = New System.Drawing.Size(281, 24)
        Me.miDoorReturnInputToNormalMode.Text = "&Return Input To Normal Mode "
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(278, 6)
        '
        'miDoorActivateOutputDuring
        '
        Me.miDoorActivateOutputDuring.Name = "miDoorActivateOutputDuring"
        Me.miDoorActivateOutputDuring.Size = New System.Drawing.Size(281, 24)
        Me.miDoorActivateOutputDuring.Text = "Activate Relay during 4 sec"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(278, 6)
        '
        'miDoorActivateOutputContinuously
        '
        Me.miDoorActivateOutputContinuously.Name = "miDoorActivateOutputContinuously"
        Me.miDoorActivateOutputContinuously.Size = New System.Drawing.Size(281, 24)
        Me.miDoorActivateOutputContinuously.Text = "Activate Relay &Continuously"
        '
        'miDoorDeactivateOutputContinuously
        '
        Me.miDoorDeactivateOutputContinuously.Name = "miDoorDeactivateOutputContinuously"
        Me.miDoorDeactivateOutputContinuously.Size = New System.Drawing.Size(281, 24)
        Me.miDoorDeactivateOutputContinuously.Text = "&Deactivate Relay Continuously"
        '
        'miDoorReturnOutputToNormalMode
        '
        Me.miDoorReturnOutputToNormalMode.Name = "miDoorReturnOutputToNormalMode"
        Me.miDoorReturnOutputToNormalMode.Size = New System.Drawing.Size(281, 24)
        Me.miDoorReturnOutputToNormalMode.Text = "Return &Relay To Normal Mode"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(278, 6)
        '
        'miDoorOpenReaderProperty
        '
        Me.miDoorOpenReaderProperty.Image = My.Resources.Resources._932_OpenReader
        Me.miDoorOpenReaderProperty.Name = "miDoorOpenReaderProperty"
        Me.miDoorOpenReaderProperty.Size = New System.Drawing.Size(281, 24)
        Me.miDoorOpenReaderProperty.Text = "Open &Reader Property"
        '
        'CameraContextMenuStrip
        '
        Me.CameraContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miCameraActivate, Me.ToolStripSeparator7, Me.miCameraOpenProperties})
        Me.CameraContextMenuStrip.Name = "ContextMenuStripEx1"
        Me.CameraContextMenuStrip.Size = New System.Drawing.Size(241, 58)
        '
        'miCameraActivate
        '
        Me.miCameraActivate.Name = "miCameraActivate"
        Me.miCameraActivate.Size = New System.Drawing.Size(240, 24)
        Me.miCameraActivate.Text = "&Activate Camera"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(237, 6)
        '
        'miCameraOpenProperties
        '
        Me.miCameraOpenProperties.Image = My.Resources.Resources._930_LauchVideo
        Me.miCameraOpenProperties.Name = "miCameraOpenProperties"
        Me.miCameraOpenProperties.Size = New System.Drawing.Size(240, 24)
        Me.miCameraOpenProperties.Text = "Open Camera Properties"
        '
        'NetworkContextMenuStrip
        '
        Me.NetworkContextMenuStrip.Enabled = False
        Me.NetworkContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miNetworkOpenProperties})
        Me.NetworkContextMenuStrip.Name = "ContextMenuStripEx1"
        Me.NetworkContextMenuStrip.Size = New System.Drawing.Size(250, 28)
        '
        'miNetworkOpenProperties
        '
        Me.miNetworkOpenProperties.Enabled = False
        Me.miNetworkOpenProperties.Name = "miNetworkOpenProperties"
        Me.miNetworkOpenProperties.Size = New System.Drawing.Size(249, 24)
        Me.miNetworkOpenProperties.Text = " &Open Network Properties"
        '
        'MapContextMenuStrip
        '
        Me.MapContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miMapOpen, Me.ToolStripSeparator8, Me.miMapOpenProperties})
        Me.MapContextMenuStrip.Name = "ContextMenuStripEx1"
        Me.MapContextMenuStrip.Size = New System.Drawing.Size(220, 58)
        '
        'miMapOpen
        '
        Me.miMapOpen.Image = My.Resources.Resources._1031_JumpMap
        Me.miMapOpen.Name = "miMapOpen"
        Me.miMapOpen.Size = New System.Drawing.Size(219, 24)
        Me.miMapOpen.Text = "&Open Map"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(216, 6)
        '
        'miMapOpenProperties
        '
        Me.miMapOpenProperties.Image = My.Resources.Resources._1026_Map
        Me.miMapOpenProperties.Name = "miMapOpenProperties"
        Me.miMapOpenProperties.Size = New System.Drawing.Size(219, 24)
        Me.miMapOpenProperties.Text = "Open Map &Properties"
        '
        'InputsGroupContextMenuStrip
        '
        Me.InputsGroupContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miInputsGroupOpenProperties})
        Me.InputsGroupContextMenuStrip.Name = "ContextMenuStripEx1"
        Me.InputsGroupContextMenuStrip.Size = New System.Drawing.Size(271, 28)
        '
        'miInputsGroupOpenProperties
        '
        Me.miInputsGroupOpenProperties.Image = My.Resources.Resources._933_OpenInput
        Me.miInputsGroupOpenProperties.Name = "miInputsGroupOpenProperties"
        Me.miInputsGroupOpenProperties.Size = New System.Drawing.Size(270, 24)
        Me.miInputsGroupOpenProperties.Text = "&Open InputsGroup Properties"
        '
        'FreeContextMenuStrip
        '
        Me.FreeContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miFreeDoubleClickOption})
        Me.FreeContextMenuStrip.Name = "ContextMenuStripEx1"
        Me.FreeContextMenuStrip.Size = New System.Drawing.Size(213, 28)
        '
        'miFreeDoubleClickOption
        '
        Me.miFreeDoubleClickOption.Name = "miFreeDoubleClickOption"
        Me.miFreeDoubleClickOption.Size = New System.Drawing.Size(212, 24)
        Me.miFreeDoubleClickOption.Text = "Double Click Option"
        '
        'TimerBlink
        '
        Me.TimerBlink.Interval = 1000
        '
        'TimerGrid
        '
        Me.TimerGrid.Interval = 1000
        '
        'gradientPanel2
        '
        Me.gradientPanel2.BackgroundColor = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.BackwardDiagonal, System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer)))
        Me.gradientPanel2.Border3DStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.gradientPanel2.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.gradientPanel2.BorderSingle = System.Windows.Forms.ButtonBorderStyle.None
        Me.gradientPanel2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gradientPanel2.Controls.Add(Me.label1)
        Me.gradientPanel2.Controls.Add(Me.textBoxExt1)
        Me.gradientPanel2.Controls.Add(Me.label2)
        Me.gradientPanel2.Controls.Add(Me.comboBoxAdv2)
        Me.gradientPanel2.Controls.Add(Me.searchButtonAdv)
        Me.gradientPanel2.Location = New System.Drawing.Point(2, 28)
        Me.gradientPanel2.Name = "gradientPanel2"
        Me.gradientPanel2.Size = New System.Drawing.Size(163, 125)
        Me.gradientPanel2.TabIndex = 0
        '
        'label1
        '
        Me.label1.BackColor = System.Drawing.Color.Transparent
        Me.label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label1.Location = New System.Drawing.Point(5, 12)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(64, 16)
        Me.label1.TabIndex = 0
        Me.label1.Text = "Keywords:"
        '
        'textBoxExt1
        '
        Me.textBoxExt1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.textBoxExt1.Location = New System.Drawing.Point(74, 10)
        Me.textBoxExt1.Name = "textBoxExt1"
        Me.textBoxExt1.OverflowIndicatorToolTipText = Nothing
        Me.textBoxExt1.Size = New System.Drawing.Size(84, 22)
        Me.textBoxExt1.TabIndex = 5
        '
        'label2
        '
        Me.label2.BackColor = System.Drawing.Color.Transparent
        Me.label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label2.Location = New System.Drawing.Point(3, 35)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(64, 16)
        Me.label2.TabIndex = 2
        Me.label2.Text = "Category:"
        '
        'comboBoxAdv2
        '
        Me.comboBoxAdv2.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.comboBoxAdv2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBoxAdv2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboBoxAdv2.IgnoreThemeBackground = True
        Me.comboBoxAdv2.Location = New System.Drawing.Point(72, 32)
        Me.comboBoxAdv2.Name = "comboBoxAdv2"
        Me.comboBoxAdv2.Size = New System.Drawing.Size(87, 21)
        Me.comboBoxAdv2.Style = Syncfusion.Windows.Forms.VisualStyle.Office2007Black
        Me.comboBoxAdv2.TabIndex = 6
        '
        'searchButtonAdv
        '
        Me.searchButtonAdv.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Office2007
        Me.searchButtonAdv.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.searchButtonAdv.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.searchButtonAdv.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.searchButtonAdv.Location = New System.Drawing.Point(41, 56)
        Me.searchButtonAdv.Name = "searchButtonAdv"
        Me.searchButtonAdv.Size = New System.Drawing.Size(80, 23)
        Me.searchButtonAdv.TabIndex = 7
        Me.searchButtonAdv.Text = "Search"
        Me.searchButtonAdv.UseVisualStyle = True
        '
        'GradientPanel3
        '
        Me.GradientPanel3.BackgroundColor = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.BackwardDiagonal, System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer)))
        Me.GradientPanel3.Border3DStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.GradientPanel3.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.GradientPanel3.BorderSingle = System.Windows.Forms.ButtonBorderStyle.None
        Me.GradientPanel3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GradientPanel3.Controls.Add(Me.Label5)
        Me.GradientPanel3.Controls.Add(Me.TextBoxExt3)
        Me.GradientPanel3.Controls.Add(Me.Label6)
        Me.GradientPanel3.Controls.Add(Me.ComboBoxAdv1)
        Me.GradientPanel3.Controls.Add(Me.ButtonAdv2)
        Me.GradientPanel3.Location = New System.Drawing.Point(2, 28)
        Me.GradientPanel3.Name = "GradientPanel3"
        Me.GradientPanel3.Size = New System.Drawing.Size(163, 125)
        Me.GradientPanel3.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(5, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 16)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Keywords:"
        '
        'TextBoxExt3
        '
        Me.TextBoxExt3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxExt3.Location = New System.Drawing.Point(74, 10)
        Me.TextBoxExt3.Name = "TextBoxExt3"
        Me.TextBoxExt3.OverflowIndicatorToolTipText = Nothing
        Me.TextBoxExt3.Size = New System.Drawing.Size(84, 22)
        Me.TextBoxExt3.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(3, 35)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 16)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Category:"
        '
        'ComboBoxAdv1
        '
        Me.ComboBoxAdv1.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.ComboBoxAdv1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxAdv1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxAdv1.IgnoreThemeBackground = True
        Me.ComboBoxAdv1.Location = New System.Drawing.Point(72, 32)
        Me.ComboBoxAdv1.Name = "ComboBoxAdv1"
        Me.ComboBoxAdv1.Size = New System.Drawing.Size(87, 21)
        Me.ComboBoxAdv1.Style = Syncfusion.Windows.Forms.VisualStyle.Office2007Black
        Me.ComboBoxAdv1.TabIndex = 6
        '
        'ButtonAdv2
        '
        Me.ButtonAdv2.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Office2007
        Me.ButtonAdv2.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.ButtonAdv2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.ButtonAdv2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonAdv2.Location = New System.Drawing.Point(41, 56)
        Me.ButtonAdv2.Name = "ButtonAdv2"
        Me.ButtonAdv2.Size = New System.Drawing.Size(80, 23)
        Me.ButtonAdv2.TabIndex = 7
        Me.ButtonAdv2.Text = "Search"
        Me.ButtonAdv2.UseVisualStyle = True
        '
        'GradientPanel4
        '
        Me.GradientPanel4.BackgroundColor = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.BackwardDiagonal, System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer)))
        Me.GradientPanel4.Border3DStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.GradientPanel4.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.GradientPanel4.BorderSingle = System.Windows.Forms.ButtonBorderStyle.None
        Me.GradientPanel4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GradientPanel4.Controls.Add(Me.Label7)
        Me.GradientPanel4.Controls.Add(Me.TextBoxExt4)
        Me.GradientPanel4.Controls.Add(Me.Label8)
        Me.GradientPanel4.Controls.Add(Me.ComboBoxAdv3)
        Me.GradientPanel4.Controls.Add(Me.ButtonAdv3)
        Me.GradientPanel4.Location = New System.Drawing.Point(2, 28)
        Me.GradientPanel4.Name = "GradientPanel4"
        Me.GradientPanel4.Size = New System.Drawing.Size(163, 125)
        Me.GradientPanel4.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(5, 12)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 16)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Keywords:"
        '
        'TextBoxExt4
        '
        Me.TextBoxExt4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxExt4.Location = New System.Drawing.Point(74, 10)
        Me.TextBoxExt4.Name = "TextBoxExt4"
        Me.TextBoxExt4.OverflowIndicatorToolTipText = Nothing
        Me.TextBoxExt4.Size = New System.Drawing.Size(84, 22)
        Me.TextBoxExt4.TabIndex = 5
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(3, 35)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 16)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Category:"
        '
        'ComboBoxAdv3
        '
        Me.ComboBoxAdv3.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.ComboBoxAdv3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxAdv3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxAdv3.IgnoreThemeBackground = True
        Me.ComboBoxAdv3.Location = New System.Drawing.Point(72, 32)
        Me.ComboBoxAdv3.Name = "ComboBoxAdv3"
        Me.ComboBoxAdv3.Size = New System.Drawing.Size(87, 21)
        Me.ComboBoxAdv3.Style = Syncfusion.Windows.Forms.VisualStyle.Office2007Black
        Me.ComboBoxAdv3.TabIndex = 6
        '
        'ButtonAdv3
        '
        Me.ButtonAdv3.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Office2007
        Me.ButtonAdv3.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.ButtonAdv3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.ButtonAdv3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonAdv3.Location = New System.Drawing.Point(41, 56)
        Me.ButtonAdv3.Name = "ButtonAdv3"
        Me.ButtonAdv3.Size = New System.Drawing.Size(80, 23)
        Me.ButtonAdv3.TabIndex = 7
        Me.ButtonAdv3.Text = "Search"
        Me.ButtonAdv3.UseVisualStyle = True
        '
        'GradientPanel5
        '
        Me.GradientPanel5.BackgroundColor = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.BackwardDiagonal, System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer)))
        Me.GradientPanel5.Border3DStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.GradientPanel5.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.GradientPanel5.BorderSingle = System.Windows.Forms.ButtonBorderStyle.None
        Me.GradientPanel5.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GradientPanel5.Controls.Add(Me.Label9)
        Me.GradientPanel5.Controls.Add(Me.TextBoxExt5)
        Me.GradientPanel5.Controls.Add(Me.Label10)
        Me.GradientPanel5.Controls.Add(Me.ComboBoxAdv4)
        Me.GradientPanel5.Controls.Add(Me.ButtonAdv4)
        Me.GradientPanel5.Location = New System.Drawing.Point(2, 28)
        Me.GradientPanel5.Name = "GradientPanel5"
        Me.GradientPanel5.Size = New System.Drawing.Size(163, 125)
        Me.GradientPanel5.TabIndex = 0
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(5, 12)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 16)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Keywords:"
        '
        'TextBoxExt5
        '
        Me.TextBoxExt5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxExt5.Location = New System.Drawing.Point(74, 10)
        Me.TextBoxExt5.Name = "TextBoxExt5"
        Me.TextBoxExt5.OverflowIndicatorToolTipText = Nothing
        Me.TextBoxExt5.Size = New System.Drawing.Size(84, 22)
        Me.TextBoxExt5.TabIndex = 5
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(3, 35)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(64, 16)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Category:"
        '
        'ComboBoxAdv4
        '
        Me.ComboBoxAdv4.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.ComboBoxAdv4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxAdv4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxAdv4.IgnoreThemeBackground = True
        Me.ComboBoxAdv4.Location = New System.Drawing.Point(72, 32)
        Me.ComboBoxAdv4.Name = "ComboBoxAdv4"
        Me.ComboBoxAdv4.Size = New System.Drawing.Size(87, 21)
        Me.ComboBoxAdv4.Style = Syncfusion.Windows.Forms.VisualStyle.Office2007Black
        Me.ComboBoxAdv4.TabIndex = 6
        '
        'ButtonAdv4
        '
        Me.ButtonAdv4.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Office2007
        Me.ButtonAdv4.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.ButtonAdv4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.ButtonAdv4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonAdv4.Location = New System.Drawing.Point(41, 56)
        Me.ButtonAdv4.Name = "ButtonAdv4"
        Me.ButtonAdv4.Size = New System.Drawing.Size(80, 23)
        Me.ButtonAdv4.TabIndex = 7
        Me.ButtonAdv4.Text = "Search"
        Me.ButtonAdv4.UseVisualStyle = True
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1028, 672)
        Me.Controls.Add(Me.splitContainerAdv2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Active Alarms "
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.diagram1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.document, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitContainerAdv1.Panel1.ResumeLayout(False)
        Me.splitContainerAdv1.Panel2.ResumeLayout(False)
        CType(Me.splitContainerAdv1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitContainerAdv1.ResumeLayout(False)
        CType(Me.XpTaskBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XpTaskBar1.ResumeLayout(False)
        Me.taskBarBoxSearch.ResumeLayout(False)
        Me.taskBarBoxSearch.PerformLayout()
        CType(Me.GradientPanelSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GradientPanelSearch.ResumeLayout(False)
        CType(Me.cboSearchType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gpnlOverview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpnlOverview.ResumeLayout(False)
        Me.gpnlOverview.PerformLayout()
        Me.overviewControl1.ResumeLayout(False)
        Me.overviewControl1.PerformLayout()
        CType(Me.gpnlLayers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpnlLayers.ResumeLayout(False)
        CType(Me.mainFrameBarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.biComboMaps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboMagnification, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxBarItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.biComboSearchValues, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxBarItem2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitContainerAdv2.Panel1.ResumeLayout(False)
        Me.splitContainerAdv2.Panel2.ResumeLayout(False)
        CType(Me.splitContainerAdv2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitContainerAdv2.ResumeLayout(False)
        Me.SplitContainerAdv3.Panel1.ResumeLayout(False)
        Me.SplitContainerAdv3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerAdv3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerAdv3.ResumeLayout(False)
        CType(Me.gridAlarms, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GridContextMenuStrip.ResumeLayout(False)
        CType(Me.PaletteGroupBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PaletteGroupBar1.ResumeLayout(False)
        Me.PaletteGroupBar1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.InputContextMenuStrip.ResumeLayout(False)
        Me.OutputContextMenuStrip.ResumeLayout(False)
        Me.ControllerContextMenuStrip.ResumeLayout(False)
        Me.DoorContextMenuStrip.ResumeLayout(False)
        Me.CameraContextMenuStrip.ResumeLayout(False)
        Me.NetworkContextMenuStrip.ResumeLayout(False)
        Me.MapContextMenuStrip.ResumeLayout(False)
        Me.InputsGroupContextMenuStrip.ResumeLayout(False)
        Me.FreeContextMenuStrip.ResumeLayout(False)
        CType(Me.gradientPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gradientPanel2.ResumeLayout(False)
        Me.gradientPanel2.PerformLayout()
        CType(Me.textBoxExt1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.comboBoxAdv2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GradientPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GradientPanel3.ResumeLayout(False)
        Me.GradientPanel3.PerformLayout()
        CType(Me.TextBoxExt3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxAdv1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GradientPanel4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GradientPanel4.ResumeLayout(False)
        Me.GradientPanel4.PerformLayout()
        CType(Me.TextBoxExt4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxAdv3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GradientPanel5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GradientPanel5.ResumeLayout(False)
        Me.GradientPanel5.PerformLayout()
        CType(Me.TextBoxExt5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxAdv4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
