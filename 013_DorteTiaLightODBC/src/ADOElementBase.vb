''' <summary>
''' Base of the library's objects: a number for the trace, the provider kind, the ADO Properties
''' collection filled on first use by RefreshProperties, the provider object made by
''' CreateNetObject, and Dispose for Using blocks.
''' </summary>
<Serializable()>
Public MustInherit Class ADOElementBase
    Implements IDisposable

    Private Shared LastID As Integer

    ''' <summary>
    ''' Numbers the objects in creation order; ADOTrace names each object by it.
    ''' </summary>
    Public ReadOnly ID As Integer = Threading.Interlocked.Increment(LastID)

    Private m_LibraryKind As ADOLibraryKind

    Public Property LibraryKind As ADOLibraryKind
        Get
            Return m_LibraryKind
        End Get
        Protected Friend Set(ByVal value As ADOLibraryKind)
            m_LibraryKind = value
        End Set
    End Property

    Protected Sub SetLibraryKind(ByVal libraryKind As ADOLibraryKind, ByVal connectionString As String)
        ADOHelpers.CheckLibraryKindValue(libraryKind)
        m_LibraryKind = libraryKind
    End Sub

    <NonSerialized()> Protected Friend m_Properties As ADOProperties

    Public ReadOnly Property Properties As ADOProperties
        Get
            If m_Properties Is Nothing Then m_Properties = New ADOProperties(Me)
            Return m_Properties
        End Get
    End Property

    ''' <summary>
    ''' Adds the object's own properties to a new Properties collection.
    ''' </summary>
    Protected Friend Overridable Sub RefreshProperties(ByVal properties As ADOProperties)
    End Sub

    ''' <summary>
    ''' Derived classes make their provider object, then call this to hook its events.
    ''' </summary>
    Protected Overridable Sub CreateNetObject(ByVal libraryKind As ADOLibraryKind)
        SetEventHandlers(True)
    End Sub

    Protected Overridable Sub SetEventHandlers(ByVal register As Boolean)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    End Sub

End Class
