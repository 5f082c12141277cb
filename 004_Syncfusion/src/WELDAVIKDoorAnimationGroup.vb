' Loads a palette's door animation groups from the database into a TreeViewAdv, with one top node
' per group and physical, armed, relay and alarm headers whose option nodes are the selectable
' states. As it loads, it keeps state nodes in twelve fields chosen by a running count of State
' columns. The constructor assigns the palette, translation and tree first and then loads. For an
' animatable palette it next reads the optioned group into Tag and applies defaults, and both of
' those steps need the node fields that loading fills. The OpenClose, Armed, Relay and Alarm
' properties turn enum values into optioned nodes and back, and ValidateOptions fills in a choice
' for any category left empty. Failures are caught and reported through objComOper.SendErrorToAm5,
' with a context built from a type prefix and the method name.
Imports System.Data.OleDb
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

Public Class WELDAVIKDoorAnimationGroup
    ''' <summary>
    ''' Categories for state nodes, produced by ConvertAnimationStateIDToEnum from the category ID
    ''' returned with each state name (1 Physical, 2 Armed, 3 Relay, 4 Alarm). Each group's loop
    ''' starts from NoState, so the first known category opens a header. NoState is also what the
    ''' converter yields for an unknown ID.
    ''' </summary>
    Public Enum AnimationStates
        NoState
        [PhysicalState]
        [ArmedState]
        [RelayState]
        [AlarmState]
    End Enum
    ''' <summary>
    ''' Prefix made in the constructor from the assembly name, the version and this object's
    ''' ToString; each catch appends the failing method's name to it to build weldavikErrContext.
    ''' </summary>
    Friend messageWELDAVIKErrContext As String
    ''' <summary>
    ''' Context sent with the next error report; whichever method set it last wins, so
    ''' LoadPaletteAnimationGroups, GetStateNameMemory and SetOpenCloseDefaultStates set it up front
    ''' and their catches reuse it.
    ''' </summary>
    Friend weldavikErrContext As String
    Friend ddsErrContext, messageDDSErrContext As String
    ''' <summary>
    ''' Error sink copied from frmMain in the constructor; every catch in this class reports through
    ''' it.
    ''' </summary>
    Friend objComOper As WELDAVIKComOper
    ''' <summary>
    ''' Passed to SetOpenCloseDefaultStates, so True opts the Open node and False opts the Close
    ''' node when defaults are applied.
    ''' </summary>
    Friend isSymbolOpen As Boolean
    Friend objTranslation As WELDAVIKTranslation
    Friend prvName As String
    Friend ObjPalette As WELDAVIKPalette
    Friend prvOptionedTreeNode As TreeNodeAdv = Nothing
    Friend prvOptionedAnimationGroupID As Long
    ''' <summary>
    ''' Backing field of trvaAnimations; the constructor assigns it directly, which skips the Tag
    ''' lookup that the property setter performs.
    ''' </summary>
    Friend prvTrvaAnimations As TreeViewAdv
    ''' <summary>
    ''' The twelve state nodes from here on are assigned only by SetNode during loading and stay
    ''' Nothing for a non-system palette or a state that was not loaded. The Set*DefaultStates
    ''' methods test for Nothing first, while the state properties and validators use the nodes
    ''' directly and end in their catch.
    ''' </summary>
    Public CloseNode As TreeNodeAdv
    Public OpenNode As TreeNodeAdv
    Public ArmedNode As TreeNodeAdv
    Public NotArmedNode As TreeNodeAdv
    Public RelayOnNode As TreeNodeAdv
    Public RelayOffNode As TreeNodeAdv
    Public RelayAlwaysOpenNode As TreeNodeAdv
    Public RelayAlwaysClosedNode As TreeNodeAdv
    Public AlarmForcedNode As TreeNodeAdv
    Public AlarmLeftOpenTooLongNode As TreeNodeAdv
    Public AlarmAcknowledgedNode As TreeNodeAdv
    Public AlarmConfirmedNode As TreeNodeAdv
    ''' <summary>
    ''' Set to the matched group node's text by SetOptionSelectedByGroupID; every group node carries
    ''' the same AnimationPaletteName text.
    ''' </summary>
    Public Name As String 'symbol animation group name
    ''' <summary>
    ''' Set True by the constructor for animatable palettes and on every exit of
    ''' LoadPaletteAnimationGroups, and set False when SetOptionSelectedByGroupID finds a matching
    ''' group.
    ''' </summary>
    Public IsOptionedAnimationForPalette As Boolean
    ''' <summary>
    ''' Translated captions of the loaded states in load order, across all groups;
    ''' GetStateNameMemory reads entry N-1 for ID N. Loading clears the tree but not this list, so a
    ''' second load appends after the first.
    ''' </summary>
    Public arrListAnimationStates As ArrayList = New ArrayList
    ''' <summary>
    ''' Set True when SetTagBySelectedGruoupID or SetOptionSelectedByGroupID takes a group from the
    ''' tree; nothing in this class sets it back to False.
    ''' </summary>
    Public IsAGroupOptioned As Boolean = False
    ''' <summary>
    ''' The ID column value of the optioned group node, copied from that node's Tag with CLng; it
    ''' keeps its last value when no group is optioned.
    ''' </summary>
    Public Tag As Long 'symbol animation group ID
    Public PaletteOptionedAnimationGroupID As Long

    ''' <summary>
    ''' LoadPaletteAnimationGroups needs ObjPalette, objComOper, objTranslation and the tree, so
    ''' those fields are assigned before it runs. The Tag lookup and the defaults run after it
    ''' because they read the nodes that loading creates. The catch tests objComOper for Nothing
    ''' because a failure can happen before it is assigned.
    ''' </summary>
    Public Sub New(ByVal trvaAnimations As TreeViewAdv, ByVal inObjPalette As WELDAVIKPalette, ByVal inObjTranslation As WELDAVIKTranslation, ByVal inIsSymbolOpen As Boolean, ByVal inObjTrans As DotNetTools.Translation)
        Try

            isSymbolOpen = inIsSymbolOpen
            ' ToString is this object's own, so the prefix carries the type name unless a derived
            ' class overrides it.
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName + "_Version_" + My.Application.Info.Version.ToString() + "_" + ToString() + "_"
            objComOper = frmMain.objComOper
            objTranslation = inObjTranslation
            ObjPalette = inObjPalette
            prvTrvaAnimations = trvaAnimations
            LoadPaletteAnimationGroups(inObjTrans)
            ' Only animatable palettes get their optioned group read into Tag and the default
            ' states applied; other palettes keep whatever the load left.
            If inObjPalette.IsAnimatablePalette Then
                Call SetTagBySelectedGruoupID()
                IsOptionedAnimationForPalette = True
                Call SetDefaultStates()
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            If objComOper IsNot Nothing Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Every group node gets this one label, so groups are told apart only by their Tag, which
    ''' holds the ID column. On failure, Nothing is returned and becomes the node's text.
    ''' </summary>
    Friend Overridable Function AnimationPaletteName() As String
        Try
            AnimationPaletteName = objTranslation.DOORS_ANIMATION
        Catch ex As Exception
            If (objComOper IsNot Nothing) Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
            End If
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The optioned relay node's state; with none optioned, RelayOff is returned, the same value ValidateOptions
    ''' selects when nothing is chosen. A failure returns the enum's default value.
    ''' </summary>
    Public Overridable Property RelayState() As WELDAVIKDoorAppendSymbol.RelayAnimationStates
        Get
            Try
                ' The nodes are checked in this order, so when more than one relay node is
                ' optioned the earliest wins: RelayOn, then RelayOff, AlwaysOpen and AlwaysClosed.
                If RelayOnNode.Optioned Then
                    Return WELDAVIKDoorAppendSymbol.RelayAnimationStates.RelayOn
                End If
                If RelayOffNode.Optioned Then
                    Return WELDAVIKDoorAppendSymbol.RelayAnimationStates.RelayOff
                End If
                If RelayAlwaysOpenNode.Optioned Then Return WELDAVIKDoorAppendSymbol.RelayAnimationStates.AlwaysOpen
                If RelayAlwaysClosedNode.Optioned Then Return WELDAVIKDoorAppendSymbol.RelayAnimationStates.AlwaysClosed
                Return WELDAVIKDoorAppendSymbol.RelayAnimationStates.RelayOff
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
            End Try
        End Get
        Set(ByVal value As WELDAVIKDoorAppendSymbol.RelayAnimationStates)
            Try
                ' Each case opts one node and clears the other three, so at most one relay option
                ' stays set; a value outside the four cases changes nothing.
                Select Case value
                    Case WELDAVIKDoorAppendSymbol.RelayAnimationStates.RelayOn
                        RelayOnNode.Optioned = True
                        RelayOffNode.Optioned = False
                        RelayAlwaysOpenNode.Optioned = False
                        RelayAlwaysClosedNode.Optioned = False
                    Case WELDAVIKDoorAppendSymbol.RelayAnimationStates.RelayOff
                        RelayOffNode.Optioned = True
                        RelayOnNode.Optioned = False
                        RelayAlwaysOpenNode.Optioned = False
                        RelayAlwaysClosedNode.Optioned = False
                    Case WELDAVIKDoorAppendSymbol.RelayAnimationStates.AlwaysOpen
                        RelayAlwaysOpenNode.Optioned = True
                        RelayOffNode.Optioned = False
                        RelayOnNode.Optioned = False
                        RelayAlwaysClosedNode.Optioned = False
                    Case WELDAVIKDoorAppendSymbol.RelayAnimationStates.AlwaysClosed
                        RelayAlwaysClosedNode.Optioned = True
                        RelayOffNode.Optioned = False
                        RelayOnNode.Optioned = False
                        RelayAlwaysOpenNode.Optioned = False
                End Select
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The getter reads the first optioned alarm node in the order Forced, LeftOpenTooLong,
    ''' Acknowledged, Confirmed. With none optioned it falls back to Confirmed, the same choice
    ''' ValidateOptions and SetAlarmDefaultStates make. If a node is Nothing, the catch reports the
    ''' error and the enum's default value is returned. The setter opts one node and clears the
    ''' other three; a value outside the four cases changes nothing.
    ''' </summary>
    Public Overridable Property AlarmState() As WELDAVIKDoorAppendSymbol.AlarmAnimationStates
        Get
            Try
                If AlarmForcedNode.Optioned Then
                    Return WELDAVIKDoorAppendSymbol.AlarmAnimationStates.Forced
                End If
                If AlarmLeftOpenTooLongNode.Optioned Then
                    Return WELDAVIKDoorAppendSymbol.AlarmAnimationStates.LeftOpenTooLong
                End If
                If AlarmAcknowledgedNode.Optioned Then
                    Return WELDAVIKDoorAppendSymbol.AlarmAnimationStates.Acknowledged
                End If
                If AlarmConfirmedNode.Optioned Then
                    Return WELDAVIKDoorAppendSymbol.AlarmAnimationStates.Confirmed
                End If
                Return WELDAVIKDoorAppendSymbol.AlarmAnimationStates.Confirmed
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
            End Try
        End Get
        Set(ByVal value As WELDAVIKDoorAppendSymbol.AlarmAnimationStates)
            Try
                Select Case value
                    Case WELDAVIKDoorAppendSymbol.AlarmAnimationStates.Forced
                        AlarmForcedNode.Optioned = True
                        AlarmLeftOpenTooLongNode.Optioned = False
                        AlarmAcknowledgedNode.Optioned = False
                        AlarmConfirmedNode.Optioned = False
                    Case WELDAVIKDoorAppendSymbol.AlarmAnimationStates.LeftOpenTooLong
                        AlarmLeftOpenTooLongNode.Optioned = True
                        AlarmForcedNode.Optioned = False
                        AlarmAcknowledgedNode.Optioned = False
                        AlarmConfirmedNode.Optioned = False
                    Case WELDAVIKDoorAppendSymbol.AlarmAnimationStates.Acknowledged
                        AlarmAcknowledgedNode.Optioned = True
                        AlarmForcedNode.Optioned = False
                        AlarmLeftOpenTooLongNode.Optioned = False
                        AlarmConfirmedNode.Optioned = False
                    Case WELDAVIKDoorAppendSymbol.AlarmAnimationStates.Confirmed
                        AlarmConfirmedNode.Optioned = True
                        AlarmForcedNode.Optioned = False
                        AlarmLeftOpenTooLongNode.Optioned = False
                        AlarmAcknowledgedNode.Optioned = False
                End Select
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Makes each category hold a choice before the options are used. Close, NotArmed, RelayOff and
    ''' Confirmed are opted only where none of a category's nodes is optioned; a category with one
    ''' or more set is left alone. The open/close and armed checks have their own catches, so their
    ''' failure does not stop the relay and alarm checks. A failure in the relay check does skip the
    ''' alarm check.
    ''' </summary>
    Public Overridable Sub ValidateOptions()
        Try
            ValidateOpenCloseCheckBoxes()
            ValidateArmedOptions()
            If Not RelayOnNode.Optioned AndAlso Not RelayOffNode.Optioned AndAlso Not RelayAlwaysOpenNode.Optioned AndAlso Not RelayAlwaysClosedNode.Optioned Then
                RelayOffNode.Optioned = True
            End If
            If Not AlarmForcedNode.Optioned AndAlso Not AlarmLeftOpenTooLongNode.Optioned AndAlso Not AlarmAcknowledgedNode.Optioned AndAlso Not AlarmConfirmedNode.Optioned Then
                AlarmConfirmedNode.Optioned = True
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' NumOfFetchedStates is the running count of non-null State columns from
    ''' LoadPaletteAnimationGroups, so the field chosen follows position, not column name. For
    ''' example, if State2_Animation_ID is DBNull in a row, the State3 column is counted as 2 and
    ''' its node lands in CloseNode. Counts outside 1 to 12 assign nothing, and a later call with
    ''' the same count replaces the node.
    ''' </summary>
    Friend Overridable Sub SetNode(ByVal trvaSubNode As TreeNodeAdv, ByVal NumOfFetchedStates As Integer)
        Try
            Select Case NumOfFetchedStates
                Case 1
                    OpenNode = trvaSubNode
                Case 2
                    CloseNode = trvaSubNode
                Case 3
                    ArmedNode = trvaSubNode
                Case 4
                    NotArmedNode = trvaSubNode
                Case 5
                    RelayOnNode = trvaSubNode
                Case 6
                    RelayOffNode = trvaSubNode
                Case 7
                    RelayAlwaysOpenNode = trvaSubNode
                Case 8
                    RelayAlwaysClosedNode = trvaSubNode
                Case 9
                    AlarmForcedNode = trvaSubNode
                Case 10
                    AlarmLeftOpenTooLongNode = trvaSubNode
                Case 11
                    AlarmAcknowledgedNode = trvaSubNode
                Case 12
                    AlarmConfirmedNode = trvaSubNode
            End Select
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Open/close goes first and gates the rest. When SetOpenCloseDefaultStates returns False,
    ''' because OpenNode or CloseNode is missing or setting them failed, the armed, relay and alarm
    ''' defaults are not applied at all.
    ''' </summary>
    Friend Overridable Sub SetDefaultStates()
        Try
            If SetOpenCloseDefaultStates(isSymbolOpen) Then
                SetArmedDefaultStates()
                SetRelayDefaultStates()
                SetAlarmDefaultStates()
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' All four alarm nodes must exist; if any is Nothing, none of them is changed. Otherwise only
    ''' Confirmed is left optioned.
    ''' </summary>
    Friend Overridable Sub SetAlarmDefaultStates()
        Try
            If AlarmForcedNode Is Nothing OrElse AlarmLeftOpenTooLongNode Is Nothing OrElse AlarmAcknowledgedNode Is Nothing OrElse AlarmConfirmedNode Is Nothing Then
                Exit Sub
            End If
            AlarmForcedNode.Optioned = False
            AlarmLeftOpenTooLongNode.Optioned = False
            AlarmAcknowledgedNode.Optioned = False
            AlarmConfirmedNode.Optioned = True
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' The getter reads only OpenNode, so it returns Close whenever Open is not optioned, even if
    ''' CloseNode is not optioned either. The setter treats any value other than Open as Close and
    ''' sets the two nodes opposite to each other.
    ''' </summary>
    Public Property OpenCloseState() As WELDAVIKDoorAppendSymbol.OpenCloseStates
        Get
            Try
                If OpenNode.Optioned Then
                    Return WELDAVIKDoorAppendSymbol.OpenCloseStates.Open
                End If
                Return WELDAVIKDoorAppendSymbol.OpenCloseStates.Close
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
            End Try
        End Get
        Set(ByVal value As WELDAVIKDoorAppendSymbol.OpenCloseStates)
            Try
                If value = WELDAVIKDoorAppendSymbol.OpenCloseStates.Open Then
                    OpenNode.Optioned = True
                    CloseNode.Optioned = False
                Else
                    OpenNode.Optioned = False
                    CloseNode.Optioned = True
                End If
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as OpenCloseState: only ArmedNode is read and NotArmed is returned otherwise.
    ''' Any value other than Armed opts NotArmedNode.
    ''' </summary>
    Public Property ArmedState() As WELDAVIKDoorAppendSymbol.ArmedAnimationStates
        Get
            Try
                If ArmedNode.Optioned Then
                    Return WELDAVIKDoorAppendSymbol.ArmedAnimationStates.Armed
                End If
                Return WELDAVIKDoorAppendSymbol.ArmedAnimationStates.NotArmed
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
            End Try
        End Get
        Set(ByVal value As WELDAVIKDoorAppendSymbol.ArmedAnimationStates)
            Try
                If value = WELDAVIKDoorAppendSymbol.ArmedAnimationStates.Armed Then
                    ArmedNode.Optioned = True
                    NotArmedNode.Optioned = False
                Else
                    ArmedNode.Optioned = False
                    NotArmedNode.Optioned = True
                End If
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Setting a new tree immediately re-reads Tag from whichever group node it has optioned; the
    ''' getter returns the field with no lookup.
    ''' </summary>
    Public Property trvaAnimations() As TreeViewAdv
        Get
            Return prvTrvaAnimations
        End Get
        Set(ByVal value As TreeViewAdv)
            Try
                prvTrvaAnimations = value
                SetTagBySelectedGruoupID()
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Scans top-level group nodes only and takes the first optioned one, so when several rows were
    ''' marked Is_Default the earliest row wins. If none is optioned, Tag and IsAGroupOptioned keep
    ''' their previous values. Each node's Tag holds the ID column value, which CLng converts.
    ''' </summary>
    Public Sub SetTagBySelectedGruoupID()
        Try
            For Each trvaNode As TreeNodeAdv In prvTrvaAnimations.Nodes
                If trvaNode.Optioned Then
                    Tag = CLng(trvaNode.Tag)
                    IsAGroupOptioned = True
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Makes the group whose Tag equals the given ID the optioned one and clears all others,
    ''' copying its ID and text into Tag and Name. With no match, every group is cleared while Tag,
    ''' Name and both flags keep their old values. With duplicate IDs, each matching node stays
    ''' optioned.
    ''' </summary>
    Public Sub SetOptionSelectedByGroupID(ByVal SymbolAnimationGroupID As Long)
        Try
            For Each trvaNode As TreeNodeAdv In trvaAnimations.Nodes
                If CLng(trvaNode.Tag) = SymbolAnimationGroupID Then
                    trvaNode.Optioned = True
                    Tag = CLng(trvaNode.Tag)
                    IsAGroupOptioned = True
                    IsOptionedAnimationForPalette = False
                    Name = trvaNode.Text
                Else
                    trvaNode.Optioned = False
                End If
            Next
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a column caption of the form StateN_Animation_ID into "N" for N from 1 to 12; for
    ''' example, State7_Animation_ID gives "7". A DBNull value, a caption not starting with State,
    ''' or any other State caption gives "0", and a failure gives Nothing. The result names the
    ''' column, unlike the running count passed to SetNode, which skips DBNull columns.
    ''' </summary>
    Friend Function GetStateID(ByVal dr As DataRow, ByVal dc As DataColumn) As String
        Try
            If IsDBNull(dr.Item(dc)) OrElse Not dc.Caption.StartsWith("State") Then
                Return "0"
            End If
            Select Case dc.Caption
                Case "State1_Animation_ID"
                    Return "1"
                Case "State2_Animation_ID"
                    Return "2"
                Case "State3_Animation_ID"
                    Return "3"
                Case "State4_Animation_ID"
                    Return "4"
                Case "State5_Animation_ID"
                    Return "5"
                Case "State6_Animation_ID"
                    Return "6"
                Case "State7_Animation_ID"
                    Return "7"
                Case "State8_Animation_ID"
                    Return "8"
                Case "State9_Animation_ID"
                    Return "9"
                Case "State10_Animation_ID"
                    Return "10"
                Case "State11_Animation_ID"
                    Return "11"
                Case "State12_Animation_ID"
                    Return "12"
                Case Else
                    Return "0"
            End Select
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Each cycle grows the symbol by 1 to 20 units, then sets it 1 to 20 units below its starting
    ''' size, and the cycle runs twice. The symbol then gets its starting size back. For example,
    ''' 100 x 60 peaks at 120 x 80, dips to 80 x 40 and ends at 100 x 60.
    ''' </summary>
    Public Sub AnimateSymbol(ByVal SelectedSymbolDiagram As Node, ByVal AnimationGroupID As Long, ByVal StateAnimationID As Long)
        Try
            ' The starting size is read once and every step is computed from it rather than from
            ' the current size, so the steps do not add up.
            Dim SymbolHeight As Single = SelectedSymbolDiagram.Size.Height
            Dim SymbolWidth As Single = SelectedSymbolDiagram.Size.Width
            Dim intCounter As Integer
            Dim intCounter2 As Short
            ' System.Drawing.Size holds whole numbers, so the Single sums below are converted on
            ' assignment, and a fractional size such as 100.4 is restored as 100.
            Dim changedSize As New System.Drawing.Size(CType(SymbolWidth, Int32), CType(SymbolHeight, Int32))
            ' Two passes; each pass makes 20 growth steps and then 20 shrink steps, 80 resizes in
            ' all before the reset.
            For intCounter2 = 0 To 1
                For intCounter = 1 To 20
                    changedSize.Width = CType(SymbolWidth + intCounter, Single)
                    changedSize.Height = CType(SymbolHeight + intCounter, Single)
                    SelectedSymbolDiagram.Size = CType(changedSize, Size)
                Next intCounter
                ' The shrink loop starts 1 below the starting size, not from the peak, so a
                ' 100-wide symbol goes straight from 120 to 99.
                For intCounter = 1 To 20
                    changedSize.Width = CType(SymbolWidth - intCounter, Single)
                    changedSize.Height = CType(SymbolHeight - intCounter, Single)
                    SelectedSymbolDiagram.Size = CType(changedSize, Size)
                Next intCounter
            Next intCounter2
            changedSize = New System.Drawing.Size(CType(SymbolWidth, Int32), CType(SymbolHeight, Int32))
            SelectedSymbolDiagram.Size = changedSize
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from the database with one top node per group row of the palette. Each
    ''' row's State columns are read in table order, and a value of "1" turns a column into an
    ''' option node under the header of its category. The same pass fills arrListAnimationStates
    ''' and, through SetNode, the state-node fields. Only system palettes are loaded; a Nothing
    ''' palette is reported, and in both cases the tree and fields are left untouched.
    ''' </summary>
    Public Sub LoadPaletteAnimationGroups(ByVal objTrans As DotNetTools.Translation)
        Try
            ' Set once here because neither catch below sets it.
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            If ObjPalette Is Nothing Then
                objComOper.SendErrorToAm5("0", "No palette selected!", weldavikErrContext)
                Exit Sub
            End If
            If Not ObjPalette.IsSystemPalette Then
                Exit Sub
            End If
            Dim objDDSDB As DDSDB = New DDSDB
            Dim PreAnimationStatus As String = Nothing
            Dim PaletteID As Long = ObjPalette.GetPaletteIDByName()
            Dim dbaConnection As OleDbConnection = frmMain.DBConnection
            ' State names for all groups come from this one table, looked up per state by palette
            ' ID and state column.
            Dim dtbStateNames As DataTable = objDDSDB.GetAllStateNamesFromParamDB(objTrans)
            Dim dtRows As DataTable = objDDSDB.GetPaletteAnimationGroups(PaletteID, dbaConnection, False)
            ' An empty result is reported but not treated as fatal: the tree is still cleared
            ' below and ends up with no groups.
            If dtRows.Rows.Count = 0 Then objComOper.SendErrorToAm5("0", "No Animation Group found for Symbol_Type_ID = " + PaletteID.ToString, weldavikErrContext)
            trvaAnimations.Nodes.Clear()
            For Each drgroup As DataRow In dtRows.Rows
                Dim trvaNode As New TreeNodeAdv
                ' Each group gets its own category headers, and its first state opens one.
                Dim tnPhysicalNode As New TreeNodeAdv
                Dim tnArmedNode As New TreeNodeAdv
                Dim tnRelayNode As New TreeNodeAdv
                Dim tnAlarmNode As New TreeNodeAdv
                tnPhysicalNode.ShowOptionButton = False
                tnRelayNode.ShowOptionButton = False
                tnArmedNode.ShowOptionButton = False
                tnAlarmNode.ShowOptionButton = False
                ' Restarts for each group, so the first known category of each group opens a
                ' header.
                Dim PreStateVariable As AnimationStates = AnimationStates.NoState
                trvaNode.Text = AnimationPaletteName()
                ' The group's ID column is kept in Tag; SetTagBySelectedGruoupID and
                ' SetOptionSelectedByGroupID read it back with CLng.
                trvaNode.Tag = drgroup("ID")
                ' An Is_Default value of 1 opts the group, and several default rows leave several
                ' groups optioned.
                If (CType((drgroup("Is_Default")), Byte) = 1) Then
                    trvaNode.Optioned = True
                End If
                trvaNode.Expand()
                trvaNode.ShowOptionButton = False
                ' Declared without an initializer inside the row loop, so VB keeps its value from
                ' the previous group. A second group's State columns therefore continue the count,
                ' and SetNode assigns only counts 1 to 12.
                Dim intCounter As Integer
                Dim tnStateNode As TreeNodeAdv
                Dim strStateID As String
                For Each dc As DataColumn In drgroup.Table.Columns
                    ' Every non-null State column advances the count, whether or not its value is
                    ' "1", so positions stay aligned past columns holding other values. For
                    ' example, with all twelve columns non-null and State3 = "0", no node is made
                    ' for State3, but State4's node still gets count 4 and becomes NotArmedNode.
                    If (IsDBNull(drgroup.Item(dc)) = False) AndAlso dc.Caption.StartsWith("State") Then
                        intCounter += 1
                        If drgroup.Item(dc).ToString() = "1" Then
                            tnStateNode = New TreeNodeAdv
                            strStateID = GetStateID(drgroup, dc)
                            tnStateNode.Tag = strStateID
                            Dim StateID As Long
                            ' StateID and PreAnimationStatus are not assigned anywhere else in
                            ' this loop, so the category ID and header label used below are
                            ' whatever this call leaves in them.
                            tnStateNode.Text = objDDSDB.GetStateNameFromDTB(dtbStateNames, PaletteID.ToString, strStateID, StateID, PreAnimationStatus)
                            ' A state without a name is dropped after the count has advanced, so
                            ' it adds no list entry and no node but does not shift later positions
                            ' for SetNode.
                            If tnStateNode.Text Is Nothing Then Continue For
                            TranslateAnimationStatus(PreAnimationStatus)
                            ' Text is a property passed ByRef, so VB writes the translated caption
                            ' back into the node.
                            TranslateAnimationCaption(tnStateNode.Text)
                            ' The list keeps only the states that reach this point, so its index
                            ' follows load order, not column number.
                            arrListAnimationStates.Add(CType(tnStateNode.Text, String))
                            Dim CurrentState As AnimationStates = ConvertAnimationStateIDToEnum(StateID)
                            ' A header is added whenever the category differs from the previous
                            ' state's, so states of one category must sit in adjacent columns to
                            ' share one header. A category that comes back later has its same
                            ' header object added to the group again. An unknown category converts
                            ' to NoState and opens no header.
                            If PreStateVariable <> CurrentState Then
                                PreStateVariable = CurrentState
                                Select Case PreStateVariable
                                    Case AnimationStates.PhysicalState
                                        tnPhysicalNode.Text = PreAnimationStatus
                                        tnPhysicalNode.Expand()
                                        trvaNode.Nodes.Add(tnPhysicalNode)
                                    ' The armed header is added collapsed and disabled; its
                                    ' states are chosen once it is expanded.
                                    Case AnimationStates.ArmedState
                                        tnArmedNode.Text = PreAnimationStatus
                                        tnArmedNode.Expanded = False
                                        tnArmedNode.Enabled = False
                                        trvaNode.Nodes.Add(tnArmedNode)
                                    Case AnimationStates.RelayState
                                        tnRelayNode.Text = PreAnimationStatus
                                        tnRelayNode.Expand()
                                        trvaNode.Nodes.Add(tnRelayNode)
                                    Case AnimationStates.AlarmState
                                        tnAlarmNode.Text = PreAnimationStatus
                                        tnAlarmNode.Expand()
                                        trvaNode.Nodes.Add(tnAlarmNode)
                                End Select
                            End If
                            ' The state goes under the header of the current category; with
                            ' NoState it goes under no header, yet SetNode below still records it.
                            Select Case PreStateVariable
                                Case AnimationStates.PhysicalState
                                    tnPhysicalNode.Nodes.Add(tnStateNode)
                                Case AnimationStates.ArmedState
                                    tnArmedNode.Nodes.Add(tnStateNode)
                                Case AnimationStates.RelayState
                                    tnRelayNode.Nodes.Add(tnStateNode)
                                Case AnimationStates.AlarmState
                                    tnAlarmNode.Nodes.Add(tnStateNode)
                            End Select
                            SetNode(tnStateNode, intCounter)
                        End If
                    End If
                Next
                ' The group node is added to the tree only after all of its states are built.
                trvaAnimations.Nodes.Add(trvaNode)
            Next
        Catch ex As System.Data.DataException
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:data base failure_" + ex.Message, weldavikErrContext)
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:field name failure_" + ex.Message, weldavikErrContext)
        Finally
            ' Runs on every exit, including the early exits for a missing or non-system palette
            ' and after a failure.
            IsOptionedAnimationForPalette = True
        End Try
    End Sub

    ''' <summary>
    ''' Returns the caption of state ID N as entry N-1 of arrListAnimationStates. "0" is reported
    ''' and gives Nothing, an ID larger than the list gives Nothing, and text that is not a number
    ''' fails the conversion and is reported. The list holds only loaded states, so if State2 was
    ''' left out, ID 3 returns State4's caption.
    ''' </summary>
    Public Function GetStateNameMemory(ByVal strStateID As String) As String
        Try
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            Dim intStateID As Integer = CType(strStateID, Integer)
            If strStateID = "0" Then
                objComOper.SendErrorToAm5("0", "State ID can not be found!", weldavikErrContext)
                ' Exit Try jumps past the catch to the final Return Nothing.
                Exit Try
            End If
            If arrListAnimationStates.Count < intStateID Then Return Nothing
            Return CType(arrListAnimationStates(intStateID - 1), String)
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:State name fetching failure_" + ex.Message, weldavikErrContext)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Close is set from Open's new value, so the two end up opposite.
    ''' </summary>
    Friend Sub SetOpenCloseStates(ByVal IsOpen As Boolean)
        Try
            OpenNode.Optioned = IsOpen
            CloseNode.Optioned = Not OpenNode.Optioned
        Catch ex As Exception

            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Fills in Close only when neither node is optioned; if both are optioned, they are left
    ''' unchanged.
    ''' </summary>
    Friend Sub ValidateOpenCloseCheckBoxes()
        Try
            If Not OpenNode.Optioned AndAlso Not CloseNode.Optioned Then
                CloseNode.Optioned = True
                OpenNode.Optioned = False
            End If
        Catch ex As Exception

            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Fills in NotArmed only when neither armed node is optioned; if both are optioned, they are
    ''' left unchanged.
    ''' </summary>
    Friend Sub ValidateArmedOptions()
        Try
            If Not ArmedNode.Optioned AndAlso Not NotArmedNode.Optioned Then
                NotArmedNode.Optioned = True
                ArmedNode.Optioned = False
            End If
        Catch ex As Exception

            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' The parameter hides the isSymbolOpen field. True means both nodes exist and have been set.
    ''' False, for a missing node or a failure, tells SetDefaultStates to skip the remaining
    ''' defaults.
    ''' </summary>
    Friend Function SetOpenCloseDefaultStates(ByVal isSymbolOpen As Boolean) As Boolean
        Try
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            If OpenNode Is Nothing OrElse CloseNode Is Nothing Then
                Return False
            End If
            OpenNode.Optioned = isSymbolOpen
            CloseNode.Optioned = Not OpenNode.Optioned
            Return True
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Needs both armed nodes; if either is Nothing, nothing changes. Otherwise NotArmed becomes
    ''' the default.
    ''' </summary>
    Friend Sub SetArmedDefaultStates()
        Try
            If ArmedNode Is Nothing OrElse NotArmedNode Is Nothing Then
                Exit Sub
            End If
            ArmedNode.Optioned = False
            NotArmedNode.Optioned = True
        Catch ex As Exception

            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces a category label read from the database, in place, with its translation; labels not
    ''' listed keep their text. The result becomes the header text in LoadPaletteAnimationGroups.
    ''' </summary>
    Private Sub TranslateAnimationStatus(ByRef AnimationStatus As String)
        Try
            Select Case AnimationStatus
                Case "Physical Status"
                    AnimationStatus = objTranslation.PHYSICAL_STATUS
                Case "Armed Status"
                    AnimationStatus = objTranslation.ARMED_STATUS
                Case "Alarm Status"
                    AnimationStatus = objTranslation.ALARM_STATUS
                Case "Relay Status"
                    AnimationStatus = objTranslation.RELAY_STATUS
            End Select
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces a state caption read from the database, in place, with its translation; for
    ''' example, "Relay On" becomes objTranslation.RELAY_ON. Captions not listed stay as read, and
    ''' the result is what arrListAnimationStates stores.
    ''' </summary>
    Private Sub TranslateAnimationCaption(ByRef AnimationCaption As String)
        Try
            Select Case AnimationCaption
                Case "Open"
                    AnimationCaption = objTranslation.OPEN
                Case "Close"
                    AnimationCaption = objTranslation.CLOSE
                Case "Armed"
                    AnimationCaption = objTranslation.ARMED
                Case "Not Armed"
                    AnimationCaption = objTranslation.NOT_ARMED
                Case "Relay On"
                    AnimationCaption = objTranslation.RELAY_ON
                Case "Relay Off"
                    AnimationCaption = objTranslation.RELAY_OFF
                Case "Relay Always Open"
                    AnimationCaption = objTranslation.RELAY_ALWAYS_OPEN
                Case "Relay Always Closed"
                    AnimationCaption = objTranslation.RELAY_ALWAYS_CLOSED
                Case "New Alarm Forced"
                    AnimationCaption = objTranslation.NEW_ALARM_FORCED
                Case "New Alarm Left Open Too Long"
                    AnimationCaption = objTranslation.NEW_ALARM_LEFT_OPEN_TOO_LONG
                Case "New Alarm Immediate"
                    AnimationCaption = objTranslation.NEW_ALARM_IMMEDIATE
                Case "New Alarm Delayed"
                    AnimationCaption = objTranslation.NEW_ALARM_DELAYED
                Case "Acknowledge"
                    AnimationCaption = objTranslation.ACKNOWLEDGE
                Case "Confirmed"
                    AnimationCaption = objTranslation.CONFIRMED
            End Select
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Only RelayOn and RelayOff are checked and set, and the AlwaysOpen and AlwaysClosed nodes
    ''' keep their state. RelayState then still reads RelayOff, because it checks that node before
    ''' them.
    ''' </summary>
    Private Sub SetRelayDefaultStates()
        Try
            If RelayOffNode Is Nothing OrElse RelayOnNode Is Nothing Then
                Exit Sub
            End If
            RelayOffNode.Optioned = True
            RelayOnNode.Optioned = False
        Catch ex As Exception

            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Maps category IDs 1 to 4 to Physical, Armed, Relay and Alarm. Any other ID is reported, for
    ''' example 5 as "UnKnown Animate State = 5 !", and the function ends without a Return, so it
    ''' yields NoState, the enum's default. A failure yields NoState the same way.
    ''' </summary>
    Private Function ConvertAnimationStateIDToEnum(ByVal AnimationStateID As Long) As AnimationStates
        Try
            Select Case AnimationStateID
                Case 1 To 4
                    Select Case AnimationStateID
                        Case 1
                            Return AnimationStates.PhysicalState
                        Case 2
                            Return AnimationStates.ArmedState
                        Case 3
                            Return AnimationStates.RelayState
                        Case 4
                            Return AnimationStates.AlarmState
                    End Select
                Case Else
                    weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
                    objComOper.SendErrorToAm5("0", "UnKnown Animate State = " + AnimationStateID.ToString() + " !", weldavikErrContext)
            End Select
        Catch ex As Exception

            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Function
End Class
