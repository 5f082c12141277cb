' Wraps one Syncfusion Diagram control and gives callers its model, its controller, a node count
' and helpers that change the view's selection list. The constructor stores the control and reads
' the node count once, so NodesCount does not follow nodes added or removed later. Each member
' catches its own exceptions and reports them through objComOper.SendErrorToAm5, with a context
' made of the prefix set in the constructor plus the failing method's name. The Model and
' Controller getters then return Nothing. BringSymbolToFront relies on AddToSelectionList to make
' a node the only selection before each controller command.
Option Explicit On

Public Class WELDAVIKDiagram
    ''' <summary>
    ''' Prefix of assembly name, version and Me.ToString(), set once in the constructor; each Catch
    ''' appends its method name to it.
    ''' </summary>
    Private messageWELDAVIKErrContext As String
    Private weldavikErrContext As String
    Private objComOper As WELDAVIKComOper

    Private prvDiagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram
    Private prvNodesCount As Integer

    Public ReadOnly Property NodesCount() As Integer
        Get
            Return prvNodesCount
        End Get
    End Property
    Public ReadOnly Property Diagram() As Syncfusion.Windows.Forms.Diagram.Controls.Diagram
        Get
            Return prvDiagram
        End Get
    End Property

    Public ReadOnly Property Model() As Syncfusion.Windows.Forms.Diagram.Model
        Get
            Try
                Return prvDiagram.Model
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    Public ReadOnly Property Controller() As Syncfusion.Windows.Forms.Diagram.DiagramController
        Get
            Try
                Return prvDiagram.Controller
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    Public Sub New(ByRef diagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram)
        Try
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString() & "_"
            ' objComOper is taken from frmMain before the diagram is touched, and the Catch below
            ' checks it for Nothing because it may not be assigned yet when the exception occurs.
            objComOper = frmMain.objComOper
            prvDiagram = diagram
            prvNodesCount = diagram.Model.Nodes.Count
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If Not objComOper Is Nothing Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Public Sub BringSymbolToFront(ByVal aNode As Syncfusion.Windows.Forms.Diagram.Node)
        Try
            ' The node is made the sole selection and the controller groups the selection. The
            ' node is then made the sole selection again, so BringToFront acts on it alone.
            AddToSelectionList(aNode)
            Diagram.Controller.Group()
            AddToSelectionList(aNode)
            Diagram.Controller.BringToFront()
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' SelectedWELDAVIKNode is ByRef: the caller's variable is set to Nothing even when the
    ''' selection is left unchanged. The view's selection is cleared only when a node was passed and
    ''' the list is not empty.
    ''' </summary>
    Public Sub ClearSelectionList(ByRef SelectedWELDAVIKNode As WELDAVIKNode)
        Try
            If Not SelectedWELDAVIKNode Is Nothing AndAlso prvDiagram.View.SelectionList.Count > 0 Then prvDiagram.View.SelectionList.Clear()
            SelectedWELDAVIKNode = Nothing
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub
    ''' <summary>
    ''' Clears any existing selection so node1 becomes the only selected node. With ShouldTwice True
    ''' the same node is added a second time, giving two Add calls on the emptied list.
    ''' </summary>
    Public Sub AddToSelectionList(ByVal node1 As Syncfusion.Windows.Forms.Diagram.Node, Optional ByVal ShouldTwice As Boolean = False)
        Try
            If prvDiagram.View.SelectionList.Count > 0 Then prvDiagram.View.SelectionList.Clear()
            prvDiagram.View.SelectionList.Add(node1)
            If ShouldTwice Then prvDiagram.View.SelectionList.Add(node1)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub
End Class
