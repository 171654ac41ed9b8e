''' <summary>
''' Checks the main form against a scratch start menu in the registry: its list, its labels, its
''' error exit and its about, restart and exit items. Any message box is answered by a
''' MessageBoxAnswer made before the step that raises it, since the box blocks until that answer's
''' timer clicks.
''' </summary>
Public Class MainTests
    <Fact>
    Public Sub StartListsTheEntriesInMenuOrder()
        ClearStart()
        AddEntry("phone", 1, {2, 0})
        AddEntry("messaging", 9, {1, 0})
        AddEntry("tasks", 5)
        AddEntry("settings", 5)
        AddEntry("calendar", 8)
        AddEntry("notes.lnk", 7)
        AddEntry("games.lnk", 10)
        ' A key with no values is still expected in the list, after every ranked entry.
        Registry.LocalMachine.CreateSubKey(StartKey & "\update").Close()
        ' A .lnk entry is listed only while a file of that name exists here, so games.lnk drops
        ' out.
        IO.File.WriteAllText("\程序\notes.lnk", "")
        IO.File.Delete("\程序\games.lnk")

        Using form As New Main
            form.Show()
            ' Favourites lead, phone before messaging, then falling Rank; settings and tasks tie
            ' at 5 and fall in name order.
            Assert.Equal({"phone", "messaging", "calendar", "notes.lnk", "settings", "tasks", "update"}, Names(form))
            Assert.Equal(0, form.ListBox1.SelectedIndex)
            Assert.Equal({"phone", "1"}, {form.Label1.Text, form.Label2.Text})

            form.ListBox1.SelectedIndex = 2
            Assert.Equal({"calendar", "8"}, {form.Label1.Text, form.Label2.Text})
        End Using
    End Sub

    <Fact>
    Public Sub WithoutStartMenuKeyShowsErrorAndCloses()
        ClearStart()
        Dim answer As New MessageBoxAnswer("OK")
        Dim form As New Main
        Try
            form.Show()
        Catch ex As NullReferenceException
            ' Mono's Windows Forms throws this in XplatUIX11.SetMenu once Load has closed the form.
        End Try
        Assert.Equal({"错误", "请在 Windows Mobile 6.5 系统上使用！"}, {answer.Caption, answer.Message})
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub AboutOpensAndItsBackClosesItAlone()
        ClearStart()
        AddEntry("calendar", 8)
        Using form As New Main
            form.Show()
            form.MenuItem5.PerformClick()
            Dim about As About = Application.OpenForms.OfType(Of About)().Single()
            Assert.Equal("关于", about.Text)

            about.MenuItem1.PerformClick()
            Assert.True(about.IsDisposed)
            Assert.False(form.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub RestartAnsweredYesAsksTheDeviceAndNoDoesNot()
        ClearStart()
        AddEntry("calendar", 8)
        ' The log stands for the device call, so it is removed first and its absence after No
        ' shows the call was skipped.
        IO.File.Delete("KernelIoControl.log")
        Using form As New Main
            form.Show()
            Dim answer As New MessageBoxAnswer("No")
            form.MenuItem4.PerformClick()
            Assert.Equal({"重启设备", "你确定要重启动吗？"}, {answer.Caption, answer.Message})
            Assert.False(IO.File.Exists("KernelIoControl.log"))

            answer = New MessageBoxAnswer("Yes")
            form.MenuItem4.PerformClick()
            Assert.Equal({"KernelIoControl 0x0101003C"}, IO.File.ReadAllLines("KernelIoControl.log"))
        End Using
    End Sub

    <Fact>
    Public Sub ExitClosesTheProgram()
        ClearStart()
        AddEntry("calendar", 8)
        ' No Using block, because Exit is expected to dispose the form.
        Dim form As New Main
        form.Show()
        form.MenuItem2.PerformClick()
        Assert.True(form.IsDisposed)
    End Sub
End Class
