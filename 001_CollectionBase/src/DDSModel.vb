' Builds the runtime symbol model behind a Syncfusion diagram, and defines the map kind of
' positioned symbol. The DDSModel constructor walks every node of the passed diagram. It skips
' nodes whose Tag is empty or zero, or whose position record does not match the node's name. For
' the rest it fills a DDSNode from the database, pulls extra data for doors, input groups and
' maps, and adds it to ddsNodes. Galaxy action nodes are resolved through one DDSGalaxy object,
' created on the first such node and reused for the later ones. CreateObjAppendSymbol and the
' attachment methods later give nodes animation objects and attachment entries, and clear the
' per-layer empty flags that the constructor sets to True.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Diagram.Utility

Imports System.Reflection
Imports System.Collections.ObjectModel
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Imports System.Drawing.Design
Imports System.Security.Cryptography

Imports System.Drawing.Printing

Imports Syncfusion.Windows.Forms.Diagram.Layout
Imports System.Runtime.InteropServices

''' <summary>
''' A position symbol bound to the MAP table: its constructor fixes the symbol type to Map, and its
''' overrides resolve the component's name and ID against that table through the base class helpers.
''' </summary>
Public Class DDSMapPositionSymbol : Inherits DDSConnectedPositionSymbol

    ''' <summary>
    ''' Passes every argument straight to the base constructor, inserting SymbolTypes.Map as the
    ''' type, so the type is not left to the caller.
    ''' </summary>
    Public Sub New(ByVal inSelectedNode As Node, ByVal inPaletteName As String, ByVal inIndexOf As Integer, ByVal inShortDiagramName As String, ByVal inSymbolTag As Long, ByVal inPositionTag As Long, ByVal inName As String)
        MyBase.New(DDSPositionSymbol.SymbolTypes.Map, inSelectedNode, inPaletteName, inIndexOf, inShortDiagramName, inSymbolTag, inPositionTag, inName)
    End Sub

    '*** ReadOnly member MAP_TITLE "Map" is used when showing the Property Grid
    Private Const MAP_TITLE As String = "Map"

    '*** ReadOnly member MAP_TABLE "MAP" is used when creating the DB record.
    Public Const MAP_TABLE As String = "MAP"

    ''' <summary>
    ''' Returned by SymbolComponent; it has the same text as MAP_TITLE but serves a different
    ''' member, so changing one does not change the other.
    ''' </summary>
    Private Const SYMBOL_COMPONENT As String = "Map"

    Public Overrides ReadOnly Property SymbolComponent() As String
        Get
            Return SYMBOL_COMPONENT
        End Get
    End Property

    ''' <summary>
    ''' Loads the base attributes from the row first, because the MAP table lookup that follows uses
    ''' ComponentID as the base call left it. A failed lookup just ends the method, and exceptions
    ''' are reported and not rethrown, so callers see no failure either way.
    ''' </summary>
    Public Overrides Sub SetAttributesFromDBRecord(ByVal row As DataRow)
        Try
            MyBase.SetAttributesFromDBRecord(row)
            If Not (SetComponentNameFromID(MAP_TABLE, ComponentID)) Then
                Exit Sub
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
    ''' <summary>
    ''' Resolves the component name for the given ID in the MAP table and reports success as True.
    ''' If an exception is caught, the function ends without a Return and so yields False, the
    ''' Boolean default.
    ''' </summary>
    Public Overloads Overrides Function UpdateComponentNameFromID(ByVal inComponentID As Long) As Boolean
        Try
            If Not (SetComponentNameFromID(MAP_TABLE, inComponentID)) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Mirror of UpdateComponentNameFromID: looks up the ID for a name in the MAP table, and an
    ''' exception likewise ends in the default False.
    ''' </summary>
    Public Overloads Overrides Function UpdateComponentIDFromName(ByVal inComponentName As String) As Boolean
        Try
            If Not (SetComponentIDFromName(MAP_TABLE, inComponentName)) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Prefixes the base header with the map title, so a base header of "Position 5" becomes "Map
    ''' Position 5". On an exception the header is Nothing, so callers that display it must allow
    ''' for that.
    ''' </summary>
    Public Overrides Function GetSymbolPositionPropertyHeader() As String
        Try
            Return MAP_TITLE & " " & MyBase.GetSymbolPositionPropertyHeader()
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

End Class

''' <summary>
''' Holds DDSNode wrappers for the accepted symbols of one diagram, plus flags telling which symbol
''' layers have received animation objects.
''' </summary>
Public Class DDSModel : Inherits Syncfusion.Windows.Forms.Diagram.Model
    '*** member variables ***
    Public ddsNodes As DDSNodeCollection
    ''' <summary>
    ''' Second name for ddsNodes; it returns the same collection object, so changes made through
    ''' either are seen by both.
    ''' </summary>
    Public ReadOnly Property weldavikNodes() As DDSNodeCollection
        Get
            Return ddsNodes
        End Get
    End Property
    ''' <summary>
    ''' True means no node of that layer has been given an animation object yet; the constructor
    ''' sets all six to True and the symbol-creation code clears them type by type.
    ''' </summary>
    Public IsDoorsLayerEmpty, IsInputsLayerEmpty, IsOutputsLayerEmpty, IsInputsGroupLayerEmpty, IsMapLayerEmpty, IsControllerLayerEmpty As Boolean

    ''' <summary>
    ''' Stays Nothing unless a node passes the Galaxy action test in the constructor, at which point
    ''' GetAllGalaxyRecordsFromActionTable creates it.
    ''' </summary>
    Public objGalaxy As DDSGalaxy
    ''' <summary>
    ''' Shared across all instances: each error report first sets ddsErrContext to the prefix plus
    ''' the current method name, and a new DDSModel overwrites the prefix for every other instance.
    ''' </summary>
    Public Shared ddsErrContext As String
    Public Shared messageDDSErrContext As String
    ''' <summary>
    ''' Taken from frmMain in the constructor; the public methods report through it without testing
    ''' for Nothing, so it must have been assigned before they fail.
    ''' </summary>
    Public Shared objComOper As DDSComOper
    Private objTranslation As DDSTranslation
    Private objDiagram As DDSDiagram
    Private objAttachments As DDSAttachments

#Region " constructor - destructor "
    ''' <summary>
    ''' Builds the model from outObjDiagram's nodes. UserSocsArrList, UserServersArrList and
    ''' SitesArrList are read as parallel lists: the index found for a node's SOC in the first is
    ''' used in the other two, so they must share order and length. Every error is caught and
    ''' reported, so a partly built ddsNodes may remain after a failure.
    ''' </summary>
    Public Sub New(ByRef outObjDiagram As DDSDiagram, ByVal outObjAttachments As DDSAttachments, _
                    ByVal UserSocsArrList As ArrayList, _
                    ByVal UserServersArrList As ArrayList, _
                    ByVal SitesArrList As ArrayList, ByVal IsMultiSite As Boolean, ByVal SpreadServerName As String, ByVal inObjTranslation As DDSTranslation)

        Try
            ddsNodes = New DDSNodeCollection
            ' Prefix made of assembly name, version and this object's ToString text, separated by
            ' underscores and ending in one, so an appended method name reads cleanly.
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & _
                My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            objGalaxy = Nothing
            objTranslation = inObjTranslation
            ' Assigned before any node is processed because every error report in this class goes
            ' through it.
            objComOper = frmMain.objComOper
            Dim GroupPositionTagArrList As New ArrayList
            Dim indexInUserSocs As Integer
            Dim DBTableName As String = Nothing, DBColumnName As String = Nothing
            Dim objNode As Node, ddsNode1 As DDSNode, nodeName As String = ""
            Dim nodeTag As Long
            Dim objDB As New DDSDB
            Dim SymbolPositionTag As Long
            Dim TotalNumOfNodes As Short
            '*** initialize some flags
            '*** variables are used for active print decision
            IsDoorsLayerEmpty = True
            IsInputsLayerEmpty = True
            IsOutputsLayerEmpty = True
            IsInputsGroupLayerEmpty = True
            IsMapLayerEmpty = True
            IsControllerLayerEmpty = True

            objDiagram = outObjDiagram : objAttachments = outObjAttachments
            TotalNumOfNodes = outObjDiagram.Model.Nodes.Count
            '**** creates a symbol control for each object in the diagram to handle resizing, etc.
            For Each objNode In outObjDiagram.Model.Nodes
                nodeName = objNode.Name : nodeTag = objNode.Tag
                ' Editing is turned off for each node, tagged or not; ClearNodes turns it back on.
                objNode.EditStyle.Enabled = False
                '*** check that the tag was set in layer processing (ddsTag - see DDSNode.vb)
                '*** this tag is irrelavent and not supported in this program
                If objNode.Tag Is Nothing OrElse CType(objNode.Tag, Long) = 0 Then
                Else
                    ' Only reached when the Tag is set and nonzero; nodes with an empty or zero
                    ' Tag never enter ddsNodes.
                    SymbolPositionTag = objNode.Tag
                    ' The Tag alone is not enough: the position record must also match the node's
                    ' name, otherwise the node is skipped.
                    If Not (IsSymbolPositioned(SymbolPositionTag, objNode.Name)) Then
                        Continue For
                    End If
                    '*** if the tag is ok then it should be added to proper group (symbol type) for later processing for updating
                    ddsNode1 = New DDSNode(objNode)
                    With ddsNode1
                        .SymbolPositionTagID = SymbolPositionTag
                        ' Fills the node's fields from the database for this position tag; if the
                        ' lookup returns False the node is dropped without an error report here.
                        If (objDB.GetSymbolPropertiesAndUpdateNode(SymbolPositionTag, Nothing, .ControllerID, _
                            .ComponentSequenceNum, .SymbolTagID, .SymbolType, .PaletteName, .Name, _
                            .ComponentID, .ComponentName, .ExecuteType, .ExecuteObjID, .ExecuteObjName, _
                            .IsDisplayAlways, .ZoomLevelFrom, .ZoomLevelTo, .SOC, .ExecuteTypeID)) Then
                            ' In single-site mode every node gets the one spread server, and its
                            ' SOC is overwritten with 1 whatever the database held.
                            If Not (IsMultiSite) Then
                                .SpreadServerName = SpreadServerName : .SOC = 1
                            Else
                                ' Example: with UserSocsArrList holding 3 and 7 and the node's SOC
                                ' 7, index 1 selects the second server and site; a SOC not in the
                                ' list leaves SpreadServerName unchanged. CLng makes the value a
                                ' Long, since IndexOf compares with Equals and matches only
                                ' entries stored as Long.
                                indexInUserSocs = UserSocsArrList.IndexOf(CLng(.SOC))
                                If indexInUserSocs <> -1 Then
                                    .SpreadServerName = DDSUtils.RemoveSiteSuffix(CStr(UserServersArrList(indexInUserSocs)), SitesArrList(indexInUserSocs).ToString)
                                End If
                            End If
                            ' Only door, input-group and map nodes need extra data here, and only
                            ' when ComponentID is above zero; a failed lookup drops the node,
                            ' while a zero ID adds it without that data.
                            Select Case .SymbolType
                                Case DDSPositionSymbol.SymbolTypes.Door
                                    If .ComponentID > 0 Then
                                        If Not (objDB.GetDoorIOInfo(Nothing, .ComponentID, .DoorInputID, _
                                               .DoorOutput1ID, .DoorInputSeqNum, .DoorOutput1SeqNum)) Then
                                            ' A failed lookup skips this node only; later nodes
                                            ' are still processed and the Galaxy reload flag
                                            ' below is still reset.
                                            Continue For
                                        End If
                                    End If
                                Case DDSPositionSymbol.SymbolTypes.InputsGroup
                                    If .ComponentID > 0 Then
                                        If Not (objDB.GetInputsGroupInputsInfo(Nothing, .ComponentID, .InputsGroupInputsArrList)) Then
                                            Continue For
                                        End If
                                    End If
                                Case DDSPositionSymbol.SymbolTypes.Map
                                    If .ComponentID > 0 Then
                                        If Not (objDB.GetMapInputsInfo(Nothing, .ComponentID, .MapInputsArrList)) Then
                                            Continue For
                                        End If
                                    End If
                                ' Controllers are the only type given an animation object inside
                                ' the constructor, which is why their layer flag is cleared here.
                                Case DDSPositionSymbol.SymbolTypes.Controller
                                    IsControllerLayerEmpty = False
                                    Dim ControllerSymbol As New DDSControllerAppendSymbol(objDiagram, .node, DDSAttachments.OpenCloseStates.NotRelavent, _
                                                            DDSAttachments.ArmedAnimationStates.NotRelavent, DDSAttachments.RelayAnimationStates.NotRelavent, _
                                                            DDSAttachments.AlarmAnimationStates.NotRelavent, _
                                                            .CommunicationAnimationState, outObjAttachments, .PaletteName)
                                    .objAnimation = ControllerSymbol
                            End Select
                            '*** action processing 
                            If .ExecuteType = DDSPositionSymbol.ExecuteTypes.ActivateAction AndAlso .ExecuteTypeID = 45 Then
                                '** ActivateAction  GalaxyAction
                                HandleGalaxyActionSymbol(objDB, ddsNode1)
                            End If
                            ' Reached only when the database lookup and any type-specific lookup
                            ' succeeded; the Galaxy handler's result does not decide whether the
                            ' node is added.
                            ddsNodes.Add(ddsNode1)
                        End If
                    End With
                End If
            Next
            ' Clears the loaded flag so that a later HandleGalaxyActionSymbol call on this same
            ' object rereads the Galaxy controller and group records instead of reusing what this
            ' build read.
            If Not (objGalaxy Is Nothing) Then
                objGalaxy.IsGalaxyCollectionAlreadyLoaded = False
            End If
        Catch ex As Exception
            ' objComOper is tested because the failure may come before it was first assigned
            ' above.
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            If Not (objComOper Is Nothing) Then
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub

#End Region

#Region " public procedures "

    ''' <summary>
    ''' Re-enables editing on every diagram node, undoing the constructor, then empties the
    ''' diagram's node list; ddsNodes itself is not cleared here.
    ''' </summary>
    Public Sub ClearNodes()
        Dim objNode As Node
        Try
            For Each objNode In objDiagram.Model.Nodes
                objNode.EditStyle.Enabled = True
                objNode = Nothing
            Next
            objDiagram.Model.Nodes.Clear()
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Attaches the animation object that matches the node's SymbolType and clears that layer's
    ''' empty flag. Outputs get fixed armed, relay and alarm states instead of the node's own, and
    ''' the default branch uses fixed states for everything except communication.
    ''' </summary>
    Public Sub CreateObjAppendSymbol(ByRef ddsNode1 As DDSNode)
        Try
            With ddsNode1
                Select Case .SymbolType
                    Case DDSPositionSymbol.SymbolTypes.Door
                        IsDoorsLayerEmpty = False
                        Dim doorSymbol As New DDSDoorAppendSymbol(objDiagram, .node, .OpenCloseState, .ArmedAnimationState, .RelayAnimationState, .AlarmAnimationState, .CommunicationAnimationState, objAttachments, .PaletteName)
                        .objAnimation = doorSymbol
                    Case DDSPositionSymbol.SymbolTypes.Input
                        IsInputsLayerEmpty = False
                        Dim inputSymbol As New DDSInputAppendSymbol(objDiagram, .node, .OpenCloseState, .ArmedAnimationState, .RelayAnimationState, .AlarmAnimationState, .CommunicationAnimationState, objAttachments, .PaletteName)
                        .objAnimation = inputSymbol
                    Case DDSPositionSymbol.SymbolTypes.Output
                        IsOutputsLayerEmpty = False
                        Dim outputSymbol As New DDSOutputAppendSymbol(objDiagram, .node, .OpenCloseState, DDSAttachments.ArmedAnimationStates.NotArmed, _
                                                                      DDSAttachments.RelayAnimationStates.RelayOff, _
                                                                      DDSAttachments.AlarmAnimationStates.Confirmed, _
                                                                      .CommunicationAnimationState, objAttachments, .PaletteName)
                        .objAnimation = outputSymbol
                    Case DDSPositionSymbol.SymbolTypes.Controller
                        IsControllerLayerEmpty = False
                        Dim ControllerSymbol As New DDSControllerAppendSymbol(objDiagram, .node, DDSAttachments.OpenCloseStates.NotRelavent, DDSAttachments.ArmedAnimationStates.NotRelavent, DDSAttachments.RelayAnimationStates.NotRelavent, DDSAttachments.AlarmAnimationStates.NotRelavent, .CommunicationAnimationState, objAttachments, .PaletteName)
                        .objAnimation = ControllerSymbol
                    Case DDSPositionSymbol.SymbolTypes.InputsGroup
                        IsInputsGroupLayerEmpty = False
                        Dim InputsGroupSymbol As New DDSInputsGroupAnimation(objDiagram, .node, DDSAttachments.OpenCloseStates.NotRelavent, _
                                        DDSAttachments.ArmedAnimationStates.NotRelavent, DDSAttachments.RelayAnimationStates.NotRelavent, _
                                        .AlarmAnimationState, .CommunicationAnimationState, _
                                        objAttachments, "InputsGroup")
                        .objAnimation = InputsGroupSymbol
                    Case DDSPositionSymbol.SymbolTypes.Map
                        IsMapLayerEmpty = False
                        Dim MapsSymbol As New DDSMapAnimation(objDiagram, .node, DDSAttachments.OpenCloseStates.NotRelavent, _
                                        DDSAttachments.ArmedAnimationStates.NotRelavent, DDSAttachments.RelayAnimationStates.NotRelavent, _
                                        .AlarmAnimationState, .CommunicationAnimationState, _
                                        objAttachments, "Maps")
                        .objAnimation = MapsSymbol
                    ' Action and ActionCall symbols get an animation only once frmMain.IsGalaxy is
                    ' True; otherwise objAnimation is left as it was and no layer flag changes.
                    Case DDSPositionSymbol.SymbolTypes.Action, DDSPositionSymbol.SymbolTypes.ActionCall
                        If frmMain.IsGalaxy = True Then
                            Dim ActionSymbol As New DDSActionAnimation(objDiagram, .node, DDSAttachments.OpenCloseStates.NotRelavent, _
                                                            DDSAttachments.ArmedAnimationStates.NotRelavent, _
                                                            DDSAttachments.RelayAnimationStates.NotRelavent, .AlarmAnimationState, _
                                                            .CommunicationAnimationState, objAttachments, "NOTHING", _
                                                            .GalaxyGroupArmAnimationState, .GalaxyGroupAlarmAnimationState)
                            .objAnimation = ActionSymbol
                        End If
                    Case Else
                        Dim AppendObj As New DDSAppendSymbol(objDiagram, .node, DDSAttachments.OpenCloseStates.Close, DDSAttachments.ArmedAnimationStates.NotArmed, DDSAttachments.RelayAnimationStates.RelayOff, DDSAttachments.AlarmAnimationStates.Confirmed, .CommunicationAnimationState, objAttachments, .PaletteName, DDSAttachments.GalaxyGroupArmAnimationStates.NotRelavent, DDSAttachments.GalaxyGroupAlarmAnimationStates.NotRelavent)
                        .objAnimation = AppendObj
                End Select
            End With
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' For input and door nodes, finds the Forced and LeftOpenTooLong attachment nodes in the
    ''' diagram and adds each to ddsNodes; other symbol types are ignored. The objAttachments
    ''' parameter hides the field of the same name, so the passed instance builds the names.
    ''' </summary>
    Public Sub CreateDDSNodeAlarmAttachments(ByVal ddsNode1 As DDSNode, ByVal objAttachments As DDSAttachments)
        Dim AttachNodeNameToFind As String
        Try
            With ddsNode1
                If .SymbolType = DDSPositionSymbol.SymbolTypes.Input OrElse _
                    .SymbolType = DDSPositionSymbol.SymbolTypes.Door Then

                    Dim ForcedSymbol As Node
                    ' The name is the attachment-type name followed by the node's Tag, so Tag 17
                    ' gives that name with 17 appended; an attachment node named any other way is
                    ' not found.
                    AttachNodeNameToFind = objAttachments.ConvertAttachSymbolTypeToAttachName(DDSAttachments.AttachSymbolTypes.Forced) & _
                    .node.Tag.ToString
                    ForcedSymbol = objDiagram.Model.Nodes.Item(AttachNodeNameToFind)

                    If ForcedSymbol Is Nothing Then
                        objComOper.SendErrorToAm5("0", "Forced attachment symbol is nothing!", ddsErrContext)
                        ' Exiting here also skips the LeftOpenTooLong lookup, so neither
                        ' attachment is added when Forced is missing.
                        Exit Sub
                    End If
                    InsertNewAlarmAttachIntoDDSModel(ForcedSymbol)
                    '* Create the LeftOpenTooLong attachment symbol as well
                    Dim LeftOpenTooLongSymbol As Node
                    AttachNodeNameToFind = objAttachments.ConvertAttachSymbolTypeToAttachName(DDSAttachments.AttachSymbolTypes.LeftOpenTooLong) & _
                    .node.Tag.ToString
                    LeftOpenTooLongSymbol = objDiagram.Model.Nodes.Item(AttachNodeNameToFind)
                    If LeftOpenTooLongSymbol Is Nothing Then
                        objComOper.SendErrorToAm5("0", "LeftOpenTooLong attachment symbol is nothing!", ddsErrContext)
                        Exit Sub
                    End If
                    InsertNewAlarmAttachIntoDDSModel(LeftOpenTooLongSymbol)
                End If
            End With

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
    ''' <summary>
    ''' Wraps any diagram node as an attachment entry, with type Attachments, palette "Attachments"
    ''' and the node's own name, then appends it to ddsNodes.
    ''' </summary>
    Public Sub InsertNewAlarmAttachIntoDDSModel(ByVal node As Syncfusion.Windows.Forms.Diagram.Node)
        Dim ddsNode1 As DDSNode
        Try
            ' Set first so that the early-exit reports below carry this method's name.
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            ddsNode1 = New DDSNode(node)

            If ddsNode1 Is Nothing Then
                objComOper.SendErrorToAm5("0", "Cannot create ddsNode1!", ddsErrContext)
                Exit Sub
            End If

            With ddsNode1
                .SymbolType = DDSPositionSymbol.SymbolTypes.Attachments : .PaletteName = "Attachments"
                .Name = node.Name
            End With

            If ddsNodes Is Nothing Then
                objComOper.SendErrorToAm5("0", "ddsNodes is nothing1!", ddsErrContext)
                Exit Sub
            End If

            ddsNodes.Add(ddsNode1)

        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Sub
    ''' <summary>
    ''' Adds each list element as an attachment entry; an empty list does nothing because the loop
    ''' runs from 0 to -1. With Option Strict Off each element is converted to Node at the call, so
    ''' an element that cannot be converted raises here and stops the loop, leaving earlier elements
    ''' added.
    ''' </summary>
    Public Sub InsertprvAlarmedArrListIntoDDSModel(ByVal prvAlarmedArrList As ArrayList)
        Dim idx As Integer
        Try
            For idx = 0 To prvAlarmedArrList.Count - 1
                InsertNewAlarmAttachIntoDDSModel(prvAlarmedArrList(idx))
            Next
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Sub
    ''' <summary>
    ''' Decides whether a node really belongs to the position record named by its Tag. The node name
    ''' and the record's Symbol_Positioned_Name are both passed through RemoveFreeSymbolNameSuffix
    ''' when they contain "(#", and both lose _CLOSE and _OPEN, so Door1_OPEN against a stored
    ''' Door1_CLOSE gives Door1 on both sides and returns True. If they still differ, the symbol's
    ''' Name from SYMBOL_PROPERTY is tried against the same two node forms.
    ''' </summary>
    Private Function IsSymbolPositioned(ByVal PositionTag As Long, ByVal NodeName As String) As Boolean
        Try
            Dim FreeNodeName, SymbolPositionedName As String, SymbolTagId As Long, SymbolName As String

            Dim objDB As New DDSDB
            Dim ObjRecTable As DataTable
            ObjRecTable = objDB.GetByKey("SYMBOL_POSITION_PROPERTY", "Symbol_Position_Tag_ID", "Long", PositionTag.ToString, 1, False, Nothing, False)
            ' With no position record for the Tag the node cannot be matched, so it is skipped.
            If ObjRecTable Is Nothing OrElse ObjRecTable.Rows.Count = 0 Then
                Return False
            End If
            FreeNodeName = NodeName
            If NodeName.Contains("(#") Then
                DDSNode.RemoveFreeSymbolNameSuffix(FreeNodeName)
            End If
            FreeNodeName = FreeNodeName.Replace("_CLOSE", "") : FreeNodeName = FreeNodeName.Replace("_OPEN", "")
            SymbolPositionedName = ObjRecTable.Rows(0).Item("Symbol_Positioned_Name").ToString
            If SymbolPositionedName.Contains("(#") Then
                DDSNode.RemoveFreeSymbolNameSuffix(SymbolPositionedName)
            End If
            SymbolPositionedName = SymbolPositionedName.Replace("_CLOSE", "") : SymbolPositionedName = SymbolPositionedName.Replace("_OPEN", "")
            If SymbolPositionedName <> NodeName AndAlso SymbolPositionedName <> FreeNodeName Then
                SymbolTagId = CLng(ObjRecTable.Rows(0).Item("Symbol_Tag_ID"))
                ObjRecTable = objDB.GetByKey("SYMBOL_PROPERTY", "Symbol_Tag_ID", "Long", SymbolTagId.ToString, 1, False, Nothing, False)
                If ObjRecTable Is Nothing OrElse ObjRecTable.Rows.Count = 0 Then
                    Return False
                End If
                SymbolName = ObjRecTable.Rows(0).Item("Name").ToString
                If SymbolName <> NodeName AndAlso SymbolName <> FreeNodeName Then
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            ' After the report the function ends without Return, yielding False, so the
            ' constructor skips the node.
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Loads Galaxy data into an action node, creating the DDSGalaxy object on the first call and
    ''' reusing it afterwards. Arm and alarm states and their animation states are filled only when
    ''' .IsGalaxy is True after SetExtraFieldsFromLists. The constructor ignores the result, so a
    ''' False here leaves the node partly filled but still added.
    ''' </summary>
    Private Function HandleGalaxyActionSymbol(ByVal objDB As DDSDB, ByRef actionDDSNode As DDSNode) As Boolean
        Try
            '*** check first if the ACTION table Ext field need to be gathered - Gather them if No 
            If objGalaxy Is Nothing Then
                If Not (GetAllGalaxyRecordsFromActionTable(objDB)) Then
                    Return False
                End If
            End If
            With actionDDSNode
                If Not (objGalaxy.SetExtraFieldsFromLists(.ExecuteObjID, .ExecuteGroupID, .ControllerID, _
                .GalaxyActionType, .IsGalaxy)) Then
                    Return False
                End If
                If .IsGalaxy Then
                    .ExecuteTypeID = 45
                    '*** check if all Galaxy Controllers and Groups arr collection were already defined from the ext tables
                    If Not (objGalaxy.IsGalaxyCollectionAlreadyLoaded) Then
                        If Not (objGalaxy.GetAllExternalTableRecords()) Then
                            Return False
                        End If
                    End If
                    ' With no controller-group records, the arm and alarm fields keep their
                    ' earlier values and the method still returns True.
                    If objGalaxy.GalaxyControllersGroupsCollection.Count > 0 Then
                        If Not (objGalaxy.SetArmAndAlarmStatusFieldsFromCollection(.ControllerID, CInt(.ExecuteGroupID), _
                        .GalaxyGroupArmState, .GalaxyGroupAlarmState, _
                        .GalaxyLastGrupArrivedEventDate)) Then
                            Return False
                        End If
                        If Not (objGalaxy.SetGalaxyGroupArmAndAlarmAnimationState(.GalaxyGroupArmState, .GalaxyGroupAlarmState, _
                        .GalaxyActionType, .FullName, .GalaxyGroupArmAnimationState, _
                        .GalaxyGroupAlarmAnimationState, .node)) Then
                            Return False
                        End If
                    End If
                End If
            End With
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates the DDSGalaxy object on first use and prepares the extra ACTION fields; if the
    ''' object already exists it returns True at once. frmMain.IsGalaxy is set before preparation,
    ''' so it stays True and objGalaxy stays set even if preparation fails, and later nodes skip
    ''' creation and go straight to SetExtraFieldsFromLists.
    ''' </summary>
    Private Function GetAllGalaxyRecordsFromActionTable(ByVal objDB As DDSDB) As Boolean
        Try
            '*** check first if the ACTION table Ext field need to be gathered - Gather them if No 
            If objGalaxy Is Nothing Then
                objGalaxy = New DDSGalaxy(objDB, objTranslation)
            Else
                Return True
            End If
            If objGalaxy Is Nothing Then
                Return False
            End If
            frmMain.IsGalaxy = True
            Return objGalaxy.PrepreGalaxyActionsExtraFields()
        Catch ex As Exception
            ' The report is followed by the function's end without Return, so an exception yields
            ' False.
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

#End Region

End Class
