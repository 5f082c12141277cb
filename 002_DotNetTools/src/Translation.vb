' Looks up and edits translated captions through an OLE DB connection supplied by the caller,
' filtered by the language given at construction. GetString returns one caption with the
' "<AppName>" token substituted, SetString updates one column in rows chosen by a caller-written
' condition, and GetAllTableRecords loads a whole table for the language. Each returns an empty
' value ("", 0 or Nothing) instead of throwing when anything fails.
Option Explicit On
Option Strict On
Imports System.Data.OleDb
Imports System.Data
Public Class Translation
    ''' <summary>
    ''' Not opened here; GetString and SetString need it already open, otherwise the command throws
    ''' and the empty result is returned.
    ''' </summary>
    Private prvConnection As OleDbConnection
    Private prvLanguage As String
    Private prvApplicationName As String
    Public Sub New(ByVal Connection As OleDbConnection, ByVal Language As String, ByVal ApplicationName As String)
        prvConnection = Connection
        prvLanguage = Language
        prvApplicationName = ApplicationName
    End Sub

    Public Function GetString(ByVal FieldValue As String, ByVal FieldName As String, Optional ByVal table As String = "", Optional ByVal screen As String = "") As String
        If table = "" Then table = "Multilang"
        Dim commandText As String
        ' OLE DB binds '?' markers by position, so the parameters below are added in the same
        ' order: value, language, then screen.
        Dim where As String = FieldName + " = ? and lang = ?"
        If screen <> "" Then
            where = where + " and  screen=?"
        End If
        commandText = "Select caption from " + table + " where " + where
        Try
            Dim command As OleDbCommand = prvConnection.CreateCommand
            command.CommandText = commandText
            ' An id column is compared numerically, so "12" is passed as the number 12.
            If LCase(FieldName) <> "id" Then
                command.Parameters.AddWithValue("@value", FieldValue)
            Else
                command.Parameters.AddWithValue("@value", Val(FieldValue))
            End If
            command.Parameters.AddWithValue("@lang", prvLanguage)
            If screen <> "" Then
                command.Parameters.AddWithValue("@screen", screen)
            End If
            Dim str As String = ""
            Using dataReader = command.ExecuteReader
                ' Only the first matching row is used; a NULL caption makes CStr throw, which
                ' yields "".
                If dataReader.Read Then
                    Dim strTmp As String = CStr(dataReader("Caption"))
                    strTmp = Replace(strTmp, "<AppName>", prvApplicationName, 1, -1, CompareMethod.Text)
                    str = strTmp
                End If
            End Using
            Return str
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Public Function SetString(ByVal FieldValue As String, ByVal FieldName As String, ByVal table As String, ByVal whereclause As String) As Integer
        If table = "" Then table = "Multilang"
        Dim commandText As String
        ' Only the new value is bound as a parameter; the caller's where clause is used verbatim.
        ' The result is the number of rows changed.
        commandText = "update " + table + " set [" + FieldName + "]= ? where " + whereclause
        Try
            Dim command As OleDbCommand = prvConnection.CreateCommand
            command.CommandText = commandText
            command.Parameters.AddWithValue("@value", FieldValue)
            Dim no As Integer
            no = command.ExecuteNonQuery
            Return no
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Function GetAllTableRecords(ByVal Table_Name As String) As DataTable
        Try
            Dim selcmd As String = "select * from " + Table_Name + " where Lang = ?"
            Dim dt As New DataTable
            Dim dcmd As System.Data.OleDb.OleDbCommand
            Dim da As OleDb.OleDbDataAdapter
            dcmd = prvConnection.CreateCommand
            dcmd.CommandText = selcmd
            dcmd.Parameters.AddWithValue("@lang", prvLanguage)
            da = New OleDb.OleDbDataAdapter(dcmd)
            ' Fill opens and afterwards closes the connection itself when it is closed.
            da.Fill(dt)
            Return dt
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
