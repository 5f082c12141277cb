Imports System.IO
Imports System.Net.Sockets

''' <summary>The messaging stand-in's daemon (stubs/bin/spread-daemon) on the port the code names.</summary>
Public Module Daemon
    ''' <summary>stubs/bin, seen from the tests' bin/Debug folder.</summary>
    Public ReadOnly StubBin As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(Daemon).Assembly.Location), "..", "..", "..", "..", "stubs", "bin"))

    ''' <summary>Starts a daemon only when none answers on the port, and waits until it answers; Nothing when one was there.</summary>
    Public Function StartDaemon() As Process
        If IsDaemonListening() Then Return Nothing
        Dim started As Process = Process.Start(New ProcessStartInfo(Path.Combine(StubBin, "spread-daemon")) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim waited As Integer = 0
        Do Until IsDaemonListening() OrElse waited > 5000
            Threading.Thread.Sleep(100) : waited += 100
        Loop
        Return started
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
