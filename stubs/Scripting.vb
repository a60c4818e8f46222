' Stand-in for the scripting run time's type library (Scripting): the enums the library's
' Dictionary and FileSystemObject use, with their values.
Namespace Scripting

    Public Enum CompareMethod
        BinaryCompare = 0
        TextCompare = 1
        DatabaseCompare = 2
    End Enum

    Public Enum IOMode
        ForReading = 1
        ForWriting = 2
        ForAppending = 8
    End Enum

    Public Enum Tristate
        TristateUseDefault = -2
        TristateTrue = -1
        TristateFalse = 0
    End Enum

    Public Enum SpecialFolderConst
        WindowsFolder = 0
        SystemFolder = 1
        TemporaryFolder = 2
    End Enum

    Public Enum StandardStreamTypes
        StdIn = 0
        StdOut = 1
        StdErr = 2
    End Enum

End Namespace
