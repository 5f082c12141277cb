Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents mainFrameBarManager1 As Syncfusion.Windows.Forms.Tools.XPMenus.MainFrameBarManager
    Friend WithEvents mainBar As Syncfusion.Windows.Forms.Tools.XPMenus.Bar
    Friend WithEvents pbiOpenMap As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
    Friend WithEvents biSaveMap As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents pbiMapMaintenance As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
    Friend WithEvents biUnallocateAllSymbols As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biUnallocateSelectedSymbols As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biRemoveAllSymbols As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biInitializeNetworksDiagram As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents pbiLibrary As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
    Friend WithEvents biNewLibrary As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biSaveLibrary As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biCloseLibrary As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents pbiOpenLibrary As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
    Friend WithEvents biAddToLibrary As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents PaletteGroupBar1 As Syncfusion.Windows.Forms.Diagram.Controls.PaletteGroupBar
    Friend WithEvents propertyEditor1 As Syncfusion.Windows.Forms.Diagram.Controls.PropertyEditor

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.mainFrameBarManager1 = New Syncfusion.Windows.Forms.Tools.XPMenus.MainFrameBarManager(Me)
        Me.mainBar = New Syncfusion.Windows.Forms.Tools.XPMenus.Bar(Me.mainFrameBarManager1, "MainMenu")
        Me.pbiOpenMap = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.biSaveMap = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.pbiMapMaintenance = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.biUnallocateAllSymbols = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biUnallocateSelectedSymbols = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biRemoveAllSymbols = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biInitializeNetworksDiagram = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.pbiLibrary = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.biNewLibrary = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biSaveLibrary = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biCloseLibrary = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.pbiOpenLibrary = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.biAddToLibrary = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.PaletteGroupBar1 = New Syncfusion.Windows.Forms.Diagram.Controls.PaletteGroupBar(Me.components)
        Me.propertyEditor1 = New Syncfusion.Windows.Forms.Diagram.Controls.PropertyEditor(Me.components)
        CType(Me.mainFrameBarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PaletteGroupBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mainFrameBarManager1
        '
        Me.mainFrameBarManager1.Bars.Add(Me.mainBar)
        Me.mainFrameBarManager1.Categories.Add("MainMenu")
        Me.mainFrameBarManager1.EnableCustomizing = False
        Me.mainFrameBarManager1.Form = Me
        Me.mainFrameBarManager1.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.pbiOpenMap, Me.biSaveMap, Me.pbiMapMaintenance, Me.biUnallocateAllSymbols, Me.biUnallocateSelectedSymbols, Me.biRemoveAllSymbols, Me.biInitializeNetworksDiagram, Me.pbiLibrary, Me.biNewLibrary, Me.biSaveLibrary, Me.biCloseLibrary, Me.pbiOpenLibrary, Me.biAddToLibrary})
        '
        'mainBar
        '
        Me.mainBar.BarName = "MainMenu"
        Me.mainBar.Caption = "MainMenu"
        Me.mainBar.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.pbiOpenMap, Me.biSaveMap, Me.pbiMapMaintenance, Me.pbiLibrary})
        Me.mainBar.Manager = Me.mainFrameBarManager1
        '
        'pbiOpenMap: one item per map of DDSMapDiagram.MapsList, added at load
        '
        Me.pbiOpenMap.Text = "Maps"
        '
        'biSaveMap: enabled by the map window when its map changes
        '
        Me.biSaveMap.Text = "Save map"
        Me.biSaveMap.Enabled = False
        '
        'pbiMapMaintenance
        '
        Me.pbiMapMaintenance.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.biUnallocateAllSymbols, Me.biUnallocateSelectedSymbols, Me.biRemoveAllSymbols, Me.biInitializeNetworksDiagram})
        Me.pbiMapMaintenance.Text = "Map"
        Me.biUnallocateAllSymbols.Text = "Unallocate all symbols"
        Me.biUnallocateSelectedSymbols.Text = "Unallocate selected symbols"
        Me.biRemoveAllSymbols.Text = "Remove all symbols"
        Me.biInitializeNetworksDiagram.Text = "Initialize networks diagram"
        '
        'pbiLibrary
        '
        Me.pbiLibrary.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.biNewLibrary, Me.pbiOpenLibrary, Me.biAddToLibrary, Me.biSaveLibrary, Me.biCloseLibrary})
        Me.pbiLibrary.Text = "Library"
        Me.biNewLibrary.Text = "New user library"
        Me.biSaveLibrary.Text = "Save user library"
        Me.biCloseLibrary.Text = "Close user library"
        Me.pbiOpenLibrary.Text = "Open user library"
        Me.biAddToLibrary.Text = "Add selected symbols to the library"
        '
        'PaletteGroupBar1
        '
        Me.PaletteGroupBar1.AllowDrop = True
        Me.PaletteGroupBar1.Dock = System.Windows.Forms.DockStyle.Left
        Me.PaletteGroupBar1.Name = "PaletteGroupBar1"
        Me.PaletteGroupBar1.Size = New System.Drawing.Size(200, 600)
        Me.PaletteGroupBar1.TabIndex = 0
        '
        'propertyEditor1
        '
        Me.propertyEditor1.Dock = System.Windows.Forms.DockStyle.Right
        Me.propertyEditor1.Name = "propertyEditor1"
        Me.propertyEditor1.Size = New System.Drawing.Size(220, 600)
        Me.propertyEditor1.TabIndex = 1
        '
        'frmMain
        '
        Me.ClientSize = New System.Drawing.Size(1024, 700)
        Me.Controls.Add(Me.propertyEditor1)
        Me.Controls.Add(Me.PaletteGroupBar1)
        Me.IsMdiContainer = True
        Me.Name = "frmMain"
        Me.Text = "Position"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.PaletteGroupBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mainFrameBarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace
