Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus

''' <summary>Map maintenance, drawing and styling, view, and user libraries, from the main window and the map's bars.</summary>
<Collection("SampleSite")>
Public Class EditJobTests
    Inherits MapWindowTests

    ''' <summary>
    ''' The shared SampleSite fixture is passed on, and the base constructor resets the site and
    ''' opens user 5's main window on map 42.
    ''' </summary>
    Public Sub New(site As SampleSite)
        MyBase.New(site)
    End Sub

    Private Function Nodes() As Node()
        ' The result is a snapshot array, so it does not follow later changes to the model.
        Return diagram.Model.Nodes.Cast(Of Node)().ToArray()
    End Function

    ''' <summary>Two free symbols from the palette (Pump, Pump1).</summary>
    Private Function DropTwo() As Node()
        ' Both drops are free Pump symbols with no symbol row, placed apart so the arrange
        ' commands have something to change.
        Return {DropSymbol(main, "Miscellaneous", "Pump", diagram, New PointF(300, 300)), DropSymbol(main, "Miscellaneous", "Pump", diagram, New PointF(450, 380))}
    End Function

    <Fact>
    Public Sub UnallocateSelectedThenRemoveAllSymbols()
        ' Door3 is the first node of map 42 as Reset saves it.
        Dim door3 = Nodes()(0)
        SelectNode(diagram, door3)
        ' The answer is armed before the click, because the click opens a modal confirmation that
        ' blocks until it is answered.
        Answer(DialogResult.Yes)
        main.biUnallocateSelectedSymbols.PerformClick()
        ' Position 100 was the only row, so after unallocation the table is empty and Sql returns
        ' "".
        Assert.Equal("", Sql(site, "SELECT * FROM SYMBOL_POSITION_PROPERTY"))
        ' The node's tag changes from position 100 to 3, the Door symbol's Symbol_Tag_ID.
        Assert.Equal(3L, CLng(door3.Tag))
        ' Door9 keeps no tag in the saved file, because its position 555 has no row.
        Assert.Equal({"Door3=3", "Door9="}, SavedMap(site, 42))

        Answer(DialogResult.Yes)
        ' A second confirmation is needed, and removing every symbol also deletes map 42's file.
        main.biRemoveAllSymbols.PerformClick()
        Assert.Empty(Nodes())
        Assert.False(File.Exists(Path.Combine(site.DbsFolder, "Media", "Maps", "42.edd")))
    End Sub

    ''' <summary>A symbol not yet placed keeps its symbol's tag: the position row of that number (on another map) stays.</summary>
    <Fact>
    Public Sub UnallocateAllLeavesTheRowNumberedAsAnUnplacedSymbolsTag()
        ' This row's position number, 1, is equal to the tag the dropped Gate_CLOSE gets (the
        ' close Gate symbol's Symbol_Tag_ID), and the row lies on map 3, not on map 42.
        Sql(site, "INSERT INTO SYMBOL_POSITION_PROPERTY (Symbol_Position_Tag_ID, Symbol_Tag_ID, Component_ID, Execute_Type, Map_ID, SOC) VALUES (1, 3, 18, 'NOTHING_CHECKED', 3, 1)")
        Dim gate = DropSymbol(main, "Doors", "Gate_CLOSE", diagram, New PointF(300, 200))
        Answer(DialogResult.Yes)
        main.biUnallocateAllSymbols.PerformClick()
        ' Only that row is left: Door3's row 100 is gone, and the row whose number matches the
        ' gate's tag stays.
        Assert.Equal("1|3", Sql(site, "SELECT Symbol_Position_Tag_ID, Symbol_Tag_ID FROM SYMBOL_POSITION_PROPERTY"))
        Assert.Equal(1L, CLng(gate.Tag))
    End Sub

    <Fact>
    Public Sub NetworksDiagramIsMadeFromTheControllers()
        ' NetworkDiagram is map 2 of site 1.
        main.OpenMap("NetworkDiagram")
        Dim networks = CType(main.ActiveMdiChild, SymbolForm).Diagram
        Answer(DialogResult.Yes)
        main.biInitializeNetworksDiagram.PerformClick()
        ' Sql puts each row on its own line, so splitting on vbLf gives one string per controller.
        Dim rows = Sql(site, "SELECT Symbol_Position_Tag_ID, Symbol_Tag_ID, Component_ID, Map_ID, SOC FROM SYMBOL_POSITION_PROPERTY WHERE Map_ID = 2 ORDER BY Component_ID").Split({vbLf}, StringSplitOptions.None)
        ' There is one row for each of controllers C1 and C2 on site 1.
        Assert.Equal(2, rows.Length)
        Dim drawn = networks.Model.Nodes.Cast(Of Node)().ToArray()
        ' The first node drawn is a text holding the network's name.
        Assert.Equal("Net1", CType(drawn(0), TextNode).Text)
        For i = 0 To 1
            ' For i = 0 the row is "<tag>|251|1|2|1": the position equals the node's tag, 251 is
            ' GreenController, 1 is C1, then map 2 and site 1.
            Assert.Equal(drawn(i + 1).Tag.ToString() & "|251|" & (i + 1) & "|2|1", rows(i))
            ' Only the first 15 characters are checked, so the name may carry a suffix.
            Assert.Equal("GreenController", drawn(i + 1).Name.Substring(0, 15))
        Next
        ' Three nodes are saved: the network text and the two controllers.
        Assert.Equal(3, SavedMap(site, 2).Length)
    End Sub

    <Fact>
    Public Sub DrawingToolsActivateAndDraw()
        ' Each bar item is paired with the tool name it makes active, and biSelect comes last so
        ' the select tool is active after the loop.
        Dim tools As New Dictionary(Of BarItem, String) From {
            {map.biLine, "LineTool"}, {map.biPolyline, "PolyLineTool"}, {map.biRectangle, "RectangleTool"}, {map.biRoundRect, "RoundRectTool"},
            {map.biEllipse, "EllipseTool"}, {map.biPolygon, "PolygonTool"}, {map.biCurve, "CurveTool"}, {map.biClosedCurve, "ClosedCurveTool"},
            {map.biSpline, "SplineTool"}, {map.biBezier, "BezierTool"}, {map.biText, "TextTool"}, {map.biRichText, "RichTextTool"},
            {map.biImage, "DDSBitmapTool"}, {map.biItemLink, "LineLinkTool"}, {map.biSelect, "SelectTool"}}
        For Each tool In tools
            tool.Key.PerformClick()
            Assert.Equal(tool.Value, diagram.Controller.ActiveTool.Name)
        Next
        ' After Door3 and Door9 the rectangle becomes node 2 and the ellipse node 3.
        map.biRectangle.PerformClick()
        Drag(diagram, New PointF(300, 300), New PointF(340, 320))
        map.biEllipse.PerformClick()
        Drag(diagram, New PointF(420, 350), New PointF(480, 400))
        Assert.IsType(Of RectangleShape)(Nodes()(2))
        Assert.IsType(Of EllipseShape)(Nodes()(3))
    End Sub

    <Fact>
    Public Sub SelectionIsArranged()
        Dim drawn = DropTwo()
        SelectNode(diagram, drawn)
        map.barItemAlignLeft.PerformClick()
        ' Aligning left makes the second node's left edge equal to the first's.
        Assert.Equal(drawn(0).BoundingRectangle.Left, drawn(1).BoundingRectangle.Left)
        map.barItemSameWidth.PerformClick()
        Assert.Equal(drawn(0).BoundingRectangle.Width, drawn(1).BoundingRectangle.Width)
        map.barItemRotateRight.PerformClick()
        ' Rotating right turns the selection by 90 degrees.
        Assert.Equal(90.0F, drawn(1).RotationAngle)
        map.barItemGroup.PerformClick()
        ' Grouping adds the Group as the model's last node, holding the 2 selected nodes.
        Dim group = Assert.IsType(Of Group)(Nodes().Last())
        Assert.Equal(2, group.Nodes.Count)
        map.biUnGroup.PerformClick()
        ' Ungrouping gives back 4 nodes: Door3, Door9 and the two pumps.
        Assert.Equal(4, Nodes().Length)
    End Sub

    <Fact>
    Public Sub LineAndFillStyleFromThePopup()
        ' The cast holds because SampleSite builds every palette symbol as a RectangleShape.
        Dim shape = CType(DropTwo()(0), RectangleShape)
        SelectNode(diagram, shape)
        ' The right click's preparation of the popup (the popup itself is not shown).
        Dim at = Point.Round(diagram.ModelToClient(shape.PinPoint))
        ' The private handler is called with a right click at the shape's pin point, which
        ' prepares the popup for the selected shape.
        map.GetType().GetMethod("PopupMenu1_BeforePopup", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(map, {map.PopupMenu1, New Syncfusion.Windows.Forms.CancelMouseEventArgs(New MouseEventArgs(MouseButtons.Right, 1, at.X, at.Y, 0))})
        ' The line colour is kept so the test can check that setting the fill colour leaves it
        ' alone.
        Dim line = shape.LineStyle.LineColor
        map.biFillColor.PerformClick()
        Pick(Color.Red)
        ' The colours are compared as ARGB because Color equality also compares names, so a known
        ' colour and the same colour built from values are not equal.
        Assert.Equal(Color.Red.ToArgb(), shape.FillStyle.Color.ToArgb())
        Assert.Equal(line, shape.LineStyle.LineColor)
        map.biLineColor.PerformClick()
        Pick(Color.Blue)
        Assert.Equal(Color.Blue.ToArgb(), shape.LineStyle.LineColor.ToArgb())
        ' The combo takes the translated caption, and the EN rows of Param.mdb give "Dash" for
        ' DASH_DASH_STYLE.
        map.cboBarDashStyle.TextBoxValue = frmMain.ObjTranslation.TranslateNodeDashStyle("Dash")
        map.cboBarDashStyle.PerformClick()
        Assert.Equal(Drawing2D.DashStyle.Dash, shape.LineStyle.DashStyle)
        ' The width is typed as text and applied as 3.0.
        map.txtBarLineWidth.TextBoxValue = "3"
        map.txtBarLineWidth.PerformClick()
        Assert.Equal(3.0F, shape.LineStyle.LineWidth)
        ' The style changes mark the map as modified, which enables saving.
        Assert.True(main.biSaveMap.Enabled)
    End Sub

    Private Sub Pick(c As Color)
        ' The item is set first, then the private Picked handler is called, as a pick in the
        ' picker would do.
        map.ColorPickerUIAdv1.SelectedItem = New ColorItem(c)
        map.GetType().GetMethod("ColorPickerUIAdv1_Picked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(map, {map.ColorPickerUIAdv1, New ColorPickerUIAdv.ColorPickedEventArgs(c)})
    End Sub

    <Fact>
    Public Sub TextIsFormatted()
        map.biText.PerformClick()
        ' Dragging with the text tool creates a TextNode as the model's last node.
        Drag(diagram, New PointF(300, 300), New PointF(400, 330))
        Dim text = Assert.IsType(Of TextNode)(Nodes().Last())
        SelectNode(diagram, text)
        map.biBoldText.PerformClick()
        map.biItalicText.PerformClick()
        map.biAlignTextRight.PerformClick()
        ' Bold and then italic add up to both flags, not a switch from one to the other.
        Assert.Equal(FontStyle.Bold Or FontStyle.Italic, text.FontStyle)
        ' Aligning right gives StringAlignment.Far.
        Assert.Equal(StringAlignment.Far, text.HorizontalAlignment)
    End Sub

    <Fact>
    Public Sub ViewZoomsAndShowsTheGrid()
        ' The magnification is typed with its percent sign, as the user would type it.
        map.cbiMagnification.TextBoxValue = "150%"
        map.cbiMagnification.PerformClick()
        Assert.Equal(150, CInt(diagram.View.Magnification))
        ' The current grid state is kept so the toggle can be checked from either starting state.
        Dim grid = diagram.View.Grid.Visible
        map.biShowGrid.PerformClick()
        Assert.NotEqual(grid, diagram.View.Grid.Visible)
        map.biZoom.PerformClick()
        Assert.Equal("ZoomTool", diagram.Controller.ActiveTool.Name)
    End Sub

    ''' <summary>A new library with a map symbol, saved under the typed name and opened again; a system library is not saved from here.</summary>
    <Fact>
    Public Sub UserLibraryIsSavedAndOpenedAgain()
        main.biNewLibrary.PerformClick()
        ' Door3 is selected so that adding to the library copies it into the new library.
        SelectNode(diagram, Nodes()(0))
        main.biAddToLibrary.PerformClick()
        ' The name dialog is armed after the add and before the save, because saving the new
        ' library is what opens it.
        WhenShown(Function(f) TypeOf f Is DialogUtility2.SavePaletteDialog,
                  Sub(dialog)
                      Find(Of TextBox)(dialog, "txtPaletteName").Text = "MyLibrary"
                      Find(Of Button)(dialog, "btnOK").PerformClick()
                  End Sub)
        main.biSaveLibrary.PerformClick()
        ' A user library is saved under Media\Palettes as <name>.edp.
        Dim saved = Path.Combine(site.DbsFolder, "Media", "Palettes", "MyLibrary.edp")
        Assert.True(File.Exists(saved))

        main.biCloseLibrary.PerformClick()
        ' The library is reopened through its item in the open menu and appended as the last
        ' palette.
        main.pbiOpenLibrary.Items.Cast(Of BarItem)().Single(Function(i) i.Text = "MyLibrary").PerformClick()
        Dim opened = main.PaletteGroupBar1.GetPalette(main.PaletteGroupBar1.PaletteCount - 1)
        Assert.Equal({"Door3"}, opened.Nodes.Cast(Of Node)().Select(Function(n) n.Name).ToArray())

        ' Palette 0 is a system library: neither saving nor adding changes its node count.
        main.PaletteGroupBar1.SelectedItem = 0
        Dim doors = main.PaletteGroupBar1.GetPalette(0).Nodes.Count
        main.biSaveLibrary.PerformClick()
        main.biAddToLibrary.PerformClick()
        Assert.Equal(doors, main.PaletteGroupBar1.GetPalette(0).Nodes.Count)
        ' Reset does not delete files, so the library file is removed here to keep MyLibrary out
        ' of the open menu in later tests of the collection.
        File.Delete(saved)
    End Sub
End Class
