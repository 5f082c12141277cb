Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus

''' <summary>
''' The symbol builder's jobs on start.sh's sample site (the constructor of StartTests makes it anew
''' for each test): the operator's clicks go to the bar items, the palette view, the diagram and the
''' animation tree of frmMain and its SymbolForm; the dialogs are answered as they open.
''' </summary>
Partial Public Class StartTests

    ''' <summary>
    ''' Public and non-public instance members are both searched, so the designer's private fields
    ''' and the forms' WithEvents members are reachable.
    ''' </summary>
    Private Shared ReadOnly Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    ''' <summary>A field or property of any object, WithEvents ones included.</summary>
    Private Shared Function Member(Of T)(owner As Object, name As String) As T
        ' A field is looked up first and a property second; a name that is neither makes
        ' GetProperty return Nothing, and the call then fails with a NullReferenceException.
        Dim plain As FieldInfo = owner.GetType().GetField(name, Hidden)
        If plain IsNot Nothing Then Return CType(plain.GetValue(owner), T)
        Return CType(owner.GetType().GetProperty(name, Hidden).GetValue(owner), T)
    End Function

    Private Shared Sub Raise(control As Control, method As String, args As EventArgs)
        ' The protected On… handler is invoked directly, so the control acts as if Windows had
        ' delivered the mouse or close event, without a real window message.
        control.GetType().GetMethod(method, Hidden).Invoke(control, New Object() {args})
    End Sub

    Private Shared Sub Click(main As frmMain, item As String)
        Member(Of BarItem)(main, item).PerformClick()
    End Sub

    ''' <summary>The builder started with the palette shown and its symbol number index picked (-1: none).</summary>
    Private Function StartOn(palette As String, index As Integer) As frmMain
        Dim main As New frmMain()
        ' frmMain is made without arguments here, and StartBuilder takes the command line and must
        ' report success.
        Assert.True(main.StartBuilder("1,EN,5,operator1"))
        Dim bar As PaletteGroupBar = Member(Of PaletteGroupBar)(main, "PaletteGroupBar1")
        ' The palette is picked by name; if two palettes share the name the later one wins, and if
        ' none matches the bar keeps its current selection.
        For i As Integer = 0 To bar.PaletteCount - 1
            If bar.GetPalette(i).Name = palette Then bar.SelectedItem = i
        Next
        If index >= 0 Then
            Dim view As PaletteGroupView = CType(bar.GroupBarItems(bar.SelectedItem).Client, PaletteGroupView)
            ' The click lands 10 pixels into the row, with rows at 56-pixel steps: index 0 is hit
            ' at y 10 and index 1 at y 66.
            Raise(view, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 10 + 56 * index, 0))
        End If
        Return main
    End Function

    Private Function Open(palette As String, index As Integer) As frmMain
        Dim main As frmMain = StartOn(palette, index)
        ' Opening picks up the symbol that StartOn selected and shows it in the builder's
        ' SymbolForm.
        Click(main, "biOpenSymbol")
        Return main
    End Function

    Private Shared Function FormOf(main As frmMain) As SymbolForm
        ' This reads Nothing once the open symbol has been removed and its form closed.
        Return Member(Of SymbolForm)(main, "activeSymbolForm")
    End Function

    ''' <summary>Answers the next dialog of type T: its text box gets the text, then OK.</summary>
    Private Shared Sub Answer(Of T As Form)(text As String)
        ' The call must come before the click that opens the dialog. ShowDialog blocks the test
        ' until the dialog closes, but this Windows Forms timer still ticks every 100 ms on the UI
        ' thread inside the dialog's message loop.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each open As Form In Application.OpenForms
                                       If TypeOf open Is T Then
                                           ' The timer is stopped first so the dialog is answered
                                           ' only once. Only text boxes placed directly on the
                                           ' form are filled, and setting DialogResult closes the
                                           ' modal dialog.
                                           timer.Stop()
                                           For Each box As Control In open.Controls
                                               If TypeOf box Is TextBox Then box.Text = text
                                           Next
                                           open.DialogResult = DialogResult.OK
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>sqlite3's lines for a query of the site database.</summary>
    Private Function Rows(sql As String) As String
        ' The same call also runs statements that change the database; those give back an empty
        ' string.
        Return SiteFiles.Query(Path.Combine(dbsFolder, "Site.mdb"), sql)
    End Function

    ''' <summary>The symbols of a palette file, read as the PaletteGroupBar reads it; the whole file is the palette.</summary>
    Private Function PaletteFile(name As String) As String()
        Using stream As New FileStream(Path.Combine(dbsFolder, "Media", "Palettes", name & ".edp"), FileMode.Open)
            Dim palette As SymbolPalette = CType(New BinaryFormatter().Deserialize(stream), SymbolPalette)
            ' The file must end right after the one serialized palette, with no bytes left over.
            Assert.Equal(stream.Length, stream.Position)
            Return palette.Nodes.ToArray().Select(Function(n) n.Name).ToArray()
        End Using
    End Function

    ''' <summary>A click on a state of the animation tree, found by its caption.</summary>
    Private Shared Sub Choose(main As frmMain, caption As String)
        Dim tree As TreeViewAdv = Member(Of TreeViewAdv)(main, "trvaAnimations")
        Dim found As TreeNode = Nothing
        ' The lambda calls itself through its captured variable to walk down every level of the
        ' tree.
        Dim search As Action(Of TreeNodeCollection) = Sub(nodes)
                                                         For Each n As TreeNode In nodes
                                                             ' Only leaf nodes, the states, can match. With equal
                                                             ' captions the last one met depth-first wins, and
                                                             ' with no match the click carries a Nothing node.
                                                             If n.Text = caption AndAlso n.Nodes.Count = 0 Then found = n
                                                             search(n.Nodes)
                                                         Next
                                                     End Sub
        ' The cast goes through the base TreeView's Nodes, whose items are TreeNode, instead of
        ' TreeViewAdv's own collection of TreeNodeAdv.
        search(CType(tree, TreeView).Nodes)
        ' The method is looked up on TreeView so that the base class's protected click handler is
        ' found and raised for the chosen node.
        GetType(TreeView).GetMethod("OnNodeMouseClick", Hidden).Invoke(tree, New Object() {New TreeNodeMouseClickEventArgs(found, MouseButtons.Left, 1, 0, 0)})
    End Sub

    <Fact>
    Public Sub DrawsASymbolWithTheToolsAndTheCaptionFollowsItsName()
        Dim main As frmMain = Open("Doors", 0)
        Dim symbolForm As SymbolForm = FormOf(main)
        Dim diagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram = symbolForm.Diagram
        symbolForm.biRectangle.PerformClick()
        ' With the rectangle tool, a drag from (100,100) to (160,140) draws a 60-by-40 rectangle
        ' in client coordinates. It becomes the second node, after the symbol that was opened.
        Raise(diagram, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 100, 100, 0))
        Raise(diagram, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 160, 140, 0))
        Raise(diagram, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 160, 140, 0))
        Assert.Equal(2, diagram.Model.Nodes.Count)
        Dim rectangle As Node = diagram.Model.Nodes(1)
        Assert.IsType(Of RectangleShape)(rectangle)
        symbolForm.biImage.PerformClick()
        ' Only the active tool's name is checked; no image is placed.
        Assert.Equal("DDSBitmapTool", diagram.Controller.ActiveTool.Name)
        symbolForm.biSelect.PerformClick()
        ' The selection is reset to the rectangle alone, so the rotation is applied only to it.
        diagram.Controller.SelectionList.Clear()
        diagram.Controller.SelectionList.Add(rectangle)
        symbolForm.biRotate90Clockwise.PerformClick()
        Assert.Equal(90.0F, rectangle.RotationAngle)
        ' Line style through the node popup's items, for the node under the mouse.
        Raise(diagram, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 130, 120, 0))
        Raise(diagram, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 130, 120, 0))
        ' A bar item's value takes effect only when the item is clicked after its text is set.
        Member(Of TextBoxBarItem)(symbolForm, "txtBarLineWidth").TextBoxValue = "3"
        Member(Of TextBoxBarItem)(symbolForm, "txtBarLineWidth").PerformClick()
        Member(Of ComboBoxBarItem)(symbolForm, "cboBarDashStyle").TextBoxValue = "Dash"
        Member(Of ComboBoxBarItem)(symbolForm, "cboBarDashStyle").PerformClick()
        Assert.Equal(3.0F, rectangle.LineStyle.LineWidth)
        Assert.Equal(Drawing2D.DashStyle.Dash, rectangle.LineStyle.DashStyle)
        symbolForm.cbiMagnification.TextBoxValue = "150%"
        symbolForm.cbiMagnification.PerformClick()
        Assert.Equal(150.0F, diagram.View.Magnification)

        ' The rename dialog's answer is queued before the click that opens it.
        Answer(Of DialogUtility.RenameDialog)("Gate")
        Click(main, "biRenameSymbol")
        Assert.Equal("Gate", symbolForm.Text)
    End Sub

    <Fact>
    Public Sub UndoAndRedoOnTheEditBar()
        Dim symbolForm As SymbolForm = FormOf(Open("Lamps", 0))
        Dim lamp As Node = symbolForm.Diagram.Model.Nodes(0)
        symbolForm.Diagram.Controller.SelectionList.Add(lamp)
        Dim before As Single = lamp.PinPoint.X
        symbolForm.biNudgeRight.PerformClick()
        ' Each check reads the node from the model again rather than through the lamp variable.
        Assert.True(symbolForm.Diagram.Model.Nodes(0).PinPoint.X > before)
        Member(Of BarItem)(symbolForm, "biUndo").PerformClick()
        Assert.Equal(before, symbolForm.Diagram.Model.Nodes(0).PinPoint.X)
        Member(Of BarItem)(symbolForm, "biRedo").PerformClick()
        Assert.True(symbolForm.Diagram.Model.Nodes(0).PinPoint.X > before)
    End Sub

    ''' <summary>Removing it then takes its two variants, not the symbols whose names only begin with its own.</summary>
    <Fact>
    Public Sub ANewDoorIsStoredAsAnOpenRowThenACloseRow()
        ' With no symbol picked, New starts the builder on an empty symbol.
        Dim main As frmMain = StartOn("Doors", -1)
        Click(main, "biNewSymbol")
        Assert.Equal("New Symbol", FormOf(main).Text)
        ' A 40-by-60 rectangle pinned at its centre (20,30) covers 0–40 by 0–60.
        FormOf(main).Diagram.Model.AppendChild(New RectangleShape With {.Size = New SizeF(40, 60), .PinPoint = New PointF(20, 30)})
        Answer(Of DialogUtility.RenameDialog)("Door2")
        Click(main, "biRenameSymbol")
        Answer(Of DialogUtility2.SavePaletteDialog)("Doors")
        Click(main, "biSavePalette")
        ' Saving a new door writes two rows with consecutive user tags, open (O) first and close
        ' (C) second, and all other columns equal.
        Assert.Equal("10001|Door2|O|Doors|3|0" & vbLf & "10002|Door2|C|Doors|3|0", Rows("select Symbol_Tag_ID, Name, Open_Close_Type, Palette_Name, Symbol_Type_ID, IS_System_Symbol from SYMBOL_PROPERTY where Name = 'Door2' order by Symbol_Tag_ID"))
        ' In the palette file, the new door's two symbols follow Door1's pair in the same
        ' open-then-close order.
        Assert.Equal({"Door1_OPEN", "Door1_CLOSE", "Door2_OPEN", "Door2_CLOSE"}, PaletteFile("Doors"))
        ' Door2_b_OPEN is added only to the palette in memory; its name begins with Door2 but it
        ' is not one of Door2's variants.
        Member(Of DDSPalette)(main, "objPalette").SelectedPalette.AppendChild(New RectangleShape With {.Name = "Door2_b_OPEN"})
        Click(main, "biRemoveSymbol")
        Assert.Equal("", Rows("select * from SYMBOL_PROPERTY where Name = 'Door2'"))
        ' The file loses only Door2's two variants and still holds Door2_b_OPEN, which shows that
        ' the palette in memory was written.
        Assert.Equal({"Door1_OPEN", "Door1_CLOSE", "Door2_b_OPEN"}, PaletteFile("Doors"))
    End Sub

    <Fact>
    Public Sub RenamingAStoredDoorRenamesBothRowsAndBothPaletteSymbols()
        Dim main As frmMain = Open("Doors", 0)
        Dim bar As PaletteGroupBar = Member(Of PaletteGroupBar)(main, "PaletteGroupBar1")
        bar.GetPalette(bar.SelectedItem).AppendChild(New RectangleShape With {.Name = "Door1_b_OPEN"})
        Answer(Of DialogUtility.RenameDialog)("Gate")
        Click(main, "biRenameSymbol")
        ' Door1's open and close rows, tags 1 and 2, both take the new name.
        Assert.Equal("1|Gate" & vbLf & "2|Gate", Rows("select Symbol_Tag_ID, Name from SYMBOL_PROPERTY where Symbol_Tag_ID in (1, 2)"))
        ' Both palette symbols get the new name with their _OPEN and _CLOSE suffixes, while
        ' Door1_b_OPEN keeps its name.
        Assert.Equal({"Gate_OPEN", "Gate_CLOSE", "Door1_b_OPEN"}, bar.GetPalette(bar.SelectedItem).Nodes.ToArray().Select(Function(n) n.Name).ToArray())
    End Sub

    <Fact>
    Public Sub RemovesAUserSymbolAndSwitchesADoorToItsCloseVariant()
        Dim main As frmMain = Open("Lamps", 0)
        Click(main, "biRemoveSymbol")
        ' User symbols are numbered from 10000; the lamp's row is deleted outright.
        Assert.Equal("", Rows("select * from SYMBOL_PROPERTY where Symbol_Tag_ID = 10000"))
        Assert.Empty(PaletteFile("Lamps"))
        Assert.Null(FormOf(main))

        main = Open("Doors", 0)
        Click(main, "biSwitchOpenClose")
        ' Door1_OPEN is swapped for its close variant, which carries tag 2, the close row's tag.
        Assert.Equal("Door1_CLOSE", FormOf(main).Diagram.Model.Nodes(0).Name)
        Assert.Equal(CLng(2), FormOf(main).Diagram.Model.Nodes(0).Tag)
    End Sub

    <Fact>
    Public Sub SavesAUserPaletteUnderTheNameTypedAndLoadsItBack()
        Dim main As frmMain = Open("Lamps", 0)
        Answer(Of DialogUtility2.SavePaletteDialog)("Lights")
        Click(main, "biSavePalette")
        Assert.Equal({"Lamp"}, PaletteFile("Lights"))
        Dim bar As New PaletteGroupBar
        Dim view As PaletteGroupView = bar.LoadPalette(Path.Combine(dbsFolder, "Media", "Palettes", "Lights.edp"))
        Assert.Equal("Lights", view.Palette.Name)
        ' The tag survives saving and loading as a Long.
        Assert.Equal(CLng(10000), view.Palette.Nodes(0).Tag)
    End Sub

    <Fact>
    Public Sub PreviewsADoorWithTheAttachmentsOverlaysSizedFromIt()
        Dim main As frmMain = Open("Doors", 0)
        Dim model As Model = FormOf(main).Diagram.Model
        ' States are chosen in this order, each on top of the previous ones.
        For Each caption As String In {"Closed", "Armed", "Relay always closed", "Forced"}
            Choose(main, caption)
        Next
        Assert.False(model.Nodes("Door1_OPEN").Visible)
        Assert.True(model.Nodes("Door1_CLOSE").Visible)
        Assert.Equal(New SizeF(45, 65), model.Nodes("Armed").Size)
        Assert.Equal(36.0F, model.Nodes("RelayAlwaysClosed").Size.Height)
        Assert.Equal(New SizeF(70, 90), model.Nodes("Forced").Size)
        Assert.True(model.Nodes("Forced").Visible)

        ' Relay off takes the overlay away, and the palette's overlays keep their own size and place.
        Choose(main, "Relay off")
        Assert.Null(model.Nodes("RelayAlwaysClosed"))
        Dim bar As PaletteGroupBar = Member(Of PaletteGroupBar)(main, "PaletteGroupBar1")
        For Each overlay As Node In New DDSPalette(bar.GetPalette(0)).GetPaletteByName("Attachments", bar).Nodes
            ' PinPoint minus half of 50 by 70 gives the top-left corner: every palette overlay
            ' still sits at the origin at 50 by 70, so the preview sized its own copies and left
            ' the palette's untouched.
            Assert.Equal(New RectangleF(0, 0, 50, 70), New RectangleF(overlay.PinPoint - New SizeF(25, 35), overlay.Size))
        Next
        Assert.DoesNotContain("Fatal Error", Reports())
    End Sub

    <Fact>
    Public Sub APreviewLocksEveryNodeAndTheTreeGoesWithTheForm()
        Dim main As frmMain = Open("Outputs", 0)
        Choose(main, "Closed")
        ' Raising Application.Idle runs the form's idle-time work before the nodes are checked.
        Application.RaiseIdle(EventArgs.Empty)
        For Each node As Node In FormOf(main).Diagram.Model.Nodes
            Assert.False(node.EditStyle.AllowSelect)
            Assert.False(node.EditStyle.Enabled)
        Next
        ' Closing the symbol form empties the animation tree.
        Raise(FormOf(main), "OnFormClosed", New FormClosedEventArgs(CloseReason.UserClosing))
        Assert.Equal(0, Member(Of TreeViewAdv)(main, "trvaAnimations").Nodes.Count)
    End Sub

    <Fact>
    Public Sub ANameInUseIsNotStored()
        Dim main As frmMain = StartOn("Doors", -1)
        Click(main, "biNewSymbol")
        ' The name is set straight on the symbol object, without the rename dialog, to a name that
        ' already has two rows.
        Member(Of WELDAVIKSymbol)(main, "objSymbol").Name = "Door1"
        Click(main, "biSavePalette")
        ' The save is refused, so Door1 keeps exactly its two rows, and the refusal is reported.
        Assert.Equal("2", Rows("select count(*) from SYMBOL_PROPERTY where Name = 'Door1'"))
        Assert.Contains("Door1 already in use", Reports())
    End Sub

    <Fact>
    Public Sub ASingleSymbolHasNoOpenCloseVariantToSwitchTo()
        Dim main As frmMain = Open("Lamps", 0)
        Click(main, "biSwitchOpenClose")
        ' A symbol without open and close variants keeps its node, and the switch only reports a
        ' message.
        Assert.Equal("Lamp", FormOf(main).Diagram.Model.Nodes(0).Name)
        Assert.Contains("Symbol is not open nor close!", Reports())
    End Sub

    <Fact>
    Public Sub AClosedInputStartsInTheDefaultGroupAndStates()
        ' Index 1 picks the second symbol of the Inputs palette.
        Dim main As frmMain = Open("Inputs", 1)
        Dim tree As TreeViewAdv = Member(Of TreeViewAdv)(main, "trvaAnimations")
        Dim group As TreeNodeAdv = tree.Nodes(0)
        Assert.True(group.Optioned)
        Dim optioned As New List(Of String)
        For Each header As TreeNodeAdv In group.Nodes
            For Each state As TreeNodeAdv In header.Nodes
                ' Each chosen state is recorded as header/state, in tree order.
                If state.Optioned Then optioned.Add(header.Text & "/" & state.Text)
            Next
        Next
        Assert.Equal({"Physical/Closed", "Armed/Not armed", "Alarm/Confirmed"}, optioned.ToArray())
        Choose(main, "Armed")
        Assert.True(FormOf(main).Diagram.Model.Nodes("Armed").Visible)
    End Sub

    <Fact>
    Public Sub EachAnimationGroupOfTheSymbolsTypeGetsItsOwnHeaders()
        ' This adds a second animation group, number 4, through sqlite3 before the symbol is
        ' opened.
        Rows("insert into ANIMATION_GROUPS values (4, 'Doors night', 3, 0, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1)")
        Dim tree As TreeView = Member(Of TreeViewAdv)(Open("Doors", 0), "trvaAnimations")
        Dim shown As IEnumerable(Of String) = tree.Nodes.Cast(Of TreeNode)().Select(Function(group) group.Text & ": " & String.Join(", ", group.Nodes.Cast(Of TreeNode)().Select(Function(header) header.Text & " " & header.Nodes.Count)))
        ' Each group is built with the same captions and header counts: two states for Physical
        ' and Armed, four for Relay and Alarm.
        Assert.Equal({"Door animation: Physical 2, Armed 2, Relay 4, Alarm 4", "Door animation: Physical 2, Armed 2, Relay 4, Alarm 4"}, shown)
    End Sub

    <Fact>
    Public Sub ASystemPaletteIsNotSavedAsAUserPalette()
        Dim main As frmMain = Open("Doors", 0)
        Answer(Of DialogUtility2.SavePaletteDialog)("MyDoors")
        Click(main, "biSavePalette")
        ' Doors is a system palette, so no file is written under the new name, and the Doors file
        ' keeps its shipped order.
        Assert.False(File.Exists(Path.Combine(dbsFolder, "Media", "Palettes", "MyDoors.edp")))
        Assert.Equal({"Door1_CLOSE", "Door1_OPEN"}, PaletteFile("Doors"))
    End Sub

    ''' <summary>A new symbol renamed beside a stored one of the old name, then a stored one renamed without Save.</summary>
    <Fact>
    Public Sub ARenameChangesOnlyTheRenamedSymbolAndIsWritten()
        Dim main As frmMain = StartOn("Miscellaneous", -1)
        ' The first round keeps the default name, New Symbol; the second renames the symbol to
        ' Valve. Both rounds save.
        For Each name As String In {"", "Valve"}
            Click(main, "biNewSymbol")
            FormOf(main).Diagram.Model.AppendChild(New RectangleShape With {.Size = New SizeF(40, 60), .PinPoint = New PointF(20, 30)})
            ' In a single-line If, both statements after Then are conditional, so the dialog is
            ' queued and the rename clicked only when a name is given.
            If name <> "" Then Answer(Of DialogUtility.RenameDialog)(name) : Click(main, "biRenameSymbol")
            Answer(Of DialogUtility2.SavePaletteDialog)("Miscellaneous")
            Click(main, "biSavePalette")
        Next
        ' The symbol still open, Valve, is renamed to Tap without a save afterwards, yet both its
        ' row and the palette file change.
        Answer(Of DialogUtility.RenameDialog)("Tap")
        Click(main, "biRenameSymbol")
        Assert.Equal("10001|New Symbol" & vbLf & "10002|Tap", Rows("select Symbol_Tag_ID, Name from SYMBOL_PROPERTY where Symbol_Tag_ID > 10000"))
        Assert.Equal({"Pump", "New Symbol", "Tap"}, PaletteFile("Miscellaneous"))
    End Sub

    ''' <summary>The preview shows the palette's close door locked; saved while shown, the palette holds the doors as drawn.</summary>
    <Fact>
    Public Sub APaletteSavedDuringAPreviewHoldsItsSymbolsAsDrawnAndUnlocked()
        Dim main As frmMain = Open("Doors", 0)
        For Each caption As String In {"Closed", "Relay on", "Forced"}
            Choose(main, caption)
            ' Idle work runs after each state so the preview is fully applied before the next
            ' state and the save.
            Application.RaiseIdle(EventArgs.Empty)
        Next
        Answer(Of DialogUtility2.SavePaletteDialog)("Doors")
        Click(main, "biSavePalette")
        Dim doors As SymbolPalette = New PaletteGroupBar().LoadPalette(Path.Combine(dbsFolder, "Media", "Palettes", "Doors.edp")).Palette
        For Each door As Node In doors.Nodes
            ' Each stored door is a group of two nodes, visible and unlocked, even though the
            ' preview had locked the nodes.
            Assert.Equal(2, CType(door, Group).Nodes.Count)
            Assert.True(door.Visible AndAlso door.EditStyle.AllowSelect AndAlso door.EditStyle.Enabled)
        Next
    End Sub

    <Fact>
    Public Sub ASymbolWithoutARowSavedFromItsPaletteReplacesItsNode()
        Dim main As frmMain = Open("Miscellaneous", 0)
        Answer(Of DialogUtility2.SavePaletteDialog)("Miscellaneous")
        Click(main, "biSavePalette")
        ' Saving the palette of a symbol without a row replaces Pump's node instead of adding a
        ' second one.
        Assert.Equal({"Pump"}, PaletteFile("Miscellaneous"))
    End Sub
End Class
