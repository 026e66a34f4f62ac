' Converts a line control's endpoints for the migrated form. Parsing moves the line into its
' parent's shared shape container and rewrites X1, X2, Y1 and Y2 as integers scaled by the
' parent's ScaleMode. Code generation hands off to the shape container code in VB6ShapePP_Support,
' in Visual Basic or C#.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.PowerPacks
Imports DorteTia.VB6Library
Imports DorteTia.VBMigrationEngine

<VB6ControlSupport(GetType(VB6LinePP))>
Public Class VB6LinePP_Support
  Inherits VB6ObjectSupportBase


  Public Overrides Function ParseProperties(objInfo As Object) As Object

    Dim cInfo As ControlSupportInfo
    Dim objComp As VBComponent
    Dim intScaleMode As Integer
    Dim fltTwipsToPixelByHorizontalFactor As Single
    Dim fltTwipsToPixelByVerticalFactor As Single
    Dim vCtls() As VBComponent
    Dim fltX1 As Single, fltX2 As Single, fltY1 As Single, fltY2 As Single

    cInfo = DirectCast(objInfo, ControlSupportInfo)
    objComp = cInfo.Component
    ' A container with no ScaleMode is treated as mode 1.
    intScaleMode = objComp.Container.GetPropertyValue(Of Integer)("ScaleMode", 1)
    ' Runs before the coordinates are read; it returns a one-element array only when this call
    ' created the parent's shape container, otherwise Nothing.
    vCtls = VB6ShapePP_Support.GetShapeContainer(objComp)
    fltX1 = objComp.GetPropertyValue(Of Single)("X1", 0)
    fltX2 = objComp.GetPropertyValue(Of Single)("X2", 0)
    fltY1 = objComp.GetPropertyValue(Of Single)("Y1", 0)
    fltY2 = objComp.GetPropertyValue(Of Single)("Y2", 0)

    'coordinates are scalemode dependent
    fltTwipsToPixelByHorizontalFactor = VB6Utils.UnitToPixelRatio(intScaleMode, True)
    fltTwipsToPixelByVerticalFactor = VB6Utils.UnitToPixelRatio(intScaleMode, False)
    ' Each coordinate is divided by the ratio and rounded by CInt, which rounds halves to even;
    ' for example X1 = 1500 with a ratio of 15 gives X1_ = 100.
    objComp.SetProperty("X1_", CInt(fltX1 / fltTwipsToPixelByHorizontalFactor))
    objComp.SetProperty("X2_", CInt(fltX2 / fltTwipsToPixelByHorizontalFactor))
    objComp.SetProperty("Y1_", CInt(fltY1 / fltTwipsToPixelByVerticalFactor))
    objComp.SetProperty("Y2_", CInt(fltY2 / fltTwipsToPixelByVerticalFactor))

    objComp.ExcludedProperties.AddRange({"X1", "X2", "Y1", "Y2"})

    Return vCtls

  End Function
  Public Overrides Function GeneratePropertyCode(objInfo As Object) As String
    Dim cInfo As ControlSupportInfo

    cInfo = DirectCast(objInfo, ControlSupportInfo)
    If cInfo.UseCSharp Then Return GeneratePropertyCodeCS(cInfo)

    Dim objComp As VBComponent = cInfo.Component
    Return VB6ShapePP_Support.GenerateShapeContainerCode(objComp)
  End Function


  Public Function GeneratePropertyCodeCS(objInfo As Object) As String
    Dim cInfo As ControlSupportInfo = DirectCast(objInfo, ControlSupportInfo)
    Dim objComp As VBComponent = cInfo.Component

    Return VB6ShapePP_Support.GenerateShapeContainerCodeCS(objComp)
  End Function


End Class
