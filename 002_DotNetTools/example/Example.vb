Module Example
    Sub Main()
        ' Site.nam names the settings file (Site.ini) beside the program.
        Dim ini As New DotNetTools.Ini()
        Console.WriteLine("Site {0}, language {1}: {2}", ini.appName, ini.Language, ini.ConnectionString)
        Using param As New OleDbConnection(ini.ParamConnectionString)
            param.Open()
            Dim translation As New DotNetTools.Translation(param, ini.Language, ini.appName)
            Console.WriteLine(translation.GetString("COMM_ERROR", "Field", "", "frmLOG"))
        End Using
    End Sub
End Module
