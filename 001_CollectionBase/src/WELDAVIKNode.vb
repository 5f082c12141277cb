Option Strict On
Option Explicit On
Imports Syncfusion
Imports Syncfusion.Windows.Forms.Diagram
Imports System.Threading
Imports System.Collections


''' <summary>
''' This class inherits Node and also wraps another Node held in the field node. Tag and visibility
''' calls act on the wrapped node.
''' </summary>
Public Class WELDAVIKNode
    Inherits Node

    ''' <summary>
    ''' To prevent a case when a palette symbol is being copied to the free section of the diagram, RemoveFreeSymbol should
    ''' be called prior to save or print method. In such a case a free section symbol name is trimmed from the suffix that
    ''' is attached to it. Otherwise a child symbol name in a palette will also be trimmed. The suffixis as follows: <palette symbol name> 
    ''' (#<number>). Therefore FREE_SYMBOL_NAME_SUFFIX constant states the fixed part of this suffix.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const FREE_SYMBOL_NAME_SUFFIX As String = "(#"

    Public Const OPEN As String = "O"
    Public Const Close As String = "C"

    ''' <summary>
    ''' This constant symbolizes a symbol that is neither relevant to open door condition nor closed door condition. 
    ''' The only state illustration this symbol can have concerns the alarm state.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const NOT_RELEVANT As String = "N"
    Public Const OPEN_SUFFIX As String = "_OPEN"
    Public Const CLOSE_SUFFIX As String = "_CLOSE"

    Private Const ADDITIONAL_LINE_WIDTH As Short = 10

    Public Enum OpenCloseTypes
        NotRelevant
        Open
        Close
    End Enum
    ''' <summary>
    ''' Contains subset of the platform icon modes.
    '''  </summary>
    ''' <remarks></remarks>
    Public Enum VisibilityTypes
        ''' <summary>
        ''' Negative values mean no visibility was decided, either because of an error or because
        ''' the symbol is not handled by the zoom check.
        ''' </summary>
        ErrorOccurs = -2
        NotKnown = -1

        Visible = 1
        Invisible = 0
    End Enum
    Public Enum DoorContextMenuItems
        Acknowledge
        Confirm
        ReturnInputToNormalMode
        InputDeactivation
        ReturnRelayToNormalMode
        OpenRelayPermanently
        CloseRelayPermanently
        OpenRelayDuring4Seconds
        OpenReaderProperties
    End Enum
    Public Enum InputContextMenuItems
        Acknowledge
        Confirm
        ReturnInputToNormalMode
        DeactivateInput
        OpenInputProperties
    End Enum
    Public Enum OutputContextMenuItems
        ReturnRelayToNormalMode
        OpenRelayPermanently
        CloseRelayPermanently
        OpenRelayForXSeconds
        OpenProperties
    End Enum
    Public Enum NetworkContextMenuItems
        OpenProperties
    End Enum
    Public Enum CameraContextMenuItems
        PreviewLiveVideo
        OpenProperties
    End Enum

    Public Enum AlarmContextMenuItems
        Acknowledge
        Confirm
    End Enum

    Public Enum ControllerContextMenuItems
        OpenProperties
    End Enum
    Public Enum ActionContextMenuItems
        Activate
        OpenActionProperties
    End Enum
    Public Enum ActionsContextMenuItems
        ConfirmAll
    End Enum
    Public Enum ProcessContextMenuItems
        Activate
        OpenProcessProperties
    End Enum
    Public weldavikLayer As WELDAVIKLayer

    ''' <summary>
    '''This variable is responsible for animating the symbol.
    ''' </summary>
    ''' <remarks></remarks>
    Public ThreadAnimation As System.Threading.Thread

    ''' <summary>
    ''' Node is the representation of a symbol in a diagram.
    ''' In weldavik symbol is separated into two classes (see WELDAVIKNode class and WELDAVIKAppendSymbol class
    ''' This variable indicates to the WELDAVIKAppendSymbol in which node it resides
    '''  </summary>
    ''' <remarks></remarks>
    Public node As Node

    Public objAnimation As WELDAVIKAnimation

    ''' <summary>
    ''' This variable holds the open close state of the node. 
    ''' See also: OpenCloseTypes for options
    ''' </summary>
    ''' <remarks></remarks>
    Public OpenCloseType As OpenCloseTypes
    Public SymbolPropertyName As String
    Public ControllerID As Long

    Public ComponentSequenceNum As Integer
    Public DoorInputSeqNum As Integer
    Public DoorOutput1SeqNum As Byte

    Public SymbolPositionTagID As Long
    Public SymbolTagID As Long
    Public ComponentID As Long
    Public DoorInputID As Long
    Public DoorOutput1ID As Long
    ''' <summary>
    ''' These lists are created with the object, so they are not Nothing after construction.
    ''' </summary>
    Public InputsGroupInputsArrList As New ArrayList
    Public MapInputsArrList As New ArrayList

    ''' <summary>
    ''' ComponentName indicates the name of a Door, Input, Output, Action or Process.
    ''' </summary>
    ''' <remarks>
    ''' ComponentName used for generate SPs
    ''' It can be LandeVel file name according to LinkTableToFileName
    ''' Value can be like: doors, inputs , alarms , activity output , activities ,ptsmodule module_x , ptsmodule module_x_history  ,
    '''if table need pnt_1 or pnt_2 , add before _ "_pnt1"</remarks>
    Public ComponentName As String

    ''' <summary>
    ''' Indicates whether a symbol should not disappear upon a zoom event, or is part of the symbol that
    ''' responds to a zoom event.
    ''' </summary>
    ''' <remarks></remarks>
    Public IsDisplayAlways As Boolean

    ''' <summary>
    ''' The Initial value of ZoomLevelFrom should be stated 100. Symbols therefore will not vanish as part of
    ''' a zoom event.
    ''' </summary>
    ''' <remarks></remarks>
    Public ZoomLevelFrom As Long = 100

    ''' <summary>
    ''' The Initial value of ZoomLevelTo should be stated 100. Symbols therefore will not vanish as part of
    ''' a zoom event.
    ''' </summary>
    ''' <remarks></remarks>
    Public ZoomLevelTo As Long = 100

    Public ExecuteType As WELDAVIKPositionSymbol.ExecuteTypes
    Public ExecuteObjID As Long
    Public ExecuteObjName As String
    Public ExecuteTable As String
    Public ExecuteTypeID As Integer
    Public ExecuteGroupID As String

    ''' <summary>
    ''' This is currently relevant only to Galaxy objects of the group of detectors type
    ''' </summary>
    ''' <remarks></remarks>
    Public GalaxyGroupArmState As WELDAVIKAttachments.GalaxyArmStates
    Public GalaxyGroupAlarmState As WELDAVIKAttachments.GalaxyAlarmStates
    Public GalaxyActionType As WELDAVIKAttachments.GalaxyActionTypes
    Public GalaxyGroupArmAnimationState As WELDAVIKAttachments.GalaxyGroupArmAnimationStates
    Public GalaxyGroupAlarmAnimationState As WELDAVIKAttachments.GalaxyGroupAlarmAnimationStates

    ''' <summary>
    ''' Every Galaxy group arm event or Galaxy alarm group event should update this variable to current system date and time
    ''' </summary>
    ''' <remarks></remarks>
    Public GalaxyLastGrupArrivedEventDate As Date

    Public IsGalaxy As Boolean
    ''' <summary>
    ''' This is shared by all nodes and overwritten by each reported error, so it holds the context
    ''' of the latest one.
    ''' </summary>
    Public Shared weldavikErrContext As String
    Public Shared messageWELDAVIKErrContext As String
    Public Shared objComOper As WELDAVIKComOper

    Public DiagramName As String
    Public DiagramUpdateDateTime As Date
    Public SOC As Integer
    Public SpreadServerName As String
    Public SymbolType As WELDAVIKPositionSymbol.SymbolTypes
    Public PaletteName As String

    'Shall be used to retain the last alarm animation state in order to avoid separate representation of the same alarm type
    'When coloring the line symbol each alarm on a specific component shall determine the color representing the latest state of the alarm
    Public AlarmAnimationState As WELDAVIKAttachments.AlarmAnimationStates
    'Shall be used to retain the original state that has been read from Eye-3 point
    Public OpenCloseState As WELDAVIKAttachments.OpenCloseStates
    Public RelayAnimationState As WELDAVIKAttachments.RelayAnimationStates
    Public ArmedAnimationState As WELDAVIKAttachments.ArmedAnimationStates
    Public CommunicationAnimationState As WELDAVIKAttachments.CommunicationAnimationStates


    Public Sub New(ByVal node As Node)
        Try
            ' This is shared by all instances, and each construction rewrites it.
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & _
            "_" & Me.ToString & "_"

            ' objComOper is shared by all nodes and is reassigned on every construction. It must
            ' be set before SetOpenCloseTypeByName, which reports errors through it.
            objComOper = frmMain.objComOper
            Me.node = node
            SetOpenCloseTypeByName()
            Me.AlarmAnimationState = WELDAVIKAttachments.AlarmAnimationStates.NotYetKnown
            Me.OpenCloseState = WELDAVIKAttachments.OpenCloseStates.NotYetKnown
            Me.RelayAnimationState = WELDAVIKAttachments.RelayAnimationStates.NotYetKnown
            Me.ArmedAnimationState = WELDAVIKAttachments.ArmedAnimationStates.NotYetKnown
            ' Communication starts as OK, while the other states start as NotYetKnown.
            Me.CommunicationAnimationState = WELDAVIKAttachments.CommunicationAnimationStates.OK

            Me.GalaxyGroupAlarmState = WELDAVIKAttachments.GalaxyAlarmStates.NotYetKnown
            Me.GalaxyGroupArmState = WELDAVIKAttachments.GalaxyArmStates.NotYetKnown
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(CInt(System.Runtime.InteropServices.Marshal.GetHRForException(ex)).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        End Try
    End Sub

    Property Tag() As Object
        Get
            Try
                ' Visual Basic names are case-insensitive, so Node here resolves to the field node
                ' and not to the base type. Tag therefore reads and writes the wrapped node's tag,
                ' not this object's own.
                Return Node.Tag
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(CInt(System.Runtime.InteropServices.Marshal.GetHRForException(ex)).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Object)
            Try
                Node.Tag = value
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(CInt(System.Runtime.InteropServices.Marshal.GetHRForException(ex)).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End Try
        End Set
    End Property

    Public Shared Sub RemoveFreeSymbolNameSuffix(ByRef NodeName As String)
        'For free symbols, remove suffix '(#'
        Try
            Dim freeSymbolSuffix As String
            Dim suffix As String = ""
            If NodeName.Contains(FREE_SYMBOL_NAME_SUFFIX) Then
                ' Whatever follows the last closing parenthesis is kept and put back after the
                ' loop. "Door(#2)_OPEN" keeps "_OPEN", the loop leaves "Door", and the result is
                ' "Door_OPEN".
                suffix = NodeName.Substring(NodeName.LastIndexOf(")") + 1)
            End If
            Do While NodeName.Contains(FREE_SYMBOL_NAME_SUFFIX)
                freeSymbolSuffix = NodeName.Substring(NodeName.LastIndexOf(FREE_SYMBOL_NAME_SUFFIX))
                ' Replace removes every occurrence of the tail, and the loop runs until no "(#" is
                ' left. "Door(#1)(#2)" first loses "(#2)", then "(#1)", and ends as "Door". A
                ' Nothing name throws on Contains, and the error is reported with the caller's
                ' variable unchanged.
                NodeName = NodeName.Replace(freeSymbolSuffix, "")
            Loop
            NodeName = NodeName & suffix
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(CInt(System.Runtime.InteropServices.Marshal.GetHRForException(ex)).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Public Function ControlSymbolVisibilityByZoomValue(ByVal MagnificationValue As Long) As VisibilityTypes
        Dim visibleSymbol As Boolean
        Dim AttachmentAnimationFromRelayAnimationState As WELDAVIKAttachments.AttachSymbolTypes

        Try
            ' Attachment symbols are left untouched, and NotKnown tells the caller that no
            ' decision was made.
            If Me.SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Attachments Then
                Return VisibilityTypes.NotKnown
            End If
            ' These alarm states show the symbol regardless of layer visibility and zoom range.
            If Me.AlarmAnimationState = WELDAVIKAttachments.AlarmAnimationStates.Acknowledged OrElse _
                Me.AlarmAnimationState = WELDAVIKAttachments.AlarmAnimationStates.Forced OrElse _
                Me.AlarmAnimationState = WELDAVIKAttachments.AlarmAnimationStates.LeftOpenTooLong Then
                'In all above cases alarm animation overrides all other visibility considerations. Alarm color should change to white and flash 
                'until it is acknowledged or confirmed
                Me.SetOpenOrCloseSymbolVisibility(True)
                Return VisibilityTypes.Visible

            End If

            If Not Me.weldavikLayer Is Nothing Then
                visibleSymbol = Me.weldavikLayer.Visible
            Else
                visibleSymbol = True
            End If

            ' AndAlso binds tighter than OrElse. The symbol is hidden when its layer is hidden,
            ' or, unless IsDisplayAlways is set, when the magnification lies outside
            ' ZoomLevelFrom..ZoomLevelTo inclusive. With From 50 and To 200, 49 and 201 hide and
            ' 50 and 200 show. With both left at 100, only 100 shows.
            If Not visibleSymbol OrElse Not Me.IsDisplayAlways AndAlso Me.ZoomLevelFrom > MagnificationValue _
            OrElse Not Me.IsDisplayAlways AndAlso Me.ZoomLevelTo < MagnificationValue _
            Then
                visibleSymbol = False
            Else
                visibleSymbol = True
            End If

            Me.SetOpenOrCloseSymbolVisibility(visibleSymbol)

            ' Only these three relay states are mapped; for any other the variable keeps its
            ' default value. The door attachment is updated only when objAnimation is a door
            ' append symbol.
            Select Case Me.RelayAnimationState
                Case WELDAVIKAttachments.RelayAnimationStates.AlwaysClosed
                    AttachmentAnimationFromRelayAnimationState = WELDAVIKAttachments.AttachSymbolTypes.RelayAlwaysClosed
                Case WELDAVIKAttachments.RelayAnimationStates.AlwaysOpen
                    AttachmentAnimationFromRelayAnimationState = WELDAVIKAttachments.AttachSymbolTypes.RelayAlwaysOpen
                Case WELDAVIKAttachments.RelayAnimationStates.OpenClose
                    AttachmentAnimationFromRelayAnimationState = WELDAVIKAttachments.AttachSymbolTypes.RelayOn
            End Select
            If AttachmentAnimationFromRelayAnimationState = WELDAVIKAttachments.AttachSymbolTypes.RelayAlwaysClosed OrElse _
                AttachmentAnimationFromRelayAnimationState = WELDAVIKAttachments.AttachSymbolTypes.RelayAlwaysOpen OrElse _
                AttachmentAnimationFromRelayAnimationState = WELDAVIKAttachments.AttachSymbolTypes.RelayOn Then
                If TypeOf Me.objAnimation Is WELDAVIKDoorAppendSymbol Then
                    DirectCast(Me.objAnimation, WELDAVIKDoorAppendSymbol).ControlAttachSymbolVisibility(AttachmentAnimationFromRelayAnimationState, visibleSymbol)
                End If
            End If
            ' The attachment uses the same visibility as the symbol itself.
            Return CType(IIf(visibleSymbol, VisibilityTypes.Visible, VisibilityTypes.Invisible), VisibilityTypes)

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(CInt(System.Runtime.InteropServices.Marshal.GetHRForException(ex)).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            Return VisibilityTypes.ErrorOccurs
        End Try
    End Function

    Public Function IsOpenOrCloseSymbolVisible() As Boolean
        Try
            If Me.OpenCloseState = WELDAVIKAttachments.OpenCloseStates.Open Then
                ' Any exception here, such as objAnimation not being a WELDAVIKOutputAppendSymbol,
                ' is reported and the function returns False, the default Boolean.
                Return DirectCast(Me.objAnimation, WELDAVIKOutputAppendSymbol).frnOpenSymbol.Visible
            Else
                Return Me.node.Visible
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(CInt(System.Runtime.InteropServices.Marshal.GetHRForException(ex)).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

    Public Sub SetOpenOrCloseSymbolVisibility(ByVal value As Boolean)
        Try
            ' In the Open state the separate open symbol carries the visibility and the wrapped
            ' node is left as it is. If that open symbol is missing, nothing changes.
            If Me.OpenCloseState = WELDAVIKAttachments.OpenCloseStates.Open Then
                If TypeOf Me.objAnimation Is WELDAVIKOutputAppendSymbol _
                        AndAlso Not DirectCast(Me.objAnimation, WELDAVIKOutputAppendSymbol).frnOpenSymbol Is Nothing Then

                    DirectCast(Me.objAnimation, WELDAVIKOutputAppendSymbol).frnOpenSymbol.Visible = value
                End If
            Else
                Me.node.Visible = value
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(CInt(System.Runtime.InteropServices.Marshal.GetHRForException(ex)).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Public Function GetComponentInputID() As Long
        'For relay input symbol, it's state is related to relay component ID
        'For door symbol, it's state is related to door input ID
        'For door relay output symbol, it's state is related to door input ID

        'Please note: When coloring door symbol, we need to take in consider also 
        'door condition and not only door relay
        Try
            ' Only door and input symbols have an input ID; all other symbol types get 0.
            If Not Me.SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Door AndAlso _
            Not Me.SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Input Then
                Return 0
            End If
            If Me.SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Input Then
                Return Me.ComponentID
            Else
                ' Door symbols use the door's input ID and not ComponentID.
                Return Me.DoorInputID
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(CInt(System.Runtime.InteropServices.Marshal.GetHRForException(ex)).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try

    End Function

    Public Sub AnimateSymbolByAppending(ByVal AutoSelectLastAlarm As Boolean)
        ' This starts False on every call. WriteSymbolDefinitionToLog sets it through ByRef, so
        ' the definition block is written at most once per call even when several conditions below
        ' match.
        Dim isSymbolAlreadyRepresented As Boolean
        Try
            ' Work is done only when one of these five states differs from the value stored on the
            ' last pass. The galaxy states are not compared here.
            If Me.previousOpenCloseState <> Me.OpenCloseState OrElse _
                Me.previousArmedAnimationState <> Me.ArmedAnimationState OrElse _
                Me.previousRelayAnimationState <> Me.RelayAnimationState OrElse _
                Me.previousAlarmAnimationState <> Me.AlarmAnimationState OrElse _
                Me.previousCommunicationAnimationState <> Me.CommunicationAnimationState Then
                If Not Me.objAnimation Is Nothing Then
                    ' The animation object gets the current states before AnimateByAppending
                    ' receives the current and previous pairs. Appended symbols always get the
                    ' galaxy states as NotRelavent.
                    Me.objAnimation.SetAnimationState(Me.OpenCloseState, Me.ArmedAnimationState, Me.RelayAnimationState, Me.AlarmAnimationState, _
                        Me.CommunicationAnimationState, WELDAVIKAttachments.GalaxyGroupArmAnimationStates.NotRelavent, WELDAVIKAttachments.GalaxyGroupAlarmAnimationStates.NotRelavent)
                    ' AndAlso binds tighter than OrElse, so an open/close change writes the
                    ' definition even when CmdIOXML is empty.
                    If Not isSymbolAlreadyRepresented AndAlso Not objComOper.CmdIOXML Is Nothing AndAlso objComOper.CmdIOXML <> "" _
                        OrElse Me.OpenCloseState <> Me.previousOpenCloseState Then
                        WriteSymbolDefinitionToLog(isSymbolAlreadyRepresented)
                    End If
                    If Not isSymbolAlreadyRepresented AndAlso _
                        (Not objComOper.CmdAAXML Is Nothing AndAlso objComOper.CmdAAXML <> "" OrElse _
                        Me.AlarmAnimationState = WELDAVIKAttachments.AlarmAnimationStates.Acknowledged OrElse _
                        Me.AlarmAnimationState = WELDAVIKAttachments.AlarmAnimationStates.Forced OrElse _
                        Me.AlarmAnimationState = WELDAVIKAttachments.AlarmAnimationStates.LeftOpenTooLong) Then
                        WriteSymbolDefinitionToLog(isSymbolAlreadyRepresented)
                    End If
                    If Not isSymbolAlreadyRepresented AndAlso Not objComOper.CmdActualModeXML Is Nothing AndAlso objComOper.CmdActualModeXML <> "" Then
                        WriteSymbolDefinitionToLog(isSymbolAlreadyRepresented)
                    End If
                    ' DirectCast throws if objAnimation is not a WELDAVIKAppendSymbol. The
                    ' exception jumps past the updates below, so the previous states stay as they
                    ' were and the same change is attempted again on the next call.
                    DirectCast(Me.objAnimation, WELDAVIKAppendSymbol).AnimateByAppending(Me.OpenCloseState, Me.previousOpenCloseState, _
                        Me.ArmedAnimationState, Me.previousArmedAnimationState, _
                        Me.RelayAnimationState, Me.previousRelayAnimationState, _
                        Me.AlarmAnimationState, Me.previousAlarmAnimationState, _
                        Me.CommunicationAnimationState, Me.previousCommunicationAnimationState, AutoSelectLastAlarm)
                    frmMain.objLogFile.WriteAsteriskLineToTextFile()
                End If
                ' These are stored even when objAnimation is Nothing, so such a change is consumed
                ' and not retried.
                Me.previousOpenCloseState = Me.OpenCloseState
                Me.previousArmedAnimationState = Me.ArmedAnimationState
                Me.previousRelayAnimationState = Me.RelayAnimationState
                Me.previousAlarmAnimationState = Me.AlarmAnimationState
                Me.previousCommunicationAnimationState = Me.CommunicationAnimationState
            End If
        Catch ex As Exception
            objComOper.SendErrorToAm5(CInt(System.Runtime.InteropServices.Marshal.GetHRForException(ex)).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Public Sub AnimateByLineAndFillColor(ByVal AutoSelectLastAlarm As Boolean)
        Try
            ' AndAlso binds tighter than OrElse. Non-galaxy nodes react to alarm animation changes
            ' and galaxy nodes only to group arm animation changes. A change of the galaxy group
            ' alarm animation alone triggers nothing.
            If Not Me.IsGalaxy AndAlso Me.previousAlarmAnimationState <> Me.AlarmAnimationState OrElse _
                Me.IsGalaxy AndAlso Me.previousGalaxyGroupArmAnimationState <> Me.GalaxyGroupArmAnimationState Then
                If Not Me.objAnimation Is Nothing Then
                    Me.objAnimation.SetAnimationState(Me.OpenCloseState, Me.ArmedAnimationState, Me.RelayAnimationState, Me.AlarmAnimationState, _
                        Me.CommunicationAnimationState, Me.GalaxyGroupArmAnimationState, Me.GalaxyGroupAlarmAnimationState)
                    DirectCast(Me.objAnimation, WELDAVIKLineFillColorAnimation).AnimateByLineAndFillColor(Me.AlarmAnimationState, Me.previousAlarmAnimationState, AutoSelectLastAlarm)
                End If
                ' Only the state that was compared above is stored.
                If Not Me.IsGalaxy Then
                    Me.previousAlarmAnimationState = Me.AlarmAnimationState
                Else
                    Me.previousGalaxyGroupArmAnimationState = Me.GalaxyGroupArmAnimationState
                End If
            End If
        Catch ex As Exception
            objComOper.SendErrorToAm5(CInt(System.Runtime.InteropServices.Marshal.GetHRForException(ex)).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Public Sub AnimateSymbolBySizeChanging()
        Try
            ' CLng turns a Nothing tag into 0. A non-numeric tag throws, and the error is
            ' reported.
            DirectCast(Me.objAnimation, WELDAVIKAppendSymbol).AnimateBySizeChanging(CLng(Me.node.Tag))
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(CInt(System.Runtime.InteropServices.Marshal.GetHRForException(ex)).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Public Sub AnimateSymbolByVisibleUnvisible()
        Try
            ' The tag is converted the same way as for size changing.
            DirectCast(Me.objAnimation, WELDAVIKAppendSymbol).AnimateByVisibleUnvisible(CLng(Me.node.Tag))
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(CInt(System.Runtime.InteropServices.Marshal.GetHRForException(ex)).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Public Sub SetOpenCloseTypeByName()
        Try
            If Me.node Is Nothing Then
                objComOper.SendErrorToAm5("0", "Me.node is nothing!", weldavikErrContext)
                Exit Sub
            End If
            ' _OPEN is tested first, so a name containing both suffixes counts as Open. Replace
            ' removes every occurrence, so "Door1_OPEN" gives SymbolPropertyName "Door1".
            If Me.node.Name.Contains(OPEN_SUFFIX) Then
                Me.OpenCloseType = OpenCloseTypes.Open
                Me.SymbolPropertyName = Me.node.Name.Replace(OPEN_SUFFIX, "")
            ElseIf Me.node.Name.Contains(CLOSE_SUFFIX) Then
                Me.OpenCloseType = OpenCloseTypes.Close
                Me.SymbolPropertyName = Me.node.Name.Replace(CLOSE_SUFFIX, "")
            Else
                ' SymbolPropertyName is left unset for names that carry neither suffix.
                OpenCloseType = OpenCloseTypes.NotRelevant
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(CInt(System.Runtime.InteropServices.Marshal.GetHRForException(ex)).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Public Overrides Function Clone() As Object
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5("0", "Clone method not yet implemented!", weldavikErrContext)
            Return Nothing
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(CInt(System.Runtime.InteropServices.Marshal.GetHRForException(ex)).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    Public Shared Function RemoveSyncfusionCounter(ByRef inName As String) As Boolean
        Dim returnValue As Boolean

        Try
            ' Trailing characters with codes 48 to 57, the ASCII digits, are stripped. The
            ' function returns True if at least one was removed: "Door12" becomes "Door" and
            ' returns True, while "Door" is unchanged and returns False. An all-digit name becomes
            ' empty, and an empty name is left as it is.
            Do Until inName.Length = 0 OrElse Asc(inName.Chars(inName.Length - 1)) < 48 OrElse Asc(inName.Chars(inName.Length - 1)) > 57
                returnValue = True
                inName = inName.Remove((inName.Length - 1), 1)
            Loop
            Return returnValue
        Catch ex As Exception
            objComOper.SendErrorToAm5(CInt(System.Runtime.InteropServices.Marshal.GetHRForException(ex)).ToString, _
            "Removing Syncfusion suffix error:" & ex.Message, weldavikErrContext)
        End Try
    End Function
    Private previousOpenCloseState As WELDAVIKAttachments.OpenCloseStates
    Private previousArmedAnimationState As WELDAVIKAttachments.ArmedAnimationStates
    Private previousRelayAnimationState As WELDAVIKAttachments.RelayAnimationStates
    Private previousAlarmAnimationState As WELDAVIKAttachments.AlarmAnimationStates
    Private previousCommunicationAnimationState As WELDAVIKAttachments.CommunicationAnimationStates
    Private prvShouldStopThreads As Boolean
    Private previousGalaxyGroupArmAnimationState As WELDAVIKAttachments.GalaxyGroupArmAnimationStates
    Private previousGalaxyGroupAlarmAnimationState As WELDAVIKAttachments.GalaxyGroupAlarmAnimationStates
    Private Sub WriteSymbolDefinitionToLog(ByRef IsSymbolAlreadyRepresented As Boolean)
        Dim theMessage As String
        Try
            If Not My.Forms.m_frmMain Is Nothing _
                    AndAlso Not frmMain.objLogFile Is Nothing Then
                With frmMain.objLogFile
                    .WriteAsteriskLineToTextFile()
                    ' Now.ToString follows the current culture's date format.
                    theMessage = Now.ToString & ":Testing I/O Open/Close, alarm event and constant on/off "
                    ' This is set only when the main form and the log file exist; otherwise the
                    ' caller's flag stays False and later conditions try again. It is also set for
                    ' symbol types other than Door, Input and Output, which write only the
                    ' asterisk line.
                    IsSymbolAlreadyRepresented = True
                    Select Case Me.SymbolType

                        Case WELDAVIKPositionSymbol.SymbolTypes.Door
                            .WriteLineToTextFile(theMessage & "For Door Symbol:'" & Me.Name & "'...")
                            ' Door symbols log their door input, while input and output symbols
                            ' log ComponentID.
                            .WriteLineToTextFile("ControllerID='" & Me.ControllerID.ToString & "'")
                            .WriteLineToTextFile("Input ID='" & Me.DoorInputID.ToString & "'")
                            .WriteLineToTextFile("Input Sequence Num='" & Me.DoorInputSeqNum & "'")
                        Case WELDAVIKPositionSymbol.SymbolTypes.Input
                            .WriteLineToTextFile(theMessage & "For Input Symbol:'" & Me.Name & "'")
                            .WriteLineToTextFile("ControllerID='" & Me.ControllerID.ToString & "'")
                            .WriteLineToTextFile("Input ID='" & Me.ComponentID.ToString & "'")
                            .WriteLineToTextFile("Input Sequence Num='" & Me.ComponentSequenceNum & "'")
                        Case WELDAVIKPositionSymbol.SymbolTypes.Output
                            .WriteLineToTextFile(theMessage & "For OutputSymbol:'" & Me.Name & "'")
                            .WriteLineToTextFile("ControllerID='" & Me.ControllerID.ToString & "'")
                            .WriteLineToTextFile("OutputID='" & Me.ComponentID.ToString & "'")
                            .WriteLineToTextFile("Output Sequence Num='" & Me.ComponentSequenceNum & "'")
                    End Select
                End With
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(CInt(System.Runtime.InteropServices.Marshal.GetHRForException(ex)).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub
End Class
