Imports System.Reflection
Imports Syncfusion.Windows.Forms.Diagram

''' <summary>
''' The inputs-group symbol of the sample ground floor (position tag 32, group "Hall sensors" of the
''' inputs PIR hall 3 and Window office 4) after each Refresh_aaXML the host pushes.
''' </summary>
<Collection("Display")>
Public Class InputGroupTests

    ''' <summary>The group's alarm state and the colours it is drawn with.</summary>
    Private Shared Function Group(s As Scenario) As String
        Return s.UI(Function()
                        Dim n = CType(s.Call("weldavikModel"), DDSModel).ddsNodes.Cast(Of WELDAVIKNode)().First(Function(x) CLng(x.node.Tag) = 132)
                        Dim shape = CType(n.node, FilledShape)
                        Return String.Format("aa={0} fill={1} line={2} {3}", CInt(n.AlarmAnimationState), shape.FillStyle.Color.Name, shape.LineStyle.LineColor.Name, shape.LineStyle.LineWidth)
                    End Function)
    End Function

    Public Shared Sub Refreshes(s As Scenario)
        Dim counter = s.Form.GetType().GetProperty("sbiNumOfActiveAlarms", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(s.Form)
        Scenario.WaitUntil(Function() CStr(CallByName(counter, "Text", CallType.Get)) = " 2 ", 90)
        Threading.Thread.Sleep(2000)
        ' Window office acknowledged alone; then PIR hall forced beside it; then only a non-member.
        For Each step1 In {"ack|<al soc=""1"" id=""4"" name=""Window office"" aa=""1"" date=""15/12/2024 10:10:00"" prio=""3"" atype=""10""/>",
                           "forced|<al soc=""1"" id=""3"" name=""PIR hall"" aa=""0"" date=""15/12/2024 10:00:00"" prio=""1"" atype=""10""/><al soc=""1"" id=""4"" name=""Window office"" aa=""1"" date=""15/12/2024 10:10:00"" prio=""3"" atype=""10""/>",
                           "none|<al soc=""1"" id=""1"" name=""Front door contact"" aa=""0"" date=""15/12/2024 10:05:00"" prio=""2"" atype=""10""/>"}
            Dim parts = step1.Split("|"c), before = Group(s)
            Dim file = Path.GetFullPath("aa-" & parts(0) & ".xml")
            IO.File.WriteAllText(file, "<aa server=""op1"">" & parts(1) & "</aa>")
            s.Host("refresh aa gui", "-a " & file)
            Scenario.WaitUntil(Function() Group(s) <> before, 20)
            Threading.Thread.Sleep(500)
            s.Report(parts(0) & "=" & Group(s))
        Next
    End Sub

    <Fact>
    Public Sub InputsGroupShowsTheWorstStateOfItsMembersAfterEachRefresh()
        ' AlarmAnimationStates 1 Forced (red), 3 Acknowledged (green), 4 Confirmed (its own look).
        Dim r = SampleSiteRun.RunScenario("InputGroupTests.Refreshes").Split(CChar(vbLf))
        Assert.Equal("ack=aa=3 fill=Green line=Green 5", r(0))
        Assert.Equal("forced=aa=1 fill=Red line=Red 5", r(1))
        Assert.StartsWith("none=aa=4 fill=Khaki ", r(2))
    End Sub
End Class
