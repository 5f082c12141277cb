''' <summary>
''' Defines free variants of the diagram's position symbol and plain symbol.
''' DDSFreeOnTheFlyPositionSymbol builds a FreeOnTheFly position symbol, replaces a missing palette
''' with fixed placeholder values, and puts "Free" in front of its property header. DDSFreeSymbol
''' passes -1 as the index when no palette is given and gives the on-the-fly name to any node tagged
''' 0, both at construction and whenever SelectedNode is set.
''' </summary>
Public Class DDSFreeOnTheFlyPositionSymbol
    Inherits DDSPositionSymbol

    Const FREE_TITLE As String = "Free"

    Public Sub New(ByVal inSelectedNode As Syncfusion.Windows.Forms.Diagram.Node, _
                   ByVal inPaletteName As String, _
                   ByVal inIndexOf As Integer, _
                   ByVal inShortDiagramName As String, _
                   ByVal inSymbolTag As Long, _
                   ByVal inPositionTag As Long, _
                   ByVal inName As String)

        ' Call the base class to set the variables
        MyBase.New(DDSPositionSymbol.SymbolTypes.FreeOnTheFly, inSelectedNode, inPaletteName, inIndexOf, inShortDiagramName, inSymbolTag, inPositionTag, inName)

        Try
            ' A Nothing palette name becomes "NOTHING" with index -1, the same -1 that
            ' DDSFreeSymbol passes to its base when there is no palette.
            If ObjSymbol.PaletteName Is Nothing Then
                ' Reset the values to the fixed values for a FREE element
                ObjSymbol.PaletteName = "NOTHING"
                ObjSymbol.IndexOf = -1
            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name

            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
            End If
        End Try
    End Sub

    Public Overrides Function GetSymbolPositionPropertyHeader() As String
        Try
            ' Example: a base header "Position 12" becomes "Free Position 12"; on an exception the
            ' result is Nothing.
            GetSymbolPositionPropertyHeader = FREE_TITLE + " " + MyBase.GetSymbolPositionPropertyHeader
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name

            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
            GetSymbolPositionPropertyHeader = Nothing
        End Try
    End Function
End Class
Public Class DDSFreeSymbol
    Inherits DDSSymbol

    Public Const FREE_ON_THE_FLY_SYMBOL_NAME As String = "FreeOnTheFly"
    Public Const FREE_ID As Long = 0
    Public Const FREE_ESTABLISHED_SYMBOL_ID As Long = 1

    Public Overrides Property SelectedNode() As Syncfusion.Windows.Forms.Diagram.Node
        Get
            Try
                If Not prvSelectedNode Is Nothing Then
                    SelectedNode = prvSelectedNode
                Else
                    SelectedNode = Nothing
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name

                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
                SelectedNode = Nothing
            End Try
        End Get
        Set(ByVal value As Syncfusion.Windows.Forms.Diagram.Node)
            Try
                prvSelectedNode = value
                If Not value Is Nothing Then
                    ' Tag 0, the value of FREE_ID, marks an on-the-fly free node, while other tags
                    ' leave prvName as it was. A tag CLng cannot convert throws into the Catch
                    ' after prvSelectedNode has already been assigned.
                    If CLng(value.Tag) = 0 Then
                        prvName = FREE_ON_THE_FLY_SYMBOL_NAME
                    End If
                End If

            Catch ex As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name

                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Set
    End Property

    Public Sub New(ByVal inSelectedNode As Syncfusion.Windows.Forms.Diagram.Node, _
                   ByVal inPaletteName As String, _
                   ByVal inIndexOf As Integer, _
                   ByVal inSymbolTag As Long, _
                   ByVal inName As String)

        ' Call the base class to set the variables
        MyBase.New(inSelectedNode, inPaletteName, IIf(inPaletteName Is Nothing, -1, inIndexOf), False, inSymbolTag, inName)

        Try
            ' Every new free symbol starts in the IdleNodeSelected state.
            prvState = DDSSymbol.SymbolStates.IdleNodeSelected

            ' Same tag-0 naming rule as the SelectedNode setter.
            If Me.Tag = 0 Then
                prvName = FREE_ON_THE_FLY_SYMBOL_NAME
            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name

            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
            End If
        End Try
    End Sub
End Class
