Imports System.Collections.ObjectModel
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

''' <summary>
''' Failures are reported through Err.Raise with runtime error numbers: 53 for file not found,
''' 76 for path not found, and 58 for file already exists.
''' </summary>
<VB6Object("Scripting.FileSystemObject")>
Public Class VB6FileSystemObject

    Private m_Drives As VB6Drives = Nothing

    ' Combines the strings text1 and text2 into a path name string and inserts a backslash between components of the path. 
    Public Function BuildPath(path As String, name As String) As String
        ' If name is rooted, path is discarded. For example, BuildPath("C:\a", "b") gives
        ' "C:\a\b", while BuildPath("C:\a", "D:\b") gives "D:\b".
        Return IO.Path.Combine(path, name)
    End Function

    ' Copies one or more files from one location to another. 
    Public Sub CopyFile(ByVal source As String, ByVal destination As String, Optional ByVal overWriteFiles As Boolean = True)
        Dim folderPath As String = ""
        Dim fileSpec As String = ""

        ' With wildcards, every matching file in that one folder (not its subfolders) is
        ' copied into destination, which is treated as a folder. No match raises error 53.
        If FsoHelpers.ContainsWildcards(source, folderPath, fileSpec) Then
            Dim col As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(folderPath, FileIO.SearchOption.SearchTopLevelOnly, fileSpec)
            If col.Count > 0 Then
                For Each file As String In col
                    IO.File.Copy(file, IO.Path.Combine(destination, IO.Path.GetFileName(file)), overWriteFiles)
                Next
            Else
                Err.Raise(53)
            End If
        Else
            ' Without wildcards, a folder destination gets the source file name appended. When
            ' overWriteFiles is False, File.Copy throws if the target exists.
            If FsoHelpers.IsFolder(destination) Then
                destination = IO.Path.Combine(destination, IO.Path.GetFileName(source))
            End If
            IO.File.Copy(source, destination, overWriteFiles)
        End If
    End Sub

    ' Recursively copies a folder from one location to another.
    Public Sub CopyFolder(ByVal source As String, ByVal destination As String, Optional ByVal overWriteFiles As Boolean = True)
        Dim folderPath As String = ""
        Dim folderSpec As String = ""

        If FsoHelpers.ContainsWildcards(source, folderPath, folderSpec) Then
            Dim col As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetDirectories(folderPath, FileIO.SearchOption.SearchTopLevelOnly, folderSpec)
            If col.Count > 0 Then
                ' The loop reuses folderPath, whose folder value is no longer needed once the
                ' matches are listed.
                For Each folderPath In col
                    Dim drive As String = IO.Path.GetPathRoot(folderPath)
                    Dim folderName As String = ""
                    FsoHelpers.ExtractPathAndFileName(folderPath, drive, folderName)

                    ' Each matching folder is copied recursively to destination\folderName. No
                    ' match raises error 76.
                    My.Computer.FileSystem.CopyDirectory(folderPath, IO.Path.Combine(destination, folderName), overWriteFiles)
                Next
            Else
                Err.Raise(76)
            End If
        Else
            ' Here destination is the new folder itself, not its parent, and the copy is
            ' recursive.
            My.Computer.FileSystem.CopyDirectory(source, destination, overWriteFiles)
        End If
    End Sub

    ' Creates a folder. 
    Public Function CreateFolder(path As String) As VB6Folder
        ' CreateDirectory succeeds silently on an existing folder, so error 58 has to be
        ' raised here.
        If IO.Directory.Exists(path) Then Err.Raise(58)
        IO.Directory.CreateDirectory(path)
        Return New VB6Folder(path)
    End Function

    ' Creates a specified file name and returns a VB6TextStream object that can be used to read from, or write to the file.
    Public Function CreateTextFile(fileName As String, Optional overwrite As Boolean = True, Optional unicode As Boolean = False) As VB6TextStream
        Dim ts As New VB6TextStream
        ts.CreateTextFile(fileName, overwrite, unicode)
        Return ts
    End Function

    ' Deletes a specified file. 
    Public Sub DeleteFile(fileSpec As String, Optional force As Boolean = False)
        Dim folderPath As String = ""
        Dim filespec2 As String = ""

        ' With wildcards, no match raises error 53, and force is passed to every deletion.
        If FsoHelpers.ContainsWildcards(fileSpec, folderPath, filespec2) Then
            Dim col As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(folderPath, FileIO.SearchOption.SearchTopLevelOnly, filespec2)
            If col.Count > 0 Then
                For Each file As String In col
                    FsoHelpers.DeleteFile(file, force)
                Next
            Else
                Err.Raise(53)
            End If
        Else
            FsoHelpers.DeleteFile(fileSpec, force)
        End If
    End Sub

    ' Deletes a specified folder and its contents. 
    Public Sub DeleteFolder(fileSpec As String, Optional force As Boolean = False)
        Dim folderPath As String = ""
        Dim folderSpec As String = ""

        ' With wildcards, no matching folder raises error 76.
        If FsoHelpers.ContainsWildcards(fileSpec, folderPath, folderSpec) Then
            Dim col As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetDirectories(folderPath, FileIO.SearchOption.SearchTopLevelOnly, folderSpec)
            If col.Count > 0 Then
                For Each folderPath In col
                    FsoHelpers.DeleteFolder(folderPath, force)
                Next
            Else
                Err.Raise(76)
            End If
        Else
            FsoHelpers.DeleteFolder(fileSpec, force)
        End If
    End Sub

    ' Returns a Boolean value that indicates whether a specified drive exists. 
    Public Function DriveExists(driveSpec As String) As Boolean
        ' GetLogicalDrives returns names in the form "C:\", so "c" and "c:" are normalised to
        ' match. Other lengths are compared as given, so "C:\Windows" returns False.
        Dim drive As String = driveSpec.ToUpper
        If drive.Length = 1 Then
            drive &= ":\"
        ElseIf drive.Length = 2 Then
            drive &= "\"
        End If
        Return Array.IndexOf(Of String)(Environment.GetLogicalDrives, drive) > -1
    End Function

    ' Returns the collection of all the VB6Drive objects on the computer.
    Public ReadOnly Property Drives() As VB6Drives
        Get
            ' The collection is created on first access and reused for the lifetime of this
            ' object.
            If m_Drives Is Nothing Then m_Drives = New VB6Drives
            Return m_Drives
        End Get
    End Property

    ' Returns a Boolean value that indicates whether a specified file exists. 
    Public Function FileExists(fileSpec As String) As Boolean
        Return IO.File.Exists(fileSpec)
    End Function

    ' Returns a Boolean value that indicates whether a specified folder exists. 
    Public Function FolderExists(folderSpec As String) As Boolean
        Return IO.Directory.Exists(folderSpec)
    End Function

    ' Returns a string containing the full path of the specified file.
    Public Function GetAbsolutePathName(path As String) As String
        ' The path is resolved against the current directory. For example, "a.txt" in
        ' "C:\work" gives "C:\work\a.txt".
        Return My.Computer.FileSystem.CombinePath(My.Computer.FileSystem.CurrentDirectory, path)
    End Function

    ' Returns a string containing the base name of the last component in a path, without its file extension.
    Public Function GetBaseName(path As String) As String
        Return IO.Path.GetFileNameWithoutExtension(path)
    End Function

    ' Returns a VB6Drive object corresponding to the drive in a specified path.
    Public Function GetDrive(driveSpec As String) As VB6Drive
        Return New VB6Drive(driveSpec)
    End Function

    ' Returns a string containing the drive name of a path.
    Public Function GetDriveName(path As String) As String
        ' Only the drive-letter form is recognised. For example, "c:\x" gives "C:", while a
        ' path starting with "\\" gives "".
        If path.Length >= 2 Then
            Dim result As String = path.Substring(0, 2)
            Return IIF(Of String)(result.EndsWith(":"), result.ToUpper, "")
        Else
            Return ""
        End If
    End Function

    ' Returns a string containing the file extension name for the last component in a path.
    Public Function GetExtensionName(path As String) As String
        Dim extension As String = IO.Path.GetExtension(path)
        ' GetExtension includes the dot, which is stripped here. For example, "a.b.txt" gives
        ' "txt" and "a" gives "".
        If extension.Length = 0 Then Return ""
        Return extension.Substring(1)
    End Function

    ' Returns a VB6File object corresponding to the file in a specified path.
    Public Function GetFile(filePath As String) As VB6File
        Return New VB6File(filePath)
    End Function

    ' Returns the name of the file or folder the last path component.
    Public Function GetFileName(path As String) As String
        Return IO.Path.GetFileName(path)
    End Function

    ' Returns the version number of a specified file.
    Public Function GetFileVersion(fileName As String) As String
        If IO.File.Exists(fileName) Then
            Dim info = FileVersionInfo.GetVersionInfo(fileName)
            Dim version As String = String.Format("{0}.{1}.{2}.{3}", info.FileMajorPart, info.FileMinorPart, info.FileBuildPart.ToString, info.FilePrivatePart.ToString)
            Return IIF(version = "0.0.0.0", "", version)
        Else
            Return ""
        End If
    End Function

    ' Returns a VB6Folder object corresponding to the folder in a specified path.
    Public Function GetFolder(folderPath As String) As VB6Folder
        Return New VB6Folder(folderPath)
    End Function

    ' Returns a string containing the name of the parent folder of the last component in a specified path.
    Public Function GetParentFolderName(path As String) As String
        Return My.Computer.FileSystem.GetParentPath(path)
    End Function

    ' Returns the specified special folder.
    Public Function GetSpecialFolder(SpecialFolder As Scripting.SpecialFolderConst) As VB6Folder
        Dim path As String = ""
        Select Case SpecialFolder
            Case Scripting.SpecialFolderConst.SystemFolder
                path = Environment.GetFolderPath(Environment.SpecialFolder.System)
            Case Scripting.SpecialFolderConst.TemporaryFolder
                path = My.Computer.FileSystem.SpecialDirectories.Temp
            Case Scripting.SpecialFolderConst.WindowsFolder
                ' The Windows folder is taken as the parent of the System folder. For example,
                ' "C:\Windows\System32" gives "C:\Windows".
                path = My.Computer.FileSystem.GetParentPath(Environment.GetFolderPath(Environment.SpecialFolder.System))
        End Select
        Return New VB6Folder(path)
    End Function

    ' Returns one of three streams: StdIn, StdOut, or StdErr.
    <VB6Annotation(WarningID:=VB6WarningID.FileSystemObject_GetStandardStream)>
    <Obsolete("GetStandardStream method isn't supported. This replacement property always returns Nothing. Use the System.Console class if you're authoring a console application.")>
    Public Function GetStandardStream(standardStreamType As Scripting.StandardStreamTypes, Optional unicode As Boolean = False) As VB6TextStream
        Return Nothing
    End Function

    ' Returns a randomly generated temporary file or folder name that is useful for performing operations that require a temporary file or folder.
    Public Function GetTempName() As String
        ' GetTempFileName creates an empty file in the temp folder. Only its name is returned,
        ' and the file is removed from disk.
        Dim tempFile As String = IO.Path.GetTempFileName
        IO.File.Delete(tempFile)
        Return IO.Path.GetFileName(tempFile)
    End Function

    ' [MoveFile(source, destination) equivalent]
    ' Moves one or more files from one location to another.
    Public Sub MoveFile(source As String, destination As String)
        Dim folderPath As String = ""
        Dim fileSpec As String = ""

        If FsoHelpers.ContainsWildcards(source, folderPath, fileSpec) Then
            Dim col As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(folderPath, FileIO.SearchOption.SearchTopLevelOnly, fileSpec)
            If col.Count > 0 Then
                For Each file As String In col
                    ' Matching files are moved into destination, which is treated as a folder.
                    ' File.Move throws if a file with that name already exists there.
                    IO.File.Move(file, IO.Path.Combine(destination, IO.Path.GetFileName(file)))
                Next
            Else
                Err.Raise(53)
            End If
        Else
            If FsoHelpers.IsFolder(destination) Then
                destination = IO.Path.Combine(destination, IO.Path.GetFileName(source))
            End If
            IO.File.Move(source, destination)
        End If
    End Sub

    ' [MoveFolder(source, destination) equivalent]
    ' Moves one or more folders from one location to another.
    Public Sub MoveFolder(source As String, destination As String)
        Dim folderPath As String = ""
        Dim folderSpec As String = ""

        If FsoHelpers.ContainsWildcards(source, folderPath, folderSpec) Then
            Dim col As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetDirectories(folderPath, FileIO.SearchOption.SearchTopLevelOnly, folderSpec)
            If col.Count > 0 Then
                For Each folderPath In col
                    Dim drive As String = IO.Path.GetPathRoot(folderPath)
                    Dim folderName As String = ""
                    FsoHelpers.ExtractPathAndFileName(folderPath, drive, folderName)

                    My.Computer.FileSystem.MoveDirectory(folderPath, IO.Path.Combine(destination, folderName))
                Next
            Else
                Err.Raise(76)
            End If
        Else
            ' An existing destination folder receives the source folder under its own name.
            ' Otherwise destination becomes the moved folder's new path.
            If Directory.Exists(destination) Then
                destination = Path.Combine(destination, New DirectoryInfo(source).Name)
            End If
            My.Computer.FileSystem.MoveDirectory(source, destination)
        End If
    End Sub

    ' Opens a specified file and returns a VB6TextStream object that can be used to read from, write to, or append to the file.
    Public Function OpenTextFile(fileName As String,
            Optional ioMode As Scripting.IOMode = Scripting.IOMode.ForReading,
            Optional create As Boolean = False,
            Optional format As Scripting.Tristate = Scripting.Tristate.TristateFalse) As VB6TextStream
        Dim ts As New VB6TextStream
        ts.OpenTextFile(fileName, ioMode, create, format)
        Return ts
    End Function

End Class
