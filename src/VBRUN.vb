''' <summary>
''' The VB6 run-time enums, with VB6's numeric values. GraphicsOptions is the library's own: bit
''' flags for the graphics methods.
''' </summary>
Partial Public Class VBRUN

    Public Enum AlignConstants
        vbAlignNone = 0
        vbAlignTop = 1
        vbAlignBottom = 2
        vbAlignLeft = 3
        vbAlignRight = 4
    End Enum

    Public Enum AlignmentConstants
        vbLeftJustify = 0
        vbRightJustify = 1
        vbCenter = 2
    End Enum

    Public Enum AsyncStatusCodeConstants
        vbAsyncStatusCodeError = 0
        vbAsyncStatusCodeFindingResource = 1
        vbAsyncStatusCodeConnecting = 2
        vbAsyncStatusCodeRedirecting = 3
        vbAsyncStatusCodeBeginDownloadData = 4
        vbAsyncStatusCodeDownloadingData = 5
        vbAsyncStatusCodeEndDownloadData = 6
        vbAsyncStatusCodeUsingCachedCopy = 10
        vbAsyncStatusCodeSendingRequest = 11
        vbAsyncStatusCodeMIMETypeAvailable = 13
        vbAsyncStatusCodeCacheFileNameAvailable = 14
        vbAsyncStatusCodeBeginSyncOperation = 15
        vbAsyncStatusCodeEndSyncOperation = 16
    End Enum

    Public Enum AsyncTypeConstants
        vbAsyncTypePicture = 0
        vbAsyncTypeFile = 1
        vbAsyncTypeByteArray = 2
    End Enum

    Public Enum BorderStyleConstants
        ''' <summary>
        ''' VB6BorderStyleToNetDrawStyle maps this value to vbInvisible by name. Subtracting one,
        ''' the rule for the other values, would give -1, which is no DrawStyle.
        ''' </summary>
        vbTransparent = 0
        ''' <summary>
        ''' Values 1 to 5 each sit one above the DrawStyle with the same pattern, so
        ''' VB6BorderStyleToNetDrawStyle subtracts one. For example, vbBSDash (2) becomes vbDash
        ''' (1), and vbBSDashDotDot (5) becomes vbDashDotDot (4).
        ''' </summary>
        vbBSSolid = 1
        vbBSDash = 2
        vbBSDot = 3
        vbBSDashDot = 4
        vbBSDashDotDot = 5
        ''' <summary>
        ''' VB6BorderStyleToNetDrawStyle maps this value to vbInsideSolid by name. Subtracting one
        ''' would give 5, which is vbInvisible, and the border would vanish.
        ''' </summary>
        vbBSInsideSolid = 6
    End Enum

    Public Enum ButtonConstants
        vbButtonStandard = 0
        vbButtonGraphical = 1
    End Enum

    Public Enum CheckBoxConstants
        vbUnchecked = 0
        vbChecked = 1
        vbGrayed = 2
    End Enum

    Public Enum ClipBoardConstants
        vbCFLink = -16640
        vbCFRTF = -16639
        vbCFText = 1
        vbCFBitmap = 2
        vbCFMetafile = 3
        vbCFDIB = 8
        vbCFPalette = 9
        vbCFEMetafile = 14
        vbCFFiles = 15
    End Enum

    Public Enum DataBOFconstants
        vbMoveFirst = 0
        vbBOF = 1
    End Enum

    Public Enum DataEOFConstants
        vbMoveLast = 0
        vbEOF = 1
        vbAddNew = 2
    End Enum

    Public Enum DataErrorConstants
        vbDataErrContinue = 0
        vbDataErrDisplay = 1
    End Enum

    Public Enum DataValidateConstants
        vbDataActionCancel = 0
        vbDataActionMoveFirst = 1
        vbDataActionMovePrevious = 2
        vbDataActionMoveNext = 3
        vbDataActionMoveLast = 4
        vbDataActionAddNew = 5
        vbDataActionUpdate = 6
        vbDataActionDelete = 7
        vbDataActionFind = 8
        vbDataActionBookmark = 9
        vbDataActionClose = 10
        vbDataActionUnload = 11
    End Enum

    Public Enum DefaultCursorTypeConstants
        vbUseDefaultCursor = 0
        vbUseODBC = 1
        vbUseServerSideCursor = 2
    End Enum

    Public Enum DragModeConstants
        vbManual = 0
        vbAutomatic = 1
    End Enum

    Public Enum DragOverConstants
        vbEnter = 0
        vbLeave = 1
        vbOver = 2
    End Enum

    Public Enum DrawModeConstants
        vbBlackness = 1
        vbNotMergePen = 2
        vbMaskNotPen = 3
        vbNotCopyPen = 4
        vbMaskPenNot = 5
        vbInvert = 6
        vbXorPen = 7
        vbNotMaskPen = 8
        vbMaskPen = 9
        vbNotXorPen = 10
        ''' <summary>
        ''' CreatePen treats this mode like DrawStyle vbInvisible. The pen is still made, at least
        ''' one pixel wide, but in Color.Transparent, so the drawing call runs and leaves no mark.
        ''' </summary>
        vbNop = 11
        vbMergeNotPen = 12
        vbCopyPen = 13
        vbMergePenNot = 14
        vbMergePen = 15
        vbWhiteness = 16
    End Enum

    Public Enum DrawStyleConstants
        vbSolid = 0
        ''' <summary>
        ''' CreatePen applies values 1 to 4 as dash patterns only when the width is 1 or less. A pen
        ''' of width 3 with vbDash draws solid. A width of 0 or below is raised to 1 and keeps its
        ''' dashes.
        ''' </summary>
        vbDash = 1
        vbDot = 2
        vbDashDot = 3
        vbDashDotDot = 4
        vbInvisible = 5
        ''' <summary>
        ''' CreatePen turns this value into PenAlignment.Inset, so the line stays inside the shape's
        ''' outline. It is not in the dash Select, so it never gets a dash pattern.
        ''' </summary>
        vbInsideSolid = 6
    End Enum

    Public Enum FillStyleConstants
        ''' <summary>
        ''' CreateBrush returns a SolidBrush in the given colour for 0 and a Color.Transparent
        ''' SolidBrush for 1. Every other value becomes a HatchBrush in that colour over a
        ''' transparent background.
        ''' </summary>
        vbFSSolid = 0
        vbFSTransparent = 1
        vbHorizontalLine = 2
        vbVerticalLine = 3
        ''' <summary>
        ''' This value maps to HatchStyle.BackwardDiagonal, and vbDownwardDiagonal maps to
        ''' ForwardDiagonal: the VB6 and GDI+ names cross over.
        ''' </summary>
        vbUpwardDiagonal = 4
        vbDownwardDiagonal = 5
        vbCross = 6
        ''' <summary>
        ''' VB6FillStyleToNetHatchBrush reaches this value only through Case Else, so any number
        ''' outside 2 to 6, such as 42, also gives HatchStyle.DiagonalCross.
        ''' </summary>
        vbDiagonalCross = 7
    End Enum

    Public Enum FormArrangeConstants
        vbCascade = 0
        vbTileHorizontal = 1
        vbTileVertical = 2
        vbArrangeIcons = 3
    End Enum

    Public Enum FormBorderStyleConstants
        vbBSNone = 0
        vbFixedSingle = 1
        vbSizable = 2
        vbFixedDouble = 3
        vbFixedToolWindow = 4
        vbSizableToolWindow = 5
    End Enum

    Public Enum FormWindowStateConstants
        vbNormal = 0
        vbMinimized = 1
        vbMaximized = 2
    End Enum

    ''' <summary>
    ''' Options of Line, Circle and PSet: Step makes the first point relative to CurrentX/Y, Step2
    ''' the second; Box draws a rectangle and BoxFilled a filled one.
    ''' </summary>
    <Flags()> _
    Public Enum GraphicsOptions
        None = 0
        ''' <summary>
        ''' Each option is its own bit, so options combine with Or and are tested with And. For
        ''' example, Step Or BoxFilled is 9, a filled box whose first corner is relative to
        ''' CurrentX/Y.
        ''' </summary>
        [Step] = 1
        Step2 = 2
        Box = 4
        BoxFilled = 8
    End Enum

    Public Enum ListBoxConstants
        vbListBoxStandard = 0
        vbListBoxCheckbox = 1
    End Enum

    Public Enum MenuControlConstants
        vbPopupMenuLeftAlign = 0
        ''' <summary>
        ''' This value shares 0 with vbPopupMenuLeftAlign. The alignments (0, 4, 8) and the buttons
        ''' (0, 2) use separate bits, so one of each can be Or'ed together: vbPopupMenuCenterAlign
        ''' Or vbPopupMenuRightButton is 6.
        ''' </summary>
        vbPopupMenuLeftButton = 0
        vbPopupMenuRightButton = 2
        vbPopupMenuCenterAlign = 4
        vbPopupMenuRightAlign = 8
    End Enum

    Public Enum MousePointerConstants
        vbDefault = 0
        vbArrow = 1
        vbCrosshair = 2
        vbIbeam = 3
        vbIconPointer = 4
        vbSizePointer = 5
        vbSizeNESW = 6
        vbSizeNS = 7
        vbSizeNWSE = 8
        vbSizeWE = 9
        vbUpArrow = 10
        vbHourglass = 11
        vbNoDrop = 12
        vbArrowHourglass = 13
        vbArrowQuestion = 14
        vbSizeAll = 15
        vbCustom = 99
    End Enum

    Public Enum MultiSelectConstants
        vbMultiSelectNone = 0
        vbMultiSelectSimple = 1
        vbMultiSelectExtended = 2
    End Enum

    Public Enum OLEDragConstants
        vbOLEDragManual = 0
        vbOLEDragAutomatic = 1
    End Enum

    Public Enum OLEDropConstants
        vbOLEDropNone = 0
        vbOLEDropManual = 1
        vbOLEDropAutomatic = 2
    End Enum

    Public Enum PaletteModeConstants
        vbPaletteModeHalftone = 0
        vbPaletteModeUseZOrder = 1
        vbPaletteModeCustom = 2
        vbPaletteModeContainer = 3
        vbPaletteModeNone = 4
        vbPaletteModeObject = 5
    End Enum

    Public Enum ParentControlsType
        vbNoExtender = 0
        vbExtender = 1
    End Enum

    Public Enum QueryUnloadConstants
        vbFormControlMenu = 0
        vbFormCode = 1
        vbAppWindows = 2
        vbAppTaskManager = 3
        vbFormMDIForm = 4
        vbFormOwner = 5
    End Enum

    Public Enum RecordsetTypeConstants
        vbRSTypeTable = 0
        vbRSTypeDynaset = 1
        vbRSTypeSnapshot = 2
    End Enum

    Public Enum ScaleModeConstants
        vbUser = 0
        vbTwips = 1
        vbPoints = 2
        vbPixels = 3
        vbCharacters = 4
        vbInches = 5
        vbMillimeters = 6
        vbCentimeters = 7
        vbHimetric = 8
        vbContainerPosition = 9
        vbContainerSize = 10
    End Enum

    Public Enum ScrollBarConstants
        vbSBNone = 0
        vbHorizontal = 1
        vbVertical = 2
        vbBoth = 3
    End Enum

    Public Enum ShapeConstants
        vbShapeRectangle = 0
        vbShapeSquare = 1
        vbShapeOval = 2
        vbShapeCircle = 3
        vbShapeRoundedRectangle = 4
        vbShapeRoundedSquare = 5
    End Enum

    Public Enum StartUpPositionConstants
        vbStartUpManual = 0
        vbStartUpOwner = 1
        vbStartUpScreen = 2
        vbStartUpWindowsDefault = 3
    End Enum

    Public Enum ZOrderConstants
        vbBringToFront = 0
        vbSendToBack = 1
    End Enum

End Class
