' Groups named integer codes as enumerations nested in one partial class, reached as types such as
' MSAdodcLib.CursorTypeEnum. The file holds no state or methods, so callers pass and compare these
' numbers directly.
Partial Public Class MSAdodcLib

    Public Enum CursorTypeEnum
        adOpenKeyset = 1
        adOpenDynamic = 2
        adOpenStatic = 3
    End Enum

    Public Enum CursorLocationEnum
        adUseServer = 2
        adUseClient = 3
    End Enum

    Public Enum CommandTypeEnum
        ''' <summary>
        ''' Listed first but valued 8. The other members use 1, 2 and 4, which are distinct bits, so
        ''' any stored number maps back to exactly one member.
        ''' </summary>
        adCmdUnknown = 8
        adCmdText = 1
        adCmdTable = 2
        adCmdStoredProc = 4
    End Enum

    Public Enum ConnectStringTypeEnum
        adConnectTypeUnknown = 0
        adConnectTypeOledb = 1
        adConnectTypeOledbFile = 2
        adConnectTypeOdbc = 3
    End Enum

    Public Enum AppearanceEnum
        adFlatBevel = 0
        ad3DBevel = 1
    End Enum

    Public Enum OrientationEnum
        adHorizontal = 0
        adVertical = 1
    End Enum

    Public Enum BOFActionEnum
        adDoMoveFirst = 0
        adStayBOF = 1
    End Enum

    Public Enum EOFActionEnum
        adDoMoveLast = 0
        adStayEOF = 1
        adDoAddNew = 2
    End Enum

    Public Enum AdodcErrorEnum
        ERRADODC_ERRORINFO = 25020
        ERRADODC_SETMODE = 25021
        ERRADODC_SETCONNECTTIMEOUT = 25022
        ERRADODC_SETCURSORLOCATION = 25023
        ERRADODC_SETCOMMANDTIMEOUT = 25024
        ERRADODC_SETCACHESIZE = 25025
        ERRADODC_SETMAXRECORDS = 25026
    End Enum

End Class
