' Stand-in for the tabbed dialog control's type library (TabDlg): the enums VB6SSTab uses.
Namespace TabDlg

    Public Enum TabOrientationConstants
        ssTabOrientationTop = 0
        ssTabOrientationBottom = 1
        ssTabOrientationLeft = 2
        ssTabOrientationRight = 3
    End Enum

    Public Enum StyleConstants
        ssStyleTabbedDialog = 0
        ssStylePropertyPage = 1
    End Enum

    Public Enum MousePointerConstants
        ssDefault = 0
        ssArrow = 1
        ssCross = 2
        ssIBeam = 3
        ssIcon = 4
        ssSize = 5
        ssSizeNESW = 6
        ssSizeNS = 7
        ssSizeNWSE = 8
        ssSizeEW = 9
        ssUpArrow = 10
        ssHourglass = 11
        ssNoDrop = 12
        ssArrowHourglass = 13
        ssArrowQuestion = 14
        ssSizeAll = 15
        ssCustom = 99
    End Enum

End Namespace
