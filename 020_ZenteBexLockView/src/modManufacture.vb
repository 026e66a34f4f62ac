' Drives a lock through manufacturing steps (firmware uploads, reboot, upload boot, ZPREP
' programming, serial check) and builds and prints Interleaved 2 of 5 barcode patterns. The lock
' routines send text commands through SendTCPmsg, then poll the passed form's Tag for reply text,
' sleeping and calling DoEvents6 so the UI stays responsive. The global DoAbort flag breaks those
' waits while the form offers an abort. Errors are thrown, logged by LogThisIDE and turned into a
' False result, and Finally blocks clear the abort offer, progress bar or wait cursor. SendReboot
' and SendUploadBoot end by calling WaitForZS.
Imports System.Threading
Imports DorteTia.VBPowerPack
Imports DorteTia.VB6Library
Imports System.Text.RegularExpressions
Imports ZenteBex.lvSysParamUtil.clsSysParamUtil
Imports ZenteBex.LockView.Helpers

Module modManufacture
 
#Region " CommandStrings "
    Public Const CMD_LS_INIT_SAFE_BOOT As String = "Z:007E000007000000005AFEC0DE"
#End Region

    ''' <summary>
    ''' Draws a vertical line from y1 to y2 for each "1" in the pattern at x = left + position, so
    ''' each character is one unit wide and "0" leaves a gap; e.g. "1101" with left 10 draws lines
    ''' at x 11, 12 and 14.
    ''' </summary>
    Public Sub PrintI2of5Pattern(ByVal printer As VB6PrinterPP, ByVal pattern As String, ByVal y1 As Single, ByVal y2 As Single, ByVal left As Single)
        Dim x As Single
        For X90 As Integer = 1 To pattern.Length
            x = left + X90
            If Mid(pattern, X90, 1) = "1" Then VisualBasic6_Support.Printer6.Line(DorteTia.VB6Library.VBRUN.GraphicsOptions.None, x, y1, x, y2, 0)
        Next X90
    End Sub


    ''' <summary>
    ''' Builds an Interleaved 2 of 5 module string, "1" being bar and "0" space: odd-position digits
    ''' become bars and even-position digits the spaces between them, with a wide element 8 modules
    ''' and a narrow one 3. Bad input is reported and replaced, so a pattern is always returned.
    ''' </summary>
    Public Function BuildI2of5Pattern(ByVal str As String) As String

        Dim length As Integer
        Dim count As Integer
        Dim odds As String = ""
        Dim evens As String = ""
        Dim returnVal As String = ""
        Dim digits As String() = New String(9) {}

        ' Empty or non-digit input falls back to "00"; an odd length gets a leading zero because
        ' every bar digit must pair with a space digit.
        If String.IsNullOrEmpty(str) _
        Then
            FormHelper.ModalMsgError("You attempted to barcode an empty string!")
            str = "00"
        ElseIf Not Regex.IsMatch(str, "^[0-9]+$") _
        Then
            FormHelper.ModalMsgError(str & " is not a number!")
            str = "00"
        ElseIf (str.Length And 1) _
        Then
            FormHelper.ModalMsgError("The length of " & str & " is ODD; prepending a zero...")
            str = "0" & str
        End If

        ' Each entry lists a digit's five elements as wide (1) or narrow (0); every entry has
        ' exactly two wide ones.
        digits(0) = "00110"
        digits(1) = "10001"
        digits(2) = "01001"
        digits(3) = "11000"
        digits(4) = "00101"
        digits(5) = "10100"
        digits(6) = "01100"
        digits(7) = "00011"
        digits(8) = "10010"
        digits(9) = "01010"

        length = str.Length

        'get the pattern for odd placed digits
        For count = 1 To length Step 2
            odds = odds & digits(CInt(Mid(str, count, 1)))
        Next count

        'get the pattern for even placed digits
        For count = 2 To length Step 2
            evens = evens & digits(CInt(Mid(str, count, 1)))
        Next count

        'interweave the two patterns into a single string
        length = evens.Length
        ' Start code: narrow bar, narrow space, narrow bar, narrow space.
        returnVal = "111000111000"
        ' For "12", odds is "10001" and evens "01001": the first pair adds a wide bar and narrow
        ' space ("11111111000"), the second a narrow bar and wide space ("11100000000"), and so on
        ' for five pairs.
        For count = 1 To length
            If Mid(odds, count, 1) = "1" Then
                returnVal = returnVal & "11111111"
            Else
                returnVal = returnVal & "111"
            End If
            If Mid(evens, count, 1) = "1" Then
                returnVal = returnVal & "00000000"
            Else
                returnVal = returnVal & "000"
            End If
        Next count
        ' Stop code: wide bar, narrow space, narrow bar.
        returnVal = returnVal & "11111111000111"
        Return returnVal
    End Function

    ''' <summary>
    ''' Interleaves two 16-character strings into 32 characters, one from lsn then one from uc at
    ''' each position, so "AB…" and "12…" give "A1B2…". Any other length shows an error and returns
    ''' "".
    ''' </summary>
    Public Function Shuffle(ByVal lsn As String, ByVal uc As String) As String
        Dim y As Short
        Dim out90 As String = ""
        If (Not lsn.Length = 16) Or (Not uc.Length = 16) _
        Then
            FormHelper.ModalMsgError("Error generating PassCode!")
            Return ""
        End If
        For y = 1 To 16
            out90 = out90 & Mid(lsn, y, 1) & Mid(uc, y, 1)
        Next y
        Return out90
    End Function

    ''' <summary>
    ''' Sends "P" and mode M0, selects the lock with SetLockToTalk, sends the Upload1 command (hub
    ''' variant when isHub), then checks form.Tag once a second. The wait has no round limit; it
    ''' ends only on the OK text, the failure text or an abort. After OK it sends mode M1, a fixed Z
    ''' command and mode M0 again.
    ''' </summary>
    Public Function UploadFW1(ByVal lsn As String, ByVal form As Object, Optional ByVal isHub As Boolean = False) As Boolean

        ' Preset because the Catch path has no Return, so a logged error yields False.
        UploadFW1 = False
        Dim rplySent As String
        Dim rplyTest As String
        Dim rplyFail As String

        Try

            SendTCPmsg("P", "", Nothing, 15) 'stop USB polling

            SendModeRequest("M0", "", 9, False)

            Const CMD_UPLOAD1 As String = "ZM:Upload1"
            Const CMD_UPLOAD1_HUB As String = "ZM:Upload1M"

            If isHub _
            Then

                rplySent = CMD_UPLOAD1_HUB

                rplyTest = "%ZM-Upload1M: OK"

                rplyFail = "%ZM-Upload1M: F"

            Else

                rplySent = CMD_UPLOAD1

                rplyTest = "%ZM-Upload1: OK"

                rplyFail = "%ZM-Upload1: F"

            End If

            XLog(String.Format("FW1 {0},{1},{2}", rplySent, rplyTest, rplyFail), "", "DEBUG")

            If SetLockToTalk(lsn) _
            Then

                If SendTCPmsg(rplySent, "%Z", Nothing, 15) _
                Then

                    form.OfferAbort()

                    Call InitPBar(30, "Please wait for UploadFW1 ...")

                    form.lblStatus.Caption = "Await completion of UploadFW1 ..."

                    While True

                        Thread.Sleep(1000)

                        Call DoEvents6()

                        ' OK is tested before failure, so a Tag holding both counts as success.
                        If InStr(1, form.Tag, rplyTest) > 0 Then Exit While

                        If InStr(1, form.Tag, rplyFail) > 0 Then Throw New Exception("LS reports UploadFW1 failed.")

                        If DoAbort Then Throw New Exception("UploadFW1 aborted by operator.")

                        SetPBar(-91)

                    End While

                    SendModeRequest("M1", lsn, 2, False)

                    SendTCPmsg("Z:087E00003000", "%Z", Nothing, 15)

                    SendModeRequest("M0", lsn, 2, False)

                Else

                    Throw New Exception("LS did not acknowledge ZM:Upload1 command.")

                End If

            Else

                Throw New Exception("Failed to talk to lock before UploadFW1.")

            End If

            Return True

        Catch ex As Exception

            LogThisIDE(ex)

        Finally

            ' Finally also runs after Return True, so these three calls happen on every path.
            Call HaltLockServUsbPolling(False)

            form.OfferAbort(False)

            ClosePBar()

        End Try

    End Function

    ''' <summary>
    ''' Follows UploadFW1 for the second stage with hub, OEM and plain command variants, but sends
    ''' no M0 request first and no mode or Z commands after OK; its wait likewise ends only on OK,
    ''' failure text or abort.
    ''' </summary>
    Public Function UploadFW2(ByVal lsn As String, ByVal form As Object, Optional ByVal isHub As Boolean = False, Optional ByVal isIxtavioOEM As Boolean = False) As Boolean

        UploadFW2 = False
        Dim rplySent As String
        Dim rplyTest As String
        Dim rplyFail As String

        Try

            SendTCPmsg("P", "", Nothing, 15) 'stop USB polling

            Const CMD_UPLOAD2 As String = "ZM:Upload2"
            Const CMD_UPLOAD2_HUB As String = "ZM:Upload2M"
            Const CMD_UPLOAD2_IXTAVIO_OEM As String = "ZM:Upload2X"

            ' The hub flag wins when isHub and isIxtavioOEM are both True.
            If isHub _
            Then

                rplySent = CMD_UPLOAD2_HUB

                rplyTest = "%ZM-Upload2M: OK"

                rplyFail = "%ZM-Upload2M: F"

            ElseIf isIxtavioOEM _
            Then

                rplySent = CMD_UPLOAD2_IXTAVIO_OEM

                rplyTest = "%ZM-Upload2X: OK"

                rplyFail = "%ZM-Upload2X: F"

            Else

                rplySent = CMD_UPLOAD2

                rplyTest = "%ZM-Upload2: OK"

                rplyFail = "%ZM-Upload2: F"

            End If

            XLog(String.Format("FW2 {0},{1},{2}", rplySent, rplyTest, rplyFail), "", "DEBUG")

            If SetLockToTalk(lsn) _
            Then

                If SendTCPmsg(rplySent, "%Z", Nothing, 15) _
                Then

                    form.OfferAbort()

                    Call InitPBar(30, "Please wait for UploadFW2 ...")

                    form.lblStatus.Caption = "Await completion of UploadFW2 ..."

                    Do
                        Thread.Sleep(1000)

                        Call DoEvents6()

                        If InStr(1, form.Tag, rplyTest) > 0 Then Exit Do

                        If InStr(1, form.Tag, rplyFail) > 0 Then Throw New Exception("LS reports Upload2 failed. Maybe missing FW in lsFirmware table?")

                        If DoAbort Then Throw New Exception("UploadFW2 aborted by operator.")

                        SetPBar(-91)

                    Loop

                Else

                    Throw New Exception("LS did not acknowledge ZM:Upload2 command.")

                End If


            Else

                Throw New Exception("Failed to talk to lock before Upload2.")

            End If

            Return True

        Catch ex As Exception

            LogThisIDE(ex)

        Finally

            Call HaltLockServUsbPolling(False)

            form.OfferAbort(False)

            ClosePBar()

        End Try

    End Function

    ''' <summary>
    ''' Gets exclusive mode on lsn1, sends ZM:Reboot and checks form.Tag for "Reboot" up to 5 times
    ''' 3 s apart (about 15 s). A missing reply is only logged as a warning; the result rests on
    ''' WaitForZS with lsn2.
    ''' </summary>
    Public Function SendReboot(ByVal form As Object, ByVal lsn1 As String, ByVal lsn2 As String) As Boolean

        SendReboot = False

        LogThisIDE("BEGIN SendReboot", "", True, "INFO")

        Try

            Dim rebootRplyReceived As Boolean = False

            Dim timeOutCounter As Short = 0

            form.lblStatus.Caption = "Initialize lock..."

            If GetExclusiveMode(lsn1, 12, True) _
            Then

                LogThisIDE("GetExclusive OK", "", True, "INFO")

                If SendTCPmsg("ZM:Reboot", "%Z", Nothing, 15) _
                Then

                    form.OfferAbort()

                    Do While (Not rebootRplyReceived And timeOutCounter < 5)

                        If InStr(1, form.Tag, "Reboot") > 0 _
                        Then

                            rebootRplyReceived = True

                        Else

                            If DoAbort Then Throw New Exception("Programming aborted by user.")

                            DoEvents6()

                            timeOutCounter += 1S

                            Thread.Sleep(3000)

                        End If

                    Loop

                    form.OfferAbort(False)

                    If Not rebootRplyReceived _
                    Then

                        LogThisIDE("SendReboot has timed out: moving on to WaitForZS", "", True, "WARNING")

                    End If


                    If Not WaitForZS(form, lsn2) _
                    Then

                        Throw New Exception("WaitForZS failed.")

                    End If

                Else

                    Throw New Exception("Failed to send Reboot command.")

                End If

            Else

                Throw New Exception("Failed to GetExclusiveMode.")

            End If

            Return True

        Catch ex As Exception

            ' The success path removes the abort offer after its wait loop; this covers exceptions
            ' thrown before that.
            form.OfferAbort(False)

            LogThisIDE(ex)

        Finally

            Application.UseWaitCursor = False

        End Try

    End Function

    ''' <summary>
    ''' After exclusive mode on lsn1 it waits twice: up to 50 checks 300 ms apart (about 15 s) for
    ''' the "UPLOADBOOT" acknowledgment, then up to 50 checks 3 s apart (about 150 s) for
    ''' "UPLOADBOOT: OK" or "UPLOADBOOT: FAIL", and finally calls WaitForZS with lsn2.
    ''' </summary>
    Public Function SendUploadBoot(ByVal form As Object, ByVal lsn1 As String, ByVal lsn2 As String) As Boolean

        SendUploadBoot = False

        Dim timeOutCounter As Short = 0

        Try
            If GetExclusiveMode(lsn1, 12, True) _
            Then

                form.lblStatus.Caption = "Initialize lock..."

                timeOutCounter = 0

                Dim rplyReceived As Boolean = False

                If SendTCPmsg("ZM:UPLOADBOOT", "%Z", Nothing, 15) _
                Then

                    While (Not rplyReceived And timeOutCounter < 50)

                        If InStr(1, form.Tag, "UPLOADBOOT") > 0 _
                               Then

                            rplyReceived = True

                        Else

                            DoEvents6()

                            timeOutCounter += 1S

                            Thread.Sleep(300)

                        End If

                    End While

                    If rplyReceived _
                   Then

                        ' Reset so the same flag and counter drive the second wait.
                        rplyReceived = False

                        timeOutCounter = 0

                        InitPBar(30, "Please wait for UploadBoot...")

                        form.OfferAbort()

                        ' This wait throws on the failure text or an abort; if 50 rounds pass with
                        ' neither text, the loop ends and WaitForZS decides the result.
                        While (Not rplyReceived And timeOutCounter < 50)

                            DoEvents6()

                            If InStr(1, form.Tag, "UPLOADBOOT: OK") > 0 _
                               Then

                                rplyReceived = True

                            ElseIf InStr(1, form.Tag, "UPLOADBOOT: FAIL") > 0 Then

                                Throw New Exception("UPLOAD BOOT FAIL.")

                            ElseIf DoAbort Then

                                Throw New Exception("Aborted by user.")

                            Else

                                SetPBar(-91)

                                timeOutCounter += 1S

                                Thread.Sleep(3000)

                            End If

                        End While

                        form.OfferAbort(False)

                        If Not WaitForZS(form, lsn2) Then Throw New Exception("WaitForZS failed.")

                    Else

                        Throw New Exception("Did not receive acknowledgment of 'UPLOADBOOT' command.")

                    End If

                Else

                    Throw New Exception("Failed to send UPLOADBOOT command.")

                End If

            Else

                Throw New Exception("Failed to place lock in exclusive mode.")

            End If

            Return True

        Catch ex As Exception

            form.OfferAbort(False)

            LogThisIDE(ex)

        Finally

            ClosePBar()

            Application.UseWaitCursor = False

        End Try

    End Function

    ''' <summary>
    ''' Returns True on the first GetConnectedLsn result equal to lsn; the 990 ms sleep also follows
    ''' the fifth miss before the mismatch is logged.
    ''' </summary>
    Public Function ValidateLockSN(ByVal lsn As String) As Boolean
        Dim cnt As Short = 0
        While cnt < 5 'up to 5 times x .990 sec each = 5 seconds max
            If GetConnectedLsn("Multiple locks are connected.", False) = lsn Then Return True
            cnt += 1S
            Threading.Thread.Sleep(990)
        End While
        LogThisIDE("ValidateLockSN Failed; connected SN does not match programmed SN: " & lsn, "", True, "ERROR")
        Return False
    End Function

    ''' <summary>
    ''' Requires exactly 134 characters. Retries GetExclusiveMode, sending "P" between tries, until
    ''' it succeeds or DoAbort is set. It then sends the string and checks form.Tag every 300 ms,
    ''' with COMPLETE tested before FAIL and no limit but abort.
    ''' </summary>
    Public Function SendZPrepString(ByVal str As String, ByVal lsn As String, ByVal form As Object, ByVal label As VB6Label, ByVal hasDelay As Boolean) As Boolean
        Try
            Application.UseWaitCursor = True

            If Not str.Length = 134 Then Throw New Exception("Incorrect ZPREP String length!")

            label.Caption = "Set lock to exclusive mode..."
            form.OfferAbort()

            While Not (GetExclusiveMode(lsn, 4, False) Or DoAbort)
                SendTCPmsg("P", "", Nothing, 15) 'to halt 'Check lock' command if set
            End While
            If DoAbort Then Throw New Exception("Unable to place lock in exclusive mode.")

            label.Caption = "Send programming codes..."

            If Not SendTCPmsg(str, "%Z", Nothing, 15) Then Throw New Exception("Failed to send ZPREP command.")

            label.Caption = "Send ZPREP... (usually <= 15 secs)"

            Dim ZPrepComplete As Boolean = False

            While Not (ZPrepComplete Or DoAbort)
                If InStr(1, form.Tag, "COMPLETE") > 0 _
                Then
                    ZPrepComplete = True
                Else
                    If InStr(1, form.Tag, "FAIL") > 0 Then Throw New Exception("LS reply to ZPREP command failed.")
                    DoEvents6()
                    Threading.Thread.Sleep(300)
                End If

            End While

            ' SSNDELAY, default 6, runs the loop delay+1 times, counting 6 down to 0 one second
            ' apart (about 7 s). A non-numeric value makes CInt throw into Catch.
            If ZPrepComplete AndAlso hasDelay Then
                Dim delay As Integer = CInt(GetRegistry("SSNDELAY", "6"))
                For x90 As Integer = 0 To delay
                    label.Caption = "ZPREP Countdown: " & delay - x90
                    label.Refresh()
                    Threading.Thread.Sleep(1000)
                Next x90
            ElseIf DoAbort Then
                Throw New Exception("Process 'SendZPrepString' aborted by user.")
            End If

            Return True


        Catch ex As Exception

            LogThisIDE(ex)

        Finally

            Application.UseWaitCursor = False

            form.OfferAbort(False)

        End Try
    End Function

    ''' <summary>
    ''' Returns True once "%ZS" appears in form.Tag, and False on abort, the round limit or an
    ''' error. Rounds whose counter is not a multiple of 3 only sleep 900 ms; every third round
    ''' sends "P", "T &lt;serial&gt;" and "ZS:" 300 ms apart.
    ''' </summary>
    Public Function WaitForZS(ByVal form As Object, ByVal lsn As String) As Boolean
        Try

            Dim rplyReceived As Boolean = False

            Dim timeOutLoop As Boolean = False

            Dim counter As Short = 1

            InitPBar(120, "Please wait for upload confirmation...")

            form.lblStatus.Caption = "Await response to ZS request..."

            form.OfferAbort()

            While (Not rplyReceived AndAlso Not timeOutLoop)

                ' counter / 3 is floating division and counter \ 3 integer division, so they
                ' differ unless counter is a multiple of 3: 4 gives 1.33 against 1 and sleeps, 6
                ' gives 2 and 2 and re-sends.
                If counter / 3 <> counter \ 3 _
                Then
                    Thread.Sleep(900)
                Else
                    SendTCPmsg("P", "", Nothing, 15)
                    Thread.Sleep(300)
                    SendTCPmsg("T " & lsn, "", Nothing, 15)
                    Thread.Sleep(300)
                    SendTCPmsg("ZS:", "%Z", Nothing, 15)
                    Thread.Sleep(300)
                End If


                counter += 1S

                Call DoEvents6()

                ' Counter rises before this check, so the round with counter 120 makes it 121 and
                ' ends the loop: 120 rounds, 40 of them re-sending. The reply is tested first, so
                ' one seen in that last round still counts.
                If InStr(1, form.Tag, "%ZS") > 0 Then
                    rplyReceived = True

                ElseIf (DoAbort Or counter > 120) Then
                    timeOutLoop = True
                End If

                SetPBar(counter)

            End While

            Return rplyReceived

        Catch ex As Exception

            LogThisIDE(ex)

        Finally

            ClosePBar()

            form.OfferAbort(False)

            Application.UseWaitCursor = False

        End Try

    End Function

End Module
