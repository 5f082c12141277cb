' Stands in for System.Data.OleDb.OleDbCommand, OleDbParameterCollection and OleDbParameter: runs
' the command text on SQLite after JetSql has translated the Jet / SQL Server dialect; '?'
' parameters bind by position. Calls on one connection are serialised.
Namespace System.Data.OleDb
    Public Class OleDbCommand
        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Function ExecuteNonQuery() As Integer
            Dim rows As Integer = 0
            Run(Sub(command) rows += command.ExecuteNonQuery())
            Return rows
        End Function

        Public Function ExecuteScalar() As Object
            Dim value As Object = Nothing
            Run(Sub(command) value = command.ExecuteScalar())
            Return value
        End Function

        ''' <summary>The rows are read at once, so a reader left open holds nothing.</summary>
        Public Function ExecuteReader() As OleDbDataReader
            Dim table As New DataTable
            Fill(table)
            Return New OleDbDataReader(table)
        End Function

        Friend Function Fill(table As DataTable) As Integer
            Dim rows As Integer = 0
            Run(Sub(command)
                    Using adapter As New SqliteDataAdapter(command)
                        rows = adapter.Fill(table)
                    End Using
                End Sub)
            Return rows
        End Function

        ''' <summary>Runs each SQLite statement of the translated text; SQLite errors become OleDbException.</summary>
        Private Sub Run(work As Action(Of SqliteCommand))
            If Connection Is Nothing OrElse Connection.State <> ConnectionState.Open Then
                Throw New InvalidOperationException("The command needs an open connection.")
            End If
            SyncLock Connection
                Try
                    ' One transaction, so that the statements of one translated command (a Jet
                    ' ALTER TABLE adding several columns) succeed or fail together.
                    Using transaction As SqliteTransaction = Connection.Sqlite.BeginTransaction()
                        For Each statement As String In JetSql.Translate(CommandText)
                            Using command As New SqliteCommand(statement, Connection.Sqlite, transaction)
                                For Each parameter As OleDbParameter In Parameters
                                    command.Parameters.Add(New SqliteParameter With {.Value = parameter.Value})
                                Next
                                work(command)
                            End Using
                        Next
                        transaction.Commit()
                    End Using
                Catch ex As SqliteException
                    Throw New OleDbException(ex.Message, ex)
                End Try
            End SyncLock
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Inherits Global.System.Collections.ObjectModel.Collection(Of OleDbParameter)

        Public Function AddWithValue(parameterName As String, value As Object) As OleDbParameter
            Dim parameter As New OleDbParameter With {.ParameterName = parameterName, .Value = value}
            Add(parameter)
            Return parameter
        End Function
    End Class

    Public Class OleDbParameter
        Public Property ParameterName As String
        Public Property Value As Object
    End Class
End Namespace
