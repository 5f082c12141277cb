''' <summary>
''' Holds DDSNode wrappers in the diagram library's node collection, where each wrapper carries its
''' diagram node in the node field. Add stores a wrapper and then copies the node's name and
''' visibility onto it. The two lookups scan the items by raw node name or by numeric tag. Each
''' member reports exceptions through objComOper.SendErrorToAm5, using the prefix built in the
''' constructor plus the failing method's name.
''' </summary>
Public Class DDSNodeCollection
    Inherits Syncfusion.Windows.Forms.Diagram.NodeCollection

    Private messageDDSErrContext As String
    Private ddsErrContext As String
    Private objComOper As DDSComOper

    Public Sub New()

        Try

            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & _
                My.Application.Info.Version.ToString & "_" & ToString() & "_"
            'create object to handle communication with AM5
            objComOper = frmMain.objComOper
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try

    End Sub
    Overloads Function Add(ByVal ddsNode As DDSNode) As Integer

        Try

            ' The base add runs before the name copy, so a failure below still leaves the item
            ' stored; if the base add itself throws, Add returns its default of zero.
            Add = MyBase.Add((ddsNode))

            ' Every "_CLOSE" occurrence is removed, so "Valve_CLOSE" becomes "Valve"; an "_OPEN"
            ' marker stays in the name.
            ddsNode.Name = ddsNode.node.Name.Replace("_CLOSE", "")
            ddsNode.Visible = ddsNode.node.Visible

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Function

    Function IsNodeExists(ByVal nodeName As String) As Boolean

        Try
            For Each ddsNode As DDSNode In Me.Members

                ' Compares against the raw node name, marker included; on an exception the
                ' function falls through with its default False.
                If ddsNode.node.Name = nodeName Then
                    Return True
                End If

            Next

            Return False
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Function

    Public Function FindNodeBySymbolID(ByVal SymbolID As Long) As DDSNode

        Try
            For Each ddsNode As DDSNode In Me
                ' An untagged node (Tag Nothing) converts to 0, so a search for 0 can match it; a
                ' tag that cannot convert to Long throws and yields Nothing.
                If CType(ddsNode.node.Tag, Long) = SymbolID Then
                    Return ddsNode
                End If
            Next

            Return Nothing
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try


    End Function

End Class
