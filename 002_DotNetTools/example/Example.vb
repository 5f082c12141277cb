''' <summary>
''' Reads the ini, prints its application name, language and connection string, then opens the
''' parameter connection and prints one translated text.
''' </summary>
Module Example
    Sub Main()
        Dim ini As New DotNetTools.Ini()
        Console.WriteLine("Site {0}, language {1}: {2}", ini.appName, ini.Language, ini.ConnectionString)
        Using param As New OleDbConnection(ini.ParamConnectionString)
            param.Open()
            Console.WriteLine(New DotNetTools.Translation(param, ini.Language, ini.appName).GetString("COMM_ERROR", "Field", "", "frmLOG"))
        End Using
    End Sub
End Module
