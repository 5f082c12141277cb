Imports System.IO

''' <summary>
''' The files a test writes for a site: Site.nam and Site.ini in the program folder (the one
''' File.GetAppPath reports), and databases made with sqlite3 from the schemas copied beside the
''' tests (the README's setup step). DeleteAll removes them again.
''' </summary>
Public Class SiteFiles
    Inherits List(Of String)

    Public ReadOnly AppFolder As String = New DotNetTools.File().GetAppPath()

    ''' <summary>Writes the text to the file of that name in the program folder.</summary>
    Public Sub Write(name As String, text As String)
        Dim file As String = Path.Combine(AppFolder, name)
        System.IO.File.WriteAllText(file, text)
        Add(file)
    End Sub

    ''' <summary>sqlite3 file &lt; schema, followed by the given rows.</summary>
    Public Sub CreateDatabase(file As String, schema As String, rows As String)
        System.IO.File.Delete(file)
        Dim schemaFolder As String = Path.Combine(Path.GetDirectoryName(GetType(SiteFiles).Assembly.Location), "Database")
        Dim start As New ProcessStartInfo("sqlite3", """" & file & """") With {.UseShellExecute = False, .RedirectStandardInput = True}
        Using sqlite As Process = Process.Start(start)
            sqlite.StandardInput.Write(System.IO.File.ReadAllText(Path.Combine(schemaFolder, schema)) & rows)
            sqlite.StandardInput.Close()
            sqlite.WaitForExit()
        End Using
        Add(file)
    End Sub

    ''' <summary>sqlite3's answer to one query of a database: rows on lines, columns split by |.</summary>
    Public Shared Function Query(file As String, sql As String) As String
        Dim start As New ProcessStartInfo("sqlite3", """" & file & """ """ & sql & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using sqlite As Process = Process.Start(start)
            Dim result As String = sqlite.StandardOutput.ReadToEnd().Trim()
            sqlite.WaitForExit()
            Return result.Replace(vbCrLf, vbLf)
        End Using
    End Function

    Public Sub DeleteAll()
        For Each file As String In Me
            System.IO.File.Delete(file)
        Next
    End Sub
End Class
