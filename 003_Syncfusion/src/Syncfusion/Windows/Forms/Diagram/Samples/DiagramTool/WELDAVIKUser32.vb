' Keeps the diagram tool to one running instance. When another process with the same name exists,
' each such process that has a main window is restored and brought to the front, and this process
' then ends unless the machine has one particular name.
Imports DotNetTools
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
Imports Syncfusion.Windows.Forms.Diagram

Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
Public Class WELDAVIKUser32
    Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer
    Declare Function OpenIcon Lib "user32" (ByVal hwnd As IntPtr) As Integer

    ' --------------------------------- Validate Single Application
    Public Sub ValidateUniqueInstance()
        Try
            Dim currentProcess() As Process = Process.GetProcessesByName(Process.GetCurrentProcess().ProcessName())

            ' GetUpperBound(0) is the last index, so a value above zero means two or more
            ' processes with this name, counting the current one.
            If currentProcess.GetUpperBound(0) > 0 Then
                Dim myHWND As IntPtr

                ' The loop includes the current process; entries whose MainWindowHandle is zero
                ' have no main window and are skipped.
                For i As Integer = 0 To currentProcess.GetUpperBound(0)
                    myHWND = currentProcess(i).MainWindowHandle()
                    If myHWND <> IntPtr.Zero Then
                        Dim R As Long
                        R = OpenIcon(myHWND)            ' RESTORE the APPLICATION
                        R = SetForegroundWindow(myHWND) ' BRING TO FRONT the APPLICATION
                    End If
                Next i

                ' On any other machine name, End stops this whole application at once.
                If System.Environment.MachineName <> "DEVSTATION" Then

                    End
                End If
            End If
        Catch ex As Exception
            ' Rethrows with the original stack, leaving the caller to handle the failure.
            Throw
        End Try
    End Sub
    ' -------------------------------------------------  
End Class
End Namespace
