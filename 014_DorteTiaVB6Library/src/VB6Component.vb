Option Strict On

Imports System.Runtime.InteropServices
Imports System.ComponentModel

'******************************************************************
' Class VB6Component
'
' This class is a base class for VB6-compatibility UserControls. It is
' also used to provide VB6-compatible serialization. Finally, VB6Component
' standardizes some behaviors present in the .NET control classes that
' are otherwise inconsistent.
'
<ToolboxItem(False)> _
Public Class VB6Component
   Inherits System.ComponentModel.Component
   Implements IVB6Component, IVB6HasParentForm

   ''' <summary>
   ''' Name starts as "", not Nothing. The parent stays Nothing until ParentForm is assigned, and
   ''' Tag is Nothing.
   ''' </summary>
   Private m_Name As String = ""
   Private m_Parent As Object
   Private m_Tag As Object = Nothing

   ' Specifies a programming identifier string used to refer to a control at run time. Read/write.
   ' Note: You can use the Form Name in application code to refer to a control or form.

   Public Property Name As String Implements IVB6Component.Name
      Get
         Return m_Name
      End Get
      Set(ByVal value As String)
         m_Name = value
      End Set
   End Property

   ' Index
   ' Uniquely identifies a control if it's in a control array.
   '
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property Index As Short Implements IVB6Component.Index
      Get
         ' The index is computed by GetControlIndex on every read, not stored. It is hidden from
         ' the property grid and from designer code, so it is never written out.
         Return GetControlIndex(Me)
      End Get
   End Property

   ' Returns a reference to the object that contains a control. Read-only.
   ' Note: One of the uses for this property is to enable a control contained
   ' in a control array to know the Form on which its container resides. This
   ' is especially useful when you are using multiple instances of a form.

   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property Parent As Object Implements IVB6Component.Parent
      Get
         ' The only path that sets this is the ParentForm setter, so Parent is Nothing until that
         ' setter runs.
         Return m_Parent
      End Get
   End Property

   '*****************************************************************
   '
   ' ParentForm
   '
   ' Sets/gets the parent form of a VB6.UserControl. We maintain a different
   ' property so that determining the Parent of a VB6Component instance
   ' can be deterministically resolved. Otherwise the translation tool
   ' would need to translate each instance of VB6.UserControl.Parent with
   ' VB6Helpers.Parent() or some other mechanism that could lead to complexity
   ' and duplication.
   ' 
   <Browsable(False)> _
   Public Property ParentForm As IVB6ComponentContainer Implements IVB6HasParentForm.ParentForm
      Get
         ' Nothing reads back as Nothing. A stored object that does not implement
         ' IVB6ComponentContainer throws InvalidCastException here.
         Return CType(m_Parent, IVB6ComponentContainer)
      End Get
      Set(ByVal value As IVB6ComponentContainer)
         ' set parent container
         m_Parent = SetParentForm(Me, value)
      End Set
   End Property

   ' for backward compatibility with pre-existing 6.0 templates
   <Browsable(False), ParenthesizePropertyName(True)> _
   Public Property Name6 As String Implements IVB6HasParentForm.Name6
      Get
         ' Name6 reads and writes the same field as Name, so a change through either one is seen
         ' by both.
         Return Name
      End Get
      Set(ByVal value As String)
         Name = value
      End Set
   End Property

   ''' <summary>
   ''' StringConverter lets Tag be edited as text in the property grid. The Nothing default means
   ''' the designer writes out no Tag unless it was set.
   ''' </summary>
   <DefaultValue(CType(Nothing, String)), TypeConverter(GetType(StringConverter)), _
         Category("Misc")> _
   Public Property Tag As Object
      Get
         Return m_Tag
      End Get
      Set(ByVal value As Object)
         m_Tag = value
      End Set
   End Property

   '*****************************************************************
   ' Object
   '
   ' The Object class defines some methods that the VB6.UserControl class
   ' makes available to its' derived classes. VB.NET's System.Object class
   ' doesn't define these methods. An upgraded project that uses User
   ' Controls requires these members to properly execute. The Object property
   ' enable projects to be upgraded without modification and still function.
   '
   ' This member is deprecated and should only be used as part of an upgrade
   ' effort. It should be removed as part of any cleanup after the upgrade.
   '
   <Browsable(False), VB6Annotation(WarningID:=VB6WarningID.Object)>
   <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property [Object] As Object
      Get
         ' Always returns this component itself.
         Return Me
      End Get
   End Property
End Class
