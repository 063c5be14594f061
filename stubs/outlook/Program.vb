' Stand-in for Outlook, which can't be had here. It is not Outlook: run once, it leaves only
' what installing and first starting Outlook leaves for the cleaner to read. It writes the App
' Paths entry that points at its own folder, and registers and creates a SecureTemp folder for
' its own version. The cleaner reads the file version of this outlook.exe.
Imports System.IO
Imports Microsoft.Win32

Module Program
    Sub Main()
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        If Not folder.EndsWith(Path.DirectorySeparatorChar) Then folder &= Path.DirectorySeparatorChar
        ' A 32-bit Outlook on a 64-bit system is registered under Wow6432Node.
        Dim node As String = If(IntPtr.Size = 8, "Wow6432Node\", "")
        Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\" & node & "Microsoft\Windows\CurrentVersion\App Paths\OUTLOOK.EXE", "Path", folder)

        Dim ver As FileVersionInfo = FileVersionInfo.GetVersionInfo(Path.Combine(folder, "outlook.exe"))
        Dim security As String = "HKEY_CURRENT_USER\Software\Microsoft\Office\" & ver.FileMajorPart & ".0\Outlook\Security"
        Dim secureTemp As String = Registry.GetValue(security, "OutlookSecureTempFolder", Nothing)
        ' Outlook keeps the folder it made on its first start.
        If secureTemp Is Nothing OrElse Not Directory.Exists(secureTemp) Then
            Dim name As String = Path.GetRandomFileName().Substring(0, 8).ToUpperInvariant()
            secureTemp = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
                                      "Microsoft", "Windows", "INetCache", "Content.Outlook", name) & Path.DirectorySeparatorChar
            Directory.CreateDirectory(secureTemp)
            Registry.SetValue(security, "OutlookSecureTempFolder", secureTemp)
        End If
        Console.WriteLine(secureTemp)
    End Sub
End Module
