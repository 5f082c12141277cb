' Writes an optional diagnostic text log. The constructor decides once whether logging is on by
' checking for a marker file in the folder given by Ini.DbsFolder. If the marker exists, it
' creates a timestamped log under FilePath\AME and writes a start line. Every write method checks
' ShouldWriteToLog, so callers can call them without checking first, and CloseTextFile should be
' the last call. Exceptions are not thrown to callers; they are reported through SendErrorToAm5
' with a context string made of assembly name, version, type name and method name.
#Region "Imports"
Imports System.IO
Imports System.Drawing
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports DotNetTools
#End Region
Public Class LandeVelLogFile
    ''' <summary>
    ''' Only the presence of this marker file matters; its contents are never read.
    ''' </summary>
    Private Const G_PLUS_LOG_FILE_NAME As String = "PleaseWiteToLandeVelLogFile.txt"
    ''' <summary>
    ''' Set only when logging is enabled, so it stays Nothing otherwise, and LogFile then returns
    ''' Nothing.
    ''' </summary>
    Private oWrite As StreamWriter
    Private oRead As StreamReader
    'Porting from VB6 - CR 60051
    Private objComOper As DDSComOper
    Private ddsErrContext As String
    ''' <summary>
    ''' Built once in the constructor and shared by every catch block as the start of the error
    ''' context.
    ''' </summary>
    Private messageDDSErrContext As String
    ''' <summary>
    ''' Check for the G_PLUS_LOG_FILE_NAME file existed in c:\dbs folder.
    ''' </summary>
    ''' <remarks></remarks>
    Public ShouldWriteToLog As Boolean

    Public Sub New(ByVal FilePath As String, ByVal objComOper As DDSComOper)
        Dim tickTimeString As String
        Dim tickDateString As String
        Dim tickDateTimeString As String

        Try
            Me.objComOper = objComOper
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            ' The PleaseWiteToLandeVelLogFile.txt should be in C:\DBS folder.
            Dim objIni As New Ini

            ' Checked only here, so creating or deleting the marker later has no effect on this
            ' instance.
            ShouldWriteToLog = IsFileExists(objIni.DbsFolder & "\" & G_PLUS_LOG_FILE_NAME)

            If ShouldWriteToLog Then
                ' Colons cannot appear in file names, so a short time of 14:05 becomes 14-05; the
                ' date's slashes are replaced the same way.
                tickTimeString = Now.ToShortTimeString.Replace(":", "-")
                tickDateString = Now.ToShortDateString.ToString.Replace("/", "-")
                tickDateTimeString = tickDateString & "-" & tickTimeString
                ' CreateText overwrites an existing file, so two instances started in the same
                ' minute get the same name. If the AME subfolder does not exist, this throws and
                ' the catch below turns logging off.
                oWrite = System.IO.File.CreateText(FilePath & "\AME\Landevel-" & tickDateTimeString & ".log")
                WriteLineToTextFile("Start time:" & Now)

            End If
        Catch ex As Exception
            ' Logging is turned off only when the writer was never created; if the start line
            ' fails after creation, the flag stays True.
            If oWrite Is Nothing Then ShouldWriteToLog = False
            ' The If guards against a failure that happens before the prefix was assigned; in a
            ' constructor the method name is ".ctor".
            ddsErrContext = If(messageDDSErrContext IsNot Nothing, messageDDSErrContext, "") + System.Reflection.MethodBase.GetCurrentMethod().Name
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub

    Public Sub WriteLineToTextFile(ByVal Line As String)
        Try
            If ShouldWriteToLog Then
                oWrite.WriteLine(Line)
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Public Sub WriteDashLineToTextFile()
        Try
            If ShouldWriteToLog Then
                oWrite.WriteLine("==========================================================================")
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Public Sub WriteOpeningMapLineToTextFile()
        Try
            If ShouldWriteToLog Then
                oWrite.WriteLine("************** Opening Map ****************")
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Public Sub WriteAsteriskLineToTextFile()
        Try
            If ShouldWriteToLog Then
                oWrite.WriteLine("*******************************************")
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' True writes the plus "Input Open" banner; False writes the minus "Input Close" banner.
    ''' </summary>
    Public Sub WritePlusLineForOpenMinusLineForClosr(ByVal IsOpen As Boolean)
        Try
            If ShouldWriteToLog Then
                If IsOpen Then
                    oWrite.WriteLine("++++++++++++++++++ Input Open ++++++++++++++++++")
                Else
                    oWrite.WriteLine("------------------ Input Close -----------------")
                End If
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Public Sub CloseTextFile()
        Try
            If ShouldWriteToLog Then
                ' The flag stays True after closing, so any later write would fail on the closed
                ' writer and be reported, not thrown.
                oWrite.Close()
                oWrite.Dispose()
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Public ReadOnly Property LogFile() As StreamWriter
        Get
            LogFile = oWrite
        End Get
    End Property

    Private Function IsFileExists(ByVal FileName As String) As Boolean
        Try
            ' A missing file gives False. An invalid path throws, is reported, and leaves the
            ' default False as the result.
            IsFileExists = New System.IO.FileInfo(FileName).Exists
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

End Class
