''' <summary>
''' Defines the action to execute when a #PRAGMA is encountered.
''' </summary>
Public Enum PragmaBehavior
    ''' <summary>
    ''' DoNothing is 0, so an unset field means DoNothing.
    ''' </summary>
    DoNothing
    AssociateAtParsing
    AssociateAtGeneration
End Enum
