' Declares the main alarm-monitoring form's state but no behavior. It holds string keys for alarm
' record fields and for the three acknowledgement states. It holds objects for the database, ini
' settings, translation, authorization, diagrams, palettes and controller communication. A group
' of selectedRow fields keeps one alarm's ID, name, date, type, value and server name as separate
' values. Shared fields hold connection timestamps and per-user lists that every instance of the
' form reads alike, while WithEvents control fields, three Windows Forms timers and a Thread field
' are the members tied to events, time and concurrency.
Imports System
Imports System.Data.OleDb
Imports System.Threading
Imports System.Collections

Imports DotNetTools

Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Grid.Grouping

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Constants Section"

    ''' <summary>
    ''' Kept as a constant so the key is spelled in one place and every use changes together if the
    ''' text changes.
    ''' </summary>
    Private Const NETWORK_DIAGRAM As String = "NetworkDiagram"

    ''' <summary>
    ''' Declared As Long, so comparing it with an Integer widens the Integer instead of narrowing
    ''' this value.
    ''' </summary>
    Private Const ACTIVE_ALARMS_SCREEN_ID As Long = 24
    '-------------------------------------------------------------------------------
    Private Const INPUT_ID As String = "InputID"
    ''' <summary>
    ''' These keys share their wording with the selectedRow fields below, for example InputName with
    ''' selectedRowName and AlarmDate with selectedRowDate.
    ''' </summary>
    Private Const INPUT_NAME As String = "InputName"
    Private Const ALARM_DATE As String = "AlarmDate"
    Private Const ALARM_TYPE_NAME As String = "AlarmTypeName"
    ''' <summary>
    ''' AlarmType and AlarmTypeName are separate keys, just as selectedRowType holds an enum while
    ''' selectedRowTypeName holds a String.
    ''' </summary>
    Private Const ALARM_TYPE As String = "AlarmType"
    'Acknowledged condition
    Private Const ALARMED_VALUE As String = "0"
    ''' <summary>
    ''' The three states run in order: alarmed "0", then acknowledged "1", then confirmed "2". Being
    ''' strings, they compare as text, so a state read as the number 1 must become "1" before it is
    ''' compared.
    ''' </summary>
    Private Const ACKNOWLEDGED_VALUE As String = "1"
    ''' <summary>
    ''' Confirmed is the last of the three, and selectedRowAlarmValue is a String so it can hold any
    ''' of these values as it stands.
    ''' </summary>
    Private Const CONFIRMED_VALUE As String = "2"


    ''' <summary>
    ''' Shares its wording with selectedRowSpreadServerName.
    ''' </summary>
    Private Const ALARM_SERVER_NAME As String = "AlarmSpreadServerName"

#End Region

#Region "Dimensions"

#Region "Param"

    ''' <summary>
    ''' One of three public instance fields, with attachCollection and SocsManagedByArrList, so any
    ''' class holding this form can reach the same log object.
    ''' </summary>
    Public objLogFile As LandeVelLogFile

    Private IsMsgBoxOpen As Boolean

    ''' <summary>
    ''' An untyped ArrayList, so items come back as Object and must be cast on read.
    ''' </summary>
    Private componentNamesArrList As ArrayList

    Private objSearchSymbol As WELDAVIKSearchSymbol
    Private prvShouldEnableActions As Boolean
    ''' <summary>
    ''' This type also supplies the nested UserAuthorizationTypes enum used by UserAuthorization
    ''' below.
    ''' </summary>
    Private objCommandLine As WELDAVIKCommandLineAndAuthorization

    ''' <summary>
    ''' Starts False like every Boolean field here until something sets it.
    ''' </summary>
    Private shouldSuspendPainting As Boolean

#End Region
#Region "Dims"

#Region "Customization"
    ''' <summary>
    ''' A Byte, so it can only hold 0 to 255; a larger value assigned to it overflows.
    ''' </summary>
    Private alarmConfirmationType As Byte
    ''' <summary>
    ''' Declared without WithEvents, so no Handles clause can bind to this column descriptor's
    ''' events.
    ''' </summary>
    Private GridColumnDescriptor1 As Syncfusion.Windows.Forms.Grid.Grouping.GridColumnDescriptor
    Private objCustomFont As WELDAVIKCustomFont
#End Region

    Private isDiagramFileExists As Boolean

#Region "Translation"
    Private objTranslation As WELDAVIKTranslation

    Private weldavikErrContext As String
    ''' <summary>
    ''' Both context strings start as Nothing, so code reading them before they are set gets Nothing
    ''' and not an empty string.
    ''' </summary>
    Private messageWELDAVIKErrContext As String
#End Region

    Private objDB As DDSDB
    Private objIni As DotNetTools.Ini
    ''' <summary>
    ''' Two separate connections: each is its own session, so a transaction or open reader left
    ''' pending on one does not tie up the other. Each must be opened before use.
    ''' </summary>
    Private uniqueConnection As OleDbConnection
    Private uniqueConnectionParam As OleDbConnection
    Private objUserProfile As WELDAVIKUsersProfile

    ''' <summary>
    ''' A Hashtable: Add with a key already present throws ArgumentException, assigning through the
    ''' indexer replaces the value, and reading a missing key gives Nothing.
    ''' </summary>
    Private dbSymbolNamesCollection As Hashtable
    ''' <summary>
    ''' A Long that stays 0 until an input is chosen.
    ''' </summary>
    Private userSelectedInputID As Long

#Region "User Authorization"
    Private UserAuthorization As WELDAVIKCommandLineAndAuthorization.UserAuthorizationTypes
    ''' <summary>
    ''' Authorization levels are kept as Bytes, each limited to 0 through 255.
    ''' </summary>
    Private ConfirmAuthorised As Byte
    Private ConfirmAllAuthorised As Byte
    ''' <summary>
    ''' In VB both names on this line take the trailing As Byte, so OutputActionAuth is a Byte as
    ''' well.
    ''' </summary>
    Private InputActionAuth, OutputActionAuth As Byte


    ''' <summary>
    ''' Eight Byte fields follow, one for each screen kind: reader, input, output, map, network,
    ''' controller, input group and camera.
    ''' </summary>
    Private scrReader As Byte
    Private scrInput As Byte
    Private scrOutput As Byte
    Private scrMap As Byte
    Private scrNetwork As Byte
    Private scrController As Byte
    Private scrInputGroup As Byte
    Private scrCamera As Byte
#End Region

    Private AppLang As String
    Private AppUserName As String

    ''' <summary>
    ''' Shared, so one value is held for the whole process and every frmMain instance sees the same
    ''' flag.
    ''' </summary>
    Public Shared IsGalaxy As Boolean

    Private selectedWELDAVIKNode As WELDAVIKNode
    Private objDiagram As WELDAVIKDiagram

    ''' <summary>
    ''' Shares its name with the biAutoSelectLastAlarm bar item.
    ''' </summary>
    Private AutoSelectLastAlarm As Boolean

    ''' <summary>
    ''' Windows Forms controls belong to the thread that created them, so work done on this thread
    ''' must marshal to the form, for example with Invoke, before touching a control.
    ''' </summary>
    Private prvThreadNewAlarm As Thread
    Private doNotShowThreadException As Boolean

    ''' <summary>
    ''' Untyped like the other ArrayLists, so each item is an Object until cast.
    ''' </summary>
    Private arrListAlarmed As ArrayList

#End Region
#Region "Instruction Members"

    ''' <summary>
    ''' A Hashtable, so each input key can hold only one entry; it shares wording with
    ''' rtxtInstruction.
    ''' </summary>
    Private InputsInstructionCollection As Hashtable

#End Region
#Region "Attachments Members"

    ''' <summary>
    ''' Public, so classes outside this form can read or replace this node collection.
    ''' </summary>
    Public attachCollection As Syncfusion.Windows.Forms.Diagram.NodeCollection

    Private animatedSymbol As Syncfusion.Windows.Forms.Diagram.Node

    Private objAttachments As WELDAVIKAttachments

    Private attachmentsPalette As Syncfusion.Windows.Forms.Diagram.SymbolPalette

#End Region

#Region "Palettes Members"

    ''' <summary>
    ''' Four palettes of one type, for attachments, doors, inputs and outputs.
    ''' </summary>
    Private objAttachmentPalette As WELDAVIKPalette
    Private objDoorPalette As WELDAVIKPalette
    Private objInputPalette As WELDAVIKPalette
    Private objOutputPalette As WELDAVIKPalette

#End Region
#Region "Symbol Filters Members - DB loading & Back to Normal function"
    Private weldavikModel As WELDAVIKModel
    Private ObjPositionSymbol As WELDAVIKPositionSymbol
    Private objMapDiagram As WELDAVIKMapDiagram
    Private objLayerDiagram As WELDAVIKLayerDiagram

    ''' <summary>
    ''' Two collections of the same type; their AA and IO prefixes match biAAXML and the IOXML bar
    ''' items.
    ''' </summary>
    Private AAdataSource As CollectionBase.DataCollection
    Private IOdataSource As CollectionBase.DataCollection


#End Region
#Region "Communication Members"

    ''' <summary>
    ''' Holds the communication object used for operations, kept apart from the controllers'
    ''' communication object below.
    ''' </summary>
    Private prvObjComOper As WELDAVIKComOper

    Private objCTRLComm As WELDAVIKControllersComm

#End Region
#Region "Grid members"
    ''' <summary>
    ''' Counters start at 0 like every Integer field.
    ''' </summary>
    Private NbRed As Integer
    Private NbGreen As Integer

    'ShowMessage members
    Private selectedRowID As Long
    ''' <summary>
    ''' selectedRowID sits above this line as a Long, so it starts at 0 until a row is chosen.
    ''' </summary>
    Private selectedRowName As String
    Private selectedRowDate As String
    Private selectedRowTypeName As String
    ''' <summary>
    ''' An enum field starts at the enum's zero value until set, not Nothing.
    ''' </summary>
    Private selectedRowType As CollectionBase.ActiveAlarmData.AlarmTypes
    Private selectedRowAlarmValue As String
    ''' <summary>
    ''' Held as a String beside the other row values, so each part of the chosen alarm is kept on
    ''' its own.
    ''' </summary>
    Private selectedRowSpreadServerName As String
#End Region

#End Region

#Region "Public Shared Fields Section"

    ''' <summary>
    ''' Shared, so any instance or thread reads and writes this one flag, and no lock is taken
    ''' around it here.
    ''' </summary>
    Public Shared LostConnection As Boolean


    ''' <summary>
    ''' Shared DateTime fields start at DateTime.MinValue, so before the first assignment Now minus
    ''' this value spans nearly two thousand years of ticks.
    ''' </summary>
    Public Shared LastTimeConnectivityTested As DateTime
    Public Shared LastTimeConnectivitySignalSent As DateTime

    ''' <summary>
    ''' Unlike the lists around it, this one is not Shared, so each form instance has its own copy.
    ''' </summary>
    Public SocsManagedByArrList As ArrayList
    Public Shared UserSocsArrList As ArrayList

    ''' <summary>
    ''' Shared lists start as Nothing, so each must be created before Add is called.
    ''' </summary>
    Public Shared UserModesArrList As ArrayList
    Public Shared UserServersArrList As ArrayList

    Public Shared SitesArrList As ArrayList

    ''' <summary>
    ''' MainAppUser's ID
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared AppUserID As Long

#End Region

    ''' <summary>
    ''' Declares without Ansi or Unicode marshal strings as ANSI. OpenIcon restores a minimized
    ''' window and returns nonzero on success.
    ''' </summary>
    Public Declare Function OpenIcon Lib "user32" (ByVal hwnd As IntPtr) As Integer
    ''' <summary>
    ''' Brings the window to the foreground; it returns nonzero on success, and Windows may refuse,
    ''' giving 0.
    ''' </summary>
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer
    ''' <summary>
    ''' The Alias binds to the ANSI export OutputDebugStringA, which matches the ANSI marshalling a
    ''' plain Declare applies to lpBuffer.
    ''' </summary>
    Public Declare Sub OutputDebugString Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpBuffer As String)

    ''' <summary>
    ''' Disposing this container disposes each component that was added to it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' These four are plain fields, not WithEvents, so no Handles clause can bind to them.
    ''' </summary>
    Private gbiMap As Syncfusion.Windows.Forms.Tools.GroupBarItem
    Private ilstLayers As System.Windows.Forms.ImageList
    Private gpnlLayers As Syncfusion.Windows.Forms.Tools.GradientPanel
    Private mainFrameBarManager1 As Syncfusion.Windows.Forms.Tools.XPMenus.MainFrameBarManager
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls, and assigning a new object to such a
    ''' field moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents biAlarmTable As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents mapsBar As Syncfusion.Windows.Forms.Tools.XPMenus.Bar
    ''' <summary>
    ''' The maps combo sits on mapsBar, above, next to the sbiMap label.
    ''' </summary>
    Friend WithEvents biComboMaps As Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
    Friend WithEvents sbiMap As Syncfusion.Windows.Forms.Tools.XPMenus.StaticBarItem
    Friend WithEvents biPanAndZoom As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biConfirmAll As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents sbiNumOfActiveAlarms As Syncfusion.Windows.Forms.Tools.XPMenus.StaticBarItem
    Friend WithEvents sbiNumOfAcknowledgedAlarms As Syncfusion.Windows.Forms.Tools.XPMenus.StaticBarItem
    Friend WithEvents biPan As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biSelect As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biZoom As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    ''' <summary>
    ''' Magnification has two controls, this combo and trackBarExZoom, declared as separate fields.
    ''' </summary>
    Friend WithEvents cboMagnification As Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
    Friend WithEvents pbiActions As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
    Friend WithEvents biConfirm As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biOpenProperties As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biReturnToNormalMode As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents imglBarItems As System.Windows.Forms.ImageList
    Friend WithEvents sbiLastRefreshTime As Syncfusion.Windows.Forms.Tools.XPMenus.StaticBarItem
    Friend WithEvents txtBarItemLastRefreshTime As Syncfusion.Windows.Forms.Tools.XPMenus.TextBoxBarItem
    Friend WithEvents rtxtInstruction As System.Windows.Forms.RichTextBox
    Friend WithEvents SplitContainerAdv3 As Syncfusion.Windows.Forms.Tools.SplitContainerAdv
    Friend WithEvents glblInstruction As Syncfusion.Windows.Forms.Tools.GradientLabel
    Friend WithEvents ParentBarItem2 As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
    Friend WithEvents pbiView As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
    Friend WithEvents biLayers As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biDocumentExplorer As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents ComboBoxBarItem1 As Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
    Friend WithEvents biReadIOXML As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biAAXML As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    ''' <summary>
    ''' Ten ContextMenuStripEx fields are declared, each named for a kind of item: input, output,
    ''' controller, door, camera, network, grid, map, inputs group and free.
    ''' </summary>
    Friend WithEvents InputContextMenuStrip As Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
    Friend WithEvents miInputAcknowledge As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miInputConfirm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miInputOpenProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miInputReturnToNormalMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miInputDeactivation As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A System.Windows.Forms.Timer raises Tick on the UI thread, so its handlers may touch
    ''' controls directly; the same holds for TimerBlink and TimerGrid.
    ''' </summary>
    Friend WithEvents TimerSpread As System.Windows.Forms.Timer
    Friend WithEvents biGet_aaXML As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biShowMsgs As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biShowIOXML As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biAcknowledge As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents BarItem1 As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    ''' <summary>
    ''' Input deactivation shows up in several places under one name: as this bar item and as menu
    ''' items on the input, door and grid context menus.
    ''' </summary>
    Friend WithEvents biInputDeactivation As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents OutputContextMenuStrip As Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
    Friend WithEvents miOutputOpenProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miOutputReturnToNormalMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miOutputActivateDuring As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ControllerContextMenuStrip As Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
    Friend WithEvents miControllerOpenProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PaletteGroupBar1 As Syncfusion.Windows.Forms.Diagram.Controls.PaletteGroupBar
    Friend WithEvents biSetRelayOn As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biSetRelayOff As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biOpen As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biClean As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biAutoSelectLastAlarm As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents DoorContextMenuStrip As Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
    Friend WithEvents miDoorAcknowledge As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDoorConfirm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDoorReturnInputToNormalMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDoorInputDeactivation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CameraContextMenuStrip As Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
    Friend WithEvents miCameraOpenProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miCameraActivate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NetworkContextMenuStrip As Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
    Friend WithEvents miNetworkOpenProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDoorOpenReaderProperty As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDoorReturnOutputToNormalMode As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Relay commands sit here as bar items for return to normal mode, constant off, constant on
    ''' and activation for a number of seconds.
    ''' </summary>
    Friend WithEvents biReturnRelayToNormalMode As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biConstantOff As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biConstantOn As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biActivateRelayForXSeconds As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biOpenReaderProperties As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biOpenRelayProperties As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biOpenControllerProperties As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biOpenCameraProperties As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents biOpenNetworkProperties As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents miDoorActivateOutputDuring As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The grid's menu repeats the input actions (acknowledge, confirm, return to normal,
    ''' deactivate) and adds opening the input property.
    ''' </summary>
    Friend WithEvents GridContextMenuStrip As Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
    Friend WithEvents miGridAcknowledge As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miGridConfirm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miGridReturnToNormalMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miGridInputDeactivation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miGridOpenInputProperty As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents MapContextMenuStrip As Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
    Friend WithEvents miMapOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miMapOpenProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InputsGroupContextMenuStrip As Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
    Friend WithEvents miInputsGroupOpenProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FreeContextMenuStrip As Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
    Friend WithEvents miFreeDoubleClickOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents biRefresh As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' A track bar for zoom that sits beside cboMagnification.
    ''' </summary>
    Friend WithEvents trackBarExZoom As Syncfusion.Windows.Forms.Tools.TrackBarEx
    Friend WithEvents TimerBlink As System.Windows.Forms.Timer
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Continuous activation and deactivation items appear on both the output and door menus.
    ''' </summary>
    Friend WithEvents miOutputActivateContinuously As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miOutputDeactivateContinuously As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDoorActivateOutputContinuously As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDoorDeactivateOutputContinuously As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Named for communication errors, and declared WithEvents like the other bar items.
    ''' </summary>
    Friend WithEvents biCommError As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
    ''' <summary>
    ''' The third Windows Forms timer, beside TimerSpread and TimerBlink.
    ''' </summary>
    Friend WithEvents TimerGrid As System.Windows.Forms.Timer
    Friend WithEvents sbiSearch As Syncfusion.Windows.Forms.Tools.XPMenus.StaticBarItem
    ''' <summary>
    ''' The search values combo is labeled by sbiSearch just above it.
    ''' </summary>
    Friend WithEvents biComboSearchValues As Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
    Friend WithEvents ComboBoxBarItem2 As Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
    Friend WithEvents StaticBarItem1 As Syncfusion.Windows.Forms.Tools.XPMenus.StaticBarItem
    ''' <summary>
    ''' The last control field in the class.
    ''' </summary>
    Friend WithEvents XpTaskBar1 As Syncfusion.Windows.Forms.Tools.XPTaskBar
End Class
