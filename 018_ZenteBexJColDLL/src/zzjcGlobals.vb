' Exposes the shared dictionary counters, the collection of created dictionaries, and the series,
' diff and union operations under a COM ProgId. Every member forwards to the module-level state
' and functions in modJJColPub, so all instances read and write the same values. The shared
' constructor makes sure the VB6 library is set up before any member runs.
Option Explicit On
'********************************************************************************
'* zzjcGlobals                                                                  *
'********************************************************************************
'
'                    This class contains the global properties for the
'                    whole JColDLL.

<System.Runtime.InteropServices.ProgId("JColDLL.zzjcGlobals")>
<DorteTia.VB6Library.VB6ObjectAttribute("JColDLL.zzjcGlobals")>
Public Class zzjcGlobals

Public Property NumDicts As Integer
Get
    NumDicts = jjc_NumDicts
End Get
Set(value As Integer)
    jjc_NumDicts = value
End Set
End Property

Public Property NumDictseries As Integer
Get
    NumDictseries = jjc_NumDictSeries
End Get
Set(value As Integer)
    jjc_NumDictSeries = value
End Set
End Property

Public Property AllDictsCreated As Collection
Get
    AllDictsCreated = jjc_AllDictsCreated
End Get
Set(value As Collection)
    jjc_AllDictsCreated = value
End Set
End Property

''' <summary>
''' Raises NumDictseries by one and sets NumDicts back to zero.
''' </summary>
Public Sub Next_Series()
    jCol_Next_Series()
End Sub

Public Function diff(ByVal inThis As jCollection, ByVal notInThis As jCollection, ByVal diffType As Short) As jCollection
    diff = jCol_Diff(inThis, notInThis, diffType)
End Function

Public Function union(ByVal priorityCol As jCollection, ByVal otherCol As jCollection) As jCollection
    union = jCol_Union(priorityCol, otherCol)
End Function

''' <summary>
''' Calling this empty method triggers VisualBasic6_Support's shared constructor, which sets up the
''' library.
''' </summary>
Shared Sub New()
    VisualBasic6_Support.EnsureVB6LibraryInitialization()
End Sub
End Class
