Imports Syncfusion.Windows.Forms.Diagram

''' <summary>
''' Adds no members of its own beyond the base; the only difference it makes is the SymbolType value
''' set at the end of construction.
''' </summary>
Public Class DDSFreeEstablishedPositionSymbol
    Inherits DDSFreeOnTheFlyPositionSymbol
    Private Const FREE_ESTABLISHED_TITLE As String = "Established"

    Public Sub New(ByVal inSelectedNode As Node, ByVal inPaletteName As String, ByVal inIndexOf As Integer, _
                    ByVal inShortDiagramName As String, ByVal inSymbolTag As Long, ByVal inPositionTag As Long, _
                        ByVal inName As String, ByVal inSymbolPositionedName As String)
        ' Every argument is passed through unchanged and in the same order, so the base does all
        ' node and tag setup.
        MyBase.New(inSelectedNode, inPaletteName, inIndexOf, _
                    inShortDiagramName, inSymbolTag, _
                    inPositionTag, inName, inSymbolPositionedName)
        Try
            ' Set after the base constructor, which registered the type as FreeOnTheFly. The
            ' base's palette handling and free-title header still apply.
            SymbolType = DDSSymbol.SymbolTypes.FreeEstablished
        Catch ex As Exception
            ' Reflection gives ".ctor" as the name of a constructor, so that is what gets appended
            ' to the message prefix.
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' If objComOper is Nothing, the exception is silently swallowed and construction still
            ' finishes.
            If Not objComOper Is Nothing Then
                ' The exception's HRESULT is sent as text.
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub
End Class
