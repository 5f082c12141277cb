' Drives a property dialog for a diagram symbol held in ObjPositionSymbol3. On load it closes
' itself if the diagram selection no longer matches outDiagramSelectedNode; otherwise it
' translates the texts and branches on the symbol type to prepare the tabs and fill the component
' combo. Radio options on the execute tab choose which action combo is enabled.
' ShouldEnableOKButton and GetExecuteOptionChecked later read those options and combo texts back.
' Nearly every method catches its own exceptions and reports them through
' objComOper.SendErrorToAm5, using the shared ddsErrContext string to name the failing method.
#Region " Imports "
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Diagram
Imports System.Collections.Generic
#End Region

Namespace TabSheetsWithComboDropDown
Partial Public Class frmSymbolProperty
    Inherits System.Windows.Forms.Form

#Region " Variables "

    ''' <summary>
    ''' Error context passed to SendErrorToAm5. Each method rebuilds it as messageDDSErrContext plus
    ''' its own method name, so after nested calls it names whichever method set it last.
    ''' </summary>
    Private ddsErrContext As String
    ''' <summary>
    ''' Prefix placed in front of the method name in ddsErrContext; nothing in this class assigns
    ''' it.
    ''' </summary>
    Private messageDDSErrContext As String

#End Region

#Region "Windows Form Designer generated code"

#End Region

#Region "Methods"

    '''**********************************************************  
    '''* Procedure Name: Main
    '''* Description: The main entry point for the application.
    '''* Parameters: 
    '''* Returns: 
    '''**********************************************************  
    <STAThread()> Public Shared Sub Main()
        ' Starts a Windows Forms message loop on this thread without passing any form. STAThread
        ' is needed because Windows Forms controls require a single-threaded apartment.
        Application.Run()
    End Sub

    '''**********************************************************  
    '''* Procedure Name: PrepareTabForFreeSymbols
    '''* Description: Prepares the execute tab for free symbols
    '''* Parameters:
    '''* Returns: 
    '''********************************************************** 
    Private Sub PrepareTabForFreeSymbols(ByVal ShouldCleanSymbolName As Boolean)
        ' For free symbols the properties-screen option is disabled before the radio buttons are
        ' prepared. This keeps it from being chosen, which GetExecuteOptionChecked would reject
        ' for free symbols anyway.
        Try
            optPropertiesScreen.Enabled = False
            PrepareExecuteTabRadioButtons()
        Catch ex As Exception
            ' Built only in the catch block, so the context names this method when the error is
            ' sent.
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' The HRESULT mapped from the exception is sent as a string code, followed by the
            ' message and the method context; the same reporting pattern repeats in the other
            ' catch blocks.
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    '''**********************************************************  
    '''* Procedure Name: PrepareTabAndFillInputsGroupFreeComponents
    '''* Description: Executes all the operations needed to dress the tab up when the form is focused
    '''* Parameters: 
    '''* Returns: 
    '''********************************************************** 
    Private Function PrepareTabAndFillInputsGroupFreeComponents(ByVal IsComboValueAlreadySelected As Boolean, ByVal TableName As String) As Boolean
        ' Shared preparation for an inputs-group symbol: the component combo is filled from the
        ' "IGRP" table passed by Form1_Load.
        Try
            'IGRP
            PrepareTabForMapOrInputGroups(IsComboValueAlreadySelected, TableName)
            ' Marks the inputs-group option as the chosen symbol type once the shared preparation
            ' has run.
            optInputsGroup.Checked = True
            ' A caught exception skips this line, so the function then returns the default False
            ' and Form1_Load exits early.
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    '''**********************************************************  
    '''* Procedure Name: PrepareTabAndFillMapFreeComponents
    '''* Description: Executes all the operations needed to dress the tab up when the form is focused
    '''* Parameters: 
    '''* Returns: 
    '''********************************************************** 
    Private Function PrepareTabAndFillMapFreeComponents(ByVal IsComboValueAlreadySelected As Boolean, ByVal TableName As String) As Boolean
        ' Same flow as the inputs-group version, but Form1_Load passes the "MAP" table.
        Try
            'MAP
            PrepareTabForMapOrInputGroups(IsComboValueAlreadySelected, TableName)
            ' Marks the free-map option as the chosen symbol type after the combo has been filled.
            optMapFree.Checked = True
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


    '''**********************************************************  
    '''* Procedure Name: PrepareTabForMapOrInputGroups
    '''* Description: Executes all the operations needed to dress the tab up when the form is focused
    '''* Parameters: 
    '''* Returns: 
    '''********************************************************** 
    Private Function PrepareTabForMapOrInputGroups(ByVal IsComboValueAlreadySelected As Boolean, ByVal TableName As String) As Boolean
        ' Shared by the map and inputs-group paths; its Boolean result reports whether
        ' FillComboWithComponents succeeded.
        Try
            grpSymbolType.Visible = True
            ' With no earlier selection, both the properties-screen and none options get checked;
            ' with an existing value they are both cleared, leaving the stored choice in place.
            optPropertiesScreen.Checked = (Not IsComboValueAlreadySelected)
            optNone.Checked = (Not IsComboValueAlreadySelected)
            ' The component label and combo are hidden for these symbol types, but the combo is
            ' still filled below so its text can carry the chosen name.
            lblComponentName.Visible = False
            cboAutoCompleteComponents.Visible = False
            ' A failed fill ends the method with False before any text is set on the combo.
            If Not FillComboWithComponents(cboAutoCompleteComponents, True, Nothing, TableName, True, IsComboValueAlreadySelected, True) Then
                Return False
            End If
            If (IsComboValueAlreadySelected) Then
                ' With an existing value, the stored component name is shown, trimmed of
                ' surrounding spaces. For example, "  Lobby " becomes "Lobby".
                cboAutoCompleteComponents.Text = Trim(ObjPositionSymbol3.ComponentName)
            Else
                ' Without an existing value the combo is blanked, so ShouldEnableOKButton treats
                ' it as empty until the user picks an item.
                cboAutoCompleteComponents.Text = ""
            End If
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    '''**********************************************************  
    '''* Procedure Name: PrepareForCameraSymbol
    '''* Description: Busy work in the form load to get all the combos primed for camera symbols
    '''* Parameters: 
    '''* Returns: 
    '''********************************************************** 
    Private Sub PrepareForCameraSymbol()
        Try
            ' Context is set before the work, so the catch block below reuses it rather than
            ' rebuilding it.
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' Disables the tab at index 1 of tabControlAdv1, so the tab order set up in the
            ' designer matters here.
            tabControlAdv1.TabPages(1).TabEnabled = False
            ' Camera symbols get a fixed execute type of ActivateCamera instead of one taken from
            ' the radio buttons.
            ObjPositionSymbol3.ExecuteType = DDSPositionSymbol.ExecuteTypes.ActivateCamera
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    '''**********************************************************  
    '''* Procedure Name: PrepareForControllerSymbol
    '''* Description: Busy work in the form load to get all the combos primed for controller symbols
    '''* Parameters: 
    '''* Returns: 
    '''********************************************************** 
    Private Sub PrepareForControllerSymbol()
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' Disables the same second tab as the camera path.
            tabControlAdv1.TabPages(1).TabEnabled = False
            ' Controller symbols always open the properties screen when executed.
            ObjPositionSymbol3.ExecuteType = DDSPositionSymbol.ExecuteTypes.OpenPropertiesScreen
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    '''**********************************************************  
    '''* Procedure Name: ShouldEnableOKButton
    '''* Description: 
    '''* Parameters: 
    '''* Returns: 
    '''********************************************************** 
    Private Function ShouldEnableOKButton() As Boolean
        ' First requires that the symbol's identifying input is present, then that the selected
        ' execute option is complete.
        Try
            ' Stays False for any symbol type not listed below, which makes the function return
            ' False.
            Dim isCombo2ndTextValid As Boolean

            Select Case ObjPositionSymbol3.SymbolType
                Case DDSSymbol.SymbolTypes.Controller, DDSSymbol.SymbolTypes.Input, DDSSymbol.SymbolTypes.Output, DDSSymbol.SymbolTypes.Camera, DDSSymbol.SymbolTypes.Network, DDSSymbol.SymbolTypes.Door
                    ' Connected component types all share the one component combo; any non-empty
                    ' text counts, with no check against the list.
                    isCombo2ndTextValid = (cboAutoCompleteComponents.Text <> "")
                Case DDSSymbol.SymbolTypes.InputsGroup
                    isCombo2ndTextValid = (cboAutoCompleteInputsGroup.Text <> "")
                Case DDSSymbol.SymbolTypes.Map
                    isCombo2ndTextValid = (cboAutoCompleteMapFree.Text <> "")
                Case DDSSymbol.SymbolTypes.FreeEstablished, DDSSymbol.SymbolTypes.FreeOnTheFly
                    ' Free symbols need no combo; they only need the free-symbol option to be
                    ' checked.
                    isCombo2ndTextValid = optFreeSymbol.Checked
            End Select

            ' Empty branches accept the current option. For example, an Input symbol with
            ' component text "X" and optActivateAction checked but an empty action combo matches
            ' no branch, is not a Map, and returns False.
            If isCombo2ndTextValid Then
                ' None and properties-screen need no extra selection, so they always pass here.
                If optNone.Checked OrElse optPropertiesScreen.Checked Then
                ElseIf optActivateAction.Checked AndAlso cboAutoCompleteAction.Text <> "" Then
                ElseIf optActivateProcess.Checked AndAlso cboAutoCompleteProcess.Text <> "" Then
                ElseIf optActivateCamera.Checked AndAlso cboAutoCompleteCamera.Text <> "" Then
                ElseIf optSelectMap.Checked AndAlso cboAutoCompleteSelectMap.Text <> "" Then
                ElseIf ObjPositionSymbol3.SymbolType = DDSSymbol.SymbolTypes.Map Then
                Else
                    Return False
                End If
            Else
                Return False
            End If

            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    '''**********************************************************  
    '''* Procedure Name: TranslateMe
    '''* Description: This function translates the form texts
    '''* Parameters: none
    '''* Returns:none
    '''********************************************************** 
    Private Sub TranslateMe()
        ' Fills every caption from objTranslation. Form1_Load calls this first and then replaces
        ' Me.Text with the symbol header.
        Try
            Me.Text = objTranslation.SYMBOL_PROPERTY_TITLE
            lblComponentName.Text = objTranslation.LBL_COMPONENT_NAME_TEXT
            lblSymbolName.Text = objTranslation.LBL_SYMBOL_NAME_TEXT
            optFreeSymbol.Text = objTranslation.OPT_FREE_SYMBOL_TEXT
            optInputsGroup.Text = objTranslation.OPT_INPUTS_GROUP_TEXT
            optMapFree.Text = objTranslation.OPT_MAP_FREE_TEXT
            lblAnimation.Text = objTranslation.LBL_ANIMATION_TEXT
            grpSymbolType.Text = objTranslation.GRP_SYMBOL_TYPE_TEXT
            tabPageAdvZoomLevel.Text = objTranslation.TAB_PAGE_ADV_ZOOM_LEVEL_TEXT
            grpZoomLevel.Text = objTranslation.GRP_ZOOM_LEVEL_TEXT
            optDisplayAlways.Text = objTranslation.OPT_DISPLAY_ALWAYS_TEXT
            lblZoomLevelFrom.Text = objTranslation.LBL_ZOOM_LEVEL_FROM_TEXT
            lblZoomLevelTo.Text = objTranslation.LBL_ZOOM_LEVEL_TO_TEXT
            tabPageAdvExecute.Text = objTranslation.TAB_PAGE_ADV_EXECUTE_TEXT
            optPropertiesScreen.Text = objTranslation.OPT_PROPERTIES_SCREEN_TEXT
            optNone.Text = objTranslation.OPT_NONE_TEXT
            optActivateAction.Text = objTranslation.OPT_ACTIVATE_ACTION_TEXT
            optActivateProcess.Text = objTranslation.OPT_ACTIVATE_PROCESS_TEXT
            optActivateCamera.Text = objTranslation.OPT_ACTIVATE_CAMERA_TEXT
            optSelectMap.Text = objTranslation.OPT_SELECT_MAP_TEXT
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    '''**********************************************************  
    '''* Procedure Name: DisableOtherCombos
    '''* Description: Purpose of this procedure is, when user selects on option which will 
    '''*              put some other combo under action, this procedure will disable
    '''*              all other combos (actions), leaving active just the one which user selected      
    '''* Parameters: string ComboName
    '''* Returns:none
    '''********************************************************** 
    Private Sub DisableOtherCombos(ByVal ComboName As String)
        ' Keyed on the option's Name string. A name that matches no case changes nothing, so
        ' renaming a radio button breaks its case silently.
        Try
            Select Case ComboName
                ' Options that need no target leave all four action combos disabled.
                Case "optNone"
                    cboAutoCompleteAction.Enabled = False
                    cboAutoCompleteProcess.Enabled = False
                    cboAutoCompleteCamera.Enabled = False
                    cboAutoCompleteSelectMap.Enabled = False
                Case "optPropertiesScreen"
                    cboAutoCompleteAction.Enabled = False
                    cboAutoCompleteProcess.Enabled = False
                    cboAutoCompleteCamera.Enabled = False
                    cboAutoCompleteSelectMap.Enabled = False
                Case "optActivateAction"
                    ' Each activate option enables only its own combo and disables the other
                    ' three, so at most one action combo is enabled after any of these cases.
                    cboAutoCompleteAction.Enabled = True
                    cboAutoCompleteProcess.Enabled = False
                    cboAutoCompleteCamera.Enabled = False
                    cboAutoCompleteSelectMap.Enabled = False
                Case "optActivateProcess"
                    cboAutoCompleteProcess.Enabled = True
                    cboAutoCompleteAction.Enabled = False
                    cboAutoCompleteCamera.Enabled = False
                    cboAutoCompleteSelectMap.Enabled = False
                Case "optActivateCamera"
                    cboAutoCompleteCamera.Enabled = True
                    cboAutoCompleteAction.Enabled = False
                    cboAutoCompleteProcess.Enabled = False
                    cboAutoCompleteSelectMap.Enabled = False
                Case "optSelectMap"
                    cboAutoCompleteSelectMap.Enabled = True
                    cboAutoCompleteAction.Enabled = False
                    cboAutoCompleteProcess.Enabled = False
                    cboAutoCompleteCamera.Enabled = False
                Case "optInputsGroup"
                    cboAutoCompleteSelectMap.Enabled = False
                    cboAutoCompleteAction.Enabled = False
                    cboAutoCompleteProcess.Enabled = False
                    cboAutoCompleteCamera.Enabled = False

                    ' The map combo text is cleared before the switch, so a value from the other
                    ' symbol type does not stay behind for ShouldEnableOKButton to read.
                    cboAutoCompleteMapFree.Text = ""

                    ' The inputs-group and map combos are mutually exclusive: enabling one
                    ' disables the other.
                    cboAutoCompleteInputsGroup.Enabled = True
                    cboAutoCompleteMapFree.Enabled = False
                Case "optMapFree"
                    cboAutoCompleteSelectMap.Enabled = False
                    cboAutoCompleteAction.Enabled = False
                    cboAutoCompleteProcess.Enabled = False
                    cboAutoCompleteCamera.Enabled = False
                    ' Mirrors the inputs-group case: the inputs-group text is cleared and only the
                    ' map combo stays enabled.
                    cboAutoCompleteInputsGroup.Text = ""

                    cboAutoCompleteMapFree.Enabled = True
                    cboAutoCompleteInputsGroup.Enabled = False
            End Select
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    '''**********************************************************  
    '''* Procedure Name: IsComboTextValid
    '''* Description: Receives the text of the combo and tells whether it holds a real selection
    '''* Parameters: 
    '''* Returns: false if combo is with empty text, with the initial text or with "To be selected!", 
    '''*          else it returns true (combo is with right text)
    '''********************************************************** 
    Private Function IsComboTextValid(ByVal ComboText As String, ByVal InitText As String) As Boolean
        ' Returns False for empty text, for the initial placeholder, or for text ending in the
        ' translated "to be selected" phrase plus "!". For example, with InitText "Choose", the
        ' text "Choose" gives False.
        Try
            'We need to check if  user selected just "To be selected", or selected action from combo,
            'before we can save coordinates in database
            If ComboText = "" OrElse ComboText = InitText OrElse ComboText.EndsWith(objTranslation.TO_BE_SELECTED & "!") Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    '''**********************************************************  
    '''* Procedure Name: GetExecuteOptionChecked
    '''* Description: This function clarifies the execute type of the position symbol
    '''* Parameters: 
    '''* Returns: DDSPositionSymbol.ExecuteTypes
    '''********************************************************** 
    Private Function GetExecuteOptionChecked(ByVal inSymbolType As DDSSymbol.SymbolTypes) As DDSPositionSymbol.ExecuteTypes
        ' One error message serves both rejected cases below.
        Dim errString As String
        Try
            errString = "Fatal Error: Execute type error!"
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' Walks grpExecute's controls in collection order and returns on the first checked
            ' radio button. Non-radio controls are skipped.
            For Each ctl As Control In grpExecute.Controls
                If TypeOf (ctl) Is RadioButton AndAlso CType(ctl, RadioButton).Checked = True Then
                    Select Case ctl.Name
                        Case optNone.Name
                            Return DDSPositionSymbol.ExecuteTypes.None
                        Case optPropertiesScreen.Name
                            ' The properties screen is refused for both free symbol types; the
                            ' error is reported and ErrorType returned.
                            If inSymbolType = DDSSymbol.SymbolTypes.FreeOnTheFly OrElse _
                                inSymbolType = DDSSymbol.SymbolTypes.FreeEstablished Then
                                objComOper.SendErrorToAm5("0", errString, ddsErrContext)
                                Return DDSPositionSymbol.ExecuteTypes.ErrorType
                            Else
                                Return DDSPositionSymbol.ExecuteTypes.OpenPropertiesScreen
                            End If
                        Case optActivateAction.Name
                            Return DDSPositionSymbol.ExecuteTypes.ActivateAction
                        Case optActivateProcess.Name
                            Return DDSPositionSymbol.ExecuteTypes.ActivateProcess
                        Case optActivateCamera.Name
                            Return DDSPositionSymbol.ExecuteTypes.ActivateCamera
                        Case optSelectMap.Name
                            Return DDSPositionSymbol.ExecuteTypes.SelectMap
                        ' A checked radio button in the group whose name matches none of the known
                        ' options is reported as an error.
                        Case Else
                            objComOper.SendErrorToAm5("0", errString, ddsErrContext)
                            Return DDSPositionSymbol.ExecuteTypes.ErrorType
                    End Select
                End If
            Next

            'To avoid the warning
            Return DDSPositionSymbol.ExecuteTypes.None
        Catch ex As Exception
            ' Context was set at the start of the Try, so it is reused here.
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    '''**********************************************************  
    '''* Procedure Name: AfterDropDownPopup
    '''* Description: Does nothing
    '''* Parameters: sender, e
    '''* Returns: 
    '''********************************************************** 
    Private Sub AfterDropDownPopup(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    '''**********************************************************  
    '''* Procedure Name: FindNode
    '''* Description: searching for node in tree collection
    '''* Parameters: 
    '''* Returns: the node found, or Nothing
    '''********************************************************** 
    Private Function FindNode(ByVal nodes As System.Windows.Forms.TreeNodeCollection, ByVal text As String) As System.Windows.Forms.TreeNode
        ' Depth-first search that checks a whole level before descending. For example, if "B" sits
        ' under the first root and also under the second root's child, the copy under the first
        ' root is returned.
        Try
            Dim node As System.Windows.Forms.TreeNode
            'search for a match at the current level

            For Each node In nodes
                ' Matching is an exact, case-sensitive comparison of node text.
                If node.Text = text Then
                    Return node
                End If
            Next

            'search the child trees of this level
            For Each node In nodes
                Dim child As System.Windows.Forms.TreeNode
                ' Recurses into each node's children in order and stops at the first subtree that
                ' returns a node.
                child = FindNode(node.Nodes, text)

                If child Is Nothing = False Then
                    Return child
                End If
            Next

            ' An empty collection or no match at any depth gives Nothing.
            Return Nothing
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            ' On error, the exception is reported and Nothing is returned, so callers cannot tell
            ' a failure from no match.
            Return Nothing
        End Try
    End Function

    '''**********************************************************  
    '''* Procedure Name: Form1_Load
    '''* Description: Defines the form setups
    '''* Parameters: 
    '''* Returns: 
    '''********************************************************** 
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Decides whether the component name is shown. It is set from ComponentID in the connected
        ' branch, or again later when a saved position exists.
        Dim isComponentNameVisible As Boolean
        ' Only assigned in the free-symbol branch. Otherwise it stays False, and that False is
        ' what the inputs-group path receives.
        Dim isPropertyAlreadySaved As Boolean
        Dim isPositionAlreadySet As Boolean
        Dim LastSelectedItemState As String
        Try
            ' Set once at the top, so all later error reports from this handler name Form1_Load.
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            'If our Node is changed, close prop form
            With symbolFormDiagram.Controller.View
                ' With an empty selection the check is skipped and the dialog opens normally.
                If .SelectionList.Count > 0 Then
                    ' If the first selected diagram node is not the node this dialog was opened
                    ' for, the selection is cleared and the form closes before any setup.
                    If Not outDiagramSelectedNode.Name = .SelectionList.Item(0).Name Then
                        .SelectionList.Clear()
                        Me.Close()
                        Exit Sub
                    End If
                End If
            End With
            'to translate text in form
            TranslateMe()
            'and to make this header....
            Me.Text = ObjPositionSymbol3.GetSymbolPositionPropertyHeader()

            ' Free symbols read their saved state from the database; connected symbols take the
            ' name and component from the symbol object.
            If ObjPositionSymbol3.IsSymbolFree Then
                'if symbol is free, we get info if is already saved in db
                'if symbol is established then even if we don't have position saved in db this is done automaticaly
                'so we don't have to check is it established symbol, it will be just free symbol without position in db

                'We get info is symbol property (S_NAME in DDS_SYMB table) saved in db
                isPropertyAlreadySaved = IsSymbolPropertyAlreadySaved()
                ' AndAlso skips the position lookup when the property itself is not saved, so a
                ' position is never counted without a saved property.
                isPositionAlreadySet = isPropertyAlreadySaved AndAlso IsSymbolPositionAlreadySaved()

                grpSymbolType.Visible = True
                optFreeSymbol.Checked = True

                ' Records the current type as the last saved one.
                ObjPositionSymbol3.LastSavedSymbolType = ObjPositionSymbol3.SymbolType
            Else
                ' A component ID above zero means a component is linked. For example, ID 12 gives
                ' True and ID 0 gives False.
                isComponentNameVisible = (ObjPositionSymbol3.ComponentID > 0)
                optPropertiesScreen.Enabled = True

                LastSelectedItemState = lblComponentName.Text
                ' DirectCast requires a DDSConnectedPositionSymbol here; any other type throws,
                ' and the exception goes to the catch below.
                lblComponentName.Text = DirectCast(ObjPositionSymbol3, DDSConnectedPositionSymbol).SymbolComponent & ":"

                ' Shows the symbol name taken from the linked symbol object.
                txtSymbolName.Text = ObjPositionSymbol3.ObjSymbol.Name
            End If

            'If symbol is free we already got states before, if isn't we will get it now
            If isPositionAlreadySet Then isComponentNameVisible = (ObjPositionSymbol3.ComponentID > 0)

            ' Dispatch on symbol type. A fill failure in any branch exits before the name box gets
            ' focus.
            If ObjPositionSymbol3.SymbolType.Equals(DDSSymbol.SymbolTypes.FreeOnTheFly) OrElse ObjPositionSymbol3.SymbolType.Equals(DDSSymbol.SymbolTypes.FreeEstablished) Then
                PrepareTabForFreeSymbols(True)
            ElseIf ObjPositionSymbol3.SymbolType.Equals(DDSSymbol.SymbolTypes.Door) Then
                ' Door symbols fill from the "Reader" components; the Boolean arguments differ
                ' between types.
                If Not PrepareTabAndFillNotFreeComponents("Reader", False, isComponentNameVisible, True) Then Exit Sub
            ElseIf ObjPositionSymbol3.SymbolType.Equals(DDSSymbol.SymbolTypes.Input) Then
                If Not PrepareTabAndFillNotFreeComponents("Input", True, isComponentNameVisible, True) Then Exit Sub
            ElseIf ObjPositionSymbol3.SymbolType.Equals(DDSSymbol.SymbolTypes.Output) Then
                If Not PrepareTabAndFillNotFreeComponents("Output", True, isComponentNameVisible, True) Then Exit Sub
            ElseIf ObjPositionSymbol3.SymbolType.Equals(DDSSymbol.SymbolTypes.Controller) Then
                ' Controller and camera branches run their extra setup only after a successful
                ' fill, so the tab stays enabled if the fill fails.
                If Not PrepareTabAndFillNotFreeComponents("Controller", True, isComponentNameVisible, False) Then Exit Sub
                PrepareForControllerSymbol()
            ElseIf ObjPositionSymbol3.SymbolType.Equals(DDSSymbol.SymbolTypes.Camera) Then
                If Not PrepareTabAndFillNotFreeComponents("Camera", False, isComponentNameVisible, True) Then Exit Sub
                PrepareForCameraSymbol()
            ElseIf ObjPositionSymbol3.SymbolType.Equals(DDSSymbol.SymbolTypes.Network) Then
                If Not PrepareTabAndFillNotFreeComponents("Network", True, isComponentNameVisible, True) Then Exit Sub
            ElseIf ObjPositionSymbol3.SymbolType.Equals(DDSSymbol.SymbolTypes.InputsGroup) Then
                ' Inputs groups receive isPropertyAlreadySaved as their "already selected" flag,
                ' while maps below receive isComponentNameVisible.
                If Not PrepareTabAndFillInputsGroupFreeComponents(isPropertyAlreadySaved, "IGRP") Then Exit Sub
            ElseIf ObjPositionSymbol3.SymbolType.Equals(DDSSymbol.SymbolTypes.Map) Then
                If Not PrepareTabAndFillMapFreeComponents(isComponentNameVisible, "MAP") Then Exit Sub
            Else
                ' Any other symbol type is reported along with its enum name, and setup stops.
                objComOper.SendErrorToAm5("0", "Wrong symbol type! - '" & ObjPositionSymbol3.SymbolType.ToString() & "'", ddsErrContext)
                Exit Sub
            End If
            ' Focus goes to the symbol name box only after every preparation step has finished.
            txtSymbolName.Focus()
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Moves focus to the name box whenever the general tab is entered.
    ''' </summary>
    Private Sub tabPageAdvGeneral_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            'we first set focus on textBox of Symbol name, because one symbol name must be set 
            'at least before position is saved
            txtSymbolName.Focus()
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Builds six entries per input string, adding the suffixes 0 to 5. For example, "A" and "B"
    ''' give A0 through A5 and B0 through B5, twelve items in all.
    ''' </summary>
    Private Function GenerateTestDataSource(ByVal TestString1 As String,
                                            Optional ByVal Teststring2 As String = Nothing) As ArrayList
        Try
            Dim ArrList As New ArrayList
            Dim TmpList As New ArrayList
            Dim iCounter As Integer

            ' A second string is used only when it is not Nothing; an empty string still adds six
            ' entries.
            If Teststring2 IsNot Nothing Then
                TmpList.AddRange(New String() {TestString1, Teststring2})
            Else
                TmpList.AddRange(New String() {TestString1})
            End If

            For Each sCurrValue As String In TmpList
                For iCounter = 0 To 5
                    ArrList.Add(sCurrValue & iCounter.ToString)
                Next
            Next

            ' On an exception this line is skipped and the function returns Nothing.
            Return ArrList
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


#End Region

    ''' <summary>
    ''' Re-prepares the execute radio buttons on every entry to the tab, so they reflect the
    ''' symbol's current state rather than only the state at load time.
    ''' </summary>
    Private Sub tabPageAdvExecute_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabPageAdvExecute.Enter
        Try

            ' Runs on every entry, not just the first, so any radio-button setup that
            ' PrepareExecuteTabRadioButtons makes is applied again each time the tab is opened.
            PrepareExecuteTabRadioButtons()

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

End Class
End Namespace
