' Holds clipboard and drag-and-drop data keyed by VB6 numeric format codes and converts it to and
' from a Windows Forms DataObject. Values live in one dictionary, while the file list for format
' 15 is a separate collection that is also stored in that dictionary. GetNetDataObject maps each
' code to a DataFormats name, and CreateFromNetDataObject maps names back, skipping names it has
' no code for. RequestData raises OLESetData on the source control or form for each format whose
' value is still Nothing, so a handler can fill it in through SetData.
Imports System.Windows.Forms
Imports System.Drawing

<VB6Object("VBRUN.DataObject")> _
Public Class VB6DataObject

    ''' <summary>
    ''' A key whose value is Nothing marks a format that has been announced but not yet supplied;
    ''' RequestData looks for exactly these entries.
    ''' </summary>
    Private valueDict As New Dictionary(Of Short, Object)
    ''' <summary>
    ''' Stays Nothing until Files is first read, so a DataObject that never touches files has no
    ''' list.
    ''' </summary>
    Private m_Files As VB6DataObjectFiles

    Private Const ShellIDListArrayFormat As String = "Shell IDList Array"

    ' Clears everything
    '
    Public Sub Clear()
        ' Clear removes the format-15 entry but keeps the Files instance, so later reads of Files
        ' do not re-register format 15; only SetData with format 15 adds it again.
        valueDict.Clear()
        If m_Files IsNot Nothing Then
            m_Files.Clear()
        End If
    End Sub

    ' Returns a VB6DataObjectFiles collection 
    '
    Public ReadOnly Property Files() As VB6DataObjectFiles
        Get
            ' On first access, the new list is registered under format 15 at once, so
            ' GetFormat(15) is True even while the list is empty.
            If m_Files Is Nothing Then
                m_Files = New VB6DataObjectFiles
                EnsureDropFileFormat()
            End If
            Return m_Files
        End Get
    End Property

    ' Extracts the specified data from this DataObject
    ' 
    Public Function GetData(ByVal format As Short) As Object
        Dim res As Object = Nothing
        ' A missing format and a format registered with Nothing both return Nothing; use GetFormat
        ' to tell them apart.
        valueDict.TryGetValue(format, res)
        Return res
    End Function

    ' Determines whether a certain format is available
    '
    Public Function GetFormat(ByVal format As Short) As Boolean
        Return valueDict.ContainsKey(format)
    End Function

    ' Sets the clipboard object to the specified data in the specified format
    '
    Public Sub SetData(Optional ByVal value As Object = Nothing, Optional ByVal format As Short = Short.MinValue)
        ' Short.MinValue marks an omitted format. An Image defaults to 2 (Bitmap), and anything
        ' else, including Nothing, defaults to 1 (Text).
        If format = Short.MinValue Then
            If TypeOf value Is Image Then
                format = 2
            Else
                format = 1
            End If
        End If
        ' For format 15 the paths are appended to Files rather than replacing it. Any exception,
        ' such as a value that is not enumerable, is swallowed, and paths added before the failure
        ' remain.
        If format = 15 Then
            Try
                If value IsNot Nothing Then
                    For Each filepath As String In DirectCast(value, System.Collections.IEnumerable)
                        Files.Add(filepath)
                    Next
                End If
                EnsureDropFileFormat()
            Catch ex As Exception
            End Try
        Else
            ' validate type
            GetNetDataFormat(format)
            ' add to dictionary
            If valueDict.ContainsKey(format) Then
                valueDict.Remove(format)
            End If
            valueDict.Add(format, value)
        End If
    End Sub

    Private Sub EnsureDropFileFormat()
        ' The collection object itself is stored, so paths added to Files later show up through
        ' GetData(15) without another SetData.
        If Not valueDict.ContainsKey(15) Then
            valueDict.Add(15, Files)
        End If
    End Sub

    ' Tries to get all uninitialized formats
    '
    Friend Sub RequestData(ByVal sourceControl As Object)
        ' Pending keys are copied first because OLESetData handlers may call SetData, and changing
        ' the dictionary during its own enumeration would throw.
        Dim consVec As New List(Of Short)
        For Each de As KeyValuePair(Of Short, Object) In valueDict
            If de.Value Is Nothing Then
                consVec.Add(de.Key)
            End If
        Next
        Dim vb6Control As IVB6Control = TryCast(sourceControl, IVB6Control)
        Dim vb6Form As VB6Form = TryCast(sourceControl, VB6Form)
        ' A source that is an IVB6Control is treated as a control even if it is also a form. A
        ' source that is neither gets no events.
        For Each value As Short In consVec
            If vb6Control IsNot Nothing Then
                VB6Utils.DispatchEvent(vb6Control, "OLESetData", Me, value)
            ElseIf vb6Form IsNot Nothing Then
                VB6Utils.DispatchEvent(vb6Form, "OLESetData", Me, value)
            End If
        Next
    End Sub

    ' Creates a standard IDataObject from this VB6 DataObject
    '
    Friend Function GetNetDataObject() As DataObject
        Dim data As New DataObject
        For Each de As KeyValuePair(Of Short, Object) In valueDict
            ' Every key was checked by SetData or by the Files path, so this lookup does not
            ' throw. Key 15 yields FileDrop with the StringCollection as its value.
            Dim dataFormat As String = GetNetDataFormat(de.Key)
            data.SetData(dataFormat, de.Value)
        Next
        ' m_Files is read directly, so no list is created and format 15 is not registered here.
        ' SetFileDropList then replaces the FileDrop entry written by the loop.
        If m_Files IsNot Nothing AndAlso m_Files.Count > 0 Then
            data.SetFileDropList(m_Files)
        End If

        Return data
    End Function

    ' Convert from a standard IDataObject to a VB6 DataObject
    '
    Friend Shared Function CreateFromNetDataObject(ByVal data As IDataObject) As VB6DataObject
        ' For an IDataObject that is not a DataObject, dobj is Nothing. File lists are then never
        ' imported, because FileDrop has no code in GetVB6DataFormat.
        Dim dobj As DataObject = TryCast(data, DataObject)
        Dim res As New VB6DataObject
        ' Passing False lists only formats the source actually stores, not ones it could convert
        ' to.
        For Each dataFormat As String In data.GetFormats(False)
            Dim vb6Format As Short = GetVB6DataFormat(dataFormat)

            ' on DropFiles, fill the dictionary
            If (Not dobj Is Nothing) AndAlso (dataFormat = DataFormats.FileDrop) Then
                Dim FileDrops As System.Collections.Specialized.StringCollection = dobj.GetFileDropList
                If Not FileDrops Is Nothing Then
                    For Each filepath As String In FileDrops
                        res.Files.Add(filepath)
                    Next
                End If

                ' otherwise fill everything else
            ElseIf vb6Format Then
                Try
                    ' A format whose data cannot be read is skipped silently, and the loop
                    ' continues with the other formats.
                    Dim value As Object = data.GetData(dataFormat, False)
                    ' The format is passed explicitly, so SetData's Image/Text defaulting never
                    ' applies on import.
                    res.SetData(value, vb6Format)
                Catch ex As Exception
                End Try
            End If
        Next

        Return res
    End Function

    ''' <summary>
    ''' This mapping mirrors GetVB6DataFormat except for 15, which only goes this way. For example,
    ''' GetNetDataFormat(2) gives DataFormats.Bitmap and GetVB6DataFormat(DataFormats.Bitmap) gives
    ''' 2 back.
    ''' </summary>
    Private Shared Function GetNetDataFormat(ByVal format As Short) As String
        Select Case format
            Case 1 : Return DataFormats.Text
            Case 2 : Return DataFormats.Bitmap
            Case 3 : Return DataFormats.MetafilePict
            Case 8 : Return DataFormats.Dib
            Case 9 : Return DataFormats.Palette
            Case 14 : Return DataFormats.EnhancedMetafile
            Case 15 : Return DataFormats.FileDrop
            Case -16639 : Return DataFormats.Rtf
            Case -16640 : Return DataFormats.SymbolicLink
            Case Else : Throw New ArgumentException("Unsupported data format")
        End Select
    End Function

    ''' <summary>
    ''' A return of 0 tells CreateFromNetDataObject to skip the format.
    ''' </summary>
    Private Shared Function GetVB6DataFormat(ByVal format As String) As Short
        Select Case format
            Case DataFormats.Text : Return 1
            Case DataFormats.Bitmap : Return 2
            Case DataFormats.MetafilePict : Return 3
            Case DataFormats.Dib : Return 8
            Case DataFormats.Palette : Return 9
            Case DataFormats.Rtf : Return -16639
            Case DataFormats.SymbolicLink : Return -16640
            Case Else : Return 0
        End Select
    End Function

    ''' <summary>
    ''' Delegates to VB6Variant so a DataObject can travel inside Variant arguments.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(ByVal var As VB6Variant) As VB6DataObject
        Return VB6Variant.ConvertToType(Of VB6DataObject)(var)
    End Operator

    Public Overloads Shared Widening Operator CType(ByVal obj As VB6DataObject) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6DataObject)(obj)
    End Operator

End Class

''' <summary>
''' Declares Item as the default member, so Files(1) in translated code reaches the indexer below.
''' </summary>
<VB6Object("VBRUN.DataObjectFiles", DefaultMember:="Item")> _
Public Class VB6DataObjectFiles
    Inherits System.Collections.Specialized.StringCollection

    ''' <summary>
    ''' Files(1) reads MyBase.Item(0), and Files(0) throws out of range. Because Item is Shadows,
    ''' code holding a plain StringCollection reference still gets 0-based indexing.
    ''' </summary>
    Default Public Shadows ReadOnly Property Item(ByVal index As Integer) As String
        Get
            Return MyBase.Item(index - 1) ' VB6 arrays are 1-based
        End Get
    End Property

    ''' <summary>
    ''' Same Variant bridging as the data object, applied to the file list.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(ByVal var As VB6Variant) As VB6DataObjectFiles
        Return VB6Variant.ConvertToType(Of VB6DataObjectFiles)(var)
    End Operator

    Public Overloads Shared Widening Operator CType(ByVal obj As VB6DataObjectFiles) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6DataObjectFiles)(obj)
    End Operator

End Class

' compatibility classes for MSComctlLib/MSComCtl2/ComCtl3
'

<VB6Object("MSComctlLib.DataObject")> _
<VB6Translate("VB6DataObject", "", VB6WarningID.None)> _
Public Class VB6DataObject2
    Inherits VB6DataObject
End Class

''' <summary>
''' Like VB6DataObject2 above, this class and the ones after it add no members. Each only registers
''' the same behaviour under another library's name, and VB6Translate maps it back to VB6DataObject.
''' </summary>
<VB6Object("MSComCtl2.DataObject")> _
<VB6Translate("VB6DataObject", "", VB6WarningID.None)> _
Public Class VB6DataObject3
    Inherits VB6DataObject
End Class

<VB6Object("ComCtl3.DataObject")> _
<VB6Translate("VB6DataObject", "", VB6WarningID.None)> _
Public Class VB6DataObject4
    Inherits VB6DataObject
End Class

' compatibility classes for RichTextLib
'

<VB6Object("RichTextLib.DataObject")> _
<VB6Translate("VB6DataObject", "", VB6WarningID.None)> _
Public Class VB6DataObject5
    Inherits VB6DataObject
End Class

' compatibility classes for other OLE controls
'

<VB6Object("MSWLess.DataObject")> _
<VB6Translate("VB6DataObject", "", VB6WarningID.None)> _
Public Class VB6DataObject6
    Inherits VB6DataObject
End Class

<VB6Object("MSMask.DataObject")> _
<VB6Translate("VB6DataObject", "", VB6WarningID.None)> _
Public Class VB6DataObject7
    Inherits VB6DataObject
End Class

<VB6Object("MSDataListLib.DataObject")> _
<VB6Translate("VB6DataObject", "", VB6WarningID.None)> _
Public Class VB6DataObject8
    Inherits VB6DataObject
End Class

<VB6Object("TabDlg.DataObject")> _
<VB6Translate("VB6DataObject", "", VB6WarningID.None)> _
Public Class VB6DataObject9
    Inherits VB6DataObject
End Class

<VB6Object("Threed.SSDataObject")> _
<VB6Translate("VB6DataObject", "", VB6WarningID.None)> _
Public Class VB6DataObject10
    Inherits VB6DataObject
End Class

<VB6Object("ActiveScroll.SSDataObject")> _
<VB6Translate("VB6DataObject", "", VB6WarningID.None)> _
Public Class VB6DataObject11
    Inherits VB6DataObject
End Class

'
' Now VB6DataObjectFiles
'

<VB6Object("MSComctlLib.DataObjectFiles")> _
<VB6Translate("VB6DataObjectFiles", "", VB6WarningID.None)> _
Public Class VB6DataObjectFiles2
    Inherits VB6DataObjectFiles
End Class

''' <summary>
''' Each file-list subclass likewise registers VB6DataObjectFiles under another library's name. Note
''' that VB6DataObject.Files always creates the base class, never these subclasses.
''' </summary>
<VB6Object("MSComCtl2.DataObjectFiles")> _
<VB6Translate("VB6DataObjectFiles", "", VB6WarningID.None)> _
Public Class VB6DataObjectFiles3
    Inherits VB6DataObjectFiles
End Class

<VB6Object("ComCtl3.DataObjectFiles")> _
<VB6Translate("VB6DataObjectFiles", "", VB6WarningID.None)> _
Public Class VB6DataObjectFiles4
    Inherits VB6DataObjectFiles
End Class

<VB6Object("RichTextLib.DataObjectFiles")> _
<VB6Translate("VB6DataObjectFiles", "", VB6WarningID.None)> _
Public Class VB6DataObjectFiles5
    Inherits VB6DataObjectFiles
End Class

<VB6Object("MSWLess.DataObjectFiles")> _
<VB6Translate("VB6DataObjectFiles", "", VB6WarningID.None)> _
Public Class VB6DataObjectFiles6
    Inherits VB6DataObjectFiles
End Class

<VB6Object("MSMask.DataObjectFiles")> _
<VB6Translate("VB6DataObjectFiles", "", VB6WarningID.None)> _
Public Class VB6DataObjectFiles7
    Inherits VB6DataObjectFiles
End Class

<VB6Object("MSDataListLib.DataObjectFiles")> _
<VB6Translate("VB6DataObjectFiles", "", VB6WarningID.None)> _
Public Class VB6DataObjectFiles8
    Inherits VB6DataObjectFiles
End Class

<VB6Object("TabDlg.DataObjectFiles")> _
<VB6Translate("VB6DataObjectFiles", "", VB6WarningID.None)> _
Public Class VB6DataObjectFiles9
    Inherits VB6DataObjectFiles
End Class

<VB6Object("Threed.SSDataObjectFiles")> _
<VB6Translate("VB6DataObjectFiles", "", VB6WarningID.None)> _
Public Class VB6DataObjectFiles10
    Inherits VB6DataObjectFiles
End Class

''' <summary>
''' Last of the aliases; a new library name needs one more subclass with the same two attributes.
''' </summary>
<VB6Object("ActiveScroll.SSDataObjectFiles")> _
<VB6Translate("VB6DataObjectFiles", "", VB6WarningID.None)> _
Public Class VB6DataObjectFiles11
    Inherits VB6DataObjectFiles
End Class
