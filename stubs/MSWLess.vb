' Stand-in for the windowless controls library's type library (MSWLess): the enums the
' library's windowless controls use, with that library's values.
Namespace MSWLess

    Public Enum AlignmentConstants
        wlLeft = 0
        wlRight = 1
    End Enum

    Public Enum AlignmentTextConstants
        wlLeftJustify = 0
        wlRightJustify = 1
        wlCenter = 2
    End Enum

    Public Enum AppearanceConstants
        wlFlat = 0
        wl3D = 1
    End Enum

    Public Enum BorderStyleConstants
        wlNone = 0
        wlFixedSingle = 1
    End Enum

    Public Enum MousePointerConstants
        wlDefault = 0
        wlArrow = 1
        wlCross = 2
        wlIBeam = 3
        wlIcon = 4
        wlSize = 5
        wlSizeNESW = 6
        wlSizeNS = 7
        wlSizeNWSE = 8
        wlSizeEW = 9
        wlUpArrow = 10
        wlHourglass = 11
        wlNoDrop = 12
        wlArrowHourglass = 13
        wlArrowQuestion = 14
        wlSizeAll = 15
        wlCustom = 99
    End Enum

    Public Enum ScrollBarsConstants
        wlNoScrollBars = 0
        wlHorizontal = 1
        wlVertical = 2
        wlBoth = 3
    End Enum

    Public Enum StyleComboConstants
        wlDropdownCombo = 0
        wlSimpleCombo = 1
        wlDropdownList = 2
    End Enum

    Public Enum StyleConstants
        wlStandard = 0
        wlGraphical = 1
    End Enum

    Public Enum StyleListConstants
        wllStandard = 0
        wllCheckbox = 1
    End Enum

End Namespace
