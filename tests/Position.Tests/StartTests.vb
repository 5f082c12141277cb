Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

''' <summary>The designer's start on the sample site, through its main form.</summary>
<Collection("SampleSite")>
Public Class StartTests
    ''' <summary>
    ''' The fixture is shared by every test class in the SampleSite collection, so all of them work
    ''' on the same site files.
    ''' </summary>
    Private ReadOnly site As SampleSite

    Public Sub New(site As SampleSite)
        Me.site = site
        ' xUnit builds a new instance for each test, so this Reset runs before every test,
        ' including the builder tests in the other part of this class.
        site.Reset()
    End Sub

    <Fact>
    Public Sub StartShowsTheMapsOfTheUsersSitesAndOpensTheDefaultMap()
        ' The other tests change only the last two comma-separated parts of this command line, the
        ' user number and name, to get a read-only user or a user without a site.
        Using main As New frmMain("1,EN,5,operator1")
            main.Show()
            ' "Cellar" has no image file and "Other site" belongs to site 2.
            Assert.Equal(New Object() {"Ground floor", "Lobby", "NetworkDiagram"}, main.objMapDiagram.MapsList.ToArray())
            ' One palette is loaded into the group bar for each entry of the default list.
            Assert.Equal(DDSPalette.arrDefaultDisplayedPalettes.Length, main.Controls.OfType(Of PaletteGroupBar)().Single().PaletteCount)

            Dim map As SymbolForm = Assert.IsType(Of SymbolForm)(Assert.Single(main.MdiChildren))
            Assert.Equal("Ground floor", map.Text)
            Assert.NotNull(map.Diagram.Model.BackgroundStyle.Texture)
            ' The map's model is held at least as large as the map's image.
            Assert.Equal(New SizeF(site.MapImageSize.Width, site.MapImageSize.Height), map.Diagram.Model.MinimumSize)
            Dim nodes As Node() = map.Diagram.Model.Nodes.Cast(Of Node)().ToArray()
            Assert.Equal({"Door3", "Door9"}, nodes.Select(Function(n) n.Name).ToArray())
            ' Door9's position is not in the database any more, so its tag is cleared.
            Assert.Equal(100L, CLng(nodes(0).Tag))
            Assert.Null(nodes(1).Tag)
            Assert.True(nodes(0).EditStyle.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub MapOfAReadOnlySiteCannotBeEdited()
        Using main As New frmMain("1,EN,8,guard")
            main.Show()
            Dim map As SymbolForm = Assert.IsType(Of SymbolForm)(Assert.Single(main.MdiChildren))
            ' For the guard user, every node comes up with editing switched off.
            Assert.All(map.Diagram.Model.Nodes.Cast(Of Node)(), Sub(n) Assert.False(n.EditStyle.Enabled))
        End Using
    End Sub

    <Fact>
    Public Sub EmptyCommandLineIsRejected()
        ' No frmMain is made in this test, so its shared objComOper gets a new DDSComOper before
        ' the parser runs.
        frmMain.objComOper = New DDSComOper()
        Dim authorization As DDSCommandLineAndAuthorization.UserAuthorizationTypes
        Dim language As String = Nothing, userID As Long, userName As String = Nothing
        Assert.False(New DDSCommandLineAndAuthorization().ParseCommandLine("", authorization, language, userID, userName))
        ' Even when the line is rejected, the parser hands back read-only authorization.
        Assert.Equal(DDSCommandLineAndAuthorization.UserAuthorizationTypes.ReadOnlyAuthorization, authorization)
    End Sub

    <Fact>
    Public Sub UserWithoutSiteGetsNoMap()
        Using main As New frmMain("1,EN,6,visitor")
            main.Show()
            ' A user with no site gets no map list, where other users get an empty one, and no map
            ' form opens.
            Assert.Null(main.objMapDiagram.MapsList)
            Assert.Empty(main.MdiChildren)
        End Using
    End Sub
End Class
