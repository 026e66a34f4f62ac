''' <summary>
''' Defines the types of the Project items.
''' </summary>
Public Enum ProjectItemKind As Short
    ''' <summary>
    ''' Stored as Short. [Module] is 0, so an unset value reads as Module.
    ''' </summary>
    [Module]
    [Class]
    Form
    MDIForm
    UserControl
    DataEnvironment
    PropertyPage
    UserDocument
End Enum
