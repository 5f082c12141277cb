' Handles the symbol editor form's menu, toolbar, mouse, colour-picker and scripting events,
' working on the diagram2 canvas and on state shared across the class. When the pointer hovers
' with no button pressed, the handler re-analyses the symbol under the pointer into
' ObjPositionSymbol2. IsSymbolFree and ShowPropetyScreen read that object later, and the property
' screen can assign a position tag and then call SaveDiagramFile. SaveDiagramFile writes the
' diagram and then the serialized script from scriptingMgr into one file, so
' InitializeScriptingManager must run before any save or script command. The dash-style and
' line-width handlers edit the form-level selectedNode and mark the diagram modified only on a
' real change. Nearly every handler catches its exceptions and sends them to
' objComOper.SendErrorToAm5, with a context made of a prefix plus the running method's name.
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports Syncfusion.Runtime.Serialization
Imports Syncfusion.Scripting
Imports Syncfusion.Scripting.Design

Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
Partial Public Class SymbolForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the context string last built by a handler: the prefix in messageWELDAVIKErrContext
    ''' followed by the name of the running method. It is passed as the third argument to
    ''' objComOper.SendErrorToAm5.
    ''' </summary>
    Private weldavikErrContext As String
    ''' <summary>
    ''' Prefix joined to every method name when weldavikErrContext is built.
    ''' </summary>
    Private messageWELDAVIKErrContext As String
    'Public Const TEST_SCRIPT_PATH As String = "C:\Documents and Settings\user\My Documents\Syncfusion\EssentialStudio\5.1.0.51\WELDAVIK\Development\PositionFromSymbolBuilder\_TESTSCRIPT\testscript.cs"

    Private Sub barItemUngroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles barItemUngroup.Click, biUnGroup.Click
        Try
            ' The flag is True only while UnGroup runs, so the model removes the grouped nodes
            ' without its usual checking. The Finally sets it back to False even when UnGroup
            ' throws, so later removals never run with the flag still raised.
            objModel.ShouldRemoveWithoutChecking = True
            Try
                ' diagram2.Controller is cast to Controller to reach UnGroup. An
                ' InvalidCastException here still runs the Finally first and is then reported by
                ' the outer Catch.
                CType(diagram2.Controller, Controller).UnGroup()
            Finally
                objModel.ShouldRemoveWithoutChecking = False
            End Try
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub mnuLayout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles biLayOutModes.Click
        Try
            ' Each click builds a new LayoutDialog bound to Diagram and calls Show rather than
            ' ShowDialog.
            Dim objLayoutDialog As Syncfusion.Windows.Forms.Diagram.Controls.LayoutDialog = New Syncfusion.Windows.Forms.Diagram.Controls.LayoutDialog(Diagram)
            objLayoutDialog.Show()
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' SpaceAcross, SpaceDown, SameWidth, SameHeight and SameSize are called on diagram2 itself.
    ''' These five handlers differ only in which call they make, and each is bound to both a menu
    ''' item and a toolbar button.
    ''' </summary>
    Private Sub barItemSpaceAcross_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles barItemSpaceAcross.Click, biSpaceAcross.Click
        Try
            diagram2.SpaceAcross()
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Either the menu item or the toolbar button raises this same handler.
    ''' </summary>
    Private Sub barItemSpaceDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles barItemSpaceDown.Click, biSpaceDown.Click
        Try
            diagram2.SpaceDown()
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub barItemSameWidth_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles barItemSameWidth.Click, biSameWidth.Click
        Try
            diagram2.SameWidth()
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub barItemSameHeight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles barItemSameHeight.Click, biSameHeight.Click
        Try
            diagram2.SameHeight()
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub barItemSameSize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles barItemSameSize.Click, biSameSize.Click
        Try
            diagram2.SameSize()
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every pointer move. It refreshes the form-level ObjPositionSymbol2 from the node
    ''' under the pointer and builds the tooltip text from that symbol's type. The error context is
    ''' set first, so the single Catch at the end can use it for any step.
    ''' </summary>
    Private Sub diagram2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles diagram2.MouseMove
        'Variables declarations
        Dim ObjAnalyzer As WELDAVIKSymbolAnalyzer
        ' This local hides the form-level selectedNode for the rest of the method.
        Dim selectedNode As Node
        ' Starts empty, so a symbol type not listed in the Select Case below ends with an empty
        ' tooltip text.
        Dim prvTooltip As String = ""
        Dim WELDAVIKErrorOccured As Boolean
        Try
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name

            'Initial value
            selectedNode = Nothing
            'If no node is present, do nothing
            If diagram2.Controller.NodesHit.Count = 0 Then
                ' With no node under the pointer, the method returns before touching
                ' ObjPositionSymbol2 or the tooltip, so both keep what the last hover left in
                ' them.
                Exit Sub
            End If

            'Does nothing if the user is going to call the appropriate dialog.
            If e.Button = MouseButtons.Right OrElse e.Button = MouseButtons.Left Then
                ' A held left or right button means the user is clicking or dragging, so no
                ' analysis is done until the buttons are released.
                Exit Sub
            End If

            'Create analyzer object
            ObjAnalyzer = New WELDAVIKSymbolAnalyzer(objModel, diagram2, objIni, objMapDiagram)
            ' When the analyzer reports failure, ObjPositionSymbol2 is cleared. IsSymbolFree then
            ' returns False, and ShowPropetyScreen reports the missing object instead of editing a
            ' symbol from an earlier hover.
            If Not ObjAnalyzer.AnalyzeSymbolCaptured(Nothing, ObjPositionSymbol2, False, prvShortDiagramName, True, WELDAVIKErrorOccured, False) Then
                ObjPositionSymbol2 = Nothing
                Exit Sub
            End If

            'Pointer coordonates on the screen
            Dim RecTooltip As New RectangleF(diagram2.Controller.MouseLocation.X, diagram2.Controller.MouseLocation.Y, 0, 0)

            ' RecTooltip has zero width and height, so RectangleF.IntersectsWith is true only when
            ' the pointer lies strictly inside the node's bounding rectangle. For a node at
            ' (10,10) sized 50 by 20, a pointer at (30,15) activates the tooltip, while one at
            ' (10,15) on the left edge does not.
            With ObjPositionSymbol2
                'Is there a WELDAVIKSymbol into the PositionSymbol object?
                If .ObjSymbol.SelectedNode Is Nothing Then
                    ' A position symbol without a node leaves the tooltip in whatever state it
                    ' already had.
                    Exit Sub
                End If

                'Show tooltip only if RecTooltip overlap position symbol object
                ToolTip1.Active = .ObjSymbol.SelectedNode.BoundingRectangle.IntersectsWith(RecTooltip)

                If ToolTip1.Active Then
                    'Build tooltip message and set its displaying
                    Select Case .SymbolType
                        ' Component-style symbols show the allocated component's name. A
                        ' ComponentID of 0 or below means no component is attached, so the
                        ' translated unallocated text is used instead.
                        Case WELDAVIKSymbol.SymbolTypes.Door, WELDAVIKSymbol.SymbolTypes.Input, WELDAVIKSymbol.SymbolTypes.Output, WELDAVIKSymbol.SymbolTypes.Controller, WELDAVIKSymbol.SymbolTypes.Camera, WELDAVIKSymbol.SymbolTypes.Network, WELDAVIKSymbol.SymbolTypes.InputsGroup, WELDAVIKSymbol.SymbolTypes.Map
                            'According to "Symbol representing a component" standard, show component name
                            If .ComponentID > 0 Then
                                prvTooltip = .ComponentName
                            Else
                                prvTooltip = objTranslation.UNALLOCATED_SYMBOL
                            End If

                        ' Free symbols show the executed object's name for the action, camera and
                        ' process execute types. SelectMap counts only when ExecuteObjID is above
                        ' 0, so a map selection with ID 0 falls back to the translated free-symbol
                        ' text, as does every other execute type.
                        Case WELDAVIKSymbol.SymbolTypes.FreeOnTheFly, WELDAVIKSymbol.SymbolTypes.FreeEstablished
                            'According to "Symbol representing an action" standard, show WELDAVIKAction on the fly name
                            If .ExecuteType = WELDAVIKPositionSymbol.ExecuteTypes.ActivateAction OrElse .ExecuteType = WELDAVIKPositionSymbol.ExecuteTypes.ActivateCamera OrElse .ExecuteType = WELDAVIKPositionSymbol.ExecuteTypes.ActivateProcess OrElse (.ExecuteType = WELDAVIKPositionSymbol.ExecuteTypes.SelectMap AndAlso .ExecuteObjID > 0) Then
                                prvTooltip = .ExecuteObjName
                            Else
                                'According to "Unallocated symbol" standard
                                prvTooltip = objTranslation.FREE_SYMBOL
                            End If
                    End Select
                    ' The text is set even when it is empty, which replaces any earlier tooltip
                    ' text on diagram2.
                    ToolTip1.SetToolTip(diagram2, prvTooltip)
                Else
                    ToolTip1.Active = False
                End If
            End With

        Catch ex As Exception
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub txtBarItemLineWidth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBarItemLineWidth.Click
        Try
            ' Val reads the leading number of the text and ignores the rest: "3.5" and "3.5px"
            ' both give 3.5, and text with no leading digits gives 0. Unlike
            ' TextBoxBarItemLineWidth_Click, this applies no upper limit and does not mark the
            ' diagram modified.
            selectedNode.LineStyle.LineWidth = Val(txtBarItemLineWidth.TextBoxValue)
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub


    Private Sub diagramComponent_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles diagram2.DoubleClick
        'Opens the symbol property form
        Try
            ' The flag on frmMain is raised before OpenSymbolProperty. The inner Finally lowers it
            ' again even when the property code throws, so it stays True only for the duration of
            ' that call.
            frmMain.IsApplicationIdleSuspend = True

            Try
                OpenSymbolProperty()
            Finally
                frmMain.IsApplicationIdleSuspend = False
            End Try
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub diagramComponent_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles diagram2.DragDrop
        Try
            ' Drops onto a free symbol are ignored. When ObjPositionSymbol2 is Nothing,
            ' IsSymbolFree returns False, so the handler carries on.
            If IsSymbolFree() = True Then
                Exit Sub
            End If

            Dim selectedNode As Node = Diagram.Controller.GetNodeAtPoint(Diagram.Controller.MouseLocation)
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub mnuFillColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles biLineColor.Click, biFillColor.Click
        Try
            'Show color picker in order to let the user picking a color
            ColorPickerUIAdv1.Visible = True

            ' The Text of whichever of the two buttons was clicked is stored in the form-level
            ' strSenderType. Here the picker is only made visible; the colour is applied later,
            ' when the Picked event arrives.
            strSenderType = CType(sender, BarItem).Text
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub ColorPickerUIAdv1_Picked(ByVal sender As Object, ByVal args As ColorPickerUIAdv.ColorPickedEventArgs) Handles ColorPickerUIAdv1.Picked
        Try
            ' Applying the colour is left entirely to SetPickedColor; the picked-event arguments
            ' are not passed on.
            SetPickedColor()
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the modal symbol property form for the node under the pointer. It returns True only
    ''' when the dialog ends with OK and yields ObjPositionSymbol3, the symbol had no position tag
    ''' before, and a node is selected for the tag. In that case the diagram file is saved. Every
    ''' other path returns False.
    ''' </summary>
    Private Function ShowPropetyScreen() As Boolean

        Try
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name

            'Check Object initialization
            If ObjPositionSymbol2 Is Nothing OrElse ObjPositionSymbol2.ObjSymbol Is Nothing Then
                'Error publication
                objComOper.SendErrorToAm5("0", "ObjPositionSymbol or objSymbol object is nothing! ", weldavikErrContext)
                ' ObjPositionSymbol2 comes from the mouse-move analysis. Without it there is
                ' nothing to edit, so the problem is reported with an HRESULT text of "0" and
                ' False is returned.
                Return False
            End If


            ' This local hides the form-level selectedNode. It is the node at the controller's
            ' current mouse location, which can differ from the selection checked below.
            Dim selectedNode As Node = Diagram.Controller.GetNodeAtPoint(Diagram.Controller.MouseLocation)

            Dim objPositionSymbol2Temp As WELDAVIKPositionSymbol
            Dim IsSymbolFree As Boolean
            Dim IsSymbolHavingPositionAlready As Boolean

            ' The controller's view must have a non-empty selection and a node must be under the
            ' pointer. Otherwise the method falls through to the final Return False without
            ' showing the dialog.
            If CType(Diagram.Controller, Controller).View.SelectionList.Count > 0 AndAlso selectedNode IsNot Nothing Then
                IsSymbolFree = CBool(ObjPositionSymbol2.SymbolType = WELDAVIKSymbol.SymbolTypes.FreeOnTheFly OrElse ObjPositionSymbol2.SymbolType = WELDAVIKSymbol.SymbolTypes.FreeEstablished)
                ' This is captured before the dialog runs. A tag ID above 0 means the symbol was
                ' already positioned, so an OK result does not trigger the tag-and-save step
                ' below.
                IsSymbolHavingPositionAlready = CBool(ObjPositionSymbol2.SymbolPositionTagID > 0)

                ' The property form receives the current position symbol and node, plus the shared
                ' ini, translation, diagram and map objects and the user ID. Its result is read
                ' back from ObjPositionSymbol3.
                Dim objWELDAVIKSymbolProperty As New TabSheetsWithComboDropDown.frmSymbolProperty(ObjPositionSymbol2, selectedNode, objIni, objTranslation, Diagram, objMapDiagram, userID)

                'Show the symbol property form
                Dim Result As DialogResult = objWELDAVIKSymbolProperty.ShowDialog
                ' Cancel, or OK without an ObjPositionSymbol3, leaves ObjPositionSymbol2 unchanged
                ' and returns False.
                If (objWELDAVIKSymbolProperty.ObjPositionSymbol3 IsNot Nothing AndAlso Result = DialogResult.OK) Then
                    ObjPositionSymbol2 = objWELDAVIKSymbolProperty.ObjPositionSymbol3
                    'Save if the symbol had no position yet.
                    If IsSymbolHavingPositionAlready = False Then
                        ' Count is implicitly converted to Boolean, so any non-zero count passes.
                        ' This reads Controller.SelectionList, not the View.SelectionList tested
                        ' above.
                        If CType(Diagram.Controller, Controller).SelectionList.Count Then
                            Dim ObjPositionSymbolTagID2 As Long = ObjPositionSymbol2.SymbolPositionTagID
                            Dim currentSelectedNode As Node = CType(Diagram.Controller, Controller).SelectionList.First
                            ' The first selected node's Tag receives the position tag ID, so that
                            ' ID is stored on the node when the file is written just below.
                            currentSelectedNode.Tag = ObjPositionSymbolTagID2

                            ' The diagram is written to prvMapPath right away. Return True follows
                            ' whatever Boolean SaveDiagramFile gives back, and Modified is then
                            ' cleared on Diagram.
                            SaveDiagramFile(prvMapPath)
                            Diagram.Model.Modified = False
                            Return True
                        Else
                            'Error publication
                            objComOper.SendErrorToAm5("0", "Symbol not selected!", weldavikErrContext)
                            Return False
                        End If

                    End If
                Else
                    Return False
                End If
            End If

            ' Reached when the selection checks fail, or when an OK dialog edited a symbol that
            ' already had a position tag.
            Return False
        Catch ex As Exception
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
            Return False
        End Try
    End Function

    Private Function UpdateSymbolObjectsInMemoryAndInDB(ByVal IsSymbolFree As Boolean) As Boolean
        Dim dtNow As DateTime
        Dim iVersion As Integer
        Try
            Dim sNewShortDiagramName As String = Diagram.Name
            If IsSymbolFree Then
                sNewShortDiagramName = Diagram.Name
                dtNow = DateTime.Now
                iVersion = 1
            End If
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Function

    Private Sub MyTraceLine(ByVal text As String)
        Try
            ' MsgBox is modal, so each traced line blocks the form until the user dismisses it.
            MsgBox(text & vbCrLf)
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the diagram and then the serialized script into one file at MapPath plus
    ''' prvShortDiagramName. It returns True only when both parts are written, so anything reading
    ''' the file must take the two parts in the same order.
    ''' </summary>
    Public Function SaveDiagramFile(ByVal MapPath As String) As Boolean

        Try
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name

            ' The map name must be non-empty, even though the file name below is built from
            ' prvShortDiagramName rather than from MapName.
            If objMapDiagram.MapName Is Nothing OrElse objMapDiagram.MapName = "" Then
                'Error publication
                objComOper.SendErrorToAm5("0", "Map Name is nothing or has no name!", weldavikErrContext)
                Return False
            End If

            ' Plain concatenation adds no separator, so MapPath must already end with one: "maps\"
            ' and "floor1" give "maps\floor1", whereas "maps" would give "mapsfloor1".
            Dim Filepath As String = MapPath & prvShortDiagramName

            Dim fs As FileStream
            Try
                ' FileMode.Create creates the file or truncates an existing one, so the earlier
                ' contents are gone once this line succeeds.
                fs = New FileStream(Filepath, FileMode.Create)
            Catch ex As Exception
                fs = Nothing
                'Error publication
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error: opening '" & Filepath & "' - " & ex.Message, weldavikErrContext)
                ' An open failure is reported with the path in the message and ends the save
                ' before anything is written.
                Return False

            End Try

            If Not fs Is Nothing Then

                Try
                    ' SaveBinary writes diagram2 first; the script is then appended to the same
                    ' stream.
                    diagram2.SaveBinary(fs)

                    Dim Formatter As New BinaryFormatter
                    Formatter.Binder = AppStateSerializer.CustomBinder
                    ' The Simple assembly style records assembly names without version details,
                    ' and the binder comes from AppStateSerializer.CustomBinder.
                    Formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple

                    ' scriptingMgr must already exist, which InitializeScriptingManager provides.
                    ' If it is Nothing, the exception is reported as a serialization error after
                    ' the diagram part has already been written.
                    Formatter.Serialize(fs, scriptingMgr.Script)
                    ' Modified is cleared only after both parts have been written.
                    diagram2.Model.Modified = False
                    Return True
                Catch ex1 As Exception
                    'Error publication
                    objComOper.SendErrorToAm5(Marshal.GetHRForException(ex1).ToString(), "Fatal Error: Serialization error - " & ex1.Message, weldavikErrContext)
                    Return False
                Finally
                    ' The Finally closes the stream after both success and failure. An error while
                    ' closing is reported but does not change the value already returned.
                    Try
                        'close the file
                        fs.Close()
                    Catch ex As Exception
                        'Error publication
                        objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
                    End Try
                End Try
            End If

        Catch ex As Exception
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
            Return False
        End Try

    End Function

    Private Function IsSymbolFree() As Boolean
        Try
            ' AndAlso stops evaluation when ObjPositionSymbol2 is Nothing, so having no symbol
            ' counts as not free. Only the FreeEstablished and FreeOnTheFly types return True. If
            ' the Catch runs, the function returns its default, False.
            Return CBool(Not ObjPositionSymbol2 Is Nothing AndAlso (ObjPositionSymbol2.SymbolType = WELDAVIKSymbol.SymbolTypes.FreeEstablished OrElse ObjPositionSymbol2.SymbolType = WELDAVIKSymbol.SymbolTypes.FreeOnTheFly))
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Function

    ' Create a scripting manager, set it up with the
    ' demo's selection and the user's locally save script
    ' file.
    Private Sub InitializeScriptingManager()
        Try
            ' The manager is bound to diagram2 through DiagramScriptSite and starts with a new
            ' DiagramScript. Any manager already held in scriptingMgr is replaced.
            scriptingMgr = New ScriptingManager(New DiagramScriptSite(diagram2), New DiagramScript)
            Dim appPath As String = System.Windows.Forms.Application.ExecutablePath.ToLower()
            ' The script is loaded from SymbolForm.TEST_SCRIPT_PATH after the language has been
            ' set to C#.
            Dim scriptPath As String = SymbolForm.TEST_SCRIPT_PATH


            ' Default language is VB.Net, which doesn't currently
            ' format well in documentation, so I changed it to C#.
            scriptingMgr.Script.Language = ScriptLanguages.C_Sharp

            ' Load script from disk.
            scriptingMgr.LoadScript(scriptPath)
            ' The compile-error handler is attached only after LoadScript returns, so an exception
            ' from LoadScript leaves it unattached.
            AddHandler scriptingMgr.CompileError, AddressOf scriptingMgr_CompileError

        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ' Use the ScriptingManager's LoadScript method to load
    ' a script into the editor.
    Private Sub barItemLoadScript_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles barItemLoadScript.Click
        Try
            ' Set up an OpenFileDialog to browse for script files.
            Dim fd As New OpenFileDialog
            ' The dialog opens in the application's startup folder. Cancelling leaves the current
            ' script as it was.
            fd.InitialDirectory = System.Windows.Forms.Application.StartupPath

            ' Load the script file.
            Dim result As DialogResult = fd.ShowDialog(Me)
            If result = DialogResult.OK Then
                Dim scriptFile As String = fd.FileName
                ' LoadScript changes the script held by scriptingMgr, which the Run, Edit and
                ' SaveDiagramFile paths all use afterwards.
                scriptingMgr.LoadScript(scriptFile)
            End If
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub barItemRunScript_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles barItemRunScript.Click
        Try
            ' success starts True, so a script that needs no compiling runs directly. A failed
            ' CompileScript skips RunScript.
            Dim success As Boolean = True

            If scriptingMgr.NeedToCompile Then
                success = scriptingMgr.CompileScript()
            End If

            If success Then
                scriptingMgr.RunScript()
            End If
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub barItemEditScript_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles barItemEditScript.Click
        Try
            Dim esf As New ScriptEditForm
            Dim esc As ScriptEditControl = esf.ScriptEditControl

            ' Tie the opened script editor to the
            ' current script's scripting manager.
            esc.InitializeScriptEditor(scriptingMgr)

            ' Setting EnableExternalCompile to true is
            ' not necessary, as we're already handling
            ' it in the Run button's click event. However,
            ' it demonstrates how to leave this task to
            ' the script editor.
            esc.EnableExternalCompile = True

            ' ShowDialog blocks until the editor closes. The form is then disposed explicitly,
            ' because a form shown modally is not disposed when it closes.
            esf.ShowDialog(Me)
            esf.Dispose()
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ' Stop the script engine by calling ScriptingManager's
    ' ResetScriptEngine method.
    Private Sub barItemStopScript_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles barItemStopScript.Click
        Try
            ' ResetScriptEngine is called only while a script is running; otherwise the click does
            ' nothing.
            If scriptingMgr.IsScriptRunning Then
                scriptingMgr.ResetScriptEngine()
            End If
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub scriptingMgr_CompileError(ByVal sender As Object, ByVal evtArgs As VsaErrorEventArgs)
        Try

        Catch ex As Exception
            'Set error context object
            weldavikErrContext = If(messageWELDAVIKErrContext Is Nothing, "", messageWELDAVIKErrContext) + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
            Else
                Throw
            End If

        End Try
    End Sub

#Region "XPMenus Event Handlers"

    Private Sub cboBarDashStyle_Selected(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub cboBarDashStyle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBarDashStyle.Click
        Try
            ' Without a selected node there is nothing to restyle, so the pick is ignored.
            If selectedNode Is Nothing Then Exit Sub
            ' The current style is kept so it can be compared with the result after the Select
            ' Case.
            Dim ActualDashStyle As DashStyle = selectedNode.LineStyle.DashStyle
            ' The combo's text goes through TranslateNodeDashStyle, and the result is then looked
            ' up in DashStyleChoiceList.
            Dim pickedDashStyle As String = objTranslation.TranslateNodeDashStyle(CType(sender, ComboBoxBarItem).TextBoxValue)


            ' The list position picks the style: 0 Solid, 1 Dash, 2 Dot, 3 DashDot, 4 DashDotDot.
            ' Text missing from the list gives IndexOf -1, and that or any index above 4 falls to
            ' Solid. So an unmatched entry on a dashed node turns it solid and marks the diagram
            ' modified.
            Select Case objTranslation.DashStyleChoiceList.IndexOf(pickedDashStyle)
                Case 0
                    selectedNode.LineStyle.DashStyle = DashStyle.Solid
                Case 1
                    selectedNode.LineStyle.DashStyle = DashStyle.Dash
                Case 2
                    selectedNode.LineStyle.DashStyle = DashStyle.Dot
                Case 3
                    selectedNode.LineStyle.DashStyle = DashStyle.DashDot
                Case 4
                    selectedNode.LineStyle.DashStyle = DashStyle.DashDotDot
                Case Else
                    selectedNode.LineStyle.DashStyle = DashStyle.Solid
            End Select

            ' This code checks the actual value of a node versus the
            ' picked value. It only marks the diagram as modified if
            ' they aren't equal.
            If ActualDashStyle <> selectedNode.LineStyle.DashStyle Then
                Diagram.Model.Modified = True
                prvSaveDiagramButton.Enabled = True
            End If

        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub cboBarDashStyle_BeforePopupItemPaint(ByVal sender As System.Object, ByVal drawItemInfo As PopupItemPaintEventArgs) Handles cboBarDashStyle.BeforePopupItemPaint
        Try
            If selectedNode IsNot Nothing Then
                ' The node's style enum name, such as DashDot, is translated so the combo shows
                ' the same wording as its list entries before the popup draws. With no node, the
                ' text is left as it was.
                Dim translatedValue As String = objTranslation.TranslateNodeDashStyle(selectedNode.LineStyle.DashStyle.ToString())
                CType(sender, ComboBoxBarItem).TextBoxValue = translatedValue
            End If
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub TextBoxBarItemLineWidth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBarLineWidth.Click
        Try
            ' Without a selected node, the click changes nothing.
            If selectedNode IsNot Nothing Then
                ' Remember the current line width of the node.
                Dim currentLineWidth As Single = selectedNode.LineStyle.LineWidth

                If selectedNode IsNot Nothing Then
                    ' The line width is limited to 20.
                    If Val(txtBarLineWidth.TextBoxValue) > 20 Then
                        ' Values above 20 are also clamped in the text box, so the user sees the
                        ' width actually applied. Typing 35 shows 20 and sets a width of 20, while
                        ' 12 passes through unchanged.
                        txtBarLineWidth.TextBoxValue = "20"
                    End If
                    ' Val reads only the leading number of the text, as in
                    ' txtBarItemLineWidth_Click.
                    selectedNode.LineStyle.LineWidth = Val(txtBarLineWidth.TextBoxValue)
                End If

                ' This code checks the actual value of a node versus the
                ' picked value. It only marks the diagram as modified if
                ' they aren't equal.
                If currentLineWidth <> selectedNode.LineStyle.LineWidth Then
                    Diagram.Model.Modified = True
                    prvSaveDiagramButton.Enabled = True
                End If

            End If
        Catch ex As Exception
            'Set error context object
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            'Error publication
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub
#End Region

End Class

End Namespace
