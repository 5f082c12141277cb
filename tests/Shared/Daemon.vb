Imports System.IO
Imports System.Net.Sockets

''' <summary>
''' The messaging stand-in's daemon (stubs/bin/spread-daemon) on the port the code names; what a
''' stand-in process prints; a wait for a condition.
''' </summary>
Public Module Daemon
    ''' <summary>stubs/bin, seen from the tests' bin/Debug folder.</summary>
    Public ReadOnly StubBin As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(Daemon).Assembly.Location), "..", "..", "..", "..", "stubs", "bin"))

    ''' <summary>Starts a daemon only when none answers on the port, and waits until it answers; Nothing when one was there.</summary>
    Public Function StartDaemon() As Process
        If IsDaemonListening() Then Return Nothing
        Dim started As Process = Process.Start(New ProcessStartInfo(Path.Combine(StubBin, "spread-daemon")) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        WaitFor(AddressOf IsDaemonListening, 5)
        Return started
    End Function

    ''' <summary>Collects what the process prints, line by line, as it prints it.</summary>
    Public Sub Collect(p As Process, into As Text.StringBuilder)
        AddHandler p.OutputDataReceived, Sub(s, e)
                                             SyncLock into
                                                 into.AppendLine(e.Data)
                                             End SyncLock
                                         End Sub
        p.BeginOutputReadLine()
    End Sub

    ''' <summary>Waits until the condition holds, for the seconds given at most; False when it never did.</summary>
    Public Function WaitFor(condition As Func(Of Boolean), seconds As Integer) As Boolean
        Dim until = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > until Then Return False
            Threading.Thread.Sleep(250)
        Loop
        Return True
    End Function

    Private Function IsDaemonListening() As Boolean
        Try
            Using client As New TcpClient("127.0.0.1", 4803)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function
End Module
