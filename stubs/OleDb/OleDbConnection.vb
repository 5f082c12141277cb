' Stands in for System.Data.OleDb.OleDbConnection: opens the SQLite file that the connection
' string's Data Source names (Jet's *.mdb path or SQL_Connect's Data Source; backslashes read as
' '/'; every other key is ignored). A missing file gives OleDbException, as Jet does.
Namespace System.Data.OleDb
    Public Class OleDbConnection
        Implements IDisposable

        Friend Sqlite As SqliteConnection

        Shared Sub New()
            JetFunctions.Register()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString As String

        Public ReadOnly Property State As ConnectionState
            Get
                If Sqlite Is Nothing Then Return ConnectionState.Closed
                Return Sqlite.State
            End Get
        End Property

        ''' <summary>
        ''' Calling Open on a connection that is already open makes a new SQLite connection in this
        ''' stub and drops the old one unclosed, while OleDbConnection throws
        ''' InvalidOperationException.
        ''' </summary>
        Public Sub Open()
            If String.IsNullOrEmpty(ConnectionString) Then Throw New InvalidOperationException("The ConnectionString property has not been initialized.")
            Dim file As String = DataSource(ConnectionString)
            If Not Global.System.IO.File.Exists(file) Then Throw New OleDbException("Could not find file '" & file & "'.")
            Sqlite = New SqliteConnection("Data Source=" & file)
            Try
                Sqlite.Open()
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Sqlite IsNot Nothing Then Sqlite.Dispose()
            Sqlite = Nothing
        End Sub

        Public Function CreateCommand() As OleDbCommand
            Return New OleDbCommand With {.Connection = Me}
        End Function

        Private Shared Function DataSource(connectionString As String) As String
            For Each pair As String In connectionString.Split(";"c)
                Dim eq As Integer = pair.IndexOf("="c)
                If eq > 0 AndAlso String.Compare(pair.Substring(0, eq).Trim(), "Data Source", True) = 0 Then
                    Return pair.Substring(eq + 1).Trim().Trim(""""c).Replace("\"c, "/"c)
                End If
            Next
            Return ""
        End Function
    End Class
End Namespace
