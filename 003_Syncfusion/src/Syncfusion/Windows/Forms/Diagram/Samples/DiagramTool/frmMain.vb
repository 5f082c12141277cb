Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms.Tools.XPMenus

Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

''' <summary>
''' The map designer's main window: an MDI container whose children are the maps (SymbolForm), with
''' the palettes on the left and the property editor on the right. It holds what every other class
''' reads from it: the error reporter, the translation, the user and the two connections.
''' </summary>
Partial Public Class frmMain

    ''' <summary>
    ''' AUTSCN.Menu of this screen, for IsExistReadWriteScreenModeInAuthLevel (the runtime's Active
    ''' Alarms screen is 24).
    ''' </summary>
    Private Const POSITION_SCREEN_ID As Long = 25

#Region "Shared with the other classes"
    Public Shared objComOper As DDSComOper
    Public Shared ObjTranslation As DDSTranslation
    Public Shared UserID As Long
    Public Shared AppUserID As Long
    Public Shared UserName As String
    Public Shared DBConnection As OleDbConnection
    Public Shared uniqueConnectionParam As OleDbConnection
    ''' <summary>True while a map window shows a modal dialog: the idle refresh below then waits.</summary>
    Public Shared IsApplicationIdleSuspend As Boolean
#End Region

    Private Shared ActiveMap As SymbolForm
    Private ddsErrContext As String
    Private messageDDSErrContext As String
    Private prvCommandLine As String
    Private objIni As DotNetTools.Ini
    Private objCommandLine As DDSCommandLineAndAuthorization
    Private UserAuthorization As DDSCommandLineAndAuthorization.UserAuthorizationTypes
    Private AppLang As String
    Private UserSocsArrList As ArrayList
    Private UserModesArrList As ArrayList
    Private UserServersArrList As ArrayList
    ''' <summary>The user's maps, for the map list; each open map gets its own DDSMapDiagram in its Tag.</summary>
    Public objMapDiagram As DDSMapDiagram

    Public Sub New()
        Me.New(Command())
        ' A second start of the program ends here, before its window is raised.
        Call New WELDAVIKUser32().ValidateUniqueInstance()
    End Sub

    ''' <summary>CommandLine as DDSCommandLineAndAuthorization reads it: "application,language,user,user name".</summary>
    Public Sub New(ByVal CommandLine As String)
        InitializeComponent()
        prvCommandLine = CommandLine
    End Sub

    Public ReadOnly Property PropertyEditor() As Syncfusion.Windows.Forms.Diagram.Controls.PropertyEditor
        Get
            Return propertyEditor1
        End Get
    End Property

#Region "Start"
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Cursor = Cursors.WaitCursor
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            ' The error reporter comes first: every other class takes it from here when it is built.
            objComOper = New DDSComOper()

            ' A rejected command line has been reported; the program ends, as the runtime does.
            objCommandLine = New DDSCommandLineAndAuthorization()
            If Not objCommandLine.ParseCommandLine(prvCommandLine, UserAuthorization, AppLang, AppUserID, UserName) Then
                End
            End If
            UserID = AppUserID

            objIni = New DotNetTools.Ini
            Dim objDB As New DDSDB
            DBConnection = objDB.OpenConnection(objIni.ConnectionString)
            uniqueConnectionParam = objDB.OpenConnection(objIni.ParamConnectionString)

            ObjTranslation = New DDSTranslation
            Me.Text = Me.Text & " " & ObjTranslation.VERSION & " " & My.Application.Info.Version.ToString

            ' A user with no site is reported here and by DDSMapDiagram; the map list then stays empty.
            If Not objDB.GetUserSocsAndModes(UserSocsArrList, UserModesArrList, UserServersArrList, objIni.MultiSite) Then
                objComOper.SendErrorToAm5("0", "GetUserSocsAndModes() failure!", ddsErrContext)
            End If
            objMapDiagram = New DDSMapDiagram(objIni.MultiSite, UserSocsArrList, UserModesArrList, UserServersArrList)
            FillMapsList()

            For Each PaletteName As String In DDSPalette.arrDefaultDisplayedPalettes
                DDSPalette.LoadPalette(PaletteName, PaletteGroupBar1, True)
            Next
            FillLibrariesList()

            If objMapDiagram.GetDefaultMapName IsNot Nothing Then
                OpenMap(objMapDiagram.GetDefaultMapName)
            End If

            AddHandler System.Windows.Forms.Application.Idle, AddressOf Application_Idle
        Catch ex As Exception
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>One item under Maps for each map of the user's sites whose file exists.</summary>
    Private Sub FillMapsList()
        pbiOpenMap.Items.Clear()
        If objMapDiagram.MapsList Is Nothing Then Exit Sub
        For Each MapName As String In objMapDiagram.MapsList
            Dim biMap As New BarItem
            biMap.Text = MapName
            AddHandler biMap.Click, AddressOf biMap_Click
            pbiOpenMap.Items.Add(biMap)
            mainFrameBarManager1.Items.Add(biMap)
        Next
    End Sub
#End Region

#Region "Maps"
    ''' <summary>
    ''' Opens the map in a new window: its diagram file &lt;MapID&gt;.edd, the map image as background,
    ''' the size of that image, and the tags checked against the database. The window is read-only
    ''' when the user's mode for the map's site, or the user's right on this screen, says so.
    ''' </summary>
    Public Function OpenMap(ByVal MapName As String) As SymbolForm
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            Dim MapDiagram As New DDSMapDiagram(objIni.MultiSite, UserSocsArrList, UserModesArrList, UserServersArrList)
            MapDiagram.MapName = MapName
            Dim ObjPositionSymbol As DDSPositionSymbol = Nothing
            Dim MapForm As New SymbolForm(ObjPositionSymbol, biSaveMap, MapDiagram.MapFolderPath, objIni, ObjTranslation, MapDiagram, UserID)
            MapForm.MdiParent = Me
            MapForm.MapName = MapName
            MapForm.Tag = MapDiagram
            MapForm.WindowState = FormWindowState.Maximized
            ' Shown first: its Load builds the DDSModel that the tag check below reports through.
            MapForm.Show()

            If IO.File.Exists(MapDiagram.MapFolderPath & MapDiagram.DiagramName) Then
                MapForm.Diagram.LoadBinary(MapDiagram.MapFolderPath & MapDiagram.DiagramName)
            End If
            ' Read through a stream: the file name is in the program's own (Windows) form.
            Dim MapImage As Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(MapDiagram.MapFileName)))
            MapForm.Diagram.Model.BackgroundStyle.Type = FillStyleType.Texture
            MapForm.Diagram.Model.BackgroundStyle.TextureWrapMode = Drawing2D.WrapMode.Clamp
            MapForm.Diagram.Model.BackgroundStyle.Texture = MapImage
            MapDiagram.OptimizeMapSize(MapForm.Diagram.Model, MapImage.Height, MapImage.Width)
            DDSModel.ResetTagOfNotFoundMapSymbols(MapForm.Diagram.Model)

            If Not IsMapWritable(MapDiagram) Then
                MapDiagram.MapMode = DDSMapDiagram.ModeTypes.ReadOnlyMode
                For Each MapNode As Node In MapForm.Diagram.Model.Nodes
                    MapNode.EditStyle.Enabled = False
                Next
                MapForm.Diagram.AllowDrop = False
            End If
            ActiveMap = MapForm
            Return MapForm
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>Also read-only: a map holding links to maps of sites that are not the user's.</summary>
    Private Function IsMapWritable(ByVal MapDiagram As DDSMapDiagram) As Boolean
        Return UserAuthorization = DDSCommandLineAndAuthorization.UserAuthorizationTypes.ReadWriteAuthorization AndAlso _
            objCommandLine.IsExistReadWriteScreenModeInAuthLevel(POSITION_SCREEN_ID, MapDiagram.MapMode) AndAlso _
            objCommandLine.IsUserAuthorizedForMapSymbols(UserSocsArrList, MapDiagram.MapID)
    End Function

    ''' <summary>A map already open is brought to the front rather than opened twice.</summary>
    Private Sub biMap_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            For Each MapForm As Form In Me.MdiChildren
                If TypeOf MapForm Is SymbolForm AndAlso CType(MapForm, SymbolForm).MapName = CType(sender, BarItem).Text Then
                    MapForm.Activate()
                    Exit Sub
                End If
            Next
            OpenMap(CType(sender, BarItem).Text)
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Private Sub biSaveMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biSaveMap.Click
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If ActiveMap Is Nothing Then Exit Sub
            If ActiveMap.SaveDiagramFile(CType(ActiveMap.Tag, DDSMapDiagram).MapFolderPath) Then biSaveMap.Enabled = False
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Called by a map window when a symbol is deleted: its position row goes (and, for a symbol
    ''' made on the fly, its symbol row), and the map file is saved without its deleted nodes.
    ''' </summary>
    Public Shared Sub RemoveSymbolAndSaveDiagramFile(ByVal ObjPositionSymbol As DDSPositionSymbol)
        Try
            With ObjPositionSymbol
                If .SymbolPositionTagID > 0 Then .RemoveSymbolFromPositionTableByPositionTag(.SymbolPositionTagID)
                If .ObjSymbol.PaletteName Is Nothing OrElse .ObjSymbol.PaletteName = DDSPalette.PALETTE_FREE Then
                    DDSPositionSymbol.RemoveSymbolFromSymbolPropertyTable(.SymbolTagID)
                End If
            End With
            ' Saved once the map's Delete key has removed the nodes (the map window is still going through its selection).
            If ActiveMap IsNot Nothing Then ActiveMap.BeginInvoke(New MethodInvoker(AddressOf SaveActiveMap))
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, "frmMain_RemoveSymbolAndSaveDiagramFile")
        End Try
    End Sub

    Private Shared Sub SaveActiveMap()
        ActiveMap.SaveDiagramFile(CType(ActiveMap.Tag, DDSMapDiagram).MapFolderPath)
    End Sub

    Private Sub frmMain_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If TypeOf Me.ActiveMdiChild Is SymbolForm Then
                ActiveMap = CType(Me.ActiveMdiChild, SymbolForm)
                propertyEditor1.Diagram = ActiveMap.Diagram
            End If
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>The map commands are offered only for a map the user may change.</summary>
    Private Sub Application_Idle(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If IsDisposed Then
                RemoveHandler System.Windows.Forms.Application.Idle, AddressOf Application_Idle
                Exit Sub
            End If
            If IsApplicationIdleSuspend Then Exit Sub
            ' A map window closed with its X: the map left in front takes over.
            If ActiveMap IsNot Nothing AndAlso ActiveMap.IsDisposed Then frmMain_MdiChildActivate(Me, EventArgs.Empty)
            Dim IsWritable As Boolean = ActiveMap IsNot Nothing AndAlso Not ActiveMap.IsDisposed AndAlso CType(ActiveMap.Tag, DDSMapDiagram).MapMode = DDSMapDiagram.ModeTypes.ReadWriteMode
            pbiMapMaintenance.Enabled = IsWritable
            ' A changed map may be saved.
            biSaveMap.Enabled = IsWritable AndAlso (biSaveMap.Enabled OrElse ActiveMap.Diagram.Model.Modified)
            If IsWritable Then biInitializeNetworksDiagram.Enabled = ActiveMap.MapName.StartsWith(DDSMapDiagram.NETWORK_DIAGRAM)
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
#End Region

#Region "Map maintenance"
    Private Sub biUnallocateAllSymbols_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biUnallocateAllSymbols.Click
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If New DDSDialog().ShowDialog(DDSDialog.MsgTypes.UnallocateAllSymbols) <> DialogResult.Yes Then Exit Sub
            Dim MapNodes As New ArrayList
            For Each MapNode As Node In ActiveMap.Diagram.Model.Nodes
                MapNodes.Add(MapNode)
            Next
            UnallocateSymbols(MapNodes)
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Private Sub biUnallocateSelectedSymbols_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biUnallocateSelectedSymbols.Click
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If New DDSDialog().ShowDialog(DDSDialog.MsgTypes.UnallocateSelectedSymbols) <> DialogResult.Yes Then Exit Sub
            Dim MapNodes As New ArrayList
            For i As Integer = 0 To ActiveMap.Diagram.Controller.SelectionList.Count - 1
                MapNodes.Add(ActiveMap.Diagram.Controller.SelectionList(i))
            Next
            UnallocateSymbols(MapNodes)
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Each positioned symbol loses its position row and takes back its symbol's tag; the map is
    ''' then saved. Positioned or not is decided by the analyzer, as for the Delete key: a symbol's
    ''' tag in Node.Tag is no position row.
    ''' </summary>
    Private Sub UnallocateSymbols(ByVal MapNodes As ArrayList)
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            Dim MapDiagram As DDSMapDiagram = CType(ActiveMap.Tag, DDSMapDiagram)
            Dim Analyzer As New DDSSymbolAnalyzer(ActiveMap.objModel, ActiveMap.Diagram, objIni, MapDiagram)
            For Each MapNode As Node In MapNodes
                Dim ObjPositionSymbol As DDSPositionSymbol = Nothing
                If Analyzer.AnalyzeSymbolCaptured(MapNode, ObjPositionSymbol, False, MapDiagram.DiagramName, False, False, False) AndAlso ObjPositionSymbol.SymbolPositionTagID > 0 Then
                    MapDiagram.UnallocateSymbol(ObjPositionSymbol.SymbolPositionTagID, ObjPositionSymbol.SymbolTagID, MapNode)
                End If
            Next
            ActiveMap.SaveDiagramFile(MapDiagram.MapFolderPath)
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Private Sub biRemoveAllSymbols_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biRemoveAllSymbols.Click
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If New DDSDialog().ShowDialog(DDSDialog.MsgTypes.RemoveAllSymbols) <> DialogResult.Yes Then Exit Sub
            CType(ActiveMap.Tag, DDSMapDiagram).RemoveMapSymbols(ActiveMap.Diagram)
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the networks map: its symbols go, then one column per network, headed by the
    ''' network's name, with a controller symbol for each controller in address order, each saved
    ''' as a position of that controller.
    ''' </summary>
    Private Sub biInitializeNetworksDiagram_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biInitializeNetworksDiagram.Click
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If New DDSDialog().ShowDialog(DDSDialog.MsgTypes.RecreateNetworksDiagram) <> DialogResult.Yes Then Exit Sub
            Dim MapDiagram As DDSMapDiagram = CType(ActiveMap.Tag, DDSMapDiagram)
            Dim ControllerSymbol As Node = Nothing
            Dim ControllersPalette As SymbolPalette = DDSPalette.GetPaletteByName(DDSPalette.CONTROLLERS, PaletteGroupBar1)
            If ControllersPalette IsNot Nothing Then
                For Each PaletteNode As Node In ControllersPalette.Nodes
                    If PaletteNode.Name = WELDAVIKControllersComm.CONTROLLER_NAME Then ControllerSymbol = PaletteNode
                Next
            End If
            If ControllerSymbol Is Nothing Then
                objComOper.SendErrorToAm5("0", "Symbol '" & WELDAVIKControllersComm.CONTROLLER_NAME & "' not found in library '" & DDSPalette.CONTROLLERS & "'", ddsErrContext)
                Exit Sub
            End If

            MapDiagram.RemoveMapSymbols(ActiveMap.Diagram)
            Dim ControllersComm As New WELDAVIKControllersComm(CInt(MapDiagram.MapSOC), objIni.MultiSite)
            If DDSDB.IsDataTableEmpty(ControllersComm.CTRLCommDtb) Then Exit Sub
            Dim NetID As Long = -1
            Dim x As Single = 0, y As Single = 0
            For Each row As DataRow In ControllersComm.CTRLCommDtb.Rows
                If CLng(row("ID_NET")) <> NetID Then
                    NetID = CLng(row("ID_NET"))
                    x += 150 : y = 60
                    Dim NetworkName As New TextNode
                    NetworkName.Text = ControllersComm.GetNetworkName(NetID)
                    NetworkName.PointSize = WELDAVIKControllersComm.NetworkNameFontSize
                    NetworkName.TextColor = WELDAVIKControllersComm.NetworkNameFontColor
                    If WELDAVIKControllersComm.IsNetworkNameFontStyleBold Then NetworkName.FontStyle = FontStyle.Bold
                    NetworkName.LineStyle.LineColor = WELDAVIKControllersComm.NetworkNameLineColor
                    NetworkName.Size = New SizeF(140, 20)
                    NetworkName.PinPoint = New PointF(x, 30)
                    ActiveMap.Diagram.Model.AppendChild(NetworkName)
                End If
                Dim ControllerNode As Node = CType(ControllerSymbol.Clone(), Node)
                ControllerNode.PinPoint = New PointF(x, y + ControllerNode.Size.Height / 2)
                y += ControllerNode.Size.Height + 20
                ActiveMap.Diagram.Model.AppendChild(ControllerNode)
                Dim ControllerPosition As New DDSControllerPositionSymbol(ControllerNode, DDSPalette.CONTROLLERS, -1, MapDiagram.DiagramName, WELDAVIKControllersComm.NETWORK_MAP_CONTROLLER_TAG, 0, ControllerNode.Name, ControllerNode.Name)
                ControllerPosition.ComponentID = CLng(row("ID"))
                Dim PositionID As Long
                If ControllerPosition.SavePositionPropertiesInDB(True, PositionID, ControllerNode.Name, CInt(MapDiagram.MapSOC)) Then
                    ControllerNode.Tag = PositionID
                End If
            Next
            ActiveMap.SaveDiagramFile(MapDiagram.MapFolderPath)
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
#End Region

#Region "User library"
    ''' <summary>A new, empty user library below the default ones, selected; Save writes it as &lt;name&gt;.edp.</summary>
    Private Sub biNewLibrary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biNewLibrary.Click
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            Dim UserPalette As New SymbolPalette
            UserPalette.Name = "UserLibrary" & PaletteGroupBar1.PaletteCount.ToString
            PaletteGroupBar1.AddPalette(UserPalette)
            PaletteGroupBar1.SelectedItem = PaletteGroupBar1.GroupBarItems.Count - 1
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' The library selected in the palette bar when it is a user library: the system libraries
    ''' (doors, inputs, outputs, ...) are not changed here.
    ''' </summary>
    Private Function SelectedUserLibrary() As DDSPalette
        If PaletteGroupBar1.SelectedItem < 0 OrElse PaletteGroupBar1.SelectedItem >= PaletteGroupBar1.GroupBarItems.Count Then Return Nothing
        Dim PaletteView As PaletteGroupView = TryCast(PaletteGroupBar1.GroupBarItems(PaletteGroupBar1.SelectedItem).Client, PaletteGroupView)
        If PaletteView Is Nothing Then Return Nothing
        Dim UserLibrary As New DDSPalette(PaletteView.Palette)
        If UserLibrary.IsASystemPaletteSelected() Then Return Nothing
        Return UserLibrary
    End Function

    ''' <summary>The symbols selected on the map join the selected user library (once each, without their map tag).</summary>
    Private Sub biAddToLibrary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biAddToLibrary.Click
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            Dim UserLibrary As DDSPalette = SelectedUserLibrary()
            If UserLibrary Is Nothing OrElse ActiveMap Is Nothing Then Exit Sub
            For Each MapNode As Node In ActiveMap.Diagram.Controller.SelectionList
                If UserLibrary.IsNodeInPalette(MapNode.Name) Then Continue For
                Dim Symbol As Node = CType(MapNode.Clone(), Node)
                Symbol.Tag = Nothing
                UserLibrary.SelectedPalette.AppendChild(Symbol)
            Next
            UserLibrary.SelectedPalette.UpdateIcons()
            PaletteGroupBar1.GroupBarItems(PaletteGroupBar1.SelectedItem).Client.Refresh()
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Private Sub biSaveLibrary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biSaveLibrary.Click
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            Dim UserLibrary As DDSPalette = SelectedUserLibrary()
            If UserLibrary Is Nothing Then Exit Sub
            If UserLibrary.SaveSelectedPalette() Then
                PaletteGroupBar1.GroupBarItems(PaletteGroupBar1.SelectedItem).Text = UserLibrary.SelectedPalette.Name
                FillLibrariesList()
            End If
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Private Sub biCloseLibrary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biCloseLibrary.Click
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If SelectedUserLibrary() Is Nothing Then Exit Sub
            PaletteGroupBar1.GroupBarItems.RemoveAt(PaletteGroupBar1.SelectedItem)
            PaletteGroupBar1.SelectedItem = 0
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>One item under "Open user library" for each saved library that is not a system one.</summary>
    Private Sub FillLibrariesList()
        pbiOpenLibrary.Items.Clear()
        Dim Libraries As New DDSPalette()
        For Each LibraryFile As String In IO.Directory.GetFiles(New DDSPublicConstants(objComOper).PaletteFolderPath, "*.edp")
            Dim LibraryName As String = IO.Path.GetFileNameWithoutExtension(LibraryFile)
            If Libraries.IsSystemPalette(LibraryName) Then Continue For
            Dim biLibrary As New BarItem
            biLibrary.Text = LibraryName
            AddHandler biLibrary.Click, AddressOf biLibrary_Click
            pbiOpenLibrary.Items.Add(biLibrary)
            mainFrameBarManager1.Items.Add(biLibrary)
        Next
    End Sub

    Private Sub biLibrary_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If DDSPalette.LoadPalette(CType(sender, BarItem).Text, PaletteGroupBar1, False) IsNot Nothing Then
                PaletteGroupBar1.SelectedItem = PaletteGroupBar1.GroupBarItems.Count - 1
            End If
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
#End Region

End Class
End Namespace
