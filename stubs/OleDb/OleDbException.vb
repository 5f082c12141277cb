' Stands in for System.Data.OleDb.OleDbException: the error of the stand-in, raised for every
' SQLite failure and for a missing database file, with Jet's ErrorCode E_FAIL.
Namespace System.Data.OleDb
    Public Class OleDbException
        Inherits Global.System.Runtime.InteropServices.ExternalException

        Friend Sub New(message As String, Optional inner As Exception = Nothing)
            ' ExternalException's HResult (ErrorCode) is E_FAIL, the code Jet reports.
            MyBase.New(message, inner)
        End Sub
    End Class
End Namespace
