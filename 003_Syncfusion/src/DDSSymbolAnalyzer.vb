' Decides whether a diagram node is a new symbol, a stored symbol that is not yet positioned, or a
' positioned symbol, and builds the matching position-symbol object for it. AnalyzeSymbolCaptured
' drives the work. It can first require a non-empty selection and capture the node under the mouse
' through IsANodeCaptured. It then classifies the node through AnalyzeSymbol,
' GetTagTypeAndSymbolInfo and GetSymbolTagByName, and hands the result to
' CreateObjSymbolAndPosition, which picks the concrete class by symbol type. The node's Tag is the
' shared state: zero or less means not stored, a positive value is a stored tag, and several
' failure paths rewrite Tag from the name and mark the diagram modified. Exceptions are reported
' through objComOper.SendErrorToAm5 rather than rethrown, so the functions then return their
' type's default value.
Option Strict On
Option Explicit On

Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports System.Windows.Forms
Imports DotNetTools
Imports System.Drawing
Imports Position
Imports System.Runtime.InteropServices

Public Class DDSSymbolAnalyzer

    Private prvDiagram As Controls.Diagram  'the diagram on which analyzing will be done
    ''' <summary>
    ''' Rewritten inside each method before reporting, so it names whichever method sent the last
    ''' report.
    ''' </summary>
    Private ddsErrContext As String
    ''' <summary>
    ''' Prefix of assembly name, version and type name, built once in the constructor and prepended
    ''' to every method name in reports.
    ''' </summary>
    Private messageDDSErrContext As String
    ''' <summary>
    ''' Taken from the main form's shared reporter; every catch block in the methods below calls it
    ''' without a null check.
    ''' </summary>
    Private objComOper As DDSComOper
    Private objModel As DDSModel
    ''' <summary>
    ''' Kept only to be passed to DDSMapPositionSymbol when a Map symbol is built.
    ''' </summary>
    Private objIni As DotNetTools.Ini
    Private objMapDiagram As DDSMapDiagram

    ''' <summary>
    ''' The model and diagram are only stored, not modified here; a failure is reported only if the
    ''' reporter had already been obtained.
    ''' </summary>
    Public Sub New(ByRef outObjModel As DDSModel, ByRef outSymbolDiagram As Controls.Diagram, ByVal inObjIbi As DotNetTools.Ini, ByVal inObjMapDiagram As DDSMapDiagram)
        Try
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            objComOper = CType(Samples.DiagramTool.frmMain.objComOper, DDSComOper)
            objModel = outObjModel
            objIni = inObjIbi
            objMapDiagram = inObjMapDiagram
            prvDiagram = outSymbolDiagram
        Catch ex As Exception
            ' The If(..., "") keeps the context usable when the prefix was never assigned because
            ' the failure came first.
            ddsErrContext = If(messageDDSErrContext, "") & System.Reflection.MethodBase.GetCurrentMethod().Name
            If Not (objComOper Is Nothing) Then objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub


#Region "Analyzer Symbol - Collapse"
    ''' <summary>
    ''' Returns True only when outObjPositionSymbol refers to a usable object for the node. With
    ''' ShouldNodeBeCaptured the caller's node and object are replaced by the node under the mouse;
    ''' otherwise the caller's SelectedNode is analysed as given. An exception yields False.
    ''' </summary>
    Public Function AnalyzeSymbolCaptured(ByRef SelectedNode As Node, ByRef outObjPositionSymbol As DDSPositionSymbol, ByRef outShouldSaveDiagram As Boolean, ByRef ShortDiagramName As String, ByVal ShouldNodeBeCaptured As Boolean, ByRef IsOnTheFlySymbol As Boolean, ByVal ShouldValidateNumberOfSelectedSymbols As Boolean) As Boolean
        Dim symbolTag As Long 'the symbol tag
        Dim positionTag As Long 'the position tag(derived from symbol tag)        
        Dim symbolType As DDSSymbol.SymbolTypes
        Dim SelectedSymbolName As String = Nothing
        Dim SymbolSuffix As String
        Dim paletteName As String
        Dim SymbolPositionedName As String
        Dim NumberOfSelectedSymbols As Integer

        Try
            ' With validation on, an empty selection ends the call at once; if there is no diagram
            ' the count check is skipped entirely.
            If ShouldValidateNumberOfSelectedSymbols Then
                If (prvDiagram Is Nothing) = False Then
                    NumberOfSelectedSymbols = prvDiagram.Controller.View.SelectionList.Count
                    If NumberOfSelectedSymbols = 0 Then
                        Return False
                    End If
                End If
            End If

            SymbolSuffix = "_OPEN"
            paletteName = Nothing
            If ShouldNodeBeCaptured Then
                ' Both outputs are cleared first so a node or object from an earlier call cannot
                ' survive when nothing lies under the mouse.
                SelectedNode = Nothing
                outObjPositionSymbol = Nothing
                If Not IsANodeCaptured(prvDiagram, SelectedNode) Then
                    Return False
                End If
            End If
            SelectedSymbolName = SelectedNode.Name
            SymbolPositionedName = SelectedNode.Name

            ' Reuse shortcut: if the existing object already refers to this node's tag, nothing is
            ' looked up again, e.g. Tag 42 and SymbolPositionTagID 42 return True at once; a zero
            ' ID never matches.
            If ((Not outObjPositionSymbol Is Nothing) AndAlso outObjPositionSymbol.SymbolPositionTagID <> 0 AndAlso outObjPositionSymbol.SymbolPositionTagID = CType(SelectedNode.Tag, Long)) Then Return True

            'common case
            If SelectedSymbolName.Contains(SymbolSuffix) Then    'the selected symbol is derived;In this case the selected symbol and the collapsed symbol are identical,so the selected symbol is the symbol itself
                ' Names containing the "_OPEN" suffix are rejected before any database lookup.
                Return False
            End If

            'Try get symbol tag by access database
            If Not (AnalyzeSymbol(SelectedNode, positionTag, symbolTag, symbolType, paletteName, IsOnTheFlySymbol)) Then
                Return False
            End If

            ' The tags read here are the locals filled by AnalyzeSymbol's ByRef arguments, bound
            ' by position.
            If symbolTag > 0 Then '- symbol is saved but not positioned
                ' If the stored properties cannot be read, the tag is re-derived from the name,
                ' the selection is cleared and the object dropped, so the caller gets False and no
                ' object.
                If Not DDSPositionSymbol.GetSymbolPropertiesByPositionTag(CLng(SelectedNode.Tag), positionTag, symbolType, paletteName, SelectedSymbolName) Then
                    SelectedNode.Tag = GetSymbolTagByName(SelectedNode, symbolType, paletteName, IsOnTheFlySymbol)
                    prvDiagram.Controller.View.SelectionList.Clear()
                    outObjPositionSymbol = Nothing
                    Return False
                End If
            Else
                ' Only nodes that are still unstored (Tag 0) of a free type go through
                ' AddFreeSymbolSuffixIfRequired; names already containing "(#" are left as they
                ' are.
                If CLng(SelectedNode.Tag) = 0 Then
                    If symbolType = DDSSymbol.SymbolTypes.FreeEstablished OrElse symbolType = DDSSymbol.SymbolTypes.FreeOnTheFly Then
                        If Not (SelectedSymbolName.Contains("(#")) Then
                            DDSSymbol.AddFreeSymbolSuffixIfRequired(SelectedNode)
                        End If
                    End If
                End If
            End If

            ' Passes -1 as the index; the two tags are bound by position to the inSymbolTag and
            ' inPositionTag parameters.
            If Not CreateObjSymbolAndPosition(outObjPositionSymbol, symbolType, -1, SelectedNode, paletteName, positionTag, symbolTag, SelectedSymbolName, ShortDiagramName, SymbolPositionedName) Then
                ' On failure the node's tag is re-derived from its name and the diagram is marked
                ' modified so that the new tag is saved with it.
                SelectedNode.Tag = GetSymbolTagByName(SelectedNode, symbolType, paletteName, IsOnTheFlySymbol)
                prvDiagram.Model.Modified = True
                outObjPositionSymbol = Nothing
                Return False
            End If

            Return True

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Chooses the concrete position-symbol class by inSymbolType. All classes get the same
    ''' constructor arguments, and Map also gets the ini and map diagram. For a node with a positive
    ''' tag the object then loads its stored data, and InputsGroup and Map nodes are renamed to the
    ''' stored name. Returns False on any failure, with the error already reported.
    ''' </summary>
    Public Function CreateObjSymbolAndPosition(ByRef outObjPositionSymbol As DDSPositionSymbol, ByVal inSymbolType As DDSSymbol.SymbolTypes, ByVal inIndexof As Integer, ByVal inSelectedNode As Node, ByVal inPaletteName As String, ByVal inSymbolTag As Long, ByVal inPositionTag As Long, ByVal inName As String, ByVal ShortDiagramName As String, ByVal inSymbolPositionedName As String) As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            ' A missing or empty diagram name stops the call before any object is created.
            If ShortDiagramName Is Nothing OrElse ShortDiagramName = "" Then
                objComOper.SendErrorToAm5("0", "Diagram Name Failure!", ddsErrContext)
                Return False
            End If
            ' The previous object is dropped first, so an unknown type returns with the output set
            ' to Nothing.
            If Not (outObjPositionSymbol Is Nothing) Then outObjPositionSymbol = Nothing

            Select Case inSymbolType
                Case DDSSymbol.SymbolTypes.FreeOnTheFly : outObjPositionSymbol = New DDSFreeOnTheFlyPositionSymbol(inSelectedNode, inPaletteName, inIndexof, ShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName)
                Case DDSSymbol.SymbolTypes.FreeEstablished : outObjPositionSymbol = New DDSFreeEstablishedPositionSymbol(inSelectedNode, inPaletteName, inIndexof, ShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName)
                Case DDSSymbol.SymbolTypes.Door : outObjPositionSymbol = New DDSDoorPositionSymbol(inSelectedNode, inPaletteName, inIndexof, ShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName)
                Case DDSSymbol.SymbolTypes.Input : outObjPositionSymbol = New DDSInputPositionSymbol(inSelectedNode, inPaletteName, inIndexof, ShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName)
                Case DDSSymbol.SymbolTypes.Output : outObjPositionSymbol = New DDSOutputPositionSymbol(inSelectedNode, inPaletteName, inIndexof, ShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName)
                Case DDSSymbol.SymbolTypes.Camera : outObjPositionSymbol = New DDSCameraPositionSymbol(inSelectedNode, inPaletteName, inIndexof, ShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName)
                Case DDSSymbol.SymbolTypes.Controller : outObjPositionSymbol = New DDSControllerPositionSymbol(inSelectedNode, inPaletteName, inIndexof, ShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName)
                Case DDSSymbol.SymbolTypes.Network : outObjPositionSymbol = New DDSNetworkPositionSymbol(inSelectedNode, inPaletteName, inIndexof, ShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName)
                Case DDSSymbol.SymbolTypes.InputsGroup : outObjPositionSymbol = New DDSInputsGroupPositionSymbol(inSelectedNode, inPaletteName, inIndexof, ShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName)
                Case DDSSymbol.SymbolTypes.Map : outObjPositionSymbol = New DDSMapPositionSymbol(inSelectedNode, inPaletteName, inIndexof, ShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName, objIni, objMapDiagram)
                ' Any symbol type without a case here is reported and rejected.
                Case Else
                    objComOper.SendErrorToAm5("0", "Symbol Type error!", ddsErrContext)
                    Return False
            End Select

            If outObjPositionSymbol Is Nothing Then
                objComOper.SendErrorToAm5("0", "outObjPositionSymbol is nothing!", ddsErrContext)
                Return False
            End If
            With outObjPositionSymbol
                ' Only nodes with a positive tag have stored rows to load; on-the-fly nodes with a
                ' tag of zero or less skip loading.
                If CType(inSelectedNode.Tag, Long) > 0 Then
                    If .LoadObjectsFromDB() Is Nothing Then
                        objComOper.SendErrorToAm5("0", "Loading Symbol Fails! Tag = '" & .ObjSymbol.Tag.ToString & "'", ddsErrContext)
                        Return False
                    End If

                    ' For these two types the stored name wins: the node and the object's
                    ' positioned name are both set to it when they differ.
                    If .SymbolType = DDSSymbol.SymbolTypes.InputsGroup OrElse .SymbolType = DDSSymbol.SymbolTypes.Map Then
                        If Not (inSelectedNode.Name = .ObjSymbol.Name) Then
                            inSelectedNode.Name = .ObjSymbol.Name
                            .SymbolPositionedName = .ObjSymbol.Name
                        End If
                    End If
                End If
            End With
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
    End Function



    ''' <summary>
    ''' Looks up the position row by SelectedSymbolTag, removes that position entry and reports
    ''' through outShouldSaveDiagram whether the diagram needs saving. When the palette name is
    ''' "NOTHING" it also removes the symbol's property row found through the Symbol_Tag_ID column.
    ''' With no matching row it exits and leaves outShouldSaveDiagram unchanged.
    ''' </summary>
    Private Sub RemoveFromDB(ByVal SymbolPaletteName As String, ByRef outObjPositionSymbol As DDSPositionSymbol, ByVal SelectedSymbolTag As Long, ByRef outShouldSaveDiagram As Boolean) 'outside to the analyzer
        Dim dataTable As DataTable
        Dim SavedSymbolTagID As Long

        Try
            Dim objDB As New DDSDB 'open connection to DB
            dataTable = objDB.GetByKey("SYMBOL_POSITION_PROPERTY", "Position_Tag_ID", "Long", SelectedSymbolTag.ToString, 1, False)
            If (dataTable Is Nothing OrElse dataTable.Rows Is Nothing OrElse dataTable.Rows.Count = 0) Then Exit Sub
            SavedSymbolTagID = CLng(dataTable.Rows(0).Item("Symbol_Tag_ID"))
            outShouldSaveDiagram = DDSPositionSymbol.RemoveSymbolFromPositionTableBySymbolTag(SelectedSymbolTag)
            If SymbolPaletteName = "NOTHING" Then
                DDSPositionSymbol.RemoveSymbolFromSymbolPropertyTable(SavedSymbolTagID)
            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Classifies the node by comparing its Tag with the tag found by its name, which also fills
    ''' SymbolType and PaletteName. Traces: Tag 42 and name tag 57 give SavedAndPositioned; Tag -1
    ''' and name tag 57 rewrite Tag to 57 and give SavedAndNotPositioned; Tag 42 and name tag 0 give
    ''' TagTypeError. An exception yields the enum's zero value, NotSavedAndNotPositioned.
    ''' </summary>
    Private Function GetTagTypeAndSymbolInfo(ByRef inNode As Node, ByRef SymbolType As DDSSymbol.SymbolTypes, ByRef PaletteName As String, ByRef IsOnTheFlySymbol As Boolean) As TagType
        Dim SavedSymbolTag As Long
        Dim SymbolName As String
        Try

            SymbolName = inNode.Name
            ' Must run before the comparisons below, because it also rewrites a Tag of zero or
            ' less to -1 on the node.
            SavedSymbolTag = GetSymbolTagByName(inNode, SymbolType, PaletteName, IsOnTheFlySymbol)

            If CLng(inNode.Tag) > 0 And SavedSymbolTag > 0 Then
                If SavedSymbolTag = CType(inNode.Tag, Long) Then
                    ' With equal tags, the node counts as positioned only when the database says
                    ' its symbol tag equals a position tag; otherwise a "(#" in the name picks the
                    ' free-established variant.
                    If DDSSymbol.IsSymbolTagIdenticalToPositionTag(CLng(inNode.Tag)) = True Then Return TagType.SavedAndPositioned
                    If SymbolName.Contains("(#") Then Return TagType.SavedAsFreeEstablishedAndNotPositioned
                    Return TagType.SavedAndNotPositioned
                Else
                    Return TagType.SavedAndPositioned
                End If
            ElseIf (CLng(inNode.Tag) <= 0 AndAlso SavedSymbolTag = 0) Then
                Return TagType.NotSavedAndNotPositioned
            ElseIf (CLng(inNode.Tag) <= 0 And SavedSymbolTag > 0) Then
                inNode.Tag = SavedSymbolTag
                Return TagType.SavedAndNotPositioned
            Else
                Return TagType.TagTypeError
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Finds the stored symbol tag for the node's name, first by exact name and then by name
    ''' variations, and fills SymbolType and PaletteName along the way. It also sets
    ''' IsOnTheFlySymbol for a Tag of zero or less and changes such a Tag to -1 on the caller's
    ''' node. Returns 0 when nothing acceptable is found or on an exception.
    ''' </summary>
    Private Function GetSymbolTagByName(ByRef inNode As Node, ByRef SymbolType As DDSSymbol.SymbolTypes, ByRef PaletteName As String, ByRef IsOnTheFlySymbol As Boolean) As Long 'the function also sets the Symboltype paramter
        Dim SymbolName As String
        Dim SymbolTag As Long
        Dim OpenCloseSymbolType As DDSSymbol.OpenCloseSymbolTypes
        Dim SavedSymbolTagVar As Long

        Try
            SymbolName = inNode.Name
            IsOnTheFlySymbol = CLng(inNode.Tag) <= 0
            If IsOnTheFlySymbol Then inNode.Tag = -1
            SymbolTag = DDSSymbol.GetSymbolInfoByName(SymbolName, OpenCloseSymbolType, SymbolType, PaletteName)

            If SymbolTag = 0 Then
                SavedSymbolTagVar = DDSSymbol.GetSymbolInfoByNameVariations(SymbolName, OpenCloseSymbolType, SymbolType, PaletteName)
                ' A variation match is accepted for an on-the-fly node only if it is a
                ' FreeOnTheFly symbol from palette "NOTHING", and for a stored node unless it is
                ' InputsGroup or Map. For example, on-the-fly with a match of 57 in palette
                ' "NOTHING" gives 57, while the same match in palette "Doors" stays 0.
                If SavedSymbolTagVar > 0 Then
                    If IsOnTheFlySymbol OrElse CLng(inNode.Tag) = -1 Then
                        If PaletteName = "NOTHING" AndAlso SymbolType = DDSSymbol.SymbolTypes.FreeOnTheFly Then
                            SymbolTag = SavedSymbolTagVar
                        End If
                    Else
                        If SymbolType <> DDSSymbol.SymbolTypes.InputsGroup AndAlso SymbolType <> DDSSymbol.SymbolTypes.Map Then
                            SymbolTag = SavedSymbolTagVar
                        End If
                    End If
                End If
            End If

            ' For on-the-fly nodes outside the Doors, Inputs, Outputs, Cameras and Controllers
            ' palettes, a found InputsGroup or Map tag is discarded, making the node count as
            ' unsaved.
            If SymbolTag > 0 Then
                If CType(inNode.Tag, Long) <= 0 Then
                    If PaletteName <> "Doors" AndAlso PaletteName <> "Inputs" AndAlso PaletteName <> "Outputs" AndAlso PaletteName <> "Cameras" AndAlso PaletteName <> "Controllers" Then
                        If SymbolType = DDSSymbol.SymbolTypes.InputsGroup OrElse SymbolType = DDSSymbol.SymbolTypes.Map Then SymbolTag = 0
                    End If
                End If
            End If

            Return SymbolTag
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Converts the tag type into symbol and position tags read from the node's Tag: unsaved nodes
    ''' become FreeOnTheFly with both tags 0, and saved kinds fill one tag and zero the other. On
    ''' TagTypeError it reports, re-derives the Tag from the name, marks the diagram modified and
    ''' returns False.
    ''' </summary>
    Private Function AnalyzeSymbol(ByRef SelectedDiagramSymbol As Node, ByRef symbolTag As Long, ByRef positionTag As Long, ByRef symbolType As DDSSymbol.SymbolTypes, ByRef paletteName As String, ByRef IsOnTheFlySymbol As Boolean) As Boolean
        Dim tagType As TagType

        Try
            tagType = GetTagTypeAndSymbolInfo(SelectedDiagramSymbol, symbolType, paletteName, IsOnTheFlySymbol)

            Select Case tagType
                Case TagType.NotSavedAndNotPositioned
                    symbolType = DDSSymbol.SymbolTypes.FreeOnTheFly
                    paletteName = Nothing
                    positionTag = 0
                    symbolTag = 0
                Case TagType.SavedAndNotPositioned, TagType.SavedAsFreeEstablishedAndNotPositioned
                    symbolTag = CType(SelectedDiagramSymbol.Tag, Long)
                    positionTag = 0
                Case TagType.SavedAndPositioned
                    positionTag = CType(SelectedDiagramSymbol.Tag, Long)
                    symbolTag = 0
                Case Else
                    ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                    objComOper.SendErrorToAm5("0", "Symbol name='" & SelectedDiagramSymbol.Name & "' Not found for Tag='" & SelectedDiagramSymbol.Tag.ToString & "', the symbol removed from the palette or table corrupted!", ddsErrContext) 'there is an error in mapping
                    ' A Tag of -99 triggers an additional report.
                    If CLng(SelectedDiagramSymbol.Tag) = -99 Then objComOper.SendErrorToAm5("0", "Symbol name='" & SelectedDiagramSymbol.Name & "' Not found, so its tag changed to -99. ", ddsErrContext)
                    SelectedDiagramSymbol.Tag = GetSymbolTagByName(SelectedDiagramSymbol, symbolType, paletteName, IsOnTheFlySymbol)
                    prvDiagram.Model.Modified = True
                    Return False
            End Select

            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Takes the node under the controller's current mouse location. A node whose Tag was never set
    ''' gets 0, the unsaved value the other methods test for.
    ''' </summary>
    Private Function IsANodeCaptured(ByRef outSymbolDiagram As Controls.Diagram, ByRef selectedNode As Node) As Boolean
        'does not need a Save and use of 'child' that is set to nothing because this directly reflects itss in diagram and when user press 'New' the selection disappears
        Try
            selectedNode = outSymbolDiagram.Controller.GetNodeAtPoint(outSymbolDiagram.Controller.MouseLocation)
            If ((Not selectedNode Is Nothing) AndAlso selectedNode.Tag Is Nothing) Then selectedNode.Tag = 0
            Return Not (selectedNode Is Nothing)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Member values: TagTypeError is -1, NotSavedAndNotPositioned is explicitly 0, and the others
    ''' follow as 1, 2 and 3; the zero member is what the functions return after an exception.
    ''' </summary>
    Private Enum TagType
        TagTypeError = -1
        NotSavedAndNotPositioned = 0
        SavedAndNotPositioned
        SavedAndPositioned
        SavedAsFreeEstablishedAndNotPositioned
    End Enum

End Class
