' Part of the System.Data.OleDb stand-in: the Jet (Access) and SQL Server functions that the code's
' SQL calls and SQLite lacks or reads otherwise, as SQLite functions. Dates are stored as text and
' read with CDate.
Namespace System.Data.OleDb
    Friend Module JetFunctions
        Friend Sub Register()
            SqliteFunction.RegisterFunction(GetType(StrFunction))
            SqliteFunction.RegisterFunction(GetType(MidFunction))
            SqliteFunction.RegisterFunction(GetType(FormatFunction))
            SqliteFunction.RegisterFunction(GetType(DatePartFunction))
        End Sub
    End Module

    ''' <summary>Access str(x): text stays as it is (dates are text here), numbers as VB Str gives them.</summary>
    <SqliteFunction(Name:="str", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class StrFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If IsDBNull(args(0)) OrElse TypeOf args(0) Is String Then Return args(0)
            Return Str(args(0))
        End Function
    End Class

    ''' <summary>Access Mid(s, start, length).</summary>
    <SqliteFunction(Name:="Mid", Arguments:=3, FuncType:=FunctionType.Scalar)>
    Friend Class MidFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If IsDBNull(args(0)) Then Return args(0)
            Return Mid(CStr(args(0)), CInt(args(1)), CInt(args(2)))
        End Function
    End Class

    ''' <summary>Access format(date, pattern), replacing SQLite's own format (= printf).</summary>
    <SqliteFunction(Name:="format", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class FormatFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If IsDBNull(args(0)) Then Return args(0)
            If TypeOf args(0) Is String AndAlso IsDate(args(0)) Then Return Format(CDate(args(0)), CStr(args(1)))
            Return Format(args(0), CStr(args(1)))
        End Function
    End Class

    ''' <summary>SQL Server datepart(part, date) for the parts the code asks for: day, month, year.</summary>
    <SqliteFunction(Name:="datepart", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class DatePartFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If IsDBNull(args(1)) Then Return args(1)
            Dim value As Date = CDate(args(1))
            Select Case LCase(CStr(args(0)))
                Case "dd", "d", "day" : Return value.Day
                Case "mm", "m", "month" : Return value.Month
                Case "yyyy", "yy", "year" : Return value.Year
            End Select
            Throw New ArgumentException("datepart: unknown part " & CStr(args(0)))
        End Function
    End Class
End Namespace
