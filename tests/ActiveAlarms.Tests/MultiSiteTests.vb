Imports Syncfusion.Windows.Forms.Grid.Grouping

''' <summary>
''' Confirm all in multi-site mode. The program's copy is switched to MultiSite=1 and
''' the program started in it again as operator 7, whose sites 1 and 3 are managed by PC 1 (this
''' machine) and PC 2 (server2); a host stand-in joined to each server's group serves its alarms.
''' </summary>
<Collection("Display")>
Public Class MultiSiteTests

    ''' <summary>In the first (single-site) program: starts the multi-site one and reports what each server got.</summary>
    Public Shared Sub Restart(s As Scenario)
        IO.File.WriteAllText("Site.ini", IO.File.ReadAllText("Site.ini").Replace("MultiSite=0", "MultiSite=1"))
        Dim site = Path.Combine(SampleSiteRun.Root, "stubs", "SampleSite")
        Dim servers As New Dictionary(Of String, Process)
        For Each server In {Environment.MachineName, "server2"}
            Dim file = Path.GetFullPath("aa-" & server & ".xml")
            IO.File.WriteAllText(file, "<aa server=""" & server & """><al soc=""" & If(server = "server2", "3", "1") & """ id=""3"" name=""PIR hall"" aa=""1"" date=""15/12/2024 10:00:00"" prio=""1"" atype=""10""/></aa>")
            servers(server) = Process.Start(New ProcessStartInfo(Path.Combine(SampleSiteRun.Root, "stubs", "bin", "host-standin"),
                String.Format("-d {0} -g {1} -a ""{2}"" -i ""{3}/io.xml"" -m ""{3}/modes.xml""", Environment.GetEnvironmentVariable("TSPD_DAEMON"), server, file, site)) With
                {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        Next
        Threading.Thread.Sleep(500)
        Dim child As New ProcessStartInfo("mono", "ActiveAlarms.Tests.exe 1111111111111,EN,7,operator7") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        child.EnvironmentVariables("AA_SCENARIO") = "MultiSiteTests.ConfirmAll"
        Dim p = Process.Start(child)
        For Each line In p.StandardOutput.ReadToEnd().Split(CChar(vbLf)).Where(Function(l) l.StartsWith("REPORT "))
            s.Report("child " & line.Substring(7).TrimEnd())
        Next
        p.WaitForExit()
        For Each server In servers
            server.Value.StandardInput.WriteLine("quit")
            Dim got = server.Value.StandardOutput.ReadToEnd().Split(CChar(vbLf))
            s.Report(If(server.Key = "server2", "server2", "this") & "=" & got.Count(Function(l) l.Contains("<perform><cmd>ConfirmAllAlarm</cmd><param><query><UserID>7</UserID></query></param></perform>")))
        Next
    End Sub

    ''' <summary>In the multi-site program: once both servers' alarms are listed, Confirm All and Yes.</summary>
    Public Shared Sub ConfirmAll(s As Scenario)
        Scenario.WaitUntil(Function() s.UI(Function() s.Form.biConfirmAll.Enabled AndAlso CType(s.Call("gridAlarms"), GridGroupingControl).Table.Records.Count = 2), 60)
        s.Report("alarms=" & s.UI(Function() CType(s.Call("gridAlarms"), GridGroupingControl).Table.Records.Count))
        s.Form.BeginInvoke(New Action(Sub() s.Form.biConfirmAll.PerformClick()))
        Dim box As Form = Nothing
        Scenario.WaitUntil(Function()
                               box = s.UI(Function() Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f.Visible))
                               Return box IsNot Nothing
                           End Function, 10)
        s.UI(Sub() box.DialogResult = DialogResult.Yes)
        Threading.Thread.Sleep(1500)
    End Sub

    <Fact>
    Public Sub ConfirmAllOnYesGoesToEachServerOfTheUsersSitesOnce()
        Dim r = SampleSiteRun.RunScenario("MultiSiteTests.Restart").Split(CChar(vbLf))
        Assert.Equal({"child alarms=2", "child DONE", "this=1", "server2=1", "DONE"}, r)
    End Sub
End Class
