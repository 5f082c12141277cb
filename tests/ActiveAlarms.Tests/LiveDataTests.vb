Imports System.Reflection
Imports Syncfusion.Windows.Forms.Diagram

''' <summary>
''' Live data from the host: one start of the program on the sample site serves the jobs
''' (each pushed through the host stand-in) and the rules; each Fact reads its part of the reports.
''' </summary>
<Collection("Display")>
Public Class LiveDataTests

    Private Shared ReadOnly Run As New Lazy(Of String())(
        Function()
            Dim host As String = Nothing
            Dim reports = SampleSiteRun.RunScenario("LiveDataTests.Live", host:=host)
            Return {reports, host}
        End Function)

    ''' <summary>The value a scenario reported under the key.</summary>
    Private Shared Function R(key As String) As String
        Dim line = Run.Value(0).Split(CChar(vbLf)).FirstOrDefault(Function(l) l.StartsWith(key & "="))
        Assert.True(line IsNot Nothing, key & " not reported: " & Run.Value(0))
        Return line.Substring(key.Length + 1)
    End Function

    ' ---- helpers of the scenarios ----

    Private Shared Function Node(s As Scenario, name As String) As WELDAVIKNode
        Return s.UI(Function() CType(s.Call("weldavikModel"), DDSModel).ddsNodes.Cast(Of WELDAVIKNode)().First(Function(n) n.Name = name))
    End Function

    Private Shared Function State(s As Scenario, name As String) As String
        Dim n = Node(s, name)
        Return String.Format("oc={0} aa={1} relay={2} comm={3}", CInt(n.OpenCloseState), CInt(n.AlarmAnimationState), CInt(n.RelayAnimationState), CInt(n.CommunicationAnimationState))
    End Function

    Private Shared Function Text(s As Scenario, item As String) As String
        Return s.UI(Function() CStr(CallByName(s.Call(item), If(item.StartsWith("txt"), "TextBoxValue", "Text"), CallType.Get)))
    End Function

    ''' <summary>Writes the data file and has the host stand-in push it ("aa", "io" or "am").</summary>
    Private Shared Sub Push(s As Scenario, kind As String, xml As String)
        Dim file = Path.GetFullPath(kind & Guid.NewGuid().ToString("N") & ".xml")
        IO.File.WriteAllText(file, xml)
        s.Host("refresh " & kind & " gui", "-" & If(kind = "am", "m", kind.Substring(0, 1)) & " " & file)
    End Sub

    Private Shared Sub Sql(text As String)
        Process.Start(New ProcessStartInfo("sqlite3", "Site.mdb """ & text & """") With {.UseShellExecute = False}).WaitForExit()
    End Sub

    Private Shared Function IoXml(inputs As String, relays As String) As String
        Return "<io><ctr1 io=""" & inputs.PadRight(16, "0"c) & relays.PadRight(64, "0"c) & "00000000""/></io>"
    End Function

    ''' <summary>The tooltip after the mouse rests on the symbol ("inactive: " before it when it is not shown).</summary>
    Private Shared Function Tip(s As Scenario, name As String) As String
        Dim n = Node(s, name)
        Return s.UI(Function()
                        Dim d = CType(s.Call("diagram1"), Controls.Diagram)
                        Dim b = n.node.BoundingRectangle
                        Dim p = Point.Round(d.ModelToClient(New PointF(b.X + b.Width / 2, b.Y + b.Height / 2)))
                        GetType(Control).GetMethod("OnMouseMove", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(d, {New MouseEventArgs(MouseButtons.None, 0, p.X, p.Y, 0)})
                        Dim t = CType(s.Call("ToolTip1"), ToolTip)
                        Return If(t.Active, "", "inactive: ") & t.GetToolTip(d)
                    End Function)
    End Function

    Private Shared Function Grid(s As Scenario) As String
        Dim rows = TryCast(s.UI(Function() s.Call("gridAlarms").DataSource), ArrayList)
        If rows Is Nothing Then Return "none"
        Return String.Join(";", rows.Cast(Of CollectionBase.ActiveAlarmData)().Select(Function(a) String.Join(",", a.InputName, a.ActiveAlarmValue, a.AlarmDate, a.AlarmPriority, a.AlarmTypeName)))
    End Function

    Private Shared Function Counters(s As Scenario) As String
        Return Text(s, "sbiNumOfActiveAlarms") & "|" & Text(s, "sbiNumOfAcknowledgedAlarms")
    End Function

    ' ---- the scenario ----

    Public Shared Sub Live(s As Scenario)
        ' Waited for off the form's thread (an Invoke while the form loads holds the load up).
        Dim counter = s.Form.GetType().GetProperty("sbiNumOfActiveAlarms", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(s.Form)
        Scenario.WaitUntil(Function() CStr(CallByName(counter, "Text", CallType.Get)) = " 2 ", 90)
        Threading.Thread.Sleep(3000)

        ' J1, J2: a refresh with an acknowledged delayed alarm, a new one on another site, PIR hall still red.
        Push(s, "aa", "<aa server=""op1""><al soc=""1"" id=""3"" name=""PIR hall"" aa=""0"" date=""15/12/2024 10:00:00"" prio=""1"" atype=""10""/>" &
             "<al soc=""2"" id=""2"" name=""Back door contact"" aa=""0"" date=""15/12/2024 10:02:00"" prio=""1"" atype=""10""/>" &
             "<al soc=""1"" id=""4"" name=""Window office"" aa=""1"" date=""15/12/2024 10:10:00"" prio=""3"" atype=""9""/></aa>")
        Scenario.WaitUntil(Function() Counters(s) = " 1 | 1 ", 20)
        s.Report("j1.counters=" & Counters(s))
        s.Report("j1.grid=" & Grid(s))
        s.Report("j1.confirmAll=" & s.UI(Function() CStr(s.Call("biConfirmAll").Enabled)))
        For Each name In {"Input(#103)", "Input(#104)", "Door(#101)", "MapLink(#109)"}
            s.Report("j2." & name & "=" & State(s, name))
        Next
        s.Report("j2.layer0=" & s.UI(Function() String.Join(",", CType(s.Call("diagram1"), Controls.Diagram).Model.Layers(0).Nodes.Cast(Of Node)().Select(Function(n) n.Name).Distinct())))
        Dim seen As New HashSet(Of Boolean)
        For i = 1 To 6
            seen.Add(s.UI(Function() CType(s.Call("diagram1"), Controls.Diagram).Model.Layers(0).Visible))
            Threading.Thread.Sleep(400)
        Next
        s.Report("j2.blinks=" & (seen.Count = 2))

        ' J3: input 4 opens, the front door contact (input 1) closes, relay 3 (the siren) goes on; relay 1 stays on.
        Dim before = Text(s, "txtBarItemLastRefreshTime")
        s.Report("j3.loadTime=" & IsDate(before))
        Threading.Thread.Sleep(1100)
        Push(s, "io", IoXml("0011", "101"))
        Scenario.WaitUntil(Function() Text(s, "txtBarItemLastRefreshTime") <> before, 20)
        s.Report("j3.time=" & (Text(s, "txtBarItemLastRefreshTime") <> before))
        For Each name In {"Input(#104)", "Door(#101)", "Door(#102)", "Output(#105)"}
            s.Report("j3." & name & "=" & State(s, name))
        Next
        s.Report("j3.openImage=" & s.UI(Function() Node(s, "Input(#104)").IsOpenOrCloseSymbolVisible()))

        ' J4: front door lock always open, back door lock and siren always closed.
        Push(s, "am", "<am><out1 mode=""6""/><out2 mode=""7""/><out3 mode=""7""/></am>")
        Scenario.WaitUntil(Function() State(s, "Output(#105)").Contains("relay=4"), 20)
        For Each name In {"Door(#101)", "Door(#102)", "Output(#105)"}
            s.Report("j4." & name & "=" & State(s, name))
        Next
        ' rule: a mode the code doesn't know is taken as normal.
        Push(s, "am", "<am><out3 mode=""5""/></am>")
        Scenario.WaitUntil(Function() Not State(s, "Output(#105)").Contains("relay=4"), 20)
        s.Report("rule.unknownMode=" & State(s, "Output(#105)"))

        ' J7: tooltips (input 4 gets a week program whose only window is one second after midnight).
        Sql("INSERT INTO DLYPRG VALUES (2, '00:00:00', '00:00:01', '00:00:00', '00:00:00', '00:00:00', '00:00:00', '00:00:00', '00:00:00'); INSERT INTO WP (ID, DLP1, DLP2, DLP3, DLP4, DLP5, DLP6, DLP7, DLP8) VALUES (2, 2, 2, 2, 2, 2, 2, 2, 2); UPDATE Alarm SET WP = 2 WHERE Input = 4;")
        For Each name In {"Input(#103)", "Input(#104)", "Door(#101)", "Output(#105)", "MapLink(#109)", "Action(#108)"}
            s.Report("j7." & name & "=" & Tip(s, name))
        Next

        ' J5, J6: the controller stops answering its polls and the action becomes an intrusion-panel
        ' "set" of group 2 on controller 1, whose group is set; the map is loaded again.
        Sql("UPDATE Controller SET PollingOK = 0; UPDATE Action SET Type = 45, Des1 = '1', Des2 = '2', Des4 = '1' WHERE ID = 1; INSERT INTO externalGroupStatus VALUES (1, 2, 1, 1, '2024-12-15 10:00:00');")
        s.Call("RefreshMap")
        s.Report("j5.Controller(#106)=" & State(s, "Controller(#106)"))
        Dim galaxy = Function()
                         Dim n = Node(s, "Action(#108)")
                         Return String.Format("galaxy={0} arm={1} alarm={2}", n.IsGalaxy, CInt(n.GalaxyGroupArmAnimationState), CInt(n.GalaxyGroupAlarmAnimationState))
                     End Function
        Dim loaded = galaxy()
        s.Report("j6.load=" & loaded)
        Sql("UPDATE externalGroupStatus SET armStatus = 0, alarmStatus = 0;")
        s.Host("sync gui")
        Scenario.WaitUntil(Function() galaxy() <> loaded, 20)
        s.Report("j6.sync=" & galaxy())
        ' An action code the intrusion panel does not know is reported to the host.
        Sql("UPDATE Action SET Des4 = '9' WHERE ID = 1;")
        s.Call("RefreshMap")

        ' Rules of the alarm XML: an alarm without prio, then a date as a day number.
        Push(s, "aa", "<aa server=""op1""><al soc=""1"" id=""3"" name=""PIR hall"" aa=""0"" date=""15/12/2024 10:00:00"" atype=""10""/></aa>")
        Scenario.WaitUntil(Function() Grid(s) = "none", 20)
        s.Report("rule.missingAttribute=" & Grid(s) & " " & Counters(s))
        Push(s, "aa", "<aa server=""op1""><al soc=""1"" id=""3"" name=""PIR hall"" aa=""0"" date=""45641.25"" prio=""1"" atype=""10""/></aa>")
        Scenario.WaitUntil(Function() Grid(s) <> "none", 20)
        s.Report("rule.dayNumber=" & Grid(s))

        ' Rule of the io string: shorter than 88 characters.
        before = Text(s, "txtBarItemLastRefreshTime")
        Threading.Thread.Sleep(1100)
        Push(s, "io", "<io><ctr1 io=""0000""/></io>")
        Threading.Thread.Sleep(3000)
        s.Report("rule.shortIo=" & (Text(s, "txtBarItemLastRefreshTime") = before) & " " & State(s, "Input(#104)"))

        ' J9: the title and the log file the marker files switch on.
        s.Report("j9.title=" & s.UI(Function() s.Form.Text))
        Dim log = Directory.GetFiles("AME", "Landevel-*.log").Single()
        Using reader As New StreamReader(New FileStream(log, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Dim content = reader.ReadToEnd()
            s.Report("j9.log=" & content.Contains("Refresh_ioXML arrived") & " " & content.Contains("name=""Window office"""))
        End Using

        ' J8: the host stops answering (its stand-in is paused), with a probe every 2 s and 2 s to answer.
        Dim ini = s.UI(Function() s.Call("objIni"))
        s.UI(Sub()
                 ini.SpreadTestEvery = "2"
                 ini.SpreadTestTimeout = "2"
             End Sub)
        Dim standin = Directory.GetDirectories("/proc").Select(Function(d) Path.GetFileName(d)).Where(Function(p) p.All(AddressOf Char.IsDigit)).FirstOrDefault(
            Function(p)
                Try
                    Dim cmd = IO.File.ReadAllText("/proc/" & p & "/cmdline").Replace(vbNullChar, " ")
                    Return cmd.Contains("host-standin -d " & Environment.GetEnvironmentVariable("TSPD_DAEMON") & " -g op1")
                Catch
                    Return False
                End Try
            End Function)
        Process.Start("kill", "-STOP " & standin).WaitForExit()
        Dim box As Form = Nothing
        Scenario.WaitUntil(Function()
                               box = s.UI(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot s.Form))
                               Return box IsNot Nothing
                           End Function, 30)
        s.Report("j8.lost=" & s.UI(Function() s.Form.Enabled) & " box=" & (box IsNot Nothing))
        Process.Start("kill", "-CONT " & standin).WaitForExit()
        s.UI(Sub() box.Controls.OfType(Of Button)().First(Function(b) b.DialogResult = DialogResult.OK OrElse b.Text = "OK").PerformClick())
        Scenario.WaitUntil(Function() s.UI(Function() s.Form.Enabled AndAlso Not s.Form.Text.Contains("  ") AndAlso Application.OpenForms.Count = 1), 20)
        s.Report("j8.back=" & s.UI(Function() s.Form.Enabled & " " & s.Form.Text))
    End Sub

    Public Shared Sub TwoSites(s As Scenario)
        Dim counter = s.Form.GetType().GetProperty("sbiNumOfActiveAlarms", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(s.Form)
        Scenario.WaitUntil(Function() CStr(CallByName(counter, "Text", CallType.Get)) = " 2 ", 90)
        Threading.Thread.Sleep(3000)
        Push(s, "aa", "<aa server=""op1""><al soc=""1"" id=""3"" name=""PIR hall"" aa=""0"" date=""15/12/2024 10:00:00"" prio=""1"" atype=""10""/>" &
             "<al soc=""2"" id=""2"" name=""Back door contact"" aa=""0"" date=""15/12/2024 10:02:00"" prio=""1"" atype=""10""/>" &
             "<al soc=""3"" id=""4"" name=""Window office"" aa=""0"" date=""15/12/2024 10:10:00"" prio=""3"" atype=""10""/></aa>")
        Scenario.WaitUntil(Function() Counters(s) = " 1 | 0 ", 20)
        s.Report("grid=" & Grid(s))
        s.Report("counters=" & Counters(s))
    End Sub

    ' ---- one test per job ----

    <Fact>
    Public Sub RefreshFillsTheTableNewestFirstWithCountersAndConfirmAll()
        ' Site 2 is not the operator's: its alarm is neither listed nor counted.
        Assert.Equal(" 1 | 1 ", R("j1.counters"))
        Assert.Equal("Window office,1," & New Date(2024, 12, 15, 10, 10, 0).ToString & ",3,Delayed;PIR hall,0," & New Date(2024, 12, 15, 10, 0, 0).ToString & ",1,Start of alarm", R("j1.grid"))
        Assert.Equal("True", R("j1.confirmAll"))
    End Sub

    <Fact>
    Public Sub AlarmedSymbolsGetTheirBadgesBlinkingAndTheMapLinkTheWorstState()
        ' AlarmAnimationStates: 1 Forced, 3 Acknowledged, 4 Confirmed.
        Assert.Contains("aa=1", R("j2.Input(#103)"))
        Assert.Contains("aa=3", R("j2.Input(#104)"))
        Assert.Contains("aa=4", R("j2.Door(#101)"))
        Assert.Contains("aa=3", R("j2.MapLink(#109)"))
        Assert.Contains("Forced103", R("j2.layer0"))
        Assert.Equal("True", R("j2.blinks"))
    End Sub

    <Fact>
    Public Sub IoRefreshSwitchesContactsAndRelaysAndTheRefreshTime()
        ' OpenCloseStates 1 Open, 2 Close; RelayAnimationStates 1 On, 2 Off.
        Assert.Equal("True", R("j3.loadTime"))
        Assert.Equal("True", R("j3.time"))
        Assert.StartsWith("oc=1 ", R("j3.Input(#104)"))
        Assert.Equal("True", R("j3.openImage"))
        Assert.Matches("^oc=2 .* relay=1 ", R("j3.Door(#101)"))
        Assert.Matches("^oc=2 .* relay=2 ", R("j3.Door(#102)"))
        Assert.StartsWith("oc=1 ", R("j3.Output(#105)"))
    End Sub

    <Fact>
    Public Sub ConstantModesShowOnOutputsAndOnDoorsThroughTheirFirstRelay()
        ' RelayAnimationStates 3 RelayAlwaysOpen, 4 RelayAlwaysClosed.
        Assert.Contains("relay=3", R("j4.Door(#101)"))
        Assert.Contains("relay=4", R("j4.Door(#102)"))
        Assert.Contains("relay=4", R("j4.Output(#105)"))
    End Sub

    <Fact>
    Public Sub ControllerCommunicationStateAtMapLoad()
        Assert.Contains("comm=-1", R("j5.Controller(#106)"))
    End Sub

    <Fact>
    Public Sub IntrusionPanelGroupStateOnTheActionSymbolFollowsDoSyncFromExternal()
        ' GalaxyGroupArmAnimationStates 1 Animate (group set, action "set"), 0 NotAnimate once unset.
        Assert.StartsWith("galaxy=True arm=1 ", R("j6.load"))
        Assert.StartsWith("galaxy=True arm=0 ", R("j6.sync"))
        Assert.Contains("not known Galaxy Action Type - Des4 = '9'", Run.Value(1))
    End Sub

    <Fact>
    Public Sub TooltipsNameTheSymbolAndItsState()
        Assert.Equal("PIR hall (Armed)", R("j7.Input(#103)"))
        Assert.Equal("Window office (Not armed)", R("j7.Input(#104)"))
        Assert.Equal("Front door (Armed)", R("j7.Door(#101)"))
        Assert.Equal("Siren (OK)", R("j7.Output(#105)"))
        Assert.Equal("First floor", R("j7.MapLink(#109)"))
        Assert.Equal("Lights on", R("j7.Action(#108)"))
    End Sub

    <Fact>
    Public Sub WithoutAnAnswerTheWindowIsDisabledBehindTheBoxAndComesBack()
        Assert.Equal("False box=True", R("j8.lost"))
        Assert.Contains("<cmd>Hi</cmd>", Run.Value(1))
        Assert.Equal("True", R("j8.back").Split(" "c)(0))
        Assert.DoesNotContain("Connection failed", R("j8.back"))
    End Sub

    <Fact>
    Public Sub ErrorsReachTheHostAndTheMarkerFilesSwitchOnTheLogAndTheMachineName()
        Assert.EndsWith("MACHINE TYPE: Server and MACHINE NAME: " & Environment.MachineName, R("j9.title"))
        Assert.Equal("True True", R("j9.log"))
        Assert.Contains("<cmd>AddError</cmd>", Run.Value(1))
    End Sub

    ' ---- rules ----

    <Fact>
    Public Sub AlarmWithAMissingAttributeEmptiesTheTableButIsCounted()
        Assert.Equal("none  1 | 0 ", R("rule.missingAttribute"))
        Assert.Matches("AddError.*_ParseAAXML", Run.Value(1))
    End Sub

    <Fact>
    Public Sub DateAsADayNumberIsShownAsThatDate()
        Assert.Equal("PIR hall,0," & DateTime.FromOADate(45641.25).ToString & ",1,Start of alarm", R("rule.dayNumber"))
    End Sub

    <Fact>
    Public Sub IoStringShorterThan88CharactersChangesNothing()
        ' The refresh time stays, input 4 stays open (1), the failure goes to the host.
        Assert.Equal("True oc=1 aa=4 relay=9 comm=1", R("rule.shortIo"))
        ' -2146233086: the ArgumentOutOfRangeException of the string's Substring.
        Assert.Contains("<cmd>AddError</cmd><param><query><ErrNum>-2146233086</ErrNum>", Run.Value(1))
    End Sub

    <Fact>
    Public Sub UnknownRelayModeIsTakenAsNormal()
        Assert.Contains("relay=2", R("rule.unknownMode"))
    End Sub

    <Fact>
    Public Sub UserWithTwoSitesListsBothSitesAlarmsAndCountsTheFirstSite()
        ' Operator 6 has sites 1 and 2: the table lists both (newest first); the single-site
        ' counters count site 1 only (DDSComOper.APP_USER_SOC).
        Dim reports = SampleSiteRun.RunScenario("LiveDataTests.TwoSites", "1111111111111,EN,6,operator6")
        Assert.Contains("grid=Back door contact,0,", reports)
        Assert.Contains(";PIR hall,0,", reports)
        Assert.DoesNotContain("Window office", reports)
        Assert.Contains("counters= 1 | 0 ", reports)
    End Sub
End Class
