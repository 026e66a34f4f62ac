Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Collections.Specialized
Imports System.Windows.Forms


' this class can be used for window-subclassing purposes
' (e.g. advanced edit controls)
'
Public Class VB6WindowSubclasser
    Inherits NativeWindow
    Implements IDisposable

    Private m_ProcessMessage As VB6WindowsSubclassWndProc

    Public Sub New(ByVal hWnd As Integer, ByVal processMessage As VB6WindowsSubclassWndProc)
        ' Checked first so a rejected callback never leaves the window subclassed.
        If processMessage Is Nothing Then
            Throw New ArgumentException("Callback delegate can't be Nothing")
        End If
        ' Stored before AssignHandle, because once the handle is assigned, messages can reach
        ' WndProc, which calls this delegate.
        Me.m_ProcessMessage = processMessage
        ' associates this object with the window handle
        ' so that messages are delegated to WndProc
        Me.AssignHandle(New IntPtr(hWnd))
    End Sub

    ' the callback function
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' process the message. NOTE: At this point the Message structure 
        ' contains only HWnd, Msg, and LParam data; it's up to the callback
        ' function to set the WParam and Result field
        m.Result = New IntPtr(m_ProcessMessage(m.HWnd.ToInt32(), m.Msg, m.WParam.ToInt32(), m.LParam.ToInt32()))
    End Sub

    ''' <summary>
    ''' Sends the message to the window procedure that AssignHandle replaced, not to the
    ''' callback.
    ''' </summary>
    Public Function CallWindowProc(ByVal hWnd As Integer, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        Dim m As Message
        m = Message.Create(New IntPtr(hWnd), msg, New IntPtr(wParam), New IntPtr(lParam))
        ' call the default window procedure behaviour
        Me.DefWndProc(m)
        ' ToInt32 throws OverflowException if the result doesn't fit in 32 bits.
        Return m.Result.ToInt32()
    End Function

    ''''''''''''''''''''''''
    ' IDisposable interface
    ''''''''''''''''''''''''
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' The flag makes repeated calls no-ops. ReleaseHandle stops delivery to the callback but
    ''' doesn't destroy the window.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Me.disposedValue Then
            Me.ReleaseHandle()          ' release this window
            Me.disposedValue = True
            GC.SuppressFinalize(Me)
        End If
    End Sub

End Class


''' <summary>
''' Converts between a data source's component name and the component itself, for design-time
''' property editing.
''' </summary>
Public Class DataSourceConverter
    Inherits TypeConverter

    ' this collection holds all the eligible candidates
    Private m_Candidates As Hashtable

    Public Sub New()
        ' we initially refresh candidates in function FindCandidate
        m_Candidates = Nothing
    End Sub


    ''' <summary>
    ''' Rebuilt on every call so components added, removed or renamed in the designer are seen;
    ''' returns False when there is no designer container.
    ''' </summary>
    Private Function FillCandidates(ByVal context As ITypeDescriptorContext) As Boolean
        If context Is Nothing OrElse context.Container Is Nothing Then Return False

        If m_Candidates Is Nothing Then
            ' Case-insensitive, so "data1" finds "Data1".
            m_Candidates = CollectionsUtil.CreateCaseInsensitiveHashtable()
        Else
            m_Candidates.Clear()
        End If
        Dim cmp As System.ComponentModel.Component   ' to iterate on the form's controls
        Dim keyname As String                       ' to create unique keys
        ' walk through all components in current form
        For Each cmp In context.Container.Components
            ' we only accept DataSource objects
            If TypeOf cmp Is IVB6DataSource Then
                ' Component.ToString on a sited component gives "Name [Type]"; for "Data1
                ' [X.Y]" IndexOf is 6 and the key is the first 5 characters, "Data1". Without
                ' a "[" the length is negative and Substring throws.
                keyname = cmp.ToString.Substring(0, cmp.ToString.IndexOf("["c) - 1)
                ' Indexer assignment, unlike Add, doesn't throw on a duplicate key, so the
                ' last component with that name wins.
                m_Candidates(keyname) = cmp
            End If
        Next

        Return True
    End Function

    Private Function FindCandidate(ByVal context As ITypeDescriptorContext, ByVal toFind As String) As Object
        ' exit if can't determine lookup candidates
        If Not FillCandidates(context) Then Return Nothing
        ' return the requested candidate
        Return m_Candidates(toFind)
        ' return Nothing if not found
    End Function


    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        If sourceType.Equals(GetType(String)) Then Return True
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function


    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then
            ' An unknown name gives Nothing rather than an exception.
            Return Me.FindCandidate(context, CStr(value))
        End If
        Return MyBase.ConvertFrom(context, culture, value)
    End Function


    ''' <summary>
    ''' Reverse lookup by Equals over all candidates. A value that isn't found, or a missing
    ''' container, falls through to the base conversion.
    ''' </summary>
    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object

        Dim cnv As System.Collections.IDictionaryEnumerator       ' to iterate on candidates
        If destinationType.Equals(GetType(String)) AndAlso Me.FillCandidates(context) Then
            ' walk on all candidates
            cnv = m_Candidates.GetEnumerator
            Do While cnv.MoveNext
                If cnv.Value.Equals(value) Then Return cnv.Key
            Loop
            ' return Nothing if this value isn't found
        End If
        ' in all other cases, delegate to base class
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

End Class
