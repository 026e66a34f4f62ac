''' <summary>
''' Defines options for mstv::DoDelayTv
''' </summary>
Public Enum ttDelayTimeConstants
    ttDelayShow = 2
    ''' <summary>
    ''' Mask 3 covers bits 0 and 1. And with it before comparing to ttDelayShow (2).
    ''' </summary>
    ttDelayMask = 3
End Enum
