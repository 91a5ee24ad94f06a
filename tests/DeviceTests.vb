''' <summary>
''' Checks the installer's drive list against the devices folder that RunningProgram creates, where
''' each empty file named in its constructor stands for one drive. Listed reads each DevicesList row
''' on the form's thread as its text plus its first subitem, so a row reads like "1 stickA". The
''' refresh test adds a file after start; ids follow the ordinal order of the file names, so the new
''' stickB takes 2 and pushes stickC to 3.
''' </summary>
Public Class DeviceTests
    Private Shared Function Listed(ByVal program As RunningProgram) As String()
        Dim list = CType(RunningProgram.Part(program.Installer, "DevicesList"), ListView)
        Return program.Read(program.Installer, Function() list.Items.Cast(Of ListViewItem)().Select(Function(item) item.Text & " " & item.SubItems(1).Text).ToArray())
    End Function

    <Fact>
    Public Sub StartListsTheDrivesOfTheDevicesFolder()
        Using program As New RunningProgram("stickA", "stickB")
            Assert.Equal(New String() {"1 stickA", "2 stickB"}, Listed(program))
            Dim info = CType(RunningProgram.Part(program.Installer, "InfoLbl"), Label)
            Assert.NotEmpty(program.Read(program.Installer, Function() info.Text))
        End Using
    End Sub

    <Fact>
    Public Sub RefreshShowsADriveAddedSinceTheStart()
        Using program As New RunningProgram("stickA", "stickC")
            File.WriteAllBytes(Path.Combine(program.Devices, "stickB"), New Byte() {})
            Dim refresh = CType(RunningProgram.Part(program.Installer, "refreshdevbtn"), Button)
            program.Read(program.Installer, Function()
                                                refresh.PerformClick()
                                                Return True
                                            End Function)
            Assert.Equal(New String() {"1 stickA", "2 stickB", "3 stickC"}, Listed(program))
        End Using
    End Sub
End Class
