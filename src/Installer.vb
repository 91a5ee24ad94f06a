Imports System.IO
Imports SevenZip
Imports System.Text
Imports System.Security.Cryptography
Public Class Installer
    ''' <summary>
    ''' Holds the number parsed from the checked device row's text. VerifyDevice sets it, and the
    ''' restore thread and the progress timer read it. Zero means no device is chosen.
    ''' </summary>
    Dim DeviceID As Integer
    ''' <summary>
    ''' Local file handed to the restore call: "image.img.gz" on the usb path and "installer.img" on
    ''' the ide path. RestoreImage picks the restore type from this name.
    ''' </summary>
    Dim RestoreFile As String
    ''' <summary>
    ''' Either "ubuntu" or "osx". Its UTF-8 bytes are later written into the extracted installer
    ''' image.
    ''' </summary>
    Dim DistroChoice As String
    Dim ImageURL As String
    ''' <summary>
    ''' Either "usb" or "ide". It selects the download address and the stage that follows the
    ''' download.
    ''' </summary>
    Dim InstallType As String
    ''' <summary>
    ''' Shared failure flag between the stages. Background steps set it on exceptions, each
    ''' completion handler checks it before going on, and ErrorReset clears it.
    ''' </summary>
    Dim ErrorOccured As Boolean
    Private Sub Installer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call DeviceMgmt()
    End Sub
    Private Sub refreshdevbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles refreshdevbtn.Click
        ' DeviceMgmt only appends rows, so without this clear a refresh would list each device
        ' twice.
        DevicesList.Items.Clear()
        DeviceMgmt()
    End Sub
    ''' <summary>
    ''' Refreshes usbit32's device and volume lists, then walks the devices with GetFirstDevice and
    ''' GetNextDevice. It adds one row per device, with the device id as the row text and the
    ''' friendly name as the first subitem.
    ''' </summary>
    Sub DeviceMgmt()
        usbit32.FindDevices()
        usbit32.FindVolumes()
        'Declare variables
        Dim ulDeviceID As UInteger, ulSize As ULong
        Dim FileSystem, Name, Folder, SerNum As StringBuilder
        ' Each StringBuilder is created with this capacity, and the same number is passed to each
        ' call as its buffer length, so the two must agree.
        Dim BufSize As Integer = 100

        'Get Disk Device information
        ulDeviceID = usbit32.GetFirstDevice(1)

        Name = New StringBuilder(BufSize)
        FileSystem = New StringBuilder(BufSize)
        Folder = New StringBuilder(BufSize)
        SerNum = New StringBuilder(BufSize)

        ' A zero id ends the loop. Any nonzero id converts to True and keeps it going.
        Do While ulDeviceID
            usbit32.GetFriendlyName(ulDeviceID, Name, BufSize)
            usbit32.GetVolumeFS(ulDeviceID, FileSystem, BufSize)
            usbit32.GetVolumePath(ulDeviceID, Folder, BufSize)
            ' Dividing twice by 1024 turns bytes into MiB, for example 4294967296 bytes becomes
            ' 4096.
            ulSize = usbit32.GetDeviceSize(ulDeviceID) / 1024 / 1024
            usbit32.GetSerialNumber(ulDeviceID, SerNum, BufSize)
            Dim drive = New ListViewItem
            ' This text is what VerifyDevice later converts back into DeviceID.
            drive.Text = ulDeviceID.ToString
            drive.SubItems.Add(Name.ToString)
            DevicesList.Items.Add(drive)
            ulDeviceID = usbit32.GetNextDevice(1)
        Loop
    End Sub
    Private Sub GoBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBtn.Click
        ' Disabled so a second click cannot start a parallel run. VerifyDevice's failure path,
        ' ErrorReset and the success message re-enable it.
        GoBtn.Enabled = False
        If UsbBtn.Checked = True Then
            InstallType = "usb"
        ElseIf IDEBtn.Checked = True Then
            InstallType = "ide"
        End If
        Dim InstallDistro As String
        If UbuntuBtn.Checked = True Then
            InstallDistro = "ubuntu/hardy"
            DistroChoice = "ubuntu"
        ElseIf OSBtn.Checked = True Then
            ' Choosing osx forces the ide path, whatever install-type button is checked.
            InstallType = "ide"
            DistroChoice = "osx"
        End If
        ' VerifyDevice has already shown its message and re-enabled the button, so this only stops
        ' the run.
        If VerifyDevice() = False Then Return
        ' The usb path fetches a per-distro image. The ide path always fetches the same installer
        ' image, and the distro is written into it later.
        Select Case InstallType
            Case "usb"
                ImageURL = "http://download.atvlinux.example/atv-images/" & InstallDistro & "/usb/USB.img.gz"
            Case "ide"
                ImageURL = "http://download.atvlinux.example/atv-images/installer/installer.img.gz"
        End Select
        ProgBar.Style = ProgressBarStyle.Marquee
        StatusLbl.Text = "Downloading image"
        ' Starts the chain: download, then either restore directly (usb) or extract and patch on
        ' IDEBgWrkr and then restore (ide).
        ImgDlWrkr.RunWorkerAsync()
    End Sub
    ''' <summary>
    ''' Returns the form to its idle state and clears the flag so the next attempt starts clean. It
    ''' touches controls and shows a dialog, so it must run on the UI thread.
    ''' </summary>
    Sub ErrorReset()
        ProgBar.Value = 0
        StatusLbl.Text = "Ready"
        GoBtn.Enabled = True
        ErrorOccured = False
        MessageBox.Show("An error occured. Try again.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
    Public Function VerifyDevice() As Boolean
        DeviceID = 0
        ' Each checked row overwrites DeviceID, so if several are checked the last one wins.
        For I = 0 To (DevicesList.Items.Count - 1)
            If DevicesList.Items.Item(I).Checked = True Then
                DeviceID = DevicesList.Items.Item(I).Text
            End If
        Next
        If DeviceID = 0 Then
            MessageBox.Show("Please select a device to image!", "Error - no device selected", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoBtn.Enabled = True
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Starts the progress timer before the restore thread so the bar polls usbit32.GetProgress
    ''' while restoring. The restore runs on a plain thread, so it reports back through Me.Invoke.
    ''' </summary>
    Sub RestorePrep()
        restoreprogtmr.Start()
        StatusLbl.Text = "Restoring image"
        'prepare environment
        If ErrorOccured = True Then
            ErrorReset()
        ElseIf ErrorOccured = False Then
            Try
                Dim RestoreThr As New System.Threading.Thread(AddressOf RestoreImage)
                RestoreThr.Start()
            Catch
                ErrorReset()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Restore type 1 is used for the compressed download and 0 for the extracted installer. Any
    ''' other name leaves the default of 0.
    ''' </summary>
    Sub RestoreImage()
        Dim RestoreType As Integer
        'parse the restore
        Select Case RestoreFile
            Case "image.img.gz"
                'restore it as image
                RestoreType = 1
            Case "installer.img"
                RestoreType = 0
        End Select
        Dim written As UInteger
        ' On a False result, ErrorReset is marshalled to the UI thread, because this method runs
        ' on the worker thread.
        If usbit32.RestoreVolume(DeviceID, RestoreFile, RestoreType, True, True, True, written) = False Then
            Me.Invoke(New MethodInvoker(AddressOf ErrorReset))
            Return
        End If
        ' Control updates from this thread must go through Invoke.
        Me.Invoke(Sub()
                      GoBtn.Enabled = True
                      ProgBar.Value = 0
                      StatusLbl.Text = "Ready"
                      MessageBox.Show("Congratulations!" & vbNewLine & _
                      "" & vbNewLine & _
                      "The installer successfully imaged your device. You are now ready to load Linux onto your AppleTV:" & vbNewLine & _
                      "" & vbNewLine & _
                      "Plug USB into AppleTV" & vbNewLine & _
                      "Ensure network cable is plugged in" & vbNewLine & _
                      "Turn on AppleTV (plug in/turn socket switch on)" & vbNewLine & _
                      "Wait a few seconds till Tux appears -- if you do not see this, try holding down Menu and - keys for 6 seconds to force reset. If this fails too, try another USB" & vbNewLine & _
                      "" & vbNewLine & _
                      "The first boot will take a long time -- a fresh CrystalHD is compiled and the latest XBMC release is fetched" & vbNewLine & _
                      "Your SSH username and password are: atv:atv" & vbNewLine & _
                      "" & vbNewLine & _
                      "Thank you for using the installer" & vbNewLine & _
                      "Jane Doe" & vbNewLine & _
                      "http://atvlinux.example", "Success", MessageBoxButtons.OK, MessageBoxIcon.Information)
                  End Sub)
    End Sub

    Private Sub restoreprogtmr_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles restoreprogtmr.Tick
        ' Runs on every timer tick. ProgressBar.Value throws if the returned number lies outside
        ' the bar's Minimum to Maximum range.
        ProgBar.Value = usbit32.GetProgress(DeviceID)
    End Sub

    ''' <summary>
    ''' Extracts the downloaded archive into the application folder with 7z.dll, expecting an
    ''' installer.img there. It then writes the distro name at a fixed offset inside that file.
    ''' </summary>
    Private Sub IDEBgWrkr_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles IDEBgWrkr.DoWork
        If ErrorOccured = False Then
            Try
                'extract image, then add requested landing page
                SevenZip.SevenZipBase.SetLibraryPath("7z.dll")
                Using extractor As New SevenZipExtractor("image.img.gz")
                    extractor.ExtractArchive(AppDomain.CurrentDomain.BaseDirectory)
                End Using
                ' "ubuntu" gives 6 bytes and "osx" gives 3. Write(Byte()) writes the raw bytes
                ' with no length prefix, so only that many bytes at the offset change.
                Dim idestring As Byte() = Encoding.UTF8.GetBytes(DistroChoice)
                ' FileMode.Open needs the file to exist. If extraction produced no installer.img,
                ' this throws and the Catch sets the flag.
                Using fs As New BinaryWriter(IO.File.Open("installer.img", FileMode.Open, FileAccess.ReadWrite))
                    fs.BaseStream.Seek(&H27205000, SeekOrigin.Begin)
                    fs.Write(idestring)
                End Using
            Catch
                ErrorOccured = True
            End Try
        ElseIf ErrorOccured = True Then
            ErrorReset()
        End If
    End Sub
    ''' <summary>
    ''' Runs on the UI thread after the extraction stage. It hands the patched installer.img to the
    ''' restore.
    ''' </summary>
    Private Sub IDEBgWrkr_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles IDEBgWrkr.RunWorkerCompleted
        If ErrorOccured = False Then
            Try
                ProgBar.Style = ProgressBarStyle.Blocks
                RestoreFile = "installer.img"
                RestorePrep()
            Catch
                ErrorOccured = True
            End Try
        ElseIf ErrorOccured = True Then
            ErrorReset()
        End If
    End Sub

    Private Sub AboutLnk_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles AboutLnk.LinkClicked
        About.Show()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Runs off the UI thread, so a failure only sets the flag. The completed handler reads the
    ''' flag on the UI thread.
    ''' </summary>
    Private Sub ImgDlWrkr_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ImgDlWrkr.DoWork
        Try
            Using imgdl As New System.Net.WebClient
                ' Saved under a fixed name in the current directory. Both the usb restore and the
                ' ide extraction read it by that name.
                imgdl.DownloadFile(New Uri(ImageURL), "image.img.gz")
            End Using
        Catch
            ErrorOccured = True
        End Try
    End Sub

    Private Sub ImgDlWrkr_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ImgDlWrkr.RunWorkerCompleted
        ' Picks the next stage by InstallType: the usb path restores the download directly, and
        ' the ide path first extracts and patches it on IDEBgWrkr.
        If ErrorOccured = False Then
            Select Case InstallType
                Case "usb"
                    RestoreFile = "image.img.gz"
                    ProgBar.Style = ProgressBarStyle.Blocks
                    'begin process of restore
                    Try
                        RestorePrep()
                    Catch
                        ErrorOccured = True
                    End Try
                Case "ide"
                    StatusLbl.Text = "Processing image"
                    Try
                        IDEBgWrkr.RunWorkerAsync()
                    Catch
                        ErrorOccured = True
                    End Try
            End Select
        ElseIf ErrorOccured = True Then
            ErrorReset()
        End If
    End Sub
    Private Sub DonateLnk_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles DonateLnk.LinkClicked
        Dim DonateURL As String = "http://www.atvlinux.example/donate.php?code=cb-windows&iname=Crystalbuntu%20Development%20Donation"
        Try
            ' Opening an address this way relies on the shell. A Win32Exception switches to the
            ' fallback below.
            Process.Start(DonateURL)
        Catch ex As System.ComponentModel.Win32Exception
            'Mono on Linux no longer hands a web address on to xdg-open by itself
            Process.Start("xdg-open", DonateURL)
        End Try
    End Sub
End Class
