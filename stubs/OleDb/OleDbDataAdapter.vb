' Stands in for System.Data.OleDb.OleDbDataAdapter: Fill runs the select command on SQLite.
Namespace System.Data.OleDb
    Public Class OleDbDataAdapter
        Private ReadOnly selectCommand As OleDbCommand

        Public Sub New(selectCommand As OleDbCommand)
            Me.selectCommand = selectCommand
        End Sub

        Public Function Fill(dataTable As DataTable) As Integer
            Return selectCommand.Fill(dataTable)
        End Function
    End Class
End Namespace
