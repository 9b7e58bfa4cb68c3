Imports System.IO

''' <summary>
''' HyperAero's power and session commands, run against the stand-ins of stubs/bin, which record
''' the command line they are given.
''' </summary>
Public Class PowerTests
    ''' <summary>
    ''' Each test gets a fresh empty temporary file, so Recorded can take any non-zero length as the
    ''' command having been written.
    ''' </summary>
    Private ReadOnly Log As String = Path.GetTempFileName

    Public Sub New()
        Dim Folder = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        ' Walks up from the test's base directory to the first folder that contains stubs/bin.
        Do Until Directory.Exists(Path.Combine(Folder.FullName, "stubs", "bin"))
            Folder = Folder.Parent
        Loop
        Dim Stubs = Path.Combine(Folder.FullName, "stubs", "bin")
        ' Prepending puts that folder ahead of the system's programs on the search path. The
        ' StartsWith check keeps later test instances from adding it again.
        If Not Environment.GetEnvironmentVariable("PATH").StartsWith(Stubs) Then
            Environment.SetEnvironmentVariable("PATH", Stubs & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        End If
        ' Processes started by the tests inherit this variable, which names the file to write to.
        Environment.SetEnvironmentVariable("STUB_COMMAND_LOG", Log)
    End Sub

    Private Function Recorded() As String
        ' Waits up to Pump's 10 s default for the command to appear, then returns it without the
        ' trailing newline.
        Assert.True(Pump.Until(Function() New FileInfo(Log).Length > 0))
        Return File.ReadAllText(Log).Trim
    End Function

    <Fact>
    Sub ShutDownWaitsTheGivenSeconds()
        HyperAero.ShutDown(30)
        Assert.Equal("Shutdown -s -f -t 30", Recorded)
    End Sub

    <Fact>
    Sub ShutDownWithoutArgumentIsNow()
        HyperAero.ShutDown()
        ' With no argument the delay is 0, as in "-t 0".
        Assert.Equal("Shutdown -s -f -t 0", Recorded)
    End Sub

    <Fact>
    Sub Restart()
        HyperAero.Restart()
        Assert.Equal("Shutdown -r -f -t 0", Recorded)
    End Sub

    <Fact>
    Sub CancelTurnOff()
        HyperAero.CancelTurnOff()
        Assert.Equal("Shutdown -a -f -t 0", Recorded)
    End Sub

    <Fact>
    Sub LogOff()
        HyperAero.LogOff()
        Assert.Equal("Logoff.exe", Recorded)
    End Sub

    <Fact>
    Sub LockSystem()
        HyperAero.LockSystem()
        Assert.Equal("rundll32 user32.dll,LockWorkStation", Recorded)
    End Sub
End Class
