Imports System.ComponentModel
Imports System.Runtime.InteropServices

''' <summary>
''' VB6-style Forms collection that merges tracked VB6 forms with the Windows Forms open-forms
''' collection.
''' </summary>
<VB6Object("VB.Forms", DefaultMember:="Item")> _
Public Class VB6Forms
   Implements IEnumerable

   Public EnforceOldBehavior As Boolean = False

   Private m_ClientAssembly As System.Reflection.Assembly
   Private OpenForms As System.Windows.Forms.FormCollection

   ''' <summary>
   ''' Shared across all instances: every VB6Forms sees and changes the same list of loaded
   ''' forms.
   ''' </summary>
   Private Shared LoadedForms As New List(Of System.Windows.Forms.Form)

   Friend Sub New(ByVal forms As System.Windows.Forms.FormCollection)
      OpenForms = forms
   End Sub

   Public Sub New(ByVal clientAssembly As System.Reflection.Assembly, ByVal forms As System.Windows.Forms.FormCollection)
      Me.m_ClientAssembly = clientAssembly
      Me.OpenForms = forms
   End Sub

   Public ReadOnly Property Count() As Integer
      Get
         ' Count, Item and enumeration each rebuild the merged list, so an index can point at a
         ' different form after forms open or close. For Each runs over a copy, so closing
         ' forms inside the loop doesn't disturb it.
         Return GetMergedCollections.Count
      End Get
   End Property

   Default Public ReadOnly Property Item(ByVal index As Integer) As Object
      Get
         ' Zero-based index into the merged list. Out of range throws
         ' ArgumentOutOfRangeException.
         Return GetMergedCollections.Item(index)
      End Get
   End Property

   ' Implementing the IEnumerable interface makes the For..Each construct work
   Public Function GetEnumerator() As System.Collections.IEnumerator _
                                                   Implements System.Collections.IEnumerable.GetEnumerator
      Return GetMergedCollections.GetEnumerator
   End Function

   Private Function GetMergedCollections() As List(Of System.Windows.Forms.Form)
      If EnforceOldBehavior Then
         Return GetMergedCollections_OldBehavior()
      Else

         Dim result As New List(Of System.Windows.Forms.Form)

         ' We implicitely add all VB6 forms. However, this may include VB6 forms coming from an
         ' other assembly if the VB.Forms collection was fetched directly in this VB6Project class.
         If m_ClientAssembly IsNot Nothing Then
            ' Only add explicitely the forms that make sense for the given assembly.
            For Each form As System.Windows.Forms.Form In LoadedForms
               ' Assemblies are compared by reference, so only forms whose type lives in the
               ' client assembly are listed.
               If form.GetType.Assembly Is m_ClientAssembly Then
                  result.Add(form)
               End If
            Next
         Else
            ' No assembly has been provided, so we'll consider ALL VB6 forms.
            result.AddRange(LoadedForms)
         End If

         ' Now, let's add all possible .NET Forms, unless we don't need them.
         If IncludeNetForms Then
            For Each globalForm As System.Windows.Forms.Form In Me.OpenForms
               ' The Contains check keeps a form that is both tracked and open from appearing
               ' twice. The hidden startup form is never listed.
               If Not result.Contains(globalForm) AndAlso Not TypeOf globalForm Is VB6HiddenStartupForm Then
                  ' VB6 components are migrated to .NET Form classes. So, some of them (with
                  ' the recognized controls) are tracked as VB6 Forms.
                  result.Add(globalForm)
               End If
            Next
         End If

         Return result

      End If

   End Function

   Private Function GetMergedCollections_OldBehavior() As List(Of System.Windows.Forms.Form)
      Dim result As New List(Of System.Windows.Forms.Form)

      ' First, we'll remove the loaded forms that are now disposed and already part of the
      ' global forms.
      For Each globalForm As System.Windows.Forms.Form In OpenForms
         If IncludeNetForms OrElse TypeOf globalForm Is VB6Form Then
            If Not TypeOf globalForm Is VB6HiddenStartupForm Then
               ' VB6 components are migrated to .NET Form classes. So, some of them (with
               ' the recognized controls) are tracked as VB6 Forms.
               result.Add(globalForm)
            End If
         End If
         ' Removing the form here keeps the AddRange below from listing it twice. This also
         ' changes the shared list for every instance.
         If LoadedForms.Contains(globalForm) Then
            ' Now that these forms are disposed, by the main Form collection, no need to track
            ' them anymore as "loaded" in VB6.
            LoadedForms.Remove(globalForm)
         End If
      Next

      result.AddRange(LoadedForms)

      Return result
   End Function


   Friend Function HasOpenForms(Optional ByVal dontCountThisform As System.Windows.Forms.Form = Nothing) As Boolean

      ' Any tracked form other than the excluded one counts as open.
      For Each vb6Form As System.Windows.Forms.Form In LoadedForms
         If vb6Form IsNot dontCountThisform Then
            Return True
         End If
      Next

      For Each globalForm As System.Windows.Forms.Form In Me.OpenForms
         ' The hidden startup form never counts, so it alone can't keep the application
         ' considered open.
         If globalForm IsNot dontCountThisform AndAlso Not TypeOf globalForm Is VB6HiddenStartupForm Then
            Return True
         End If
      Next

      Return False
   End Function

   ''' <summary>
   ''' Off by default, so only tracked VB6 forms are listed unless this is turned on.
   ''' </summary>
   Public Property IncludeNetForms As Boolean = False

   Friend Shared Sub AddLoadedForm(ByVal form As VB6Form)
      ' The Contains guard keeps each form in the list once, however often it is loaded.
      If Not LoadedForms.Contains(form) Then
         LoadedForms.Add(form)
      End If
   End Sub

   Friend Shared Sub RemoveLoadedForm(ByVal form As VB6Form)
      If LoadedForms.Contains(form) Then
         LoadedForms.Remove(form)
      End If
   End Sub


   ' Implicite operators
   Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Forms
      Return VB6Variant.ConvertToType(Of VB6Forms)(var)
   End Operator

   Public Shared Widening Operator CType(ByVal obj As VB6Forms) As VB6Variant
      Return VB6Variant.ConvertFromType(obj)
   End Operator

End Class

#Region "Collections"

<VB6Object("VBRUN.Licenses")> _
Public Class VB6Licenses
   Inherits List(Of VB6LicenseInfo)

   Public Function Add(ByVal licenseKey As String, _
         Optional ByVal progID As String = "") As String
      ' Duplicate keys are allowed. The key is returned unchanged.
      MyBase.Add(New VB6LicenseInfo(licenseKey, progID))
      Return licenseKey
   End Function

   Public Sub Remove(ByVal index As Integer)
      ' Zero-based, as in List(Of T). Out of range throws ArgumentOutOfRangeException.
      MyBase.RemoveAt(index)
   End Sub

   ' Implicite operators
   Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Licenses
      Return VB6Variant.ConvertToType(Of VB6Licenses)(var)
   End Operator

   Public Shared Widening Operator CType(ByVal obj As VB6Licenses) As VB6Variant
      Return VB6Variant.ConvertFromType(obj)
   End Operator

End Class

<VB6Object("VBRUN.LicenseInfo")> _
Public Class VB6LicenseInfo

   Private m_LicenseKey As String
   Private m_ProgId As String

   Friend Sub New(ByVal key As String, ByVal progIdValue As String)
      m_LicenseKey = key
      m_ProgId = progIdValue
   End Sub

   Public ReadOnly Property LicenseKey() As String
      Get
         Return m_LicenseKey
      End Get
   End Property

   Public ReadOnly Property ProgId() As String
      Get
         Return m_ProgId
      End Get
   End Property

   ' Implicite operators
   Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6LicenseInfo
      Return VB6Variant.ConvertToType(Of VB6LicenseInfo)(var)
   End Operator

   Public Shared Widening Operator CType(ByVal obj As VB6LicenseInfo) As VB6Variant
      Return VB6Variant.ConvertFromType(obj)
   End Operator

End Class

#End Region
