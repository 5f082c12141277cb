Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs a test's steps inside the alarm monitor's own process. SampleSiteRun starts this test
''' assembly (an exe) with the program's command line and AA_SCENARIO = "Class.Method"; Main starts
''' ActiveAlarms through its own entry point and, once frmMain has loaded, calls the shared method
''' with a Scenario on a thread of its own. What the method reports is written to standard output.
''' </summary>
Public NotInheritable Class Scenario
    Public Form As frmMain

    ''' <summary>Runs the code on the form's thread and gives back its result.</summary>
    Public Function UI(Of T)(code As Func(Of T)) As T
        Return CType(Form.Invoke(code), T)
    End Function

    Public Sub UI(code As Action)
        Form.Invoke(code)
    End Sub

    ''' <summary>Calls a member of frmMain by name, private ones included, on the form's thread.</summary>
    Public Function [Call](name As String, ParamArray args As Object()) As Object
        Return UI(Function() GetType(frmMain).InvokeMember(name, BindingFlags.InvokeMethod Or BindingFlags.GetField Or BindingFlags.GetProperty Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, Form, args))
    End Function

    Public Sub Report(text As String)
        Console.Out.WriteLine("REPORT " & text)
        Console.Out.Flush()
    End Sub

    Public Shared Function WaitUntil(condition As Func(Of Boolean), seconds As Integer) As Boolean
        Return WaitFor(condition, seconds)
    End Function

    ''' <summary>Has the host stand-in push a command ("refresh aa gui", "sync gui", ...) with its data files.</summary>
    Public Sub Host(command As String, Optional files As String = "")
        Dim si As New ProcessStartInfo(IO.Path.Combine(SampleSiteRun.Root, "stubs", "bin", "host-standin"), "-d " & Environment.GetEnvironmentVariable("TSPD_DAEMON") & " " & files & " " & command) With {.UseShellExecute = False}
        Process.Start(si).WaitForExit(10000)
    End Sub
End Class

Public Module ScenarioHost
    <STAThread>
    Public Sub Main(args As String())
        Dim name = Environment.GetEnvironmentVariable("AA_SCENARIO").Split("."c)
        Dim steps = Assembly.GetExecutingAssembly().GetTypes().First(Function(t) t.Name = name(0)).GetMethod(name(1))
        Dim runner As New Thread(
            Sub()
                Dim s As New Scenario
                WaitFor(Function() Application.OpenForms.OfType(Of frmMain).Any(Function(f) f.Visible), 120)
                s.Form = Application.OpenForms.OfType(Of frmMain).First()
                Try
                    steps.Invoke(Nothing, {s})
                    s.Report("DONE")
                Catch ex As Exception
                    s.Report("FAILED " & ex.ToString().Replace(vbLf, " "))
                End Try
                Environment.Exit(0)
            End Sub) With {.IsBackground = True}
        runner.Start()
        GetType(frmMain).Assembly.EntryPoint.Invoke(Nothing, {args})
        ' The program's window was closed by the steps: they go on to their end.
        runner.Join(60000)
    End Sub
End Module
