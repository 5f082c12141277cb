' Loads the attachment, door, input and output palettes into a Syncfusion palette group bar and
' resolves diagram nodes from them. It also translates between attachment symbol types, their name
' prefixes and the position IDs embedded in attachment node names. The constructor loads the
' palettes before caching attachment nodes, because the cache reads from the attachment palette.
' Attachment node names are a type prefix followed by a numeric position tag, so
' GetAttachTypeByName and GetPositionIDAndNameFromAttachName work as a pair: one finds the prefix,
' and the other strips it and looks the tag up in the database. Failures are reported through
' objComOper.SendErrorToAm5 with a context string built from the shared error-context fields, and
' the methods hand back Nothing, zero or False.
Option Explicit On
Option Strict On

Public Class DDSAttachments
    Public Enum PositionTypes
        Center = 1
        MiddleRight
    End Enum
    ''' <summary>
    ''' Codes start at 1, with Close = 2 and NotRelavent = 3, while -1 marks an error and 9 a state
    ''' not yet received; ConvertOpenCloseStateToRelayAnimationState maps only Open to RelayOn.
    ''' </summary>
    Public Enum OpenCloseStates
        ioErrorValue = -1
        Open = 1
        Close
        NotRelavent
        NotYetKnown = 9
    End Enum
    Public Enum ArmedAnimationStates
        Armed = 1
        NotArmed
        NotRelavent
        NotYetKnown = 9
    End Enum
    ''' <summary>
    ''' Implicit numbering gives RelayOn 1, RelayOff 2, RelayAlwaysOpen 3, RelayAlwaysClosed 4 and
    ''' NotRelavent 5; the aliases on the last line add no new values, so OpenClose equals RelayOn
    ''' (1).
    ''' </summary>
    Public Enum RelayAnimationStates
        RelayOn = 1
        RelayOff
        RelayAlwaysOpen
        RelayAlwaysClosed
        NotRelavent
        NotYetKnown = 9
        OpenClose = RelayOn : AlwaysOpen = RelayAlwaysOpen : AlwaysClosed = RelayAlwaysClosed
    End Enum
    ''' <summary>
    ''' Error is an alias of CommError (-1); OK, NotActive and NotRelavent take 1, 2 and 3.
    ''' </summary>
    Public Enum CommunicationAnimationStates
        CommError = -1
        OK = 1
        NotActive
        NotRelavent
        [Error] = CommError
    End Enum
    Public Enum AlarmAnimationStates
        aaErrorValue = -1
        Forced = 1
        LeftOpenTooLong
        Acknowledged
        Confirmed
        NotRelavent
        NotYetKnown = 9
        ''' <summary>
        ''' Aliases reuse the four real codes: CantAcknowledge and LeftOpenForced are 1,
        ''' CanAcknowledge and LeftOpen are 2, DontConflict is 3 and Normal is 4, so a Select Case
        ''' on these values cannot tell an alias from its target.
        ''' </summary>
        CantAcknowledge = Forced : CanAcknowledge = LeftOpenTooLong : DontConflict = Acknowledged : Normal = Confirmed
        LeftOpen = LeftOpenTooLong : LeftOpenForced = Forced
    End Enum
    ''' <summary>
    ''' Unlike the door enums this one starts at 0, so ArmUnset is 0, ArmSet 1 and ArmPartSet 2; the
    ''' All and Part aliases repeat these values.
    ''' </summary>
    Public Enum GalaxyArmStates
        ArmUnset = 0
        ArmSet
        ArmPartSet
        NotYetKnown = 9
        AllUnset = ArmUnset : AllSet = ArmSet : PartSet = ArmPartSet
    End Enum

    Public Enum GalaxyGroupArmAnimationStates
        NotAnimate = 0
        Animate = 1
        ''' <summary>
        ''' Derived from the arm states, so NotRelavent is 9 - 1 = 8 and stays just below the shared
        ''' NotYetKnown code.
        ''' </summary>
        NotRelavent = GalaxyArmStates.NotYetKnown - 1
        NotYetKnown = GalaxyArmStates.NotYetKnown
    End Enum
    Public Enum GalaxyAlarmStates
        Normal = 0
        Alarm
        ResetRequest
        ReadyToSet 'blink
        TimeLocked
        NotYetKnown = 9
    End Enum
    ''' <summary>
    ''' Normal through TimeLocked repeat the 0 to 4 of GalaxyAlarmStates, so a Galaxy alarm state
    ''' converts by value; NoAnimate (-1) lies outside that range.
    ''' </summary>
    Public Enum GalaxyGroupAlarmAnimationStates
        NoAnimate = -1
        Normal = 0
        Alarm
        ResetRequest
        ReadyToSet 'blink
        TimeLocked
        ''' <summary>
        ''' Works out to 9 - 1 = 8, the same as NotRelavent in the arm animation enum.
        ''' </summary>
        NotRelavent = GalaxyAlarmStates.NotYetKnown - 1
        NotYetKnown = GalaxyAlarmStates.NotYetKnown
    End Enum
    Public Enum GalaxyActionTypes
        DoUnset = 0
        DoSet
        DoPartSet
        DoSystemReset
        DoAbortSet
        DoForceSet 'Issue a Force Set command
        NotYetKnown = 9
    End Enum
    Public Enum RelayConstantOnOffStates
        Normal = RelayAnimationStates.RelayOn
        ''' <summary>
        ''' RelayAlwaysOpen is NotRelavent (5) + 1 = 6 and RelayAlwaysClosed is 5 + 2 = 7, so these
        ''' codes do not collide with the RelayAlwaysOpen (3) and RelayAlwaysClosed (4) of
        ''' RelayAnimationStates; Normal and Off are both 1.
        ''' </summary>
        RelayAlwaysOpen = RelayAnimationStates.NotRelavent + 1
        RelayAlwaysClosed = RelayAnimationStates.NotRelavent + 2
        Off = Normal : OnAlwaysOpen = RelayAlwaysOpen : OnAlwaysClosed = RelayAlwaysClosed
    End Enum
    ''' <summary>
    ''' NotAttachment is 0, the default value of the type, and is what GetAttachTypeByName yields
    ''' for an unrecognised name or after an exception; the other members run from 1 to 9 in
    ''' declaration order.
    ''' </summary>
    Public Enum AttachSymbolTypes
        NotAttachment = 0
        Armed
        RelayOn
        RelayAlwaysClosed
        RelayAlwaysOpen
        Forced
        LeftOpenTooLong
        Acknowledged
        CommError
        NotActive
    End Enum
    ''' <summary>
    ''' Each string equals the name of its AttachSymbolTypes member and serves both as the prefix of
    ''' attachment node names and as the symbol name looked up in the attachment palette; none of
    ''' them is a prefix of another.
    ''' </summary>
    Public Const ARMED As String = "Armed"
    Public Const ACKNOWLEDGED As String = "Acknowledged"
    Public Const RELAY_ON As String = "RelayOn"
    Public Const RELAY_ALWAYS_CLOSED As String = "RelayAlwaysClosed"
    Public Const RELAY_ALWAYS_OPEN As String = "RelayAlwaysOpen"
    Public Const FORCED As String = "Forced"
    Public Const LEFT_OPEN_TOO_LONG As String = "LeftOpenTooLong"
    Public Const COMMUNICATION_ERROR As String = "CommError"
    Public Const NOT_ACTIVE As String = "NotActive"
    ''' <summary>
    ''' Holds messageDDSErrContext plus the name of the method that is reporting; each method
    ''' overwrites it, so it only describes the report that follows it.
    ''' </summary>
    Private ddsErrContext As String
    Private messageDDSErrContext As String

    Private objComOper As DDSComOper 'its generated in frmMain
    'Attachment types
    Private objAttachmentPalette As DDSPalette

    ''' <summary>
    ''' Only GetSymbolByName reads these, for the Doors, Inputs and Outputs symbol types.
    ''' </summary>
    Private objDoorPalette As DDSPalette, objInputPalette As DDSPalette, objOutputPalette As DDSPalette

    ''' <summary>
    ''' Filled by PrepareAttachSymbols straight from the attachment palette; CommError and NotActive
    ''' get no cached node.
    ''' </summary>
    Private prvArmedAttachSymbol As Syncfusion.Windows.Forms.Diagram.Node
    Private prvRelayOnAdaptedAttach As Syncfusion.Windows.Forms.Diagram.Node
    Private prvRelayAlwaysOpenAdaptedAttach As Syncfusion.Windows.Forms.Diagram.Node
    Private prvRelayAlwaysClosedAdaptedAttach As Syncfusion.Windows.Forms.Diagram.Node
    Private prvForcedAttachSymbol As Syncfusion.Windows.Forms.Diagram.Node
    Private prvLeftTooLongAttachSymbol As Syncfusion.Windows.Forms.Diagram.Node
    Private prvAcknowledgedAttachSymbol As Syncfusion.Windows.Forms.Diagram.Node

    ''' <summary>
    ''' Construction does not pass errors to the caller: a failed setup step makes the constructor
    ''' exit early, leaving palettes or cached nodes Nothing, and a later GetSymbolByName on such a
    ''' palette reports an error and returns Nothing.
    ''' </summary>
    Public Sub New(ByRef outPaletteGroupBar1 As Syncfusion.Windows.Forms.Diagram.Controls.PaletteGroupBar)
        Try
            ' The prefix combines the assembly name, its version and the type name from ToString;
            ' each catch block appends its own method name to it.
            Me.messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & CStr(My.Application.Info.Version.ToString) & "_" & Me.ToString & "_"
            ' Must be assigned before the load steps, because LoadPaletteByName reports errors and
            ' builds DDSPublicConstants through objComOper.
            objComOper = frmMain.objComOper
            'LoadAttachmentsPalette
            If LoadOpenCloseAndAttachmentsPalettes(outPaletteGroupBar1) = False Then Exit Sub
            'InitializeSymbols
            If PrepareAttachSymbols() = False Then Exit Sub
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            ' The null check is needed because an exception on the previous lines can occur before
            ' objComOper has been assigned.
            If Not objComOper Is Nothing Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
    'Bug fix: Camera Inverse Time Fault
    Public Sub GetPositionIDAndNameFromAttachName(ByVal AttachNode As Syncfusion.Windows.Forms.Diagram.Node, _
            ByRef PositionID As Long, ByRef ddsNodeName As String)
        Dim ddsDT As System.Data.DataTable, ddsDB As DDSDB
        Try
            ' Both outputs are reset first so that every early exit leaves PositionID 0 and
            ' ddsNodeName Nothing; a failed CLng also leaves PositionID at 0, because the
            ' exception fires before the assignment.
            PositionID = 0
            ddsNodeName = Nothing
            If AttachNode Is Nothing Then Exit Sub
            Dim AttachSymbolType As DDSAttachments.AttachSymbolTypes
            Dim AttachNodeName As String
            ' A null node name makes StartsWith throw inside GetAttachTypeByName, which then
            ' returns NotAttachment, so this method leaves at Case Else.
            AttachSymbolType = GetAttachTypeByName(AttachNode.Name)

            AttachNodeName = AttachNode.Name
            ' Each case strips the matched prefix and parses the rest, for example Forced12
            ' becomes 12; Replace removes every occurrence of the prefix, not only the leading
            ' one, and a non-numeric remainder makes CLng throw into the catch.
            Select Case AttachSymbolType
                Case DDSAttachments.AttachSymbolTypes.Acknowledged
                    PositionID = CLng(AttachNodeName.Replace(DDSAttachments.ACKNOWLEDGED, ""))
                Case DDSAttachments.AttachSymbolTypes.Armed
                    PositionID = CLng(AttachNodeName.Replace(DDSAttachments.ARMED, ""))
                Case DDSAttachments.AttachSymbolTypes.CommError
                    PositionID = CLng(AttachNodeName.Replace(DDSAttachments.COMMUNICATION_ERROR, ""))
                Case DDSAttachments.AttachSymbolTypes.Forced
                    PositionID = CLng(AttachNodeName.Replace(DDSAttachments.FORCED, ""))
                Case DDSAttachments.AttachSymbolTypes.LeftOpenTooLong
                    PositionID = CLng(AttachNodeName.Replace(DDSAttachments.LEFT_OPEN_TOO_LONG, ""))
                Case DDSAttachments.AttachSymbolTypes.NotActive
                    PositionID = CLng(AttachNodeName.Replace(DDSAttachments.NOT_ACTIVE, ""))
                Case DDSAttachments.AttachSymbolTypes.RelayAlwaysClosed
                    PositionID = CLng(AttachNodeName.Replace(DDSAttachments.RELAY_ALWAYS_CLOSED, ""))
                Case DDSAttachments.AttachSymbolTypes.RelayAlwaysOpen
                    PositionID = CLng(AttachNodeName.Replace(DDSAttachments.RELAY_ALWAYS_OPEN, ""))
                Case DDSAttachments.AttachSymbolTypes.RelayOn
                    PositionID = CLng(AttachNodeName.Replace(DDSAttachments.RELAY_ON, ""))
                Case Else
                    Exit Sub
            End Select
            ' Only a positive tag is looked up; the name comes from the first row returned, and an
            ' empty table leaves ddsNodeName Nothing.
            If PositionID > 0 Then
                ddsDB = New DDSDB
                ddsDT = ddsDB.GetByKey("SYMBOL_POSITION_PROPERTY", "Symbol_Position_Tag_ID", _
                    "Long", PositionID.ToString, 1, False, Nothing, True)
                If DDSDB.IsDataTableEmpty(ddsDT) Then Exit Sub
                ddsNodeName = ddsDT.Rows(0).Item("Symbol_Positioned_Name").ToString
            End If
            AttachNodeName = Nothing
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
    ' Convert the open or closed state (1, 2) to relay on or off state
    Public Function ConvertOpenCloseStateToRelayAnimationState(ByVal OpenCloseState As DDSAttachments.OpenCloseStates) _
            As DDSAttachments.RelayAnimationStates
        Dim RelayAnimState As DDSAttachments.RelayAnimationStates
        Try
            'AM5 & DDS version 15.17.85.8 For DI with state 1 or 2
            'if state=1=OPEN => relay is set =>RelayOn (1=OPEN if State 1 => RelayOn
            'if state=2=CLOSE => relay is Reset => RelayOff (2=CLOSE if State 2 => RelayOff
            Select Case OpenCloseState 'Relay ON/OFF
                Case DDSAttachments.OpenCloseStates.Open 'relay is ON => it appears with normal connection like initial state
                    RelayAnimState = RelayAnimationStates.RelayOn
                ' Close (2), ioErrorValue, NotRelavent and NotYetKnown all map to RelayOff (2),
                ' while Open (1) maps to RelayOn (1), so the numeric code is unchanged for both
                ' real states.
                Case Else 'dump State - bad input
                    RelayAnimState = RelayAnimationStates.RelayOff
            End Select
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
        Return RelayAnimState
    End Function
    'AttachSymbolType(1)=>Armed; => C!ArmedAttach Symbols
    Public Function ConvertAttachSymbolTypeToAttachName(ByVal AttachSymbolType As DDSAttachments.AttachSymbolTypes) As String
        Try
            ' The context is set before the Select so that the report from Case Else also carries
            ' this method's name.
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            Select Case AttachSymbolType
                Case DDSAttachments.AttachSymbolTypes.Acknowledged
                    Return DDSAttachments.ACKNOWLEDGED
                Case DDSAttachments.AttachSymbolTypes.Armed
                    Return DDSAttachments.ARMED
                Case DDSAttachments.AttachSymbolTypes.Forced
                    Return DDSAttachments.FORCED
                Case DDSAttachments.AttachSymbolTypes.LeftOpenTooLong
                    Return DDSAttachments.LEFT_OPEN_TOO_LONG
                Case DDSAttachments.AttachSymbolTypes.RelayAlwaysClosed
                    Return DDSAttachments.RELAY_ALWAYS_CLOSED
                Case DDSAttachments.AttachSymbolTypes.RelayAlwaysOpen
                    Return DDSAttachments.RELAY_ALWAYS_OPEN
                Case DDSAttachments.AttachSymbolTypes.RelayOn
                    Return DDSAttachments.RELAY_ON
                Case DDSAttachments.AttachSymbolTypes.CommError
                    Return DDSAttachments.COMMUNICATION_ERROR
                Case DDSAttachments.AttachSymbolTypes.NotActive
                    Return DDSAttachments.NOT_ACTIVE
                ' NotAttachment (0) and any undefined value land here and produce Nothing.
                Case Else
                    objComOper.SendErrorToAm5("0", "Wrong attach symbol type!", ddsErrContext)
                    Return Nothing
            End Select
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error: " & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function
    'In Attachments.edp just UnitID and door name
    Public Function GetAttachSymbol(ByVal AttachSymbolType As DDSAttachments.AttachSymbolTypes) _
            As Syncfusion.Windows.Forms.Diagram.Node
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            ' Each call resolves the type's prefix name in the attachment palette instead of
            ' reading the cached nodes, so the result reflects the palette's current contents, or
            ' Nothing if the lookup fails.
            Select Case AttachSymbolType
                Case DDSAttachments.AttachSymbolTypes.Acknowledged
                    Return GetSymbolByName(DDSPositionSymbol.SymbolTypes.Attachments, DDSAttachments.ACKNOWLEDGED)
                Case DDSAttachments.AttachSymbolTypes.Armed
                    Return GetSymbolByName(DDSPositionSymbol.SymbolTypes.Attachments, DDSAttachments.ARMED)
                Case DDSAttachments.AttachSymbolTypes.Forced
                    Return GetSymbolByName(DDSPositionSymbol.SymbolTypes.Attachments, DDSAttachments.FORCED)
                Case DDSAttachments.AttachSymbolTypes.LeftOpenTooLong
                    Return GetSymbolByName(DDSPositionSymbol.SymbolTypes.Attachments, DDSAttachments.LEFT_OPEN_TOO_LONG)
                Case DDSAttachments.AttachSymbolTypes.RelayAlwaysClosed
                    Return GetSymbolByName(DDSPositionSymbol.SymbolTypes.Attachments, DDSAttachments.RELAY_ALWAYS_CLOSED)
                Case DDSAttachments.AttachSymbolTypes.RelayAlwaysOpen
                    Return GetSymbolByName(DDSPositionSymbol.SymbolTypes.Attachments, DDSAttachments.RELAY_ALWAYS_OPEN)
                Case DDSAttachments.AttachSymbolTypes.RelayOn
                    Return GetSymbolByName(DDSPositionSymbol.SymbolTypes.Attachments, DDSAttachments.RELAY_ON)
                Case DDSAttachments.AttachSymbolTypes.CommError
                    Return GetSymbolByName(DDSPositionSymbol.SymbolTypes.Attachments, DDSAttachments.COMMUNICATION_ERROR)
                Case DDSAttachments.AttachSymbolTypes.NotActive
                    Return GetSymbolByName(DDSPositionSymbol.SymbolTypes.Attachments, DDSAttachments.NOT_ACTIVE)
                Case Else
                    objComOper.SendErrorToAm5("0", "Wrong attach symbol type!", ddsErrContext)
                    Return Nothing
            End Select
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error: " & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Picks the palette for the symbol type and asks it for the named node. Types other than the
    ''' four listed are reported and give Nothing, and a palette left Nothing by a failed load makes
    ''' the call throw into the catch, which also returns Nothing.
    ''' </summary>
    Public Function GetSymbolByName(ByVal SymbolType As DDSPositionSymbol.SymbolTypes, ByVal AttachSymbolNmae As String) As Syncfusion.Windows.Forms.Diagram.Node
        Try
            Dim inPalette As DDSPalette
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            Select Case SymbolType
                Case DDSPositionSymbol.SymbolTypes.Attachments
                    inPalette = objAttachmentPalette
                Case DDSPositionSymbol.SymbolTypes.Doors
                    inPalette = objDoorPalette
                Case DDSPositionSymbol.SymbolTypes.Inputs
                    inPalette = objInputPalette
                Case DDSPositionSymbol.SymbolTypes.Outputs
                    inPalette = objOutputPalette
                Case Else
                    objComOper.SendErrorToAm5("0", "Symbol type = " & SymbolType & " not supported!", ddsErrContext)
                    Return Nothing
            End Select
            GetSymbolByName = inPalette.GetSymbolByName(AttachSymbolNmae)
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error: " & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    'There is no Invalid Attach Type
    Private Function GetAttachTypeByName(ByVal AttachNodeName As String) As DDSAttachments.AttachSymbolTypes
        Dim AttachName As String
        Try
            AttachName = AttachNodeName
            ' The tests are case-sensitive prefix matches in a fixed order; because no prefix
            ' constant begins another, the order does not change the result, and a name matching
            ' none of them falls through to NotAttachment.
            If AttachName.StartsWith(DDSAttachments.ACKNOWLEDGED) Then
                Return DDSAttachments.AttachSymbolTypes.Acknowledged
            ElseIf AttachName.StartsWith(DDSAttachments.LEFT_OPEN_TOO_LONG) Then
                Return DDSAttachments.AttachSymbolTypes.LeftOpenTooLong
            ElseIf AttachName.StartsWith(DDSAttachments.FORCED) Then
                Return DDSAttachments.AttachSymbolTypes.Forced
            ElseIf AttachName.StartsWith(DDSAttachments.ARMED) Then
                Return DDSAttachments.AttachSymbolTypes.Armed
            ElseIf AttachName.StartsWith(DDSAttachments.RELAY_ALWAYS_CLOSED) Then
                Return DDSAttachments.AttachSymbolTypes.RelayAlwaysClosed
            ElseIf AttachName.StartsWith(DDSAttachments.RELAY_ALWAYS_OPEN) Then
                Return DDSAttachments.AttachSymbolTypes.RelayAlwaysOpen
            ElseIf AttachName.StartsWith(DDSAttachments.RELAY_ON) Then
                Return DDSAttachments.AttachSymbolTypes.RelayOn
            ElseIf AttachName.StartsWith(DDSAttachments.COMMUNICATION_ERROR) Then
                Return DDSAttachments.AttachSymbolTypes.CommError
            ElseIf AttachName.StartsWith(DDSAttachments.NOT_ACTIVE) Then
                Return DDSAttachments.AttachSymbolTypes.NotActive
            End If
            AttachName = Nothing
            Return DDSAttachments.AttachSymbolTypes.NotAttachment
        Catch ex As Exception
            ' After a caught exception the function runs off its end and returns NotAttachment
            ' (0), the default of the enum.
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' All four loads run even if an earlier one fails, and the result is False if any palette is
    ''' missing; this method reports nothing itself beyond what LoadPaletteByName has already sent.
    ''' </summary>
    Private Function LoadOpenCloseAndAttachmentsPalettes(ByRef outPaletteGroupBar1 As Syncfusion.Windows.Forms.Diagram.Controls.PaletteGroupBar) As Boolean
        'must be called before PrepareSymbols
        objAttachmentPalette = LoadPaletteByName("Attachments.edp", outPaletteGroupBar1)
        objDoorPalette = LoadPaletteByName("Doors.edp", outPaletteGroupBar1)
        objInputPalette = LoadPaletteByName("Inputs.edp", outPaletteGroupBar1)
        objOutputPalette = LoadPaletteByName("Outputs.edp", outPaletteGroupBar1)
        If objAttachmentPalette Is Nothing OrElse objDoorPalette Is Nothing OrElse objInputPalette Is Nothing OrElse objOutputPalette Is Nothing Then
            Return False 'Inputs.edp must be in Symbols folder 
        End If
        Return True
    End Function

    'bug fixed old name: OpenIOPalette
    Private Function LoadPaletteByName(ByVal PaletteName As String, ByRef outPaletteGroupBar1 As Syncfusion.Windows.Forms.Diagram.Controls.PaletteGroupBar) As DDSPalette
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            Dim PaletteErr As String = "LoadPaletteByName Fatal Error: Cannot load Palette = "
            ' DDSPublicConstants supplies the palette folder, and the file name is appended to it
            ' without any separator being added.
            Dim ddsPC As New DDSPublicConstants(objComOper)

            outPaletteGroupBar1.LoadPalette(ddsPC.PaletteFolderPath & PaletteName)
            ' The palette just loaded is taken to be the last one in the bar, at index
            ' PaletteCount - 1; if the bar held one palette and the load adds one, the count is 2
            ' and index 1 is wrapped. The test fails only when the bar is empty.
            If outPaletteGroupBar1.PaletteCount - 1 >= 0 Then
                LoadPaletteByName = New DDSPalette(outPaletteGroupBar1.GetPalette(outPaletteGroupBar1.PaletteCount - 1))
            Else
                objComOper.SendErrorToAm5("0", "Cannot load Palette = " & PaletteName, ddsErrContext)
                Return Nothing
            End If

        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:Cannot load Palette = " & PaletteName & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' InitializeSymbols
    ''' </summary>
    ''' <remarks></remarks>
    Private Function PrepareAttachSymbols() As Boolean
        Try
            ' Requires objAttachmentPalette to be loaded; if it is Nothing, the first lookup
            ' throws and the method returns False.
            prvArmedAttachSymbol = objAttachmentPalette.GetSymbolByName(DDSAttachments.ARMED)
            prvRelayOnAdaptedAttach = objAttachmentPalette.GetSymbolByName(DDSAttachments.RELAY_ON)
            prvRelayAlwaysClosedAdaptedAttach = objAttachmentPalette.GetSymbolByName(DDSAttachments.RELAY_ALWAYS_CLOSED)
            prvRelayAlwaysOpenAdaptedAttach = objAttachmentPalette.GetSymbolByName(DDSAttachments.RELAY_ALWAYS_OPEN)
            prvForcedAttachSymbol = objAttachmentPalette.GetSymbolByName(DDSAttachments.FORCED)
            prvLeftTooLongAttachSymbol = objAttachmentPalette.GetSymbolByName(DDSAttachments.LEFT_OPEN_TOO_LONG)
            prvAcknowledgedAttachSymbol = objAttachmentPalette.GetSymbolByName(DDSAttachments.ACKNOWLEDGED)
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
    End Function
End Class
