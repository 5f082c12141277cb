' Holds one active alarm as strings that callers read through properties after construction. The
' constructor copies the raw values and turns a numeric alarm type code into an AlarmTypes value
' and its translated caption. It takes its error reporter from the main form's objComOper.
' AlarmAnimationState combines the alarm value with that type to pick an animation state. Failures
' are caught locally and sent through SendErrorToAm5 with a context of the form
' <assembly>_Version_<version>_<type name>_<method>.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices

Namespace CollectionBase
Public Class ActiveAlarmData
    Private weldavikErrContext As String
    ''' <summary>
    ''' Context prefix built once in the constructor; each Catch appends the failing method's name
    ''' to it.
    ''' </summary>
    Private messageWELDAVIKErrContext As String
    ''' <summary>
    ''' Used by AlarmAnimationState to report errors; it is set from the main form, not from the
    ''' constructor's objComOper argument.
    ''' </summary>
    Private prvObjComOper As WELDAVIKComOper   'ComOper Module
    Private prvInputID As String
    Private prvInputName As String
    Private prvSpreadServerName As String
    Private prvActiveAlarmValue As String
    Private prvDate As String
    Private prvPriority As String
    ''' <summary>
    ''' The constructor does not set this, so it stays Nothing until the SOC property is assigned.
    ''' </summary>
    Private prvSOC As String
    Private prvAlarmType As AlarmTypes
    Private prvAlarmTypeName As String

    Public Enum AlarmTypes
        StartofAlarm
        Delayed
    End Enum

    Public Sub New( _
       ByVal objTranslation As WELDAVIKTranslation, ByVal objComOper As WELDAVIKComOper, ByVal InputID As String, _
       ByVal InputName As String, ByVal ActiveAlarmValue As String, ByVal AlarmDate As String, _
       ByVal AlarmPriority As String, ByVal AlarmTypeID As String, ByVal SpreadServerName As String)

        Try

            messageWELDAVIKErrContext = My.Application.Info.AssemblyName _
                & "_Version_" & My.Application.Info.Version.ToString() & "_" _
                & Me.ToString & "_"

            ' The objComOper argument is not stored; it is only used below to report a failure in
            ' this constructor.
            Me.prvObjComOper = My.Forms.frmMain.objComOper

            Me.prvInputID = InputID
            Me.prvInputName = InputName
            Me.prvSpreadServerName = SpreadServerName
            Me.prvActiveAlarmValue = ActiveAlarmValue
            Me.prvDate = AlarmDate
            Me.prvPriority = AlarmPriority
            ' Only the codes "10" and "9" are mapped. Any other code leaves prvAlarmType at its
            ' default, StartofAlarm, and prvAlarmTypeName as Nothing.
            Select Case AlarmTypeID
                Case "10"
                    Me.prvAlarmTypeName = objTranslation.START_OF_ALARM
                    Me.prvAlarmType = AlarmTypes.StartofAlarm
                Case "9"
                    Me.prvAlarmTypeName = objTranslation.DELAYED
                    Me.prvAlarmType = AlarmTypes.Delayed
            End Select
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            ' Checks the argument rather than the stored field, so a failure can still be reported
            ' when the main form's reporter was not obtained.
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        End Try

    End Sub

    Public Property InputID() As String
        Get
            Return prvInputID
        End Get
        Set(ByVal Value As String)
            prvInputID = Value
        End Set
    End Property

    Public Property InputName() As String
        Get
            Return prvInputName
        End Get
        Set(ByVal Value As String)
            prvInputName = Value
        End Set
    End Property

    Public Property AlarmSpreadServerName() As String
        Get
            Return prvSpreadServerName
        End Get
        Set(ByVal Value As String)
            prvSpreadServerName = Value
        End Set
    End Property

    Public Property ActiveAlarmValue() As String
        Get
            Return prvActiveAlarmValue
        End Get
        Set(ByVal Value As String)
            prvActiveAlarmValue = Value
        End Set
    End Property

    Public Property AlarmDate() As String
        Get
            Return prvDate
        End Get
        Set(ByVal Value As String)
            prvDate = Value
        End Set
    End Property

    Public Property AlarmPriority() As String
        Get
            Return prvPriority
        End Get
        Set(ByVal Value As String)
            prvPriority = Value
        End Set
    End Property

    Public Property SOC() As String
        Get
            Return prvSOC
        End Get
        Set(ByVal Value As String)
            prvSOC = Value
        End Set
    End Property

    Public ReadOnly Property AlarmType() As AlarmTypes
        Get
            Return prvAlarmType
        End Get
    End Property

    Public ReadOnly Property AlarmTypeName() As String
        Get
            Return prvAlarmTypeName
        End Get
    End Property

    Public ReadOnly Property AlarmAnimationState() As WELDAVIKAttachments.AlarmAnimationStates
        Get
            Try
                ' "1" gives Acknowledged. "0" gives Forced for a start-of-alarm and
                ' LeftOpenTooLong for a delayed alarm. Any other value, including Nothing, gives
                ' Confirmed. For example, value "0" with type code "9" yields LeftOpenTooLong.
                If Me.prvActiveAlarmValue = "1" Then
                    Return WELDAVIKAttachments.AlarmAnimationStates.Acknowledged
                ElseIf Me.prvActiveAlarmValue = "0" Then
                    If Me.prvAlarmType = AlarmTypes.StartofAlarm Then
                        Return WELDAVIKAttachments.AlarmAnimationStates.Forced
                    Else
                        Return WELDAVIKAttachments.AlarmAnimationStates.LeftOpenTooLong
                    End If
                End If

                Return WELDAVIKAttachments.AlarmAnimationStates.Confirmed

            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                ' After reporting, the getter ends without a Return, so the caller receives the
                ' enum's default value.
                prvObjComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End Try
        End Get
    End Property

End Class
End Namespace
