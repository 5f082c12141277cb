Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports DiagramControl = Syncfusion.Windows.Forms.Diagram.Controls.Diagram
Imports GroupingGrid = Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl

''' <summary>Maps, view, layers, search, refresh and the operator's profile, run inside the program.</summary>
<Collection("Display")>
Public Class MapViewTests

#Region "Steps the operator takes, and what the screen shows"
    Private Shared Function F(Of T)(s As Scenario, name As String) As T
        Return CType(s.Call(name), T)
    End Function

    ''' <summary>Waits for the start to end: the host's alarms in the grid.</summary>
    Private Shared Sub Ready(s As Scenario)
        ' Waits until the grouping grid holds at least two records, which is the host's alarms
        ' arriving at start. The count is read on the UI thread each time it is polled, and 60 is
        ' the limit handed to WaitUntil. The extra 1.5 s lets the rest of the start finish before
        ' the first step.
        Scenario.WaitUntil(Function() s.UI(Function() F(Of GroupingGrid)(s, "gridAlarms").Table.Records.Count) >= 2, 60)
        Threading.Thread.Sleep(1500)
    End Sub

    ''' <summary>The map, the zoom (box/diagram/trackbar) and the symbols drawn (badges aside), e.g. "Ground floor 100%/100/100 Door(#102) Input(#104)".</summary>
    Private Shared Function Shown(s As Scenario) As String
        ' Reads everything in one UI call so the map name, the three zoom values and the symbols
        ' belong to the same moment. The three zoom values are the box text, the view's
        ' magnification and the track bar, so a shown zoom of 150 reads "150%/150/150". Symbols of
        ' the Attachments type and hidden nodes are left out, and the names are joined with single
        ' spaces.
        Return s.UI(Function()
                        Dim d = F(Of DiagramControl)(s, "diagram1")
                        Dim nodes = CType(s.Call("weldavikModel"), DDSModel).ddsNodes.Cast(Of WELDAVIKNode)().Where(Function(n) n.node.Visible AndAlso n.SymbolType <> DDSPositionSymbol.SymbolTypes.Attachments).Select(Function(n) n.Name)
                        Return String.Format("{0} {1}/{2}/{3} {4}", s.Form.biComboMaps.TextBoxValue, s.Form.cboMagnification.TextBoxValue, d.View.Magnification, s.Form.trackBarExZoom.Value, String.Join(" ", nodes))
                    End Function)
    End Function

    Private Shared Function Selected(s As Scenario) As String
        ' Distinct drops a node that the selection list holds more than once. An empty selection
        ' gives an empty string, which leaves a trailing space after whatever is reported before
        ' it.
        Return s.UI(Function() String.Join(" ", F(Of DiagramControl)(s, "diagram1").View.SelectionList.Cast(Of Node)().Select(Function(n) n.Name).Distinct()))
    End Function

    ''' <summary>Picks a value in a combo bar item's box on the tool bar; without wait, the pick is left running (for a message it shows).</summary>
    Private Shared Sub Pick(s As Scenario, item As ComboBoxBarItem, value As String, Optional wait As Boolean = True)
        ' The tool strip box that belongs to a bar item is the one whose Tag is that item. First
        ' throws if no box carries it.
        Dim box = s.UI(Function() s.Form.Controls.OfType(Of ToolStrip)().SelectMany(Function(t) t.Items.OfType(Of ToolStripComboBox)()).First(Function(c) c.Tag Is item))
        ' Opens and closes the list before selecting, as a pick by hand would. IndexOf gives -1
        ' for a value not in the list, which clears the selection instead of picking.
        Dim pick As Action = Sub()
                                 box.DroppedDown = True
                                 box.DroppedDown = False
                                 box.SelectedIndex = box.Items.IndexOf(value)
                             End Sub
        ' With wait, the pick runs through s.UI. Without it, BeginInvoke only posts the pick and
        ' returns. A modal message the pick opens then does not hold up the scenario, which can
        ' read the message with Message.
        If wait Then s.UI(pick) Else s.Form.BeginInvoke(pick)
    End Sub

    ''' <summary>Moves the mouse over a point of a control (client coordinates) and does the xdotool actions there.</summary>
    Private Shared Sub Mouse(s As Scenario, control As String, at As Func(Of Control, PointF), actions As String)
        ' Resolves the control by name through F each time Mouse runs.
        Mouse(s, Function() F(Of Control)(s, control), at, actions)
    End Sub

    Private Shared Sub Mouse(s As Scenario, control As Func(Of Control), at As Func(Of Control, PointF), actions As String)
        ' The window is maximized and the point is computed in the same UI call. This way the
        ' screen coordinates fit the window's final place.
        Dim pt = s.UI(Function()
                          s.Form.Bounds = Screen.PrimaryScreen.WorkingArea ' maximized, as designed (without a window manager Xvfb leaves it centred, its left part off the screen)
                          Dim c = control()
                          Return c.PointToScreen(Point.Round(at(c)))
                      End Function)
        ' xdotool moves to the point and then runs the actions there. "click 3" is a right click,
        ' and "click --repeat 2 --delay 80 1" is a left double-click. The process is given up to
        ' 10 s, then 1.5 s is left for the program to react.
        Process.Start("xdotool", String.Format("mousemove {0} {1} {2}", pt.X, pt.Y, actions)).WaitForExit(10000)
        Threading.Thread.Sleep(1500)
    End Sub

    ''' <summary>The centre of the symbol with this name on the map.</summary>
    Private Shared Function Symbol(name As String) As Func(Of Control, PointF)
        Return Function(c)
                   Dim d = CType(c, DiagramControl)
                   ' Takes the first node with this name. Its bounding rectangle is in model
                   ' units, so the centre is found there and converted with ModelToClient, which
                   ' follows the current zoom and scroll. For example, X 100, Y 40, W 20, H 10
                   ' gives the model point (110, 45).
                   Dim r = d.Model.Nodes.Cast(Of Node)().First(Function(n) n.Name = name).BoundingRectangle
                   Return d.ModelToClient(New PointF(r.X + r.Width / 2, r.Y + r.Height / 2))
               End Function
    End Function

    ''' <summary>The first cell of the grid row whose input has this name.</summary>
    Private Shared Function Row(name As String) As Func(Of Control, PointF)
        Return Function(c)
                   ' Callers pass the grid's TableControl, which is cast to DataGridView here. A
                   ' row matches when any cell's formatted value equals the name exactly.
                   Dim g = CType(c, DataGridView)
                   Dim i = g.Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Cells.Cast(Of DataGridViewCell)().Any(Function(x) CStr(x.FormattedValue) = name)).Index
                   Dim rc = g.GetCellDisplayRectangle(0, i, False)
                   ' 10 pixels in from the first cell's left edge and at half its height, using
                   ' integer division. A cell at Y 60 with Height 21 gives Y 70.
                   Return New PointF(rc.X + 10, rc.Y + rc.Height \ 2)
               End Function
    End Function

    Private Shared Function GridTable(s As Scenario) As Func(Of Control)
        ' Hands back a function rather than the control, so Mouse looks the table control up on
        ' the UI thread.
        Return Function() F(Of GroupingGrid)(s, "gridAlarms").TableControl
    End Function

    ''' <summary>Waits for a message box, gives back its text and closes it.</summary>
    Private Shared Function Message(s As Scenario) As String
        Dim box As Form = Nothing
        Scenario.WaitUntil(Function()
                               ' Any open form other than the main one is taken as the message
                               ' box.
                               box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) Not TypeOf f Is frmMain)
                               Return box IsNot Nothing
                           End Function, 20)
        ' Gives a readable result instead of failing, so the assertion shows that no box came up.
        If box Is Nothing Then Return "(no message)"
        Threading.Thread.Sleep(500)
        ' The private msgbox_text field is read and the box closed through the box's own Invoke.
        ' The text is taken before Close runs.
        Return CStr(box.Invoke(Function()
                                   Dim text = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(box)
                                   box.Close()
                                   Return text
                               End Function))
    End Function

    ''' <summary>One value of the site database (the program's folder), read with sqlite3.</summary>
    Private Shared Function Sql(query As String) As String
        ' The query goes to sqlite3 in double quotes, so it cannot itself hold a double quote.
        ' sqlite3 separates columns with "|", which is why profile rows read like "1|0|1|0|200|2".
        Dim si As New ProcessStartInfo("sqlite3", "Site.mdb """ & query & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Process.Start(si)
            ' Output is read to the end before WaitForExit, so a full pipe cannot stall the child
            ' process. Trim drops the trailing newline.
            Dim text = p.StandardOutput.ReadToEnd().Trim()
            p.WaitForExit()
            Return text
        End Using
    End Function

    Private Shared Sub Click(s As Scenario, item As String)
        s.UI(Sub() F(Of BarItem)(s, item).PerformClick())
    End Sub
#End Region

    ''' <summary>
    ''' Operator 5 is the default. host is passed by reference, so a caller receives what
    ''' RunScenario writes there, and the refresh test searches it for the host requests.
    ''' </summary>
    Private Shared Function Run(name As String, Optional commandLine As String = "1111111111111,EN,5,operator1", Optional ByRef host As String = Nothing) As String
        Return SampleSiteRun.RunScenario(name, commandLine, host)
    End Function

#Region "Jobs"
    Public Shared Sub SwitchMapsSteps(s As Scenario)
        Ready(s)
        ' Zooms the ground floor first, so the saved magnification of map 1 can be checked after
        ' leaving it.
        Pick(s, s.Form.cboMagnification, "150%")
        ' the map link's menu: right-click the link, "Open map"
        Mouse(s, "diagram1", Symbol("MapLink(#109)"), "click 3")
        s.UI(Sub() s.Form.miMapOpen.PerformClick())
        ' Closes the link's context menu after "Open map" has run, so it does not stay open over
        ' the next steps.
        s.UI(Sub() s.Form.MapContextMenuStrip.Close())
        s.Report(Shown(s))
        s.Report("Map 1 saved " & Sql("SELECT Diagram_Magnification FROM Map WHERE ID = 1"))
        ' the map combo: the ground floor comes back at its saved zoom with the cached alarms' badges
        Pick(s, s.Form.biComboMaps, "Ground floor")
        s.Report(Shown(s))
        ' Counts the nodes whose names begin with "Forced". It also reads prvShouldEnableActions,
        ' which the test expects to be True.
        s.Report("badges " & s.UI(Function() CType(s.Call("weldavikModel"), DDSModel).ddsNodes.Cast(Of WELDAVIKNode)().Count(Function(n) n.Name.StartsWith("Forced"))) & " actions " & CStr(s.Call("prvShouldEnableActions")))
        ' a double-click on the map link
        Mouse(s, "diagram1", Symbol("MapLink(#109)"), "click --repeat 2 --delay 80 1")
        s.Report(Shown(s))
    End Sub

    <Fact>
    Public Sub SwitchMapsFromTheLinkMenuTheComboAndADoubleClick()
        ' Each report is one line, in the order the steps made them.
        Dim r = Run("MapViewTests.SwitchMapsSteps").Split(vbLf(0))
        Assert.Equal("First floor 100%/100/100 Input(#110) Camera(#111) Input(#131)", r(0))
        Assert.Equal("Map 1 saved 150", r(1))
        Assert.Equal("Ground floor 150%/150/150 Door(#102) Input(#104) Output(#105) Controller(#106) Camera(#107) Action(#108) MapLink(#109) Action(#112) InputsGroup(#132)", r(2))
        Assert.Equal("badges 5 actions True", r(3))
        ' The double-click opens the same first floor at 100 % as the link's menu did.
        Assert.Equal(r(0), r(4))
    End Sub

    Public Shared Sub NavigateSteps(s As Scenario)
        Ready(s)
        For Each tool In {"biSelect", "biZoom", "biPan"}
            Click(s, tool)
            ' The tool's Name is read back from the diagram controller right after each click.
            s.Report(tool & " " & s.UI(Function() F(Of DiagramControl)(s, "diagram1").Controller.ActiveTool.Name))
        Next
        Pick(s, s.Form.biComboMaps, "First floor")
        Pick(s, s.Form.cboMagnification, "300%")
        s.Report(Shown(s))
        Pick(s, s.Form.cboMagnification, "100%")
        s.Report(Shown(s))
        s.UI(Sub()
                 ' Setting Value alone does not zoom. The click handler is then invoked by name,
                 ' so the map follows the bar.
                 s.Form.trackBarExZoom.Value = 75
                 s.Call("trackBarExZoom_click", s.Form.trackBarExZoom, EventArgs.Empty)
             End Sub)
        s.Report(Shown(s))
        ' The first round of clicks hides the layers, table and overview panels. The second round
        ' shows them again, and the map stays visible both times.
        Click(s, "biLayers")
        Click(s, "biAlarmTable")
        Click(s, "biPanAndZoom")
        s.Report(s.UI(Function() String.Format("layers {0} table {1} map {2} overview {3}", F(Of Control)(s, "gpnlLayers").Visible, F(Of GroupingGrid)(s, "gridAlarms").Visible, F(Of Control)(s, "diagram1").Visible, F(Of Control)(s, "gpnlOverview").Visible)))
        Click(s, "biLayers")
        Click(s, "biAlarmTable")
        Click(s, "biPanAndZoom")
        s.Report(s.UI(Function() String.Format("layers {0} table {1} map {2} overview {3}", F(Of Control)(s, "gpnlLayers").Visible, F(Of GroupingGrid)(s, "gridAlarms").Visible, F(Of Control)(s, "diagram1").Visible, F(Of Control)(s, "gpnlOverview").Visible)))
    End Sub

    <Fact>
    Public Sub SelectPanAndZoomToolsZoomAndThePanels()
        Dim r = Run("MapViewTests.NavigateSteps").Split(vbLf(0))
        ' The three tool reports come first, in click order.
        Assert.Equal({"biSelect SelectTool", "biZoom ZoomTool", "biPan PanTool"}, r.Take(3))
        ' the camera is drawn only from 50 % to 200 %
        Assert.Equal("First floor 300%/300/300 Input(#110) Input(#131)", r(3))
        Assert.Equal("First floor 100%/100/100 Input(#110) Camera(#111) Input(#131)", r(4))
        Assert.Equal("First floor 75%/75/75 Input(#110) Camera(#111) Input(#131)", r(5))
        Assert.Equal("layers False table False map True overview False", r(6))
        Assert.Equal("layers True table True map True overview True", r(7))
    End Sub

    Public Shared Sub LayerSteps(s As Scenario)
        Ready(s)
        For i = 0 To 3
            ' Copies the loop value so each lambda holds its own item number.
            Dim item = i
            ' Clicks the first four layer items in turn: doors, inputs, outputs and cameras, as
            ' the results show.
            Mouse(s, "lstvLayers", Function(c) CType(c, ListView).Items(item).Bounds.Location + New Size(8, 8), "click 1")
        Next
        s.Report(Shown(s))
        ' A second click on the inputs item brings that layer back.
        Mouse(s, "lstvLayers", Function(c) CType(c, ListView).Items(1).Bounds.Location + New Size(8, 8), "click 1")
        s.Report(Shown(s))
    End Sub

    <Fact>
    Public Sub LayerListHidesAndShowsDoorsInputsOutputsAndCameras()
        Dim r = Run("MapViewTests.LayerSteps").Split(vbLf(0))
        ' the alarmed front door and PIR hall stay, as the code wants for alarmed symbols
        Assert.Equal("Ground floor 100%/100/100 Controller(#106) Action(#108) MapLink(#109) Action(#112) InputsGroup(#132)", r(0))
        ' Only Input(#104) returns, because PIR hall stays drawn while alarmed.
        Assert.Equal("Ground floor 100%/100/100 Input(#104) Controller(#106) Action(#108) MapLink(#109) Action(#112) InputsGroup(#132)", r(1))
    End Sub

    Public Shared Sub LocateSteps(s As Scenario)
        Ready(s)
        ' Starts on the first floor, so the double-click must switch maps to reach PIR hall's
        ' symbol.
        Pick(s, s.Form.biComboMaps, "First floor")
        Mouse(s, GridTable(s), Row("PIR hall"), "click --repeat 2 --delay 80 1")
        s.Report(s.Form.biComboMaps.TextBoxValue & " " & Selected(s))
        ' a newer alarm: "Window office" is followed
        Dim newer = IO.Path.GetFullPath("alarms2.xml")
        IO.File.WriteAllText(newer, "<aa server=""op1""><al soc=""1"" id=""3"" name=""PIR hall"" aa=""0"" date=""15/12/2024 10:00:00"" prio=""1"" atype=""10""/><al soc=""1"" id=""1"" name=""Front door contact"" aa=""0"" date=""15/12/2024 10:05:00"" prio=""2"" atype=""10""/><al soc=""1"" id=""4"" name=""Window office"" aa=""0"" date=""15/12/2024 10:09:00"" prio=""1"" atype=""10""/></aa>")
        s.Host("refresh aa gui", "-a " & newer)
        ' Waits for the third record, meaning the refresh has reached the grid.
        Scenario.WaitUntil(Function() s.UI(Function() F(Of GroupingGrid)(s, "gridAlarms").Table.Records.Count) = 3, 20)
        Threading.Thread.Sleep(1500)
        s.Report(s.Form.biComboMaps.TextBoxValue & " " & Selected(s))
        ' sorting a column unticks "Auto Select Last Alarm"
        s.UI(Sub() GetType(DataGridView).GetMethod("OnColumnHeaderMouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(GridTable(s)(), {New DataGridViewCellMouseEventArgs(1, -1, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))}))
        s.Report("sorted " & s.UI(Function() F(Of GroupingGrid)(s, "gridAlarms").TableDescriptor.SortedColumns.Count))
        ' Reports the AutoSelectLastAlarm value together with the menu item's tick. The test
        ' expects both to be False after the sort.
        s.Report("auto " & CStr(s.Call("AutoSelectLastAlarm")) & " " & s.UI(Function() s.Form.biAutoSelectLastAlarm.Checked))
    End Sub

    <Fact>
    Public Sub GridRowLocatesItsSymbolAndTheNewestAlarmIsFollowedUntilASort()
        Dim r = Run("MapViewTests.LocateSteps").Split(vbLf(0))
        ' The PIR hall symbol is found on the ground floor and selected.
        Assert.Equal("Ground floor Input_CLOSE(#103)", r(0))
        ' Window office at 10:09 is newer than 10:05 and 10:00, so the selection moves to its
        ' symbol.
        Assert.Equal("Ground floor Input_CLOSE(#104)", r(1))
        Assert.Equal({"sorted 1", "auto False False"}, r.Skip(2).Take(2))
    End Sub

    Public Shared Sub SearchSteps(s As Scenario)
        Ready(s)
        Pick(s, s.Form.cboMagnification, "150%")
        ' typing raises TextChanged and TextUpdate
        For Each typed In {"wi", "win"}
            s.UI(Sub()
                     Dim box = F(Of Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete)(s, "cboSearchName")
                     box.Text = typed
                     ' Setting Text raises TextChanged only. The TextUpdate handler is invoked by
                     ' name to complete what typing does.
                     s.Call("cboSearchName_TextUpdate", box, EventArgs.Empty)
                 End Sub)
            ' Reports the box text, whether Search is enabled, the autocomplete list and the
            ' selection.
            s.Report(s.UI(Function() String.Format("'{0}' {1} [{2}]", F(Of ComboBox)(s, "cboSearchName").Text, F(Of Control)(s, "btnSearch").Enabled, String.Join(",", CType(F(Of Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete)(s, "cboSearchName").AutoCompleteControl.DataSource, IEnumerable).Cast(Of Object)()))) & " " & Selected(s))
        Next
        s.UI(Sub() F(Of Syncfusion.Windows.Forms.Diagram.Controls.Diagram)(s, "diagram1").View.SelectionList.Clear())
        s.UI(Sub() F(Of Button)(s, "btnSearch").PerformClick())
        ' The third space-separated field of Shown is the zoom. The test expects 100% there,
        ' although the step started at 150%.
        s.Report(Shown(s).Split(" "c)(2) & " " & Selected(s))
        ' the search type Outputs lists the siren alone, which is then searched
        s.UI(Sub() F(Of Syncfusion.Windows.Forms.Diagram.Controls.Diagram)(s, "diagram1").View.SelectionList.Clear())
        ' Index 3 is the Outputs search type.
        s.UI(Sub() F(Of ComboBox)(s, "cboSearchType").SelectedIndex = 3)
        s.Report(s.UI(Function() F(Of ComboBox)(s, "cboSearchName").Text) & " " & Selected(s))
        ' Restores the first search type so it does not affect the duplicate-name search.
        s.UI(Sub() F(Of ComboBox)(s, "cboSearchType").SelectedIndex = 0)
        ' two symbols of one input on the first floor
        Pick(s, s.Form.biComboMaps, "First floor")
        ' BeginInvoke is used because this text opens a modal message, which Message then reads
        ' and closes.
        s.Form.BeginInvoke(Sub() F(Of ComboBox)(s, "cboSearchName").Text = "Window office(#)")
        s.Report(Message(s))
    End Sub

    <Fact>
    Public Sub SearchFiltersFromThreeCharactersFindsTheSymbolAndRefusesADuplicateName()
        Dim r = Run("MapViewTests.SearchSteps").Split(vbLf(0))
        ' two characters: no filter, no search
        Assert.Equal("'wi' False [Front door,Back door,PIR hall,Window office,Siren,Hall camera,Hall sensors,First floor] ", r(0))
        ' Three characters filter the list down to Window office, complete the text and select its
        ' symbol.
        Assert.Equal("'Window office' True [Window office] Input_CLOSE(#104)", r(1))
        Assert.StartsWith("100%/", r(2))
        Assert.EndsWith(" Input_CLOSE(#104)", r(2))
        Assert.Equal("Siren Output_CLOSE(#105)", r(3))
        Assert.Equal("Duplicate symbol name! Search cannot be done.", r(4))
    End Sub

    Public Shared Sub RefreshSteps(s As Scenario)
        Ready(s)
        ' Keeps the index object, so after F5 a reference comparison shows whether a new one was
        ' built.
        Dim index = s.Call("dbSymbolNamesCollection")
        ' The click at (5, 5) focuses the diagram, so F5 reaches it.
        Mouse(s, "diagram1", Function(c) New PointF(5, 5), "click 1 key F5")
        Threading.Thread.Sleep(3000)
        s.Report("index rebuilt " & (s.Call("dbSymbolNamesCollection") IsNot index) & " " & Shown(s))
        Click(s, "biRefresh")
    End Sub

    <Fact>
    Public Sub F5AndTheRefreshButtonRebuildTheIndexReloadTheMapAndAskTheHostAgain()
        Dim host As String = Nothing
        Dim r = Run("MapViewTests.RefreshSteps", host:=host).Split(vbLf(0))
        Assert.Equal("index rebuilt True Ground floor 100%/100/100 Door(#102) Input(#104) Output(#105) Controller(#106) Camera(#107) Action(#108) MapLink(#109) Action(#112) InputsGroup(#132)", r(0))
        For Each request In {"Get_aaXML", "Get_ioXML", "Get_ActualMode_XML"}
            ' Splitting on the tag gives one more piece than there are occurrences. Two tags give
            ' three pieces, which counts 2. The test expects three of each request across the
            ' start, F5 and the button.
            Assert.Equal(3, host.Split({"<cmd>" & request & "</cmd>"}, StringSplitOptions.None).Length - 1)
        Next
    End Sub

    Public Shared Sub ProfileSteps(s As Scenario)
        Ready(s)
        ' operator 16 left the ground floor at 150 % with the inputs hidden
        s.Report(Shown(s))
        Pick(s, s.Form.biComboMaps, "First floor")
        Pick(s, s.Form.cboMagnification, "200%")
        Mouse(s, "lstvLayers", Function(c) CType(c, ListView).Items(3).Bounds.Location + New Size(8, 8), "click 1")
        ' The close is timed, and anything under 3 s reports "time", so the line stays stable.
        Dim clock = Stopwatch.StartNew()
        s.UI(Sub() s.Form.Close())
        s.Report("closed in " & If(clock.ElapsedMilliseconds < 3000, "time", clock.ElapsedMilliseconds & " ms"))
        s.Report(Sql("SELECT Is_Doors_Layer_Visible, Is_Inputs_Layer_Visible, Is_Outputs_Layer_Visible, Is_Cameras_Layer_Visible, Diagram_Magnification, Last_Recently_Inused_Map_ID FROM USERS_PROFILE WHERE User_ID = 16"))
    End Sub

    <Fact>
    Public Sub ExitUpdatesTheOperatorsProfileWhichTheNextStartRestores()
        Dim r = Run("MapViewTests.ProfileSteps", "1111111111111,EN,16,operator16").Split(vbLf(0))
        Assert.Equal("Ground floor 150%/150/150 Door(#102) Output(#105) Controller(#106) Camera(#107) Action(#108) MapLink(#109) Action(#112) InputsGroup(#132)", r(0))
        Assert.Equal("closed in time", r(1))
        ' In order: doors 1, inputs 0, outputs 1, cameras 0 (item 3 was clicked), zoom 200 and
        ' last map 2, the first floor.
        Assert.Equal("1|0|1|0|200|2", r(2))
    End Sub

    Public Shared Sub InstructionSteps(s As Scenario)
        Ready(s)
        ' A single click selects PIR hall's row, so its instruction should fill the panel.
        Mouse(s, GridTable(s), Row("PIR hall"), "click 1")
        s.Report(s.UI(Function() F(Of RichTextBox)(s, "rtxtInstruction").Text))
        s.Report("under the title: " & s.UI(Function() F(Of RichTextBox)(s, "rtxtInstruction").Top >= F(Of Control)(s, "glblInstruction").Bottom))
        ' each alarm refresh clears the panel; the newest alarm is then selected
        Dim newer = IO.Path.GetFullPath("alarms2.xml")
        IO.File.WriteAllText(newer, "<aa server=""op1""><al soc=""1"" id=""3"" name=""PIR hall"" aa=""0"" date=""15/12/2024 10:00:00"" prio=""1"" atype=""10""/><al soc=""1"" id=""4"" name=""Window office"" aa=""0"" date=""15/12/2024 10:09:00"" prio=""1"" atype=""10""/></aa>")
        s.Host("refresh aa gui", "-a " & newer)
        ' Waits for both records and for the first instruction to be gone. The refresh clears the
        ' panel and the newest alarm, Window office, is selected after it.
        Scenario.WaitUntil(Function() s.UI(Function() F(Of GroupingGrid)(s, "gridAlarms").Table.Records.Cast(Of Object)().Count) = 2 AndAlso s.UI(Function() F(Of RichTextBox)(s, "rtxtInstruction").Text) <> "Send the guard to the hall", 20)
        Threading.Thread.Sleep(1000)
        s.Report(s.UI(Function() F(Of RichTextBox)(s, "rtxtInstruction").Text))
    End Sub

    <Fact>
    Public Sub TheSelectedAlarmsInstructionIsShown()
        Dim r = Run("MapViewTests.InstructionSteps").Split(vbLf(0))
        Assert.Equal({"Send the guard to the hall", "under the title: True", "Close the office window"}, r.Take(3))
    End Sub
#End Region

#Region "Rules"
    Public Shared Sub DefaultMapSteps(s As Scenario)
        Ready(s)
        s.Report(Shown(s))
    End Sub

    <Fact>
    Public Sub TheDefaultMapWinsOverTheLastUsedMap()
        ' operator 17 last used the first floor at 150 %; the ground floor is the default map
        Dim r = Run("MapViewTests.DefaultMapSteps", "1111111111111,EN,17,operator17").Split(vbLf(0))
        Assert.StartsWith("Ground floor 100%/100/100 ", r(0))
    End Sub

    Public Shared Sub MissingDiagramSteps(s As Scenario)
        Ready(s)
        Dim maps = IO.Path.Combine(Environment.CurrentDirectory, "Media", "Maps")
        ' Removes the first floor's diagram file, map 2, while the empty diagram file exists. The
        ' first floor then opens with no symbols.
        IO.File.Delete(IO.Path.Combine(maps, "2.edd"))
        ' Using closes the file once the empty model has been saved, before the program reads it.
        Using empty = IO.File.Create(IO.Path.Combine(maps, "EmptyDiagram.edd"))
            Call New Model().Save(empty)
        End Using
        Pick(s, s.Form.biComboMaps, "First floor")
        s.Report(Shown(s))
        Pick(s, s.Form.biComboMaps, "Ground floor")
        IO.File.Delete(IO.Path.Combine(maps, "EmptyDiagram.edd"))
        ' Without wait, because with neither diagram file present the pick shows a message.
        Pick(s, s.Form.biComboMaps, "First floor", False)
        s.Report(Message(s))
        Threading.Thread.Sleep(1500)
        ' Reports the map name the program keeps, which stays Ground floor.
        s.Report(Shown(s) & " | " & s.UI(Function() CType(s.Call("objMapDiagram"), DDSMapDiagram).MapName))
    End Sub

    <Fact>
    Public Sub AMapWithoutItsDiagramOpensTheEmptyDiagramOrTellsToInitializeIt()
        Dim r = Run("MapViewTests.MissingDiagramSteps").Split(vbLf(0))
        ' The trailing space means no symbols were drawn.
        Assert.Equal("First floor 100%/100/100 ", r(0))
        Assert.Equal("MapDiagram = 'first' Not yet initilized, use Position Screen to Initialize the map.", r(1))
        ' the ground floor stays on screen and in the program's map fields (the combo keeps the name picked)
        Assert.StartsWith("First floor 100%/100/100 Door(#102) Input(#104)", r(2))
        Assert.EndsWith("| Ground floor", r(2))
    End Sub

    Public Shared Sub NewProfileSteps(s As Scenario)
        Ready(s)
        ' Operator 5 has no profile row before exit.
        s.Report("before " & Sql("SELECT COUNT(*) FROM USERS_PROFILE WHERE User_ID = 5"))
        ' Item 2 is the outputs layer, so the row inserted at exit has outputs at 0.
        Mouse(s, "lstvLayers", Function(c) CType(c, ListView).Items(2).Bounds.Location + New Size(8, 8), "click 1")
        s.UI(Sub() s.Form.Close())
        s.Report(Sql("SELECT Is_Doors_Layer_Visible, Is_Inputs_Layer_Visible, Is_Outputs_Layer_Visible, Is_Cameras_Layer_Visible FROM USERS_PROFILE WHERE User_ID = 5"))
    End Sub

    <Fact>
    Public Sub AnOperatorWithoutAProfileGetsOneInsertedAtExit()
        Dim r = Run("MapViewTests.NewProfileSteps").Split(vbLf(0))
        Assert.Equal({"before 0", "1|1|0|1"}, r.Take(2))
    End Sub
#End Region
End Class
