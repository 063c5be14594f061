Imports System.IO
Imports SecureTempFolder_Cleaner_for_Outlook
Imports Xunit

''' <summary>
''' Tests the FilesAndFolders delete and size routines against a throwaway tree. xUnit builds a new
''' instance for each test, so the constructor gives every test a fresh tree, and Dispose removes it
''' afterwards.
''' </summary>
Public Class FilesAndFoldersTests
    Implements IDisposable

    ''' <summary>
    ''' A random name keeps parallel or repeated runs from sharing or clashing over the same tree.
    ''' </summary>
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    ' root holds top.txt (100 bytes, read-only) and sub/inner/deep.txt (250 bytes).
    Public Sub New()
        Directory.CreateDirectory(Path.Combine(root, "sub", "inner"))
        File.WriteAllBytes(Path.Combine(root, "top.txt"), New Byte(99) {})
        File.WriteAllBytes(Path.Combine(root, "sub", "inner", "deep.txt"), New Byte(249) {})
        ' Making top.txt read-only means the delete tests must also remove a file that has that
        ' attribute.
        File.SetAttributes(Path.Combine(root, "top.txt"), FileAttributes.ReadOnly)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(root) Then Directory.Delete(root, True)
    End Sub

    <Fact>
    Public Sub RecursiveDeleteDirectoryEmptiesTheWholeTreeAndKeepsTheFolder()
        ' False is returned because nothing in the tree resisted deletion.
        Assert.False(FilesAndFolders.RecursiveDeleteDirectory(root, True, True))
        Assert.True(Directory.Exists(root))
        Assert.Empty(Directory.GetFileSystemEntries(root))
    End Sub

    <Fact>
    Public Sub RecursiveDeleteDirectoryKeepsWhatItIsNotAskedToDelete()
        ' With these flags only the top-level top.txt goes, and the nested deep.txt stays.
        FilesAndFolders.RecursiveDeleteDirectory(root, False, True)
        Assert.False(File.Exists(Path.Combine(root, "top.txt")))
        Assert.True(File.Exists(Path.Combine(root, "sub", "inner", "deep.txt")))

        ' These flags remove every file at any depth but leave the folders standing.
        FilesAndFolders.RecursiveDeleteDirectory(root, True, False)
        Assert.Empty(Directory.GetFiles(root, "*", SearchOption.AllDirectories))
        Assert.True(Directory.Exists(Path.Combine(root, "sub", "inner")))
    End Sub

    ' An immutable file (chattr +i) is the locked file here: even root cannot delete it.
    <Fact>
    Public Sub RecursiveDeleteDirectoryGoesOnPastALockedFileAndReportsIt()
        Dim Locked As String = Path.Combine(root, "locked", "in use.txt")
        Directory.CreateDirectory(Path.GetDirectoryName(Locked))
        File.WriteAllText(Locked, "")
        ' WaitForExit makes sure the flag is set before the delete runs.
        Process.Start("chattr", "+i """ & Locked & """").WaitForExit()
        Try
            ' True reports that something, here the locked file, could not be deleted.
            Assert.True(FilesAndFolders.RecursiveDeleteDirectory(root, True, True))
            Assert.False(File.Exists(Path.Combine(root, "top.txt")))
            Assert.False(Directory.Exists(Path.Combine(root, "sub")))
        Finally
            ' Clearing the flag in Finally lets Dispose delete the tree even if an assertion
            ' failed.
            Process.Start("chattr", "-i """ & Locked & """").WaitForExit()
        End Try
    End Sub

    <Fact>
    Public Sub GetFolderSizeCountsSubfoldersOnlyWhenAsked()
        ' 100 + 250 = 350 when subfolders count, 100 for top.txt alone, and 0 for a folder that
        ' does not exist.
        Assert.Equal(350L, FilesAndFolders.GetFolderSize(root))
        Assert.Equal(100L, FilesAndFolders.GetFolderSize(root, False))
        Assert.Equal(0L, FilesAndFolders.GetFolderSize(Path.Combine(root, "missing")))
    End Sub
End Class
