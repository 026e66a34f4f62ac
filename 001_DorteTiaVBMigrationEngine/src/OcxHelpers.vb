' Moves a VB6 component's settings onto a .NET ActiveX host control and produces the designer code
' that restores its saved state. AssignSimpleProperties runs AssignTagProperty first, so the Tag
' and data/help properties are combined into one Tag string before the generic copy skips them.
' SerializeOcxState stores the control's state as a resource named after the component's NetName
' plus ".OcxState". GenerateOcxStateCode emits a line only when that resource exists, so
' serialization must run first for the code to appear.
Imports System.Windows.Forms
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports DorteTia.VB6Library

Public Class OcxHelpers

    ''' <summary>
    ''' Names passed in assignTheseProps are exempt from the skip rules below. Only properties that
    ''' are not skipped are added to ExcludedProperties at the end of the loop.
    ''' </summary>
    Public Shared Sub AssignSimpleProperties(ByVal info As ControlSupportInfo, ByVal axCtrl As AxHost, ByVal ParamArray assignTheseProps() As String)

        ' == preserve Tag property first
        AssignTagProperty(info, axCtrl)

        ' == simply copy all properties to the AxHost control
        For Each de As KeyValuePair(Of String, Object) In info.Component.Properties
            Dim propName As String = de.Key
            Dim value As Object = de.Value

            ' == skip if needed
            If Array.IndexOf(assignTheseProps, propName) < 0 Then
                ' Skipped names leave the loop early, so they are not added to ExcludedProperties
                ' here and may still be emitted elsewhere.
                If propName.StartsWith("_") Then Continue For
                If Functions.IsAnyOf(propName, _
                        "CausesValidation", "Height", "Index", "Left", "Name", "TabIndex", "TabStop", _
                        "DataField", "DataMember", "DataSource", "HelpContextID", _
                        "WhatsThisHelpID", "Tag", "ToolTipText", "Top", "Visible", "Width", "DragMode", "DragIcon") Then
                    Continue For
                End If
            End If

            ' == convert ActiveX color to .NET color
            Try
                ' A numeric value for a property whose .NET type is a color is converted from an
                ' OLE color. Any reflection or conversion exception is ignored and the original
                ' value is kept.
                Dim pi As Reflection.PropertyInfo = axCtrl.GetType().GetProperty(propName)
                If pi IsNot Nothing AndAlso TranslateHelpers.IsColorType(pi.PropertyType) AndAlso IsNumeric(value) Then
                    value = VB6Support.FromOleColor6(CType(value, Integer))
                End If
            Catch ex As Exception
            End Try

            ' == assign to the control
            If propName.IndexOf("."c) < 0 AndAlso Not propName.StartsWith("_") Then
                Functions.SetProperty(axCtrl, propName, value)
            End If

            ' == mark (but don't emit) property code as done
            info.Component.ExcludedProperties.Add(propName)
        Next
    End Sub

    ''' <summary>
    ''' Each property that is present adds one formatted "§0=§1;" fragment, in the fixed order of
    ''' the array.
    ''' </summary>
    Private Shared Sub AssignTagProperty(ByVal info As ControlSupportInfo, ByVal axCtrl As AxHost)
        Dim comp As VBComponent = info.Component
        Dim newTagString As String = ""

        ' == pull the Component properties
        For Each propName As String In New String() {"Tag", "DataField", "DataMember", "DataSource", "HelpContextID", "WhatsThisHelpID"}
            If comp.Properties.ContainsKey(propName) Then
                Dim value As String = comp.GetPropertyValue(Of String)(propName, "")
                newTagString &= OutputCode.FormatCode("§0=§1;", propName, value)
                ' Tag stays in the component's property set, and its value is overwritten below.
                ' The other folded properties are excluded so their code is not emitted
                ' separately.
                If propName <> "Tag" Then
                    comp.ExcludedProperties.Add(propName)
                End If
            End If
        Next

        ' == assign the tag property
        axCtrl.Tag = newTagString
        ' The control's Tag is always replaced, with an empty string if nothing was found. The
        ' component's Tag changes only when at least one fragment exists.
        If newTagString.Length > 0 Then
            comp.SetProperty("Tag", newTagString)
        End If
    End Sub

    ''' <summary>
    ''' Bytes from the existing resx section take precedence. Otherwise the live OcxState is
    ''' binary-serialized, and if there is no state, no resource is added.
    ''' </summary>
    Public Shared Sub SerializeOcxState(ByVal info As ControlSupportInfo, ByVal axCtrl As AxHost)

        ' == expect byte array to be given from Resources.resx:
        ' == AxHost.State, serialized in BASE64 format
        Dim data() As Byte = info.ReadExistingResxSection("OcxState", Nothing)

        Dim res As VBResource
        Dim resourceName As String

        ' == if resource data is not given by resx, serialize the object from the
        ' == AxHost and check whether we get an ocx state at all (else skip)
        If data Is Nothing Then

            If axCtrl.OcxState Is Nothing Then Return

            Dim strm As New MemoryStream
            Dim frm As New BinaryFormatter
            frm.Serialize(strm, axCtrl.OcxState)
            data = strm.GetBuffer()
        End If

        ' == get the resource name and create a new VBResource object
        ' == save it to the support resources
        resourceName = String.Format("{0}.OcxState", info.Component.NetName)
        ' This key must match the name looked up in GenerateOcxStateCode, or no restore code is
        ' generated.
        res = New VBResource(resourceName, data, Nothing, Nothing, "application/x-microsoft.net.object.binary.base64")
        info.Resources.Add(res.Name, res)
    End Sub

    Public Shared Function GenerateOcxStateCode(ByVal info As Object) As String
        ' The cast throws if the argument is not a ControlSupportInfo.
        Return OcxHelpers.GenerateOcxStateCode(CType(info, ControlSupportInfo))
    End Function

    Public Shared Function GenerateOcxStateCode(ByVal info As ControlSupportInfo) As String
        If TranslateHelpers.UseCSharp Then
            Return GenerateOcxStateCodeCS(info)
        End If

        Dim resName As String = info.Component.NetName & ".OcxState"
        Dim d As String = ""

        ' Without the resource the result is an empty string, so no OcxState line is written.
        If info.Resources.ContainsKey(resName) Then
            d = String.Format("§t§t{0}.OcxState = CType(resources.GetObject(""{1}""), System.Windows.Forms.AxHost.State){2}", _
                              info.CompRef, resName, vbCrLf)
        End If
        Return d
    End Function

    Private Shared Function GenerateOcxStateCodeCS(ByVal info As ControlSupportInfo) As String
        Dim resName As String = info.Component.NetName & ".OcxState"
        Dim d As String = ""

        If info.Resources.ContainsKey(resName) Then
            d = String.Format("§t§t{0}.OcxState = (System.Windows.Forms.AxHost.State)resources.GetObject(""{1}""); {2}", _
                              info.CompRef, resName, vbCrLf)
        End If
        Return d
    End Function
End Class
