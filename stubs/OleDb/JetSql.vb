' Part of the System.Data.OleDb stand-in: rewrites the Jet (Access) and SQL Server SQL that the
' code writes into SQL that SQLite reads the same way. The functions str, Mid, format and datepart
' are left to JetFunctions.
Imports System.Text.RegularExpressions

Namespace System.Data.OleDb
    Friend Module JetSql

        ''' <summary>Returns the SQLite statements that do what the given statement does.</summary>
        Friend Function Translate(sql As String) As List(Of String)
            sql = DateLiterals(sql)
            sql = InDoubleParentheses(sql)
            ' datepart(dd, x): the part becomes text for the datepart function.
            sql = Regex.Replace(sql, "\bdatepart\s*\(\s*(\w+)\s*,", "datepart('$1',", RegexOptions.IgnoreCase)
            sql = TextFunctionsWithoutCase(sql)
            Dim statements As New List(Of String)
            Dim alter As Match = Regex.Match(sql, "^\s*ALTER\s+TABLE\s+(\S+)\s+ALTER\s+COLUMN\s+(\S+)", RegexOptions.IgnoreCase)
            If alter.Success Then
                ' SQLite keeps no column type to change; the column must exist, as for Jet.
                statements.Add("SELECT " & alter.Groups(2).Value & " FROM " & alter.Groups(1).Value & " LIMIT 0")
                Return statements
            End If
            Dim add As Match = Regex.Match(sql, "^\s*ALTER\s+TABLE\s+(\S+)\s+ADD\s+(COLUMN\s+)?(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If add.Success Then
                ' SQLite adds one column per statement.
                For Each column As String In add.Groups(3).Value.Split(","c)
                    statements.Add("ALTER TABLE " & add.Groups(1).Value & " ADD COLUMN " & column.Trim())
                Next
                Return statements
            End If
            statements.Add(sql)
            Return statements
        End Function

        ''' <summary>#…# date literals outside quotes become quoted text.</summary>
        Private Function DateLiterals(sql As String) As String
            Dim text As New Text.StringBuilder(sql.Length)
            Dim quote As Char = Nothing
            For Each c As Char In sql
                If quote <> Nothing Then
                    If c = quote Then
                        quote = Nothing
                        If c = "#"c Then c = "'"c
                    End If
                ElseIf c = "'"c OrElse c = """"c Then
                    quote = c
                ElseIf c = "["c Then
                    quote = "]"c
                ElseIf c = "#"c Then
                    quote = c
                    c = "'"c
                End If
                text.Append(c)
            Next
            Return text.ToString()
        End Function

        ''' <summary>
        ''' "in ((SELECT …))" loses its inner parentheses: SQLite would read a scalar subquery and
        ''' match its first row only.
        ''' </summary>
        Private Function InDoubleParentheses(sql As String) As String
            Dim found As Match = Regex.Match(sql, "\bin\s*\(\s*(\()\s*select\b", RegexOptions.IgnoreCase)
            While found.Success
                Dim open As Integer = found.Groups(1).Index
                Dim close As Integer = Closing(sql, open)
                If close < 0 Then Exit While
                sql = sql.Substring(0, open) & " " & sql.Substring(open + 1, close - open - 1) & " " & sql.Substring(close + 1)
                found = Regex.Match(sql, "\bin\s*\(\s*(\()\s*select\b", RegexOptions.IgnoreCase)
            End While
            Return sql
        End Function

        ''' <summary>
        ''' Jet compares text without case; SQLite compares a function's text with case, so str, Mid,
        ''' SUBSTRING and format calls get COLLATE NOCASE.
        ''' </summary>
        Private Function TextFunctionsWithoutCase(sql As String) As String
            Dim textFunction As New Regex("\b(str|Mid|SUBSTRING|format)\s*(\()", RegexOptions.IgnoreCase)
            Dim found As Match = textFunction.Match(sql)
            While found.Success
                Dim close As Integer = Closing(sql, found.Groups(2).Index)
                If close < 0 Then Exit While
                sql = sql.Insert(close + 1, " COLLATE NOCASE")
                found = textFunction.Match(sql, close)
            End While
            Return sql
        End Function

        ''' <summary>The position of the parenthesis that closes the one at open, or -1.</summary>
        Private Function Closing(sql As String, open As Integer) As Integer
            Dim depth As Integer = 0
            Dim quoted As Boolean = False
            For i As Integer = open To sql.Length - 1
                Dim c As Char = sql(i)
                If c = "'"c Then
                    quoted = Not quoted
                ElseIf Not quoted AndAlso c = "("c Then
                    depth += 1
                ElseIf Not quoted AndAlso c = ")"c Then
                    depth -= 1
                    If depth = 0 Then Return i
                End If
            Next
            Return -1
        End Function
    End Module
End Namespace
