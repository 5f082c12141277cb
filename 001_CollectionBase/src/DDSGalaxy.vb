''' <summary>
''' Turns Galaxy action definitions and stored group states into the values the diagram uses to
''' animate Galaxy groups. PrepreGalaxyActionsExtraFields loads four index-aligned lists from the
''' database. SetExtraFieldsFromLists then looks up an action ID in those lists to get its group,
''' controller and set/unset type. GetAllExternalTableRecords fills
''' GalaxyControllersGroupsCollection from the externalGroupStatus table, keyed by controller and
''' group, and SetArmAndAlarmStatusFieldsFromCollection reads the arm and alarm codes back out of
''' it. SetGalaxyGroupArmAndAlarmAnimationState combines those states with an action type to give
''' animation states and, for text nodes, a translated label; each function reports caught
''' exceptions through objComOper.SendErrorToAm5 and returns False rather than rethrowing.
''' </summary>
Public Class DDSGalaxy

    ' ****************************************
    ' **** Galaxy fields and constants - START ****
    ' ****************************************
    Public Const GALAXY_ACTION_TYPE_ID As Long = 45
    Const GALAXY_EVENT_TYPE_ID As Long = 1

    ''' <summary>
    ''' Table read by GetAllExternalTableRecords; its columns controllerID, groupID, armStatus,
    ''' alarmStatus and updateDate map one-to-one onto the two structures at the end of the class.
    ''' </summary>
    Const EXTERNAL_GROUP_STATUS_TABLE As String = "externalGroupStatus"

    ''' <summary>
    ''' Set True only at the end of a GetAllExternalTableRecords run that loaded rows without error;
    ''' an empty table returns True but leaves this False.
    ''' </summary>
    Public IsGalaxyCollectionAlreadyLoaded As Boolean

    ' The collection containing the controller and group (in key) and the
    ' arm status, alarm status and update date of the group (object)
    Public GalaxyControllersGroupsCollection As Hashtable

    ' ****************************************
    ' **** Galaxy fields and constants - END ****
    ' ****************************************

    ' ****************************************
    ' **** Common fields and constants - START ****
    ' ****************************************
    Dim ddsErrContext As String
    Dim messageDDSErrContext As String
    Dim objComOper As DDSComOper

    ' Create the DB class object
    Dim objDB As DDSDB

    ' Create the DDSTranslation class object
    Dim objTranslation As DDSTranslation

    ' Used for Galaxy
    Dim GalaxyActionsGroupIDList As ArrayList
    ''' <summary>
    ''' With GalaxyActionsGroupIDList these form four parallel lists, where the entries at the same
    ''' index describe one Galaxy action and GalaxyActionsIDList is the one searched. In this class
    ''' they are handed only to objDB.GetGalaxyActionsExtraFields and assigned nowhere else, so they
    ''' stay Nothing until PrepreGalaxyActionsExtraFields runs.
    ''' </summary>
    Dim GalaxyActionsControllerIDList As ArrayList
    Dim GalaxySetUnsetEtcTypesList As ArrayList
    Dim GalaxyActionsIDList As ArrayList
    ' ****************************************
    ' **** Common fields and constants - END ****
    ' ****************************************

    ' To use the class utils methods
    Dim objUtils As DDSUtils

    Public Sub New(ByVal inObjDB As DDSDB, ByVal inObjTranslation As DDSTranslation)
        Try
            ' The prefix combines assembly name, version and class name; the other methods
            ' overwrite it with a "_DDSModel_" tag, so this form lasts only until the first of
            ' them runs.
            messageDDSErrContext = My.Application.Info.AssemblyName + "_Version_" + My.Application.Info.Version.ToString + "_" + Me.ToString + "_"

            ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name

            ' Error reporter shared from the main form; if it is Nothing, the Catch blocks in this
            ' class report nothing.
            objComOper = frmMain.objComOper

            ' Set the DB object
            objDB = inObjDB

            ' Set the DDSTranslation object
            objTranslation = inObjTranslation

            ' Created empty here so lookups in SetArmAndAlarmStatusFieldsFromCollection work even
            ' before GetAllExternalTableRecords has loaded any data.
            GalaxyControllersGroupsCollection = New Hashtable

            ' Create the DDSUtils class object
            objUtils = New DDSUtils(objComOper)

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name

            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Looks up ActionID in the parallel lists and, when found, returns that action's group ID,
    ''' controller ID and set/unset type through the ByRef arguments. The result signals success,
    ''' not whether the action is a Galaxy one: a non-Galaxy action returns True with outIsGalaxy
    ''' False and outExecuteGroupID "0", while outControllerID and outGalaxyActionSetUnsetEtcType
    ''' keep the caller's values. False means the lists were not loaded, the type code was unknown,
    ''' or an exception occurred.
    ''' </summary>
    Public Function SetExtraFieldsFromLists(ByVal ActionID As Long, _
                                        ByRef outExecuteGroupID As String, _
                                        ByRef outControllerID As Long, _
                                        ByRef outGalaxyActionSetUnsetEtcType As DDSAttachments.GalaxyActionTypes, _
                                        ByRef outIsGalaxy As Boolean) As Boolean

        Dim Index As Integer
        Dim Des4 As String

        Try
            Des4 = ""

            ' Initialize
            outExecuteGroupID = "0"
            outIsGalaxy = False

            messageDDSErrContext = My.Application.Info.AssemblyName + "_Version_" + My.Application.Info.Version.ToString + "_DDSModel_"

            ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name

            ' All four lists must exist, which needs PrepreGalaxyActionsExtraFields to have
            ' succeeded first; otherwise the error is sent and False returned without searching.
            If GalaxyActionsGroupIDList Is Nothing OrElse _
                GalaxyActionsControllerIDList Is Nothing OrElse _
                (GalaxySetUnsetEtcTypesList Is Nothing) OrElse _
                GalaxyActionsIDList Is Nothing Then
                objComOper.SendErrorToAm5("0", "Fatal Error: Galaxy Actions listarray are empty!", ddsErrContext)
                SetExtraFieldsFromLists = False
                Exit Function
            End If

            ' Check if it is a GALAXY command 
            Index = GalaxyActionsIDList.IndexOf(ActionID.ToString)

            ' IndexOf compares with Equals against the string form of ActionID, so list entries
            ' must be strings of the same text: ActionID 123 matches an entry "123" but not a
            ' numeric 123.
            If (Index < 0) Then
                ' Not Galaxy
                outIsGalaxy = False

                SetExtraFieldsFromLists = True

                ' Exit function
                Exit Function
            End If

            ' If GALAXY action has been found then assign the extra fields 
            outExecuteGroupID = GalaxyActionsGroupIDList(Index).ToString
            ' The same Index is used in the group, controller and type lists, relying on them
            ' being aligned; CLng throws on a non-numeric entry, which lands in the Catch.
            outControllerID = CLng(GalaxyActionsControllerIDList(Index))

            Des4 = GalaxySetUnsetEtcTypesList(Index).ToString

            ' Galaxy action types (Set, Unset, etc.)
            ' If GALAXY action has been found then assign the extra fields 
            outIsGalaxy = True

            ' Des4 is the action's type code as text. For example, "2" gives DoPartSet, and "7"
            ' converts but matches no case, so False is returned. A non-numeric value or one
            ' outside 0 to 255 makes CByte throw, which the Catch handles. outIsGalaxy is already
            ' True when an unknown code returns False.
            Select Case CByte(Des4)
                Case 0
                    outGalaxyActionSetUnsetEtcType = DDSAttachments.GalaxyActionTypes.DoUnset
                Case 1
                    outGalaxyActionSetUnsetEtcType = DDSAttachments.GalaxyActionTypes.DoSet
                Case 2
                    outGalaxyActionSetUnsetEtcType = DDSAttachments.GalaxyActionTypes.DoPartSet
                Case 3
                    outGalaxyActionSetUnsetEtcType = DDSAttachments.GalaxyActionTypes.DoSystemReset
                Case 4
                    outGalaxyActionSetUnsetEtcType = DDSAttachments.GalaxyActionTypes.DoAbortSet
                Case 5
                    outGalaxyActionSetUnsetEtcType = DDSAttachments.GalaxyActionTypes.DoForceSet
                Case Else
                    objComOper.SendErrorToAm5("0", "Fatal Error: not known Galaxy Action Type - Des4 = '" + Des4 + "' value in Action table", ddsErrContext)
                    SetExtraFieldsFromLists = False
                    ' Exit function
                    Exit Function
            End Select

            SetExtraFieldsFromLists = True
        Catch ex As Exception
            ' Reports only when objComOper exists; either way the function returns False, the
            ' default of its unassigned result.
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
                SetExtraFieldsFromLists = False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Loads the four parallel Galaxy action lists through objDB, filtered by
    ''' GALAXY_ACTION_TYPE_ID, and passes on its success flag. It must succeed before
    ''' SetExtraFieldsFromLists can resolve any action.
    ''' </summary>
    Public Function PrepreGalaxyActionsExtraFields() As Boolean
        Try
            messageDDSErrContext = My.Application.Info.AssemblyName + "_Version_" + My.Application.Info.Version.ToString + "_DDSModel_"

            ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name

            If Not objDB.GetGalaxyActionsExtraFields(GALAXY_ACTION_TYPE_ID, _
                                                GalaxyActionsGroupIDList, _
                                                GalaxyActionsControllerIDList, _
                                                GalaxySetUnsetEtcTypesList, _
                                                GalaxyActionsIDList) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ' If objComOper is Nothing the error goes unreported and the function still returns
            ' False by default.
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
                Return False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Finds the stored arm and alarm status for a controller/group pair in
    ''' GalaxyControllersGroupsCollection and converts the integer codes to enum values.
    ''' outGalaxyLastGrupArrivedEventDate is written only on a match; otherwise it keeps the
    ''' caller's value. Returns False only for an unknown code or an exception.
    ''' </summary>
    Public Function SetArmAndAlarmStatusFieldsFromCollection(ByVal ActionControllerID As Long, _
                                       ByVal ActionGroupID As Integer, _
                                       ByRef outGalaxyArmStatus As DDSAttachments.GalaxyArmStates, _
                                       ByRef outGalaxyAlarmStatus As DDSAttachments.GalaxyAlarmStates, _
                                       ByRef outGalaxyLastGrupArrivedEventDate As DateTime) As Boolean

        Dim ExternalCollectionValueStructureObject As Object

        Dim ActionExternalCollectionKeyStructure As ExternalCollectionKeyStructure
        Dim ActionExternalCollectionValueStructure As ExternalCollectionValueStructure

        Dim armStatus As Integer
        Dim alarmStatus As Integer

        Try
            messageDDSErrContext = My.Application.Info.AssemblyName + "_Version_" + My.Application.Info.Version.ToString + "_DDSModel_"

            ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name

            ' Initialize
            outGalaxyArmStatus = DDSAttachments.GalaxyArmStates.NotYetKnown
            outGalaxyAlarmStatus = DDSAttachments.GalaxyAlarmStates.NotYetKnown
            ' ****************************************************************
            ' Check first in the external collection for existing
            ' controllerID-groupID communicated by GRUP events
            ' ****************************************************************
            ActionExternalCollectionKeyStructure = Nothing
            ActionExternalCollectionValueStructure = Nothing

            ' The Hashtable matches structure keys by field values, so a newly built key with the
            ' same controllerID and groupID finds the entry stored by GetAllExternalTableRecords.
            ActionExternalCollectionKeyStructure.controllerID = ActionControllerID
            ActionExternalCollectionKeyStructure.groupID = ActionGroupID

            ' With an empty collection both states stay NotYetKnown and the function returns True.
            ' With a non-empty collection and no matching key, both states also stay NotYetKnown.
            If GalaxyControllersGroupsCollection.Count > 0 AndAlso GalaxyControllersGroupsCollection.Contains(ActionExternalCollectionKeyStructure) Then
                If GalaxyControllersGroupsCollection.Contains(ActionExternalCollectionKeyStructure) Then
                    ExternalCollectionValueStructureObject = GalaxyControllersGroupsCollection.Item(ActionExternalCollectionKeyStructure)
                    ActionExternalCollectionValueStructure = CType(ExternalCollectionValueStructureObject, ExternalCollectionValueStructure)

                    armStatus = ActionExternalCollectionValueStructure.armStatus
                    alarmStatus = ActionExternalCollectionValueStructure.alarmStatus
                    outGalaxyLastGrupArrivedEventDate = ActionExternalCollectionValueStructure.updateDate
                End If

                ' Example: a stored armStatus 1 and alarmStatus 4 give ArmSet and TimeLocked. An
                ' armStatus of 3 returns False before the alarm code is read, leaving
                ' outGalaxyAlarmStatus NotYetKnown.
                Select Case armStatus
                    Case 0
                        outGalaxyArmStatus = DDSAttachments.GalaxyArmStates.ArmUnset
                    Case 1
                        outGalaxyArmStatus = DDSAttachments.GalaxyArmStates.ArmSet
                    Case 2
                        outGalaxyArmStatus = DDSAttachments.GalaxyArmStates.ArmPartSet
                    Case Else
                        objComOper.SendErrorToAm5("0", "Fatal Error: not known armStatus = '" + CStr(armStatus) + "' value in ExternalGroupStatus table", ddsErrContext)
                        SetArmAndAlarmStatusFieldsFromCollection = False

                        ' Exit function
                        Exit Function
                End Select

                ' Only codes 0 to 4 are accepted; any other returns False after outGalaxyArmStatus
                ' has already been set.
                Select Case alarmStatus
                    Case 0
                        outGalaxyAlarmStatus = DDSAttachments.GalaxyAlarmStates.Normal
                    Case 1
                        outGalaxyAlarmStatus = DDSAttachments.GalaxyAlarmStates.Alarm
                    Case 2
                        outGalaxyAlarmStatus = DDSAttachments.GalaxyAlarmStates.ResetRequest
                    Case 3
                        outGalaxyAlarmStatus = DDSAttachments.GalaxyAlarmStates.ReadyToSet
                    Case 4
                        outGalaxyAlarmStatus = DDSAttachments.GalaxyAlarmStates.TimeLocked
                    Case Else
                        objComOper.SendErrorToAm5("0", "Fatal Error: not known alarmStatus = '" + CStr(alarmStatus) + "' value in ExternalGroupStatus table", ddsErrContext)
                        SetArmAndAlarmStatusFieldsFromCollection = False

                        ' Exit function
                        Exit Function
                End Select
            End If

            SetArmAndAlarmStatusFieldsFromCollection = True
        Catch ex As Exception
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
                SetArmAndAlarmStatusFieldsFromCollection = False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Reads every row of the externalGroupStatus table and adds each as a key/value pair to
    ''' GalaxyControllersGroupsCollection through objUtils.AddToCollection, which decides what
    ''' happens to a repeated controller/group pair. Returns True on success or on an empty table.
    ''' Returns False on an exception, such as a missing column or a DBNull in a converted column.
    ''' </summary>
    Public Function GetAllExternalTableRecords() As Boolean
        Dim ResultTable As DataTable
        Dim ActionExternalCollectionKeyStructure As ExternalCollectionKeyStructure
        Dim ActionExternalCollectionValueStructure As ExternalCollectionValueStructure

        Try
            messageDDSErrContext = My.Application.Info.AssemblyName + "_Version_" + My.Application.Info.Version.ToString + "_DDSModel_"

            ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name

            ResultTable = objDB.GetAllRecords(EXTERNAL_GROUP_STATUS_TABLE, "")

            If DDSGenericDB.IsDataTableEmpty(ResultTable) = True Then
                ' No rows to load.
                Return True
            End If

            ' One key structure and one value structure are refilled on every row and handed to
            ' AddToCollection.
            ActionExternalCollectionKeyStructure = New ExternalCollectionKeyStructure
            ActionExternalCollectionValueStructure = New ExternalCollectionValueStructure

            For count As Integer = 0 To ResultTable.Rows.Count - 1
                ActionExternalCollectionKeyStructure.controllerID = CType(ResultTable.Rows(count).Item("controllerID"), Long)
                ActionExternalCollectionKeyStructure.groupID = CType(ResultTable.Rows(count).Item("groupID"), Integer)
                ActionExternalCollectionValueStructure.armStatus = CType(ResultTable.Rows(count).Item("armStatus"), Integer)
                ActionExternalCollectionValueStructure.alarmStatus = CType(ResultTable.Rows(count).Item("alarmStatus"), Integer)
                ActionExternalCollectionValueStructure.updateDate = CType(ResultTable.Rows(count).Item("updateDate"), Date)

                objUtils.AddToCollection(GalaxyControllersGroupsCollection, ActionExternalCollectionKeyStructure, ActionExternalCollectionValueStructure)
            Next

            ' Once filled up the collection with external data skip DB access
            IsGalaxyCollectionAlreadyLoaded = True

            Return True
        Catch ex As Exception
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
                Return False
            End If
        Finally
            ActionExternalCollectionKeyStructure = Nothing
            ActionExternalCollectionValueStructure = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Chooses arm and alarm animation states for a Galaxy group symbol and, for text symbols,
    ''' writes the translated alarm label into the node. Both outputs start as NotYetKnown and stay
    ''' that way when frmMain.IsGalaxy is False.
    ''' </summary>
    Public Function SetGalaxyGroupArmAndAlarmAnimationState(ByVal GalaxyGroupArmState As DDSAttachments.GalaxyArmStates, _
                                                            ByVal GalaxyGroupAlarmState As DDSAttachments.GalaxyAlarmStates, _
                                                            ByVal GalaxyActiontype As DDSAttachments.GalaxyActionTypes, _
                                                            ByRef GalaxySymbolFullName As String, _
                                                            ByRef outGalaxyGroupArmAnimationState As DDSAttachments.GalaxyGroupArmAnimationStates, _
                                                            ByRef outGalaxyGroupAlarmAnimationState As DDSAttachments.GalaxyGroupAlarmAnimationStates, _
                                                            ByRef outNode As Syncfusion.Windows.Forms.Diagram.Node) As Boolean

        Try
            outGalaxyGroupArmAnimationState = DDSAttachments.GalaxyGroupArmAnimationStates.NotYetKnown
            outGalaxyGroupAlarmAnimationState = DDSAttachments.GalaxyGroupAlarmAnimationStates.NotYetKnown
            messageDDSErrContext = My.Application.Info.AssemblyName + "_Version_" + My.Application.Info.Version.ToString + "_DDSModel_"

            ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name

            ' If non-Galaxy configurator then SKIP animations on Galaxy groups state
            If Not frmMain.IsGalaxy Then
                Return True
            End If

            ' Set or Unset animations
            Select Case GalaxyGroupArmState
                ' The arm state animates only when the requested action matches the current state:
                ' ArmSet with DoSet gives Animate, while ArmSet with DoUnset gives NotAnimate.
                ' NotYetKnown and any other state fall to Case Else.
                Case DDSAttachments.GalaxyArmStates.ArmSet
                    If GalaxyActiontype = DDSAttachments.GalaxyActionTypes.DoSet Then
                        outGalaxyGroupArmAnimationState = DDSAttachments.GalaxyGroupArmAnimationStates.Animate
                    Else
                        outGalaxyGroupArmAnimationState = DDSAttachments.GalaxyGroupArmAnimationStates.NotAnimate
                    End If
                Case DDSAttachments.GalaxyArmStates.ArmUnset
                    If GalaxyActiontype = DDSAttachments.GalaxyActionTypes.DoUnset Then
                        outGalaxyGroupArmAnimationState = DDSAttachments.GalaxyGroupArmAnimationStates.Animate
                    Else
                        outGalaxyGroupArmAnimationState = DDSAttachments.GalaxyGroupArmAnimationStates.NotAnimate
                    End If
                Case DDSAttachments.GalaxyArmStates.ArmPartSet
                    If GalaxyActiontype = DDSAttachments.GalaxyActionTypes.DoPartSet Then
                        outGalaxyGroupArmAnimationState = DDSAttachments.GalaxyGroupArmAnimationStates.Animate
                    Else
                        outGalaxyGroupArmAnimationState = DDSAttachments.GalaxyGroupArmAnimationStates.NotAnimate
                    End If
                Case Else
                    outGalaxyGroupArmAnimationState = DDSAttachments.GalaxyGroupArmAnimationStates.NotAnimate
            End Select

            ' Case-sensitive substring test on the symbol name; a Nothing name throws, so the
            ' function returns False through the Catch.
            If GalaxySymbolFullName.Contains("TextNode") Then
                ' The real time with txt associated
                Select Case GalaxyGroupAlarmState
                    Case DDSAttachments.GalaxyAlarmStates.Normal
                        outGalaxyGroupAlarmAnimationState = DDSAttachments.GalaxyGroupAlarmAnimationStates.Normal
                        ' The cast throws if outNode is not a TextNode, which the Catch turns into
                        ' a False result after the alarm animation state has already been set.
                        CType(outNode, Syncfusion.Windows.Forms.Diagram.TextNode).Text = objTranslation.GALAXY_ALARM_STATE_NORMAL
                    Case DDSAttachments.GalaxyAlarmStates.Alarm
                        outGalaxyGroupAlarmAnimationState = DDSAttachments.GalaxyGroupAlarmAnimationStates.Alarm
                        CType(outNode, Syncfusion.Windows.Forms.Diagram.TextNode).Text = objTranslation.GALAXY_ALARM_STATE_ALARM
                    Case DDSAttachments.GalaxyAlarmStates.ResetRequest
                        outGalaxyGroupAlarmAnimationState = DDSAttachments.GalaxyGroupAlarmAnimationStates.ResetRequest
                        CType(outNode, Syncfusion.Windows.Forms.Diagram.TextNode).Text = objTranslation.GALAXY_ALARM_STATE_RESET_REQUEST
                    Case DDSAttachments.GalaxyAlarmStates.ReadyToSet
                        outGalaxyGroupAlarmAnimationState = DDSAttachments.GalaxyGroupAlarmAnimationStates.ReadyToSet
                        CType(outNode, Syncfusion.Windows.Forms.Diagram.TextNode).Text = objTranslation.GALAXY_ALARM_STATE_READY_SET
                    Case DDSAttachments.GalaxyAlarmStates.TimeLocked
                        outGalaxyGroupAlarmAnimationState = DDSAttachments.GalaxyGroupAlarmAnimationStates.TimeLocked
                        CType(outNode, Syncfusion.Windows.Forms.Diagram.TextNode).Text = objTranslation.GALAXY_ALARM_STATE_TIME_LOCK
                    ' An unlisted alarm state, including NotYetKnown, leaves the node text
                    ' unchanged.
                    Case Else
                        outGalaxyGroupAlarmAnimationState = DDSAttachments.GalaxyGroupAlarmAnimationStates.NoAnimate
                End Select
            Else
                ' Non-text symbols get no alarm animation, and their node is not touched.
                outGalaxyGroupAlarmAnimationState = DDSAttachments.GalaxyGroupAlarmAnimationStates.NoAnimate
            End If

            Return True
        Catch ex As Exception
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
                Return False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Hashtable key for a controller/group pair; as a structure it compares and hashes by its
    ''' field values, which SetArmAndAlarmStatusFieldsFromCollection relies on.
    ''' </summary>
    Public Structure ExternalCollectionKeyStructure
        Dim controllerID As Long
        Dim groupID As Integer
    End Structure


    ' Used in lastGrup collection
    Public Structure ExternalCollectionValueStructure
        ''' <summary>
        ''' Holds raw integer codes; SetArmAndAlarmStatusFieldsFromCollection accepts only armStatus
        ''' 0 to 2 and alarmStatus 0 to 4.
        ''' </summary>
        Dim armStatus As Integer
        Dim alarmStatus As Integer
        Dim updateDate As DateTime
    End Structure

End Class
