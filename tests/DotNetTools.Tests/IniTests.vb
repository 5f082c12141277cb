Imports System.IO

''' <summary>
''' Ini reads the one *.nam file of the application folder and the matching .ini beside it.
''' The application folder is the one File.GetAppPath reports to the running code.
''' </summary>
<Collection("AppFolder")>
Public Class IniTests
    Implements IDisposable

    ''' <summary>
    ''' The folder Ini reads Site.nam and Site.ini from, taken once so that expected paths such as
    ''' Param.mdb's can be built from it.
    ''' </summary>
    Private ReadOnly appFolder As String = New DotNetTools.File().GetAppPath()
    ''' <summary>
    ''' xUnit makes a new instance for each test and calls Dispose after it, so files written by one
    ''' test are passed to DeleteAll before the next test writes its own.
    ''' </summary>
    Private ReadOnly files As New SiteFiles

    Public Sub Dispose() Implements IDisposable.Dispose
        files.DeleteAll()
    End Sub

    <Fact>
    Public Sub JetSiteBuildsConnectionStringsFromDbsFolder()
        ' An empty Site.nam is enough, because the expected appName "Site" comes from the file
        ' name and not from its content.
        files.Write("Site.nam", "")
        ' The comment line is skipped and the spaces around '=' are trimmed, and the trailing
        ' backslash is dropped, so "C:\Data\" gives DbsFolder "C:\Data" and the data source
        ' "C:\Data\Site.mdb".
        files.Write("Site.ini", "; comment" & vbCrLf & "DbsFolder = C:\Data\" & vbCrLf & "DBType=1" & vbCrLf & "Language=FR" & vbCrLf & "MultiSite=0" & vbCrLf)
        Dim ini As New DotNetTools.Ini()
        Assert.Equal("Site", ini.appName)
        Assert.Equal("C:\Data", ini.DbsFolder)
        Assert.Equal("FR", ini.Language)
        Assert.EndsWith(";Data Source=C:\Data\Site.mdb", ini.ConnectionString)
        Assert.StartsWith("Provider=Microsoft.Jet.OLEDB.4.0;", ini.ConnectionString)
        ' Param.mdb is found in the application folder, not in DbsFolder.
        Assert.Equal("Provider=Microsoft.Jet.OLEDB.4.0;Mode=ReadWrite;Persist Security Info=False;Data Source=" & appFolder & "\Param.mdb", ini.ParamConnectionString)
        ' With no myServerName key, SpreadServerName falls back to "op1".
        Assert.Equal("op1", ini.SpreadServerName)
    End Sub

    <Fact>
    Public Sub SqlServerSiteTakesSqlConnect()
        files.Write("Site.nam", "")
        ' The SQL_Connect value contains '=' and ';' of its own, yet it comes back whole, so only
        ' the first '=' of a line splits the key from the value.
        files.Write("Site.ini", "DBType=2" & vbCrLf & "SQL_Connect=Provider=SQLOLEDB;Data Source=srv" & vbCrLf & "MultiSite=1" & vbCrLf & "isWS=1" & vbCrLf & "myServerName=srv1" & vbCrLf)
        Dim ini As New DotNetTools.Ini()
        Assert.Equal("Provider=SQLOLEDB;Data Source=srv", ini.ConnectionString)
        ' For DBType=2 the journal uses the same connection string as the site.
        Assert.Equal(ini.ConnectionString, ini.JournalConnectionString)
        ' With no DbsFolder key, the application folder is used.
        Assert.Equal(appFolder, ini.DbsFolder)
        Assert.Equal("srv1", ini.SpreadServerName)
        ' The format gives year-month-day with a 24-hour clock, so 3:04:05 PM becomes 15:04:05.
        Assert.Equal("2026-12-17 15:04:05", Format(#12/17/2026 3:04:05 PM#, ini.SQLServerDateFormatNet))
    End Sub

    <Fact>
    Public Sub FolderWithoutNamLeavesConnectionStringsEmpty()
        ' There is no .nam file, so no appName is found, and every connection string stays empty
        ' even though a Site.ini with DBType=1 exists.
        files.Write("Site.ini", "DBType=1" & vbCrLf)
        Dim ini As New DotNetTools.Ini()
        Assert.Equal("", ini.appName)
        Assert.Equal("", ini.ConnectionString)
        Assert.Equal("", ini.ParamConnectionString)
    End Sub

    <Fact>
    Public Sub ParseFilenameReplacesAppToken()
        Dim file As New DotNetTools.File()
        ' The {app} token is replaced by the application folder, and a name without the token
        ' comes back unchanged.
        Assert.Equal(appFolder & "\Help.chm", file.ParseFilename("{app}\Help.chm"))
        Assert.Equal("plain.txt", file.ParseFilename("plain.txt"))
    End Sub
End Class
