' Palette-level symbol for free symbols, defining the ComponentID constants FREE_ID (0) and
' FREE_ESTABLISHED_SYMBOL_ID (1). A tag equal to FREE_ID renames the symbol to
' FREE_ON_THE_FLY_SYMBOL_NAME, whether the tag comes from construction or from a node later
' assigned to SelectedNode. A new instance starts in state IdleNodeSelected.
Imports Syncfusion.Windows.Forms.Diagram

Public Class DDSFreeSymbol
    Inherits DDSSymbol
    ''' <summary>
    ''' Name given to the symbol whenever its own tag, or its selected node's tag, equals FREE_ID.
    ''' </summary>
    Public Const FREE_ON_THE_FLY_SYMBOL_NAME As String = "FreeOnTheFly"

    ' Free symbol constants (also stored in ComponentID of Symbol DB record)
    Public Const FREE_ID As Long = 0
    ' Free established symbol id (Established to the Netgroup only, not the Free symbol)
    Public Const FREE_ESTABLISHED_SYMBOL_ID As Long = 1

    Public Sub New(ByVal inSelectedNode As Node, ByVal inPaletteName As String, _
                      ByVal inIndexOf As Integer, _
                      ByVal inSymbolTag As Long, ByVal inName As String)
        ' With no palette name, the index passed on is forced to -1, so a symbol without a palette
        ' never carries a palette index. For example, (Nothing, 3) becomes (Nothing, -1), while
        ' ("P", 3) stays as given.
        MyBase.New(inSelectedNode, inPaletteName, IIf(inPaletteName Is Nothing, -1, inIndexOf), _
                    False, inSymbolTag, inName)
        Try
            prvState = SymbolStates.IdleNodeSelected
            ' Tag is read after the base constructor. With inSymbolTag 0, the name becomes
            ' "FreeOnTheFly" in place of inName; with any other tag, inName is kept.
            If Tag = FREE_ID Then
                prvName = FREE_ON_THE_FLY_SYMBOL_NAME
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub
    Public Overrides Property SelectedNode() As Node
        Get
            Try
                If Not prvSelectedNode Is Nothing Then
                    Return prvSelectedNode
                End If
                Return Nothing
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                        "Fatal Error:" & ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Node)
            Try
                prvSelectedNode = value
                ' The field is stored before the check. If CLng cannot convert the node's Tag, it
                ' throws and the catch below reports it, but the node stays assigned. A
                ' non-FREE_ID tag leaves prvName as it was.
                If (Not value Is Nothing) AndAlso CLng(value.Tag) = FREE_ID Then
                    prvName = FREE_ON_THE_FLY_SYMBOL_NAME
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                        "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Set
    End Property
End Class
