''' <summary>
''' Drives the installer's secondary windows through RunningProgram. The About test clicks the link,
''' waits for the About window, expects its text box to be non-empty and the installer hidden, then
''' checks that both the back button and a direct Close make the installer visible again. The second
''' check is polled with Eventually because Act hands the close over without waiting. The donate
''' test puts the stubs folder first on PATH and names a log file in XDG_OPEN_LOG, then waits for
''' that file to hold exactly the donation address after the link is clicked.
''' </summary>
Public Class WindowTests
    <Fact>
    Public Sub AboutShowsItsTextAndBackBringsTheInstallerBack()
        Using program As New RunningProgram()
            program.ClickLink(program.Installer, "AboutLnk")
            Dim about = program.WaitForWindow("About")
            Dim text = CType(RunningProgram.Part(about, "abouttb"), RichTextBox)
            Assert.NotEmpty(program.Read(about, Function() text.Text))
            Assert.False(program.Read(program.Installer, Function() program.Installer.Visible))

            Dim back = CType(RunningProgram.Part(about, "backbtn"), Button)
            program.Act(about, AddressOf back.PerformClick)
            program.WaitForWindow("CrystalHD Linux for AppleTV Installer")
            Assert.True(program.Read(program.Installer, Function() program.Installer.Visible))
            Assert.False(program.Read(about, Function() about.Visible))

            ' Closing About with its title bar button also brings the installer back.
            program.ClickLink(program.Installer, "AboutLnk")
            program.Act(program.WaitForWindow("About"), AddressOf about.Close)
            Assert.True(RunningProgram.Eventually(Function() program.Read(program.Installer, Function() program.Installer.Visible)))
        End Using
    End Sub

    <Fact>
    Public Sub DonateOpensTheDonationAddressInTheBrowser()
        Dim log = Path.GetTempFileName()
        Environment.SetEnvironmentVariable("XDG_OPEN_LOG", log)
        Environment.SetEnvironmentVariable("PATH", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "stubs") & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        Using program As New RunningProgram()
            program.ClickLink(program.Installer, "DonateLnk")
            RunningProgram.Eventually(Function() File.ReadAllText(log) <> "")
            Assert.Equal("http://www.atvlinux.example/donate.php?code=cb-windows&iname=Crystalbuntu%20Development%20Donation", File.ReadAllText(log).Trim())
        End Using
        File.Delete(log)
    End Sub
End Class
