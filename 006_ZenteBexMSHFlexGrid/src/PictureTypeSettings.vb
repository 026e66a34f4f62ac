' Lists picture type choices for the grid wrapper; flexPictureColor is 0 and flexPictureMonochrome
' is 1.
Imports DorteTia.VB6Library
Imports DorteTia.VBMigrationEngine

<VB6ObjectAttribute("MSHierarchicalFlexGridLib.PictureTypeSettings", AlternateName:="")>
Public Enum PictureTypeSettings
    flexPictureColor
    flexPictureMonochrome
End Enum
