Imports System.Data.OleDb
Imports System.IO

''' <summary>
''' The connection strings that Ini builds open databases made from the schemas with sqlite3
''' (the setup step), and Translation reads and writes captions of Param.mdb through them.
''' </summary>
<Collection("AppFolder")>
Public Class TranslationTests
    Implements IDisposable

    Private ReadOnly appFolder As String = New DotNetTools.File().GetAppPath()
    ''' <summary>
    ''' This folder is created when the instance is built and is deleted with all its contents in
    ''' Dispose.
    ''' </summary>
    Private ReadOnly dbsFolder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "TranslationTests")).FullName
    Private ReadOnly files As New SiteFiles

    Public Sub Dispose() Implements IDisposable.Dispose
        files.DeleteAll()
        Directory.Delete(dbsFolder, True)
    End Sub

    <Fact>
    Public Sub TranslationReadsAndWritesCaptionsOfParamMdb()
        files.Write("Site.nam", "")
        ' DbsFolder ends with a backslash, and Language=FR picks the FR rows in both databases.
        files.Write("Site.ini", "DbsFolder=" & dbsFolder & "\" & vbCrLf & "DBType=1" & vbCrLf & "Language=FR" & vbCrLf)
        ' The database is built from the Site.sql schema plus the given rows, at the path Ini will
        ' make from DbsFolder and "Site".
        files.CreateDatabase(Path.Combine(dbsFolder, "Site.mdb"), "Site.sql", "INSERT INTO COMPONENT_ANIMATION_STATES VALUES (1, 'FR', 3, 'Open', 1, 'Ouverte');")
        ' Param.mdb has to sit in the application folder, because that is where
        ' ParamConnectionString points.
        files.CreateDatabase(Path.Combine(appFolder, "Param.mdb"), "Param.sql", "INSERT INTO Multilang VALUES ('lblUser', 'FR', 'frmLOG', 'Utilisateur de <AppName>');")
        Dim ini As New DotNetTools.Ini()
        Dim site As New OleDbConnection(ini.ConnectionString)
        Dim param As New OleDbConnection(ini.ParamConnectionString)
        site.Open()
        param.Open()
        Try
            ' With an empty third argument the whole table is read, and the FR row's Caption is
            ' "Ouverte".
            Assert.Equal("Ouverte", New DotNetTools.Translation(site, ini.Language, "").GetAllTableRecords("COMPONENT_ANIMATION_STATES").Rows(0)("Caption"))
            ' The third argument, "Monitor", replaces the <AppName> placeholder in the captions
            ' GetString returns.
            Dim translation As New DotNetTools.Translation(param, ini.Language, "Monitor")
            ' Jet compares text without case: the screen is written FrmLOG here.
            Assert.Equal("Utilisateur de Monitor", translation.GetString("lblUser", "Field", "", "FrmLOG"))
            ' SetString returns the number of rows its where clause updated: here one row, lblUser
            ' in FR.
            Assert.Equal(1, translation.SetString("Opérateur", "Caption", "", "Field='lblUser' and Lang='FR'"))
            ' Reading the field back with only two arguments gives the new caption, and the
            ' accented character survives the round trip.
            Assert.Equal("Opérateur", translation.GetString("lblUser", "Field"))
        Finally
            ' Both connections are closed in Finally, so neither database file is still open when
            ' Dispose deletes the files and the folder.
            site.Close()
            param.Close()
        End Try
    End Sub
End Class
