' Hands focus to copies of this program that are already running and ends the new one.
' ValidateUniqueInstance finds every process with the current process's name. When there are two
' or more, it restores and foregrounds each one that has a main window, then ends the process
' unless it runs on one named machine. Exceptions are rethrown unchanged.
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Runtime.InteropServices


Public Class WELDAVIKUser32
    <DllImport("user32", SetLastError:=True)> Public Shared Function OpenIcon(ByVal hwnd As IntPtr) As Integer
    End Function

    <DllImport("user32", SetLastError:=True)> Public Shared Function SetForegroundWindow(ByVal hwnd As IntPtr) As Integer
    End Function

    Public Sub ValidateUniqueInstance()
        Try
            Dim CurrentProcess() As Process = Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)
            Dim i As Integer
            Dim hwnd As IntPtr
            Dim rc As Long

            ' An upper bound above 0 means at least two matching processes, counting the current
            ' one.
            If CurrentProcess.GetUpperBound(0) > 0 Then
                For i = 0 To CurrentProcess.GetUpperBound(0)
                    hwnd = CurrentProcess(i).MainWindowHandle
                    If hwnd <> IntPtr.Zero Then
                        ' OpenIcon restores a minimized window before SetForegroundWindow brings
                        ' it forward; the return codes are not checked.
                        rc = OpenIcon(hwnd)
                        rc = SetForegroundWindow(hwnd)
                    End If
                Next

                If Environment.MachineName <> "DEVSTATION01" Then

                    End 'terminate the process of the project  at the first instance ,   before  the startup object raised

                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
End Class
