''' <summary>
''' Door variant of the input layer that keeps the diagram control and its model from construction.
''' It extends SetOpenOrCloseSymbolVisibility so that a door node's relay attach follows the same
''' visibility value as its open or closed symbol. After the base sets that symbol, the node's
''' RelayAnimationState picks which of the three relay adapted attaches on its
''' WELDAVIKDoorAppendSymbol animation is changed. For any other relay state only the base change
''' applies. Exceptions in either member are reported through objComOper.SendErrorToAm5 with this
''' class's error-context prefix.
''' </summary>
Public Class WELDAVIKDoorLayer
    Inherits WELDAVIKInputLayer
    Private prvDiagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram
    Private prvModel As Syncfusion.Windows.Forms.Diagram.Model
    Public Sub New(ByVal owner As Syncfusion.Windows.Forms.Diagram.ILayerContainer, _
            ByVal strLayerName As String, ByRef outDiagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram, _
            ByVal LayerType1 As WELDAVIKLayer.LayerTypes)
        MyBase.New(owner, strLayerName, outDiagram, LayerType1)
        Try
            objComOper = frmMain.objComOper
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString() & "_"
            prvDiagram = outDiagram
            prvModel = outDiagram.Model
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If Not objComOper Is Nothing Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub
    Friend Overrides Sub SetOpenOrCloseSymbolVisibility(ByRef weldavikNode1 As WELDAVIKNode, ByVal value As Boolean)
        Try
            MyBase.SetOpenOrCloseSymbolVisibility(weldavikNode1, value)
            With weldavikNode1
                Select Case .RelayAnimationState
                    Case WELDAVIKAttachments.RelayAnimationStates.RelayAlwaysClosed
                        ' The cast requires objAnimation to be a WELDAVIKDoorAppendSymbol with its
                        ' relay attaches already prepared. Otherwise it throws and the error is
                        ' reported.
                        CType(.objAnimation, WELDAVIKDoorAppendSymbol).RelayAlwaysClosedAdaptedAttach.Visible = value
                    Case WELDAVIKAttachments.RelayAnimationStates.RelayAlwaysOpen
                        CType(.objAnimation, WELDAVIKDoorAppendSymbol).RelayAlwaysOpenAdaptedAttach.Visible = value
                    Case WELDAVIKAttachments.RelayAnimationStates.RelayOn
                        CType(.objAnimation, WELDAVIKDoorAppendSymbol).RelayOnAdaptedAttach.Visible = value
                End Select
            End With
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

End Class
