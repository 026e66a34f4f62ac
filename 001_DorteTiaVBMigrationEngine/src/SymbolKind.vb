''' <summary>
''' Defines the types of the Symbols.
''' </summary>
Public Enum SymbolKind As Short
    ''' <summary>
    ''' Values count up from 0 as Short in declaration order, so a zero or default SymbolKind is
    ''' Solution, not Unknown.
    ''' </summary>
    Solution
    Project
    [Enum]
    [Type]
    [Class]
    [Module]
    Form
    UserControl
    DataEnvironment
    PropertyPage
    UserDocument
    [Sub]
    [Function]
    PropertyGet
    PropertyLet
    PropertySet
    [Property]
    [Event]
    Label
    EnumItem
    TypeItem
    ClassVar
    LocalVar
    Parameter
    [Const]
    [Literal]
    [Implements]
    Component
    PrimitiveType
    UnaryOperator
    BinaryOperator
    WithOperator
    CompilerConst
    PrjReference
    ''' <summary>
    ''' Unknown is 34, and inserting a member earlier shifts it.
    ''' </summary>
    Unknown
End Enum
