Imports DorteTia.VB6Library

''' <summary>
''' Migrates list and combo controls, switching a list box to its checked-list type when needed
''' and decoding the binary List and ItemData properties.
''' </summary>
<VB6ControlSupport(GetType(VB6ListBox))> _
<VB6ControlSupport(GetType(VB6WLList))> _
<VB6ControlSupport(GetType(VB6ComboBox))> _
<VB6ControlSupport(GetType(VB6WLCombo))> _
<VB6ControlSupport(GetType(VB6CheckedListBox))> _
<VB6ControlSupport(GetType(VB6WLCheckedList))> _
Public Class VB6ListBox_Support : Inherits VB6ControlSupportBase

    Public Overrides Function ParseProperties(ByVal info As ControlSupportInfo) As VBComponent()
        Dim vb6Component As VBComponent = info.Component

        ' /////////////////////////////////////////////////////////////////////////////////////////////
        ' CheckedList Special Behavior
        ' /////////////////////////////////////////////////////////////////////////////////////////////

        ' A listbox whose Style is 1 (checkbox) is migrated to the checked list version;
        ' the elements of a control array follow the first element of the array.

        Dim useCheckedList As Boolean = False
        ' Example: VB6ListBox becomes VB6CheckedListBox, and VB6WLList becomes
        ' VB6WLCheckedList.
        Dim checkedListBase As String = vb6Component.NetTypeName.Replace("List", "CheckedList")
        Dim isListBoxType As Boolean = Functions.IsAnyOf(vb6Component.NetTypeName, GetType(VB6ListBox).FullName, GetType(VB6WLList).FullName)

        ' If the compoent is a list that use the style checkboxes, then use the checkbox version
        If isListBoxType AndAlso (vb6Component.GetPropertyValue(Of Integer)("Style", 0) = 1) Then
            useCheckedList = True
        End If

        ' If the component is an array, examine it
        If isListBoxType Then
            ' If the array is of Checklist type, then use the checkbox version
            Dim firstComp = info.FindFirstArrayComponent()

            If Not firstComp Is Nothing Then
                ' In a control array the first element decides the type: an element's own
                ' Style is overridden, whether it is 0 or 1.
                useCheckedList = (firstComp.GetPropertyValue(Of Integer)("Style", 0) = 1) OrElse (Not String.IsNullOrEmpty(firstComp.NetTypeName) AndAlso (firstComp.NetTypeName = checkedListBase))
            End If
        End If

        ' Adjust control typename
        If useCheckedList Then
            'New Type
            vb6Component.NetTypeName = checkedListBase
        End If


        ' /////////////////////////////////////////////////////////////////////////////////////////////
        ' Data extraction
        ' /////////////////////////////////////////////////////////////////////////////////////////////
        ' VB6 listbox has 'List' and 'ItemData' properties that are binary encoded
        Dim listCtlType As String = vb6Component.NetTypeName
        ' Read after any renaming; a WL list switched to its checked-list type still takes
        ' the WL path below.
        Dim BinaryBaseTest As Boolean = Functions.IsAnyOf(listCtlType, GetType(VB6WLList).FullName, GetType(VB6WLCombo).FullName, GetType(VB6WLCheckedList).FullName)

        ' The WL types carry ItemData inside the List data, so only List is decoded for them.
        If Not BinaryBaseTest Then
            ResourceUtils.ReplaceBinaryProperty(vb6Component, "List", info.FileBytes, VB6BinaryFormat.StringList, Nothing)
            ResourceUtils.ReplaceBinaryProperty(vb6Component, "ItemData", info.FileBytes, VB6BinaryFormat.StringList, Nothing)
        Else
            ' Notes:
            ' VB6WLCombo & VB6WLList don't need to manage ItemData because it is encoded in the list.
            ResourceUtils.ReplaceBinaryProperty(vb6Component, "List", info.FileBytes, VB6BinaryFormat.WLStringList, Nothing)
        End If


        Return Nothing
    End Function

    Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
        Dim vb6Component As VBComponent = info.Component
        Dim CompRef = info.CompRef
        Dim code As String = ""

        ' ====================================================================
        ' Read the items of the list into a string array
        ' ====================================================================
        Dim lst() As String = Nothing
        lst = vb6Component.GetPropertyValue(Of String())("List", lst)

        Dim itemData() As String = Nothing
        itemData = vb6Component.GetPropertyValue(Of String())("ItemData", itemData)

        ' Nothing is emitted unless both List and ItemData were decoded.
        If Not lst Is Nothing AndAlso Not itemData Is Nothing Then
            ' ====================================================================
            ' Store the list items and their ItemData values in the ItemDataValues property
            ' ====================================================================
            If lst.Length > 0 Then
                Dim newList As New List(Of String)
                ' Builds a flat list of item and value pairs, one pair per ItemData entry that has a list item.
                For cnt As Integer = 0 To Math.Min(itemData.Length, lst.Length) - 1
                    newList.Add(lst(cnt))
                    Dim key As String = "0"
                    If itemData.Length <= lst.Length Then
                        key = itemData(cnt).ToString()
                    End If
                    newList.Add(key)
                Next

                ' Create ItemDataValues property list
                Dim itemList As String = TranslateHelpers.EmbedInQuotes(Functions.ArrayToCodeString(newList.ToArray), False)
                If Not info.UseCSharp Then
                    code &= OutputCode.FormatString("§t§t§0.ItemDataValues = §1§n", info.CompRef, itemList)
                Else
                    code &= OutputCode.FormatString("§t§t§0.ItemDataValues = §1;§n", info.CompRefCS, itemList)
                End If

            End If
        End If

        Return code
    End Function

End Class
