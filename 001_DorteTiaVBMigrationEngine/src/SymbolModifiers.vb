''' <summary>
''' Modifiers associated with Symbol.
''' </summary>
<FlagsAttribute()> _
Public Enum SymbolModifiers
    ''' <summary>
    ''' None is 0, so a value with no bits set equals None; combine modifiers with Or and test them
    ''' with And.
    ''' </summary>
    None = 0
    [WithEvents] = 1
    [Static] = 2
    AsNew = 4
    Array = 8
    [Optional] = 16
    [ParamArray] = 32
    [ByVal] = 64
    [ByRef] = 128
    [Declare] = 256
    [ReadOnly] = 512
    [WriteOnly] = 1024
    [Default] = 2048
    ''' <summary>
    ''' Out shares 16777216 with GraphicMethod, so testing either flag matches both.
    ''' </summary>
    [Out] = 16777216
    ByrefString = 536870912
    DefaultInstance = 4096
    Enumerator = 8192
    [External] = 16384
    GlobalClass = 32768
    MissingAs = 8388608
    UseVB6Array = 65536
    UseZeroLBound = 131072
    UseShiftedBounds = 262144
    UseClassSuffix = 524288
    UseVB6FixedStringNN = 1048576
    UseAutoNew = 2097152
    UseSystemString = 4194304
    RenderAsInterface = 8388608
    GraphicMethod = 16777216
    Disposable = 33554432
    Referenced = 67108864
    ImplicitlyDeclared = 134217728
    ReturnVariable = 268435456
    DependsOnContainer = 536870912
    HasCallbackParameters = 1073741824
    IsAddressOfTarget = 1073741824
    CanContainObject = 1073741824
    ''' <summary>
    ''' &amp;H80000000 is the Integer sign bit, so this flag alone makes the value -2147483648.
    ''' </summary>
    RequiresGetPutSupport = &H80000000
End Enum
