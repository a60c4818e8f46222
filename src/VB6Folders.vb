Imports System.Collections.ObjectModel
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

' Represents the Folders collection
<VB6Object("Scripting.Folders", DefaultMember:="Item")>
Partial Public Class VB6Folders
    Inherits VB6CaseInsensitiveReadOnlyCollection(Of VB6Folder)

    Private FolderPath As String

    ''' <summary>
    ''' Holds only the immediate subfolders, keyed by their names.
    ''' </summary>
    Friend Sub New(path As String)
        FolderPath = path
        For Each folderName In IO.Directory.GetDirectories(path)
            MyBase.Add(IO.Path.GetFileName(folderName), New VB6Folder(folderName))
        Next
    End Sub

    ' Adds the specified Folder to the Folders collection.
    Public Function Add(folderName As String) As VB6Folder
        ' folderName is relative to this folder, and error 58 is raised if it already exists.
        ' The new folder is not added to this collection.
        Dim newFolderPath = Path.Combine(FolderPath, folderName)
        If IO.Directory.Exists(newFolderPath) Then Err.Raise(58)
        IO.Directory.CreateDirectory(newFolderPath)
        Return New VB6Folder(newFolderPath)
    End Function
End Class
