''' <summary> 
''' MCL Tree constants
''' </summary>
Public Enum mstvMode
    ''' <summary>
    ''' Explicit values 0 to 3. Normal = 0 is the value of an unset mode.
    ''' </summary>
    Normal = 0          'normal tree 
    LocksInLH = 1       'locks in left hand tree
    LocksInNoAccess = 2 'locks in right hand no access tree
    LocksInAccess = 3   'locks in right hand access tree
End Enum
