' Defines numeric codes for a set of dialogs: error numbers, plus bit-flag enumerations for file,
' font, print and color options and for help commands. Most flags are distinct powers of two, so
' options combine with Or and are tested with And. The file holds only these nested enumerations,
' with no state or methods.
Partial Public Class MSComDlg

    Public Enum ErrorConstants
        cdlInvalidPropertyValue = 380
        cdlGetNotSupported = 394
        cdlSetNotSupported = 383
        cdlAlloc = &H7FF0
        cdlCancel = &H7FF3
        ''' <summary>
        ''' -32768 is the lowest 16-bit signed value. The other hex codes here fall between
        ''' &amp;H4FFC and &amp;H7FFD (20476 to 32765), with the decimal codes 28660–28671 lying
        ''' inside that range.
        ''' </summary>
        cdlDialogFailure = -32768
        cdlFindResFailure = &H7FF9
        cdlHelp = &H7FEF
        cdlInitialization = &H7FFD
        cdlLoadResFailure = &H7FF8
        cdlLoadStrFailure = &H7FFA
        cdlLockResFailure = &H7FF7
        cdlMemAllocFailure = &H7FF6
        cdlMemLockFailure = &H7FF5
        cdlNoFonts = &H5FFE
        cdlBufferTooSmall = &H4FFC
        cdlInvalidFileName = &H4FFD
        cdlSubclassFailure = &H4FFE
        cdlCreateICFailure = 28661
        cdlDndmMismatch = 28662
        cdlGetDevModeFail = 28666
        cdlInitFailure = 28665
        cdlLoadDrvFailure = 28667
        cdlNoDefaultPrn = 28663
        cdlNoDevices = 28664
        cdlParseFailure = 28669
        cdlPrinterCodes = 28671
        cdlPrinterNotFound = 28660
        cdlRetDefFailure = 28668
        cdlSetupFailure = 28670
        cdlNoTemplate = &H7FFC
        cdlNoInstance = &H7FFB
        ''' <summary>
        ''' &amp;H2A8 is 680, the same value as ccInvalidSafeModeProcCall in MSComctlLib.
        ''' </summary>
        cdlInvalidSafeModeProcCall = &H2A8
    End Enum

    Public Enum FileOpenConstants
        cdlOFNReadOnly = &H1
        cdlOFNOverwritePrompt = &H2
        cdlOFNHideReadOnly = &H4
        cdlOFNNoChangeDir = &H8
        cdlOFNHelpButton = &H10
        cdlOFNNoValidate = &H100
        cdlOFNAllowMultiselect = &H200
        cdlOFNExtensionDifferent = &H400
        cdlOFNPathMustExist = &H800
        cdlOFNFileMustExist = &H1000
        cdlOFNCreatePrompt = &H2000
        cdlOFNShareAware = &H4000
        cdlOFNNoReadOnlyReturn = &H8000
        cdlOFNNoLongNames = &H40000
        cdlOFNExplorer = &H80000
        cdlOFNNoDereferenceLinks = &H100000
        cdlOFNLongNames = &H200000
    End Enum

    Public Enum FontsConstants
        cdlCFScreenFonts = &H1
        cdlCFPrinterFonts = &H2
        ''' <summary>
        ''' cdlCFBoth is ScreenFonts Or PrinterFonts (1 Or 2 = 3), so (value And cdlCFBoth) =
        ''' cdlCFBoth is true only when both bits are set.
        ''' </summary>
        cdlCFBoth = &H3
        cdlCFHelpButton = &H4
        cdlCFEffects = &H100
        cdlCFApply = &H200
        cdlCFANSIOnly = &H400
        cdlCFNoVectorFonts = &H800
        cdlCFNoSimulations = &H1000
        cdlCFLimitSize = &H2000
        cdlCFFixedPitchOnly = &H4000
        cdlCFWYSIWYG = &H8000
        cdlCFForceFontExist = &H10000
        cdlCFScalableOnly = &H20000
        cdlCFTTOnly = &H40000
        cdlCFNoFaceSel = &H80000
        cdlCFNoStyleSel = &H100000
        cdlCFNoSizeSel = &H200000
    End Enum

    Public Enum HelpConstants
        cdlHelpContext = &H1
        cdlHelpQuit = &H2
        cdlHelpIndex = &H3
        ''' <summary>
        ''' Index and Contents share 3, and SetIndex and SetContents share 5. Converting 3 or 5 back
        ''' to a name yields only one member of each pair.
        ''' </summary>
        cdlHelpContents = &H3
        cdlHelpHelpOnHelp = &H4
        cdlHelpSetIndex = &H5
        cdlHelpSetContents = &H5
        cdlHelpContextPopup = &H8
        cdlHelpForceFile = &H9
        cdlHelpKey = &H101
        cdlHelpCommandHelp = &H102
        cdlHelpPartialKey = &H105
    End Enum

    Public Enum PrinterConstants
        ''' <summary>
        ''' cdlPDAllPages is 0 and sets no bit, so (value And cdlPDAllPages) is 0 for every value
        ''' and cannot detect it. It can only be recognized by the absence of the other bits.
        ''' </summary>
        cdlPDAllPages = &H0
        cdlPDCollate = &H10
        cdlPDDisablePrintToFile = &H80000
        cdlPDHidePrintToFile = &H100000
        cdlPDNoPageNums = &H8
        cdlPDNoSelection = &H4
        cdlPDNoWarning = &H80
        cdlPDPageNums = &H2
        cdlPDPrintSetup = &H40
        cdlPDPrintToFile = &H20
        cdlPDReturnDC = &H100
        cdlPDReturnDefault = &H400
        cdlPDReturnIC = &H200
        cdlPDSelection = &H1
        cdlPDHelpButton = &H800
        cdlPDUseDevModeCopies = &H40000
    End Enum

    Public Enum PrinterOrientationConstants
        cdlPortrait = 1
        cdlLandscape = 2
    End Enum

    Public Enum ColorConstants
        cdlCCRGBInit = &H1
        cdlCCFullOpen = &H2
        cdlCCPreventFullOpen = &H4
        cdlCCHelpButton = &H8
    End Enum

End Class
