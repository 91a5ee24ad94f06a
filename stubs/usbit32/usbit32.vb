' Stand-in for usbit32, the Windows drive-imaging library that the installer calls.
' Drives are the files of the folder named by the USBIT32_DEVICES setting (an environment
' variable), one file a drive, with ids from 1 in name order; restoring writes onto that file.
Imports System.IO
Imports System.IO.Compression
Imports System.Text

Public Module usbit32
    Private Devices As String() = {}
    Private Cursor As Integer
    Private RestoringDevice As UInteger
    Private Progress As Integer

    Public Sub FindDevices()
        Dim folder = Environment.GetEnvironmentVariable("USBIT32_DEVICES")
        If String.IsNullOrEmpty(folder) OrElse Not Directory.Exists(folder) Then
            Devices = New String() {}
        Else
            Devices = Directory.GetFiles(folder)
            Array.Sort(Devices, StringComparer.Ordinal)
        End If
    End Sub

    ' Each drive is its own volume here: nothing more to find.
    Public Sub FindVolumes()
    End Sub

    Public Function GetFirstDevice(ByVal type As Integer) As UInteger
        Cursor = 0
        Return GetNextDevice(type)
    End Function

    ' Returns the next drive's id, 0 after the last.
    Public Function GetNextDevice(ByVal type As Integer) As UInteger
        If Cursor >= Devices.Length Then Return 0
        Cursor += 1
        Return CUInt(Cursor)
    End Function

    Private Function DevicePath(ByVal id As UInteger) As String
        If id < 1 OrElse id > Devices.Length Then Return Nothing
        Return Devices(CInt(id) - 1)
    End Function

    Private Function Fill(ByVal buffer As StringBuilder, ByVal text As String, ByVal bufSize As Integer) As Boolean
        buffer.Length = 0
        If text Is Nothing Then Return False
        buffer.Append(text, 0, Math.Min(text.Length, bufSize))
        Return True
    End Function

    Public Function GetFriendlyName(ByVal id As UInteger, ByVal name As StringBuilder, ByVal bufSize As Integer) As Boolean
        Return Fill(name, Path.GetFileName(DevicePath(id)), bufSize)
    End Function

    Public Function GetVolumePath(ByVal id As UInteger, ByVal volumePath As StringBuilder, ByVal bufSize As Integer) As Boolean
        Return Fill(volumePath, DevicePath(id), bufSize)
    End Function

    ' A file has no file system of its own: the buffer stays empty.
    Public Function GetVolumeFS(ByVal id As UInteger, ByVal fileSystem As StringBuilder, ByVal bufSize As Integer) As Boolean
        Return Fill(fileSystem, "", bufSize)
    End Function

    ' A file has no serial number: the buffer stays empty.
    Public Function GetSerialNumber(ByVal id As UInteger, ByVal serial As StringBuilder, ByVal bufSize As Integer) As Boolean
        Return Fill(serial, "", bufSize)
    End Function

    ' The drive's size in bytes.
    Public Function GetDeviceSize(ByVal id As UInteger) As ULong
        Dim drive = DevicePath(id)
        If drive Is Nothing Then Return 0
        Return CULng(New FileInfo(drive).Length)
    End Function

    ' Writes the image file onto the drive from its first byte: type 1 is a gzip-compressed
    ' image, type 0 a raw one. The three flags are the caller's options; this stand-in has no use for them.
    Public Function RestoreVolume(ByVal id As UInteger, ByVal imageFile As String, ByVal type As Integer,
                                  ByVal flag1 As Boolean, ByVal flag2 As Boolean, ByVal flag3 As Boolean,
                                  ByRef written As UInteger) As Boolean
        RestoringDevice = id
        Progress = 0
        written = 0
        Try
            Using image As New FileStream(imageFile, FileMode.Open, FileAccess.Read),
                  drive As New FileStream(DevicePath(id), FileMode.Open, FileAccess.Write)
                Dim source As Stream = image
                If type = 1 Then source = New GZipStream(image, CompressionMode.Decompress)
                Dim buffer(1048575) As Byte
                Dim total As Long = 0
                Dim count = source.Read(buffer, 0, buffer.Length)
                Do While count > 0
                    drive.Write(buffer, 0, count)
                    total += count
                    If image.Length > 0 Then Progress = CInt(image.Position * 100 \ image.Length)
                    count = source.Read(buffer, 0, buffer.Length)
                Loop
                written = CUInt(total)
            End Using
            Progress = 100
            Return True
        Catch
            Return False
        End Try
    End Function

    ' The percentage of the running or last restore onto that drive.
    Public Function GetProgress(ByVal id As UInteger) As Integer
        If id <> RestoringDevice Then Return 0
        Return Progress
    End Function
End Module
