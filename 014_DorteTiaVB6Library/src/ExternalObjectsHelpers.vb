' Holds shared default .NET types for migrated VB6 forms and controls, and resolves the parent of
' a control-like object. SetDefaultObjectTypes fills the Default*Type fields through
' ConvertTypeNameToNetType and derives DefaultControlType from the form type. The parent lookup
' uses Control.Parent, then a VB6SSTab fallback for tab pages, and then reflection on PowerPacks
' base types.
Option Strict On
Option Explicit On

Imports System.Data.Odbc
Imports System.Runtime.InteropServices.Marshal


''' <summary>
''' A collection of methods useful for external objects migration
''' </summary>
Public Module ExternalObjectsHelpers

    Public LibraryNamespace As String = GetType(VB6Utils).Namespace
    Public LibraryAssembly As System.Reflection.Assembly = GetType(VB6Utils).Assembly

    Public DefaultControlType As Type
    Public DefaultFormType As Type
    Public DefaultMdiFormType As Type
    Public DefaultUserControlType As Type
    Public DefaultPropertyPageType As Type
    Public DefaultUserDocumentType As Type
    Public DefaultDataEnvironmentType As Type

    Public Function GetControlParentProperty(ByVal ctrl As Control) As Object
        Dim parent As Object = ctrl.Parent
        ' A TabPage with no Parent is resolved through VB6SSTab.
        If parent Is Nothing AndAlso TypeOf ctrl Is TabPage Then
            parent = VB6SSTab.GetTabPageParent(DirectCast(ctrl, TabPage))
        End If
        Return parent
    End Function

    Public Function GetControlParentProperty(ByVal control As Object) As Object
        Dim ctrl As Control = TryCast(control, Control)
        If ctrl IsNot Nothing Then Return GetControlParentProperty(ctrl)
        ' look for a "Parent" property in subclasses from the PowerPacks
        Dim ctrlBaseType As Type = control.GetType.BaseType
        ' The loop walks up the base types until it reaches one declared in a PowerPacks
        ' namespace, or runs out of base types.
        Do Until ctrlBaseType Is Nothing OrElse ctrlBaseType.Namespace = "Microsoft.VisualBasic.PowerPacks" OrElse ctrlBaseType.Namespace = "Microsoft.VisualBasic.PowerPacks2"
            ctrlBaseType = ctrlBaseType.BaseType
        Loop
        If ctrlBaseType Is Nothing Then Return Nothing
        Try
            ' The property is looked up on the PowerPacks base type, not on the concrete subclass.
            Dim parentProp As System.Reflection.PropertyInfo = ctrlBaseType.GetProperty("Parent")
            If parentProp IsNot Nothing Then
                Return parentProp.GetValue(control, Nothing)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Sub SetDefaultObjectTypes()
        DefaultFormType = ConvertTypeNameToNetType("VB.Form", Nothing, False)
        DefaultMdiFormType = ConvertTypeNameToNetType("VB.MDIForm", Nothing, False)
        DefaultUserControlType = ConvertTypeNameToNetType("VB.UserControl", Nothing, False)
        DefaultPropertyPageType = ConvertTypeNameToNetType("VB.PropertyPage", Nothing, False)
        DefaultUserDocumentType = ConvertTypeNameToNetType("VB.UserDocument", Nothing, False)
        DefaultDataEnvironmentType = ConvertTypeNameToNetType("DERuntimeObjects.DataEnvironment", Nothing, False)


        If DefaultFormType IsNot Nothing Then
            ' The control type is taken four levels up the form type's base chain. When the form
            ' type cannot be resolved, DefaultControlType keeps its previous value.
            DefaultControlType = DefaultFormType.BaseType.BaseType.BaseType.BaseType
        End If
    End Sub

End Module
