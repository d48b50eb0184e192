Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' The launcher's jobs, run as its user runs it: Launcher.exe under Mono with MONO_IOMAP=all, the
''' stand-in suite as the chosen program, and each test's own temporary folder as the temp folder
''' and as the home folder, where Mono's file dialog keeps its state.
''' </summary>
Public Class LaunchTests
    Implements IDisposable

    Private ReadOnly Here As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly LauncherProgram As String = Path.Combine(Here, "Launcher.exe")
    Private ReadOnly StandIn As String = Path.Combine(Here, "SuiteStandIn.exe")
    ' The launcher's own config file, the one place outside the test's folder that a test writes.
    Private ReadOnly ConfigPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles).TrimEnd("\"c) + "\PriviZo\pritaTor.cfg"
    Private ConfigCleared As Boolean
    Private SavedConfig As Byte()
    Private ReadOnly TempFolder As String = Path.Combine(Path.GetTempPath(), "launcher-test-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Started As New List(Of Process)

    Public Sub New()
        Directory.CreateDirectory(TempFolder)
    End Sub

    ''' <summary>
    ''' Starts a launcher test with no program remembered; Dispose puts back what was there.
    ''' </summary>
    Private Sub ClearConfig()
        Directory.CreateDirectory(Path.GetDirectoryName(ConfigPath))
        If File.Exists(ConfigPath) Then SavedConfig = File.ReadAllBytes(ConfigPath)
        File.Delete(ConfigPath)
        ConfigCleared = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p As Process In Started
            If Not p.HasExited Then p.Kill()
        Next
        If ConfigCleared Then File.Delete(ConfigPath)
        If SavedConfig IsNot Nothing Then File.WriteAllBytes(ConfigPath, SavedConfig)
        Directory.Delete(TempFolder, True)
    End Sub

    Private Function Start(ByVal program As String, ByVal arguments As String) As Process
        Dim info As New ProcessStartInfo(program, arguments)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables("TMPDIR") = TempFolder
        info.EnvironmentVariables("HOME") = TempFolder
        Dim p As Process = Process.Start(info)
        Started.Add(p)
        Return p
    End Function

    Private Function StartLauncher(ByVal argument As String) As Process
        Return Start("mono", """" & LauncherProgram & """ """ & argument & """")
    End Function

    Private Sub Remember(ByVal program As String)
        ClearConfig()
        Dim config As New Dictionary(Of String, String)
        config.Add("iphone", program)
        Assert.True(LauncherForm.Serialize(ConfigPath, config))
    End Sub

    ''' <summary>
    ''' Waits for a visible window named so, then gives xdotool each command. Message boxes are
    ''' found by their "OK" button and the file dialog by its "Open" button: xdotool reads the
    ''' Chinese titles garbled.
    ''' </summary>
    Private Sub Answer(ByVal name As String, ByVal ParamArray commands As String())
        Dim xdotool As Process = Process.Start("xdotool", "search --sync --onlyvisible --name ""^" & name & "$"" sleep 0.7")
        Assert.True(xdotool.WaitForExit(30000), "no window " & name)
        For Each command As String In commands
            Process.Start("xdotool", command).WaitForExit()
        Next
        Threading.Thread.Sleep(1000)
    End Sub

    ''' <summary>
    ''' What the stand-in printed once the launcher, which started it, has closed.
    ''' </summary>
    Private Shared Function Printed(ByVal launcher As Process) As String
        Assert.True(launcher.WaitForExit(30000), "the launcher is still open")
        Return launcher.StandardOutput.ReadToEnd().Trim()
    End Function

    <Fact>
    Public Sub RememberedProgramGetsTheArgumentAndStartsWithoutAsking()
        Remember(StandIn)
        ' The launcher writes the argument alone to a new .i file, starts the remembered stand-in
        ' (which prints and deletes that file) and closes, with no message or dialog in between.
        Assert.Matches(New Regex("^[0-9a-f]{32}\.i: hand me on$"), Printed(StartLauncher("hand me on")))
        Assert.Empty(Directory.GetFiles(Path.Combine(TempFolder, "91Share")))
    End Sub

    <Fact>
    Public Sub ProgramIsChosenCheckedAndRemembered()
        ClearConfig()
        Dim launcher As Process = StartLauncher("first")
        Answer("OK", "key Return")
        ' The launcher itself has no suite version: it is refused, and the dialog comes again.
        Answer("Open", "type """ & LauncherProgram & """", "key Return")
        Answer("OK", "key Return")
        Answer("OK", "key Return")
        Answer("Open", "type """ & StandIn & """", "key Return")
        Assert.Matches(New Regex("^[0-9a-f]{32}\.i: first$"), Printed(launcher))
        Assert.Equal(StandIn, LauncherForm.Deserialize(Of Dictionary(Of String, String))(ConfigPath)("iphone"))
    End Sub

    <Fact>
    Public Sub OlderRunningCopyIsEndedOnOkAndKeptOnCancel()
        ' A native program named like the suite, with no version, is an older unsupported copy.
        Dim oldCopy As String = Path.Combine(TempFolder, "iPhone PC Suite.exe")
        File.Copy("/bin/sleep", oldCopy)
        Dim running As Process = Start(oldCopy, "60")
        Remember(StandIn)
        Threading.Thread.Sleep(500)

        ' Cancel starts nothing and leaves the window open, until ESC closes it.
        Dim cancelled As Process = StartLauncher("not now")
        Answer("Cancel", "key Escape")
        Assert.False(cancelled.HasExited)
        Process.Start("xdotool", "key Escape").WaitForExit()
        Assert.Equal("", Printed(cancelled))
        Assert.False(running.HasExited)

        Dim launcher As Process = StartLauncher("newer")
        Answer("OK", "key Return")
        Assert.Contains(".i: newer", Printed(launcher))
        Assert.True(running.WaitForExit(5000))
    End Sub

    <Fact>
    Public Sub CheckFolderMakesEachMissingLevelOfARootedPath()
        Dim nested As String = Path.Combine(TempFolder, "a", "b") & "/"
        Assert.True(New Global.Launcher.My.MyApplication().CheckFolder(nested))
        Assert.True(Directory.Exists(nested))
    End Sub

    <Fact>
    Public Sub CheckVersionAcceptsTheSupportedVersionOnly()
        Dim application As New Global.Launcher.My.MyApplication()
        Assert.True(application.CheckVersion(StandIn))
        Assert.False(application.CheckVersion(LauncherProgram))
        Assert.False(application.CheckVersion("/bin/sleep"))
        Assert.False(application.CheckVersion(Path.Combine(TempFolder, "missing.exe")))
        ' Each suite has its own lowest version; the third suite's is empty and takes any.
        Assert.True(application.CheckVersion(LauncherProgram, Global.Launcher.My.MyApplication.sSupportVersion))
        Assert.False(application.CheckVersion(LauncherProgram, Global.Launcher.My.MyApplication.wSupportVersion))
    End Sub

    <Fact>
    Public Sub CompareVersionComparesNumberByNumber()
        Dim application As New Global.Launcher.My.MyApplication()
        Assert.Equal(0, application.CompareVersion("2.2.1.83", "2.2.1.83"))
        Assert.Equal(1, application.CompareVersion("2.3.0.0", "2.2.1.83"))
        Assert.Equal(1, application.CompareVersion("2.2.1.100", "2.2.1.83"))
        Assert.Equal(-1, application.CompareVersion("2.2.1.8", "2.2.1.83"))
        ' A missing number counts as 0, and an empty version compares equal.
        Assert.Equal(-1, application.CompareVersion("2.2", "2.2.1.83"))
        Assert.Equal(0, application.CompareVersion("", "2.2.1.83"))
    End Sub

    <Fact>
    Public Sub ConfigLetsOnlyStringDictionariesOut()
        Dim file As String = Path.Combine(TempFolder, "config")
        Dim config As New Dictionary(Of String, String)
        config.Add("iphone", "/some/suite.exe")
        Assert.True(LauncherForm.Serialize(file, config))
        Assert.Equal(config, LauncherForm.Deserialize(Of Dictionary(Of String, String))(file))

        Assert.True(LauncherForm.Serialize(file, New List(Of Integer)(New Integer() {1, 2})))
        Assert.Null(LauncherForm.Deserialize(Of Object)(file))
        Assert.Null(LauncherForm.Deserialize(Of Dictionary(Of String, String))(Path.Combine(TempFolder, "none")))
    End Sub

End Class
