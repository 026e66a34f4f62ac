' Helpers for lock configuration, keyed by an lsn string or by the shared LatchToBe collection.
' ConfigOptions works out which of the 6V, 9V and 12V option buttons on a late-bound form are
' ruled out, and moves the selection off any that are. It decides this from caller flags and from
' the LatchFunc entries in LatchToBe. SetMyStdLatchFunc writes those LatchFunc entries in 1-based
' form. The lsn predicates look up a product through ProductHelper.GetByLsn, except IsPelnoren,
' which reads two characters of the lsn.
Imports System.Data.SqlClient
Imports System.Linq.Dynamic

Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary
Imports lvAppLogging.LoggingMain
Imports ZenteBex.JColDLL
Imports IxlaLix.Helper

Partial Public Module modGlobal
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

    ''' <summary>
    ''' The form is late-bound and must expose opt6V, opt9V and opt12V, each with Enabled and Value.
    ''' The isFridge flag is checked before isNarc, and both are checked before all the other flags.
    ''' The editing flag only sets the starting Enabled state on the non-fridge, non-Narc path.
    ''' </summary>
    Public Sub ConfigOptions(form As Object, Optional isFridge As Boolean = False,
        Optional editing As Boolean = False,
        Optional isLtE150 As Boolean = False,
        Optional isMetro As Boolean = False,
        Optional isPelnoren As Boolean = False,
        Optional isNarc As Boolean = False
        )
        ' Each flag marks a voltage that is ruled out. All three start False.
        Dim hard6 As Boolean, hard9 As Boolean, hard12 As Boolean
        Try

            ' Fridge rules out 6V and 12V, which leaves only 9V. Narc rules out 6V and 9V, which
            ' leaves only 12V.
            If isFridge Then
                hard6 = True : hard12 = True
            ElseIf isNarc Then
                hard6 = True : hard9 = True
            Else
                ' When editing, all three buttons are enabled first, and the hard flags below can
                ' disable them again.
                If editing Then
                    form.opt6V.Enabled = True
                    form.opt9V.Enabled = True
                    form.opt12V.Enabled = True
                Else
                    form.opt6V.Enabled = False
                    form.opt9V.Enabled = False
                    form.opt12V.Enabled = False
                End If

                If isLtE150 Then
                    hard6 = True
                    If isPelnoren Then hard12 = True

                    'see if we want auto 12V constraint for non-Pelnoren/non-Metro 150s
                    If Not isMetro Then
                        ' A Latch1 id of 1 or 2 rules out 12V.
                        Dim latchid1 As Integer = LatchToBe.qi("LatchFunc").qi("Latch1").ii(1)
                        Select Case latchid1
                            Case 1, 2 'Either GCK or Servo Locks in Lock Mode 1
                                hard12 = True
                        End Select

                    End If
                ElseIf isMetro Then
                    hard6 = True
                ElseIf LatchToBe.Contains("LatchFunc") Then

                    ' With Multilatch, the first node in LatchToBe whose LType is 1 or 2 rules out
                    ' 12V, and the scan stops there.
                    If LatchToBe.qi("LatchFunc").Contains("Multilatch") Then 'SAL is involved directly!

                        For Each latch As jCollection In LatchToBe.Nodes
                            If latch.qi("LType").ii(0) = 1 Or latch.qi("LType").ii(0) = 2 Then
                                hard12 = True
                                Exit For
                            End If
                        Next

                    Else 'old school
                        ' On this path, either Latch1 or Latch2 holding an id of 1 or 2 is enough
                        ' to rule out 12V.
                        Dim latchid1 As Integer = LatchToBe.qi("LatchFunc").qi("Latch1").ii(1)
                        Dim latchid2 As Integer = LatchToBe.qi("LatchFunc").qi("Latch2").ii(0)
                        Select Case latchid1
                            Case 1, 2 'Either GCK or Servo Lock first in Lock Mode 1
                                hard12 = True
                        End Select
                        Select Case latchid2
                            Case 1, 2 'Either GCK or Servo Lock in first in Lock Mode 1
                                hard12 = True
                        End Select
                    End If

                End If
            End If

            ' A selection on a ruled-out voltage is moved: 6V goes to 9V, 9V goes to 12V, and 12V
            ' goes to 9V. The order matters. For Narc with 6V selected, this block moves the
            ' selection to 9V, and the hard9 block then moves it on to 12V.
            If hard6 Then
                If form.opt6V.Value = True Then
                    form.opt9V.Value = True
                End If

                form.opt6V.Enabled = False
            End If

            If hard9 Then
                If form.opt9V.Value = True Then
                    form.opt12V.Value = True
                End If

                form.opt9V.Enabled = False
            End If

            If hard12 Then

                If form.opt12V.Value = True Then
                    form.opt9V.Value = True
                End If

                form.opt12V.Enabled = False
            End If

            ' With two voltages ruled out, only one choice remains. Its button is disabled as
            ' well, so the selection made above is locked in.
            If hard6 Then
                If hard12 Then
                    form.opt9V.Enabled = False
                End If
            End If

            If hard6 Then
                If hard9 Then
                    form.opt12V.Enabled = False
                End If
            End If

        Catch ex As Exception
            ' Exceptions are logged and not rethrown, so the buttons may be left only partly
            ' updated.
            modErrorLogging.LogThisIDE(ex)
        End Try

    End Sub


    'convenience function so we don't forget
    Public Sub SetMyStdLatchFunc(ByRef jc As jCollection, Optional idx1 As Short = 0,
                                 Optional idx2 As Short = -1,
                                 Optional l2Idx As Short = 0)
        ' The LatchFunc node is created when it is missing, so the writes below always have a
        ' parent.
        If Not jc.Contains("LatchFunc") Then
            jc.AddList("LatchFunc", New jCollection)
        End If

        ' Values are stored 1-based, so 0 can mean "none". For example, idx1 = 0 stores Latch1 =
        ' 1.
        jc.qi("LatchFunc").qi("Latch1").i = idx1 + 1

        ' A negative idx2 means there is no second latch, and both Latch2 and latch2Mode are set
        ' to 0. For example, idx2 = 0 with l2Idx = 0 stores Latch2 = 1 and latch2Mode = 1.
        If idx2 < 0 Then
            jc.qi("LatchFunc").qi("latch2Mode").i = 0
            jc.qi("LatchFunc").qi("Latch2").i = 0
        Else
            jc.qi("LatchFunc").qi("latch2Mode").i = l2Idx + 1
            jc.qi("LatchFunc").qi("Latch2").i = idx2 + 1
        End If

    End Sub
    ''' <summary>
    ''' When the two values are equal, param2 is returned, which holds the same value.
    ''' </summary>
    <Obsolete("Use MyList.Max()")>
    Public Function Max(ByVal param1 As Integer, ByVal param2 As Integer) As Integer
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
        If param1 > param2 Then
            Return param1
        Else
            Return param2
        End If
    End Function


    Public Function GetSsnIdFromLsn(lsn As String) As String

        ' Only a 16-character lsn is parsed, and the result is the characters at index 4 and 5.
        ' Any other length falls back to "90".
        If lsn.Length = 16 Then
            GetSsnIdFromLsn = lsn.Substring(4, 2)
        Else
            GetSsnIdFromLsn = "90" 'kind of a guess
        End If
    End Function

    ''' <summary>
    ''' This and the three predicates below return False when no product matches the lsn.
    ''' </summary>
    Public Function IsNarc(lsn As String) As Boolean
        Dim lk As IxlaLix.Product.ILock = ProductHelper.GetByLsn(lsn)
        If lk Is Nothing Then Return False

        IsNarc = lk.IsNarcId
    End Function

    Public Function IsMetro(lsn As String) As Boolean
        Dim lk As IxlaLix.Product.ILock = ProductHelper.GetByLsn(lsn)

        If lk Is Nothing Then Return False

        IsMetro = lk.IsMetro

    End Function

    Public Function IsMultiServo(lsn As String) As Boolean
        Dim lk As IxlaLix.Product.ILock = ProductHelper.GetByLsn(lsn)

        If lk Is Nothing Then Return False

        IsMultiServo = lk.IsMultiServo

    End Function
    Public Function IsServo(lsn As String) As Boolean
        Dim lk As IxlaLix.Product.ILock = ProductHelper.GetByLsn(lsn)

        If lk Is Nothing Then Return False

        IsServo = lk.IsServo

    End Function

    Public Function IsPelnoren(lsn As String) As Boolean

        ' A lsn that is not 16 characters long yields "90", so it is never treated as Pelnoren.
        Dim id As String = GetSsnIdFromLsn(lsn)

        If id = "38" Then 'LvSysParamSetNum 38 == Pelnoren
            IsPelnoren = True
        Else
            IsPelnoren = False
        End If
    End Function

    ''' <summary>
    ''' The members take the values 0 to 3 in declaration order, so BothUsb is 3.
    ''' </summary>
    Public Enum UsbType
        NoUsb = 0
        OldUsb
        NewUsb
        BothUsb
    End Enum


End Module
