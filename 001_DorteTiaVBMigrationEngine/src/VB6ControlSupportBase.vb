Imports system.collections.generic
Imports System.EnterpriseServices
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports DorteTia.VB6Library

''' <summary>
''' Bundles everything a control support class needs for one component; all fields are fixed at
''' construction.
''' </summary>
Public Class ControlSupportInfo
   ' the component for which support is requested
   Public ReadOnly Component As VBComponent
   ' if the component is a menu inside a form: the information about the form
   Public ReadOnly RootComponent As VBComponent
   ''' <summary>
   ''' CompRef is the VB reference to the component; CompRefCS is the same with a leading "Me."
   ''' turned into "this.", e.g. "Me.Command1" becomes "this.Command1".
   ''' </summary>
   Public ReadOnly CompRef, CompRefCS As String
   ' the file bytes (in resx format) of the original form
   Public ReadOnly FileBytes() As Byte
   ' the resources handled by the form
   Public ReadOnly Resources As ResourceDictionary
   ' all pragmas
   Public ReadOnly Pragmas As VBPragmaCollection
   ' all interesting components of the form (may be Nothing)
   Public ReadOnly ChildComponents As IEnumerable(Of VBComponent)
   ' do we use c#?
   Public ReadOnly UseCSharp As Boolean = TranslateHelpers.UseCSharp

   Sub New(ByVal comp As VBComponent, ByVal rootComponent As VBComponent, ByVal compRef As String, _
      ByVal fileBytes() As Byte, ByVal resources As ResourceDictionary, _
      ByVal pragmas As VBPragmaCollection, _
      Optional ByVal childComponents As IEnumerable(Of VBComponent) = Nothing)

      Me.Component = comp
      Me.RootComponent = rootComponent
      Me.CompRef = compRef
      Me.FileBytes = fileBytes
      Me.Resources = resources
      Me.Pragmas = pragmas
      Me.ChildComponents = childComponents
      ' With no reference, CompRefCS stays Nothing.
      If Not compRef Is Nothing Then
         Me.CompRefCS = Regex.Replace(compRef, "^Me\.", "this.")
      End If
   End Sub

   ' create a visual basic component
   Public Function CreateVBComponent() As Object
      Return New VBComponent
   End Function

   Public Function CreateVBComponent(ByVal name As String, ByVal typeName As String) As Object
      Return New VBComponent(name, typeName)
   End Function

   Public Function CreateVBComponent(ByVal name As String, ByVal netType As Type, _
         ByVal container As Object) As Object

      Return New VBComponent(name, netType, DirectCast(container, VBComponent))
   End Function

   ' read existing resources of a given component
   Public Function ReadExistingResxSection(ByVal propertyName As String, Optional ByVal defaultValue() As Byte = Nothing) As Byte()
      ' get the project item skipping individual support components (which should return null from VBComponent.ProjectItem)
      If Not Me.Component.Parent Is Nothing AndAlso Not Me.Component.Parent.Symbol Is Nothing Then
         Dim progItem As VBProjectItem = Me.Component.Parent.Symbol.GetProjectItem(False)
         If progItem IsNot Nothing Then
            ' call the ProjectItem's function
            defaultValue = progItem.ReadExistingResxSection(Me.Component, propertyName, defaultValue)
         End If
      End If
      ' When the component has no parent symbol or project item, defaultValue comes back
      ' unchanged.
      Return defaultValue
   End Function

   ' find a component, given its name and index
   Public Function FindComponent(ByVal name As String, ByVal index As Integer) As VBComponent
      ' Returns the first child with that name and array index, or Nothing when none matches.
      If Me.ChildComponents Is Nothing Then Return Nothing
      For Each comp As VBComponent In Me.ChildComponents
         If Functions.EqualStrings(comp.Name, name) AndAlso comp.Index = index Then
            Return comp
         End If
      Next
      Return Nothing
   End Function

   ' for arrays: find the first existing array component
   Public Function FindFirstArrayComponent() As VBComponent
      ' A negative Index means the component is not in a control array, and index 0 is already the
      ' first element. Otherwise the lowest existing index below this one wins: with elements 2, 3
      ' and 5, element 5 gets element 2.
      Dim comp As VBComponent = Me.Component
      Dim index As Integer
      Select Case comp.Index
         Case Is < 0
            Return Nothing
         Case 0
            Return Me.Component
      End Select
      For index = 0 To comp.Index - 1
         Dim v As VBComponent = FindComponent(comp.Name, index)
         If v IsNot Nothing Then
            Return v
         End If
      Next index
      ' we should not come here
      Return Me.Component
   End Function

End Class

''' <summary>
''' Adapts the untyped support entry points to ControlSupportInfo. Subclasses override only the
''' typed overloads they need, and the rest produce no code.
''' </summary>
Public MustInherit Class VB6ControlSupportBase

   Inherits VB6ObjectSupportBase
   ' NOTE: "info" is actually an instance of ControlSupportInfo

   ' parse properties of a given component
   Public Overrides Function ParseProperties(ByVal info As Object) As Object
      ' Any info that is not a ControlSupportInfo throws InvalidCastException here.
      Return ParseProperties(DirectCast(info, ControlSupportInfo))
   End Function

   ' generate code for the given component
   Public Overrides Function GeneratePropertyCode(ByVal info As Object) As String
      Return GeneratePropertyCode(DirectCast(info, ControlSupportInfo))
   End Function

   Public Overrides Function GenerateEpilogueCode(info As Object) As String
      Return GenerateEpilogueCode(DirectCast(info, ControlSupportInfo))
   End Function

   Public Overridable Overloads Function ParseProperties(ByVal info As ControlSupportInfo) As VBComponent()
      Return Nothing
   End Function

   ' generate code for the given component
   Public Overridable Overloads Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
      Return ""
   End Function

   ' generate code for the given component in C#
   Public Overridable Function GeneratePropertyCodeCS(ByVal info As ControlSupportInfo) As String
      Return ""
   End Function
   Public Overridable Overloads Function GenerateEpilogueCode(ByVal info As ControlSupportInfo) As String
      Return ""
   End Function

   ' behaviour for ScaleMode property (that appears in most controls)
   Protected Sub ProcessScaleMode(ByVal info As ControlSupportInfo)
      ' in .NET, all drawing is done in pixels. VB changes the Scale factors
      ' to ensure that other coordinates express pixels. We ignore other scale factors
      Dim comp As VBComponent = info.Component
      ' 0 = user-defined scale, 1 = twips (the default)
      Dim scaleMode As Integer = comp.GetPropertyValue("ScaleMode", 1)
      ' Mode 0 keeps every scale property. Mode 1 also drops ScaleMode itself. Any other mode
      ' keeps ScaleMode but drops the four scale values.
      Select Case scaleMode
         Case 0
            ' user-defined scale: keep all scale properties
         Case 1
            comp.ExcludedProperties.Add("ScaleMode")
         Case Else
            ' other scale modes? not supported
      End Select
      If scaleMode <> 0 Then
         comp.ExcludedProperties.AddRange( _
            New String() {"ScaleWidth", "ScaleHeight", "ScaleLeft", "ScaleTop"})
      End If
   End Sub

   ' some language elements use the ClientLeft, ClientTop, ClientWidth, ClientHeight
   ' properties (e.g., the Form object); Translate these properties to Pixels and
   ' generate a matching code
   Protected Function ProcessClientSize(ByVal info As ControlSupportInfo) As String
      Dim comp As VBComponent = info.Component
      Dim left, top, width, height As Integer
      ' Twips become pixels by dividing by twips per pixel: 1440 twips at 15 twips per pixel gives
      ' 96 pixels. CInt rounds halves to even.
      Dim scaleFactorX As Double = TranslateHelpers.GetTwipsPerPixelsX()
      Dim scaleFactorY As Double = TranslateHelpers.GetTwipsPerPixelsY()
      left = CInt(comp.GetPropertyValue("ClientLeft", 0.0F) / scaleFactorX)
      top = CInt(comp.GetPropertyValue("ClientTop", 0.0F) / scaleFactorY)
      width = CInt(comp.GetPropertyValue("ClientWidth", 0.0F) / scaleFactorX)
      height = CInt(comp.GetPropertyValue("ClientHeight", 0.0F) / scaleFactorY)

      ' add non-client surface to top/height for *.Designer.vb files
      If comp.NetType Is ExternalObjectsHelpers.DefaultFormType Then
         height += comp.DeltaTop
         FixLocationAndSize(comp, left, top, width, height)
      End If

      ' Once turned into Location and ClientSize, these four are marked excluded.
      comp.ExcludedProperties.AddRange( _
         New String() {"ClientLeft", "ClientTop", "ClientWidth", "ClientHeight"})

      Dim code As String = ""
      ' Both branches emit the same two assignments; C# needs "new", a trailing semicolon and the
      ' "this." reference.
      If Not info.UseCSharp Then
         code = OutputCode.FormatString( _
            "§t§t§0.Location = New System.Drawing.Point(§1, §2)§n" & _
            "§t§t§0.ClientSize = New System.Drawing.Size(§3, §4)§n", _
            info.CompRef, left, top, width, height)
      Else
         code = OutputCode.FormatString( _
            "§t§t§0.Location = new System.Drawing.Point(§1, §2);§n" & _
            "§t§t§0.ClientSize = new System.Drawing.Size(§3, §4);§n", _
            info.CompRefCS, left, top, width, height)
      End If
      Return code
   End Function

   ' take into account the border width, depending on the BorderStyle property
   ' left, top, width and height are modified in-place
   Private Sub FixLocationAndSize(ByVal comp As VBComponent, _
               ByRef left As Integer, ByRef top As Integer, _
               ByRef width As Integer, ByRef height As Integer)

      ' A missing BorderStyle counts as sizable. Any BorderStyle not listed leaves both deltas at
      ' 0.
      Dim borderStyle As VBRUN.FormBorderStyleConstants = _
         comp.GetPropertyValue("BorderStyle", VBRUN.FormBorderStyleConstants.vbSizable)
      Dim widthDelta, heightDelta As Integer
      Select Case borderStyle
         Case VBRUN.FormBorderStyleConstants.vbBSNone
            Return
         Case VBRUN.FormBorderStyleConstants.vbFixedSingle, VBRUN.FormBorderStyleConstants.vbFixedDialog
            widthDelta = 3 : heightDelta = 25
         Case VBRUN.FormBorderStyleConstants.vbSizable
            widthDelta = 8 : heightDelta = 30
         Case VBRUN.FormBorderStyleConstants.vbFixedToolWindow
            widthDelta = 3 : heightDelta = 21
         Case VBRUN.FormBorderStyleConstants.vbSizableToolWindow
            widthDelta = 8 : heightDelta = 26
      End Select

      ' Example: a sizable form at 120, 90 ends up at 112, 60. width and height are passed back
      ' unchanged.
      left -= widthDelta : top -= heightDelta
   End Sub

   ' convert a date property to a format useful in VB.NET and remove from collection of components
   Protected Function ConvertDateProperty(ByVal info As ControlSupportInfo, ByVal propertyName As String) As String
      ' A value of 0 counts as no date and yields "".
      Dim prop As Double = info.Component.GetPropertyValue(propertyName, 0.0)

      ' The property is removed before conversion, so it is gone even when conversion fails and ""
      ' is returned.
      If prop <> 0 Then
         ' remove the property
         info.Component.Properties.Remove(propertyName)
         ' and convert to a date value string
         Try
            Dim d As DateTime = VB6Support.DoubleToDate6(prop)
            If Not info.UseCSharp Then
               Return OutputCode.FormatCode("New Date(§0, §1, §2, §3, §4, §5)", _
                  d.Year, d.Month, d.Day, d.Hour, d.Minute, d.Second)
            Else
               Return OutputCode.FormatCode("new System.DateTime(§0, §1, §2, §3, §4, §5)", _
                  d.Year, d.Month, d.Day, d.Hour, d.Minute, d.Second)
            End If
         Catch ex As Exception
            ' failed to convert: just don't care about
         End Try
      End If
      Return ""
   End Function

   ''' <summary>
   ''' The warning is dropped silently when the parent symbol has no project item.
   ''' </summary>
   Protected Sub LogWarning(ByVal info As ControlSupportInfo, ByVal category As ParserMessageCategory, ByVal msg As String, ByVal ParamArray args As Object())
      Dim prjItem As VBProjectItem = info.Component.Parent.Symbol.GetProjectItem(False)
      If prjItem IsNot Nothing Then
         prjItem.Solution.LogWarning(category, msg, args)
      End If
   End Sub

End Class
