''' <summary>
''' Browser emulation levels for the Emulation property; Auto follows the installed version.
''' </summary>
Public Enum emul
    Auto = 0
    V7 = 7
    V8 = 8
    V9 = 9
    V10 = 10
    V11 = 11
    V12 = 12
End Enum
