Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Tools

''' <summary>The designer on the shipped sample site (stubs/SampleSite/setup.sh laid in a temporary
''' DbsFolder, its Param.mdb in the program folder): its captions and its numbering, as a user meets them.</summary>
<Collection("SampleSite")>
Public Class SampleSiteTests
    Implements IDisposable
    Private ReadOnly site As SampleSite
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "PositionSampleSite")
    Private ReadOnly main As Samples.DiagramTool.frmMain
    Private ReadOnly map As Samples.DiagramTool.SymbolForm
    Private ReadOnly diagram As Controls.Diagram

    Public Sub New(site As SampleSite)
        Me.site = site
        Using setup = Process.Start(New ProcessStartInfo("bash", """" & Path.Combine(StubBin, "..", "SampleSite", "setup.sh") & """ """ & folder & """") With {.UseShellExecute = False})
            setup.WaitForExit()
        End Using
        File.WriteAllText(Path.Combine(site.AppFolder, "Site.ini"), "DbsFolder=" & folder & vbCrLf & "DBType=1" & vbCrLf & "Language=EN" & vbCrLf & "MultiSite=0" & vbCrLf)
        File.Copy(Path.Combine(folder, "Param.mdb"), Path.Combine(site.AppFolder, "Param.mdb"), True)
        main = New Samples.DiagramTool.frmMain("1,EN,5,operator1")
        main.Show()
        map = CType(main.MdiChildren.Single(), Samples.DiagramTool.SymbolForm)
        diagram = map.Diagram
    End Sub

    ''' <summary>The popup's Line colour colours the line, not the fill (the two items' captions tell them apart).</summary>
    <Fact>
    Public Sub PopupLineColourSetsTheLine()
        Dim pump = CType(DropSymbol(main, "Miscellaneous", "Pump", diagram, New PointF(700, 500)), FilledShape)
        SelectNode(diagram, pump)
        Dim at = Point.Round(diagram.ModelToClient(pump.PinPoint))
        map.GetType().GetMethod("PopupMenu1_BeforePopup", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(map, {map.PopupMenu1, New Syncfusion.Windows.Forms.CancelMouseEventArgs(New MouseEventArgs(MouseButtons.Right, 1, at.X, at.Y, 0))})
        Dim fill = pump.FillStyle.Color
        map.biLineColor.PerformClick()
        map.ColorPickerUIAdv1.SelectedItem = New ColorItem(Color.Blue)
        map.GetType().GetMethod("ColorPickerUIAdv1_Picked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(map, {map.ColorPickerUIAdv1, New ColorPickerUIAdv.ColorPickedEventArgs(Color.Blue)})
        Assert.Equal(Color.Blue.ToArgb(), pump.LineStyle.LineColor.ToArgb())
        Assert.Equal(fill, pump.FillStyle.Color)
    End Sub

    ''' <summary>A door dropped from the palette (its Tag the palette symbol's, 1) is unallocated, not the door placed first.</summary>
    <Fact>
    Public Sub DroppedDoorIsUnallocated()
        Dim door = DropSymbol(main, "Doors", "Door_CLOSE", diagram, New PointF(700, 500))
        diagram.Controller.SelectionList.Clear()
        Mouse(diagram, "Move", door.PinPoint)
        Assert.Equal("Unallocated", map.ToolTip1.GetToolTip(diagram))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        main.Dispose()
        site.WriteSettings()
        Directory.Delete(folder, True)
    End Sub
End Class
