' Runs Module1.Main on its own thread, as the program runs, and plays the phone's part: it sets the
' screen height that Mono's Screen keeps and writes the settings under the service's registry key.
Public Class Module1Tests
    Implements IDisposable

    ''' <summary>
    ''' Every setting the tests write lives under this key in HKEY_LOCAL_MACHINE, and Dispose
    ''' deletes the key as a whole.
    ''' </summary>
    Const Key As String = "Software\SlideSound"
    ''' <summary>
    ''' Values that were under the key before the test ran, so Dispose can put them back.
    ''' </summary>
    ReadOnly saved As New Dictionary(Of String, Object)
    ReadOnly log As String = Path.GetTempFileName()
    ReadOnly mark As String = Path.Combine(Path.GetTempPath(), "slideout-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Clears the key so each test starts from the service's defaults and sets only the values it
    ''' needs. Setting old_height to the starting screen height of 320 means Main sees no slide
    ''' until a test changes the height.
    ''' </summary>
    Public Sub New()
        Using k = Registry.LocalMachine.CreateSubKey(Key)
            For Each name In k.GetValueNames()
                saved(name) = k.GetValue(name)
                k.DeleteValue(name)
            Next
        End Using
        Environment.SetEnvironmentVariable("COREDLL_LOG", log)
        SetHeight(320)
        Module1.old_height = 320
    End Sub

    ''' <summary>
    ''' Deleting the key first removes whatever the test wrote, and then only the saved values are
    ''' written back.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Registry.LocalMachine.DeleteSubKey(Key, False)
        Using k = Registry.LocalMachine.CreateSubKey(Key)
            For Each pair In saved
                k.SetValue(pair.Key, pair.Value)
            Next
        End Using
        File.Delete(log)
        File.Delete(mark)
        File.Delete(mark & ".sh")
    End Sub

    ''' <summary>
    ''' Swaps the screen's width and height through Mono's private bounds field, keeping their sum
    ''' at 560: SetHeight(240) gives a 320 by 240 screen and SetHeight(320) gives 240 by 320.
    ''' </summary>
    Private Shared Sub SetHeight(ByVal height As Integer)
        Dim bounds = GetType(Screen).GetField("bounds", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        bounds.SetValue(Screen.PrimaryScreen, New Rectangle(0, 0, 560 - height, height))
    End Sub

    Private Shared Sub SetValue(ByVal name As String, ByVal value As Object)
        Registry.SetValue("HKEY_LOCAL_MACHINE\" & Key, name, value)
    End Sub

    ''' <summary>
    ''' Returns one line per logged call, and an empty array when the log file is gone.
    ''' </summary>
    Private Function Played() As String()
        Return If(File.Exists(log), File.ReadAllLines(log), New String() {})
    End Function

    ''' <summary>
    ''' Polls every 50 ms for up to 5 seconds, then checks once more, so a condition that becomes
    ''' true at the deadline still passes.
    ''' </summary>
    Private Shared Function WaitFor(ByVal done As Func(Of Boolean)) As Boolean
        Dim until = DateTime.Now.AddSeconds(5)
        While Not done() And DateTime.Now < until
            Thread.Sleep(50)
        End While
        Return done()
    End Function

    Private Shared Function StartMain() As Thread
        ' The thread is a background thread, so a Main that never stops can't keep the test
        ' process alive.
        Dim t As New Thread(Sub() Module1.Main(New String() {}))
        t.IsBackground = True
        t.Start()
        ' Waits until the service writes Running as True, so no test changes the height before the
        ' loop has started.
        Assert.True(WaitFor(Function() CStr(Registry.GetValue("HKEY_LOCAL_MACHINE\" & Key, "Running", "")) = "True"))
        Return t
    End Function

    <Fact>
    Public Sub SlideOutPlaysItsSoundStartsItsAppAndRunningFalseStops()
        File.WriteAllText(log, "")
        Dim script = mark & ".sh"
        ' The script only touches the mark file, so the file's existence shows that the app was
        ' started.
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "touch '" & mark & "'" & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & script).WaitForExit()
        SetValue("SlideOut", "out.wav")
        SetValue("SlideOutApp", script)
        SetValue("RunApps", "True")
        Dim main = StartMain()

        SetHeight(240)
        Assert.True(WaitFor(Function() File.Exists(mark)))
        Assert.Equal(New String() {"PlaySound out.wav 0x20000"}, Played())

        SetValue("Running", False)
        Assert.True(main.Join(5000))
    End Sub

    <Fact>
    Public Sub EachSlideFiresOnceWithTheDefaultsAndMissingRunningStops()
        Dim main = StartMain()

        SetHeight(240)
        Assert.True(WaitFor(Function() Played().Length = 1))
        ' These pauses give the loop time to fire again; the exact comparison afterwards shows
        ' that each slide played only once.
        Thread.Sleep(1000)
        SetHeight(320)
        Assert.True(WaitFor(Function() Played().Length = 2))
        Thread.Sleep(1000)
        Assert.Equal(New String() {"PlaySound \Windows\Alarm4.wav 0x20000", "PlaySound \Windows\Alarm4.wav 0x20000"}, Played())

        Registry.LocalMachine.OpenSubKey(Key, True).DeleteValue("Running")
        Assert.True(main.Join(5000))
    End Sub

    <Fact>
    Public Sub PlaySoundsFalsePlaysNothingAndSettingsAreReadAgainEachPass()
        SetValue("PlaySounds", "False")
        SetValue("SlideIn", "in.wav")
        Dim main = StartMain()

        SetHeight(240)
        ' The changed old_height shows that a pass saw the slide even though nothing was played.
        Assert.True(WaitFor(Function() Module1.old_height = 240))
        Thread.Sleep(500)
        Assert.Empty(Played())

        SetValue("PlaySounds", "True")
        ' Gives the loop a pass to read PlaySounds again before the screen slides back in.
        Thread.Sleep(500)
        SetHeight(320)
        Assert.True(WaitFor(Function() Played().Length = 1))
        Assert.Equal("PlaySound in.wav 0x20000", Played()(0))

        SetValue("Running", False)
        Assert.True(main.Join(5000))
    End Sub

    <Fact>
    Public Sub AFailedLaunchShowsAMessageAndTheLoopGoesOn()
        SetValue("SlideOutApp", "/nonexistent/app")
        SetValue("SlideInApp", "")
        SetValue("RunApps", "True")
        Dim main = StartMain()

        SetHeight(240)
        Dim box As Form = Nothing
        Assert.True(WaitFor(Function()
                                box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                                Return box IsNot Nothing
                            End Function))
        Assert.Equal("SlideSound couldn't run your application.", box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
        ' Closes the box on the thread that owns it; the loop then goes on and plays the sounds
        ' for both slides.
        box.Invoke(New Action(AddressOf box.Close))
        Assert.True(WaitFor(Function() Module1.old_height = 240))
        SetHeight(320)
        Assert.True(WaitFor(Function() Played().Length = 2))

        SetValue("Running", False)
        Assert.True(main.Join(5000))
    End Sub
End Class
