' Persists and restores the map view for the main form and drives the map diagram's redraw, zoom
' visibility, tools and alarm attachments. Saving runs from SaveUserProfile: it writes the layer
' checkboxes, the overview viewport and the last map ID to USERS_PROFILE, then calls
' SaveMapPropertiesInMapTable to write the same viewport to the Map row. Both writes get their
' viewport fields from PrepareOverviewFieldsListForUpdate. Loading and refreshing wrap their work
' in diagram1.BeginUpdate/EndUpdate and reapply the saved map properties once painting resumes.
' Every method records its name in the shared weldavikErrContext field and sends exceptions to
' objComOper.SendErrorToAm5, using the HRESULT from Marshal.GetHRForException as the code.
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Data.SqlClient
Imports System.Convert
Imports System.Collections.ObjectModel
Imports System.Drawing.Drawing2D
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports DotNetTools
Imports DotNetTools.Utilities
Imports System.Collections.Generic
Imports Syncfusion.Windows.Forms.Diagram

Partial Public Class frmMain
    Inherits Form

#Region "Private Methods:"

#Region "Drop & Paste Node Methods"

    ''' <summary>
    ''' Writes the current magnification and overview viewport into the Map row keyed by MapID. It
    ''' writes nothing when the map's saved record is missing, or when the live values already equal
    ''' those held by objMapDiagram.
    ''' </summary>
    Private Sub SaveMapPropertiesInMapTable(ByVal MapID As Long)

        ' weldavikErrContext is a form-wide field that other methods overwrite, so it is set first
        ' here so that any failure below reports this method's name.
        Try
            'Prepare a strong message to send the Am5 in case of error
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            Dim tblMapsAttributes As New DataTable
            Dim FoundSavedMapRecord As Boolean
            ' Besides returning whether a saved record exists for MapID, this call receives
            ' tblMapsAttributes and may add the overview columns to the map data. When it returns
            ' False, nothing is written.
            FoundSavedMapRecord = objUserProfile.AddOverviewColumnsToMapIfRequired(tblMapsAttributes, MapID)
            If FoundSavedMapRecord = False Then
                Return
            End If

            With objMapDiagram
                ' The combo text holds a percentage such as "150%". Removing "%" leaves "150", and
                ' CType turns it into 150. If the text is not numeric, the conversion throws and
                ' the Catch below reports it. The update is skipped only if all five values match.
                If .DiagramMagnification = CType(cboMagnification.TextBoxValue.Replace("%", ""), Long) _
                                AndAlso .ViewportTop = CType(overviewControl1.ViewportBounds.Y, Long) _
                                AndAlso .ViewportLeft = CType(overviewControl1.ViewportBounds.X, Long) _
                                AndAlso .ViewportWidth = CType(overviewControl1.ViewportBounds.Width, Long) _
                                AndAlso .ViewportHeight = CType(overviewControl1.ViewportBounds.Height, Long) Then

                    Return
                End If
            End With

            Dim OvervirewArrListAttribsForUpdate As New ArrayList
            Dim OvervirewArrListAttribsNewValues As New ArrayList
            Dim OvervirewArrListSavedAttribTypes As New ArrayList
            ' The three lists are filled in parallel. The entry at index i in each list gives one
            ' column's name, its new value and its type name for UpdateByKey.
            If PrepareOverviewFieldsListForUpdate(OvervirewArrListAttribsForUpdate, OvervirewArrListAttribsNewValues, OvervirewArrListSavedAttribTypes) = False Then
                objComOper.SendErrorToAm5("0", "Fields List prepration failure!", weldavikErrContext)
                Return
            End If
            Dim objDBapi As New DDSDB

            Dim affectedRawsCounter As Long
            ' UpdateByKey writes the listed columns to the row of table "Map" whose "ID" column,
            ' of type "Long", equals MapID. The value 1 and affectedRawsCounter appear to give the
            ' expected row count and receive the actual count.
            If objDBapi.UpdateByKey("Map", "ID", "Long", MapID.ToString, OvervirewArrListAttribsForUpdate, OvervirewArrListSavedAttribTypes, OvervirewArrListAttribsNewValues, Nothing, Nothing, Nothing, 1, affectedRawsCounter, Nothing, False) = False Then
                objComOper.SendErrorToAm5("0", "Map table updating overview fields Failure!", weldavikErrContext)
                Return
            End If

        Catch ex As Exception
            ' The HRESULT of the exception becomes the error code passed to the error sink, and
            ' the message text follows it.
            Dim hr As Integer
            hr = Marshal.GetHRForException(ex)
            objComOper.SendErrorToAm5(hr.ToString, "Fatal Error:" & ex.Message, weldavikErrContext)

        End Try

    End Sub

    ''' <summary>
    ''' Appends five entries to each of the three ByRef lists: Diagram_Magnification, Overview_Top,
    ''' Overview_Left, Overview_Height and Overview_Width, all typed "Long". It adds to the lists
    ''' without clearing them, so callers can put their own fields first. It returns True on success
    ''' and False when any conversion throws. In that case the lists may already hold some entries.
    ''' </summary>
    Private Function PrepareOverviewFieldsListForUpdate(ByRef arrListFieldsNameToBeUpdated As ArrayList, ByRef arrListNewValues As ArrayList, ByRef arrListFieldsType As ArrayList) As Boolean

        Try

            arrListFieldsNameToBeUpdated.Add("Diagram_Magnification")
            ' The magnification is read from the combo's text, so "75%" is stored as 75. The four
            ' viewport values are read from the overview control's current viewport rectangle.
            arrListNewValues.Add(CType(cboMagnification.TextBoxValue.Replace("%", ""), Long))
            arrListFieldsType.Add("Long")

            arrListFieldsNameToBeUpdated.Add("Overview_Top")
            arrListNewValues.Add(CType(overviewControl1.ViewportBounds.Y, Long))
            arrListFieldsType.Add("Long")

            arrListFieldsNameToBeUpdated.Add("Overview_Left")
            arrListNewValues.Add(CType(overviewControl1.ViewportBounds.X, Long))
            arrListFieldsType.Add("Long")

            arrListFieldsNameToBeUpdated.Add("Overview_Height")
            arrListNewValues.Add(CType(overviewControl1.ViewportBounds.Height, Long))
            arrListFieldsType.Add("Long")

            arrListFieldsNameToBeUpdated.Add("Overview_Width")
            arrListNewValues.Add(CType(overviewControl1.ViewportBounds.Width, Long))
            arrListFieldsType.Add("Long")

            ' This result is only reached after all fifteen Add calls have succeeded.
            PrepareOverviewFieldsListForUpdate = True

        Catch ex As Exception
            'Prepare a strong message to send the Am5 in case of error
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            Dim hr As Integer
            hr = Marshal.GetHRForException(ex)
            objComOper.SendErrorToAm5(hr.ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            PrepareOverviewFieldsListForUpdate = False

        End Try

    End Function

    ''' <summary>
    ''' Saves the user's view settings. When a USERS_PROFILE row exists for AppUserID, it updates
    ''' that row, and then the current map's row through SaveMapPropertiesInMapTable. When no row
    ''' exists, it inserts a new profile holding only four layer flags.
    ''' </summary>
    Private Sub SaveUserProfile()
        Try
            Dim objDBapi As New DDSDB

            'Prepare a strong message to send the Am5 in case of error
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            ' A non-Nothing result from GetByKey is taken as proof that the profile row exists,
            ' and the method then takes the update path.
            If objDBapi.GetByKey("USERS_PROFILE", "User_ID", "Long", AppUserID.ToString, 1, True, Nothing, False) IsNot Nothing Then
                Dim arrListFieldsNameToBeUpdated As New ArrayList
                Dim arrListSavedAttribTypes As New ArrayList
                Dim arrListNewValues As New ArrayList
                Dim i As Integer
                'Fixing webid cr=36977
                For i = 0 To lstvLayers.Items.Count - 1
                    ' Each layer item's checkbox adds one Byte value, 1 or 0. The item's Tag holds
                    ' its layer type, and the Select below turns that type into the matching
                    ' column name.
                    arrListNewValues.Add(CByte(IIf(lstvLayers.Items(i).Checked, 1, 0)))
                    Select Case CType(lstvLayers.Items(i).Tag, Long)
                        Case WELDAVIKLayer.LayerTypes.Doors
                            arrListFieldsNameToBeUpdated.Add("Is_Doors_Layer_Visible")
                        Case WELDAVIKLayer.LayerTypes.Inputs
                            arrListFieldsNameToBeUpdated.Add("Is_Inputs_Layer_Visible")
                        Case WELDAVIKLayer.LayerTypes.Outputs
                            arrListFieldsNameToBeUpdated.Add("Is_Outputs_Layer_Visible")
                        Case WELDAVIKLayer.LayerTypes.Controllers
                            arrListFieldsNameToBeUpdated.Add("Is_Controllers_Layer_Visible")
                        Case WELDAVIKLayer.LayerTypes.Cameras
                            arrListFieldsNameToBeUpdated.Add("Is_Cameras_Layer_Visible")
                        Case WELDAVIKLayer.LayerTypes.Networks
                            arrListFieldsNameToBeUpdated.Add("Is_Networks_Layer_Visible")
                        ' A layer whose Tag matches none of the known layer types stops the whole
                        ' save, so no partial update is written.
                        Case Else
                            objComOper.SendErrorToAm5("0", "Layer Type Failure!", weldavikErrContext)
                            Return

                    End Select
                    arrListSavedAttribTypes.Add("Byte")
                Next

                ' The overview fields are appended after the layer flags. With six layers, for
                ' example, indexes 0 to 5 hold the layer flags and indexes 6 to 10 hold the
                ' viewport fields.
                If PrepareOverviewFieldsListForUpdate(arrListFieldsNameToBeUpdated, arrListNewValues, arrListSavedAttribTypes) = False Then
                    objComOper.SendErrorToAm5("0", "Fields List prepration failure!", weldavikErrContext)
                    Return
                End If
                ' The last-used map ID goes last, so a new profile load can reopen the same map.
                arrListFieldsNameToBeUpdated.Add("Last_Recently_Inused_Map_ID")
                arrListNewValues.Add(objMapDiagram.MapID)
                arrListSavedAttribTypes.Add("Long")
                Dim affectedRawsCounter As Long
                If objDBapi.UpdateByKey("USERS_PROFILE", "User_ID", "Long", AppUserID.ToString, arrListFieldsNameToBeUpdated, arrListSavedAttribTypes, arrListNewValues, Nothing, Nothing, Nothing, 1, affectedRawsCounter, Nothing, False) = False Then
                    objComOper.SendErrorToAm5("0", "Layer Type Failure!", weldavikErrContext)
                    Return
                End If

                ' The Map table is updated only after the profile update has succeeded.
                SaveMapPropertiesInMapTable(objMapDiagram.MapID)
            Else

                ' The first four list items are read by position, not by their Tag. If the list
                ' holds fewer than four items, indexing throws, and the Catch below reports it.
                objDBapi.InsertNewUserProfile(AppUserID, IIf(lstvLayers.Items(0).Checked, 1, 0), IIf(lstvLayers.Items(1).Checked, 1, 0), IIf(lstvLayers.Items(2).Checked, 1, 0), IIf(lstvLayers.Items(3).Checked, 1, 0))

            End If

        Catch ex As Exception
            Dim hr As Integer
            hr = Marshal.GetHRForException(ex)
            objComOper.SendErrorToAm5(hr.ToString, "Fatal Error:" & ex.Message, weldavikErrContext)

        End Try
    End Sub

    ''' <summary>
    ''' Loads the form icon and replaces fixed slots in several image lists and context menus with
    ''' files from the Media\Bin folder under objIni.DbsFolder. The slot indexes must match the
    ''' order of the designer's items.
    ''' </summary>
    Private Sub LoadIcons()

        ' Any failure, such as a missing file, is swallowed silently. The assignments after the
        ' failing line are skipped, and those controls keep their designer images.
        Try

            Icon = New Icon(objIni.DbsFolder & "\Media\Bin\211_ActiveAlarme.ico")
            ilAm5.Images(0) = Image.FromFile(objIni.DbsFolder & "\Media\Bin\1195_AcknowledgeAlarms.ico")
            ilAm5.Images(1) = Image.FromFile(objIni.DbsFolder & "\Media\Bin\1196_ActiveAlarms.ico")
            ilAm5.Images(2) = Image.FromFile(objIni.DbsFolder & "\Media\Bin\1021_SelectLastAlarm.png")
            ilAm5.Images(4) = Image.FromFile(objIni.DbsFolder & "\Media\Bin\1003_Refresh16.png")


            imglBarItems.Images(7) = Image.FromFile(objIni.DbsFolder & "\Media\Bin\9000_Select.PNG")
            imglBarItems.Images(6) = Image.FromFile(objIni.DbsFolder & "\Media\Bin\9001_Pan.PNG")
            imglBarItems.Images(8) = Image.FromFile(objIni.DbsFolder & "\Media\Bin\9002_Zoom.png")
            imglBarItems.Images(3) = Image.FromFile(objIni.DbsFolder & "\Media\Bin\1024_ConfirmAll.png")


            ilstLayers.Images(3) = Image.FromFile(objIni.DbsFolder & "\Media\Bin\9003_Layer_Door.ico")
            ilstLayers.Images(5) = Image.FromFile(objIni.DbsFolder & "\Media\Bin\9004_Layer_Output.ico")
            ilstLayers.Images(6) = Image.FromFile(objIni.DbsFolder & "\Media\Bin\9005_Layer_Input.ico")
            ilstLayers.Images(2) = Image.FromFile(objIni.DbsFolder & "\Media\Bin\9006_Camera.ico")

            CType(DoorContextMenuStrip, ToolStrip).Items(0).Image = Image.FromFile(objIni.DbsFolder & "\Media\Bin\1022_Acknowledge.png")
            CType(DoorContextMenuStrip, ToolStrip).Items(1).Image = Image.FromFile(objIni.DbsFolder & "\Media\Bin\1023_Confirm.png")

            CType(DoorContextMenuStrip, ToolStrip).Items(3).Image = Image.FromFile(objIni.DbsFolder & "\Media\Bin\1033_DeactivateInput.png")
            CType(DoorContextMenuStrip, ToolStrip).Items(4).Image = Image.FromFile(objIni.DbsFolder & "\Media\Bin\1032_ActivateInput.png")
            CType(DoorContextMenuStrip, ToolStrip).Items(12).Image = Image.FromFile(objIni.DbsFolder & "\Media\Bin\932_OpenReader.png")

            CType(InputContextMenuStrip, ToolStrip).Items(0).Image = Image.FromFile(objIni.DbsFolder & "\Media\Bin\1022_Acknowledge.png")
            ' This line reuses the Image object already loaded into the door menu, so the file is
            ' not read again.
            CType(InputContextMenuStrip, ToolStrip).Items(1).Image = CType(DoorContextMenuStrip, ToolStrip).Items(1).Image
            CType(InputContextMenuStrip, ToolStrip).Items(3).Image = Image.FromFile(objIni.DbsFolder & "\Media\Bin\1033_DeactivateInput.png")
            CType(InputContextMenuStrip, ToolStrip).Items(4).Image = Image.FromFile(objIni.DbsFolder & "\Media\Bin\1032_ActivateInput.png")
            CType(InputContextMenuStrip, ToolStrip).Items(6).Image = Image.FromFile(objIni.DbsFolder & "\Media\Bin\933_OpenInput.png")


            CType(OutputContextMenuStrip, ToolStrip).Items(6).Image = Image.FromFile(objIni.DbsFolder & "\Media\Bin\936_OpenOutput.png")

            CType(GridContextMenuStrip, ToolStrip).Items(0).Image = Image.FromFile(objIni.DbsFolder & "\Media\Bin\1022_Acknowledge.png")
            CType(GridContextMenuStrip, ToolStrip).Items(1).Image = CType(DoorContextMenuStrip, ToolStrip).Items(1).Image
            CType(GridContextMenuStrip, ToolStrip).Items(3).Image = Image.FromFile(objIni.DbsFolder & "\Media\Bin\1032_ActivateInput.png")
            CType(GridContextMenuStrip, ToolStrip).Items(4).Image = Image.FromFile(objIni.DbsFolder & "\Media\Bin\1033_DeactivateInput.png")
            CType(GridContextMenuStrip, ToolStrip).Items(6).Image = Image.FromFile(objIni.DbsFolder & "\Media\Bin\933_OpenInput.png")

            CType(MapContextMenuStrip, ToolStrip).Items(0).Image = Image.FromFile(objIni.DbsFolder & "\Media\Bin\1031_JumpMap.png")
            CType(MapContextMenuStrip, ToolStrip).Items(2).Image = Image.FromFile(objIni.DbsFolder & "\Media\Bin\1026_Map.png")

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Repaints the diagram. It also detaches and reattaches the overview so that the overview
    ''' redraws from the current diagram, but only while the overview is visible.
    ''' </summary>
    Private Sub RefreshDiagram()

        Try
            diagram1.Refresh()
            'Self Refreshing Overview
            If overviewControl1.Visible Then
                overviewControl1.DetachDiagram()
                overviewControl1.Diagram = diagram1
            End If

        Catch ex As Exception
            'Prepare a strong message to send the Am5 in case of error
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            Dim hr As Integer
            hr = Marshal.GetHRForException(ex)
            objComOper.SendErrorToAm5(hr.ToString, "Fatal Error:" & ex.Message, weldavikErrContext)

        End Try

    End Sub

    ''' <summary>
    ''' Finds the model node whose SymbolPositionTagID equals the database ID stored in the diagram
    ''' node's Tag. It returns the first match. It returns Nothing when there is no match, or when
    ''' the Tag cannot be converted to Long.
    ''' </summary>
    Private Function GetSelectedWELDAVIKNode(ByVal SelectedNode As Node) As WELDAVIKNode
        Try
            Dim SelectedDatabaseID As Long = CType(SelectedNode.Tag(), Long)
            Dim weldavikNodeName As String = CType(SelectedNode.Name, String).Replace("_CLOSE", "")
            For Each weldavikNode As WELDAVIKNode In weldavikModel.weldavikNodes
                With weldavikNode
                    If .SymbolPositionTagID = SelectedDatabaseID Then
                        Return weldavikNode
                    End If
                End With
            Next weldavikNode

        Catch ex As Exception
            'Prepare a strong message to send the Am5 in case of error
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            Dim hr As Integer
            hr = Marshal.GetHRForException(ex)
            objComOper.SendErrorToAm5(hr.ToString, "Fatal Error:" & ex.Message, weldavikErrContext)

        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Matches only on NodePositionID against SymbolPositionTagID and returns the first such node.
    ''' It returns Nothing when no node matches or when the loop throws.
    ''' </summary>
    Private Function GetSelectedWELDAVIKNodeByNameAndID(ByVal weldavikNodeName As String, ByVal NodePositionID As Long) As WELDAVIKNode
        Try

            For Each weldavikNode As WELDAVIKNode In weldavikModel.weldavikNodes
                With weldavikNode
                    If .SymbolPositionTagID = NodePositionID Then
                        Return weldavikNode
                    End If
                End With
            Next weldavikNode

        Catch ex As Exception
            'Prepare a strong message to send the Am5 in case of error
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            Dim hr As Integer
            hr = Marshal.GetHRForException(ex)
            objComOper.SendErrorToAm5(hr.ToString, "Fatal Error:" & ex.Message, weldavikErrContext)

        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Builds the map diagram and layer diagram for the current user, fills the maps combo and
    ''' loads the diagram with its background. It returns True only if the load succeeds. An
    ''' exception leaves the result at its default of False.
    ''' </summary>
    Private Function HandleMapsDiagramAndLayers() As Boolean
        Try
            'Prepare a strong message to send the Am5 in case of error
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' Painting is suspended during the build. The Finally block always calls EndUpdate, so
            ' painting resumes even when the build fails or returns early.
            diagram1.BeginUpdate()
            With objUserProfile
                Dim LastMapID As Long = WELDAVIKMapDiagram.GetDefaultMapID()
                ' A default map ID of 0 means no map image is configured. In that case the diagram
                ' object is built in its empty-diagram mode, with False and 0, but it still
                ' receives the user's last-used map ID.
                If LastMapID = 0 Then 'i.e no any map iamge is configured
                    'Default Jump depend on Empty Diagram
                    objMapDiagram = New WELDAVIKMapDiagram(False, 0, .LastRecentlyInusedMapID, IsMultiSite, UserSocsArrList, UserModesArrList, UserServersArrList, SitesArrList)
                Else
                    objMapDiagram = New WELDAVIKMapDiagram(True, LastMapID, .LastRecentlyInusedMapID, IsMultiSite, UserSocsArrList, UserModesArrList, UserServersArrList, SitesArrList)
                End If
            End With


            objLayerDiagram = New WELDAVIKLayerDiagram(diagram1)
            ' The combo must be filled before LoadDiagramAndSetBackground, which runs next.
            FillMapsCombo()

            If LoadDiagramAndSetBackground(True) = False Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Dim hr As Integer
            hr = Marshal.GetHRForException(ex)
            objComOper.SendErrorToAm5(hr.ToString, "Fatal Error:" & ex.Message, weldavikErrContext)

        Finally
            Try
                diagram1.EndUpdate()
                ' The saved magnification and viewport are applied only after EndUpdate, once
                ' painting has resumed. This step also runs when loading failed.
                SetMapPropertiesByDBSavedValues(True)
            Catch ex As Exception
                'Prepare a strong message to send the Am5 in case of error
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

                Dim hr As Integer
                hr = Marshal.GetHRForException(ex)
                objComOper.SendErrorToAm5(hr.ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End Try

        End Try

    End Function

    ''' <summary>
    ''' Reloads the map selected in biComboMaps, with painting suspended. Painting resumes in
    ''' Finally, and then the saved view properties are reapplied with False.
    ''' </summary>
    Private Sub RefreshMap()
        Try
            'Prepare a strong message to send the Am5 in case of error
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            diagram1.BeginUpdate()

            ''Do ReAssign Symbol Positions Using stored names collection
            Dim weldavikCollection As New WELDAVIKCollection
            ' The symbol-names collection is rebuilt from the database before the map is reloaded,
            ' so that LoadAnotherMap places symbols from fresh names rather than stale ones.
            dbSymbolNamesCollection = Nothing
            dbSymbolNamesCollection = weldavikCollection.CreateDBSymbolNamesCollection
            LoadAnotherMap(biComboMaps.TextBoxValue, False)

        Catch ex As Exception
            Dim hr As Integer
            hr = Marshal.GetHRForException(ex)
            objComOper.SendErrorToAm5(hr.ToString, "Fatal Error:" & ex.Message, weldavikErrContext)

        Finally
            Try
                diagram1.EndUpdate()
                SetMapPropertiesByDBSavedValues(False)

            Catch ex As Exception
                Dim hr As Integer
                hr = Marshal.GetHRForException(ex)
                objComOper.SendErrorToAm5(hr.ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End Try

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Prepares one node's animation objects and alarm attachments to match its current states,
    ''' then makes its open/close symbol visible for door, input and output symbols.
    ''' </summary>
    Private Sub PrepareAttachments(ByRef ddsnode1 As WELDAVIKNode)
        Try
            Dim isAlarmCurrentlyAnimated As Boolean = False

            With ddsnode1
                ' Only the states Forced, LeftOpenTooLong and Acknowledged count as an animated
                ' alarm.
                isAlarmCurrentlyAnimated = (.AlarmAnimationState = WELDAVIKAttachments.AlarmAnimationStates.Forced _
                                OrElse .AlarmAnimationState = WELDAVIKAttachments.AlarmAnimationStates.LeftOpenTooLong _
                                OrElse .AlarmAnimationState = WELDAVIKAttachments.AlarmAnimationStates.Acknowledged)

                'Create Animations Instances if Symbol Does not has an animation created yet
                If .objAnimation Is Nothing _
                    AndAlso (IsGalaxy OrElse isAlarmCurrentlyAnimated OrElse .OpenCloseState = WELDAVIKAttachments.OpenCloseStates.Open _
                            OrElse .RelayAnimationState = WELDAVIKAttachments.RelayAnimationStates.RelayOn _
                            OrElse .RelayAnimationState = WELDAVIKAttachments.RelayAnimationStates.RelayAlwaysOpen _
                            OrElse .RelayAnimationState = WELDAVIKAttachments.RelayAnimationStates.RelayAlwaysClosed _
                            OrElse .CommunicationAnimationState = WELDAVIKAttachments.CommunicationAnimationStates.CommError _
                            OrElse .CommunicationAnimationState = WELDAVIKAttachments.CommunicationAnimationStates.NotActive) Then

                    weldavikModel.CreateObjAppendSymbol(ddsnode1)
                End If

                'Initialize the alarm animation and Attach it to the corresponsing node
                If isAlarmCurrentlyAnimated Then
                    ' Alarm attachments are created and recorded only for door and input symbols.
                    ' An animated alarm on any other symbol type adds nothing here.
                    If .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Door OrElse .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Input Then
                        weldavikModel.CreateDDSNodeAlarmAttachments(ddsnode1, objAttachments)
                        If isAlarmCurrentlyAnimated Then
                            InsertAlarmedAttachmentsIntoArrList(ddsnode1)

                        End If
                    End If
                End If

                If .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Door OrElse .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Input _
                                        OrElse .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Output Then
                    .SetOpenOrCloseSymbolVisibility(True)
                    If .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Input Then
                    End If
                End If

            End With

        Catch ex As Exception
            'Prepare a strong message to send the Am5 in case of error
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            Dim hr As Integer
            hr = Marshal.GetHRForException(ex)
            objComOper.SendErrorToAm5(hr.ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides each node's symbol according to a zoom text such as "200%", which is passed
    ''' to every node as the number 200. It does nothing when either the combo text or the argument
    ''' is Nothing or empty.
    ''' </summary>
    Private Sub ControlDiagramVisibilityByZoomValue(ByVal Magnification As String)
        ' This records whether BeginUpdate was called here, so that Finally calls EndUpdate only
        ' in that case and never ends an update that was started elsewhere.
        Dim updateBegun As Boolean = False
        Try
            'Prepare a Default message to send the Am5 in case of error
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            If cboMagnification.TextBoxValue Is Nothing OrElse cboMagnification.TextBoxValue = "" Then
                Return
            End If
            If Magnification Is Nothing OrElse Magnification = "" Then
                Return
            End If

            ' Painting is suspended only when shouldSuspendPainting is set; the Finally block
            ' ends it only when it was begun here.
            If shouldSuspendPainting Then
                diagram1.BeginUpdate()
                updateBegun = True
            End If

            ' A value that is not numeric throws here. Because painting may already be suspended,
            ' the Finally block still balances it.
            Dim NewZoomLevel As Long = CType(Magnification.Replace("%", ""), Long)

            For Each weldavikNode As WELDAVIKNode In weldavikModel.weldavikNodes
                weldavikNode.ControlSymbolVisibilityByZoomValue(NewZoomLevel)

            Next weldavikNode

        Catch ex As Exception
            Dim hr As Integer
            hr = Marshal.GetHRForException(ex)
            objComOper.SendErrorToAm5(hr.ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
            Try
                If updateBegun Then
                    diagram1.EndUpdate()
                End If

            Catch ex As Exception
                Dim hr As Integer
                hr = Marshal.GetHRForException(ex)
                objComOper.SendErrorToAm5(hr.ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End Try

        End Try

    End Sub

    ''' <summary>
    ''' Passes the tool name to the diagram controller. A failure there is reported to the error
    ''' sink instead of being raised.
    ''' </summary>
    Private Sub SetActiveTool(ByVal toolName As String)
        Try
            'Set the current Tool
            diagram1.Controller.ActivateTool(toolName)

        Catch ex As Exception
            'Prepare a strong message to send the Am5 in case of error
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            Dim hr As Integer
            hr = Marshal.GetHRForException(ex)
            objComOper.SendErrorToAm5(hr.ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Closes any open context menus first. It handles the user's record selection only if
    ''' LoadAlarmedDiagramIfExists reports that an alarmed diagram was loaded.
    ''' </summary>
    Private Sub TryJumpToAnotherMap(ByVal IsRecordClickedByUser As Boolean)
        Try

            CloseAllContextsMenu()
            If LoadAlarmedDiagramIfExists() Then
                HandleUserRecordSelection(IsRecordClickedByUser, True, False)
            End If


        Catch ex As Exception
            'Prepare a strong message to send the Am5 in case of error
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            Dim hr As Integer
            hr = Marshal.GetHRForException(ex)
            objComOper.SendErrorToAm5(hr.ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the diagram's first layer holds at least one item. Otherwise, and after
    ''' any exception, the function ends without an explicit Return and so gives its default of
    ''' False.
    ''' </summary>
    Private Function IsExistsAlarmedSymbolInCurrentMap() As Boolean
        Try
            If diagram1.Model.Layers.Item(0).Count > 0 Then
                Return True
            End If
        Catch ex As Exception
            'Prepare a strong message to send the Am5 in case of error
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            Dim hr As Integer
            hr = Marshal.GetHRForException(ex)
            objComOper.SendErrorToAm5(hr.ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

#End Region  'Private Methods:

End Class
