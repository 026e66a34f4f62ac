' Declares empty classes that exist only to carry a VB6Object attribute, which links a ComCtlLib
' type name to a VB6-library class through MappingType. Collection and item names map in pairs,
' such as ListItems and ListItem, and each maps to its own target class. The classes have no
' members, so adding a mapping means adding another attributed class.
Imports DorteTia.VB6Library

Namespace MappingTypes
<VB6Object("ComCtlLib.Button", MappingType:=GetType(VB6Button))> _
Public Class VB5Button
End Class
<VB6Object("ComCtlLib.Buttons", MappingType:=GetType(VB6Buttons))> _
Public Class VB5Buttons
End Class
<VB6Object("ComCtlLib.ColumnHeader", MappingType:=GetType(VB6ColumnHeader))> _
Public Class VB5ColumnHeader
End Class
<VB6Object("ComCtlLib.ColumnHeaders", MappingType:=GetType(VB6ColumnHeaders))> _
Public Class VB5ColumnHeaders
End Class
''' <summary>
''' ComCtlLib.DataObject and ComCtl2.DataObject both map to VB6DataObject, so two source names share
''' one target class.
''' </summary>
<VB6Object("ComCtlLib.DataObject", MappingType:=GetType(VB6DataObject))> _
Public Class VB5DataObject
End Class
''' <summary>
''' In the same way, both DataObjectFiles names resolve to VB6DataObjectFiles.
''' </summary>
<VB6Object("ComCtlLib.DataObjectFiles", MappingType:=GetType(VB6DataObjectFiles))> _
Public Class VB5DataObjectFiles
End Class
<VB6Object("ComCtlLib.ImageList", MappingType:=GetType(VB6ImageList))> _
Public Class VB5ImageList
End Class
<VB6Object("ComCtlLib.ListImage", MappingType:=GetType(VB6ListImage))> _
Public Class VB5ListImage
End Class
<VB6Object("ComCtlLib.ListImages", MappingType:=GetType(VB6ListImages))> _
Public Class VB5ListImages
End Class
<VB6Object("ComCtlLib.ListItem", MappingType:=GetType(VB6ListItem))> _
Public Class VB5ListItem
End Class
<VB6Object("ComCtlLib.ListItems", MappingType:=GetType(VB6ListItems))> _
Public Class VB5ListItems
End Class
<VB6Object("ComCtlLib.ListView", MappingType:=GetType(VB6ListView))> _
Public Class VB5ListView
End Class
''' <summary>
''' Node and Nodes map to separate classes; in this file no singular and plural pair is merged into
''' one target.
''' </summary>
<VB6Object("ComCtlLib.Node", MappingType:=GetType(VB6Node))> _
Public Class VB5Node
End Class
<VB6Object("ComCtlLib.Nodes", MappingType:=GetType(VB6Nodes))> _
Public Class VB5Nodes
End Class
<VB6Object("ComCtlLib.Panel", MappingType:=GetType(VB6Panel))> _
Public Class VB5Panel
End Class
<VB6Object("ComCtlLib.Panels", MappingType:=GetType(VB6Panels))> _
Public Class VB5Panels
End Class
<VB6Object("ComCtlLib.ProgressBar", MappingType:=GetType(VB6ProgressBar))> _
Public Class VB5ProgressBar
End Class
<VB6Object("ComCtlLib.Slider", MappingType:=GetType(VB6Slider))> _
Public Class VB5Slider
End Class
<VB6Object("ComCtlLib.StatusBar", MappingType:=GetType(VB6StatusBar))> _
Public Class VB5StatusBar
End Class
<VB6Object("ComCtlLib.Tab", MappingType:=GetType(VB6Tab))> _
Public Class VB5Tab
End Class
<VB6Object("ComCtlLib.Tabs", MappingType:=GetType(VB6Tabs))> _
Public Class VB5Tabs
End Class
<VB6Object("ComCtlLib.TabStrip", MappingType:=GetType(VB6TabStrip))> _
Public Class VB5TabStrip
End Class
<VB6Object("ComCtlLib.Toolbar", MappingType:=GetType(VB6Toolbar))> _
Public Class VB5Toolbar
End Class
<VB6Object("ComCtlLib.TreeView", MappingType:=GetType(VB6TreeView))> _
Public Class VB5TreeView
End Class
End Namespace
