Imports System.IO

''' <summary>
''' A drive of the FileSystemObject: on this system, a mounted volume.
''' </summary>
<VB6Object("Scripting.Drive", DefaultMember:="Path")>
Public Class VB6Drive

    ''' <summary>
    ''' Every property below reads through this one DriveInfo; the class keeps no values of its own.
    ''' </summary>
    Private ReadOnly m_Info As DriveInfo

    ''' <summary>
    ''' driveSpec goes straight to DriveInfo; VB6Drives passes each DriveInfo.Name, such as "C:\" on
    ''' Windows or "/" on Unix-like systems.
    ''' </summary>
    Friend Sub New(ByVal driveSpec As String)
        m_Info = New DriveInfo(driveSpec)
    End Sub

    Public ReadOnly Property Path As String
        Get
            ' The root name ends in a separator, which is dropped: "C:\" gives "C:", and "/" gives
            ' an empty string.
            Return m_Info.Name.TrimEnd(IO.Path.DirectorySeparatorChar)
        End Get
    End Property

    Public ReadOnly Property DriveLetter As String
        Get
            ' A letter is given only when the second character is a colon: "C:\" gives "C", while
            ' "/" or "/mnt/data/" gives an empty string.
            Return If(m_Info.Name.Length >= 2 AndAlso m_Info.Name(1) = ":"c, m_Info.Name.Substring(0, 1), "")
        End Get
    End Property

    Public ReadOnly Property RootFolder As VB6Folder
        Get
            ' A new VB6Folder is built on each get, and its constructor raises error 76 when the
            ' root directory is missing.
            Return New VB6Folder(m_Info.RootDirectory.FullName)
        End Get
    End Property

    Public ReadOnly Property IsReady As Boolean
        Get
            Return m_Info.IsReady
        End Get
    End Property

    ''' <summary>
    ''' DriveInfo throws when the drive isn't ready, so callers check IsReady before reading this or
    ''' the other sizes and format.
    ''' </summary>
    Public ReadOnly Property TotalSize As Double
        Get
            Return m_Info.TotalSize
        End Get
    End Property

    Public ReadOnly Property FreeSpace As Double
        Get
            Return m_Info.TotalFreeSpace
        End Get
    End Property

    ''' <summary>
    ''' AvailableFreeSpace takes the current user's disk quota into account, so it can be smaller
    ''' than FreeSpace.
    ''' </summary>
    Public ReadOnly Property AvailableSpace As Double
        Get
            Return m_Info.AvailableFreeSpace
        End Get
    End Property

    Public ReadOnly Property FileSystem As String
        Get
            Return m_Info.DriveFormat
        End Get
    End Property

    Public ReadOnly Property VolumeName As String
        Get
            Return m_Info.VolumeLabel
        End Get
    End Property

End Class

''' <summary>
''' The drives of the FileSystemObject, by path.
''' </summary>
<VB6Object("Scripting.Drives", DefaultMember:="Item")>
Public Class VB6Drives
    Inherits VB6CaseInsensitiveReadOnlyCollection(Of VB6Drive)

    ''' <summary>
    ''' There is one VB6Drive per DriveInfo, keyed by its Path without the trailing separator, so
    ''' the key for "C:\" is "C:".
    ''' </summary>
    Friend Sub New()
        For Each info As DriveInfo In DriveInfo.GetDrives()
            Dim drive As New VB6Drive(info.Name)
            MyBase.Add(drive.Path, drive)
        Next
    End Sub

End Class

''' <summary>
''' What a file and a folder of the FileSystemObject share: names, dates, attributes, the
''' parent folder, and Delete, Copy and Move.
''' </summary>
Public MustInherit Class VB6FileSystemItem

    ''' <summary>
    ''' VB6File casts this to FileInfo and VB6Folder casts it to DirectoryInfo; the casts hold
    ''' because each constructor builds only its own kind.
    ''' </summary>
    Protected ReadOnly Info As FileSystemInfo

    Protected Sub New(ByVal info As FileSystemInfo)
        ' A missing file raises 53 (file not found) and a missing folder raises 76 (path not
        ' found), so an item can only be made for a path that existed at that moment.
        If Not info.Exists Then Err.Raise(If(TypeOf info Is FileInfo, 53, 76))
        Me.Info = info
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return Info.Name
        End Get
    End Property

    Public ReadOnly Property Path As String
        Get
            Return Info.FullName
        End Get
    End Property

    ''' <summary>
    ''' These are local times, from FileSystemInfo's non-Utc properties.
    ''' </summary>
    Public ReadOnly Property DateCreated As Date
        Get
            Return Info.CreationTime
        End Get
    End Property

    Public ReadOnly Property DateLastModified As Date
        Get
            Return Info.LastWriteTime
        End Get
    End Property

    Public ReadOnly Property DateLastAccessed As Date
        Get
            Return Info.LastAccessTime
        End Get
    End Property

    Public Property Attributes As FileAttribute
        Get
            ' Only the bits 1 to 32 are kept, which include ReadOnly, Hidden, System, Directory
            ' and Archive; a read-only compressed file (2049) reads as 1.
            Return CType(Info.Attributes And &H3F, FileAttribute)
        End Get
        Set(ByVal value As FileAttribute)
            ' No mask is applied here, so every bit the caller gives is passed on to the file
            ' system.
            Info.Attributes = CType(value, FileAttributes)
        End Set
    End Property

    Public ReadOnly Property ParentFolder As VB6Folder
        Get
            ' The trailing separator is trimmed so that "C:\data\" gives "C:\" and not "C:\data";
            ' for a root, GetDirectoryName returns Nothing and so does ParentFolder.
            Dim parent As String = IO.Path.GetDirectoryName(Info.FullName.TrimEnd(IO.Path.DirectorySeparatorChar))
            Return If(parent Is Nothing, Nothing, New VB6Folder(parent))
        End Get
    End Property

    ''' <summary>
    ''' Each subclass passes its own full Path as the source, either to FsoHelpers or to a new
    ''' VB6FileSystemObject.
    ''' </summary>
    Public MustOverride Sub Delete(Optional ByVal force As Boolean = False)
    Public MustOverride Sub Copy(ByVal destination As String, Optional ByVal overWriteFiles As Boolean = True)
    Public MustOverride Sub Move(ByVal destination As String)

End Class

<VB6Object("Scripting.File", DefaultMember:="Path")>
Public Class VB6File
    Inherits VB6FileSystemItem

    Friend Sub New(ByVal filePath As String)
        MyBase.New(New FileInfo(filePath))
    End Sub

    Public ReadOnly Property Size As Double
        Get
            Return CType(Info, FileInfo).Length
        End Get
    End Property

    Public Overrides Sub Delete(Optional ByVal force As Boolean = False)
        ' Raises 53 if the file has vanished since this object was made, and 70 if it is read-only
        ' and force is not set.
        FsoHelpers.DeleteFile(Path, force)
    End Sub

    Public Overrides Sub Copy(ByVal destination As String, Optional ByVal overWriteFiles As Boolean = True)
        ' A new VB6FileSystemObject is made on each call, so copying follows the same rules as
        ' CopyFile; destination is passed unchanged.
        Dim fso As New VB6FileSystemObject()
        fso.CopyFile(Path, destination, overWriteFiles)
    End Sub

    Public Overrides Sub Move(ByVal destination As String)
        Dim fso As New VB6FileSystemObject()
        fso.MoveFile(Path, destination)
    End Sub

    ''' <summary>
    ''' By default the file opens for reading, as ASCII (TristateFalse).
    ''' </summary>
    Public Function OpenAsTextStream(Optional ByVal ioMode As Scripting.IOMode = Scripting.IOMode.ForReading, Optional ByVal format As Scripting.Tristate = Scripting.Tristate.TristateFalse) As VB6TextStream
        Dim ts As New VB6TextStream()
        ts.OpenTextFile(Path, ioMode, False, format)
        Return ts
    End Function

End Class

<VB6Object("Scripting.Folder", DefaultMember:="Path")>
Public Class VB6Folder
    Inherits VB6FileSystemItem

    Friend Sub New(ByVal folderPath As String)
        MyBase.New(New DirectoryInfo(folderPath))
    End Sub

    Public ReadOnly Property IsRootFolder As Boolean
        Get
            ' Parent is Nothing only for a root such as "C:\" or "/".
            Return CType(Info, DirectoryInfo).Parent Is Nothing
        End Get
    End Property

    ''' <summary>
    ''' The bytes of all the files in the folder and its subfolders.
    ''' </summary>
    Public ReadOnly Property Size As Double
        Get
            ' The whole tree is walked on every get. Each Length is turned into a Double before
            ' summing, so a large total cannot overflow a Long, and an empty folder gives 0.
            Return CType(Info, DirectoryInfo).GetFiles("*", SearchOption.AllDirectories).Sum(Function(f) CDbl(f.Length))
        End Get
    End Property

    Public ReadOnly Property SubFolders As VB6Folders
        Get
            ' A new collection is built on every get: a snapshot of the folder at that moment.
            Return New VB6Folders(Path)
        End Get
    End Property

    Public ReadOnly Property Files As VB6Files
        Get
            Return New VB6Files(Path)
        End Get
    End Property

    Public Function CreateTextFile(ByVal fileName As String, Optional ByVal overwrite As Boolean = True, Optional ByVal unicode As Boolean = False) As VB6TextStream
        Dim fso As New VB6FileSystemObject()
        ' fileName is joined to this folder's path; a rooted fileName replaces the folder, as
        ' Path.Combine does.
        Return fso.CreateTextFile(IO.Path.Combine(Path, fileName), overwrite, unicode)
    End Function

    Public Overrides Sub Delete(Optional ByVal force As Boolean = False)
        ' Deletes the whole tree, subfolders included.
        FsoHelpers.DeleteFolder(Path, force)
    End Sub

    Public Overrides Sub Copy(ByVal destination As String, Optional ByVal overWriteFiles As Boolean = True)
        Dim fso As New VB6FileSystemObject()
        fso.CopyFolder(Path, destination, overWriteFiles)
    End Sub

    Public Overrides Sub Move(ByVal destination As String)
        Dim fso As New VB6FileSystemObject()
        fso.MoveFolder(Path, destination)
    End Sub

End Class

''' <summary>
''' The files of a folder, by name.
''' </summary>
<VB6Object("Scripting.Files", DefaultMember:="Item")>
Public Class VB6Files
    Inherits VB6CaseInsensitiveReadOnlyCollection(Of VB6File)

    Friend Sub New(ByVal folderPath As String)
        ' Lists only the files directly in the folder, keyed by bare name; a file deleted between
        ' listing and construction makes VB6File raise 53.
        For Each fileName As String In Directory.GetFiles(folderPath)
            MyBase.Add(Path.GetFileName(fileName), New VB6File(fileName))
        Next
    End Sub

End Class

''' <summary>
''' The wildcard, path and deletion rules the FileSystemObject's methods share.
''' </summary>
Friend NotInheritable Class FsoHelpers

    ''' <summary>
    ''' The constructor is private because the class has only shared members.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' True when the last part of a path holds * or ?; folderPath and fileSpec get its two parts.
    ''' </summary>
    Friend Shared Function ContainsWildcards(ByVal spec As String, ByRef folderPath As String, ByRef fileSpec As String) As Boolean
        ' "C:\data\*.txt" gives "C:\data", "*.txt" and True; "report.txt" has no folder part, so
        ' folderPath becomes the current directory and the result is False.
        ExtractPathAndFileName(spec, folderPath, fileSpec)
        If folderPath = "" Then folderPath = Directory.GetCurrentDirectory()
        ' Only the last part is tested, so wildcards in the folder part are not reported.
        Return fileSpec.IndexOfAny({"*"c, "?"c}) >= 0
    End Function

    ''' <summary>
    ''' Splits a path into its folder and its last part.
    ''' </summary>
    Friend Shared Sub ExtractPathAndFileName(ByVal fullPath As String, ByRef folderPath As String, ByRef name As String)
        ' Trailing separators of both kinds are removed first, so "C:\data\" splits into "C:\" and
        ' "data" rather than "C:\data" and an empty name.
        Dim trimmed As String = fullPath.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
        folderPath = If(Path.GetDirectoryName(trimmed), "")
        name = Path.GetFileName(trimmed)
    End Sub

    ''' <summary>
    ''' True only for an existing directory; a file or a missing path gives False.
    ''' </summary>
    Friend Shared Function IsFolder(ByVal path As String) As Boolean
        Return Directory.Exists(path)
    End Function

    ''' <summary>
    ''' Deletes a file: error 53 when there is none, 70 when it is read-only and force isn't set.
    ''' </summary>
    Friend Shared Sub DeleteFile(ByVal fileName As String, ByVal force As Boolean)
        If Not File.Exists(fileName) Then Err.Raise(53)
        Dim info As New FileInfo(fileName)
        ' On Windows, deleting a read-only file fails, so with force the flag is cleared before
        ' Delete.
        If info.IsReadOnly Then
            If Not force Then Err.Raise(70)
            info.IsReadOnly = False
        End If
        info.Delete()
    End Sub

    ''' <summary>
    ''' Deletes a folder and what it holds: error 76 when there is none, 70 when a read-only file
    ''' is in it and force isn't set.
    ''' </summary>
    Friend Shared Sub DeleteFolder(ByVal folderPath As String, ByVal force As Boolean)
        If Not Directory.Exists(folderPath) Then Err.Raise(76)
        ' Every file in the tree is checked before anything is deleted, so without force a single
        ' read-only file raises 70 and nothing is removed.
        For Each info As FileInfo In New DirectoryInfo(folderPath).GetFiles("*", SearchOption.AllDirectories)
            If info.IsReadOnly Then
                If Not force Then Err.Raise(70)
                info.IsReadOnly = False
            End If
        Next
        ' The second argument makes the delete recursive, removing subfolders and their files.
        Directory.Delete(folderPath, True)
    End Sub

End Class
