''' <summary>
''' Names four formats, implicitly numbered 0 (Custom) through 3 (NestedPicture) by order.
''' </summary>
Public Enum VB6ResFormat
    Custom
    LongString
    Picture
    NestedPicture
End Enum
