' Handles the toolbar, context-menu, zoom, search and alarm-grid events of the main form that
' shows the diagram map. Every handler reports errors the same way: it builds ddsErrContext from
' messageDDSErrContext plus its own method name, then sends the exception's HRESULT and message
' through objComOper.SendErrorToAm5. Zoom state is shared across diagram1.View.Magnification,
' trackBarExZoom and cboMagnification, and the helpers keep these three in step. Search runs in a
' chain: choosing a search type loads candidate names into cboSearchName's auto-complete source,
' typing filters that list, and the search button or a long enough name runs SearchSymbol.
' TestAm5Connectivity runs a timestamp-driven probe and a failure dialog.
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Diagram
Imports Syncfusion.Windows.Forms

Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Auto-select state is encoded in userSelectedInputID: -1 while auto-select is on and 0 once
    ''' it is off. The checked state is flipped before the tooltip and the branch run, so both act
    ''' on the new state. The grid's sort handler calls this method to switch auto-select off.
    ''' </summary>
    Private Sub biAutoSelectLastAlarm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles biAutoSelectLastAlarm.Click
        Try
            biAutoSelectLastAlarm.Checked = Not biAutoSelectLastAlarm.Checked
            ShowLastAlarmSelectionTooltip()
            If biAutoSelectLastAlarm.Checked Then
                userSelectedInputID = -1
            Else
                userSelectedInputID = 0
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
    Private Sub biRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biRefresh.Click
        Try
            ' The map is redrawn first, then the layer cleanup runs, and only then
            ' AskXMLSAndAnimateSymbols re-animates, so the animation is applied to the cleaned
            ' layers. The dash lines mark the start and end of the refresh in the log file.
            RefreshMap()
            objLogFile.WriteDashLineToTextFile()
            If Not objLayerDiagram Is Nothing Then
                objLayerDiagram.CleanWELDAVIKLayers()
            End If
            AskXMLSAndAnimateSymbols()

            objLogFile.WriteDashLineToTextFile()
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' With no alarm records, setting e.Cancel stops the menu from appearing at all. With records,
    ''' SetSelectedRowFields fills selectedRowAlarmValue from the selected row, and that value picks
    ''' the animation state passed to PrepareInputContextMenu.
    ''' </summary>
    Private Sub GridContextMenuStrip_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles GridContextMenuStrip.Opening
        Try
            If gridAlarms.Table.Records.Count > 0 Then
                Dim selectedRowAlarmAnimationState As DDSAttachments.AlarmAnimationStates
                SetSelectedRowFields()

                ' Only "0" (Forced) and "1" (Acknowledged) are mapped. Any other value is reported
                ' and the handler returns without calling PrepareInputContextMenu and without
                ' setting e.Cancel.
                Select Case selectedRowAlarmValue
                    Case "0"
                        selectedRowAlarmAnimationState = DDSAttachments.AlarmAnimationStates.Forced
                    Case "1"
                        selectedRowAlarmAnimationState = DDSAttachments.AlarmAnimationStates.Acknowledged
                    Case Else
                        ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
                        objComOper.SendErrorToAm5("0", "Unknown alarm value!", ddsErrContext)
                        Exit Sub
                End Select
                PrepareInputContextMenu(GridContextMenuStrip, True, selectedRowAlarmAnimationState)
            Else
                e.Cancel = True
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Closes all nine context-menu strips. They are closed in order inside a single Try, so an
    ''' exception from one Close skips the strips after it.
    ''' </summary>
    Private Sub CloseAllContextsMenu()
        Try
            InputContextMenuStrip.Close()
            DoorContextMenuStrip.Close()
            OutputContextMenuStrip.Close()
            CameraContextMenuStrip.Close()
            ControllerContextMenuStrip.Close()
            MapContextMenuStrip.Close()
            InputsGroupContextMenuStrip.Close()
            GridContextMenuStrip.Close()
            FreeContextMenuStrip.Close()
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Private Sub pbiActions_BeforePopup(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles pbiActions.BeforePopup
        Try
            ' Only the first item of the Actions popup depends on the grid, and it is enabled when
            ' at least one alarm record exists. The other items are left as they are.
            pbiActions.Items.Item(0).Enabled = gridAlarms.Table.Records.Count > 0
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Private Sub biAlarmTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biAlarmTable.Click
        Try
            biAlarmTable.Checked = Not biAlarmTable.Checked
            If biAlarmTable.Checked Then
                splitContainerAdv2.CollapsedPanel = Enums.CollapsedPanel.None
            Else
                ' Unchecked collapses Panel1, the alarm table's side. Checked shows both panels.
                splitContainerAdv2.CollapsedPanel = Enums.CollapsedPanel.Panel1
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' The Pan, Select and Zoom buttons behave as one exclusive group. Each handler checks its own
    ''' button, clears the other two, then activates the diagram tool by its string name through
    ''' SetActiveTool.
    ''' </summary>
    Private Sub biPan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biPan.Click
        Try
            biPan.Checked = True
            biSelect.Checked = False
            biZoom.Checked = False
            SetActiveTool("PanTool")
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Private Sub biSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biSelect.Click
        Try
            biPan.Checked = False
            biZoom.Checked = False
            biSelect.Checked = True
            ' The tool name must match the string SetActiveTool expects. The sibling handlers use
            ' "PanTool" and "ZoomTool".
            SetActiveTool("SelectTool")
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Private Sub biZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biZoom.Click
        Try
            biZoom.Checked = True
            biSelect.Checked = False
            biPan.Checked = False
            SetActiveTool("ZoomTool")
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the raw new text of the magnification box, unparsed, to
    ''' ControlDiagramVisibilityByZoomValue.
    ''' </summary>
    Private Sub cboBarItemMagnification_TextBoxValueChange(ByVal sender As System.Object, ByVal args As Syncfusion.Windows.Forms.Tools.XPMenus.TextBoxValueChangeEventArgs) Handles cboMagnification.TextBoxValueChange
        Try
            ControlDiagramVisibilityByZoomValue(args.NewValue)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Private Sub overviewControl1_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles overviewControl1.MouseCaptureChanged
        Try
            ' When mouse capture on the overview control changes, for example after dragging its
            ' view frame, the zoom controls are re-synced with the diagram's current
            ' magnification.
            UpdateComboAndTrackBarZoom()
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Sub

    Private Sub UpdateComboAndTrackBarZoom()
        Try
            ' CInt rounds to the nearest whole number, so a magnification of 149.6 becomes 150:
            ' the track bar gets 150 and the combo gets "150%". A result of 0 or less leaves both
            ' controls unchanged.
            Dim mag As Integer = CInt(diagram1.View.Magnification)
            If mag > 0 Then
                trackBarExZoom.Value = mag
                cboMagnification.TextBoxValue = mag & "%"
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Private Sub splitContainerAdv1_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles splitContainerAdv1.MouseCaptureChanged
        Try
            ' Repaints the zoom track bar after the splitter's mouse capture changes, which
            ' happens when the split is moved.
            trackBarExZoom.Refresh()
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Private Sub diagram1_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles diagram1.PreviewKeyDown
        Try
            ' An empty selection returns early, so the Delete check only runs when nodes are
            ' selected.
            If diagram1.Controller.View.SelectionList.Count <= 0 Then Exit Sub

            ' Only a bare Delete press matches. With Alt, Ctrl or Shift held, e.KeyData is not
            ' equal to Keys.Delete, and the explicit checks also rule those keys out. In that case
            ' the selection is cleared.
            If e.KeyData = Keys.Delete AndAlso Not e.Alt AndAlso Not e.Control AndAlso Not e.Shift Then
                diagram1.Controller.View.SelectionList.Clear()
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Private Sub biCommError_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biCommError.Click
        Try
            ' The context is set before any work so that both catch blocks below report it.
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            ' BeginUpdate is paired with EndUpdate in Finally, so diagram updates resume even when
            ' UpdateSymbolsWithCommunicationDataTable throws. EndUpdate has its own Try so an
            ' error from it is reported separately.
            diagram1.BeginUpdate()
            UpdateSymbolsWithCommunicationDataTable()
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        Finally
            Try
                diagram1.EndUpdate()
            Catch ex As Exception
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Try
    End Sub

    Private Sub taskBarBoxSearch_BeforeAnimation(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles taskBarBoxSearch.BeforeAnimation
        Try
            Dim taskBox As XPTaskBarBox = CType(sender, XPTaskBarBox)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
    ''' <summary>
    ''' Changing the search type disables Search, clears the auto-complete source, and reloads the
    ''' component names for the typed type from objLayerDiagram. Search is enabled only when exactly
    ''' one name comes back; no list, an empty list or several names all leave the name box empty.
    ''' </summary>
    Private Sub cboSearchCategory_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSearchType.TextChanged
        Try
            If objSearchSymbol Is Nothing Then Exit Sub
            btnSearch.Enabled = False
            cboSearchName.AutoCompleteControl.DataSource = Nothing
            componentNamesArrList = objSearchSymbol.GetcomponentNamesList(CType(sender, ComboBoxAdv).TextBox.Text, objLayerDiagram)
            If componentNamesArrList Is Nothing OrElse componentNamesArrList.Count = 0 OrElse componentNamesArrList.Count > 1 Then
                cboSearchName.Text = ""
            Else
                ' Setting the text raises cboSearchName_TextChanged, so a single name of three or
                ' more characters is searched for at once.
                cboSearchName.Text = componentNamesArrList(0).ToString
                btnSearch.Enabled = True
            End If
            Try            ' possible exception if the search type box has text in it and the search name box does not
                cboSearchName.AutoCompleteControl.DataSource = componentNamesArrList
            Catch ex As Exception
            End Try


        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
    ''' <summary>
    ''' The criterion is trimmed and upper-cased. An empty box reloads the full name list through
    ''' the search-type handler, which does not use its e argument, so Nothing is passed. Fewer than
    ''' three characters, or no list, leaves Search disabled.
    ''' </summary>
    Private Sub cboSearchName_TextUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSearchName.TextUpdate
        Try
            Dim strSearchCriteria As String
            Dim match As Boolean
            Dim cb As ComboBoxAutoComplete = CType(sender, ComboBoxAutoComplete)
            Dim arrList As ArrayList
            strSearchCriteria = Trim(cb.Text).ToUpper
            arrList = cboSearchName.AutoCompleteControl.DataSource
            btnSearch.Enabled = False
            If strSearchCriteria = "" Then
                cboSearchCategory_TextChanged(cboSearchType, Nothing)
                Exit Sub
            End If
            If arrList Is Nothing OrElse strSearchCriteria.Length < 3 Then
                Exit Sub
            End If
            Dim newArrList As New ArrayList
            ' Both the upper-cased criterion and the raw box text are passed. A True result
            ' enables Search and makes newArrList the new auto-complete source. Because the
            ' filtered list replaces the source, the next keystroke filters the already narrowed
            ' list; only clearing the box reloads the full list.
            If (objSearchSymbol.GetFilteredListForSearchText(strSearchCriteria, arrList, match, newArrList, cb.Text)) Then
                btnSearch.Enabled = True
            Else
                Exit Sub
            End If
            cboSearchName.AutoCompleteControl.DataSource = newArrList
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Try
            SearchSymbol()
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
    Private Sub cboSearchName_AutoCompleteControl_AutoCompleteItemBrowsed(ByVal sender As Object, ByVal args As Syncfusion.Windows.Forms.Tools.AutoCompleteItemEventArgs) Handles cboSearchName.AutoCompleteItemBrowsed
        Try
            ' Browsing an auto-complete entry counts as a usable name, so Search is enabled.
            btnSearch.Enabled = True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
    Private Sub cboSearchName_AutoCompleteControl_AutoCompleteItemSelected(ByVal sender As Object, ByVal args As Syncfusion.Windows.Forms.Tools.AutoCompleteItemEventArgs) Handles cboSearchName.AutoCompleteItemSelected
        Try
            ' Picking an auto-complete entry also enables Search.
            btnSearch.Enabled = True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
    Private Sub SearchSymbol()
        Try
            Dim symbolName As String
            symbolName = cboSearchName.Text
            ' A name carrying the "(#)" marker is checked against the list with the marker
            ' removed. For example, "Door1(#)" becomes "Door1"; if "Door1" is also in the list,
            ' the search is refused with a message box.
            If symbolName.Contains("(#)") Then
                Dim modifiedName As String
                modifiedName = symbolName.Replace("(#)", "")
                Dim namesList As ArrayList = CType(cboSearchName.AutoCompleteControl.DataSource, ArrayList)
                If namesList IsNot Nothing AndAlso namesList.Contains(modifiedName) Then
                    MsgBox("Duplicate symbol name! Search cannot be done.")
                    Exit Sub
                End If
            End If
            ' The layer type comes from the search-type text, translated through objTranslation. A
            ' name that is not found is reported, but the refresh and zoom steps below still run.
            If Not SelectSymbolByComponentName(symbolName, DDSLayer.ConvertLayerNameToType(cboSearchType.Text, objTranslation)) Then
                objComOper.SendErrorToAm5("0", "Symbol component name not found! ", ddsErrContext)
            End If
            RefreshDiagram()
            btnSearch.Enabled = True
            Dim selectionCount As Integer
            selectionCount = diagram1.View.SelectionList.Count
            ' When something is selected and the zoom is not already "100%", the zoom is reset to
            ' 100%, the combo and track bar are synced, and the document is fitted.
            If selectionCount > 0 Then
                If cboMagnification.TextBoxValue <> "100%" Then
                    SetMagnificationValue("100%")
                    UpdateComboAndTrackBarZoom()
                    diagram1.FitDocument()
                    RefreshDiagram()
                End If
                ' The last node in the selection list is the one checked. If its bounding
                ' rectangle reaches past the diagram control's Right or Bottom, the document is
                ' fitted again.
                Dim selectedNode As Node = diagram1.View.SelectionList.Item(selectionCount - 1)
                If selectedNode.BoundingRectangle.Right > diagram1.Right OrElse selectedNode.BoundingRectangle.Bottom > diagram1.Bottom Then
                    diagram1.FitDocument()
                End If
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Sub
    Private Sub cboSearchName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSearchName.TextChanged
        Try
            ' Typing three or more characters runs the search immediately. Shorter text does
            ' nothing.
            If cboSearchName.Text = "" OrElse cboSearchName.Text.Length < 3 Then Exit Sub
            SearchSymbol()
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
    Private Sub SetMagnificationValue(ByVal strMagnificationValue As String)
        Try
            Dim pos As Integer
            ' Only the first "%" is removed, so "100%" becomes "100". Text that Convert.ToInt32
            ' cannot parse throws, the error is reported, and the magnification stays unchanged.
            pos = strMagnificationValue.IndexOf("%"c)
            If pos >= 0 Then
                strMagnificationValue = strMagnificationValue.Remove(pos, 1)
            End If

            Dim mag As Integer
            mag = Convert.ToInt32(strMagnificationValue)
            ' The diagram and the track bar are updated here, but cboMagnification is not.
            ' SearchSymbol therefore calls UpdateComboAndTrackBarZoom right after this method.
            diagram1.View.Magnification = mag
            trackBarExZoom.Value = mag
            RefreshDiagram()
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub


    Private Function IsMultiSite() As Boolean
        Try
            ' If reading the setting throws, the error is reported and the function falls through
            ' to its end, returning False, the default Boolean value.
            Return objIni.MultiSite
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function
    Private Sub gridAlarms_TableControlQueryAllowSortColumn(sender As Object, e As Syncfusion.Windows.Forms.Grid.Grouping.GridQueryAllowSortColumnEventArgs) Handles gridAlarms.TableControlQueryAllowSortColumn
        Try
            ' Sorting turns auto-select off as biAutoSelectLastAlarm_Click does.
            If biAutoSelectLastAlarm.Checked Then biAutoSelectLastAlarm_Click(sender, e)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
    Private Sub MapContextMenuStrip_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MapContextMenuStrip.Opening

    End Sub

    ''' <summary>
    ''' Runs a two-phase connectivity probe driven by timestamps. Nothing happens until
    ''' LastTimeConnectivityTested has been set. Once SpreadTestEvery seconds have passed since that
    ''' time, a call with no probe pending sends "Hi" and records the send time. A later call that
    ''' finds the probe still pending after SpreadTestTimeout seconds treats the connection as
    ''' failed. For example, with 30 and 10, a test at t sends at t+31 and fails at t+42.
    ''' </summary>
    Private Sub TestAm5Connectivity()
        Try
            Dim Answer As MsgBoxResult
            LostConnection = True
            ' For Date variables, comparing with Nothing compares with Date.MinValue, so assigning
            ' Nothing below marks "no probe pending".
            If LastTimeConnectivityTested <> Nothing Then
                If Now > LastTimeConnectivityTested.AddSeconds(objIni.SpreadTestEvery) Then
                    If LastTimeConnectivitySignalSent <> Nothing Then
                        If Now > LastTimeConnectivitySignalSent.AddSeconds(objIni.SpreadTestTimeout) Then
                            objLogFile.WriteDashLineToTextFile()
                            objLogFile.WriteLineToTextFile(Now & " connection failure ...")
                            objLogFile.WriteDashLineToTextFile()
                            ' Clearing the send time and restarting the test clock means the next
                            ' probe waits a full SpreadTestEvery interval. The form is disabled
                            ' before the dialog and is not re-enabled in this method.
                            LastTimeConnectivitySignalSent = Nothing
                            LastTimeConnectivityTested = Now
                            Me.Enabled = False
                            ' SyncLock together with IsMsgBoxOpen keeps a second caller from
                            ' opening another failure dialog while one is shown. Cancel ends the
                            ' whole application through End.
                            SyncLock Me
                                If Not IsMsgBoxOpen Then
                                    IsMsgBoxOpen = True
                                    Answer = MsgBox(objTranslation.AA_CONNECTION_FAILURE_MSG, MsgBoxStyle.OkCancel)
                                    If Answer = MsgBoxResult.Cancel Then
                                        End
                                    ElseIf Answer = MsgBoxResult.Ok Then
                                        IsMsgBoxOpen = False
                                        ' OK appends the failure text to the window title only if
                                        ' it is not there already, then asks for the XMLs again to
                                        ' re-animate the symbols.
                                        If Not Text.Contains(objTranslation.AM5_CONNECTION_FAILURE_MSG) Then
                                            Text = Text & "  " & objTranslation.AM5_CONNECTION_FAILURE_MSG
                                        End If
                                        AskXMLSAndAnimateSymbols()
                                    End If
                                End If
                            End SyncLock
                        End If
                    Else
                        ' The probe goes to the spread server name stored for the selected alarm
                        ' row.
                        objComOper.TestSpreadConnectivity("Hi", selectedRowSpreadServerName, True)
                        LastTimeConnectivitySignalSent = Now
                    End If
                End If
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

End Class
