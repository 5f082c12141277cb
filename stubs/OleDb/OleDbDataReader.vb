' Stands in for System.Data.OleDb.OleDbDataReader: walks the rows that ExecuteReader read.
Namespace System.Data.OleDb
    Public Class OleDbDataReader
        Implements IDisposable
        Private ReadOnly table As DataTable
        Private row As Integer = -1

        Friend Sub New(table As DataTable)
            Me.table = table
        End Sub

        Public Function Read() As Boolean
            row += 1
            Return row < table.Rows.Count
        End Function

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return table.Rows(row)(name)
            End Get
        End Property

        ' The rows were read whole by ExecuteReader: nothing is held open.
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
