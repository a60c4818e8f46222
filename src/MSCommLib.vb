' Holds numeric codes for communication settings, events and errors as nested enumerations, with
' no state or methods. Event codes 1001 to 1011 reappear in ErrorConstants, so one number can be
' read against either enumeration.
Partial Public Class MSCommLib

    Public Enum InputModeConstants
        comInputModeText = 0
        comInputModeBinary = 1
    End Enum

    Public Enum CommEventConstants
        ''' <summary>
        ''' 1005 is skipped, so the event codes are not contiguous from 1001 to 1011.
        ''' </summary>
        comEventBreak = 1001
        comEventCTSTO = 1002
        comEventDSRTO = 1003
        comEventFrame = 1004
        comEventOverrun = 1006
        comEventCDTO = 1007
        comEventRxOver = 1008
        comEventRxParity = 1009
        comEventTxFull = 1010
        comEventDCB = 1011
    End Enum

    Public Enum ErrorConstants
        comInvalidPropertyValue = 380
        comGetNotSupported = 394
        comSetNotSupported = 383
        comPortInvalid = &H1F42
        comPortAlreadyOpen = &H1F45
        ''' <summary>
        ''' The hex codes run from &amp;H1F40 (8000) to &amp;H1F55 (8021), with gaps between them.
        ''' </summary>
        comPortOpen = &H1F40
        comNoOpen = &H1F4C
        comSetCommStateFailed = &H1F4F
        comPortNotOpen = &H1F52
        comReadError = &H1F54
        comDCBError = &H1F55
        comBreak = 1001
        comCTSTO = 1002
        comDSRTO = 1003
        comFrame = 1004
        comOverrun = 1006
        comCDTO = 1007
        comRxOver = 1008
        comRxParity = 1009
        comTxFull = 1010
        comDCB = 1011
    End Enum

    Public Enum HandshakingConstants
        ''' <summary>
        ''' HandshakeConstants below uses the same numbers 0 to 3, where 3 is 1 Or 2.
        ''' </summary>
        NoHandshaking = 0
        XonXoff = 1
        RtsCts = 2
        XonXoffAndRtsCts = 3
    End Enum

    Public Enum OnCommConstants
        comEvSend = 1
        comEvReceive = 2
        comEvCTS = 3
        comEvDSR = 4
        comEvCD = 5
        comEvRing = 6
        comEvEOF = 7
    End Enum

    Public Enum HandshakeConstants
        comNone = 0
        comXOnXoff = 1
        comRTS = 2
        comRTSXOnXOff = 3
    End Enum

End Class
