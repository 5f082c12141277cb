' Subclasses the Syncfusion diagram Layer so that each layer keeps its own DDSNodeCollection of
' DDSNode wrappers alongside the base layer's contents. Lookups scan that collection linearly and
' return the first match by name, by symbol name or by Tag. Layer types come from a numeric tag,
' from the layer's own name or from a translated name. The shared objComOper and error-context
' strings are common to every instance. Nearly every member catches its exceptions, reports them
' through objComOper.SendErrorToAm5 and returns Nothing, False or the type's default instead of
' throwing.
Imports Syncfusion.Windows.Forms.Diagram

Public Class DDSLayer
    Inherits Syncfusion.Windows.Forms.Diagram.Layer

#Region "Declarations"

#Region "Layers Names"
    Public Const DOORS_LAYER As String = "DoorsLayer"
    Public Const INPUTS_LAYER As String = "InputsLayer"
    Public Const OUTPUTS_LAYER As String = "OutputsLayer"
    Public Const CONTROLLERS_LAYER As String = "ControllersLayer"
    Public Const CAMERAS_LAYER As String = "CamerasLayer"
    Public Const NETWORKS_LAYER As String = "NetworksLayer"
    Public Const INPUTS_GROUP_LAYER As String = "InputsGroupLayer"
    Public Const ACTIONS_LAYER As String = "ActionsLayer"
    Public Const PROCESSES_LAYER As String = "ProcessesLayer"
    Public Const MAPS_LAYER As String = "MapsLayer"
    Public Const ACTIVE_ALARMS_LAYER As String = "ActiveAlarmsLayer"
#End Region
#Region "Public Properties"

    ''' <summary>
    ''' Values -2 to 10 match the numeric tags accepted by ConvertLayerTagToType, because NotALayer
    ''' is -1 and each following member counts up by one; AnyType is set apart at 99.
    ''' </summary>
    Public Enum LayerTypes
        NotYetDefined = -2 'for internal purpose only
        NotALayer
        Doors
        Inputs
        Outputs
        Controllers
        Cameras
        Networks
        InputsGroup
        Actions
        Processes
        Maps
        NewAlarmLayer
        AnyType = 99
    End Enum
#End Region
#Region "Private Variables"
    ' private properties backing fields.
    Private prvVisible As Boolean
    Private prvDiagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram
    Private prvModel As Syncfusion.Windows.Forms.Diagram.Model

    ' Private fields..
    Private frndLayerType As LayerTypes

#End Region

#End Region


#Region "Methods"
    ''' <summary>
    ''' outDiagram is kept so NodeVisibility can bracket its work with BeginUpdate/EndUpdate and
    ''' read the view's magnification.
    ''' </summary>
    Sub New(ByVal owner As Syncfusion.Windows.Forms.Diagram.ILayerContainer, ByVal strLayerName As String, ByRef outDiagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram, ByVal LayerType1 As LayerTypes)
        MyBase.New(owner, strLayerName)
        Try
            ' Builds the prefix that each catch block completes with its own method name: assembly
            ' name, "_Version_", version, "_", Me.ToString and "_". The field is Shared, so the
            ' most recently built layer sets the prefix for all.
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            ' objComOper is Shared, so each new layer refreshes it from frmMain for every layer
            ' and for the Shared converters. The catch below checks it for Nothing because this
            ' assignment may not have run yet.
            objComOper = frmMain.objComOper
            ' Starts each layer with an empty collection; all the lookups and Count read this
            ' field.
            ddsNodes = New DDSNodeCollection
            prvDiagram = outDiagram
            prvModel = outDiagram.Model
            ' Stored as given; GetLayerType works from Me.Name and does not read this field.
            frndLayerType = LayerType1
            ' Only the separate Visible flag starts as True; the base layer's visibility is not
            ' touched.
            prvVisible = True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Sets visibility directly on the wrapped diagram node. A null ddsNode1 or null node is caught
    ''' and reported, not thrown. Being Overridable lets a derived layer change how this is done.
    ''' </summary>
    Friend Overridable Sub SetOpenOrCloseSymbolVisibility(ByRef ddsNode1 As DDSNode, ByVal value As Boolean)
        Try
            ddsNode1.node.Visible = value
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
    'defines the symbol's layer by its Number
    Public Shared Function ConvertLayerTagToType(ByVal LayerTag As Long) As LayerTypes
        Try
            ' Each tag from -2 to 10 maps to the LayerTypes member with the same value, e.g. 4
            ' gives Cameras. Any other tag gives NotALayer, including 99, so this method never
            ' returns AnyType.
            Select Case LayerTag
                Case -2
                    Return LayerTypes.NotYetDefined    'for internal purpose only
                Case -1
                    Return LayerTypes.NotALayer
                Case 0
                    Return LayerTypes.Doors
                Case 1
                    Return LayerTypes.Inputs
                Case 2
                    Return LayerTypes.Outputs
                Case 3
                    Return LayerTypes.Controllers
                Case 4
                    Return LayerTypes.Cameras
                Case 5
                    Return LayerTypes.Networks
                Case 6
                    Return LayerTypes.InputsGroup
                Case 7
                    Return LayerTypes.Actions
                Case 8
                    Return LayerTypes.Processes
                Case 9
                    Return LayerTypes.Maps
                Case 10
                    Return LayerTypes.NewAlarmLayer
                Case Else            'no translation
                    Return LayerTypes.NotALayer
            End Select
        Catch ex As Exception

            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function
    ''' <summary>
    ''' Compares the full node name exactly and returns the first match in collection order, or
    ''' Nothing if none matches or the scan fails.
    ''' </summary>
    Public Function DDSFindNodeByName(ByVal strNodeName As String) As DDSNode
        Try
            For Each tempDDSNode As DDSNode In ddsNodes
                If tempDDSNode.node.Name = strNodeName Then Return tempDDSNode
            Next
            Return Nothing
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    Public Function GetLayerType() As LayerTypes
        Try
            ' Set before the Select so the Case Else report below already carries this method's
            ' name.
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            Dim strLayerName As String = Me.Name
            'defines the layer by its name
            Select Case strLayerName
                Case DOORS_LAYER
                    Return LayerTypes.Doors
                Case INPUTS_LAYER
                    Return LayerTypes.Inputs
                Case OUTPUTS_LAYER
                    Return LayerTypes.Outputs
                Case CONTROLLERS_LAYER
                    Return LayerTypes.Controllers
                Case CAMERAS_LAYER
                    Return LayerTypes.Cameras
                Case NETWORKS_LAYER
                    Return LayerTypes.Networks
                Case INPUTS_GROUP_LAYER
                    Return LayerTypes.InputsGroup
                Case ACTIONS_LAYER
                    Return LayerTypes.Actions
                Case PROCESSES_LAYER
                    Return LayerTypes.Processes
                Case MAPS_LAYER
                    Return LayerTypes.Maps

                Case Else            'no translation
                    objComOper.SendErrorToAm5("0", "Layer type Error!", ddsErrContext)
                    Return LayerTypes.NotALayer
            End Select
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Function

    ''' <summary>
    ''' Shared, so it needs no layer instance; it matches names held by the DDSTranslation object
    ''' instead of this class's constants.
    ''' </summary>
    Public Shared Function ConvertLayerNameToType(ByVal LayerName As String, ByVal objTranslation As DDSTranslation) As LayerTypes
        Try
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            'defines the layer by its name

            Select Case LayerName
                Case objTranslation.DOORS_LAYER
                    Return LayerTypes.Doors
                Case objTranslation.INPUTS_LAYER
                    Return LayerTypes.Inputs
                Case objTranslation.OUTPUTS_LAYER
                    Return LayerTypes.Outputs
                Case objTranslation.CAMERAS_LAYER
                    Return LayerTypes.Cameras
                Case objTranslation.INPUTS_GROUP_LAYER
                    Return LayerTypes.InputsGroup
                Case objTranslation.MAPS_LAYER
                    Return LayerTypes.Maps
                Case objTranslation.ACTIONS_LAYER
                    Return LayerTypes.Actions
                Case objTranslation.PROCESSES_LAYER
                    Return LayerTypes.Processes
                Case objTranslation.ALL_TYPES
                    Return LayerTypes.AnyType
                Case Else            'no translation
                    Return LayerTypes.NotALayer
            End Select
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function
    ''' <summary>
    ''' Shared by all layers and overwritten by each error path, so it holds the context of the
    ''' latest report only.
    ''' </summary>
    Public Shared ddsErrContext As String
    Public Shared messageDDSErrContext As String
    Public Shared weldavikErrContext, messageWELDAVIKErrContext As String
#End Region

#Region "Public Properties"

    ''' <summary>
    ''' This is a separate flag. It is independent of MyBase.Visible, which NodeVisibility returns.
    ''' </summary>
    Public Property Visible() As Boolean
        Get
            Return prvVisible
        End Get
        Set(ByVal Value As Boolean)
            prvVisible = Value
        End Set
    End Property

    'sets the symbols in the layer visibility property according to the SHOULD_PAINT property 
    Public Shadows Property NodeVisibility(ByVal ShouldSuspendPainting As Boolean, ByVal LayerDDSNodes As DDSNodeCollection) As Boolean
        Get
            Try
                Return MyBase.Visible
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Get

        Set(ByVal Value As Boolean)
            Try
                ' The matching EndUpdate sits in Finally, so painting resumes even if a node
                ' throws partway through the loop.
                If ShouldSuspendPainting Then
                    prvDiagram.BeginUpdate()
                End If
                Dim sb As DDSNode
                ' Walks the collection passed in, which need not be this layer's ddsNodes. Each
                ' node's visibility comes from ControlSymbolVisibilityByZoomValue using the
                ' current view magnification, not from the assigned Value.
                For Each sb In LayerDDSNodes
                    With sb
                        sb.ControlSymbolVisibilityByZoomValue(prvDiagram.View.Magnification)
                    End With
                Next

            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Finally
                If ShouldSuspendPainting Then
                    prvDiagram.EndUpdate()
                End If
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Converts each node's Tag with CType. If a Tag cannot become a Long, the exception is
    ''' reported and the function returns False.
    ''' </summary>
    Public Function IsTagInLayer(ByVal tag As Long) As Boolean

        Try
            For Each tempDDSNode As DDSNode In ddsNodes
                If CType(tempDDSNode.node.Tag, Long) = tag Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Function

    Public Function GetDDSNodeBySymbolName(ByVal SymbolName As String) As DDSNode
        Try
            For Each tempDDSNode As DDSNode In ddsNodes
                ' Removes every "_CLOSE" before comparing, so both "Door1" and "Door1_CLOSE" match
                ' "Door1". The first of them in collection order is returned.
                If tempDDSNode.node.Name.Replace("_CLOSE", "") = SymbolName Then Return tempDDSNode
            Next
            Return Nothing
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same scan as IsTagInLayer but returns the node. The first node whose Tag converts to the
    ''' given value wins, and Nothing is returned when none does or a conversion fails.
    ''' </summary>
    Public Function GetDDSNodeByTag(ByVal Tag As Long) As DDSNode
        Try
            For Each tempDDSNode As DDSNode In ddsNodes
                If CType(tempDDSNode.node.Tag, Long) = Tag Then
                    Return tempDDSNode
                End If
            Next
            Return Nothing
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' One instance serves every layer and every Shared method; the constructor sets it, so error
    ''' reports from Shared methods need at least one layer built first.
    ''' </summary>
    Public Shared objComOper As DDSComOper

#End Region
    Public ddsNodes As DDSNodeCollection
    ''' <summary>
    ''' Returns the same collection object as ddsNodes, so changes through either name are seen by
    ''' both.
    ''' </summary>
    Public ReadOnly Property weldavikNodes() As DDSNodeCollection
        Get
            Return ddsNodes
        End Get
    End Property

    ''' <summary>
    ''' Counts the entries in ddsNodes, not the base layer's contents. It returns 0 if ddsNodes is
    ''' Nothing, after the error is reported.
    ''' </summary>
    Public Overloads ReadOnly Property Count() As Integer
        Get
            Try
                Return ddsNodes.Count
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Get
    End Property
    Public Overloads Sub RemoveAll()
        Try
            ' The wrapper collection is emptied before the base layer removes its own contents.
            If Not ddsNodes Is Nothing Then
                ddsNodes.Clear()
            End If
            MyBase.RemoveAll()
            ' Runs only if ddsNodes holds entries again after MyBase.RemoveAll. It re-enables
            ' editing on each one, then clears both collections a second time.
            If ddsNodes.Count > 0 Then
                For Each layNode As DDSNode In ddsNodes
                    layNode.node.EditStyle.Enabled = True
                Next
                ddsNodes.Clear()
                MyBase.RemoveAll()
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
End Class
