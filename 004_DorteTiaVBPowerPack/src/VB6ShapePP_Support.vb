' Moves rectangle, oval and line controls into one ShapeContainer per parent during migration and
' emits that container's setup code. Parsing registers the container in the shared ShapeContainers
' map the first time a parent needs one. For shapes, parsing also switches the target type to the
' oval class when the shape, or its array's first element, is an oval or circle. Generation emits
' the container block once, listing every hosted control, then drops the map entry, so all parsing
' for a parent must finish before its first generation call.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.PowerPacks
Imports DorteTia.VB6Library
Imports DorteTia.VBMigrationEngine

<VB6ControlSupport(GetType(VB6ShapePP))>
<VB6ControlSupport(GetType(VB6ShapeOvalPP))>
Public Class VB6ShapePP_Support
  Inherits VB6ObjectSupportBase


  ''' <summary>
  ''' Keyed by the original parent component, valued with its shape container; it is shared by all
  ''' instances and across forms until code generation removes an entry.
  ''' </summary>
  Public Shared ShapeContainers As New Dictionary(Of Object, Object)


  Public Overrides Function ParseProperties(objInfo As Object) As Object

    Dim cInfo As ControlSupportInfo
    Dim objComp As VBComponent
    Dim objComp_NotNull As VBComponent
    Dim vCtls() As VBComponent
    Dim intShape As VB6Library.VBRUN.ShapeConstants
    Dim blnIsOval As Boolean

    cInfo = DirectCast(objInfo, ControlSupportInfo)
    objComp = cInfo.Component
    vCtls = GetShapeContainer(objComp)

    intShape = objComp.GetPropertyValue(Of VBRUN.ShapeConstants)("Shape", 0)
    blnIsOval = (intShape = VBRUN.ShapeConstants.vbShapeOval OrElse intShape = VBRUN.ShapeConstants.vbShapeCircle)

    'if the first of the control array defines an Oval, the whole array is turned into a ShapeOvalPP component
    objComp_NotNull = cInfo.FindFirstArrayComponent()
    If objComp_NotNull IsNot Nothing Then
      intShape = objComp_NotNull.GetPropertyValue(Of VBRUN.ShapeConstants)("Shape", 0)
      blnIsOval = (intShape = VBRUN.ShapeConstants.vbShapeOval OrElse intShape = VBRUN.ShapeConstants.vbShapeCircle)
    End If

    ' NetType is only ever switched to the oval type here, never back.
    If blnIsOval Then
      objComp.NetType = GetType(VB6ShapeOvalPP)
    End If

    Return vCtls

  End Function

  Public Overrides Function GeneratePropertyCode(objInfo As Object) As String
    Dim cInfo As ControlSupportInfo

    cInfo = DirectCast(objInfo, ControlSupportInfo)
    If cInfo.UseCSharp Then Return GeneratePropertyCodeCS(cInfo)

    Dim objComp As VBComponent = cInfo.Component
    Return GenerateShapeContainerCode(objComp)
  End Function


  Public Function GeneratePropertyCodeCS(objInfo As Object) As String
    Dim cInfo As ControlSupportInfo = DirectCast(objInfo, ControlSupportInfo)
    Dim objComp As VBComponent = cInfo.Component

    Return GenerateShapeContainerCodeCS(objComp)
  End Function


  Friend Shared Function GetShapeContainer(objComp As Object) As Object
    Dim vbComp As VBComponent = objComp
    Dim vbCntr As VBComponent = vbComp.Container
    Dim vbShpCntr As VBComponent
    Dim objCtl As Object
    Dim vCtls() As VBComponent = Nothing

    vbShpCntr = Nothing
    objCtl = Nothing
    ' A later shape on the same parent reuses the container and leaves vCtls as Nothing, so only
    ' the first caller reports a new control.
    If ShapeContainers.TryGetValue(vbCntr, objCtl) Then
      vbShpCntr = objCtl

    Else
      'create a shape container
      vbShpCntr = New VBComponent(vbCntr.NetName & "_ShapeContainer", "Microsoft.VisualBasic.PowerPacks.ShapeContainer")
      vbShpCntr.NetType = GetType(VB6LinePP).BaseType.Assembly.GetType("Microsoft.VisualBasic.PowerPacks.ShapeContainer")
      vbShpCntr.Container = vbCntr
      vbShpCntr.DeltaTop = vbCntr.DeltaTop
      vbShpCntr.DeltaLeft = vbCntr.DeltaLeft
      ShapeContainers.Add(vbCntr, vbShpCntr)
      vCtls = {vbShpCntr}
    End If

    vbComp.Container = vbShpCntr
    vbCntr.Components.Remove(vbComp)
    vbShpCntr.Components.Add(vbComp)

    Return vCtls

  End Function

  Friend Shared Function GenerateShapeContainerCode(objComp As Object) As String
    Dim vbComp As VBComponent = objComp
    Dim vbShpCont As VBComponent
    Dim i As Integer, strSep As String
    Dim strResult As String = ""

    'create the ShapeContainer
    vbShpCont = vbComp.Container
    ' The check-and-remove makes the container block appear once per parent: the first hosted
    ' control to generate code emits it, and later ones find no entry and return an empty string.
    If ShapeContainers.ContainsKey(vbShpCont.Container) Then
      ShapeContainers.Remove(vbShpCont.Container)
      strResult &= String.Format("§t§tMe.{0}.Location = New System.Drawing.Point(3, 3){3}§t§tMe.{0}.Margin = New System.Windows.Forms.Padding(0){3}§t§tMe.{0}.Size = new System.Drawing.Size({1}, {2}){3}§t§tMe.{0}.TabStop = False{3}§t§tMe.{0}.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() ", vbShpCont.Name, 2048, 2048, vbNewLine)
      strResult &= "{ _ " & vbNewLine
      For i = 0 To vbShpCont.Components.Count - 1
        ' Every entry but the last ends with a comma and line continuation, and the last closes
        ' the array and the AddRange call, so three shapes give two separators and one closer.
        strSep = IIf(i < vbShpCont.Components.Count - 1, ", _ ", "})").ToString()
        strResult &= String.Format("§t§t§tMe.{0}{1}", vbShpCont.Components(i).NetName, strSep) & vbNewLine
      Next

    End If

    Return strResult

  End Function

  Friend Shared Function GenerateShapeContainerCodeCS(objComp As Object) As String
    Dim vbComp As VBComponent = objComp
    Dim vbShpCont As VBComponent
    Dim i As Integer, strSep As String
    Dim strResult As String = ""

    'create the ShapeContainer
    vbShpCont = vbComp.Container
    ' Same once-per-parent rule as the Visual Basic path; both paths share the map, so whichever
    ' runs first for a parent consumes the entry.
    If ShapeContainers.ContainsKey(vbShpCont.Container) Then
      ShapeContainers.Remove(vbShpCont.Container)
      strResult &= String.Format("§t§tthis.{0}.Location = new System.Drawing.Point(3, 3);{3}§t§tthis.{0}.Margin = new System.Windows.Forms.Padding(0);{3}§t§tthis.{0}.Size = new System.Drawing.Size({1}, {2});{3}§t§tthis.{0}.TabStop = false;{3}§t§tthis.{0}.Shapes.AddRange(new Microsoft.VisualBasic.PowerPacks.Shape[] ", vbShpCont.Name, 2048, 2048, vbNewLine)
      strResult &= "{ " & vbNewLine
      For i = 0 To vbShpCont.Components.Count - 1
        strSep = IIf(i < vbShpCont.Components.Count - 1, ", ", "});").ToString()
        strResult &= String.Format("§t§t§tthis.{0}{1}", vbShpCont.Components(i).NetName, strSep) & vbNewLine
      Next

    End If

    Return strResult

  End Function

End Class
