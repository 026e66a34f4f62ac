Option Strict Off
Option Explicit On

Public Module modGlobal

    ''' <summary>
    ''' checks the lock jcollection and returns 0 (lock offline) and 1 for (direct connection or no network) and 2 for (Connection through network)
    ''' </summary>
    ''' <param name="lsn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNetStateFromSn(ByVal lsn As String) As Short
        Dim jcL As New ZenteBex.JColDLL.jCollection
        GetNetStateFromSn = 1
        ' An empty serial returns 0 before the progress bar is opened, so there is no bar to
        ' close.
        If lsn = "" Then GetNetStateFromSn = 0 : Exit Function
        ' The bar's maximum of 3 matches the three SetPBar steps below.
        Call InitPBar(3)
        Call SetPBarLabel("Loading Lock Data...")
        Dim lt As Byte = Utility.GetByteLockTypeFromSN(lsn)
        System.Threading.Thread.Sleep(SlpTmr)
        Call SetPBar(1)
        jcL = GetJcObjectFromLocksProxy(lsn)
        System.Threading.Thread.Sleep(SlpTmr)
        Call SetPBar(2)
        ' Locks with bit 4 of the type byte set are decided by LanTimes; other types use
        ' HardNetEnable and NetworkLock.
        If (lt And 4) <> 0 Then
            'ulock
            If jcL.Contains("LanTimes") Then
                ' A negative SuccessRepeat gives 1; zero or above gives 2.
                If jcL.qi("LanTimes").qi("SuccessRepeat").ii(-60) < 0 Then
                    GetNetStateFromSn = 1 'No network connection Through lan 
                Else
                    GetNetStateFromSn = 2 'lock is accessed through network
                End If
            Else
                GetNetStateFromSn = 1
            End If
        Else
            If jcL.qi("HardNetEnable").ii(1) = 0 Then
                GetNetStateFromSn = 0 'lock offline
            Else
                If jcL.qi("NetworkLock").ii(0) = 0 Then
                    GetNetStateFromSn = 1 'not direct network connection
                Else
                    GetNetStateFromSn = 2 'Connection through network
                End If
            End If
        End If
        System.Threading.Thread.Sleep(SlpTmr)
        Call SetPBar(3)
        Call ClosePBar()
    End Function

End Module
