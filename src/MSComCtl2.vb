' Supplies named integer codes as enumerations nested in one partial class: alignment, pointer
' shapes, date formats, calendar days and months, hit-test areas, clipboard formats, drag-and-drop
' effects and error numbers. Nothing here holds state or runs code, so callers store and compare
' these numbers directly. Renumbering a member changes the meaning of every value already stored.
Partial Public Class MSComCtl2

    Public Enum AlignmentConstants
        cc2AlignmentLeft = 0
        cc2AlignmentRight = 1
    End Enum

    Public Enum ArrowsConstants
        cc2Both = 0
        cc2LeftUp = 1
        cc2RightDown = 2
    End Enum

    Public Enum BorderStyle
        cc2None = 0
        cc2FixedSingle = 1
    End Enum

    Public Enum MousePointerConstants
        cc2Default = 0
        cc2Arrow = 1
        cc2Cross = 2
        cc2IBeam = 3
        cc2Icon = 4
        cc2Size = 5
        cc2SizeNESW = 6
        cc2SizeNS = 7
        cc2SizeNWSE = 8
        cc2SizeEW = 9
        cc2UpArrow = 10
        cc2Hourglass = 11
        cc2NoDrop = 12
        cc2ArrowHourglass = 13
        cc2ArrowQuestion = 14
        cc2SizeAll = 15
        ''' <summary>
        ''' cc2Custom jumps to 99 instead of following 15, so a range test such as value &lt;= 15
        ''' would reject it.
        ''' </summary>
        cc2Custom = 99
    End Enum

    Public Enum BackStyleConstants
        cc2BackstyleTransparent = 0
        cc2BackstyleOpaque = 1
    End Enum

    Public Enum AppearanceConstants
        cc2Flat = 0
        cc23D = &H1
    End Enum

    Public Enum OrientationConstants
        ''' <summary>
        ''' Vertical is 0 and Horizontal is 1 here, the reverse of MSComctlLib.OrientationConstants.
        ''' A value cannot be cast across the two without mapping it.
        ''' </summary>
        cc2OrientationVertical = 0
        cc2OrientationHorizontal = 1
    End Enum

    Public Enum FormatConstant
        dtpLongDate = 0
        dtpShortDate = 1
        dtpTime = 2
        dtpCustom = 3
    End Enum

    Public Enum DayConstants
        ''' <summary>
        ''' Days run from 1 for Sunday to 7 for Saturday, not from 0. Indexing a zero-based
        ''' seven-element array needs value - 1, so Wednesday = 4 maps to index 3.
        ''' </summary>
        mvwSunday = 1
        mvwMonday = 2
        mvwTuesday = 3
        mvwWednesday = 4
        mvwThursday = 5
        mvwFriday = 6
        mvwSaturday = 7
    End Enum

    Public Enum MonthConstants
        mvwJanuary = 1
        mvwFebruary = 2
        mvwMarch = 3
        mvwApril = 4
        mvwMay = 5
        mvwJune = 6
        mvwJuly = 7
        mvwAugust = 8
        mvwSeptember = 9
        mvwOctober = 10
        mvwNovember = 11
        mvwDecember = 12
    End Enum

    Public Enum MonthViewHitTestAreas
        mvwCalendarBack = 0
        mvwCalendarDate = 1
        mvwCalendarDateNext = 2
        mvwCalendarDatePrev = 3
        mvwCalendarDay = 4
        mvwCalendarWeekNum = 5
        mvwNoWhere = 6
        mvwTitleBack = 7
        mvwTitleBtnNext = 8
        mvwTitleBtnPrev = 9
        mvwTitleMonth = 10
        mvwTitleYear = 11
        mvwTodayLink = 12
    End Enum

    Public Enum ClipBoardConstants
        cc2CFText = 1
        cc2CFBitmap = 2
        cc2CFMetafile = 3
        cc2CFDIB = 8
        cc2CFPalette = 9
        cc2CFEMetafile = 14
        cc2CFFiles = 15
        ''' <summary>
        ''' cc2CFRTF is the only negative member, so range or unsigned checks on these codes must
        ''' allow for it.
        ''' </summary>
        cc2CFRTF = -16639
    End Enum

    Public Enum DragOverConstants
        cc2Enter = 0
        cc2Leave = 1
        cc2Over = 2
    End Enum

    Public Enum OLEDropConstants
        cc2OLEDropNone = 0
        cc2OLEDropManual = 1
    End Enum

    Public Enum OLEDropEffectConstants
        cc2OLEDropEffectCopy = 1
        cc2OLEDropEffectMove = 2
        cc2OLEDropEffectNone = 0
        ''' <summary>
        ''' As an Integer literal, &amp;H80000000 is -2147483648, the sign bit. It can be combined
        ''' with Or alongside Copy (1) or Move (2), so Copy Or Scroll gives -2147483647.
        ''' </summary>
        cc2OLEDropEffectScroll = &H80000000
    End Enum

    Public Enum ErrorConstants
        ''' <summary>
        ''' Members are not sorted by value and mix shared numbers such as 5, 52 and 380 with a
        ''' 35750–35789 block. No two members share a value, so converting a number to a name gives
        ''' a single member.
        ''' </summary>
        cc2AutoBuddyNotSet = 35756
        cc2BadFileNameOrNumber = 52
        cc2BuddyNotASibling = 35760
        cc2CantStopAutoPlay = 35759
        cc2DataNotSetForFormat = 676
        cc2DataObjectLocked = 672
        cc2DateOutOfRange = 35773
        cc2DTPickerError = 35788
        cc2ErrorClosingVideo = 35758
        cc2ErrorDuringSet = 35751
        cc2ErrorOpeningVideo = 35752
        cc2ErrorPlayingVideo = 35753
        cc2ErrorStoppingVideo = 35757
        cc2ExpectedAnArgument = 673
        cc2FileNotFound = 53
        cc2FormatNotByteArray = 675
        cc2GetNotSupported = 394
        cc2InconsistentObject = 35750
        cc2InvalidMaxDate = 35771
        cc2InvalidMaxDateMin = 35774
        cc2InvalidMinDate = 35772
        cc2InvalidMinDateMax = 35775
        cc2InvalidObjectUse = 425
        cc2InvalidProcedureCall = 5
        cc2InvalidPropertyValue = 380
        cc2InvalidRange = 35770
        cc2InvalidRowColTotal = 35777
        cc2InvalidRowColValue = 35776
        cc2MonthViewError = 35778
        cc2NoUpDownAsBuddy = 35761
        cc2NoValidBuddyCtl = 35754
        cc2NullValueNotAllowed = 35787
        cc2RecursiveOleDrag = 674
        cc2ScrollValueOutOfRange = 35789
        cc2SetDayMultiSelectOn = 35779
        cc2SetDayOfWeekMultiSelectOn = 35780
        cc2SetMaxSelCountMultiSelectOff = 35784
        cc2SetMonthMultiSelectOn = 35781
        cc2SetNotSupported = 383
        cc2SetNotSupportedAtRuntime = 382
        cc2SetSelEndMultiSelectOff = 35785
        cc2SetSelStartMultiSelectOff = 35786
        cc2SetWeekMultiSelectOn = 35782
        cc2SetYearMultiSelectOn = 35783
        cc2VideoNotOpen = 35755
        cc2WrongClipboardFormat = 461
    End Enum

    Public Enum FlatScrollBarAppearanceConstants
        ''' <summary>
        ''' fsb3D is 0 here, while 3D is 1 in AppearanceConstants above, so the two appearance
        ''' enumerations do not share numbering.
        ''' </summary>
        fsb3D = 0
        fsbFlat = 1
        fsbTrack3D = 2
    End Enum

End Class
