''' <summary>
''' Resolves file locations and version data: ParseFilename expands placeholder tokens through the
''' two path helpers, and GetVersion reads the version resource of a named file.
''' </summary>
Public Class File
    Public Function GetVersion(ByVal filename As Object) As String
        Dim versionInfo As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(CStr(filename))
        Dim version As String = versionInfo.FileVersion
        Return version
    End Function

    Public Function GetAppPath() As String
        Dim path As String = My.Application.Info.DirectoryPath
        Return path
    End Function

    Public Function GetSystemPath() As String
        Dim path As String = Environment.SystemDirectory
        Return path
    End Function

    ''' <summary>
    ''' Each token is replaced at every occurrence and case-sensitively, so "{app}\Param.mdb"
    ''' becomes the application directory followed by "\Param.mdb".
    ''' </summary>
    Public Function ParseFilename(ByVal filename As String) As String
        Dim result As String = filename
        result = Replace(result, "{sys}", GetSystemPath())
        result = Replace(result, "{app}", GetAppPath())
        Return result
    End Function
End Class
