' Links the alarms grid of the main form to the map diagram. A mouse down on the grid records the
' clicked row. A double click runs the record-selection logic, which may move to the first record,
' search the grid again for an input ID the user chose earlier, or move the map to the alarmed
' symbol. The grid search briefly shows hidden columns, moves the current cell, runs the grid's
' find sink and then hides those columns again. Zoom and viewport are then taken from the user
' profile or from the map table. Each method reports failures through objComOper.SendErrorToAm5
' with weldavikErrContext, a shared field that methods overwrite with their own name.
Option Strict On
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.VisualBasic
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Diagram
Imports Syncfusion.Diagram.Base

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Declarations"
    ''' <summary>
    ''' The active value of a row (its ActiveAlarmValue field).
    ''' </summary>
    Const ACTIVE_ALARM_ON_VALUE As String = "1"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Get input instruction from input/alarm table
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub gridAlarms_TableControlMouseDown(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.Grouping.GridTableControlMouseEventArgs) Handles gridAlarms.TableControlMouseDown
        Try
            ' The context is set first, so any error reported later in this handler names this
            ' method.
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            ' The blink timer is stopped while the click is handled and is restarted in Finally,
            ' so it runs again even when handling fails or exits early.
            TimerBlink.Enabled = False
            ' When the last alarm is not auto-selected, the earlier user choice is cleared before
            ' the clicked row's fields are read.
            If Not AutoSelectLastAlarm Then userSelectedInputID = 0
            SetSelectedRowFields()

            Select Case e.Inner.Clicks
                Case 1
                    ' A single click only clears symbol selection on the map; it never changes map
                    ' or searches.
                    UnselectSymbolsIfNecessary()
            End Select

            ' Click counts of 0 or 1 stop here, so only a double (or higher) click reaches record
            ' selection; the Finally block still runs.
            If e.Inner.Clicks <= 1 Then Exit Sub

            ' Passing True marks the record as clicked by the user, which makes
            ' HandleUserRecordSelection try to select the alarmed symbol or jump to another map.
            HandleUserRecordSelection(True)

        Catch ex As Exception
            ' The HRESULT derived from the exception is sent as the error code, with the message
            ' and current context.
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
            ' A nested Try keeps a failure while re-enabling the timer from escaping the event
            ' handler.
            Try
                TimerBlink.Enabled = True
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds InputsInstructionCollection, which maps a zero-based input index to its instruction
    ''' text, from whichever table holds instructions in the connected database.
    ''' </summary>
    Private Sub LoadInputsInstruction()
        Dim objDataTable As DataTable
        Dim objAlarmRow As DataRow
        Dim InputID As Integer
        Dim objDB As DDSDB
        Dim weldavikErrLocalContext As String
        Dim tableInputOrAlarm As String
        Dim fieldInputID As String
        Dim fieldInstruction As String
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name


            'add Collection and add items to collection,also clear the collection.

            InputsInstructionCollection = New Hashtable

            objDB = New DDSDB
            ' This probe query is used only to read the column set of the Input table; its rows
            ' are ignored.
            objDataTable = objDB.GetByKey("Input", "ID", "Long", "0", 0, False, Nothing, True)
            ' If Input has an Instruction column, the text comes from Input.ID/Instruction;
            ' otherwise it comes from Alarm.Input/Instr_DSP.
            If objDataTable.Columns.Contains("Instruction") Then
                tableInputOrAlarm = "Input"
                fieldInputID = "ID"
                fieldInstruction = "Instruction"
            Else
                tableInputOrAlarm = "Alarm"
                fieldInputID = "Input"
                fieldInstruction = "Instr_DSP"
            End If
            weldavikErrLocalContext = "LoadInputsInstruction fatal error:" & tableInputOrAlarm

            ' All records of the chosen table are read, keyed by the chosen ID field.
            objDataTable = objDB.GetAllRecords(tableInputOrAlarm, fieldInputID)
            If Not (objDataTable Is Nothing) Then
                For Each objAlarmRow In objDataTable.Rows()
                    ' CInt throws on a DBNull or non-numeric ID; the catch below then ends the
                    ' load, and the entries already added remain.
                    InputID = CInt(objAlarmRow.Item(fieldInputID))
                    If InputID > 0 Then
                        ' Keys are shifted down by one, so input 1 is stored under key 0. IDs of 0
                        ' or less are skipped, and a repeated ID overwrites the earlier text, so
                        ' the last row wins.
                        InputsInstructionCollection(InputID - 1) = objAlarmRow.Item(fieldInstruction).ToString()
                    End If
                Next
            End If

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Decides which grid record becomes selected and whether the map must move to it.
    ''' IsRecordClickedByUser separates user clicks from automatic refreshes. The optional flags
    ''' make the Finally block reapply the saved zoom and viewport.
    ''' </summary>
    Private Sub HandleUserRecordSelection(ByVal IsRecordClickedByUser As Boolean, Optional ByVal ShouldSetMapPropertiesByDBSavedValues As Boolean = False, Optional ByVal IsCalledFromStartup As Boolean = False)
        Dim AlarmAnimationState As WELDAVIKAttachments.AlarmAnimationStates
        Try
            ' BeginUpdate is paired with EndUpdate in Finally, which runs on every early Exit Sub
            ' too, so the diagram never stays in update mode.
            diagram1.BeginUpdate()
            ' With an empty grid nothing is selected, but Finally still applies the saved map
            ' properties when they were requested.
            If gridAlarms.Table.Records.Count = 0 Then Exit Sub

            ' AndAlso binds tighter than OrElse, so this means one record, or an automatic call
            ' with auto-select on. For example, a user click on a grid with one record still moves
            ' to the first record.
            If gridAlarms.Table.Records.Count = 1 OrElse Not IsRecordClickedByUser AndAlso AutoSelectLastAlarm Then
                MoveToFirstGridRecord()

            ElseIf Not IsRecordClickedByUser AndAlso Not AutoSelectLastAlarm AndAlso userSelectedInputID > 0 AndAlso selectedRowAlarmValue <> ACTIVE_ALARM_ON_VALUE Then
                FindCellTextByColumn(userSelectedInputID.ToString(), True, AlarmAnimationState)
            End If

            If IsRecordClickedByUser OrElse AutoSelectLastAlarm Then
                ' If the alarmed symbol on the current map is already selected, the map stays as
                ' it is; otherwise the next step tries to jump to the map holding it.
                If IsAlarmedSymbolInCurrentMapSelected() Then
                    Exit Sub
                End If

                TryJumpToAnotherMap(IsRecordClickedByUser)
            Else
                ' On automatic calls without auto-select, the map is never changed. Both the early
                ' exit and falling through end in Finally.
                If IsExistsAlarmedSymbolInCurrentMap() Then
                    Exit Sub
                End If
            End If


        Catch ex As Exception
            ' This catch does not set weldavikErrContext, so the report carries whichever context
            ' was set last.
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
            Try
                diagram1.EndUpdate()
                ' Saved properties are applied only after EndUpdate, so zoom and viewport are set
                ' on a diagram that is no longer in update mode.
                If ShouldSetMapPropertiesByDBSavedValues Then SetMapPropertiesByDBSavedValues(IsCalledFromStartup)
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            End Try
        End Try
    End Sub

    Private Sub SetGridAlarmsDataSource()
        Try
            ' The grid is rebound to the alarms parsed from the XML with the current translation,
            ' which replaces every record it showed before.
            gridAlarms.DataSource = prvObjComOper.objAAXML.ParseAAXML(objTranslation)

            ' The instruction box is cleared because no row is selected in the new data yet.
            rtxtInstruction.Clear()
            ' Comparisons bind first, then And, then AndAlso. Confirm All is enabled only when
            ' actions are allowed, the authorisation value is 1, and at least one record exists.
            biConfirmAll.Enabled = prvShouldEnableActions And ConfirmAllAuthorised = 1 AndAlso gridAlarms.Table.Records.Count > 0

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when a door or input symbol for the selected row was selected on the map.
    ''' </summary>
    Private Function SelectInputOrDoorSymbolForRowID() As Boolean
        Try
            If Not IsExistInputOrDoorSymbolInMap() Then
                Return False
            End If

            ' Doors are tried first, and OrElse skips the inputs layer once a door is found. On an
            ' exception the function ends without a Return and so yields False.
            Return SelectSymbolForRowID(ModelDoorsLayer) OrElse SelectSymbolForRowID(ModelInputsLayer)

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Finds the grid record whose input ID column holds strInputID and returns True when it is
    ''' found or already selected. outSelectedRowAlarmValue is set to Confirmed only on the
    ''' empty-grid and not-found paths; otherwise it keeps the caller's value.
    ''' </summary>
    Private Function FindCellTextByColumn(ByVal strInputID As String, ByVal ShouldHighlightFoundRecord As Boolean, ByRef outSelectedRowAlarmValue As WELDAVIKAttachments.AlarmAnimationStates) As Boolean
        Try
            Dim colIndex As Integer, prevRowIndex As Integer, prevColIndex As Integer, columnIndex As Integer
            Dim findReplaceDialogSink As Syncfusion.Windows.Forms.Grid.GridFindReplaceDialogSink
            Dim findReplaceEventArgs As Syncfusion.Windows.Forms.Grid.GridFindReplaceEventArgs
            Dim index As Integer, InputIDOrigIndex As Integer
            Dim SearchInputID As String
            Dim SearchAlarmValue As String
            Dim shouldHideInputIDColumn As Boolean
            Dim shouldHideAlarmValueColumn As Boolean
            Dim findTextOptions As Syncfusion.Windows.Forms.Grid.GridFindTextOptions
            Dim viewRecord As Syncfusion.Grouping.Record
            Dim position As Integer
            Dim result As Object

            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            If gridAlarms.Table.Records.Count = 0 Then
                'In case that after ReadAllAlarms() or RefreshGrid() action is called:
                outSelectedRowAlarmValue = WELDAVIKAttachments.AlarmAnimationStates.Confirmed
                Return False
            End If


            'If the user already clicked on the relevant row - do not search it:
            If gridAlarms.Table.SelectedRecords.Count > 0 AndAlso selectedRowID = CLng(strInputID) Then
                ' A non-numeric strInputID makes CLng throw, which the catch turns into False.
                ' This early return leaves columns and the current cell untouched.
                Return True
            End If

            ' These are the grid column names searched in and possibly shown: the input ID column
            ' and the "dc"-prefixed alarm value column.
            SearchInputID = "dcInputID"
            SearchAlarmValue = "dc" & ACTIVE_ALARM_VALUE
            shouldHideInputIDColumn = False
            shouldHideAlarmValueColumn = False

            ' The grid can only put the current cell in a visible column, so hidden search columns
            ' are shown for the search. The columns shown here are removed again afterwards.
            If gridAlarms.TableDescriptor.VisibleColumns.IndexOf(SearchInputID) = -1 Then
                'Get the original index of the hidden column:
                index = gridAlarms.TableDescriptor.Columns.IndexOf(SearchInputID)
                ' Both indexes come from the full column list and are used as insert positions in
                ' the visible list, so the shown columns go back near their usual place.
                InputIDOrigIndex = gridAlarms.TableDescriptor.Columns.IndexOf(SearchAlarmValue)

                'Show the 'dc' + ACTIVE_ALARM_VALUE column in order to be able to set the current cell in it:
                If gridAlarms.TableDescriptor.VisibleColumns.IndexOf(SearchAlarmValue) = -1 Then
                    ' The alarm value column is shown only together with the input ID column, and
                    ' only if it is hidden itself.
                    gridAlarms.TableDescriptor.VisibleColumns.Insert(InputIDOrigIndex, "dc" & ACTIVE_ALARM_VALUE)
                    shouldHideAlarmValueColumn = True
                End If

                'Show the hidden column that contains the searced InputID in order to be able to set the current cell in it:
                gridAlarms.TableDescriptor.VisibleColumns.Insert(index, SearchInputID)
                ' These flags record which columns were shown here, so only those are hidden again
                ' afterwards.
                shouldHideInputIDColumn = True
            End If

            'Handle column index changing between alarms to inputs tables:
            prevRowIndex = gridAlarms.TableControl.CurrentCell.RowIndex
            prevColIndex = gridAlarms.TableControl.CurrentCell.ColIndex
            ' NameToField gives the field index and FieldToColIndex turns it into the grid column
            ' index. This step is needed because the ID column sits at different positions in the
            ' alarms and inputs layouts.
            columnIndex = gridAlarms.TableDescriptor.NameToField(SearchInputID)
            colIndex = gridAlarms.TableDescriptor.FieldToColIndex(columnIndex)

            'Move to the first record, so the search will start as if pressed 'Find':
            viewRecord = gridAlarms.Table.FilteredRecords(0)
            ' The first filtered record is used, so the search starts at the top of the rows
            ' actually displayed, at that record's display position.
            position = gridAlarms.Table.DisplayElements.IndexOf(viewRecord)
            gridAlarms.TableControl.CurrentCell.MoveTo(position, colIndex)

            findReplaceDialogSink = New Syncfusion.Windows.Forms.Grid.GridFindReplaceDialogSink(gridAlarms.TableControl)

            ' The find options are built from numeric flag values, the same as in FindCellText.
            findTextOptions = CType(0, Syncfusion.Windows.Forms.Grid.GridFindTextOptions)
            findTextOptions = findTextOptions Or CType(16, Syncfusion.Windows.Forms.Grid.GridFindTextOptions)

            findReplaceEventArgs = New Syncfusion.Windows.Forms.Grid.GridFindReplaceEventArgs(strInputID, "", findTextOptions, Nothing)

            ' Find returns Nothing when no cell matches strInputID.
            result = findReplaceDialogSink.Find(findReplaceEventArgs)
            If result Is Nothing Then
                'In case user poses on rows that were already confirmed:
                outSelectedRowAlarmValue = WELDAVIKAttachments.AlarmAnimationStates.Confirmed

                ' After a miss the current cell goes back to where it was before the search.
                gridAlarms.TableControl.CurrentCell.MoveTo(prevRowIndex, prevColIndex)
            ElseIf Not ShouldHighlightFoundRecord Then
                ' A match found without highlighting is still counted as found, but a diagnostic
                ' with code "0" is reported.
                objComOper.SendErrorToAm5("0", "ShouldHighlightFoundRecord = false!", weldavikErrContext)
            End If

            ' On a match the selected-row fields are refreshed from the found row.
            If result IsNot Nothing Then SetSelectedRowFields()
            ' Shown columns are hidden again on both hit and miss, but only on the normal path; an
            ' exception skips this.
            If shouldHideInputIDColumn Then gridAlarms.TableDescriptor.VisibleColumns.Remove(SearchInputID)
            If shouldHideAlarmValueColumn Then gridAlarms.TableDescriptor.VisibleColumns.Remove(SearchAlarmValue)

            Return (result IsNot Nothing)

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Searches the grid for text, starting at the current cell or at cell (1,1) when there is
    ''' none. Unlike FindCellTextByColumn, it does not change column visibility and does not report
    ''' the result.
    ''' </summary>
    Private Sub FindCellText(ByVal text As String)
        Try
            Dim curCell As Syncfusion.Windows.Forms.Grid.GridCurrentCell = gridAlarms.TableControl.CurrentCell
            ' A row or column index of -1 means there is no current cell, so the search is
            ' anchored at (1,1).
            If curCell.RowIndex = -1 OrElse curCell.ColIndex = -1 Then
                Me.gridAlarms.TableControl.CurrentCell.Activate(1, 1)
            Else
                Me.gridAlarms.TableControl.CurrentCell.Activate(curCell.RowIndex, curCell.ColIndex)
            End If

            Dim findReplaceDialogSink As Syncfusion.Windows.Forms.Grid.GridFindReplaceDialogSink = New Syncfusion.Windows.Forms.Grid.GridFindReplaceDialogSink(Me.gridAlarms.TableControl)
            Dim findTextOptions As Syncfusion.Windows.Forms.Grid.GridFindTextOptions = CType(0, Syncfusion.Windows.Forms.Grid.GridFindTextOptions)

            findTextOptions = findTextOptions Or CType(16, Syncfusion.Windows.Forms.Grid.GridFindTextOptions)
            Dim findReplaceEventArgs As Syncfusion.Windows.Forms.Grid.GridFindReplaceEventArgs = New Syncfusion.Windows.Forms.Grid.GridFindReplaceEventArgs(text, "", findTextOptions, Nothing)
            findReplaceDialogSink.Find(findReplaceEventArgs)

            ' The grid takes focus only if it does not already have it.
            If Not gridAlarms.TableControl.HasControlFocus Then gridAlarms.TableControl.Focus()

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the map's magnification and viewport to the diagram, the overview control and the
    ''' zoom controls.
    ''' </summary>
    Private Sub SetMapPropertiesByDBSavedValues(ByVal IsCalledFromStartup As Boolean)
        Dim magnification As Long, viewportHeight As Long, viewportLeft As Long, viewportTop As Long, viewportWidth As Long
        Try
            With objUserProfile
                ' At startup, when the profile's last map is the map now shown, the profile's
                ' values are used; in every other case they are read from the map table for this
                ' map.
                If IsCalledFromStartup AndAlso .LastRecentlyInusedMapID = objMapDiagram.MapID Then
                    magnification = .DiagramMagnification
                    viewportLeft = .ViewportLeft
                    viewportTop = .ViewportTop
                    viewportWidth = .ViewportWidth
                    viewportHeight = .ViewportHeight
                Else
                    .GetMapPropertiesFromMapTable(objMapDiagram.MapID, magnification, viewportLeft, viewportTop, viewportWidth, viewportHeight)
                End If
            End With

            ' The map diagram object gets the raw values; the clamping below applies only to the
            ' overview control.
            objMapDiagram.UpdateMagnificationAndZoomProperties(magnification, viewportLeft, viewportTop, viewportWidth, viewportHeight)

            ' Values below 5 are replaced: left becomes 5, top keeps the overview's current top,
            ' and width and height take the overview control's size. For example, (2, 0, 0, 300)
            ' becomes (5, current top, control width, 300). IIf evaluates both branches.
            overviewControl1.ViewportBounds = New RectangleF(CInt(IIf(viewportLeft < 5, 5, viewportLeft)), CInt(IIf(viewportTop < 5, overviewControl1.ViewportBounds.Top, viewportTop)), CInt(IIf(viewportWidth < 5, overviewControl1.Width, viewportWidth)), CInt(IIf(viewportHeight < 5, overviewControl1.Height, viewportHeight)))

            ' Zero or negative magnification leaves the zoom controls unchanged. A value of 150
            ' sets the combo text to "150%" and sets the diagram and track bar to 150. A Long
            ' outside the Integer range makes CInt throw, and the catch reports it.
            If CInt(magnification) > 0 Then
                cboMagnification.TextBoxValue = magnification.ToString() & "%"
                diagram1.View.Magnification = CInt(magnification)
                trackBarExZoom.Value = CInt(magnification)
            End If

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub
#End Region

#Region "Constructors-Destructors"

    ''' <summary>
    ''' Designer components are disposed only on an explicit dispose, not from the finalizer; the
    ''' base form is disposed in both cases.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' The base handler runs first, so handle creation completes before the instance check.
    ''' </summary>
    Protected Overrides Sub OnHandleCreated(ByVal e As System.EventArgs)
        Dim processes() As Process
        Dim index As Integer
        Dim hwnd As IntPtr
        Dim result As Long
        MyBase.OnHandleCreated(e)
        Try
            processes = Process.GetProcessesByName(Process.GetCurrentProcess().ProcessName)
            ' GetUpperBound(0) is 0 for a one-element array, so a lone instance stops checking
            ' here and starts normally.
            If processes.GetUpperBound(0) <= 0 Then Exit Sub

            ' With several instances, every one with a main window, including this one if it has a
            ' handle, is restored and brought to the foreground.
            For index = 0 To processes.GetUpperBound(0)
                hwnd = processes(index).MainWindowHandle
                If hwnd <> IntPtr.Zero Then
                    result = OpenIcon(hwnd)
                    result = SetForegroundWindow(hwnd)
                End If
            Next

            ' End stops the whole process at once unless the machine name equals one fixed name;
            ' that one machine keeps running several instances.
            If Environment.MachineName <> "DEVHOST.example" Then
                End
            End If

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

#End Region

#Region "Properties"
'    Public ReadOnly Property objComOper() As WELDAVIKComOper
'        Get
'            Return prvObjComOper
'        End Get
'
'    End Property
    Public ReadOnly Property UserID() As Long
        Get
            ' The user and connection properties return the form's stored values as they are, with
            ' no checks.
            Return AppUserID
        End Get
    End Property

    Public ReadOnly Property UserName() As String
        Get
            Return AppUserName
        End Get
    End Property

    Public ReadOnly Property DBConnection() As OleDbConnection
        Get
            Return uniqueConnection
        End Get
    End Property

    Public ReadOnly Property DBConnectionParam() As System.Data.OleDb.OleDbConnection
        Get
            Return uniqueConnectionParam
        End Get
    End Property

    ''' <summary>
    ''' Reads the zoom percentage from the combo text with "%" removed, so "125%" gives 125; missing
    ''' or empty text gives 100.
    ''' </summary>
    Private ReadOnly Property MagnificationValue() As Long
        Get
            Try
                ' Non-numeric text makes CLng throw. The catch reports it, and because the getter
                ' has no Return there, the property yields 0.
                If Not (cboMagnification Is Nothing OrElse cboMagnification.TextBoxValue Is Nothing OrElse cboMagnification.TextBoxValue = "") Then
                    Return CLng(cboMagnification.TextBoxValue.Replace("%", ""))
                Else
                    Return 100
                End If
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            End Try
        End Get
    End Property

#Region "Mapdiagram layers properties"

    ''' <summary>
    ''' Each layer property returns one layer of objLayerDiagram. If that access throws, for example
    ''' while objLayerDiagram is Nothing, the error is reported and Nothing is returned, so callers
    ''' such as SelectInputOrDoorSymbolForRowID can receive Nothing.
    ''' </summary>
    Private ReadOnly Property ModelDoorsLayer() As WELDAVIKInputLayer
        Get
            Try
                Return objLayerDiagram.DoorsLayer
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The inputs layer has the same WELDAVIKInputLayer type as the doors layer, which lets both go
    ''' through SelectSymbolForRowID.
    ''' </summary>
    Private ReadOnly Property ModelInputsLayer() As WELDAVIKInputLayer
        Get
            Try
                Return objLayerDiagram.InputsLayer
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The remaining layer properties return the general WELDAVIKLayer type and follow the same
    ''' pattern: report and return Nothing on failure.
    ''' </summary>
    Private ReadOnly Property ModelOutputsLayer() As WELDAVIKLayer
        Get
            Try
                Return objLayerDiagram.OutputsLayer
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    Private ReadOnly Property ModelControllersLayer() As WELDAVIKLayer
        Get
            Try
                Return objLayerDiagram.ControllersLayer
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    Private ReadOnly Property ModelInputsGroupLayer() As WELDAVIKLayer
        Get
            Try
                Return objLayerDiagram.InputsGroupLayer
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    Private ReadOnly Property ModelActionsLayer() As WELDAVIKLayer
        Get
            Try
                Return objLayerDiagram.ActionsLayer
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    Private ReadOnly Property ModelProcessesLayer() As WELDAVIKLayer
        Get
            Try
                Return objLayerDiagram.ProcessesLayer
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    Private ReadOnly Property ModelCamerasLayer() As WELDAVIKLayer
        Get
            Try
                Return objLayerDiagram.CamerasLayer
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    Private ReadOnly Property ModelNetworksLayer() As WELDAVIKLayer
        Get
            Try
                Return objLayerDiagram.NetworksLayer
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    Private ReadOnly Property ModelMapsLayer() As WELDAVIKLayer
        Get
            Try
                Return objLayerDiagram.MapsLayer
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
                Return Nothing
            End Try
        End Get
    End Property

#End Region


#End Region

#Region "Fields"

#End Region

End Class
