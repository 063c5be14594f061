' Locates Outlook's SecureTemp attachment folder and lets the user view its path, open it, measure
' its size or empty it, through buttons or command-line switches. On load, the form reads the file
' version of outlook.exe from the install path found in the registry and reduces it to a short
' major version string kept in the Version field. SecureTempLocation uses that field to build the
' per-user Office registry key that holds the folder path, so the version check must run before
' any folder action. Deletion and size calculation are handed to FilesAndFolders, and each action
' reads the folder path from the registry again when it runs.
Imports Microsoft.Win32


Public Class Form1
    ''' <summary>
    ''' Holds the full file version of outlook.exe until DetermineOutlookVersion trims it to a major
    ''' version such as "15.0", which SecureTempLocation then inserts into the Office registry path.
    ''' </summary>
    Dim Version As String

    'Check the outlook version
    Private Sub DetermineOutlookVersion()
        Try
            Dim ver As FileVersionInfo
            ' The registry Path value is joined directly to "outlook.exe", so that path must end
            ' with a separator. A missing value or file makes GetVersionInfo throw, and the Catch
            ' below reports the failure on the label.
            ver = FileVersionInfo.GetVersionInfo(DetermineOutlookPath() & "outlook.exe")
            Version = ver.FileVersion
            Dim formattedversion As String = Nothing
            ' Select Case True runs the first case whose prefix test holds, so "16.0" is tested
            ' before shorter prefixes and "8.5" before "8.0". For example, "15.0.4420.1017"
            ' becomes Version "15.0". If no prefix matches, Version keeps the full file version
            ' and the label shows no product name.
            Select Case True
                Case Version.StartsWith("16.0")
                    formattedversion = "Outlook 16 BETA"
                    Version = "16.0"
                Case Version.StartsWith("15.0")
                    formattedversion = "Outlook 2013"
                    Version = "15.0"
                Case Version.StartsWith("14")
                    formattedversion = "Outlook 2010"
                    Version = "14.0"
                Case Version.StartsWith("12")
                    formattedversion = "Outlook 2007"
                    Version = "12.0"
                Case Version.StartsWith("11")
                    formattedversion = "Outlook 2003"
                    Version = "11.0"
                Case Version.StartsWith("10")
                    formattedversion = "Outlook 2002/XP"
                    Version = "10.0"
                Case Version.StartsWith("9")
                    formattedversion = "Outlook 2000"
                    Version = "9.0"
                Case Version.StartsWith("8.5")
                    formattedversion = "Outlook 98"
                    Version = "8.5"
                Case Version.StartsWith("8.0")
                    formattedversion = "Outlook 97"
                    Version = "8.0"
            End Select
            lblFamily.Text = "You are running " & formattedversion & "."
        Catch ex As Exception
            lblFamily.Text = "Sorry, I could not determine your Outlook Version"
        End Try
    End Sub
    'Determine the install location
    Public Shared Function DetermineOutlookPath()
        'Not 100% reliable, registry entry cannot be found on every machine
        Dim RegistryPath As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\" & regkey32vs64() & "\Microsoft\Windows\CurrentVersion\App Paths\OUTLOOK.EXE", "Path", False)
        ' When the Path value is missing, GetValue returns its False default, which becomes the
        ' string "False" here, and the later GetVersionInfo call fails and is caught.
        Return RegistryPath
    End Function
    Public Shared Function IsRunningOnWin64() As Boolean
        ' A pointer size of 8 bytes means the current process runs as 64-bit.
        Return (IntPtr.Size = 8)
    End Function
    ''' <summary>
    ''' Returns the segment inserted after SOFTWARE\ in DetermineOutlookPath, chosen by the bitness
    ''' of the running process.
    ''' </summary>
    Public Shared Function regkey32vs64() As String
        If IsRunningOnWin64() Then
            Return "Wow6432Node"
        Else
            Return ""
        End If
    End Function

    'Empty secure temp folder
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Dim Prompt As String = "Continuing will permanently delete all files from the SecureTemp folder."
            Dim Response As MsgBoxResult
            ' DefaultButton2 makes Cancel the default button, so pressing Enter does not start the
            ' deletion.
            Response = MsgBox(Prompt, MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Delete files?")

            If Response = vbOK Then            ' User chose OK.
                'recursively delete the secure temp folder 
                Dim err As Boolean = FilesAndFolders.RecursiveDeleteDirectory(SecureTempLocation, True, True)
                ' A True result from RecursiveDeleteDirectory is treated as a failed deletion, and
                ' exceptions go to the Catch below, which shows the same message.
                If err = True Then
                    MsgBox("Error: Could not delete all files. Makes sure you don't have any files open.", MsgBoxStyle.Critical, "Clear SecureTemp")
                End If
            End If
        Catch ex As Exception
            MsgBox("Error: Could not delete all files. Makes sure you don't have any files open.", MsgBoxStyle.Critical, "Clear SecureTemp")
        End Try
    End Sub


    'Determine location of the secure temp folder
    Private Function SecureTempLocation() As String
        ' Depends on Version having been set by DetermineOutlookVersion. A missing value yields
        ' the string "False" and a missing key yields Nothing, the two results Form1_Load checks
        ' for.
        Dim SecureTempPath As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\" & Version & "\Outlook\Security", "OutlookSecureTempFolder", False)

        Return SecureTempPath
    End Function

    'Open secure temp folder
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Shares OpenFolder with the -openfolder switch.
        OpenFolder()
    End Sub

    ''' <summary>
    ''' The version lookup must come first because it fills Version before SecureTempLocation reads
    ''' the registry. Each recognised switch performs its action and then calls Close, and an
    ''' unrecognised switch shows the help text before closing.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Check the outlook version before doing anything else
        DetermineOutlookVersion()
        Dim value As String = SecureTempLocation()

        'Check if there are any commandline arguments
        If Environment.GetCommandLineArgs.Length > 0 Then
            Dim helptext As String = "Valid arguments are:" & vbCrLf & vbCrLf & _
                                     "-emptyfolder" & vbCrLf & _
                                     vbTab & "Empties the SecureTemp folder without interaction." & vbCrLf & vbCrLf & _
                                     "-clearfolder" & vbCrLf & _
                                     vbTab & "Same as -emptyfolder. Added for backward compatibility." & vbCrLf & vbCrLf & _
                                     "-openfolder" & vbCrLf & _
                                     vbTab & "Opens the SecureTemp folder." & vbCrLf & vbCrLf & _
                                     "-foldersize" & vbCrLf & _
                                     vbTab & "Displays the folder size of the SecureTemp folder."


            ' My.Application.CommandLineArgs excludes the executable name, so when no switches are
            ' given the loop body never runs and the form stays open.
            For Each s As String In My.Application.CommandLineArgs
                Select Case s
                    Case "-?"
                        'Show help
                        MsgBox(helptext, MsgBoxStyle.Information, "Help - OutlookTempCleaner")
                        Me.Close()
                    Case "-foldersize"
                        FolderSize()
                        Me.Close()
                    Case "-openfolder"
                        OpenFolder()
                        Me.Close()
                    Case "-clearfolder", "-emptyfolder"
                        Try
                            ' Errors during silent emptying are swallowed, so a command-line run
                            ' ends without any dialog.
                            FilesAndFolders.RecursiveDeleteDirectory(SecureTempLocation, True, True)
                        Catch ex As Exception
                        End Try
                        Me.Close()
                    Case Else
                        'The specified argument is invalid
                        Dim message As String = "Invalid argument specified." & vbCrLf & vbCrLf
                        MsgBox(message & helptext, MsgBoxStyle.Information, "Invalid argument - OutlookTempCleaner")
                        Me.Close()
                End Select
            Next

        End If

        ' Disables all three folder buttons when the path lookup failed. "False" is the converted
        ' default for a missing value, and the empty-string comparison also matches Nothing for a
        ' missing key.
        If value = "False" OrElse value = "" Then
            txtFolderSecureTemp.Text = "Could not locate the SecureTemp folder"
            Button1.Enabled = False
            Button2.Enabled = False
            Button3.Enabled = False
        Else
            txtFolderSecureTemp.Text = value
        End If

    End Sub

    'Open web page
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Any failure to launch the web page is reported in a message box instead of being thrown.
        Try
            System.Diagnostics.Process.Start("http://www.mailhelp.example")
        Catch ex As Exception
            MsgBox("Error: Could not open the web page.", MsgBoxStyle.Critical, "Open web page")
        End Try

    End Sub

    'Get folder size of the secure temp folder
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Produces the same report as the -foldersize switch.
        FolderSize()
    End Sub

    'Open the secure temp folder
    Private Sub OpenFolder()
        Try
            ' Passing a directory path to Process.Start opens it in the shell's file browser, and
            ' a failed lookup result makes this throw into the Catch.
            System.Diagnostics.Process.Start(SecureTempLocation)
        Catch ex As Exception
            MsgBox("Error: Could not open the SecureTemp folder.", MsgBoxStyle.Critical, "Open SecureTemp folder")
        End Try
    End Sub

    'Get folder size
    Private Sub FolderSize()
        Dim bytes As Long = FilesAndFolders.GetFolderSize(SecureTempLocation, True)
        Dim size As String = "0KB"

        ' Sizes below 1048576 bytes are shown in KB and larger ones in MB. The division yields a
        ' Double and CLng rounds half to even, so 524800 bytes gives 512.5 and shows 512KB, while
        ' 1572864 bytes gives 1.5 and shows 2MB.
        If bytes < 1048576 Then
            Dim kb As Long = CLng(bytes / 1024)
            size = CStr(kb) & "KB"
        Else
            Dim mb As Long = CLng(bytes / 1048576)
            size = CStr(mb) & "MB"
        End If

        MsgBox("Emptying Outlook's SecureTemp folder will free up " & size & " of space.", MsgBoxStyle.Information, "Folder size")
    End Sub

End Class
