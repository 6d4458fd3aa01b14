' Icon size choice, where SmallIcon is 1 and LargeIcon is 0.
Namespace IconExtraction
Public Enum IconSize
    SmallIcon = 1
    LargeIcon = 0
End Enum

End Namespace
