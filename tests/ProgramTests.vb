Imports System.IO
Imports System.Threading
Imports Xunit

' Runs the program under Mono as a child on the tests' display, finds its windows and message
' boxes by their texts with xdotool and reads their texts through the clipboard with xclip. Every
' child gets its own HOME and MONO_REGISTRY_PATH, so no test touches the user's registry. The
' program is single-instance, so its tests stay in this one class and run one after another.
Public Class ProgramTests
    Implements IDisposable

    Private Const SizeMessage As String = "Emptying Outlook's SecureTemp folder will free up 5KB of space."
    Private ReadOnly home As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private program As Process

    Public Sub Dispose() Implements IDisposable.Dispose
        StopProgram()
        If Directory.Exists(home) Then Directory.Delete(home, True)
    End Sub

    Private Function Run(file As String, Optional args As String = "") As Process
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, file) & """ " & args)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.EnvironmentVariables("HOME") = home
        info.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(home, "machine")
        Return Process.Start(info)
    End Function

    ' Runs the Outlook stand-in, then puts 5000 bytes of files, one read-only in a subfolder, into
    ' the SecureTemp folder that it registered.
    Private Function InstallOutlook() As String
        Dim stub As Process = Run("outlook.exe")
        Dim folder As String = stub.StandardOutput.ReadLine()
        Assert.True(stub.WaitForExit(30000))
        Directory.CreateDirectory(Path.Combine(folder, "sub"))
        File.WriteAllBytes(Path.Combine(folder, "a.txt"), New Byte(2999) {})
        File.WriteAllBytes(Path.Combine(folder, "sub", "b.txt"), New Byte(1999) {})
        File.SetAttributes(Path.Combine(folder, "sub", "b.txt"), FileAttributes.ReadOnly)
        Return folder
    End Function

    Private Sub StartProgram(Optional args As String = "")
        program = Run("SecureTempFolderCleanerforOutloo.exe", args)
    End Sub

    Private Sub StopProgram()
        If program IsNot Nothing AndAlso Not program.HasExited Then
            program.Kill()
            program.WaitForExit(10000)
        End If
    End Sub

    Private Sub AssertProgramCloses()
        Assert.True(program.WaitForExit(20000))
        Assert.Equal(0, program.ExitCode)
    End Sub

    ' Runs a tool for at most 20 seconds and returns its exit code and output.
    Private Function Tool(command As String, ByRef output As String) As Integer
        Dim info As New ProcessStartInfo("timeout", "20 " & command)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using child As Process = Process.Start(info)
            output = child.StandardOutput.ReadToEnd()
            child.WaitForExit()
            Return child.ExitCode
        End Using
    End Function

    Private Sub XDoTool(args As String)
        Dim output As String = Nothing
        Assert.Equal(0, Tool("xdotool " & args, output))
    End Sub

    ' Waits for a window whose name matches the pattern (xdotool ignores case).
    Private Sub WaitFor(pattern As String)
        XDoTool("search --sync --onlyvisible --limit 1 --name """ & pattern & """")
    End Sub

    Private Sub Click(pattern As String)
        XDoTool("search --sync --onlyvisible --limit 1 --name """ & pattern & """ mousemove --window %1 5 5 click 1")
    End Sub

    Private Sub SelectFolderBox()
        XDoTool("search --sync --onlyvisible --limit 1 --name ""^OutlookTempCleaner$"" mousemove --window %1 100 60 click 1 key ctrl+a")
    End Sub

    ' Presses Ctrl+C in the focused window until the clipboard holds the expected text.
    Private Sub AssertCopied(expected As String)
        Dim text As String = ""
        For attempt As Integer = 1 To 20
            XDoTool("key ctrl+c")
            Tool("xclip -o -selection clipboard", text)
            If text.Contains(expected) Then Return
            Thread.Sleep(250)
        Next
        Assert.Contains(expected, text)
    End Sub

    Private Sub AssertEmptied(folder As String)
        For attempt As Integer = 1 To 40
            If Directory.GetFileSystemEntries(folder).Length = 0 Then Exit For
            Thread.Sleep(250)
        Next
        Assert.Empty(Directory.GetFileSystemEntries(folder))
    End Sub

    <Fact>
    Public Sub StartShowsTheOutlookVersionAndTheSecureTempFolder()
        Dim folder As String = InstallOutlook()
        StartProgram()
        WaitFor("^You are running Outlook 2013\.$")
        SelectFolderBox()
        AssertCopied(folder)
    End Sub

    <Fact>
    Public Sub StartWithNothingRegisteredSaysSo()
        StartProgram()
        WaitFor("^Sorry, I could not determine your Outlook Version$")
        SelectFolderBox()
        AssertCopied("Could not locate the SecureTemp folder")
    End Sub

    <Fact>
    Public Sub EmptyFolderButtonAndSwitchEmptyTheFolder()
        Dim folder As String = InstallOutlook()
        StartProgram()
        Click("^Empty Folder$")
        Click("^OK$")
        AssertEmptied(folder)
        StopProgram()

        InstallOutlook()
        StartProgram("-emptyfolder")
        AssertProgramCloses()
        AssertEmptied(folder)
    End Sub

    <Fact>
    Public Sub FolderSizeButtonAndSwitchReportTheSize()
        InstallOutlook()
        StartProgram()
        Click("^Folder Size$")
        WaitFor("^OK$")
        AssertCopied(SizeMessage)
        StopProgram()

        StartProgram("-foldersize")
        WaitFor("^OK$")
        AssertCopied(SizeMessage)
        XDoTool("key Return")
        AssertProgramCloses()
    End Sub

    <Theory>
    <InlineData("-?", "^Help - OutlookTempCleaner$")>
    <InlineData("-nonsense", "^Invalid argument - OutlookTempCleaner$")>
    Public Sub HelpAndUnknownSwitchShowTheirBoxThenClose(switch As String, title As String)
        StartProgram(switch)
        WaitFor(title)
        XDoTool("key Return")
        AssertProgramCloses()
    End Sub
End Class
