' Process, file and hashtable helpers, most of them shared. Construction stores the error reporter
' and the context prefix in shared fields. Every Catch reports through that shared objComOper, so
' a WELDAVIKUtils must be created before any helper can report a failure. KillTask uses
' IsProcessAlreadyLoaded and Pause to force-kill a process and wait for it to go. AddToCollection
' uses RemoveFromCollection so that an existing key is replaced.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Diagnostics
Imports System.Runtime.InteropServices

Public Class WELDAVIKUtils

    Public Shared weldavikErrContext As String
    Public Shared messageWELDAVIKErrContext As String
    ''' <summary>
    ''' This field is shared by all instances. Each constructed WELDAVIKUtils replaces it, and the
    ''' shared methods use whichever was stored last.
    ''' </summary>
    Public Shared objComOper As WELDAVIKComOper   'ComOper Module

    Public Sub New(ByVal inObjComOper As WELDAVIKComOper)

        Try

            messageWELDAVIKErrContext = My.Application.Info.AssemblyName _
              & "_Version_" & My.Application.Info.Version.ToString() & "_" _
              & Me.ToString & "_"

            objComOper = inObjComOper

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        End Try

    End Sub

    Public Shared Function KillTask(ByVal ApplicationName As String) As Boolean

        Dim Counter As Integer

        Try


            ' Strips the directory and extension because process lookup uses the bare name. For
            ' example, "C:\Apps\tool.exe" is searched as "tool", while taskkill receives
            ' ApplicationName with its quotes removed.
            Dim APPlication As String = Path.GetFileNameWithoutExtension(ApplicationName)

            ' Runs at most five rounds of taskkill, each followed by a one-second pause, so a
            ' process that survives makes the call take about five seconds; the final check
            ' decides the result.
            While Counter < 5 AndAlso IsProcessAlreadyLoaded(APPlication)

                If IsProcessAlreadyLoaded(APPlication) Then
                    ' /F forces termination and /IM matches by image name. Quotes are stripped
                    ' from the name so the wrapping quotes stay balanced.
                    Shell("Taskkill /F /IM """ & Replace(ApplicationName, """", "") & """", AppWinStyle.MinimizedFocus)
                End If

                'donner le temps au System de détruire le process
                Pause(1)
                Counter = Counter + 1
            End While

            ' Returns True only when no process with that name remains. On an exception, the
            ' function reports it and returns False, the Boolean default.
            Return Not IsProcessAlreadyLoaded(APPlication)

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try

    End Function

    Public Shared Function IsProcessAlreadyLoaded(ByVal ProcessName As String) As Boolean
        Try
            Dim TmpProcess As Process()
            ' Names must be given without the .exe extension; a name that includes it matches
            ' nothing.
            TmpProcess = Process.GetProcessesByName(ProcessName)
            Dim ret As Boolean = (TmpProcess.Length > 0)
            Return ret
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try

    End Function

    Public Shared Function IsFileExists(ByVal FileName As String) As Boolean
        Try
            ' Only a file counts, so a directory path gives False. A malformed path throws, is
            ' reported, and the function returns False.
            Return New FileInfo(FileName).Exists
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try

    End Function

    Public Shared Sub Pause(ByRef Seconds As Long)
        Dim ensuring As Date
        Try
            ensuring = Now
            ' Busy-waits in 5 ms steps while DoEvents pumps window messages, so the UI stays
            ' responsive but its event handlers can run during the pause. Zero or negative seconds
            ' return at once.
            Do Until (Now >= ensuring.AddSeconds(Seconds))
                Application.DoEvents()
                Threading.Thread.Sleep(5)
            Loop
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Server entries have the form "<server>_<site>". Only the trailing "_<site>" is removed, so
    ''' "SRV_3_B_3" with site 3 gives "SRV_3_B"; an entry without that suffix is returned as it is.
    ''' </summary>
    Public Shared Function RemoveSiteSuffix(ByVal ServerEntry As String, ByVal SiteName As String) As String
        ' The comparison is ordinal and case-sensitive, so "SRV_a" with site "A" is returned
        ' unchanged.
        If ServerEntry.EndsWith("_" & SiteName, StringComparison.Ordinal) Then Return ServerEntry.Substring(0, ServerEntry.Length - SiteName.Length - 1)
        Return ServerEntry
    End Function

    'Purpose: Safely add a [Key][Value] item to a hash table. It both protects against a NULL
    'object as well as trapping for entries that already exist in the table.  If a duplicate
    'entry is encountered, the original will be REPLACED.

    Public Sub AddToCollection(ByRef Collection As Hashtable, ByVal Key As Object, ByVal Value As Object)
        Try

            ' Removing the key first is what lets Hashtable.Add accept an existing key, which it
            ' would otherwise reject with an exception.
            If Collection Is Nothing Then Exit Sub
            If Not Key Is Nothing Then
                RemoveFromCollection(Collection, Key)
                Collection.Add(Key, Value)
            End If

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Public Sub RemoveFromCollection(ByRef Collection As Hashtable, ByVal Key As Object)

        Try

            If Collection Is Nothing Then Exit Sub
            ' ContainsKey guards Remove, so a missing key does nothing. A Nothing key throws in
            ' ContainsKey and is reported.
            If Collection.Count > 0 AndAlso Collection.ContainsKey(Key) Then
                Collection.Remove(Key)
            End If

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try

    End Sub

End Class
