Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus

''' <summary>The designer's jobs on a map, each from the main window as the user starts it.</summary>
<Collection("SampleSite")>
Public Class MapJobTests
    Inherits MapWindowTests

    ''' <summary>
    ''' The shared SampleSite fixture is passed on, and the base constructor resets the site and
    ''' opens user 5's main window on map 42.
    ''' </summary>
    Public Sub New(site As SampleSite)
        MyBase.New(site)
    End Sub

    ''' <summary>The main window's idle refresh (the test runs no message loop).</summary>
    Private Sub Idle()
        ' The private handler is called directly with no sender, because without a message loop
        ' the idle refresh that sets the save item's state would never run.
        main.GetType().GetMethod("Application_Idle", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(main, {Nothing, EventArgs.Empty})
    End Sub

    Private Function NodeNamed(name As String) As Node
        ' Single fails the test if the name is missing or occurs more than once.
        Return diagram.Model.Nodes.Cast(Of Node)().Single(Function(n) n.Name = name)
    End Function

    <Fact>
    Public Sub MapOpensFromTheMapsMenu()
        ' Lobby is map 3 and has SOC 0, so it is listed for any site.
        main.pbiOpenMap.Items.Cast(Of BarItem)().Single(Function(i) i.Text = "Lobby").PerformClick()
        Dim lobby = CType(main.ActiveMdiChild, SymbolForm)
        Assert.Equal("Lobby", lobby.Text)
        ' Two MDI children are open: the default map 42 and Lobby.
        Assert.Equal(2, main.MdiChildren.Length)
        ' Lobby has no map file, so its diagram opens empty.
        Assert.Empty(lobby.Diagram.Model.Nodes)
    End Sub

    ''' <summary>Lobby links to the map of site 2, which user 5 has not: it opens read-only.</summary>
    <Fact>
    Public Sub MapWithALinkToAnotherSitesMapIsReadOnly()
        ' A MAP link on Lobby (map 3) is added whose executed object is map 9, on site 2, and user
        ' 5's USERSOC row covers only site 1.
        Sql(site, "INSERT INTO SYMBOL_PROPERTY (Symbol_Tag_ID, Name, Open_Close_Type, Palette_Name, SOC, Symbol_Type_ID) VALUES (7, 'MapLink', 'N', 'Maps', 1, 10);" &
                  "INSERT INTO SYMBOL_POSITION_PROPERTY (Symbol_Tag_ID, Component_ID, Execute_Type, Executed_Obj_ID, Map_ID, SOC) VALUES (7, 9, 'MAP', 9, 3, 0)")
        Dim lobby = main.OpenMap("Lobby")
        Assert.Equal(DDSMapDiagram.ModeTypes.ReadOnlyMode, CType(lobby.Tag, DDSMapDiagram).MapMode)
        ' The link affects only Lobby: map 42 stays read-write.
        Assert.Equal(DDSMapDiagram.ModeTypes.ReadWriteMode, CType(map.Tag, DDSMapDiagram).MapMode)
    End Sub

    <Fact>
    Public Sub SaveWritesTheMapFileAndAMapWithoutNameIsRefused()
        ' Moving Door3 modifies the map, and Idle then enables the save item.
        Drag(diagram, NodeNamed("Door3").PinPoint, New PointF(300, 300))
        Idle()
        main.biSaveMap.PerformClick()
        ' A successful save disables the save item again.
        Assert.False(main.biSaveMap.Enabled, "save item")
        ' Door3 keeps position 100, and Door9, whose position 555 has no row, is written without a
        ' tag.
        Assert.Equal({"Door3=100", "Door9="}, SavedMap(site, 42))

        Dim unnamed As New DDSMapDiagram(False, New ArrayList From {1L}, New ArrayList From {1}, New ArrayList) With {.MapName = ""}
        Using form As New SymbolForm(Nothing, main.biSaveMap, unnamed.MapFolderPath, New DotNetTools.Ini, frmMain.ObjTranslation, unnamed, 5)
            ' SaveDiagramFile returns False for a map with an empty name.
            Assert.False(form.SaveDiagramFile(unnamed.MapFolderPath), "unnamed map")
        End Using
        ' No file named only ".edd" is left in the maps folder.
        Assert.False(File.Exists(Path.Combine(site.DbsFolder, "Media", "Maps", ".edd")))
    End Sub

    <Fact>
    Public Sub PaletteSymbolDropsOnTheMap()
        Dim door = DropSymbol(main, "Doors", "Gate_CLOSE", diagram, New PointF(300, 200))
        Assert.Equal("Gate_CLOSE", door.Name)
        ' The drop keeps the model point given, because DropSymbol converts it to screen
        ' coordinates for the event.
        Assert.Equal(New PointF(300, 200), door.PinPoint)
        ' The analyzer knows it by its name: the close symbol's tag, not yet positioned.
        Assert.Equal(1L, CLng(door.Tag))
    End Sub

    ''' <summary>A dropped door tied to the reader not yet placed, with a camera on double-click and a zoom range.</summary>
    <Fact>
    Public Sub SymbolPropertiesTieTheSymbolAndSaveTheMap()
        Dim door = DropSymbol(main, "Doors", "Gate_CLOSE", diagram, New PointF(300, 200))
        SelectNode(diagram, door)
        ' Selecting the node shows it in the property editor's grid.
        Assert.Same(door, main.PropertyEditor.Controls.OfType(Of PropertyGrid)().Single().SelectedObject)
        Dim offered As String() = Nothing
        WhenShown(Function(f) TypeOf f Is TabSheetsWithComboDropDown.frmSymbolProperty,
                  Sub(dialog)
                      Dim components = Find(Of ComboBoxAutoComplete)(dialog, "cboAutoCompleteComponents")
                      ' The offered names are copied inside the callback, because the dialog
                      ' closes when OK is clicked.
                      offered = components.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray()
                      components.Text = "Back door"
                      Find(Of RadioButton)(dialog, "optActivateCamera").Checked = True
                      Find(Of ComboBoxAutoComplete)(dialog, "cboAutoCompleteCamera").Text = "Cam1"
                      Find(Of RadioButton)(dialog, "optZoomLevel").Checked = True
                      Find(Of ComboBoxAdv)(dialog, "cboAdvZoomLevelFrom").Text = "50%"
                      Find(Of ComboBoxAdv)(dialog, "cboAdvZoomLevelTo").Text = "400%"
                      Find(Of Button)(dialog, "btnOK").PerformClick()
                  End Sub)
        map.OpenSymbolProperty()

        ' "Main entrance" is placed already and "Other site door" is on site 2.
        Assert.Equal({"Back door"}, offered)
        Dim row = Sql(site, "SELECT Symbol_Position_Tag_ID, Symbol_Tag_ID, Component_ID, Is_Display_Always, Zoom_Level_From, Zoom_Level_To, Execute_Type, Executed_Obj_ID, Map_ID, SOC FROM SYMBOL_POSITION_PROPERTY WHERE Component_ID = 18")
        Dim id = row.Split("|"c)(0)
        ' The row reads: symbol 1 (close Gate), reader 18, Is_Display_Always 0 because a zoom
        ' range was chosen, zoom 50 to 400, CAMERA with Cam1 (4), map 42 and site 1.
        Assert.Equal(id & "|1|18|0|50|400|CAMERA|4|42|1", row)
        ' The node's tag becomes the new position number.
        Assert.Equal(CLng(id), CLng(door.Tag))
        ' The map is saved with the node under its new tag.
        Assert.Contains(door.Name & "=" & id, SavedMap(site, 42))
    End Sub

    ''' <summary>A symbol whose name is already placed on the map is placed under that name made unique with (#n), and is known by it afterwards.</summary>
    <Fact>
    Public Sub SymbolNameAlreadyOnTheMapIsMadeUnique()
        ' A position named Pump already exists on map 42 (symbol 0, component 0).
        Sql(site, "INSERT INTO SYMBOL_POSITION_PROPERTY (Symbol_Tag_ID, Component_ID, Execute_Type, Map_ID, SOC, Symbol_Positioned_Name) VALUES (0, 0, 'NOTHING_CHECKED', 42, 1, 'Pump')")
        Dim pump = DropSymbol(main, "Miscellaneous", "Pump", diagram, New PointF(300, 200))
        SelectNode(diagram, pump)
        WhenShown(Function(f) TypeOf f Is TabSheetsWithComboDropDown.frmSymbolProperty, Sub(dialog) Find(Of Button)(dialog, "btnOK").PerformClick())
        map.OpenSymbolProperty()
        Assert.StartsWith("Pump(#", pump.Name)
        ' The new position points at the symbol named Pump but stores the unique name.
        Assert.Equal("Pump|" & pump.Name, Sql(site, "SELECT p.Name, Symbol_Positioned_Name FROM SYMBOL_PROPERTY p JOIN SYMBOL_POSITION_PROPERTY USING (Symbol_Tag_ID) WHERE Symbol_Position_Tag_ID = " & pump.Tag.ToString()))
        Dim tag = pump.Tag
        SelectNode(diagram, pump)
        ' Selecting the node again keeps its tag, so the analyzer finds the node by its unique
        ' name.
        Assert.Equal(tag, pump.Tag)
    End Sub

    <Fact>
    Public Sub AnalyzerRepairsAWrongTag()
        Dim door3 = NodeNamed("Door3")
        ' 999 is not a position number, and selecting the node sets its tag to 3, the Door
        ' symbol's tag.
        door3.Tag = 999L
        SelectNode(diagram, door3)
        Assert.Equal(3L, CLng(door3.Tag))
    End Sub

    <Fact>
    Public Sub HoverShowsTheComponentOrUnallocated()
        Mouse(diagram, "Move", NodeNamed("Door3").PinPoint)
        ' Door3's position 100 belongs to reader 17, whose name is shown.
        Assert.Equal("Main entrance", map.ToolTip1.GetToolTip(diagram))
        Dim door = DropSymbol(main, "Doors", "Gate_CLOSE", diagram, New PointF(300, 200))
        diagram.Controller.SelectionList.Clear()
        Mouse(diagram, "Move", door.PinPoint)
        ' A symbol with no position shows the unallocated caption.
        Assert.Equal(frmMain.ObjTranslation.UNALLOCATED_SYMBOL, map.ToolTip1.GetToolTip(diagram))
        diagram.Magnification = 150
        ' The model point still hits Door3 at 150%, because Mouse converts it with ModelToClient.
        Mouse(diagram, "Move", NodeNamed("Door3").PinPoint)
        Assert.Equal("Main entrance", map.ToolTip1.GetToolTip(diagram))
    End Sub

    ''' <summary>An unsaved symbol and a positioned one deleted together: one confirmation, only the position row goes.</summary>
    <Fact>
    Public Sub DeleteKeyRemovesSymbolsAfterConfirmation()
        Dim pump = DropSymbol(main, "Miscellaneous", "Pump", diagram, New PointF(300, 200))
        ' The symbol count is kept to show that deleting removes no SYMBOL_PROPERTY row.
        Dim symbols = Sql(site, "SELECT count(*) FROM SYMBOL_PROPERTY")
        SelectNode(diagram, NodeNamed("Door3"), pump)
        ' A single armed answer is enough, since both selected nodes are deleted after one
        ' confirmation.
        Answer(DialogResult.Yes)
        DeleteKey(diagram)
        ' DoEvents lets queued work run before the rows and the file are checked.
        Application.DoEvents()
        Assert.Equal("", Sql(site, "SELECT * FROM SYMBOL_POSITION_PROPERTY WHERE Symbol_Position_Tag_ID = 100"))
        Assert.Equal(symbols, Sql(site, "SELECT count(*) FROM SYMBOL_PROPERTY"))
        Assert.Equal({"Door9"}, diagram.Model.Nodes.Cast(Of Node)().Select(Function(n) n.Name).ToArray())
        ' Only Door9 remains, and the saved file shows it too.
        Assert.Equal({"Door9="}, SavedMap(site, 42))
    End Sub

    <Fact>
    Public Sub DeclinedDeleteKeepsTheSymbol()
        SelectNode(diagram, NodeNamed("Door3"))
        ' Answering No must leave the node and its position row in place.
        Answer(DialogResult.No)
        DeleteKey(diagram)
        Assert.NotNull(NodeNamed("Door3"))
        ' Position 100 is still in the table.
        Assert.Equal("1", Sql(site, "SELECT count(*) FROM SYMBOL_POSITION_PROPERTY WHERE Symbol_Position_Tag_ID = 100"))
    End Sub
End Class
