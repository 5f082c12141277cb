' Loads application settings from an ini file into public fields that other code reads. The ini
' name comes from the first *.nam file that Dir finds: its extension is swapped for .ini, and the
' file is opened from the application base directory. ReadOptions first resets a few fields
' through GetDefaultValues, then scans every key=value line and assigns the field whose key
' matches. Failures go to the error sender that the constructor takes from frmMain, tagged with a
' context string built from the assembly, the version, the type and the method name.
Imports Syncfusion.Windows.Forms.Diagram


Public Class DDSOptions
    ''' <summary>
    ''' Full error context: the fixed prefix from messageDDSErrContext with the name of the method
    ''' that failed appended, so each report points at its method.
    ''' </summary>
    Private ddsErrContext As String
    ''' <summary>
    ''' Fixed prefix of assembly name, version and type name, built once in the constructor.
    ''' </summary>
    Private messageDDSErrContext As String
    Private objComOper As DDSComOper
    ''' <summary>
    ''' Ini keys. ReadOptions compares them lower-cased against the trimmed, lower-cased text left
    ''' of the first "=", so key case and surrounding spaces don't matter.
    ''' </summary>
    Private Const opisWS As String = "isWS"
    Private Const opmyServerName As String = "myServerName"
    Private Const opNoIO As String = "NoIO"
    Private Const opRefreshIO As String = "Refresh IO Period"
    Private Const opConfirmNotOnAlarm As String = "ConfirmOnlyNotOnAlarm"
    Private Const opMultiPolling As String = "MultiPolling"
    Private Const opOpenScreenOnTop As String = "OpenScreenOnTop"
    Private Const opOpenScreenConstantOnTop As String = "OpenScreenConstantOnTop"
    Private Const opEnableStopPolling As String = "EnableStopPolling"


    Public isWS As Boolean
    Public Const PlugUnlimited As Boolean = False
    Public myServerName As String
    Public Com_NoIO As Boolean
    ''' <summary>
    ''' ReadOptions clamps this: values above 60000 become 60000, and zero or negative values become
    ''' 500.
    ''' </summary>
    Public RefreshIO As Int64
    Public OpenScreenOnTop As Boolean
    Public OpenScreenConstantOnTop As Boolean
    Public EnableStopPolling As Boolean
    Public ConfirmNotOnAlarm As Int32
    Public MultiPolling As Boolean
    Public Sub New()
        Try
            ' Me.ToString is not overridden here, so it yields the type name; each catch appends
            ' the current method name to this prefix.
            Me.messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"

            ' If this reference is Nothing, the ?. calls in the constructor and App_Path skip
            ' reporting, but ReadOptions and GetDefaultValues call it directly.
            objComOper = frmMain.objComOper
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper?.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Private Function App_Path() As String
        Try
            Return AppDomain.CurrentDomain.BaseDirectory
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper?.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function
    Private Sub ReadOptions()
        Dim FormNum As Integer
        Dim FullName As String
        Dim Equal As Integer
        Dim LineString As String
        Dim I As Integer
        Dim Parameter As String

        Try

            ' Set once here, so every catch below reports under ReadOptions.
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            'Creates default values
            GetDefaultValues()
            'Gets Nam file name
            Dim nam As String = Dir("*.nam")
            If nam <> "" Then
                ' Drops the four characters of ".nam", e.g. "Plant.nam" becomes "Plant".
                nam = Mid(nam, 1, Len(nam) - 4)
            End If
            'Gets ini file read
            FormNum = FreeFile()
            FullName = Me.App_Path & "\" & nam & ".ini"
            FileOpen(FormNum, FullName, OpenMode.Input)
            While Not EOF(FormNum)
                ' Read strings until EOF is reached
                LineString = LineInput(FormNum)
                If Not (LineString = "" AndAlso Mid(LineString, 1, 1) = ";" AndAlso Mid(LineString, 1, 1) = "[") Then
                    Equal = 0
                    ' Stops at the first "=", so values may contain "=": "myServerName=a=b" gives
                    ' Equal 13 and the value "a=b".
                    For I = 1 To Len(LineString)
                        If Mid(LineString, I, 1) = "=" Then
                            Equal = I
                            Exit For
                        End If
                    Next I
                    If Equal <> 0 Then
                        Parameter = LCase(Trim(Mid(LineString, 1, Equal - 1)))
                        If Parameter = LCase(opisWS) Then
                            ' Only a trimmed value of exactly "0" gives False; "1", "yes" or an
                            ' empty value all give True.
                            isWS = IIf(Trim(Mid(LineString, Equal + 1, Len(LineString) - Equal)) = "0", False, True)
                        ElseIf Parameter = LCase(opmyServerName) Then
                            myServerName = Trim(Mid(LineString, Equal + 1, Len(LineString) - Equal))
                        ElseIf Parameter = LCase(opNoIO) Then
                            Com_NoIO = IIf(Trim(Mid(LineString, Equal + 1, Len(LineString) - Equal)) = "0", False, True)
                        ElseIf Parameter = LCase(opRefreshIO) Then
                            ' CLng throws on text that is not numeric; the general catch then
                            ' reports it and reading stops, so later lines are not applied.
                            RefreshIO = CLng(Trim(Mid(LineString, Equal + 1, Len(LineString) - Equal)))
                            ' Clamping example: 90000 becomes 60000, while -5 or 0 become 500;
                            ' 2000 is kept.
                            If RefreshIO > CLng(60000) Then RefreshIO = CLng(60000)
                            If RefreshIO <= CLng(0) Then RefreshIO = CLng(500)
                        ElseIf Parameter = LCase(opOpenScreenOnTop) Then
                            OpenScreenOnTop = IIf(Trim(Mid(LineString, Equal + 1, Len(LineString) - Equal)) = "0", False, True)
                        ElseIf Parameter = LCase(opOpenScreenConstantOnTop) Then
                            OpenScreenConstantOnTop = IIf(Trim(Mid(LineString, Equal + 1, Len(LineString) - Equal)) = "0", False, True)
                        ElseIf Parameter = LCase(opEnableStopPolling) Then
                            EnableStopPolling = IIf(Trim(Mid(LineString, Equal + 1, Len(LineString) - Equal)) = "0", False, True)
                        ElseIf Parameter = LCase(opMultiPolling) Then
                            MultiPolling = IIf(Trim(Mid(LineString, Equal + 1, Len(LineString) - Equal)) = "0", False, True)
                        ElseIf Parameter = LCase(opConfirmNotOnAlarm) Then
                            ' Stored as the raw integer with no range check; non-numeric text
                            ' fails as with RefreshIO.
                            ConfirmNotOnAlarm = CInt(Trim(Mid(LineString, Equal + 1, Len(LineString) - Equal)))
                        End If
                    End If
                End If
            End While
        Catch ex As System.IO.IOException
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        Finally
            Try
                ' Runs in Finally so the file number is released even after a parse error; a
                ' failure while closing is reported separately.
                FileClose(FormNum)
            Catch ex As Exception
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Try
    End Sub
    Private Sub GetDefaultValues()
        Try
            isWS = False
            ' Com_NoIO defaults to True, so IO stays off unless the ini sets NoIO=0.
            Com_NoIO = True
            EnableStopPolling = False
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

End Class
