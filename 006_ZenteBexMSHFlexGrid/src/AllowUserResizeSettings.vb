' Lists the user-resize modes for the grid wrapper; members take values 0 through 3 in order.
Imports DorteTia.VB6Library
Imports DorteTia.VBMigrationEngine

<VB6ObjectAttribute("MSHierarchicalFlexGridLib.AllowUserResizeSettings")>
Public Enum AllowUserResizeSettings
    flexResizeNone
    flexResizeColumns
    flexResizeRows
    flexResizeBoth
End Enum
