Imports System.IO
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
Imports Syncfusion.Windows.Forms.Tools

''' <summary>
''' The symbol builder's start (frmMain.StartBuilder) on the sample site of start.sh: Site.nam,
''' Site.ini and Param.mdb in the application folder, the site database and the palettes
''' (stubs/SymbolBuilderSite) under Media\Palettes in the ini's DbsFolder. The error reports go
''' through the messaging stand-in (stubs/bin): a daemon on the default port, and a host that
''' prints what group op1 receives.
''' </summary>
<Collection("AppFolder")>
Partial Public Class StartTests
    Implements IDisposable

    Private ReadOnly appFolder As String = New DotNetTools.File().GetAppPath()
    Private ReadOnly dbsFolder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "SymbolBuilderTests")).FullName
    Private ReadOnly files As New SiteFiles
    Private daemon As Process
    Private ReadOnly host As Process
    Private ReadOnly received As New System.Text.StringBuilder

    Public Sub New()
        daemon = StartDaemon()
        host = Process.Start(New ProcessStartInfo(Path.Combine(StubBin, "host-standin"), "-g op1") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True})
        Collect(host, received)
        Threading.Thread.Sleep(300)
        files.Write("Site.nam", "")
        files.Write("Site.ini", "DbsFolder=" & dbsFolder & "\" & vbCrLf & "DBType=1" & vbCrLf & "Language=EN" & vbCrLf & "FontName=DejaVu Sans" & vbCrLf)
        files.CreateDatabase(Path.Combine(dbsFolder, "Site.mdb"), "Site.sql", SampleSiteRows("site.sql"))
        files.CreateDatabase(Path.Combine(appFolder, "Param.mdb"), "Param.sql", SampleSiteRows("param.sql"))
        SampleSite.Main(New String() {Directory.CreateDirectory(Path.Combine(dbsFolder, "Media", "Palettes")).FullName})
    End Sub

    ''' <summary>The sample site's rows (stubs/SymbolBuilderSite), for 001's schema.</summary>
    Private Shared Function SampleSiteRows(rows As String) As String
        Return System.IO.File.ReadAllText(Path.Combine(Path.GetDirectoryName(GetType(StartTests).Assembly.Location), "SampleSite", rows))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        files.DeleteAll()
        Directory.Delete(dbsFolder, True)
        host.Kill()
        host.WaitForExit()
        If daemon IsNot Nothing Then
            daemon.Kill()
            daemon.WaitForExit()
        End If
    End Sub

    <Fact>
    Public Sub StartsWithThePalettesAndOpensAPaletteSymbolInASymbolForm()
        Dim main As New frmMain()
        Assert.True(main.StartBuilder("1,EN,5,operator1"))
        Assert.Equal(5L, frmMain.UserID)
        Assert.Equal("operator1", frmMain.UserName)
        Assert.Equal(ConnectionState.Open, frmMain.DBConnection.State)
        Assert.Equal(ConnectionState.Open, frmMain.uniqueConnectionParam.State)

        Dim bar As PaletteGroupBar = Member(Of PaletteGroupBar)(main, "PaletteGroupBar1")
        Dim names As New List(Of String)
        For i As Integer = 0 To bar.PaletteCount - 1
            names.Add(bar.GetPalette(i).Name)
        Next
        names.Sort()
        Assert.Equal({"Attachments", "Doors", "Inputs", "Lamps", "Miscellaneous", "Outputs"}, names.ToArray())

        ' The operator picks Door1_OPEN in the Doors palette and double-clicks it.
        For i As Integer = 0 To bar.PaletteCount - 1
            If bar.GetPalette(i).Name = "Doors" Then bar.SelectedItem = i
        Next
        Dim view As PaletteGroupView = CType(bar.GroupBarItems(bar.SelectedItem).Client, PaletteGroupView)
        Raise(view, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))
        Assert.Equal("Door1_OPEN", view.SelectedNode.Name)
        Raise(view, "OnDoubleClick", EventArgs.Empty)

        Dim form As SymbolForm = Member(Of SymbolForm)(main, "activeSymbolForm")
        Assert.NotNull(form)
        Assert.Same(main, form.MdiParent)
        Assert.Equal("Door1", form.FileName)
        Assert.Equal("Door1_OPEN", form.Diagram.Model.Nodes(0).Name)
        ' The door palette's animation groups fill the tree: one group, the default one.
        Dim tree As TreeViewAdv = Member(Of TreeViewAdv)(main, "trvaAnimations")
        Assert.Equal(1, tree.Nodes.Count)
        Dim group As TreeNodeAdv = CType(tree.Nodes(0), TreeNodeAdv)
        Assert.Equal("Door animation", group.Text)
        Assert.True(group.Optioned)
        Dim physical As TreeNodeAdv = CType(group.Nodes(0), TreeNodeAdv)
        Assert.Equal("Physical", physical.Text)
        Assert.Equal("Closed", CType(physical.Nodes(1), TreeNodeAdv).Text)
        Assert.DoesNotContain("Fatal Error", Reports())
        form.Close()
    End Sub

    ''' <summary>
    ''' The builder's reports the host received so far (other programs may report to the same
    ''' daemon), after a moment for the last report to arrive.
    ''' </summary>
    Private Function Reports() As String
        Threading.Thread.Sleep(500)
        SyncLock received
            Return String.Join(vbLf, received.ToString().Split(CChar(vbLf)).Where(Function(line) line.Contains("SymbolBuilder_")))
        End SyncLock
    End Function

    <Fact>
    Public Sub EmptyCommandLineIsReportedToTheHostAndRejected()
        Assert.False(New frmMain().StartBuilder(""))
        WaitFor(Function() Reports().Contains("No arguments accepted!"), 5)
        Assert.Contains("<cmd>AddError</cmd><param><query><ErrNum>0</ErrNum><ErrDescription>No arguments accepted!</ErrDescription>", Reports())
    End Sub
End Class
