Imports DorteTia.VB6Library

Partial Friend Class frmManufacturer
#Region "VB6 Form Designer"
	Inherits DorteTia.VB6Library.VB6Form

    Public WithEvents Combo1 As VB6ComboBox
    Public WithEvents Combo2 As VB6ComboBox
    Public WithEvents cmdGo As VB6CommandButton
    Public WithEvents cmdDelete As VB6CommandButton
    Public WithEvents cmdPrint As VB6CommandButton
    Public WithEvents grdManuf As MSHFlexGrid.VB6MSHFlexGrid
    Public WithEvents Combo3 As VB6ComboBox
    Public WithEvents Label2 As VB6Label
    Public WithEvents Label10 As VB6Label
    Public WithEvents Label8 As VB6Label
    Public WithEvents dlgDatabase As DorteTia.VBPowerPack.VB6CommonDialogPP
    Public WithEvents cmdClose As VB6CommandButton
    Public WithEvents TALBarCd1 As TALBarCd.VB6TALBarCd
#End Region
End Class
