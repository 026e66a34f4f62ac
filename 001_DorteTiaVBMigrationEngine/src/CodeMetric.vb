''' <summary>
''' Defines most of the static program metrics.
''' </summary>
Public Enum CodeMetric
    ''' <summary>
    ''' None is 0, and the members after it are numbered implicitly in declaration order, so
    ''' TotalChars is 1 and each later metric is one higher.
    ''' </summary>
    None
    TotalChars
    TotalLines
    EmptyLines
    RemarkLines
    CodeLines
    RemarkChars
    CodeChars
    Pragmas
    Remarks
    CodeStatements
    RemarkToCodeLinesRatio
    RemarkToCodeCharsRatio
    AverageCodeLineLength
    Parameters
    LocalVariables
    ImplicitLocalVariables
    VariantVariables
    FixedLengthVariables
    AutoInstancingVariables
    NonZeroBoundArrayVariables
    Gotos
    Gosubs
    OnGotosAndGosubs
    OnErrors
    Resumes
    FileOperations
    ExitPoints
    CyclomaticIndex
    NestingLevel
    FileSize
    IfDirectives
    Fields
    PublicFields
    Properties
    PublicProperties
    Methods
    PublicMethods
    Events
    Declares
    GlobalVariables
    Enums
    EnumItems
    Udts
    UdtItems
    Controls
    ControlArrays
    UnsupportedControls
    ProjectItems
    Forms
    Modules
    Classes
    UserControls
    DataEnvironments
    PropertyPages
    UserDocuments
    Interfaces
    ComClasses
    CollectionClasses
    DisposableClasses
    MtsClasses
    SerializableClasses
    ''' <summary>
    ''' This is the last member, with value 62. A metric appended after it takes 63 and leaves every
    ''' existing value unchanged; one inserted earlier shifts every later value by one.
    ''' </summary>
    ProjectItemsWithOptionExplicitOff
End Enum
