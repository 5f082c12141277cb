' Part of the Syncfusion Diagram stand-in: members the alarm-monitoring program (001) calls.
Namespace Syncfusion.Windows.Forms.Diagram

    Partial Public Class Node
        ''' <summary>The name with the names of the groups that hold the node before it, dot-separated.</summary>
        Public ReadOnly Property FullName As String
            Get
                If _parent Is Nothing Then Return Name
                Return _parent.FullName & "." & Name
            End Get
        End Property
    End Class

    Partial Public Class NodeCollection
        ''' <summary>The nodes of the list, as a snapshot.</summary>
        Public ReadOnly Property Members As IEnumerable
            Get
                Return New ArrayList(InnerList)
            End Get
        End Property
    End Class

End Namespace
