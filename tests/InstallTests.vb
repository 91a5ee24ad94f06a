Imports System.Net
Imports System.Net.Sockets
Imports SharpCompress.Compressors
Imports SharpCompress.Compressors.Deflate

' The image server stand-in on a folder of images, reached through http_proxy as the program reaches it.
Public Class ImageServerFixture
    Implements IDisposable
    ''' <summary>
    ''' A fresh random folder per fixture; all tests of the class share it, which is why several
    ''' tests delete or overwrite an image before relying on it.
    ''' </summary>
    Public ReadOnly Images As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly Server As Process

    Public Sub New()
        Directory.CreateDirectory(Images)
        ' Port 0 lets the system pick a free port; the probe is stopped at once so the server
        ' process can bind that same number.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        ' The server is run under mono with the folder and the port as its two arguments; the
        ' quotes keep paths with spaces as single arguments.
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ImageServer.exe") & """ """ & Images & """ " & port)
        start.UseShellExecute = False
        Server = Process.Start(start)
        ' Tries up to 100 times, 100 ms apart (about 10 s), until a connection succeeds; if none
        ' does, the loop simply ends and the later downloads fail instead.
        For attempt = 1 To 100
            Try
                Using client As New TcpClient("127.0.0.1", port)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        ' Set for the whole test process, so the installer, started later in this same process,
        ' sends its downloads through the server.
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & port)
    End Sub

    ' Puts the image, gzip-compressed under the name it stores, where the program downloads it from.
    Public Sub Publish(ByVal address As String, ByVal storedName As String, ByVal image As Byte())
        ' The address is relative, such as atv-images/installer/installer.img.gz, so the file
        ' lands at the path the server maps that request onto.
        Dim file = Path.Combine(Images, address)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Using archive = IO.File.Create(file), gzip As New GZipStream(archive, CompressionMode.Compress)
            ' The name goes into the gzip header, which the archive extraction uses as the
            ' extracted file's name.
            gzip.FileName = storedName
            gzip.Write(image, 0, image.Length)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill is needed because the server's accept loop never ends by itself.
        Server.Kill()
        Directory.Delete(Images, True)
    End Sub
End Class

Public Class InstallTests
    Implements IClassFixture(Of ImageServerFixture)
    Private Const UsbImage As String = "atv-images/ubuntu/hardy/usb/USB.img.gz"
    Private Const InstallerImage As String = "atv-images/installer/installer.img.gz"
    Private ReadOnly Server As ImageServerFixture

    Public Sub New(ByVal server As ImageServerFixture)
        Me.Server = server
    End Sub

    ''' <summary>
    ''' On the form's thread, each radio button named is checked and a list named gets only its
    ''' first row checked; with a single device that row is the drive.
    ''' </summary>
    Private Shared Sub Choose(ByVal program As RunningProgram, ParamArray names As String())
        program.Read(program.Installer, Function()
                                            For Each name In names
                                                Dim part = RunningProgram.Part(program.Installer, name)
                                                If TypeOf part Is RadioButton Then CType(part, RadioButton).Checked = True
                                                If TypeOf part Is ListView Then CType(part, ListView).Items(0).Checked = True
                                            Next
                                            Return True
                                        End Function)
    End Sub

    Private Shared Sub ClickGo(ByVal program As RunningProgram)
        Dim go = CType(RunningProgram.Part(program.Installer, "GoBtn"), Button)
        ' Act rather than Read, because the click ends in a modal message box and a waiting Invoke
        ' would block until it closed.
        program.Act(program.Installer, AddressOf go.PerformClick)
    End Sub

    Private Shared Function GoEnabled(ByVal program As RunningProgram) As Boolean
        Dim go = CType(RunningProgram.Part(program.Installer, "GoBtn"), Button)
        Return program.Read(program.Installer, Function() go.Enabled)
    End Function

    Private Shared Function Status(ByVal program As RunningProgram) As String
        Dim label = CType(RunningProgram.Part(program.Installer, "StatusLbl"), ToolStripStatusLabel)
        Return program.Read(program.Installer, Function() label.Text)
    End Function

    <Fact>
    Public Sub UsbInstallWritesTheUsbImageOntoTheDrive()
        ' 5000 copies of a 14-character text with 4999 separators give a 74,999-byte image.
        Dim image = Text.Encoding.ASCII.GetBytes(String.Join("|", Enumerable.Repeat("usb boot image", 5000)))
        Server.Publish(UsbImage, "USB.img", image)
        Using program As New RunningProgram("stick")
            Choose(program, "UbuntuBtn", "UsbBtn", "DevicesList")
            ClickGo(program)
            Assert.StartsWith("Congratulations!", program.CloseMessage("Success"))
            ' The device file started empty, so after the restore its whole content must equal the
            ' uncompressed image.
            Assert.Equal(image, File.ReadAllBytes(Path.Combine(program.Devices, "stick")))
            Assert.Equal("Ready", Status(program))
            Assert.True(GoEnabled(program))
        End Using
    End Sub

    Private Function InstallOntoTheHardDrive(ByVal distribution As String) As Byte()
        Dim image = Text.Encoding.ASCII.GetBytes("installer boot sector")
        Server.Publish(InstallerImage, "installer.img", image)
        Using program As New RunningProgram("disk")
            Choose(program, distribution, "IDEBtn", "DevicesList")
            ClickGo(program)
            Assert.StartsWith("Congratulations!", program.CloseMessage("Success"))
            Using disk = File.OpenRead(Path.Combine(program.Devices, "disk"))
                ' Only the first image.Length bytes are compared, since the disk file also holds
                ' data further on.
                Dim start(image.Length - 1) As Byte
                disk.Read(start, 0, start.Length)
                Assert.Equal(image, start)
                ' At most 16 bytes are read there, and Take keeps only as many as Read returned,
                ' so a short file yields a short or empty array and the comparison fails rather
                ' than throwing.
                disk.Seek(&H27205000, SeekOrigin.Begin)
                Dim landing(15) As Byte
                Return landing.Take(disk.Read(landing, 0, landing.Length)).ToArray()
            End Using
        End Using
    End Function

    <Fact>
    Public Sub HardDriveInstallMarksTheInstallerImageWithUbuntu()
        ' The returned bytes must be exactly "ubuntu", so the disk file has to end right after the
        ' marker.
        Assert.Equal("ubuntu", Text.Encoding.UTF8.GetString(InstallOntoTheHardDrive("UbuntuBtn")))
    End Sub

    <Fact>
    Public Sub NativeAppleOsInstallsOntoTheHardDriveMarkedWithOsx()
        Assert.Equal("osx", Text.Encoding.UTF8.GetString(InstallOntoTheHardDrive("OSBtn")))
    End Sub

    ' Goes with the drive checked and expects the error that ends a failed download or image step.
    Private Shared Sub GoEndsInTheError(ByVal program As RunningProgram, ByVal installMethod As String)
        ' Only the install method and the drive are set; the distribution stays as the form starts
        ' it.
        Choose(program, installMethod, "DevicesList")
        ClickGo(program)
        Assert.Equal("An error occured. Try again.", program.CloseMessage("Error"))
        ' After the error the form must be idle again, with status "Ready" and Go enabled, so the
        ' user can retry.
        Assert.Equal("Ready", Status(program))
        Assert.True(GoEnabled(program))
    End Sub

    <Fact>
    Public Sub GoWithNoDeviceCheckedAsksForOneEvenAfterAnEarlierGo()
        ' Deleting the shared USB image makes the first Go fail at the download whatever an
        ' earlier test published; File.Delete does nothing if the file is already gone.
        File.Delete(Path.Combine(Server.Images, UsbImage))
        Using program As New RunningProgram("stick")
            GoEndsInTheError(program, "UsbBtn")
            Dim list = CType(RunningProgram.Part(program.Installer, "DevicesList"), ListView)
            program.Read(program.Installer, Function()
                                                ' Unchecks the only drive, so the second Go has no
                                                ' device to use.
                                                list.Items(0).Checked = False
                                                Return True
                                            End Function)
            ClickGo(program)
            Assert.Equal("Please select a device to image!", program.CloseMessage("Error - no device selected"))
            ' Polled, since the button may be enabled only after the message box's modal loop has
            ' ended.
            Assert.True(RunningProgram.Eventually(Function() GoEnabled(program)))
        End Using
    End Sub

    <Fact>
    Public Sub AnImageTheServerLacksEndsInTheErrorMessage()
        File.Delete(Path.Combine(Server.Images, UsbImage))
        Using program As New RunningProgram("stick")
            GoEndsInTheError(program, "UsbBtn")
        End Using
    End Sub

    <Fact>
    Public Sub ADriveUnpluggedBeforeTheRestoreEndsInTheErrorMessage()
        ' The image is published, so the failure has to come from the restore rather than from the
        ' download.
        Server.Publish(UsbImage, "USB.img", Text.Encoding.ASCII.GetBytes("usb boot image"))
        Using program As New RunningProgram("stick")
            ' Removed after the program has listed it, so the drive still shows and gets checked
            ' but the restore cannot open it.
            File.Delete(Path.Combine(program.Devices, "stick"))
            GoEndsInTheError(program, "UsbBtn")
        End Using
    End Sub

    <Fact>
    Public Sub AnInstallerArchiveThatCannotBeExtractedEndsInTheErrorMessage()
        ' Written directly rather than through Publish, so the file is plain text that gzip
        ' extraction rejects; the folder must exist first because WriteAllText does not create it.
        Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(Server.Images, InstallerImage)))
        File.WriteAllText(Path.Combine(Server.Images, InstallerImage), "not a gzip archive")
        Using program As New RunningProgram("disk")
            GoEndsInTheError(program, "IDEBtn")
        End Using
    End Sub
End Class
