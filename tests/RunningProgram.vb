Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Starts the installer as a user does, through the program's own entry point (My.MyApplication),
' on a thread of its own with a devices folder of its own, and lets a test reach its windows.
Public Class RunningProgram
    Implements IDisposable
    Public ReadOnly Devices As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Public ReadOnly Installer As Form
    Private Shared ReadOnly ShownRaised As FieldInfo = GetType(Form).GetField("shown_raised", BindingFlags.Instance Or BindingFlags.NonPublic)
    ' Under Mono, a BackgroundWorker started on a second window thread never completed,
    ' so each program runs in turn on one thread kept for them.
    Private Shared ReadOnly Programs As New Concurrent.BlockingCollection(Of Action)
    Private Shared ReadOnly Finished As New ManualResetEventSlim()
    Private Shared ReadOnly UiThread As Thread = StartUiThread()

    Private Shared Function StartUiThread() As Thread
        ' As .NET does under a debugger: a control touched off its own thread throws.
        Control.CheckForIllegalCrossThreadCalls = True
        Dim runner As New Thread(Sub()
                                     For Each program In Programs.GetConsumingEnumerable()
                                         program()
                                     Next
                                 End Sub)
        runner.IsBackground = True
        runner.SetApartmentState(ApartmentState.STA)
        runner.Start()
        Return runner
    End Function

    Public Sub New(ParamArray deviceNames As String())
        Directory.CreateDirectory(Devices)
        For Each name In deviceNames
            File.WriteAllBytes(Path.Combine(Devices, name), New Byte() {})
        Next
        Environment.SetEnvironmentVariable("USBIT32_DEVICES", Devices)
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Finished.Reset()
        Programs.Add(Sub()
                         GetType(Parititioner.Installer).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {}})
                         Finished.Set()
                     End Sub)
        Installer = WaitForWindow("CrystalHD Linux for AppleTV Installer")
    End Sub

    ' The control or field that a form names, however private.
    Public Shared Function Part(ByVal owner As Object, ByVal name As String) As Object
        Const flags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim prop = owner.GetType().GetProperty(name, flags)
        If prop IsNot Nothing Then Return prop.GetValue(owner)
        Return owner.GetType().GetField(name, flags).GetValue(owner)
    End Function

    ' Clicks a link as the mouse does, on the form's thread.
    Public Sub ClickLink(ByVal form As Form, ByVal name As String)
        Dim link = CType(Part(form, name), LinkLabel)
        Dim onLinkClicked = GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.Instance Or BindingFlags.NonPublic)
        Act(form, Sub() onLinkClicked.Invoke(link, New Object() {New LinkLabelLinkClickedEventArgs(link.Links(0))}))
    End Sub

    ' Runs on the form's own thread and waits for the answer.
    Public Function Read(Of T)(ByVal form As Form, ByVal reader As Func(Of T)) As T
        Return CType(form.Invoke(reader), T)
    End Function

    ' Hands a user's action to the form's thread without waiting, as a message box may follow.
    Public Sub Act(ByVal form As Form, ByVal action As Action)
        form.BeginInvoke(action)
    End Sub

    Public Function WaitForWindow(ByVal title As String) As Form
        Dim deadline = DateTime.Now.AddSeconds(60)
        Do
            Try
                For Each open As Form In Application.OpenForms
                    ' Mono raises Shown once the window is up and its Load handlers have run.
                    If open.Text = title AndAlso CBool(ShownRaised.GetValue(open)) Then Return open
                Next
            Catch ex As InvalidOperationException
            End Try
            Thread.Sleep(100)
        Loop While DateTime.Now < deadline
        Throw New TimeoutException("No window titled " & title & "; open: " & String.Join(", ", Application.OpenForms.Cast(Of Form)().Select(Function(open) open.Text)))
    End Function

    ' Waits for the message box of that title, closes it and returns its text.
    Public Function CloseMessage(ByVal title As String) As String
        Dim box = WaitForWindow(title)
        Dim text = CStr(Part(box, "msgbox_text"))
        box.Invoke(New Action(AddressOf box.Close))
        ' The box's handle goes once its modal loop has ended.
        Eventually(Function() Not box.IsHandleCreated)
        Return text
    End Function

    ' Waits up to 10 s for what the program does in its own time.
    Public Shared Function Eventually(ByVal check As Func(Of Boolean)) As Boolean
        Dim deadline = DateTime.Now.AddSeconds(10)
        Do Until check() OrElse DateTime.Now > deadline
            Thread.Sleep(50)
        Loop
        Return check()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Installer.Invoke(New Action(AddressOf Installer.Close))
        Finished.Wait(10000)
        Directory.Delete(Devices, True)
    End Sub
End Class
