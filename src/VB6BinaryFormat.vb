''' <summary>
''' Names eleven formats, implicitly numbered 0 (None) to 10 (RequiresDump) by order.
''' </summary>
Public Enum VB6BinaryFormat
    None
    ShortString
    LongString
    StringArray
    StringArray2
    Bindings
    ByteArray0
    ByteArray1
    ByteArray2
    Custom
    RequiresDump
End Enum
