
''' <summary>The start of the alarm monitor on the sample site, and the mistakes its start checks.</summary>
<Collection("Display")>
Public Class StartTests

    <Fact>
    Public Sub StartLoadsTheSampleSiteAndShowsItsDefaultMap()
        Using run As New SampleSiteRun("1111111111111,EN,5,operator1")
            ' The host is asked for its data only once the user's sites and the default map are loaded.
            Assert.True(WaitFor(Function() run.Host.Contains("<cmd>Get_ActualMode_XML</cmd>"), 90), run.Host)
            Assert.Contains("myID=""aa_" & Environment.MachineName & """", run.Host)
            Assert.False(run.Program.HasExited)
            Threading.Thread.Sleep(5000)
            ' The map picture (beige), the closed input "Window office" (sea green) and the alarmed
            ' "PIR hall" with the host's alarms in the table (red).
            Assert.True(SampleSiteRun.PixelsOf(Color.Beige) > 10000)
            Assert.True(SampleSiteRun.PixelsOf(Color.MediumSeaGreen) > 20)
            Assert.True(SampleSiteRun.PixelsOf(Color.Red) > 100)
        End Using
    End Sub

    <Theory>
    <InlineData("")>
    <InlineData("1111111111111,EN,five,operator1")>
    Public Sub CommandLineTheCodeRefusesEndsTheProgram(commandLine As String)
        Using run As New SampleSiteRun(commandLine)
            Assert.True(run.Program.WaitForExit(60000))
            Assert.DoesNotContain("Get_aaXML", run.Host)
        End Using
    End Sub

    <Fact>
    Public Sub UserWithoutSitesGetsNoFurtherThanTheCheck()
        ' User 9 has no USERSOC row: the start stops at "GetUserSocsAndModes() methods failure!".
        Using run As New SampleSiteRun("1111111111111,EN,9,nobody")
            Assert.False(WaitFor(Function() run.Host.Contains("Get_aaXML"), 30))
            Assert.False(run.Program.HasExited)
            Assert.Equal(0, SampleSiteRun.PixelsOf(Color.Beige))
        End Using
    End Sub
End Class
