' Code-behind for the symbol property dialog: saving the symbol placed on the map diagram, filling
' the execute-tab radio buttons and component combos, and switching the symbol's position object
' to another subtype. Every routine works on the shared ObjPositionSymbol3 and reports errors
' through objComOper.SendErrorToAm5 with the context in ddsErrContext. On OK, the handler sets the
' execute target and zoom range, inserts the symbol row only if it is not yet saved, and then
' inserts or updates the position row. The combo helpers fetch component names from DDSDB, disable
' any radio/combo pair whose table is empty, and bind the names to the auto-complete list.
Option Strict Off
Option Explicit On
Namespace TabSheetsWithComboDropDown
Partial Public Class frmSymbolProperty
    Inherits System.Windows.Forms.Form

#Region "OK_clicked"

    ''' <summary>
    ''' Saves the dialog's settings for the symbol: it works out the execute target from the symbol
    ''' type, stores the zoom range, makes sure the symbol row exists, and then inserts or updates
    ''' the position row. Any failing step returns at once, so the steps after it do not run.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim ErrorMessage As String
        Dim PropertyTableTagID As Long
        Dim outNodeName As String

        Try

            ErrorMessage = "Fatal Error: Saving symbol failure!"

            'if the user moved the object in the map then the object is selected.
            'Otherwise he clicked on the map and the object is not selected.
            With CType(symbolFormDiagram.Controller, Syncfusion.Windows.Forms.Diagram.Controller).View
                ' When the first selected diagram item is a different node from the one this
                ' dialog edits, the position object is dropped and nothing is saved.
                If .SelectionList.Count > 0 Then
                    If .SelectionList.Item(0).Name <> ObjPositionSymbol3.ObjSymbol.SelectedNode.Name Then
                        ObjPositionSymbol3 = Nothing

                        Exit Sub
                    End If
                End If
            End With

            With ObjPositionSymbol3
                ' Map symbols select their own map, and camera symbols activate their own camera.
                ' Input groups and controllers open their properties screen. Each of these four
                ' uses ComponentID as the execute object; for any other symbol type, the execute
                ' settings chosen on the tab are kept.
                Select Case .SymbolType
                    Case DDSSymbol.SymbolTypes.Map
                        .ExecuteType = DDSPositionSymbol.ExecuteTypes.SelectMap
                        .ExecuteObjID = .ComponentID

                    Case DDSSymbol.SymbolTypes.InputsGroup
                        ' Input groups are also reset to z-order 0 on the selected node before
                        ' saving.
                        .ObjSymbol.SelectedNode.ZOrder = 0
                        .ExecuteType = DDSPositionSymbol.ExecuteTypes.OpenPropertiesScreen
                        .ExecuteObjID = .ComponentID

                    Case DDSSymbol.SymbolTypes.Camera
                        .ExecuteType = DDSPositionSymbol.ExecuteTypes.ActivateCamera


                        .ExecuteObjID = .ComponentID


                    Case DDSSymbol.SymbolTypes.Controller
                        .ExecuteType = DDSPositionSymbol.ExecuteTypes.OpenPropertiesScreen


                        .ExecuteObjID = .ComponentID


                End Select


                ' Zoom values are copied onto the object before any database write, so both the
                ' insert and the update store the range currently chosen in the dialog.
                Call SetZoomValues()


                ' The name is made unique before the insert, so the stored symbol row and the
                ' diagram node carry the same name, which may have been extended.
                If Not IsSymbolPropertyAlreadySaved() Then
                    If Not MakeSymbolNameUniqueInPropertyTable() Then
                        Exit Sub
                    End If
                    If Not SaveSymbolInSymbolPropertyTable() Then
                        Exit Sub
                    End If
                End If

                ' A position tag ID of 0 means the position has never been stored. The insert
                ' returns the new ID, which is written both to the node's Tag and to the object,
                ' so the next OK takes the update branch.
                If .SymbolPositionTagID = 0 Then 'it is 0
                    If Not MakeNodeNameUnique(outNodeName) Then Exit Sub
                    If Not (.SavePositionPropertiesInDB(True, PropertyTableTagID, outNodeName, objMapDiagram.MapSOC)) Then Exit Sub
                    ObjPositionSymbol3.ObjSymbol.SelectedNode.Tag = PropertyTableTagID
                    ObjPositionSymbol3.SymbolPositionTagID = PropertyTableTagID

                Else  'Symbol Position already saved in database. updates
                    If Not (.UpdatePositionPropertiesInDB()) Then
                        Exit Sub
                    End If

                End If

            End With

        Catch ex As Exception

            ' The error context is built from this method's name before the exception is reported.
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub


    ''' <summary>
    ''' Fetches all Action, Process, Camera and Map components, and disables any radio/combo pair
    ''' whose list is empty. A failed fetch is reported with the context already held in
    ''' ddsErrContext, and the loop then goes on to the next table, so one bad table does not block
    ''' the others.
    ''' </summary>
    Private Sub DisableEmptyCombos()
        Try

            If Not FetchDataAndDisableEmptyCombo(cboAutoCompleteAction, optActivateAction, "Action", False, False) Then
                objComOper.SendErrorToAm5("0", "Error loading 'Action'!", ddsErrContext)
            End If

            If Not FetchDataAndDisableEmptyCombo(cboAutoCompleteProcess, optActivateProcess, "Process", False, False) Then
                objComOper.SendErrorToAm5("0", "Error loading 'Process'!", ddsErrContext)
            End If

            If Not FetchDataAndDisableEmptyCombo(cboAutoCompleteCamera, optActivateCamera, "Camera", False, False) Then
                objComOper.SendErrorToAm5("0", "Error loading 'Camera'!", ddsErrContext)
            End If

            If Not FetchDataAndDisableEmptyCombo(cboAutoCompleteSelectMap, optSelectMap, "Map", False, False) Then
                objComOper.SendErrorToAm5("0", "Error loading 'Map'!", ddsErrContext)
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the execute-tab radio buttons and combos from the saved ExecuteType, then disables the
    ''' pairs that have no components to offer.
    ''' </summary>
    Private Sub PrepareExecuteTabRadioButtons()
        Dim res As Boolean

        Try

            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name

            ' The argument is the object's own ExecuteType, so the type test always holds and res
            ' reduces to ExecuteObjID > 0. For example, ID 12 gives True and ID 0 gives False.
            res = IsExecuteTypeAlreadySelected(ObjPositionSymbol3.ExecuteType)

            Select Case ObjPositionSymbol3.ExecuteType

                Case DDSPositionSymbol.ExecuteTypes.OpenPropertiesScreen
                    optPropertiesScreen.Checked = True

                Case DDSPositionSymbol.ExecuteTypes.ActivateAction

                    Call SetRadioAndComboText(res, optActivateAction, cboAutoCompleteAction)

                Case DDSPositionSymbol.ExecuteTypes.ActivateProcess

                    Call SetRadioAndComboText(res, optActivateProcess, cboAutoCompleteProcess)

                Case DDSPositionSymbol.ExecuteTypes.ActivateCamera

                    Call SetRadioAndComboText(res, optActivateCamera, cboAutoCompleteCamera)

                Case DDSPositionSymbol.ExecuteTypes.SelectMap

                    Call SetRadioAndComboText(res, optSelectMap, cboAutoCompleteSelectMap)

                ' With no execute action, every option except None is cleared and every combo is
                ' disabled. The properties-screen option stays enabled only when the free-symbol
                ' option is not checked.
                Case DDSPositionSymbol.ExecuteTypes.None
                    optNone.Checked = True
                    optPropertiesScreen.Checked = False
                    optPropertiesScreen.Enabled = Not optFreeSymbol.Checked
                    optActivateAction.Checked = False
                    optActivateProcess.Checked = False
                    optActivateCamera.Checked = False
                    optSelectMap.Checked = False
                    cboAutoCompleteAction.Enabled = False
                    cboAutoCompleteProcess.Enabled = False
                    cboAutoCompleteCamera.Enabled = False
                    cboAutoCompleteSelectMap.Enabled = False

                ' An unknown execute type is reported, and the method returns before
                ' DisableEmptyCombos runs.
                Case Else
                    objComOper.SendErrorToAm5("0", "Execute type error!", ddsErrContext)
                    Exit Sub

            End Select

            ' This runs after the selection above, so an option chosen there is still disabled and
            ' unchecked if its table turns out to be empty.
            Call DisableEmptyCombos()

        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Sub

    ''' <summary>
    ''' Prepares the tab for a symbol bound to a component and fills the component combo with names
    ''' from TableName. The radio passed is Nothing, so an empty list disables OK instead of
    ''' selecting None. Returns False when the fetch fails or an exception is caught; in the catch
    ''' path the function ends without a Return, so its value is False.
    ''' </summary>
    Private Function PrepareTabAndFillNotFreeComponents( _
                                ByVal TableName As String, _
                                ByVal ShouldBeFound As Boolean, _
                                ByVal IsComboValueAlreadySelected As Boolean, _
                                ByVal IsCalledFromGeneralPage As Boolean _
                                                                  ) As Boolean

        Try

            Call PrepareTabForNotFreeSymbol(IsComboValueAlreadySelected)

            If Not FillComboWithComponents(cboAutoCompleteComponents, IsCalledFromGeneralPage, Nothing, _
                                TableName, ShouldBeFound, IsComboValueAlreadySelected) Then
                Return False
            End If
            ' An already chosen component shows its saved name, trimmed; otherwise the combo
            ' starts blank.
            If IsComboValueAlreadySelected Then
                cboAutoCompleteComponents.Text = Trim(ObjPositionSymbol3.ComponentName)

            Else
                cboAutoCompleteComponents.Text = ""

            End If

            Return True

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Function


    ''' <summary>
    ''' Hides the symbol-type group and shows the component name label and combo. Both the
    ''' properties-screen and None options are set to the inverse of IsComboValueAlreadySelected, so
    ''' a fresh selection starts with them checked and a restored one with them cleared.
    ''' </summary>
    Private Sub PrepareTabForNotFreeSymbol(ByVal IsComboValueAlreadySelected As Boolean)

        Try
            grpSymbolType.Visible = False

            optPropertiesScreen.Checked = Not IsComboValueAlreadySelected
            optNone.Checked = Not IsComboValueAlreadySelected

            cboAutoCompleteComponents.Visible = True
            lblComponentName.Visible = True

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds the position object as the subtype for SymbolType only when that type differs from
    ''' LastSavedSymbolType. A matching type returns True without touching the object.
    ''' </summary>
    Private Function ChangePositionObjTypeIfRequired( _
                            ByVal SymbolType As DDSSymbol.SymbolTypes _
                                                    ) As Boolean
        Dim SymbolTypeBackup As Long

        Try
            If ObjPositionSymbol3.LastSavedSymbolType = SymbolType Then
                Return True
            End If

            ' TypeID is read from the old object before the rebuild and written onto the newly
            ' built one, so the swap keeps the type ID the symbol had before.
            SymbolTypeBackup = ObjPositionSymbol3.ObjSymbol.TypeID
            If Not ChangePositionObjType(SymbolType) Then
                Return False
            End If
            ObjPositionSymbol3.ObjSymbol.TypeID = SymbolTypeBackup
            Return True

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Function


    ''' <summary>
    ''' Inserts the symbol into the symbol property table and keeps the returned tag ID in
    ''' SymbolTagID.
    ''' </summary>
    Private Function SaveSymbolInSymbolPropertyTable() As Boolean

        Dim SymbolPropertyTagID As Long
        Try

            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name

            ' The database symbol type ID is derived from SymbolType together with
            ' ObjSymbol.TypeID before the insert. A False result stops the save before anything is
            ' written.
            If Not DDSPositionSymbol.ConvertToDBSymbolTypeID(ObjPositionSymbol3.SymbolType, ObjPositionSymbol3.ObjSymbol.TypeID) Then
                Return False
            End If

            If Not ObjPositionSymbol3.ObjSymbol.InsertNewSymbolInDB(SymbolPropertyTagID, 0) Then
                Return False
            End If
            ObjPositionSymbol3.SymbolTagID = SymbolPropertyTagID
            Return True

        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Function

    ''' <summary>
    ''' Ensures the symbol name is unique in the symbol property table. A clashing name is extended
    ''' by AddExtendedByRecordCountName, and the result is copied to outDiagramSelectedNode so the
    ''' diagram node shows the stored name. Returns False only when the name cannot be extended or
    ''' an exception is caught.
    ''' </summary>
    Private Function MakeSymbolNameUniqueInPropertyTable() As Boolean

        Dim SymbolPropertyTagID As Long
        Try

            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name

            If Not DDSSymbol.IsSymbolNameUniqueInPropertyTable(ObjPositionSymbol3.ObjSymbol.Name, SymbolPropertyTagID) Then
                If Not DDSPositionSymbol.AddExtendedByRecordCountName(ObjPositionSymbol3.ObjSymbol.Name) Then
                    objComOper.SendErrorToAm5("0", "Symbol Name not unique in property table '" & ObjPositionSymbol3.ObjSymbol.Name & "' not found!", ddsErrContext)
                    Return False
                End If
                outDiagramSelectedNode.Name = ObjPositionSymbol3.ObjSymbol.Name

            End If

            Return True

        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Function

    ''' <summary>
    ''' Ensures the node name is unique within this map only, and returns it through outNodeName for
    ''' the position insert. When renamed, the diagram node gets the new name too.
    ''' </summary>
    Private Function MakeNodeNameUnique( _
                ByRef outNodeName As String) As Boolean
        Dim DiagramNameWithoutExt As String

        Try

            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name

            outNodeName = ObjPositionSymbol3.ObjSymbol.SelectedNode.Name
            ' The map is identified by the diagram file name without its extension; for example
            ' "Plant.xml" is checked as "Plant".
            DiagramNameWithoutExt = IO.Path.GetFileNameWithoutExtension(ObjPositionSymbol3.DiagramName)
            If Not DDSSymbol.IsSymbolNameUniqueInMap(outNodeName, DiagramNameWithoutExt) Then
                If Not DDSPositionSymbol.AddExtendedByRecordCountName(outNodeName) Then
                    objComOper.SendErrorToAm5("0", "Symbol Name not unique in position table '" & outNodeName & "' not found!", ddsErrContext)
                    Return False
                End If
                outDiagramSelectedNode.Name = outNodeName

            End If
            Return True

        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Function


    ''' <summary>
    ''' True only when an execute object has been chosen (ID above 0) and the saved execute type
    ''' equals the one asked about. It is used to decide whether a combo should show the stored
    ''' choice.
    ''' </summary>
    Private Function IsExecuteTypeAlreadySelected( _
                        ByVal AppropriateExecuteType As DDSPositionSymbol.ExecuteTypes _
                                                    ) As Boolean
        Try

            Return (ObjPositionSymbol3.ExecuteObjID > 0) AndAlso _
                (ObjPositionSymbol3.ExecuteType = AppropriateExecuteType)

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Function


    ''' <summary>
    ''' Replaces ObjPositionSymbol3 with a new object of the subtype for newPositionObjType, passing
    ''' on the node, palette, index, diagram name, tags and names of the old one.
    ''' </summary>
    Private Function ChangePositionObjType( _
            ByVal newPositionObjType As DDSSymbol.SymbolTypes _
                                            ) As Boolean
        Dim SymbolIndex As Integer
        Dim SymbolPaletteName As String
        Dim PropertyID As Long
        Dim SymbolNode As Syncfusion.Windows.Forms.Diagram.Node
        Dim DiagramName As String
        Dim DiagramNodeTagID As Long
        Dim SymbolName As String

        Try

            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name

            ' Every value the constructors need is copied out before the reference is cleared,
            ' because the old object is unreachable afterwards.
            With ObjPositionSymbol3
                SymbolNode = .ObjSymbol.SelectedNode
                SymbolPaletteName = .ObjSymbol.PaletteName
                SymbolIndex = .ObjSymbol.IndexOf
                DiagramName = .DiagramName
                DiagramNodeTagID = .ObjSymbol.Tag
                PropertyID = .SymbolPositionTagID
                SymbolName = .ObjSymbol.Name
            End With
            ObjPositionSymbol3 = Nothing

            Select Case newPositionObjType
                Case DDSSymbol.SymbolTypes.InputsGroup
                    ObjPositionSymbol3 = New DDSInputsGroupPositionSymbol( _
                                            SymbolNode, _
                                            SymbolPaletteName, _
                                            SymbolIndex, _
                                            DiagramName, _
                                            DiagramNodeTagID, _
                                            PropertyID, _
                                            SymbolName, _
                                            SymbolNode.Name)
                ' Only the map subtype also receives ObjIni and objMapDiagram.
                Case DDSSymbol.SymbolTypes.Map
                    ObjPositionSymbol3 = New DDSMapPositionSymbol( _
                                                    SymbolNode, _
                                                    SymbolPaletteName, _
                                                    SymbolIndex, _
                                                    DiagramName, _
                                                    DiagramNodeTagID, _
                                                    PropertyID, _
                                                    SymbolName, _
                                                    SymbolNode.Name, _
                                                    ObjIni, objMapDiagram)
                Case DDSSymbol.SymbolTypes.FreeOnTheFly
                    ObjPositionSymbol3 = New DDSFreeOnTheFlyPositionSymbol( _
                                            SymbolNode, _
                                            SymbolPaletteName, _
                                            SymbolIndex, _
                                            DiagramName, _
                                            DiagramNodeTagID, _
                                            PropertyID, _
                                            SymbolName, _
                                            SymbolNode.Name)
                Case DDSSymbol.SymbolTypes.FreeEstablished
                    ObjPositionSymbol3 = New DDSFreeEstablishedPositionSymbol( _
                                            SymbolNode, _
                                            SymbolPaletteName, _
                                            SymbolIndex, _
                                            DiagramName, _
                                            DiagramNodeTagID, _
                                            PropertyID, _
                                            SymbolName, _
                                            SymbolNode.Name)

                ' For any other type, Camera and Controller included, the error is reported and
                ' ObjPositionSymbol3 stays Nothing, since it was cleared above.
                Case Else
                    objComOper.SendErrorToAm5("0", "Changing position object type error!", ddsErrContext)
                    Return False
            End Select

            Return True

        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


    ''' <summary>
    ''' Copies the zoom range to the position object. With "display always", IsDisplayAlways becomes
    ''' 1 and the range is fixed at 5 to 200. Otherwise it becomes 0 and the combo texts are used
    ''' with "%" removed; for example "150%" becomes "150", which Option Strict Off converts on
    ''' assignment.
    ''' </summary>
    Private Sub SetZoomValues()
        Try
            With ObjPositionSymbol3
                If Not optDisplayAlways.Checked Then
                    .IsDisplayAlways = 0
                    .ZoomLevelFrom = cboAdvZoomLevelFrom.Text.Replace("%", "")
                    .ZoomLevelTo = cboAdvZoomLevelTo.Text.Replace("%", "")
                Else
                    .IsDisplayAlways = 1
                    .ZoomLevelFrom = 5
                    .ZoomLevelTo = 200
                End If
            End With
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Sub

#End Region


#Region "FnCorror:FetchDataAndDisableEmptyCombo, FillComboWithAnotherComboText, FillComboWithComponents, "

    ''' <summary>
    ''' Only checks whether a table has rows and disables the radio/combo pair when it has none; the
    ''' combo's list is not changed. An empty table still returns True, and False comes only from a
    ''' failed fetch or a caught exception.
    ''' </summary>
    Private Function FetchDataAndDisableEmptyCombo( _
            ByRef Combo As Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete, _
            ByRef radio As System.Windows.Forms.RadioButton, _
            ByVal TableName As String, _
            ByVal ShouldBeFound As Boolean, _
            ByVal IsCalledFromGeneralPage As Boolean _
        ) As Boolean
        Try

            Dim Dtb As New DataTable
            If Not FetchComboComponentsFromDB(Dtb, TableName, IsCalledFromGeneralPage) Then
                Return False
            End If

            If Dtb Is Nothing OrElse Dtb.Rows.Count = 0 Then
                Call DisableEmptyCombo(Combo, radio, TableName)
            End If

            Return True

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Copies the text of AnotherCombo into Combo. When the source is missing or blank, the target
    ''' pair is disabled instead. If there is a radio, None is selected; with no radio, OK is
    ''' disabled, because no other option can stand in.
    ''' </summary>
    Private Function FillComboWithAnotherComboText( _
            ByRef Combo As Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete, _
            ByVal AnotherCombo As Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete, _
            ByRef radio As System.Windows.Forms.RadioButton, _
            ByVal TableName As String _
        ) As Boolean

        Try

            If AnotherCombo Is Nothing OrElse AnotherCombo.Text = "" Then

                Call DisableEmptyCombo(Combo, radio, TableName)

                If Not radio Is Nothing Then
                    optNone.Checked = True
                Else
                    btnOK.Enabled = False
                End If
            Else
                Combo.Text = AnotherCombo.Text
            End If
            Return True

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Fetches component names and binds them to the combo. An empty result disables the pair and
    ''' falls back to None, or disables OK when no radio is given. The list is still bound
    ''' afterwards, so an empty table replaces any earlier items with an empty list.
    ''' </summary>
    Private Function FillComboWithComponents( _
            ByRef Combo As Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete, _
            ByVal IsCalledFromGeneralPage As Boolean, _
            ByRef radio As System.Windows.Forms.RadioButton, _
            ByVal TableName As String, _
            ByVal ShouldBeFound As Boolean, _
            ByVal IsComboValueAlreadySelected As Boolean, _
                    Optional ByVal ShouldFillCombo As Boolean = True _
                        ) As Boolean

        Try

            Dim Dtb As New DataTable
            If Not FetchComboComponentsFromDB(Dtb, TableName, IsCalledFromGeneralPage) Then
                Return False
            End If

            If Dtb Is Nothing OrElse Dtb.Rows.Count = 0 Then
                Call DisableEmptyCombo(Combo, radio, TableName)
                If Not radio Is Nothing Then
                    optNone.Checked = True
                Else
                    btnOK.Enabled = False
                End If
            End If

            If ShouldFillCombo Then

                Call FillComboByDataTable(Dtb, Combo, IsComboValueAlreadySelected, IsCalledFromGeneralPage, TableName)

            End If
            Return True

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


    ''' <summary>
    ''' Returns the fetch result of DDSDB and hands the table back through dtb. Calls from the
    ''' general page get only the components not yet connected, for the current map SOC and userID.
    ''' All other calls get every component name for the map SOC.
    ''' </summary>
    Private Function FetchComboComponentsFromDB( _
            ByRef dtb As DataTable, _
            ByVal TableName As String, _
            ByVal IsCalledFromGeneralPage As Boolean) As Boolean
        Try

            ' Clearing dtb first means the caller's table is replaced entirely by what the query
            ' returns.
            dtb = Nothing

            Dim objdb As New DDSDB
            If IsCalledFromGeneralPage Then
                Return objdb.GetNotConnectedComponentsNames(dtb, TableName, objMapDiagram.MapSOC, userID)
            Else
                Return objdb.GetAllComponentsNames(dtb, TableName, False, objMapDiagram.MapSOC)
            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


    ''' <summary>
    ''' Disables whichever of the radio and combo is given; either may be Nothing. The radio is also
    ''' unchecked, so a disabled option cannot stay selected.
    ''' </summary>
    Private Sub DisableEmptyCombo( _
            ByRef Combo As Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete, _
            ByRef radio As System.Windows.Forms.RadioButton, _
            ByVal TableName As String)

        Try

            If Not radio Is Nothing Then
                radio.Enabled = False
                radio.Checked = False
            End If

            If Not Combo Is Nothing Then
                Combo.Enabled = False
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Sub

    ''' <summary>
    ''' Builds the auto-complete list from the Name column, trimming each value. In a multi-site
    ''' setup, names starting with "NetworkDiagram" get their site appended; for example
    ''' "NetworkDiagram1" at site "North" becomes "NetworkDiagram1_North".
    ''' </summary>
    Private Sub FillComboByDataTable( _
        ByVal dtb As DataTable, _
        ByRef Combo As Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete, _
        ByVal IsComboValueAlreadySelected As Boolean, _
        ByVal IsCalledFromGeneralPage As Boolean, _
        ByVal TableName As String _
    )
        Dim arrdata As ArrayList
        Dim i As Integer
        Dim strComponentName As String  'and site name
        Try
            'Fill the combo
            arrdata = New ArrayList
            For i = 0 To dtb.Rows.Count() - 1
                strComponentName = Trim(dtb.Rows(i).Item("Name").ToString())
                If Not ObjIni Is Nothing AndAlso _
                    ObjIni.MultiSite AndAlso _
                    strComponentName.StartsWith("NetworkDiagram") Then
                    ' SOC and SiteName are written onto the position object for each matching row,
                    ' so after the loop they hold the values of the last such row.
                    ObjPositionSymbol3.SOC = dtb.Rows(i).Item("SOC")
                    ObjPositionSymbol3.SiteName = DDSMapDiagram.GetSiteNameBySOC(dtb.Rows(i).Item("SOC"))

                    arrdata.Add(strComponentName & "_" & ObjPositionSymbol3.SiteName)

                Else
                    arrdata.Add(Trim(dtb.Rows(i).Item("Name").ToString()))

                End If

            Next i

            ' On the general page, with a component already chosen on a unique connection, the
            ' saved name is added to the list so the current choice remains available.
            If IsCalledFromGeneralPage AndAlso IsComboValueAlreadySelected AndAlso ObjPositionSymbol3.IsUniqueConnection Then
                arrdata.Add(Trim(ObjPositionSymbol3.ComponentName))
            ElseIf arrdata.Count = 0 Then
            End If

            ' The list is bound through the inner auto-complete control's DataSource, which
            ' replaces its previous items.
            Combo.AutoCompleteControl.DataSource = arrdata

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck; only the check is handled here. Other combos
    ''' are disabled using the sender's name, and the Action combo is refilled with all actions,
    ''' showing the saved one if an action was already the execute target.
    ''' </summary>
    Private Sub optActivateAction_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optActivateAction.CheckedChanged
        Try
            If optActivateAction.Checked Then
                DisableOtherCombos(CType(sender, RadioButton).Name)
                If Not FillComboWithComponents(cboAutoCompleteAction, False, optActivateAction, _
                            "Action", False, IsExecuteTypeAlreadySelected(DDSPositionSymbol.ExecuteTypes.ActivateAction), True) Then
                    Exit Sub
                End If
                ' OK is enabled from ShouldEnableOKButton before ExecuteType is switched to
                ' ActivateAction. If the fill fails, the handler exits and neither line runs.
                btnOK.Enabled = ShouldEnableOKButton()
                ObjPositionSymbol3.ExecuteType = DDSPositionSymbol.ExecuteTypes.ActivateAction
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub


#End Region

End Class
End Namespace
