Imports System.Reflection
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Grid.Grouping

''' <summary>
''' The operator's commands to the host, chosen as the operator does: a click on a symbol of the
''' sample map (position tags 1-2 doors, 3-4 inputs, 5 output "Siren", 6 controller, 7 camera,
''' 8 action, 9 map link, 12 process), a row of the alarm grid and its menu, the status bar. What the
''' program sent is what the host stand-in printed.
''' </summary>
<Collection("Display")>
Public Class CommandTests

    ''' <summary>
    ''' Builds the exact text the host is expected to print for one command. It puts cmd and param
    ''' into a perform element with no spacing, so an assertion matches only when the program's
    ''' output agrees character for character, element order included.
    ''' </summary>
    Private Shared Function Sent(cmd As String, param As String) As String
        Return "<perform><cmd>" & cmd & "</cmd><param>" & param & "</param></perform>"
    End Function

    ''' <summary>
    ''' Takes name/value pairs flattened into one array: each even index is an element name and the
    ''' next index is its value. For example, Query("UserID", "5") gives
    ''' &lt;query&gt;&lt;UserID&gt;5&lt;/UserID&gt;&lt;/query&gt;. An odd count makes fields(i + 1)
    ''' run past the end and throw.
    ''' </summary>
    Private Shared Function Query(ParamArray fields As String()) As String
        Dim q = ""
        For i = 0 To fields.Length - 1 Step 2
            q &= "<" & fields(i) & ">" & fields(i + 1) & "</" & fields(i) & ">"
        Next
        Return "<query>" & q & "</query>"
    End Function

    ' ---- 1. acknowledge ----
    Public Shared Sub Acknowledge(s As Scenario)
        ' Ready comes before every interaction because Click and GridRow look up a node by tag and
        ' a grid record by InputID with First, which throws while the map or grid is still empty.
        Ready(s)
        ' Right-clicks tag 101 and chooses the door acknowledge item; the test expects this to
        ' send InputID 1.
        Click(s, 101, s.Form.miDoorAcknowledge)
        ' This is the second route, through the grid menu on the row whose InputID is 3. Settle
        ' then keeps the run going until both commands have been printed.
        GridRow(s, 3, s.Form.miGridAcknowledge)
        Settle()
    End Sub

    <Fact>
    Public Sub AcknowledgeFromTheDoorMenuAndTheGridSendsTheInputAndTheUser()
        Dim host As String = Nothing
        SampleSiteRun.RunScenario("CommandTests.Acknowledge", , host)
        ' Each Contains checks a whole perform element, so InputName, UserID and Us must come out
        ' in exactly this order.
        Assert.Contains(Sent("AckAlarm", Query("InputID", "1", "InputName", "Front door contact", "UserID", "5", "Us", "operator1")), host)
        Assert.Contains(Sent("AckAlarm", Query("InputID", "3", "InputName", "PIR hall", "UserID", "5", "Us", "operator1")), host)
    End Sub

    ' ---- 2. confirm with a comment ----
    Public Shared Sub Confirm(s As Scenario)
        ' Acknowledged first has the host report Window office and PIR hall as acknowledged, so
        ' the confirmation runs against alarms in that state.
        Ready(s) : Acknowledged(s)
        ' Answer posts the click with BeginInvoke because the dialog is modal; a direct call would
        ' not return until the dialog closed. The reported line holds the dialog's name, date and
        ' type fields.
        s.Report(Answer(s, Sub() Click(s, 104, s.Form.miInputConfirm), DialogResult.OK, "Window shut"))
        Settle()
    End Sub

    <Fact>
    Public Sub ConfirmFromTheInputMenuSendsTheCommentTyped()
        Dim host As String = Nothing
        Dim r = SampleSiteRun.RunScenario("CommandTests.Confirm", , host)
        ' The first reported line is the dialog summary; its date field must show the time
        ' Acknowledged wrote for Window office.
        Assert.StartsWith("GetConfirmationComments Window office|", r)
        Assert.Contains("2024 09:50:00|", r)
        Assert.Contains(Sent("ConfirmAlarm", Query("InputID", "4", "InputName", "Window office", "UserID", "5", "Us", "operator1", "ConfirmText", "Window shut")), host)
    End Sub

    ''' <summary>PIR hall is open (io.xml): ConfirmOnlyNotOnAlarm 2 asks, 1 refuses, 0 goes on to the comment.</summary>
    Public Shared Sub ConfirmOpenInput(s As Scenario)
        Ready(s) : Acknowledged(s)
        ' alarmConfirmationType is a private instance field of frmMain. It is set by reflection so
        ' that one run can try each setting in turn.
        Dim field = GetType(frmMain).GetField("alarmConfirmationType", BindingFlags.Instance Or BindingFlags.NonPublic)
        ' Each step is a field value, a space, then the DialogResult name used to answer the box.
        ' For example, "2 No" stores 2 and answers No. The last step, "2 Yes", is the only one
        ' expected to reach the host.
        For Each step1 In {"2 No", "1 OK", "0 Cancel", "2 Yes"}
            field.SetValue(s.Form, CByte(step1.Substring(0, 1)))
            ' Substring(2) skips the digit and the space, so "0 Cancel" parses to
            ' DialogResult.Cancel.
            Dim reply = CType([Enum].Parse(GetType(DialogResult), step1.Substring(2)), DialogResult)
            ' The "step …" comment is typed only if the box is the confirmation dialog. The test
            ' asserts that no "step" text reaches the host, so Cancel in step 0 must send nothing.
            s.Report(step1 & ": " & Answer(s, Sub() GridRow(s, 3, s.Form.miGridConfirm), reply, "step " & step1))
            ' After Yes, a second modal box follows; Answer is given no click here and only waits
            ' for that box, then types "Guard sent".
            If reply = DialogResult.Yes Then s.Report(Answer(s, Nothing, DialogResult.OK, "Guard sent"))
        Next
        Settle()
    End Sub

    <Fact>
    Public Sub ConfirmingAnOpenInputFollowsConfirmOnlyNotOnAlarmAndCancelSendsNothing()
        Dim host As String = Nothing
        ' The report is split on line feeds into one line per Report call in call order, so r(4)
        ' is the dialog that follows the Yes step.
        Dim r = SampleSiteRun.RunScenario("CommandTests.ConfirmOpenInput", , host).Split(CChar(vbLf))
        Assert.StartsWith("2 No: MessageBox", r(0))
        Assert.StartsWith("1 OK: MessageBox", r(1))
        Assert.StartsWith("0 Cancel: GetConfirmationComments PIR hall|", r(2))
        Assert.StartsWith("2 Yes: MessageBox", r(3))
        Assert.StartsWith("GetConfirmationComments PIR hall|", r(4))
        Assert.DoesNotContain("step", host)
        ' A single ConfirmAlarm line proves that the No, OK and Cancel steps sent nothing.
        Assert.Single(host.Split(CChar(vbLf)).Where(Function(l) l.Contains("<cmd>ConfirmAlarm</cmd>")))
        Assert.Contains(Sent("ConfirmAlarm", Query("InputID", "3", "InputName", "PIR hall", "UserID", "5", "Us", "operator1", "ConfirmText", "Guard sent")), host)
    End Sub

    ' ---- 3. confirm all ----
    Public Shared Sub ConfirmAll(s As Scenario)
        Ready(s)
        ' The first press is answered No and the second Yes. The pause between them lets the first
        ' box close and the No be handled before the next press.
        s.Report(Answer(s, Sub() s.Form.biConfirmAll.PerformClick(), DialogResult.No))
        Threading.Thread.Sleep(500)
        s.Report(Answer(s, Sub() s.Form.biConfirmAll.PerformClick(), DialogResult.Yes))
        Settle()
    End Sub

    <Fact>
    Public Sub ConfirmAllSendsTheUserOnYesOnly()
        Dim host As String = Nothing
        SampleSiteRun.RunScenario("CommandTests.ConfirmAll", , host)
        ' Exactly one ConfirmAllAlarm line means the No answer sent nothing.
        Assert.Single(host.Split(CChar(vbLf)).Where(Function(l) l.Contains("<cmd>ConfirmAllAlarm</cmd>")))
        Assert.Contains(Sent("ConfirmAllAlarm", Query("UserID", "5")), host)
    End Sub

    ' ---- 4. deactivate an input, return it to normal ----
    Public Shared Sub InputActions(s As Scenario)
        Ready(s)
        ' The three routes are input tag 104, door tag 102 and the grid row of InputID 3. The test
        ' expects CodeAction 1 for deactivation and 9 for both return-to-normal items.
        Click(s, 104, s.Form.miInputDeactivation)
        Click(s, 102, s.Form.miDoorReturnInputToNormalMode)
        GridRow(s, 3, s.Form.miGridReturnToNormalMode)
        Settle()
    End Sub

    <Fact>
    Public Sub InputDeactivationAndReturnToNormalSendTheInputAndTheCode()
        Dim host As String = Nothing
        SampleSiteRun.RunScenario("CommandTests.InputActions", , host)
        Assert.Contains(Sent("ActivateDeactiveInput", Query("InputID", "4", "CodeAction", "1")), host)
        Assert.Contains(Sent("ActivateDeactiveInput", Query("InputID", "2", "CodeAction", "9")), host)
        Assert.Contains(Sent("ActivateDeactiveInput", Query("InputID", "3", "CodeAction", "9")), host)
    End Sub

    ' ---- 5. drive a relay ----
    Public Shared Sub Relays(s As Scenario)
        Ready(s)
        ' Only the item on tag 105 is expected to carry a nonzero Duration (4); the three door
        ' items send 0 with action codes 6, 7 and 1.
        Click(s, 105, s.Form.miOutputActivateDuring)
        Click(s, 101, s.Form.miDoorActivateOutputContinuously)
        Click(s, 101, s.Form.miDoorDeactivateOutputContinuously)
        Click(s, 101, s.Form.miDoorReturnOutputToNormalMode)
        Settle()
    End Sub

    <Fact>
    Public Sub RelayItemsSendTheOutputWithTheirActionCodes()
        Dim host As String = Nothing
        SampleSiteRun.RunScenario("CommandTests.Relays", , host)
        ' relay builds the expected OutputAction element from an output id, an action code and a
        ' duration; UserID is always 5 here.
        Dim relay = Function(id As String, action As String, duration As String) Sent("OutputAction", Query("OutputID", id, "Action", action, "UserID", "5", "Duration", duration))
        Assert.Contains(relay("3", "12", "4"), host)
        Assert.Contains(relay("1", "6", "0"), host)
        Assert.Contains(relay("1", "7", "0"), host)
        Assert.Contains(relay("1", "1", "0"), host)
    End Sub

    ' ---- 6. property screens ----
    Public Shared Sub Screens(s As Scenario)
        Ready(s)
        ' Each property item is chosen on a symbol of its own kind; the grid item on InputID 1
        ' reaches the input screen from the alarm list.
        Click(s, 101, s.Form.miDoorOpenReaderProperty)
        Click(s, 103, s.Form.miInputOpenProperties)
        Click(s, 105, s.Form.miOutputOpenProperties)
        Click(s, 107, s.Form.miCameraOpenProperties)
        Click(s, 109, s.Form.miMapOpenProperties)
        GridRow(s, 1, s.Form.miGridOpenInputProperty)
        Settle()
    End Sub

    <Fact>
    Public Sub PropertyScreenItemsSendTheScreenAndTheRecord()
        Dim host As String = Nothing
        SampleSiteRun.RunScenario("CommandTests.Screens", , host)
        ' Each entry is a screen name and a record id separated by one space; the split turns them
        ' into Param1 and onRecordID.
        For Each screen In {"ID_Reader 1", "ID_Input 3", "ID_Output 3", "ID_Camera 1", "ID_Maps 2", "ID_Input 1"}
            Dim p = screen.Split(" "c)
            ' OpenScreen carries a tt element rather than a query, so it is written out here
            ' instead of built with Query.
            Assert.Contains(Sent("OpenScreen", "<tt><Param1>" & p(0) & "</Param1><onRecordID>" & p(1) & "</onRecordID></tt>"), host)
        Next
    End Sub

    ' ---- 7. camera preview ----
    Public Shared Sub Camera(s As Scenario)
        Ready(s)
        Click(s, 107, s.Form.miCameraActivate)
        Settle()
    End Sub

    <Fact>
    Public Sub ActivateCameraSendsThePreviewForThisMachine()
        Dim host As String = Nothing
        SampleSiteRun.RunScenario("CommandTests.Camera", , host)
        ' The expected text has one space between Param1 and Param2 and ends with this machine's
        ' name, so it matches only when taken on the machine that ran the program.
        Assert.Contains(Sent("PreviewVideo", "<tt><Param1>1</Param1> <Param2>" & Environment.MachineName & "</Param2></tt>"), host)
    End Sub

    ' ---- 8. a symbol's double-click action ----
    Public Shared Sub DoubleClicks(s As Scenario)
        Ready(s)
        ' These are left double-clicks in this order. Tag 109 comes last, and the map id reported
        ' after the loop is expected to be 2.
        For Each tag In {108, 112, 107, 106, 101, 109}
            Click(s, tag, Nothing, MouseButtons.Left, 2)
        Next
        ' Reads objMapDiagram through s.Call and casts it to DDSMapDiagram to report which map is
        ' current after the clicks.
        s.Report("map " & CType(s.Call("objMapDiagram"), DDSMapDiagram).MapID)
        Settle()
    End Sub

    <Fact>
    Public Sub DoubleClickRunsTheSymbolsExecuteType()
        Dim host As String = Nothing
        Assert.Equal("map 2", SampleSiteRun.RunScenario("CommandTests.DoubleClicks", , host).Split(CChar(vbLf))(0))
        Assert.Contains(Sent("ExecuteAction", "<tt><pID>1</pID></tt>"), host)
        Assert.Contains(Sent("ExecuteProcess", "<tt><pID>1</pID></tt>"), host)
        Assert.Contains(Sent("PreviewVideo", "<tt><Param1>1</Param1> <Param2>" & Environment.MachineName & "</Param2></tt>"), host)
        Assert.Contains(Sent("OpenScreen", "<tt><Param1>ID_Controllers</Param1><onRecordID>1</onRecordID></tt>"), host)
        Assert.Contains(Sent("OpenScreen", "<tt><Param1>ID_Reader</Param1><onRecordID>1</onRecordID></tt>"), host)
    End Sub

    ' ---- the rules: permission flags and the actions gate ----

    ''' <summary>Reports which command items the operator finds enabled, then tries to acknowledge at the door.</summary>
    Public Shared Sub Items(s As Scenario)
        Ready(s)
        Dim f = s.Form
        ' The order of this array fixes the order of digits in the report and must match the
        ' theory data: the first digit is the door acknowledge item and the third is biConfirmAll.
        Dim items As Object() = {f.miDoorAcknowledge, f.miDoorConfirm, f.biConfirmAll, f.miDoorInputDeactivation, f.miDoorActivateOutputDuring,
                                 f.miDoorOpenReaderProperty, f.miInputOpenProperties, f.miOutputOpenProperties, f.miMapOpenProperties,
                                 f.miNetworkOpenProperties, f.miControllerOpenProperties, f.miInputsGroupOpenProperties, f.miCameraOpenProperties}
        ' CallByName reads Enabled late-bound because the array mixes item types. Each item gives
        ' "1" or "0", read on the UI thread.
        s.Report(String.Concat(items.Select(Function(i) If(s.UI(Function() CBool(CallByName(i, "Enabled", CallType.Get))), "1", "0"))))
        ' Choose clicks only enabled items, so this attempt sends AckAlarm only when the first
        ' digit is 1.
        Click(s, 101, f.miDoorAcknowledge)
        Settle()
    End Sub

    ''' <summary>
    ''' Each case pairs a command line with the thirteen expected digits. For example, the case
    ''' whose first field starts with 2 expects every item disabled, while the last two cases expect
    ''' the same pattern for different users.
    ''' </summary>
    <Theory>
    <InlineData("1101010101010,EN,5,operator1", "1101010100010")>
    <InlineData("2111111111111,EN,5,operator1", "0000000000000")>
    <InlineData("1111111111111,EN,21,screen24", "1111111110111")>
    <InlineData("1111111111111,EN,22,noscreen24", "0000011110111")>
    <InlineData("1111111111111,EN,23,readonlysite", "0000011110111")>
    Public Sub CommandItemsFollowTheFlagsAndTheActionsGate(commandLine As String, enabled As String)
        Dim host As String = Nothing
        Assert.Equal(enabled, SampleSiteRun.RunScenario("CommandTests.Items", commandLine, host).Split(CChar(vbLf))(0))
        ' Ties the host output to the first digit: AckAlarm must appear exactly when the door
        ' acknowledge item was reported enabled.
        Assert.Equal(enabled.StartsWith("1"), host.Contains("<cmd>AckAlarm</cmd>"))
    End Sub

    ' ---- the operator's hand ----

    ''' <summary>Gives the host stand-in time to print what was sent before the program ends.</summary>
    Private Shared Sub Settle()
        ' This is a fixed wait, not a condition; every scenario calls it last, after its final
        ' command.
        Threading.Thread.Sleep(1000)
    End Sub

    ''' <summary>Waits until the map's symbols and the host's alarms are on screen.</summary>
    Private Shared Sub Ready(s As Scenario)
        ' The screen counts as ready once the grid has a record and the map has more than nine
        ' nodes, within the limit of 60 given to WaitUntil; otherwise the scenario fails.
        Assert.True(Scenario.WaitUntil(Function() s.UI(Function() Grid(s).Table.Records.Count > 0 AndAlso Map(s).Model.Nodes.Count > 9), 60))
    End Sub

    Private Shared Function Grid(s As Scenario) As GridGroupingControl
        ' Looks the control up again through s.Call on every use instead of keeping a reference.
        Return CType(s.Call("gridAlarms"), GridGroupingControl)
    End Function

    Private Shared Function Map(s As Scenario) As Controls.Diagram
        Return CType(s.Call("diagram1"), Controls.Diagram)
    End Function

    ''' <summary>
    ''' Has the host report the alarms of Window office and PIR hall acknowledged; PIR hall, the last
    ''' one (the grid's first row, which the map follows), keeps the ground floor on screen.
    ''' </summary>
    Private Shared Sub Acknowledged(s As Scenario)
        ' The file goes in the working directory; its full path is handed to the host after -a.
        Dim file = Path.GetFullPath("alarms-acknowledged.xml")
        IO.File.WriteAllText(file, "<aa server=""op1""><al soc=""1"" id=""4"" name=""Window office"" aa=""1"" date=""15/12/2024 09:50:00"" prio=""1"" atype=""10""/>" &
                                   "<al soc=""1"" id=""3"" name=""PIR hall"" aa=""1"" date=""15/12/2024 10:00:00"" prio=""1"" atype=""10""/></aa>")
        s.Host("refresh aa gui", "-a " & file)
        ' Waits for exactly the two alarms from the file, with ActiveAlarmValue "1" in the first
        ' row. The half second after lets the map follow that row before any symbol is clicked.
        Assert.True(Scenario.WaitUntil(Function() s.UI(Function() Grid(s).Table.Records.Count = 2 AndAlso CStr(Grid(s).Table.Records(0).GetValue("ActiveAlarmValue")) = "1"), 20))
        Threading.Thread.Sleep(500)
    End Sub

    ''' <summary>
    ''' Presses and releases a mouse button over the symbol placed with this position tag (right: its
    ''' menu opens) and chooses the item, in one go: no other mouse event comes between them.
    ''' </summary>
    Private Shared Sub Click(s As Scenario, tag As Long, Optional item As ToolStripItem = Nothing, Optional button As MouseButtons = MouseButtons.Right, Optional clicks As Integer = 1)
        s.UI(Sub()
                 Dim d = Map(s)
                 ' Takes the first node whose Tag converts to this tag and skips nodes with no
                 ' Tag; no match throws and fails the scenario.
                 Dim r = d.Model.Nodes.Cast(Of Node).First(Function(x) x.Tag IsNot Nothing AndAlso CLng(x.Tag) = tag).BoundingRectangle
                 ' Takes the centre of the node's bounding rectangle and converts it from model
                 ' coordinates to the diagram's client coordinates, so the events land on the
                 ' symbol.
                 Dim p = d.ModelToClient(New PointF(r.X + r.Width / 2, r.Y + r.Height / 2))
                 Dim e As New MouseEventArgs(button, 1, CInt(p.X), CInt(p.Y), 0)
                 ' The cursor is moved to the same point too, so code that reads Cursor.Position
                 ' finds it over the symbol.
                 Cursor.Position = d.PointToScreen(e.Location)
                 For Each m In {"OnMouseDown", "OnMouseUp"}
                     ' Invokes the protected OnMouseDown and OnMouseUp by reflection. Because
                     ' everything runs in one UI call, no other mouse message comes between them.
                     GetType(Control).GetMethod(m, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(d, {e})
                 Next
                 ' OnDoubleClick follows the down/up pair, while the MouseEventArgs keeps a click
                 ' count of 1.
                 If clicks = 2 Then GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(d, {EventArgs.Empty})
                 ' Choose runs in the same UI callback, so the item is clicked while the menu from
                 ' the right click is still up.
                 If item IsNot Nothing Then Choose(s, item)
             End Sub)
    End Sub

    ''' <summary>Clicks the grid row of this input, then opens the grid's menu over it.</summary>
    Private Shared Sub GridRow(s As Scenario, inputID As Long, Optional item As ToolStripItem = Nothing)
        s.UI(Sub()
                 Dim g = Grid(s), tc = g.TableControl
                 ' The record index of this input is used as the display row for column 0.
                 Dim row = Enumerable.Range(0, g.Table.Records.Count).First(Function(i) CLng(g.Table.Records(i).GetValue("InputID")) = inputID)
                 Dim r = tc.GetCellDisplayRectangle(0, row, False)
                 ' Left click five pixels inside the cell's left edge, at half its height.
                 Dim e As New MouseEventArgs(MouseButtons.Left, 1, r.X + 5, r.Y + r.Height \ 2, 0)
                 For Each m In {"OnMouseDown", "OnMouseUp"}
                     GetType(Control).GetMethod(m, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tc, {e})
                 Next
                 ' A left click does not open a context menu, so the grid menu is shown at the
                 ' click point before the item is chosen.
                 s.Form.GridContextMenuStrip.Show(tc, New Point(e.X, e.Y))
                 If item IsNot Nothing Then Choose(s, item)
             End Sub)
    End Sub

    ''' <summary>Clicks the menu item as the operator can: only when it is enabled.</summary>
    Private Shared Sub Choose(s As Scenario, item As ToolStripItem)
        ' Disabled items are skipped without any error; the tests notice that only because a
        ' command is absent from the host output.
        s.UI(Sub() If item.Enabled Then item.PerformClick())
    End Sub

    ''' <summary>
    ''' Does the click without waiting for it, then answers the modal box it opens (typing the
    ''' comment into the confirmation dialog). Gives back the box's kind and what it shows.
    ''' </summary>
    Private Shared Function Answer(s As Scenario, click As Action, result As DialogResult, Optional comment As String = Nothing) As String
        ' BeginInvoke posts the click and returns, so the wait below runs while the modal box is
        ' open. A Nothing click means a box is already on its way from the previous answer.
        If click IsNot Nothing Then s.Form.BeginInvoke(click)
        Dim box As Form = Nothing
        Assert.True(Scenario.WaitUntil(Function()
                                           ' The last visible modal form in OpenForms is taken as
                                           ' the box to answer.
                                           box = s.UI(Function() Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f.Visible))
                                           Return box IsNot Nothing
                                       End Function, 10))
        Dim shown = s.UI(Function()
                             Dim d = TryCast(box, DialogUtility.GetConfirmationComments)
                             ' Any other modal form is reported by its title only, and the comment
                             ' is ignored.
                             If d Is Nothing Then Return "MessageBox " & box.Text
                             d.rtxtComments.Text = comment
                             Return "GetConfirmationComments " & d.txtInputName.Text & "|" & d.txtAlarmDate.Text & "|" & d.txtAlarmType.Text
                         End Function)
        ' Setting DialogResult on a modal form closes it, and ShowDialog returns that value.
        s.UI(Sub() box.DialogResult = result)
        ' This wait is not asserted. The 300 ms after it lets the program act on the answer before
        ' the next step.
        Scenario.WaitUntil(Function() Not s.UI(Function() box.Visible), 10)
        Threading.Thread.Sleep(300)
        Return shown
    End Function
End Class
