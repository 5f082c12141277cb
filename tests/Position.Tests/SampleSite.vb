Imports System.Drawing.Imaging
Imports Syncfusion.Windows.Forms.Diagram

''' <summary>
''' A small site for the designer, made once for all tests: Site.nam, Site.ini and Param.mdb in
''' the program folder, and in a temporary DbsFolder the site database (schema + rows below), two
''' map images, the default palettes and the diagram of map 42. The messaging daemon runs beside it.
''' Sites 1 and 2; user 5 works on site 1 (read-write), user 8 only looks at it (read-only), user 6 has no site.
''' Maps: 42 "Ground floor" (site 1, default), 3 "Lobby" (site 0 = every site), 7 "Cellar" (site 1,
''' image missing), 9 "Other site" (site 2), 2 "NetworkDiagram" (site 1).
''' On map 42: "Door3" placed (position 100 of symbol 3) and "Door9" whose position 555 is gone.
''' </summary>
Public Class SampleSite
    Implements IDisposable

    Public ReadOnly AppFolder As String = New DotNetTools.File().GetAppPath()
    Public ReadOnly DbsFolder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "PositionTests")).FullName
    Public ReadOnly MapImageSize As New Size(640, 480)
    Private ReadOnly files As New SiteFiles
    Private daemon As Process

    Private Const ROWS As String = "
INSERT INTO SOC VALUES (1, 'Site1', 0), (2, 'Site2', 0);
INSERT INTO ""USER"" VALUES (5, 1), (6, 1), (8, 1);
INSERT INTO AUTLVL VALUES (1, 'Operators', 1);
INSERT INTO USERSOC VALUES (5, 1, 1), (8, 1, 2);
INSERT INTO Map (ID, Name, File, SOC, ""Default"") VALUES (42, 'Ground floor', 'ground.bmp', 1, 1),
  (3, 'Lobby', 'lobby.bmp', 0, 0), (7, 'Cellar', 'cellar.bmp', 1, 0), (9, 'Other site', 'ground.bmp', 2, 0),
  (2, 'NetworkDiagram', 'lobby.bmp', 1, 0);
INSERT INTO SYMBOL_PROPERTY (Symbol_Tag_ID, Name, Open_Close_Type, Palette_Name, SOC, Symbol_Type_ID) VALUES (3, 'Door', 'C', 'Doors', 1, 3),
  (1, 'Gate', 'C', 'Doors', 1, 3), (2, 'Gate', 'O', 'Doors', 1, 3), (251, 'GreenController', 'N', 'Controllers', 1, 6);
INSERT INTO Reader (ID, Name, SOC) VALUES (17, 'Main entrance', 1), (18, 'Back door', 1), (19, 'Other site door', 2);
INSERT INTO Camera (ID, Name, SOC) VALUES (4, 'Cam1', 1);
INSERT INTO Controller (ID, Name, SOC, ID_NET, Address) VALUES (1, 'C1', 1, 1, 1), (2, 'C2', 1, 1, 2);
INSERT INTO Network (ID, Name, SOC) VALUES (1, 'Net1', 1);
INSERT INTO SYMBOL_POSITION_PROPERTY (Symbol_Position_Tag_ID, Symbol_Tag_ID, Component_ID, Is_Display_Always, Execute_Type, Map_ID, SOC, Symbol_Positioned_Name, Diagram_Update_Date_Time)
  VALUES (100, 3, 17, 1, 'NOTHING_CHECKED', 42, 1, 'Door3', '2024-12-15 10:30:00');
"
    ''' <summary>The two colour items' captions, the picker's caption for a fill colour (which differs from its item's) and three dash styles.</summary>
    Private Const PARAM_ROWS As String = "
INSERT INTO Multilang VALUES ('biFillColor', 'EN', 'frmPosition', 'Fill Color'), ('FILL_COLOR', 'EN', 'frmPosition', 'Fill colour'),
  ('biLineColor', 'EN', 'frmPosition', 'Line Color'), ('LINE_COLOR', 'EN', 'frmPosition', 'Line Color'),
  ('SOLID_DASH_STYLE', 'EN', 'frmPosition', 'Solid'), ('DASH_DASH_STYLE', 'EN', 'frmPosition', 'Dash'), ('DOT_DASH_STYLE', 'EN', 'frmPosition', 'Dot');
"

    Public Sub New()
        daemon = StartDaemon()
        WriteSettings()
        Reset()
    End Sub

    ''' <summary>Site.nam, Site.ini (DbsFolder) and Param.mdb in the program folder, as first made.</summary>
    Public Sub WriteSettings()
        files.Write("Site.nam", "")
        files.Write("Site.ini", "DbsFolder=" & DbsFolder & vbCrLf & "DBType=1" & vbCrLf & "Language=EN" & vbCrLf & "MultiSite=0" & vbCrLf)
        files.CreateDatabase(Path.Combine(AppFolder, "Param.mdb"), "Param.sql", PARAM_ROWS)
    End Sub

    ''' <summary>The site database, map images, palettes and map 42's diagram as first made (for a test that changes them).</summary>
    Public Sub Reset()
        If Samples.DiagramTool.frmMain.DBConnection IsNot Nothing Then Samples.DiagramTool.frmMain.DBConnection.Close()
        files.CreateDatabase(Path.Combine(DbsFolder, "Site.mdb"), "Site.sql", ROWS)

        Dim maps As String = Directory.CreateDirectory(Path.Combine(DbsFolder, "Media", "Maps")).FullName
        For Each image As String In {"ground.bmp", "lobby.bmp"}
            Using bmp As New Bitmap(MapImageSize.Width, MapImageSize.Height)
                bmp.Save(Path.Combine(maps, image), ImageFormat.Bmp)
            End Using
        Next

        For Each name As String In DDSPalette.arrDefaultDisplayedPalettes
            Dim palette As New SymbolPalette With {.Name = name}
            For Each symbol As String In PaletteSymbols(name)
                palette.AppendChild(New RectangleShape With {.Name = symbol, .Size = New SizeF(40, 30)})
            Next
            Assert.True(New DDSPalette(palette).WriteSelectedPaletteToDisk())
        Next

        Using diagram As New Syncfusion.Windows.Forms.Diagram.Controls.Diagram
            diagram.Model = New Model
            diagram.Model.AppendChild(New RectangleShape With {.Name = "Door3", .Tag = 100L, .Size = New SizeF(40, 30), .PinPoint = New PointF(100, 100)})
            diagram.Model.AppendChild(New RectangleShape With {.Name = "Door9", .Tag = 555L, .Size = New SizeF(40, 30), .PinPoint = New PointF(200, 100)})
            diagram.SaveBinary(Path.Combine(maps, "42.edd"))
        End Using
    End Sub

    ''' <summary>Gate (two rows: open and close), GreenController (tag 251), Pump and Valve (free, no row).</summary>
    Private Shared Function PaletteSymbols(palette As String) As String()
        Select Case palette
            Case "Doors" : Return {"Gate_CLOSE", "Gate_OPEN"}
            Case "Controllers" : Return {"GreenController"}
            Case "Miscellaneous" : Return {"Pump", "Valve"}
        End Select
        Return {palette & "1"}
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        files.DeleteAll()
        Directory.Delete(DbsFolder, True)
        If daemon IsNot Nothing AndAlso Not daemon.HasExited Then daemon.Kill()
    End Sub
End Class

<CollectionDefinition("SampleSite")>
Public Class SampleSiteCollection
    Implements ICollectionFixture(Of SampleSite)
End Class

''' <summary>The main window of user 5 on the sample site as first made, with its default map 42 open.</summary>
Public MustInherit Class MapWindowTests
    Implements IDisposable
    Protected ReadOnly site As SampleSite
    Protected ReadOnly main As Samples.DiagramTool.frmMain
    Protected ReadOnly map As Samples.DiagramTool.SymbolForm
    Protected ReadOnly diagram As Controls.Diagram

    Protected Sub New(site As SampleSite)
        Me.site = site
        site.Reset()
        main = New Samples.DiagramTool.frmMain("1,EN,5,operator1")
        main.Show()
        map = CType(main.MdiChildren.Single(), Samples.DiagramTool.SymbolForm)
        diagram = map.Diagram
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        main.Dispose()
    End Sub
End Class
