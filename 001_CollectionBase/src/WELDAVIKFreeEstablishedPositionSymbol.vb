' Free position symbol of the established kind, built on the on-the-fly free symbol; it changes
' only the symbol type and the property header.
Option Strict On
Option Explicit On

Public Class WELDAVIKFreeEstablishedPositionSymbol
    Inherits WELDAVIKFreeOnTheFlyPositionSymbol

    Private Const FREE_ESTABLISHED_TITLE As String = "Established"

    Public Sub New(ByVal inSelectedNode As Syncfusion.Windows.Forms.Diagram.Node, _
                            ByVal inPaletteName As String, _
                            ByVal inIndexOf As Integer, ByVal inShortDiagramName As String, _
                            ByVal inSymbolTag As Long, _
                            ByVal inPositionTag As Long, ByVal inName As String)
        MyBase.New(inSelectedNode, inPaletteName, inIndexOf, inShortDiagramName, inSymbolTag, inPositionTag, inName)
        Try
            ' Runs after the base constructor, so any symbol type the base set is replaced with
            ' FreeEstablished.
            Me.SymbolType = SymbolTypes.FreeEstablished
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If Not objComOper Is Nothing Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub
#Region "************************************* Methods ***********************************"
    Public Overrides Function GetSymbolPositionPropertyHeader() As String
        Try
            ' Prefixes the literal word and a space, so a base header H becomes "Established H".
            ' On error, Nothing is returned after reporting.
            Return "Established " & MyBase.GetSymbolPositionPropertyHeader()
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function
#End Region
End Class
