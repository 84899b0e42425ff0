Public Class Form2Tests
    Dim form As Form2

    ' Runs xdotool with the given words, as a user's mouse would act, for five seconds at most.
    Private Shared Sub Xdo(ByVal args As String)
        Diagnostics.Process.Start("xdotool", args).WaitForExit(5000)
    End Sub

    ' Pumps the form's messages until the condition holds or five seconds pass.
    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim deadline As Date = Date.Now.AddSeconds(5)
        Do Until condition() OrElse Date.Now > deadline
            Application.DoEvents()
        Loop
        Return condition()
    End Function

    <SetUp> Public Sub ShowOverlay()
        Environment.CurrentDirectory = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
        form = New Form2
        form.Show()
    End Sub

    <TearDown> Public Sub ReleaseButtons()
        Xdo("mouseup 1 mouseup 3")
        WaitFor(Function() form.IsDisposed OrElse Control.MouseButtons = MouseButtons.None)
        If Not form.IsDisposed Then form.Close()
    End Sub

    <Test> Public Sub OverlayCoversPrimaryScreen()
        Assert.That(form.Bounds, [Is].EqualTo(Screen.PrimaryScreen.Bounds))
    End Sub

    ' Run as its own program: Windows Forms keeps a button held that was released after its window closed.
    <Test> Public Sub RightPressEndsProgramWithoutSaving()
        form.Close()
        Application.DoEvents()
        Dim program As Diagnostics.Process = Diagnostics.Process.Start("mono", GetType(Form2).Assembly.Location)
        Xdo("search --sync --onlyvisible --name ""Screenshot Area"" mousemove 200 200 mousedown 3")
        Assert.That(program.WaitForExit(5000), [Is].True)
        Assert.That(IO.File.Exists("screenshot.png"), [Is].False)
    End Sub

    ' The release between the presses is a click with no area: the overlay stays and saves nothing.
    <Test> Public Sub LeftPressFadesToQuarterEachTime()
        Xdo("mousemove 200 200 mousedown 1")
        Assert.That(WaitFor(Function() Math.Abs(form.Opacity - 0.25) < 0.01), [Is].True)
        Xdo("mouseup 1 mousedown 1")
        Assert.That(WaitFor(Function() form.Opacity > 0.5), [Is].True)
        Assert.That(WaitFor(Function() Math.Abs(form.Opacity - 0.25) < 0.01), [Is].True)
        Assert.That(form.IsDisposed OrElse IO.File.Exists("screenshot.png"), [Is].False)
    End Sub

    <Test> Public Sub DragSavesAreaAndCloses()
        Xdo("mousemove 300 200 mousedown 1")
        WaitFor(Function() form.Opacity < 0.3) ' lets the overlay paint before the release
        Xdo("mousemove 100 20 mouseup 1")
        Assert.That(WaitFor(Function() form.IsDisposed), [Is].True)
        Using shot As New Bitmap("screenshot.png")
            Assert.That(shot.Size, [Is].EqualTo(New Size(200, 180)))
            Assert.That(shot.GetPixel(100, 90).ToArgb(), [Is].Not.EqualTo(Color.White.ToArgb()))
        End Using
    End Sub
End Class
