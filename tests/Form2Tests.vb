Public Class Form2Tests
    Dim form As Form2

    ' Runs xdotool with the given words, as a user's mouse would act.
    Private Shared Sub Xdo(ByVal args As String)
        Diagnostics.Process.Start("xdotool", args).WaitForExit()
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
        WaitFor(Function() form.Visible)
    End Sub

    <TearDown> Public Sub ReleaseButtons()
        Xdo("mouseup 1 mouseup 3")
        If Not form.IsDisposed Then form.Close()
    End Sub

    <Test> Public Sub OverlayCoversPrimaryScreen()
        Assert.That(form.Bounds, [Is].EqualTo(Screen.PrimaryScreen.Bounds))
    End Sub

    <Test> Public Sub RightPressClosesWithoutSaving()
        Xdo("mousemove 200 200 mousedown 3")
        Assert.That(WaitFor(Function() form.IsDisposed), [Is].True)
        Assert.That(IO.File.Exists("screenshot.png"), [Is].False)
    End Sub
End Class
