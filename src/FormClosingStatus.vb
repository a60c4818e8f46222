''' <summary>
''' Why a VB6Form is closing, which chooses the unload mode of its QueryUnload and Unload events.
''' </summary>
Public Enum FormClosingStatus
    NonClosing
    ClosingByUI
    ClosingByCode
End Enum
