' Collects option, state and error codes as enumerations nested in one partial class, with no
' state or methods. Values are stored and compared by number, so renumbering a member silently
' changes the meaning of anything holding the old number. Several enumerations repeat names and
' numbers from MSComCtl2, such as MousePointerConstants and ClipBoardConstants. As separate nested
' types, they need an explicit cast to move between the two classes.
Partial Public Class MSComctlLib

    Public Enum TreeStyleConstants
        ''' <summary>
        ''' Values 0 to 7 line up with three bits: 1 goes with Picture, 2 with PlusMinus and 4 with
        ''' Treelines. tvwTreelinesPlusMinusPictureText = 7 equals 4 Or 2 Or 1.
        ''' </summary>
        tvwTextOnly = 0
        tvwPictureText = 1
        tvwPlusMinusText = 2
        tvwPlusPictureText = 3
        tvwTreelinesText = 4
        tvwTreelinesPictureText = 5
        tvwTreelinesPlusMinusText = 6
        tvwTreelinesPlusMinusPictureText = 7
    End Enum

    Public Enum TreeLineStyleConstants
        tvwTreeLines = 0
        tvwRootLines = 1
    End Enum

    Public Enum LabelEditConstants
        tvwAutomatic = 0
        tvwManual = 1
    End Enum

    Public Enum PlacementConstants
        tabPlacementTop = 0
        tabPlacementBottom = 1
        tabPlacementLeft = 2
        tabPlacementRight = 3
    End Enum

    Public Enum TabStyleConstants
        tabTabs = 0
        tabButtons = 1
        tabFlatButtons = 2
    End Enum

    Public Enum TabWidthStyleConstants
        tabJustified = 0
        tabNonJustified = 1
        tabFixed = 2
    End Enum

    Public Enum ScrollingConstants
        ccScrollingStandard = 0
        ccScrollingSmooth = 1
    End Enum

    Public Enum TreeRelationshipConstants
        ''' <summary>
        ''' Relationship codes run consecutively from 0 to 4, so the check 0 &lt;= value &lt;= 4
        ''' accepts exactly the members.
        ''' </summary>
        tvwFirst = 0
        tvwLast = 1
        tvwNext = 2
        tvwPrevious = 3
        tvwChild = 4
    End Enum

    Public Enum ImageComboStyleConstants
        ImgCboDropdownCombo = 0
        ImgCboSimpleCombo = 1
        ImgCboDropdownList = 2
    End Enum

    Public Enum BorderStyleConstants
        ccNone = 0
        ccFixedSingle = 1
    End Enum

    Public Enum ImageDrawConstants
        imlNormal = 0
        imlTransparent = 1
        imlSelected = 2
        imlFocus = 3
    End Enum

    Public Enum ToolbarTextAlignConstants
        tbrTextAlignBottom = 0
        tbrTextAlignRight = 1
    End Enum

    Public Enum SbarStyleConstants
        sbrNormal = 0
        sbrSimple = 1
    End Enum

    Public Enum PanelStyleConstants
        sbrText = 0
        sbrCaps = 1
        sbrNum = 2
        sbrIns = 3
        sbrScrl = 4
        sbrTime = 5
        sbrDate = 6
        sbrKana = 7
    End Enum

    Public Enum PanelBevelConstants
        sbrNoBevel = 0
        sbrInset = 1
        sbrRaised = 2
    End Enum

    Public Enum PanelAlignmentConstants
        sbrLeft = 0
        sbrCenter = 1
        sbrRight = 2
    End Enum

    Public Enum PanelAutoSizeConstants
        sbrNoAutoSize = 0
        sbrSpring = 1
        sbrContents = 2
    End Enum

    Public Enum MousePointerConstants
        ccDefault = 0
        ccArrow = 1
        ccCross = 2
        ccIBeam = 3
        ccIcon = 4
        ccSize = 5
        ccSizeNESW = 6
        ccSizeNS = 7
        ccSizeNWSE = 8
        ccSizeEW = 9
        ccUpArrow = 10
        ccHourglass = 11
        ccNoDrop = 12
        ccArrowHourglass = 13
        ccArrowQuestion = 14
        ccSizeAll = 15
        ''' <summary>
        ''' Uses the same numbering as MSComCtl2.MousePointerConstants, including the jump from 15
        ''' to 99, so a plain integer cast preserves the meaning.
        ''' </summary>
        ccCustom = 99
    End Enum

    Public Enum ValueConstants
        tbrUnpressed = 0
        tbrPressed = 1
    End Enum

    Public Enum ButtonStyleConstants
        tbrDefault = 0
        tbrCheck = 1
        tbrButtonGroup = 2
        tbrSeparator = 3
        tbrPlaceholder = 4
        tbrDropdown = 5
    End Enum

    Public Enum ToolbarStyleConstants
        tbrStandard = 0
        tbrFlat = 1
    End Enum

    Public Enum TextPositionConstants
        sldAboveLeft = 0
        sldBelowRight = 1
    End Enum

    Public Enum TickStyleConstants
        sldBottomRight = 0
        sldTopLeft = 1
        sldBoth = 2
        sldNoTicks = 3
    End Enum

    Public Enum OrientationConstants
        ''' <summary>
        ''' Horizontal is 0 here but 1 in MSComCtl2.OrientationConstants, so converting between them
        ''' needs a mapping, not a cast.
        ''' </summary>
        ccOrientationHorizontal = 0
        ccOrientationVertical = 1
    End Enum

    Public Enum OLEDragConstants
        ccOLEDragManual = 0
        ccOLEDragAutomatic = 1
    End Enum

    Public Enum OLEDropConstants
        ''' <summary>
        ''' These lower-case names differ only in case from the mixed-case names in MSComCtl2.
        ''' Visual Basic names are case-insensitive, so a reference in either casing resolves to the
        ''' same member.
        ''' </summary>
        ccoledropnone = 0
        ccoledropmanual = 1
    End Enum

    Public Enum DragOverConstants
        ccenter = 0
        ccleave = 1
        ccover = 2
    End Enum

    Public Enum OLEDropEffectConstants
        ccoledropeffectnone = 0
        ccoledropeffectcopy = 1
        ccoledropeffectmove = 2
        ''' <summary>
        ''' &amp;H80000000 is the Integer sign bit, -2147483648, so the scroll flag can be Or-ed
        ''' with copy or move without overlapping them.
        ''' </summary>
        ccoledropeffectscroll = &H80000000
    End Enum

    Public Enum ListArrangeConstants
        lvwNone = 0
        lvwAutoLeft = 1
        lvwAutoTop = 2
    End Enum

    Public Enum ListTextBackgroundConstants
        lvwTransparent = 0
        lvwOpaque = 1
    End Enum

    Public Enum ListFindItemHowConstants
        lvwWhole = 0
        lvwPartial = 1
    End Enum

    Public Enum ListFindItemWhereConstants
        lvwText = 0
        lvwSubItem = 1
        lvwTag = 2
    End Enum

    Public Enum ListLabelEditConstants
        lvwAutomatic = 0
        lvwManual = 1
    End Enum

    Public Enum ListSortOrderConstants
        lvwAscending = 0
        lvwDescending = 1
    End Enum

    Public Enum ListViewConstants
        lvwIcon = 0
        lvwSmallIcon = 1
        lvwList = 2
        lvwReport = 3
    End Enum

    Public Enum ListColumnAlignmentConstants
        lvwColumnLeft = 0
        lvwColumnRight = 1
        lvwColumnCenter = 2
    End Enum

    Public Enum AppearanceConstants
        ccFlat = 0
        cc3D = 1
    End Enum

    Public Enum VB4AppearanceConstants
        ''' <summary>
        ''' Repeats the 0 and 1 of AppearanceConstants under other names.
        ''' </summary>
        vbFlat = 0
        vb3D = 1
    End Enum

    Public Enum ListPictureAlignmentConstants
        lvwTopLeft = 0
        lvwTopRight = 1
        lvwBottomLeft = 2
        lvwBottomRight = 3
        lvwCenter = 4
        lvwTile = 5
    End Enum

    Public Enum TabSelStyleConstants
        tabTabStandard = 0
        tabTabOpposite = 1
    End Enum

    ''' <summary>
    ''' Error numbers are listed out of order; for example, 35604 follows 35700 and 35614 precedes
    ''' 35607. No two members share a value.
    ''' </summary>
    Public Enum ErrorConstants
        ccInvalidProcedureCall = 5
        ccOutOfMemory = 7
        ccTypeMismatch = 13
        ccObjectVariableNotSet = 91
        ccInvalidPropertyValue = 380
        ccSetNotSupportedAtRuntime = 382
        ccSetNotSupported = 383
        ccSetNotPermitted = 387
        ccGetNotSupported = 394
        ccInvalidPicture = 481
        ccInvalidObjectUse = 425
        ccWrongClipboardFormat = 461
        ccDataObjectLocked = 672
        ccExpectedAnArgument = 673
        ccRecursiveOleDrag = 674
        ccFormatNotByteArray = 675
        ccDataNotSetForFormat = 676
        ccIndexOutOfBounds = 35600
        ccElemNotFound = 35601
        ccNonUniqueKey = 35602
        ccInvalidKey = 35603
        ccElemNotPartOfCollection = 35605
        ccCollectionChangedDuringEnum = 35606
        ccWouldIntroduceCycle = 35614
        ccMissingRequiredArg = 35607
        ccBadObjectReference = 35610
        ccCircularReference = 35700
        ccCol1MustBeLeftAligned = 35604
        ccReadOnlyIfHasImages = 35611
        ccImageListMustBeInitialized = 35613
        ccNotSameSize = 35615
        ccImageListLocked = 35617
        ccMaxPanelsExceeded = 35616
        ccMaxButtonsExceeded = 35619
        ''' <summary>
        ''' &amp;H2A8 equals 680, matching MSComDlg.cdlInvalidSafeModeProcCall.
        ''' </summary>
        ccInvalidSafeModeProcCall = &H2A8
    End Enum

    Public Enum ClipBoardConstants
        ccCFText = 1
        ccCFBitmap = 2
        ccCFMetafile = 3
        ccCFDIB = 8
        ccCFPalette = 9
        ccCFEMetafile = 14
        ccCFFiles = 15
        ''' <summary>
        ''' ccCFRTF is negative, -16639, and every member here has the same value as its cc2
        ''' counterpart in MSComCtl2.ClipBoardConstants.
        ''' </summary>
        ccCFRTF = -16639
    End Enum

End Class
