' Stand-ins for type libraries of which the library names only enums or a type: the rich text
' box's (RichTextLib), the data format object's (StdFormat), the web browser's (SHDocVwCtl) and
' the remote data control's (MSRDC). Values are those libraries' own.
Namespace RichTextLib

    Public Enum DisplayTypeConstants
        rtfDisplayContent = 0
        rtfDisplayIcon = 1
    End Enum

End Namespace

Namespace StdFormat

    ''' <summary>
    ''' The COM data format object; VB6StdDataFormat keeps one but does its formatting itself.
    ''' </summary>
    Public Class StdDataFormatClass
    End Class

End Namespace

Namespace SHDocVwCtl

    Public Enum OLECMDID
        OLECMDID_OPEN = 1
        OLECMDID_NEW = 2
        OLECMDID_SAVE = 3
        OLECMDID_SAVEAS = 4
        OLECMDID_SAVECOPYAS = 5
        OLECMDID_PRINT = 6
        OLECMDID_PRINTPREVIEW = 7
        OLECMDID_PAGESETUP = 8
        OLECMDID_SPELL = 9
        OLECMDID_PROPERTIES = 10
        OLECMDID_CUT = 11
        OLECMDID_COPY = 12
        OLECMDID_PASTE = 13
        OLECMDID_PASTESPECIAL = 14
        OLECMDID_UNDO = 15
        OLECMDID_REDO = 16
        OLECMDID_SELECTALL = 17
        OLECMDID_CLEARSELECTION = 18
        OLECMDID_ZOOM = 19
        OLECMDID_GETZOOMRANGE = 20
        OLECMDID_UPDATECOMMANDS = 21
        OLECMDID_REFRESH = 22
        OLECMDID_STOP = 23
    End Enum

    Public Enum OLECMDEXECOPT
        OLECMDEXECOPT_DODEFAULT = 0
        OLECMDEXECOPT_PROMPTUSER = 1
        OLECMDEXECOPT_DONTPROMPTUSER = 2
        OLECMDEXECOPT_SHOWHELP = 3
    End Enum

    <Flags()> _
    Public Enum OLECMDF
        OLECMDF_SUPPORTED = 1
        OLECMDF_ENABLED = 2
        OLECMDF_LATCHED = 4
        OLECMDF_NINCHED = 8
        OLECMDF_INVISIBLE = 16
        OLECMDF_DEFHIDEONCTXTMENU = 32
    End Enum

    ''' <summary>
    ''' In the order of WebBrowserReadyState, which the web browser casts to it.
    ''' </summary>
    Public Enum tagREADYSTATE
        READYSTATE_UNINITIALIZED = 0
        READYSTATE_LOADING = 1
        READYSTATE_LOADED = 2
        READYSTATE_INTERACTIVE = 3
        READYSTATE_COMPLETE = 4
    End Enum

End Namespace

Namespace MSRDC

    Public Enum CursorDriverConstants
        rdUseIfNeeded = 0
        rdUseOdbc = 1
        rdUseServer = 2
        rdUseClientBatch = 3
        rdUseNone = 4
    End Enum

    Public Enum BOFActionConstants
        rdMoveFirst = 0
        rdBOF = 1
    End Enum

    Public Enum EOFActionConstants
        rdMoveLast = 0
        rdEOF = 1
        rdAddNew = 2
    End Enum

    Public Enum ResultsetTypeConstants
        rdOpenForwardOnly = 0
        rdOpenKeyset = 1
        rdOpenDynamic = 2
        rdOpenStatic = 3
    End Enum

    Public Enum PromptConstants
        rdDriverPrompt = 0
        rdDriverNoPrompt = 1
        rdDriverComplete = 2
        rdDriverCompleteRequired = 3
    End Enum

    Public Enum LockTypeConstants
        rdConcurReadOnly = 1
        rdConcurLock = 2
        rdConcurRowVer = 3
        rdConcurValues = 4
        rdConcurBatch = 5
    End Enum

    Public Enum AppearanceConstants
        rdFlat = 0
        rd3DBevel = 1
    End Enum

End Namespace
