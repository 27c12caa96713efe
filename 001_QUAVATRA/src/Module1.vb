Option Explicit On

Module Module1

    ''' <summary>
    ''' Module level, so every form shares one value.
    ''' </summary>
    Public EmlCntr As Long


End Module
