''' <summary>
''' Tests ServiceOne as a real process under Mono. One test starts and stops it twice through
''' mono-service and checks the event log entries it writes; the other runs installutil both ways
''' and matches the installer's service name. Run launches tools next to the built assembly and
''' returns their output, and WaitFor polls a condition.
''' </summary>
Public Class ServiceOneTests

    ' Runs a program in the folder of the built ServiceOne.exe, waits for it and returns what it printed.
    Private Shared Function Run(file As String, args As String) As String
        Dim info As New ProcessStartInfo(file, args)
        info.WorkingDirectory = Path.GetDirectoryName(GetType(ServiceOne).Assembly.Location)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using p = Process.Start(info)
            ' Output is read to the end before WaitForExit so the child cannot block on a full
            ' pipe.
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function

    ''' <summary>
    ''' Checks the condition every 100 ms and fails the test after 30 seconds.
    ''' </summary>
    Private Shared Sub WaitFor(done As Func(Of Boolean))
        Dim deadline = DateTime.Now.AddSeconds(30)
        Do Until done()
            Assert.True(DateTime.Now < deadline, "timed out")
            Threading.Thread.Sleep(100)
        Loop
    End Sub

    <Fact>
    Public Sub StartAndStopWriteTheirEntries()
        Dim logFolder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim lockFile = Path.Combine(logFolder, "ServiceOne.lock")
        Dim logDir = Path.Combine(logFolder, "ServiceOneLog")
        ' Each entry is stored as a .log file, and the folder only exists after the first write,
        ' hence the 0.
        Dim entries = Function() If(Directory.Exists(logDir), Directory.GetFiles(logDir, "*.log").Length, 0)
        ' Sends Mono's event log to a file store in this fresh temp folder.
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & logFolder)
        For i = 1 To 2
            ' The second time, the source is in the Application log, where the installer registers it on Windows.
            If i = 2 Then EventLog.DeleteEventSource("ServiceOne") : EventLog.CreateEventSource("ServiceOne", "Application")
            Dim before = entries()
            Run("mono-service", "-l:" & lockFile & " ServiceOne.exe")
            WaitFor(Function() entries() = before + 1)
            Threading.Thread.Sleep(1000) ' mono-service takes the stop signal only a moment after OnStart
            ' The lock file holds the service's process id; kill signals it to stop, and the
            ' service exiting removes the lock file.
            Run("kill", File.ReadAllText(lockFile).Trim())
            WaitFor(Function() Not File.Exists(lockFile))
        Next

        Dim log As New EventLog("ServiceOneLog")
        ' Both runs must write to ServiceOneLog, in start/stop order.
        Assert.Equal({"ServiceOne is starting", "ServiceOne is stopping", "ServiceOne is starting", "ServiceOne is stopping"},
                     log.Entries.Cast(Of EventLogEntry).Select(Function(e) e.Message).ToArray())
        Assert.All(log.Entries.Cast(Of EventLogEntry), Sub(e) Assert.Equal("ServiceOne", e.Source))
    End Sub

    <Fact>
    Public Sub InstallAndUninstallRunTheInstaller()
        Assert.Contains("OnCommitted", Run("mono", "/usr/lib/mono/4.5/installutil.exe ServiceOne.exe"))
        Assert.Contains("OnAfterUninstall", Run("mono", "/usr/lib/mono/4.5/installutil.exe /u ServiceOne.exe"))
        ' Single fails unless exactly one ServiceInstaller is present.
        Dim installer = New ProjectInstaller().Installers.OfType(Of ServiceProcess.ServiceInstaller).Single()
        Assert.Equal(New ServiceOne().ServiceName, installer.ServiceName)
    End Sub

End Class
