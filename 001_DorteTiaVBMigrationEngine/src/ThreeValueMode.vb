''' <summary>
''' Defines three states of values of a parameter.
''' </summary>
''' <remarks>
''' Used to define whether a feature is enabled|selected|included,
''' disabled|deselected|excluded or should be forced on the item.
''' </remarks>
Public Enum ThreeValueMode
    ''' <summary>
    ''' Yes is 0, so an unset value means enabled rather than No.
    ''' </summary>
    [Yes]
    [No]
    Force
End Enum
