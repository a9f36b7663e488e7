Imports ElvoVel

<TestFixture>
Public Class UpdateTests
    Private Server As Process
    Private ReadOnly Beside As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' The path climbs five levels from the binaries' folder to the served stubs/updates tree.
    ''' </summary>
    Private ReadOnly Served As String = Path.GetFullPath(Path.Combine(Beside, "..", "..", "..", "..", "..", "stubs", "updates"))

    ''' <summary>Starts the update server stand-in on the port that http_proxy names, and waits until it answers.</summary>
    Private Sub StartServer()
        ' The server runs under mono, given the proxy port and the served folder as arguments.
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(Beside, "UpdateServer.exe") & """ " & Program.ProxyPort & " """ & Served & """") With {.UseShellExecute = False}
        Server = Process.Start(start)
        ' The loop tries a TCP connect every 100 ms, up to 100 times, which is about ten seconds.
        ' If the server never answers, the loop ends quietly, and the test's own assertions report
        ' it.
        For i As Integer = 1 To 100
            Try
                Using probe As New Net.Sockets.TcpClient("127.0.0.1", Program.ProxyPort)
                End Using
                Return
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' The server is stopped after every test. A test that never started one leaves Server as
    ''' Nothing.
    ''' </summary>
    <TearDown>
    Public Sub StopServer()
        If Server Is Nothing Then Return
        Server.Kill()
        Server.WaitForExit()
        Server = Nothing
    End Sub

    <Test>
    Public Sub NewerVersionEnablesUpdateAndRunAsksFirst()
        StartServer()
        Dim form As Form1 = Open()
        ' When load finds a newer version, it enables BUpdate, adds the notice to the title, and
        ' writes Info.txt with the served ElvoVel.txt content.
        Assert.That(form.BUpdate.Enabled, Iz.True)
        Assert.That(form.Text, Iz.EqualTo(form.Tag & " 发现有更新版本，建议及时更新！"))
        Assert.That(File.ReadAllText(Path.Combine(Beside, "Info.txt")), Iz.EqualTo(File.ReadAllText(Path.Combine(Served, "downs", "ElvoVel.txt"))))
        form.CmbMode.SelectedIndex = 1
        form.LIn.Text = NewFolder("空")
        form.BCmdDo.Enabled = True
        ' "No" declines the update question that 执行 now asks first. "=" answers the code prompt,
        ' and OK closes the completion message.
        Using answers As New Dialogs("No", "=", "OK")
            form.BCmdDo.PerformClick()
            Assert.That(answers.Seen(0), Does.Contain("有更新版本"))
            Assert.That(answers.Seen.Last(), Does.Contain("Excel文档整理完毕"))
        End Using
        Shut(form)
    End Sub

    <Test>
    Public Sub NoServerKeepsTheSavedCustomText()
        ' No server is started here, so requests through the proxy port fail. The saved CustomStr
        ' must survive this, and it is read back by reflection.
        SaveSetting("ElvoVel", "Default", "CustomStr", "saved text")
        Dim form As Form1 = Open()
        Assert.That(form.BUpdate.Enabled, Iz.False)
        Assert.That(form.Text, Iz.EqualTo(form.Tag))
        Assert.That(GetType(Form1).GetField("CustomStr", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form), Iz.EqualTo("saved text"))
        Shut(form)
    End Sub

    <Test>
    Public Sub DownloadSavesTheArchiveBesideTheProgram()
        StartServer()
        Dim form As Form1 = Open()
        Dim archive As String = Path.Combine(Beside, "ElvoVel.rar")
        ' The old archive is deleted first, so the byte comparison proves a fresh download.
        File.Delete(archive)
        Using answers As New Dialogs("No")
            form.BUpdate.PerformClick()
            Assert.That(answers.Seen.Single(), Does.Contain("更新文件下载完毕"))
        End Using
        Assert.That(File.ReadAllBytes(archive), Iz.EqualTo(File.ReadAllBytes(Path.Combine(Served, "downs", "ElvoVel.rar"))))
        ' The explorer is asked to select the archive, with its path joined by a backslash after
        ' any trailing '/' is trimmed.
        Assert.That(Explorer.Opened("/select, " & Beside.TrimEnd("/"c) & "\ElvoVel.rar"))
        Assert.That(form.Enabled And form.BUpdate.Enabled)
        Shut(form)
    End Sub

    <Test>
    Public Sub FailedDownloadSaysSo()
        StartServer()
        Dim form As Form1 = Open()
        ' The server is stopped only after load, so BUpdate is already enabled when the download
        ' is tried and fails.
        StopServer()
        Using answers As New Dialogs("OK")
            form.BUpdate.PerformClick()
            Assert.That(answers.Seen.Single(), Does.Contain("更新文件下载失败"))
        End Using
        Assert.That(form.Enabled And form.BUpdate.Enabled)
        Shut(form)
    End Sub
End Class
