' Holds per-slot PIN state for this form, comparing a lock's record with a database record for
' each slot. Each Slot pairs two SlotDetail objects, one per source, with a Vacated flag.
' Emptiness, availability and vacating are all decided by comparing PIN strings.
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.FileSystem
Imports DorteTia.VBLib
Imports DorteTia.LightODBC
Imports System.Net.Sockets
Imports Vb6WinsockAdapter

Partial Class eLock2_frmReadWrite
    Inherits DorteTia.VB6Library.VB6Form

#Region " VB Form Designer "

    Private Class Slot
        Public Property SlotNum As Integer
        ''' <summary>
        ''' Each Slot gets its own new SlotDetail instances, so detail records are never shared
        ''' between slots.
        ''' </summary>
        Public Property DbSlotDetail As New SlotDetail
        Public Property LockSlotDetail As New SlotDetail
        Public Property Vacated As Boolean = False

        Public Sub New(ByVal slot As Integer)
            SlotNum = slot
        End Sub

        Public Function NotEmpty() As Boolean
            ' A PIN from either source marks the slot as used, so a PIN held only in the database
            ' still counts.
            Return LockSlotDetail.PIN <> "" OrElse DbSlotDetail.PIN <> ""
        End Function
        Public Function IsAvailable() As Boolean
            ' Only the lock side decides availability, so a slot with a database PIN but an empty
            ' lock PIN is available.
            Return Vacated OrElse LockSlotDetail.PIN = ""
        End Function
        Public Sub VacateSlot(ByVal pin As String)
            ' The flag is set only on an exact match with the lock's PIN; a mismatch leaves
            ' Vacated unchanged.
            If LockSlotDetail.PIN = pin Then Vacated = True
        End Sub

    End Class
    Private Class SlotDetail
        Public Property Username As String = Blank
        Public Property AccessType As String = Blank
        Public Property PIN As String = ""
        Public Property Supervisor As String = "1"
        Public Property Rest As Boolean = False
    End Class

    Public WithEvents Label16 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblSystemDate As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLockSN As DorteTia.VB6Library.VB6Label
    Public WithEvents Label17 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblMAC As DorteTia.VB6Library.VB6Label
    Public WithEvents lbl43 As DorteTia.VB6Library.VB6Label
    Public WithEvents VB6Label1 As DorteTia.VB6Library.VB6Label
    Public WithEvents VB6Label3 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblFb As DorteTia.VB6Library.VB6Label

#End Region

End Class
