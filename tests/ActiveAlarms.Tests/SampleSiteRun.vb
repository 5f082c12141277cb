Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Runs ActiveAlarms.exe as the operator starts it: a copy of its build folder with the sample site
''' (stubs/SampleSite/setup.sh) and the log and machine-name flags, the messaging daemon on a free port and the host
''' stand-in serving the sample alarms. Host holds what the host stand-in printed. With a scenario
''' ("Class.Method"), the program runs inside this test exe, which calls the method once frmMain has
''' loaded (Scenario.vb); Output holds what the program printed.
''' </summary>
Public NotInheritable Class SampleSiteRun
    Implements IDisposable

    Public Shared ReadOnly Root As String = FindRoot()
    ''' <summary>
    ''' Each run gets a new temporary folder, which Dispose deletes with everything in it.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "activealarms-" & Guid.NewGuid().ToString("N"))
    Public Program As Process
    Private ReadOnly helpers As New List(Of Process)
    ''' <summary>
    ''' Collect fills hostOut and programOut, and Host and Output read them while locked on the
    ''' builder itself.
    ''' </summary>
    Private ReadOnly hostOut As New StringBuilder
    Private ReadOnly programOut As New StringBuilder

    Private Shared Function FindRoot() As String
        ' A scenario child gets AA_ROOT from its parent, so it uses the same root without
        ' searching upward from its temporary copy.
        If Environment.GetEnvironmentVariable("AA_ROOT") IsNot Nothing Then Return Environment.GetEnvironmentVariable("AA_ROOT")
        Dim d = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        ' Walks up through the parent folders from the test exe's folder until one of them holds
        ' All.sln.
        Do Until File.Exists(Path.Combine(d.FullName, "All.sln"))
            d = d.Parent
        Loop
        Return d.FullName
    End Function

    Private Shared Function Start(file As String, args As String, dir As String, env As Dictionary(Of String, String)) As Process
        ' Redirecting output requires UseShellExecute = False, and the env entries are added over
        ' the inherited environment.
        Dim si As New ProcessStartInfo(file, args) With {.UseShellExecute = False, .WorkingDirectory = dir, .RedirectStandardOutput = True, .RedirectStandardError = True}
        For Each kv In env : si.EnvironmentVariables(kv.Key) = kv.Value : Next
        Return Process.Start(si)
    End Function

    Public Sub New(commandLine As String, Optional scenario As String = Nothing)
        Directory.CreateDirectory(Folder)
        ' The program's build folder is copied first, and files are never overwritten, so where
        ' both folders hold the same file name, the program's copy is kept.
        For Each source In {Path.Combine(Root, "001_CollectionBase", "src", "bin", "Debug"), AppDomain.CurrentDomain.BaseDirectory}
            For Each f In Directory.GetFiles(source)
                If Not File.Exists(Path.Combine(Folder, Path.GetFileName(f))) Then File.Copy(f, Path.Combine(Folder, Path.GetFileName(f)))
            Next
        Next
        ' setup.sh runs from Root with the run folder as its argument, and its output is read to
        ' the end before waiting so a full pipe cannot stall it.
        Dim setup = Start("bash", """" & Path.Combine(Root, "stubs", "SampleSite", "setup.sh") & """ """ & Folder & """", Root, New Dictionary(Of String, String))
        setup.StandardOutput.ReadToEnd() : setup.WaitForExit()
        ' These two empty files are the log and machine-name flags that the program looks for in
        ' its folder.
        File.WriteAllText(Path.Combine(Folder, "PleaseWiteToLandeVelLogFile.txt"), "")
        File.WriteAllText(Path.Combine(Folder, "PleaseDisplayMachineName.txt"), "")
        Directory.CreateDirectory(Path.Combine(Folder, "AME"))

        ' Port 0 makes the system pick a free port, and the listener stops at once so the daemon
        ' can bind to that port.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start() : Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port : listener.Stop()
        Dim env As New Dictionary(Of String, String) From {{"MONO_IOMAP", "all"}, {"TSPD_DAEMON", port & "@127.0.0.1"}}
        Dim bin = Path.Combine(Root, "stubs", "bin"), site = Path.Combine(Root, "stubs", "SampleSite")
        helpers.Add(Start(Path.Combine(bin, "spread-daemon"), "-p " & port & " -a 127.0.0.1", Folder, env))
        Threading.Thread.Sleep(500)
        Dim standin = Start(Path.Combine(bin, "host-standin"), String.Format("-d {0}@127.0.0.1 -g op1 -a ""{1}/alarms.xml"" -i ""{1}/io.xml"" -m ""{1}/modes.xml""", port, site), Folder, env)
        Collect(standin, hostOut)
        helpers.Add(standin)
        WaitFor(Function() Host.Contains("joined op1"), 10)
        If scenario Is Nothing Then
            Program = Start("mono", "ActiveAlarms.exe " & commandLine, Folder, env)
        Else
            ' With a scenario, the test exe itself is started, and its Main uses AA_SCENARIO to
            ' pick the method to run.
            env("AA_SCENARIO") = scenario
            env("AA_ROOT") = Root
            Program = Start("mono", "ActiveAlarms.Tests.exe " & commandLine, Folder, env)
        End If
        Collect(Program, programOut)
    End Sub

    ''' <summary>Runs a scenario to its end and gives back what it reported, one line a report.</summary>
    Public Shared Function RunScenario(scenario As String, Optional commandLine As String = "1111111111111,EN,5,operator1", Optional ByRef host As String = Nothing) As String
        ' Using makes Dispose kill the processes and delete the folder even when the assertion
        ' below fails.
        Using run As New SampleSiteRun(commandLine, scenario)
            ' Waits up to 240 seconds, and the scenario's Main ends its process after reporting
            ' DONE or FAILED.
            run.Program.WaitForExit(240000)
            host = run.Host
            ' Splits on CR and LF, keeps the "REPORT " lines and drops that seven-character
            ' prefix, so "REPORT alarms=2" becomes "alarms=2".
            Dim reports = String.Join(vbLf, run.Output.Split({vbCr(0), vbLf(0)}).Where(Function(l) l.StartsWith("REPORT ")).Select(Function(l) l.Substring(7)))
            ' If the last report is not DONE, the failure message shows the reports followed by
            ' the whole output.
            Assert.True(reports.EndsWith("DONE"), reports & vbLf & run.Output)
            Return reports
        End Using
    End Function

    Public ReadOnly Property Output As String
        Get
            SyncLock programOut : Return programOut.ToString() : End SyncLock
        End Get
    End Property

    Public ReadOnly Property Host As String
        Get
            SyncLock hostOut : Return hostOut.ToString() : End SyncLock
        End Get
    End Property

    ''' <summary>How many pixels of the screen have the colour (every second pixel each way).</summary>
    Public Shared Function PixelsOf(color As Color) As Integer
        ' Stepping by two in each direction samples about a quarter of the screen; on a 1920x1080
        ' screen that is 960 × 540 = 518,400 pixels.
        Dim size = Windows.Forms.Screen.PrimaryScreen.Bounds.Size, n = 0
        Using b As New Bitmap(size.Width, size.Height), g = Graphics.FromImage(b)
            g.CopyFromScreen(0, 0, 0, 0, size)
            For x = 0 To size.Width - 1 Step 2
                For y = 0 To size.Height - 1 Step 2
                    ' Comparing ARGB values makes a named colour match a pixel with the same
                    ' value.
                    If b.GetPixel(x, y).ToArgb() = color.ToArgb() Then n += 1
                Next
            Next
        End Using
        Return n
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Program is checked for Nothing together with the helpers, and each running process is
        ' killed and given up to five seconds to exit before the folder is deleted.
        For Each p In {Program}.Concat(helpers)
            If p IsNot Nothing AndAlso Not p.HasExited Then p.Kill() : p.WaitForExit(5000)
        Next
        Directory.Delete(Folder, True)
    End Sub
End Class
