' Decides whether an input is armed by checking whether the current time falls inside a time range
' of the daily program belonging to the input's WP. isArmed rejects inputs whose Actual_mode is 8.
' It then resolves the WP through GetInputWP and asks NowDuringWP. NowDuringWP picks the daily
' program row through GiveDP and compares times projected onto today by nowHour. Results for the
' current time are cached in DuringWP for about two minutes. Every method catches its exceptions,
' reports them through objComOper, and returns the type's default value.
#If CompactFramework Then
#Else
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Public Class Operational
    Dim weldavikErrContext As String
    Dim messageWELDAVIKErrContext As String
    Dim objComOper As WELDAVIKComOper
    Dim objIni As DotNetTools.Ini
    Dim objDB As DDSDB
    ''' <summary>
    ''' Cache keyed "wp" &amp; WP id, for example "wp7". Each value is a one-element XML string
    ''' holding the WP id, the time it was computed and a 0/1 result; AddDuringWP writes it and
    ''' NowDuringWP reads it.
    ''' </summary>
    Dim DuringWP As Hashtable

    Sub New()
        Try

            ' Prefix for error contexts; each Catch appends its own method name to it.
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            ' Shares the form's error reporter, so it must exist before this class is constructed.
            objComOper = frmMain.objComOper
            objIni = New DotNetTools.Ini
            objDB = New DDSDB
            DuringWP = New Hashtable
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' With no reporter available, a constructor failure is dropped without any report.
            If objComOper Is Nothing Then
            Else
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        End Try
    End Sub
    Public Function isArmed(ByVal InputID As Long) As Boolean
        Try
            Dim myDataTable As DataTable = objDB.GetByKey("Input", "ID", "Long", InputID.ToString, 1, False, Nothing, True)
            If WELDAVIKGenericDB.IsDataTableEmpty(myDataTable) Then
                objComOper.SendErrorToAm5("0", "Error: Cannot find InputID = " & InputID.ToString, weldavikErrContext)
            End If
            ' Mode 8 means not armed, whatever the WP says.
            If Not IsDBNull(myDataTable.Rows(0)("Actual_mode")) AndAlso CByte(myDataTable.Rows(0)("Actual_mode")) = 8 Then Return False

            'If input is not in Arm mode or not has any wp assigned , then input is not in WP
            Dim wpId As Long = GetInputWP(InputID)
            ' GetInputWP returns 0 when it finds neither a direct WP nor an armed group.
            If wpId = 0 Then 'Not in WP
                Return False
            End If

            'input can be within Some WP during any day and hour 
            Return NowDuringWP(wpId, CDate("00:00:00"))
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            Call objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try

    End Function
    ''' <summary>
    ''' A WP id of 1 or more assigned directly takes precedence. With AlarmZones = 1 the group
    ''' check's result is returned instead; otherwise the function falls through and returns 0.
    ''' </summary>
    Function GetInputWP(ByVal InputID As Long) As Long
        Dim wpId As Long
        Try
            wpId = objDB.GetInputWP(InputID)
            'SRS section 6.2.5 Functional Requirement 253-00
            If wpId >= 1 Then Return wpId

            'if is in an alarm zone and is not direct on its WP
            If objIni.AlarmZones = 1 Then
                Return objDB.IsInputsGroupOfInputArmed(InputID)
            End If

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            Call objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

    Function NowDuringWP(ByVal WPID As Long, ByVal SpecialTime As Date) As Boolean

        Try
            ' Any non-default SpecialTime skips the cache. CDate("00:00:00") from isArmed parses
            ' to 1/1/0001 midnight, which equals CDate(Nothing), so isArmed does use the cache and
            ' Now.
            If SpecialTime <> CDate(Nothing) Then

            Else
                Dim myRes As String = ""
                If DuringWP.Count > 0 AndAlso DuringWP.ContainsKey("wp" & CStr(WPID)) Then
                    myRes = DuringWP("wp" & CStr(WPID)).ToString
                    If myRes <> "" Then
                        Dim domObject As New MSXML2.DOMDocument40
                        domObject.loadXML(myRes)
                        ' A cached result is reused while its timestamp is less than 121 seconds
                        ' away from Now, in either direction.
                        If Math.Abs(DateDiff("s", CDate(domObject.documentElement.getAttribute("date")), Now)) < 121 Then
                            Return IIf01(domObject.documentElement.getAttribute("res"))
                        End If
                    End If
                End If
            End If

            ' GiveDP returns 0 when no daily program is found, which normally leaves this table
            ' empty and leads to the False branch below.
            Dim MyDarray As DataTable = objDB.GetByKey("DLYPRG", "ID", "Long", GiveDP(WPID, CDate(SpecialTime)).ToString, 1, False, Nothing, True)
            Dim nowDate As Date
            If SpecialTime <> CDate(Nothing) Then
                nowDate = nowHour(CDate(SpecialTime))
            Else
                nowDate = Now
            End If

            If Not WELDAVIKGenericDB.IsDataTableEmpty(MyDarray) Then
                ' And binds tighter than Or, so each line is one Start..End range test, inclusive
                ' at both ends. Ranges 3 and 4 count only when Com_Dp4Zones = 1. These are
                ' non-short-circuit operators, so all eight columns are read every time.
                If DateDiff("s", CDate(nowHour(MyDarray.Rows(0)("Start1"))), nowDate) >= 0 And DateDiff("s", nowDate, nowHour(MyDarray.Rows(0)("End1"))) >= 0 Or _
                DateDiff("s", CDate(nowHour(MyDarray.Rows(0)("Start2"))), nowDate) >= 0 And DateDiff("s", nowDate, nowHour(MyDarray.Rows(0)("End2"))) >= 0 Or _
                objIni.Com_Dp4Zones = 1 And DateDiff("s", CDate(nowHour(MyDarray.Rows(0)("Start3"))), nowDate) >= 0 And DateDiff("s", nowDate, nowHour(MyDarray.Rows(0)("End3"))) >= 0 Or _
                objIni.Com_Dp4Zones = 1 And DateDiff("s", CDate(nowHour(MyDarray.Rows(0)("Start4"))), nowDate) >= 0 And DateDiff("s", nowDate, nowHour(MyDarray.Rows(0)("End4"))) >= 0 Then
                    NowDuringWP = True
                Else
                    NowDuringWP = False
                End If
                ' Only results for the current time are cached.
                If CDate(SpecialTime) = CDate(Nothing) Then AddDuringWP(WPID, NowDuringWP)
            Else
                Return False
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            Call objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function
    ''' <summary>
    ''' Maps True/False to 1/0 for the res attribute of the cache entry.
    ''' </summary>
    Private Function IIfTrue(ByVal b As Boolean) As Integer
        Try
            IIfTrue = IIf(b, 1, 0)
            Exit Function
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            Call objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Reverses IIfTrue: any value other than 0 becomes True, and text that is not numeric makes
    ''' CInt throw.
    ''' </summary>
    Private Function IIf01(ByVal b As Object) As Boolean
        Try
            IIf01 = IIf(CInt(b) = 0, False, True)
            Exit Function
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            Call objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            Exit Function
        End Try
    End Function
    Private Function GiveDP(ByVal WPID As Long, ByVal myDate As Date) As Long
        Try
            Dim DPID As Long

            ' A default date means "use today's daily program".
            If CDate(myDate) = CDate(Nothing) Then myDate = Now
            If Not objDB.GetDailyProgramID(DPID, myDate, WPID) Then
                Return 0
            End If
            Return DPID

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            Call objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Builds "today's date  H:M" as text and converts it back to a Date, keeping only hour and
    ''' minute. For example, 08:30 becomes today 08:30:00. A zero minute becomes "0:1", so 08:00
    ''' gives "8:0:1", which is 08:00:01.
    ''' </summary>
    Private Function nowHour(ByVal mDate As Date) As Date
        Try
            nowHour = CStr(DateSerial(Year(Now), Month(Now), Date.Now.Day)) & "  " & CStr(Hour(mDate)) & ":" & IIf(Minute(mDate) = 0, "0:1", Minute(mDate)).ToString

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            Call objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function
    Private Sub AddDuringWP(ByVal WPID As Long, ByVal result As Boolean)
        Try
            Dim myKey As String
            ' Hashtable.Add throws on an existing key, so the old entry is removed first.
            If DuringWP.Count > 0 AndAlso DuringWP.ContainsKey("wp" & CStr(WPID)) Then
                DuringWP.Remove("wp" & CStr(WPID))
            End If
            ' The date is written with CStr(Now) in the current culture and read back with CDate
            ' in NowDuringWP, so both steps depend on the same culture.
            myKey = "<a wpid='" & CStr(WPID) & "' date='" & CStr(Now) & "' res='" & CStr(IIfTrue(result)) & "' />  "
            DuringWP.Add("wp" & CStr(WPID), myKey)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            Call objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            Exit Sub
        End Try
    End Sub
End Class
#End If
