Imports System.IO

Module FilesAndFolders
    ''' <summary>
    ''' Deletes all the files and folders in the given directory.
    ''' </summary>
    ''' <param name="AsDirectoryName">Directory to be purged</param>
    ''' <param name="AbDeleteSubDirectories">Set to True to delete all subdirectories</param>
    ''' <param name="AbDeleteFolders">Set to True to delete all subdirectories as well as files and Set to False to delete only files</param>
    ''' <returns>True if a file could not be deleted, otherwise False</returns>
    Public Function RecursiveDeleteDirectory(ByVal AsDirectoryName As String, ByVal AbDeleteSubDirectories As Boolean, ByVal AbDeleteFolders As Boolean)
        'Purpose:   Deletes directories and files in the given directory.
        'Input:     AsDirectoryName. Path of the directory intended to be purged
        'Input:     AbDeleteSubDirectories. Set to True to delete all subdirectories
        'Input:     AbDeleteFolders. Delete all subdirectories as well as files if its value True and delete only files if its value False
        'Output:    Returns True if a file could not be deleted, otherwise False
        Dim lbError As Boolean
        Dim lsSubDirectory As String
        Dim lsFileName As String

        lbError = False

        If AbDeleteSubDirectories = True Then
            For Each lsSubDirectory In Directory.GetDirectories(AsDirectoryName)
                Try
                    Call RecursiveDeleteDirectory(lsSubDirectory, True, AbDeleteFolders)
                    ' Directory.Delete without the recursive flag removes only an empty folder, so it
                    ' relies on the call above having emptied it. A file left inside makes it throw.
                    If (AbDeleteFolders = True) Then Call Directory.Delete(lsSubDirectory)
                Catch ex As Exception
                    lbError = True
                End Try
            Next
        End If

        For Each lsFileName In Directory.GetFiles(AsDirectoryName)
            Dim lFileInfo As System.IO.FileInfo
            lFileInfo = My.Computer.FileSystem.GetFileInfo(lsFileName)
            ' File.Delete refuses read-only files, so the flag is cleared first.
            If lFileInfo.IsReadOnly = True Then lFileInfo.IsReadOnly = False
            Try
                Call System.IO.File.Delete(lsFileName)
            Catch ex As Exception
                lbError = True
            End Try
        Next

        Return lbError
    End Function

    Function GetFolderSize(ByVal DirPath As String, Optional ByVal IncludeSubFolders As Boolean = True) As Long
        ' VARIABLES
        Dim lFolderSize As Long

        Dim dirInfo As System.IO.DirectoryInfo

        Dim fInfo As IO.FileInfo
        Dim dInfo As IO.DirectoryInfo

        lFolderSize = 0
        dirInfo = New System.IO.DirectoryInfo(DirPath)

        ' Any exception stops the count, and the partial total so far is returned.
        Try

            ' ### FILES
            For Each fInfo In dirInfo.GetFiles()
                lFolderSize += fInfo.Length
            Next

            ' ### FOLDERS
            If IncludeSubFolders Then
                For Each dInfo In dirInfo.GetDirectories()
                    ' Omitting IncludeSubFolders passes True, which matches, because this loop
                    ' runs only when it is True.
                    lFolderSize += GetFolderSize(dInfo.FullName)
                Next
            End If


        Catch ex As Exception
        End Try

        Return lFolderSize

    End Function

End Module
