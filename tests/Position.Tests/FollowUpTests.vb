Imports Syncfusion.Windows.Forms.Diagram

''' <summary>Faults found after the designer's jobs were done, each through the main window as the user meets it.</summary>
<Collection("SampleSite")>
Public Class FollowUpTests
    Inherits MapWindowTests

    Public Sub New(site As SampleSite)
        MyBase.New(site)
    End Sub

    ''' <summary>On a single site (no server names) a positioned symbol's properties open without an error report to the host.</summary>
    <Fact>
    Public Sub PositionedSymbolPropertiesOpenWithoutAnErrorOnASingleSite()
        Dim received As New Text.StringBuilder
        Dim host As Process = Process.Start(New ProcessStartInfo(Path.Combine(StubBin, "host-standin"), "-g op1") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True})
        Collect(host, received)
        Assert.True(WaitFor(Function() received.ToString().Contains("joined op1"), 5))

        SelectNode(diagram, diagram.Model.Nodes.Cast(Of Node)().Single(Function(n) n.Name = "Door3"))
        WhenShown(Function(f) TypeOf f Is TabSheetsWithComboDropDown.frmSymbolProperty, Sub(dialog) Find(Of Button)(dialog, "btnCancel").PerformClick())
        map.OpenSymbolProperty()
        Threading.Thread.Sleep(500)
        host.Kill()
        host.WaitForExit()
        SyncLock received
            Assert.DoesNotContain("GetSiteNameBySOC", received.ToString())
        End SyncLock
    End Sub
End Class
