Option Explicit On
Imports DotNetTools

Public Class DDSTranslation
    Private ddsErrContext As String
    Private messageDDSErrContext As String
    Private objComOper As DDSComOper
    Public GALAXY_ALARM_STATE_NORMAL As String 'Alarm State Normal
    Public GALAXY_ALARM_STATE_ALARM As String 'Alarm State Alarm
    Public GALAXY_ALARM_STATE_RESET_REQUEST As String  'Alarm State Reset Request
    Public GALAXY_ALARM_STATE_READY_SET As String 'Alarm State Ready Set
    Public GALAXY_ALARM_STATE_TIME_LOCK As String 'Alarm State Time Lock
    Public AM5_CONNECTION_FAILURE_MSG As String 'AM5 Connection Failure Msg
    Public AA_CONNECTION_FAILURE_MSG As String 'Active Alarms Connection Failure Msg
    Public USER_NOT_AUTHORIZED_TO_SEE_MAP As String
    Public START_OF_ALARM As String
    Public DELAYED As String 'Status Delayed
    Public PROHIBIT_CONFIRM_ALARM_ON As String 'Cannot Confirm Alarm On etc...
    Public WARN_CONFIRM_ALARM_ON As String 'Personnel Warning, confirm Alarm On etc...

    ' frmPosition infragistic tree
    Public ALL_TYPES As String
    Public DOORS_LAYER As String
    Public INPUTS_LAYER As String
    Public OUTPUTS_LAYER As String
    Public CAMERAS_LAYER As String
    Public INPUTS_GROUP_LAYER As String
    Public MAPS_LAYER As String
    Public ACTIONS_LAYER As String
    Public PROCESSES_LAYER As String

    ' Search box filter
    Public SEARCH_TEXT As String
    Public SEARCH_TYPE As String
    Public SEARCH_NAME As String
    Public GRID_INPUT_NAME_HEADER As String
    Public GRID_DATE_HEADER As String
    Public GRID_PRIORITY_HEADER As String
    Public GRID_ALARM_TYPE_HEADER As String
    Public BI_CONFIRM_ALL As String
    Public SPREAD_FAILURE_MSG As String
    Public ACTION As String
    Public PROCESS As String
    Public CAMERA As String
    Public OPEN_MAP As String
    Public CURRENT_MODE As String
    Public REMAIN_ON_SELECTED_ALARM As String
    Public CLICK_TO_CHANGE As String
    Public AUTO_SELECT_LAST_ALARM As String
    Public CONFIRM_ALL_MSG As String
    Public ALARMS_CONFIRMATION As String
    Public GRID_HEADER_TEXT As String
    Public VERSION As String
    Public UNALLOCATED_SYMBOL As String
    Public FREE_SYMBOL As String
    Public COMM_ERROR As String
    Public NOT_ACTIVE As String
    Public COMM_OK As String
    Public ARMED As String
    Public NOT_ARMED As String
    ''' <summary>
    ''' Builds the error-context prefix, then fills every public text field through TranslateMe.
    ''' Texts are loaded only here, so a language change needs a new instance.
    ''' </summary>
    Public Sub New()
        Try

            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & ToString() & "_"
            objComOper = frmMain.objComOper
            ' Must run last in the constructor, after the error context is set, so that a failure
            ' inside TranslateMe can be reported.
            TranslateMe() '

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' Errors are reported only when objComOper is set; otherwise the exception is
            ' swallowed and the fields keep whatever was assigned before the failure.
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Reads the language and application name from the Ini and fetches each text from the
    ''' translation tables in the database. frmMain.DBConnectionParam must already be set.
    ''' </summary>
    Private Sub TranslateMe()
        Try
            'Begin initialization
            Dim ii As New DotNetTools.Ini
            Dim lang As New DotNetTools.Translation(frmMain.DBConnectionParam, ii.Language, ii.appName)

            ' Every text below is read once, while the instance is built, and each key is looked
            ' up under the form named in the last argument. A key moved to another form or to
            ' "All" must be changed here too.
            VERSION = lang.GetString("lblVersion", "Field", , "frmAbout")

            GALAXY_ALARM_STATE_NORMAL = lang.GetString("galaxyAlarmStatNormal", "Field", , "All")
            GALAXY_ALARM_STATE_ALARM = lang.GetString("galaxyAlarmStatAlarm", "Field", , "All")
            GALAXY_ALARM_STATE_RESET_REQUEST = lang.GetString("galaxyAlarmStatResetReq", "Field", , "All")
            GALAXY_ALARM_STATE_READY_SET = lang.GetString("galaxyAlarmStatReadySet", "Field", , "All")
            GALAXY_ALARM_STATE_TIME_LOCK = lang.GetString("galaxyAlarmStatTimeLock", "Field", , "All")
            AM5_CONNECTION_FAILURE_MSG = lang.GetString("ConnectionFailed", "Field", , "All")
            AA_CONNECTION_FAILURE_MSG = lang.GetString("ActiveAlarmsConnectionFailed", "Field", , "FrmLOG")

            USER_NOT_AUTHORIZED_TO_SEE_MAP = lang.GetString("USER_NOT_AUTHORIZED_TO_SEE_MAP", "Field", , "frmLOG")
            START_OF_ALARM = lang.GetString("START_OF_ALARM", "Field", , "frmLOG")
            ' Key differs from the field name. The Delayed status text comes from the shared "All"
            ' section.
            DELAYED = lang.GetString("InputDelayed1", "Field", , "All")
            PROHIBIT_CONFIRM_ALARM_ON = lang.GetString("CannotConfirm", "Field", , "All")
            WARN_CONFIRM_ALARM_ON = lang.GetString("CannotConfirm2", "Field", , "All")

            DOORS_LAYER = lang.GetString("Doors", "Field", , "frmLOG") ' "Doors" - 'in position frmLOG tree
            INPUTS_LAYER = lang.GetString("Inputs", "Field", , "frmLOG") '"Inputs" - 'in position frmLOG tree
            OUTPUTS_LAYER = lang.GetString("Outputs", "Field", , "frmLOG") ' "Outputs" - 'in position frmLOG tree
            CAMERAS_LAYER = lang.GetString("Cameras", "Field", , "frmLOG") '"Cameras" - 'in position frmLOG tree
            INPUTS_GROUP_LAYER = lang.GetString("optInputsGroup", "Field", , "frmPosition")
            ' The maps layer label reuses the frmMap form caption key rather than a frmLOG entry.
            MAPS_LAYER = lang.GetString("frmMap", "Field", , "frmMap")
            ACTIONS_LAYER = lang.GetString("pbiActions", "Field", , "frmLOG") '"Actions" (as button label)- 'in position frmLOG tree
            PROCESSES_LAYER = lang.GetString("rptChoice_Process", "Field", , "All") '"Processes"
            ALL_TYPES = lang.GetString("isAll", "Field", , "All") ' "All" - in position frmLOG tree and ActionCombo and ProcessCombo
            SEARCH_TEXT = lang.GetString("SEARCH_TEXT", "Field", , "frmLOG") '"Search by Input Name"
            SEARCH_TYPE = lang.GetString("TDBGridInput 4", "Field", , "frmLOG") '"Granularity"
            SEARCH_NAME = lang.GetString("Label1", "Field", , "frmMap") '"Map Name"
            GRID_INPUT_NAME_HEADER = lang.GetString("logAlarm 1", "Field", , "frmLOG") '"Input Name" - column header
            GRID_DATE_HEADER = lang.GetString("logAlarm 2", "Field", , "frmLOG") '"Date" - column header
            GRID_PRIORITY_HEADER = lang.GetString("logAlarm 3", "Field", , "frmLOG") '"Priority" - column 
            GRID_ALARM_TYPE_HEADER = lang.GetString("ALARM_TYPE", "Field", , "frmLOG") '"Alarm" - column 
            BI_CONFIRM_ALL = lang.GetString("ID_ConfirmAll", "Field", , "frmLOG") '"Confirm all alarms that are ON"
            SPREAD_FAILURE_MSG = lang.GetString("SPREAD_FAILURE_MSG", "Field", , "frmLOG") '"Cannot confirm the input alarm ..."
            ACTION = lang.GetString("ID_Action", "Field", , "frmLOG") '"Action" - default choice for ActionCombo
            PROCESS = lang.GetString("PROCESS", "Field", , "frmLOG") '"Process" - default choice for ProcessCombo
            CAMERA = lang.GetString("CAMERA", "Field", , "frmLOG") '"Camera"  - in position frmLOG tree
            OPEN_MAP = lang.GetString("OPEN_MAP", "Field", , "frmLOG") '"Open Map" - in position frmLOG tree
            CURRENT_MODE = lang.GetString("CURRENT_MODE", "Field", , "frmLOG") '"Current Mode" - in PositionToolbar
            REMAIN_ON_SELECTED_ALARM = lang.GetString("REMAIN_ON_SELECTED_ALARM", "Field", , "frmLOG") '"Remain on selected alarm" - in position frmLOG tree
            CLICK_TO_CHANGE = lang.GetString("CLICK_TO_CHANGE", "Field", , "frmLOG") '"Click to change"
            AUTO_SELECT_LAST_ALARM = lang.GetString("AUTO_SELECT_LAST_ALARM", "Field", , "frmLOG") '"Auto select last alarm" - in position pmnuEvnts - popup HoldAddNewAlarm 
            CONFIRM_ALL_MSG = lang.GetString("CONFIRM_ALL_MSG", "Field", , "frmLOG") 'message box, CONFIRM_ALL (When user click the « Confirm All » click bar)
            ALARMS_CONFIRMATION = lang.GetString("ALARMS_CONFIRMATION", "Field", , "frmLOG")
            GRID_HEADER_TEXT = lang.GetString("GRID_HEADER_TEXT", "Field", , "frmLOG")

            UNALLOCATED_SYMBOL = lang.GetString("UNALLOCATED_SYMBOL", "Field", , "frmLOG")
            FREE_SYMBOL = lang.GetString("FREE_SYMBOL", "Field", , "frmLOG")
            COMM_ERROR = lang.GetString("COMM_ERROR", "Field", , "frmLOG")
            NOT_ACTIVE = lang.GetString("NOT_ACTIVE", "Field", , "frmLOG")
            COMM_OK = lang.GetString("COMM_OK", "Field", , "frmLOG")
            ' ARMED and NOT_ARMED come from different sections, "All" and "frmLOG", so the two
            ' texts are translated separately.
            ARMED = lang.GetString("IOArmed2", "Field", , "All")
            NOT_ARMED = lang.GetString("NOT_ARMED", "Field", , "frmLOG")

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
End Class
