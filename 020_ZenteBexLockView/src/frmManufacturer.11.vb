' Prints a series of lock labels, one printer page for each space-separated token in a code
' string. The code string is either typed by the user or built from the lock type, the label-type
' combo and the encryption choice. Next, a printer is chosen whose device name contains
' mPrintName's text, and the printer is set to pixel scaling. A GoTo loop takes tokens off the
' front of WhatToPrint. Each letter in a token turns on one drawing block (text lines, I2of5 or
' radial bars, a logo, a QR data code), so one token can stack several elements on one page.
' CurrentY carries from one block into the next on the same page, so the order of the blocks
' shapes the layout.
Option Strict Off
Option Explicit On

Imports ZenteBex.LockView.Helpers
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.VB6Methods
Imports DorteTia.VBPowerPack

Partial Friend Class frmManufacturer
    Inherits DorteTia.VB6Library.VB6Form

    ''' <summary>
    ''' Inputs come from the form: the serial from txtSN, the setup code from txtFRC, the input
    ''' method from cmbFRC, and the dates from _fwDate and lblMD. Every enabled block on a page
    ''' reads these same inputs.
    ''' </summary>
    Private Sub PrintLabel()
        On Error GoTo Fail
        ' Most blocks use only the rightmost 12 characters of this serial. The grouped text blocks
        ' and the data block use all of it.
        Dim sSerNum As String = txtSN.Text 'typically should be Visual MDI child form textbox txtSer.Text
        Dim WhatNext As String = ""
        Dim i, StartAt, FinishAt, x, y As Integer
        Dim ThisChar As String = ""
        Dim BarPattern As String = ""
        Dim PresentFontOldSize As Short
        Dim Cibm, BarWidth, NumW, NarrowWide, Inz, BarHeight, StartTop As Integer
        Dim TrueYinch, TrueXinch, XCenter, YCenter As Integer
        Dim WhatToPrint As String = "", strPrevBarPattern As String = "", LockTypeLabel As String = ""
        Dim s As String = ""
        Dim FRCCode As String = ""
        ' The password is fetched before any token is read. It is used only by tokens that contain
        ' "e".
        Dim sCryptPassword As String = GetPassword() 'to crypt or decrypt bar code

        ' In custom mode the typed string is used as-is. The automatic string below is not built
        ' and mpm_printWhat is left untouched.
        If (CType(mpm_custom, RadioButton).Checked) Then
            WhatToPrint = mpm_printWhat.Text
            If Debugger.IsAttached Then
                ' When running under a debugger, the user can replace the whole job with
                ' PatternTestLabel.
                If Helpers.FormHelper.ModalYesNo("Want to print a full series of test labels?") = Windows.Forms.DialogResult.Yes Then _
                WhatToPrint = PatternTestLabel
            End If
        Else
            ' The first pages are built here and the later ones are appended below. For example,
            ' an Enterprise lock with a Standard, encrypted label gives "a_c+ a_c a+ Aa be ",
            ' which is five pages. Because the SSN check comes first, lock type "61" gets only
            ' "a_c " whatever its lock type.
            If (LockToBeProgrammed.IsSSNID("61")) Then

                'inventory labels require no record type indicator
                WhatToPrint = "a_c "
            ElseIf (LockToBeProgrammed.IsLockType(LockTypes.Enterprise)) Then
                'true for Lock = 30 ("CAF", "Enterprise Cabinet Access Fixture")
                WhatToPrint = "a_c+ a_c "
            Else
                'true for the other 2 bar codes
                WhatToPrint = "a_c+ "
            End If
            ' Standard labels add a logo page ("Aa"). Enterprise locks also get an extra large-bar
            ' page before it.
            If InStr(cmbLabels.Text, "Standard") <> 0 Then

                'INITIAL FIRST WORDS ON STANDARDLABELS
                If (LockToBeProgrammed.IsLockType(LockTypes.Enterprise)) Then
                    WhatToPrint += "a+ "
                End If
                WhatToPrint += "Aa "
            Else
                WhatToPrint += "a+ "
            End If

            ' Any position InStr returns other than 0 counts as True here, so any label name
            ' containing "unencrypted" selects the plain data page "d".
            If InStr(cmbLabels.Text, "unencrypted") Then
                WhatToPrint += "d "
            Else
                WhatToPrint += "be "
            End If
            If Debugger.IsAttached Then
                If Helpers.FormHelper.ModalYesNo("Want to print a full series of test labels?") = Windows.Forms.DialogResult.Yes Then _
                WhatToPrint = PatternTestLabel
            End If
            ' The built string is written back so the user can see it and reuse it in custom mode.
            mpm_printWhat.Text = WhatToPrint
        End If

        Dim pr As VB6PrinterPP
        Dim printerFound As Boolean = False
        ' The first installed printer whose name contains the text box's value is used. An empty
        ' text box matches the first printer, because InStr with an empty search string returns
        ' the start position.
        For Each pr In Printers6
            If InStr(1, pr.DeviceName, Me.mPrintName.Text) <> 0 Then
                mPrintName.Text = pr.DeviceName
                Printer6 = pr
                printerFound = True
                Exit For
            End If
        Next pr
        ' Without a matching printer the method stops before the print quality or scale mode is
        ' changed.
        If Not printerFound Then
            Helpers.FormHelper.ModalMsgError("Couldn't find printer for bar code labels.")
            Exit Sub
        End If

        'innitialize printer
        PresentFontOldSize = Printer6.PrintQuality
        ' The old quality is kept in PresentFontOldSize and restored at DoneWithLabels. ScaleMode
        ' 3 means pixels, so every coordinate below is a pixel value from YinchToPix or
        ' XinchToPix.
        Printer6.PrintQuality = -4
        Printer6.ScaleMode = 3

        ' The label is handled as 2 inches wide by 1 inch tall. For example, 600 by 300 pixels
        ' gives XCenter 300 and YCenter 150.
        TrueYinch = YinchToPix(1)
        TrueXinch = XinchToPix(2)
        XCenter = TrueXinch / 2
        YCenter = TrueYinch / 2

        BarPattern = ""
        s = ""
        'The Guts of the subroutine:
        'this is the loop which reads each chunk of what is to be printed
        'on the label.
        'for example each field inside a parenthesis is printed at a given
        'location, so each is passed to WhatToPrint in order of horizontal
        'rows: "A[Ba+][DEF]"
Back2LoopItemsOnLabel:
        ' An empty remaining string ends the job. This is how the loop stops.
        If (WhatToPrint = "") Then GoTo DoneWithLabels
        ' Adding a space makes the last token findable when it has no trailing space. For example,
        ' "a_c+ a_c " gives i = 5, WhatNext "a_c+" and a remainder of "a_c ".
        i = InStr(WhatToPrint & " ", " ")
        WhatNext = Strings.Left(WhatToPrint, i - 1)
        WhatToPrint = Mid(WhatToPrint, i + 1)
        ' Consecutive or trailing spaces give empty tokens. These are skipped without starting a
        ' page.
        If (WhatNext = "") Then
            GoTo Back2LoopItemsOnLabel
        End If

        'print label
        If (InStr(WhatNext, "_") <> 0) Then
            ' An underscore in the token draws a filled band across the label width, between 0.355
            ' and 0.379 inch from the top.
            StartAt = YinchToPix(0.355)
            FinishAt = YinchToPix(0.379)
            Printer6.Line(VBRUN.GraphicsOptions.BoxFilled, 1, StartAt, TrueXinch, FinishAt, 0)
        End If

        ' Each page starts near the top. Blocks that do not set CurrentY themselves print from
        ' here or from where the previous block stopped.
        Printer6.CurrentY = YinchToPix(0.035)

        ' This is the label area minus a 0.1-inch margin on every side. It is the box that
        ' GetMaxFontToFit sizes text to for "X" and the n1 to n3 names.
        Dim bounds = New Size(TrueXinch - (XinchToPix(0.1) * 2), TrueYinch - (YinchToPix(0.1) * 2))
        'lock type label
        If (InStr(WhatNext, "X") <> 0) Then

            Printer6.CurrentY = YinchToPix(0.1)
            Printer6.CurrentX = XinchToPix(0.1)

            ' The lock-type name is printed top-left at the largest font that fits the bounds.
            LockTypeLabel = GetLockTypeLabelName()
            Printer6.FontName = "Arial"
            Printer6.FontBold = True
            Printer6.FontSize = GetMaxFontToFit(bounds, LockTypeLabel)
            Printer6.PrintLine(LockTypeLabel)
        End If

        If (InStr(WhatNext, "Z") <> 0) Then
            Printer6.FontName = "Courier New"
            Printer6.FontBold = True
            Printer6.FontSize = 8
            strPrevBarPattern = "DO NOT DISCARD LABELS"
            ' Text is centered by subtracting half its measured width from XCenter. That width
            ' must be measured after the font is set.
            Printer6.CurrentX = XCenter - (Printer6.TextWidth(strPrevBarPattern) / 2)
            Printer6.PrintLine(strPrevBarPattern)
        End If

        If (InStr(WhatNext, "f") <> 0) Then
            'FA Version ### is printed immed below type of lock
            Printer6.FontName = "Courier New"

            Printer6.FontBold = True
            Printer6.FontSize = 12

            strPrevBarPattern = "FW Version: "
            Printer6.CurrentX = XCenter - (Printer6.TextWidth(strPrevBarPattern) / 2)
            Printer6.PrintLine(strPrevBarPattern)

            ' Each line of the "f" block is centered separately, so the two lines can start at
            ' different x positions.
            strPrevBarPattern = FormatFwVersionMfrPerSsn(_fwVersion, sSerNum)
            Printer6.CurrentX = XCenter - (Printer6.TextWidth(strPrevBarPattern) / 2)
            Printer6.PrintLine(strPrevBarPattern)


        End If

        If (InStr(WhatNext, "F") <> 0) Then
            Printer6.FontName = "Arial"
            Printer6.FontBold = True
            Printer6.FontSize = 8
            strPrevBarPattern = "Serial Number: " & sSerNum
            ' The serial line's centered start x is reused for the following lines, so they all
            ' line up on the left with it.
            x = XCenter - (Printer6.TextWidth(strPrevBarPattern) / 2)
            Printer6.CurrentX = x
            Printer6.PrintLine(strPrevBarPattern)

            strPrevBarPattern = "FW Version: " & FormatFwVersionMfrPerSsn(_fwVersion, sSerNum)
            Printer6.CurrentX = x
            Printer6.PrintLine(strPrevBarPattern)

            strPrevBarPattern = "FW Date: " + _fwDate
            Printer6.CurrentX = x
            Printer6.PrintLine(strPrevBarPattern)

            ' Add MAC and RPFW to FW label (WOL-530 AC)
            Dim macRpfwTexts = New List(Of String)
            ' Add MAC Text
            If Not String.IsNullOrEmpty(lblMAC.Caption) Then
                ' The MAC line is added only when the label shows a value.
                macRpfwTexts.Add("MAC: " + lblMAC.Caption)
            End If

            ' Add RPFW Text
            If Not String.IsNullOrEmpty(RPFW) Then
                macRpfwTexts.Add("RPFW: " + RPFW)
            End If

            ' Combine MAC and RPFW into one line of text with ", " as the delimiter
            If macRpfwTexts.Count > 0 Then
                ' If both values exist, the line reads "MAC: …, RPFW: …". If only one exists,
                ' there is no delimiter. If neither exists, no line is printed.
                Dim macAndRpfw = String.Join(", ", macRpfwTexts)
                Printer6.CurrentX = x
                Printer6.PrintLine(macAndRpfw)
            End If
        End If

        'Print ser# inverted in BOLD
        If (InStr(WhatNext, "b") <> 0) Then
            ' Strings.Right returns the whole serial when it is shorter than 12 characters.
            BarPattern = Strings.Right(sSerNum, 12)
            Printer6.FontName = "Arial"
            Printer6.FontBold = True
            Printer6.FontSize = 7.25

            x = XCenter - (Printer6.TextWidth(BarPattern) / 2)
            Printer6.CurrentX = x

            Printer6.PrintLine(BarPattern)
        End If

        ' Draws bars from a string in which uppercase letters are wide elements and lowercase
        ' letters are narrow ones; "b" or "B" is a bar and "w" or "W" is a gap.
        If (InStr(WhatNext, "B") <> 0) Then
            'print radial barcode
            Dim BonDefault() As String
            ' ReDim with 9 gives indexes 0 to 9, which is one nine-element pattern for each
            ' decimal digit.
            ReDim BonDefault(9)
            BonDefault(0) = "bwbWBwBwb"
            BonDefault(1) = "BwbWbwbwB"
            BonDefault(2) = "bwBWbwbwB"
            BonDefault(3) = "BwBWbwbwb"
            BonDefault(4) = "bwbWBwbwB"
            BonDefault(5) = "BwbWBwbwb"
            BonDefault(6) = "bwBWBwbwb"
            BonDefault(7) = "bwbWbwBwB"
            BonDefault(8) = "BwbWbwBwb"
            BonDefault(9) = "bwBWbwBwb"

            ' The serial is padded with "0" to 25 characters, so NumW below is normally 25.
            BarPattern = PadString(Strings.Right(sSerNum, 12), 25, "0", 0)
            ' A non-numeric pattern triggers a message and is replaced by "00", which gives a much
            ' shorter bar run.
            If Val(BarPattern) <> CDbl(BarPattern) Then
                MsgBox6("Ser# Must be a number!")
                BarPattern = "00"
            End If

            NumW = Len(BarPattern)

            Inz = XinchToPix(1.97)
            ' The width formula treats each digit cell, and each guard group, as 3 wide plus 7
            ' narrow elements. The narrow width is 1/13 of a cell, at least 1 pixel. What is left
            ' after all narrow elements is shared among the wide ones. For example, if
            ' XinchToPix(1.97) is 591 and there are 27 cells, then NarrowWide = 1, Inz = 402, Cibm
            ' = 4 and BarWidth = 324 + 189 = 513.
            NarrowWide = Inz \ (13 * (NumW + 2))
            If NarrowWide < 1 Then NarrowWide = 1
            Inz = Inz - (NarrowWide * ((NumW + 2) * 7))
            Cibm = Inz \ ((NumW + 2) * 3)
            BarWidth = ((NumW + 2) * 3 * Cibm) + ((NumW + 2) * 7 * NarrowWide)

            Inz = XinchToPix(1.97)
            ' The element string is built as: start guard, then each digit's pattern followed by a
            ' narrow gap, then end guard.
            s = "bWbwBwBwbw"
            For i = 1 To NumW
                s = s & BonDefault(CInt(Mid(BarPattern, i, 1))) & "w"
            Next
            s = s & "bWbwBwBwb"

            StartAt = 0
            FinishAt = 0
            StartTop = 0
            BarHeight = 0
            Printer6.FontSize = 7.25

            StartTop = YinchToPix(0.1)
            ' BarHeight is the bottom y coordinate of the bars, not their height. Here the bars
            ' run from 0.1 to 0.55 inch.
            BarHeight = StartTop + YinchToPix(0.45)

            Printer6.FontName = "Courier New"
            Printer6.FontBold = True
            Printer6.CurrentY = BarHeight
            ' The digits are centered on the 1.97-inch area used for the bars, not on the full
            ' label width.
            Printer6.CurrentX = CLng(Inz / 2) - (Printer6.TextWidth(BarPattern) / 2)
            Printer6.PrintLine(BarPattern)

            ' A run that fills more than 99% of the area starts at pixel 1. Otherwise the run is
            ' centered. In the 513/591 example, this is 296 − 256.5, which is stored as 40.
            If BarWidth / Inz > 0.99 Then
                StartAt = 1
            Else
                StartAt = CInt(XinchToPix(1.97) / 2) - (BarWidth / 2)
            End If

            x = Len(s)
            For i = 1 To x
                ThisChar = Mid(s, i, 1)

                If ThisChar = "B" Or ThisChar = "W" Then
                    ' Each element covers StartAt to FinishAt inclusive, so its width is exactly
                    ' Cibm or NarrowWide. The next element starts one pixel later.
                    FinishAt = StartAt + Cibm - 1
                Else
                    FinishAt = StartAt + NarrowWide - 1
                End If

                'print bar if bar b|B
                If ThisChar = "B" Or ThisChar = "b" Then
                    Printer6.Line(VBRUN.GraphicsOptions.BoxFilled, StartAt, StartTop, FinishAt, BarHeight, 0)
                End If
                StartAt = FinishAt + 1
            Next

            ' If the right edge of the run passes the 1.97-inch area, the user is warned and
            ' printing continues.
            If (StartAt > Inz) Then
                MsgBox6("Barcode B Xpos exceeded limits: " & CStr(StartAt), , "probably can't scan it...")
            End If
        End If

        ' The serial bars and text are printed near the top. The setup-code text and bars are then
        ' placed by mirroring the current height from the bottom edge.
        If (InStr(WhatNext, "G") <> 0) Then
            '******************************
            ' print inverted ser# And Setup Cd 
            '******************************

            Printer6.FontSize = 7.25
            Printer6.FontName = "Courier New"
            Printer6.FontBold = True

            Dim zBarPat = Strings.Right(sSerNum, 12)
            Dim setupCode = txtFRC.Text

            Dim BarPattern1 = modManufacture.BuildI2of5Pattern(zBarPat)
            Dim BarPattern2 = modManufacture.BuildI2of5Pattern(setupCode)

            ' Centering treats the pattern's character count as its width in pixels.
            y = XCenter - CInt(BarPattern1.Length / 2)

            StartAt = 0
            FinishAt = 0

            StartTop = YinchToPix(0.035)
            BarHeight = StartTop + YinchToPix(0.227)

            modManufacture.PrintI2of5Pattern(Printer6, BarPattern1, StartTop, BarHeight, y)

            Printer6.CurrentY = BarHeight
            Printer6.CurrentX = XCenter - (Printer6.TextWidth(zBarPat) / 2)

            Printer6.PrintLine(zBarPat)

            Printer6.CurrentX = XCenter - (Printer6.TextWidth("Serial Number") / 2)
            Printer6.PrintLine("Serial Number")

            ' This mirrors the position. For example, if CurrentY is 120 on a 300-pixel label,
            ' "Setup Code" starts at 180, leaving the same space below as above.
            Printer6.CurrentY = TrueYinch - Printer6.CurrentY
            Printer6.CurrentX = XCenter - (Printer6.TextWidth("Setup Code") / 2)
            Printer6.PrintLine("Setup Code")

            Printer6.CurrentX = XCenter - (Printer6.TextWidth(setupCode) / 2)
            Printer6.PrintLine(setupCode)

            ' The second bar run starts just under the setup-code text, and 0.227 inch of bars
            ' follows.
            StartTop = Printer6.CurrentY
            BarHeight = StartTop + YinchToPix(0.227)

            y = XCenter - CInt(BarPattern2.Length / 2)

            modManufacture.PrintI2of5Pattern(Printer6, BarPattern2, StartTop, BarHeight, y)
        End If

        ' This block encodes the serial's last 12 characters. Tokens such as "a_c" and "a_c+" also
        ' match "a", because only a single character is searched for.
        If (InStr(WhatNext, "a") <> 0) Then
            'Print labels with inverted setup CODE, and 'BarCd', WITHOUT ser#
            StartAt = 0
            FinishAt = 0
            StartTop = 0
            BarHeight = 0

            BarPattern = Strings.Right(sSerNum, 12)

            '************************************
            ' print various bar codes (setup code)
            '************************************

            Dim BarPattern2 As String = modManufacture.BuildI2of5Pattern(BarPattern)
            NumW = Len(BarPattern2)
            ' Inz is reused here as the left x position that centers the bar pattern.
            Inz = XCenter - CInt(NumW / 2)

            ' With "a+", larger bars run from 0.246 to 0.739 inch. Otherwise short bars start
            ' wherever the previous block left CurrentY, which is 0.035 inch on a fresh page.
            If (InStr(WhatNext, "a+") <> 0) Then
                Printer6.FontSize = 9.75
                ' the setup code is printed with the bar code
                StartTop = YinchToPix(0.246)
                BarHeight = StartTop + YinchToPix(0.493)

            Else
                Printer6.FontSize = 6
                StartTop = CInt(Printer6.CurrentY)
                BarHeight = StartTop + YinchToPix(0.227)
            End If

            Printer6.FontName = "Courier New"
            Printer6.FontBold = True
            ' The digits are printed at the bars' bottom edge before the bars are drawn, so the
            ' text sits directly beneath them.
            Printer6.CurrentY = BarHeight
            Printer6.CurrentX = XCenter - (Printer6.TextWidth(BarPattern) / 2)
            Printer6.PrintLine(BarPattern)

            modManufacture.PrintI2of5Pattern(Printer6, BarPattern2, StartTop, BarHeight, Inz)
        End If

        If (InStr(WhatNext, "m") <> 0) Then
            '******************************
            ' print setup cd,FW,S/N 
            '******************************
            x = XinchToPix(0.087)
            Printer6.FontName = "Courier New"
            Printer6.FontSize = 7.25
            Printer6.CurrentY = YinchToPix(0.394)
            Printer6.CurrentX = CInt(x)
            ' The serial is printed in groups of four. For example, "1234567890ABCDEF" becomes
            ' "Serial # 1234 5678 90AB CDEF".
            Printer6.PrintLine("Serial # " & Strings.Left(sSerNum, 4) & " " & Mid(sSerNum, 5, 4) & " " & Mid(sSerNum, 9, 4) & " " & Strings.Right(sSerNum, 4))
            ' FRCCode keeps its previous value when the combo text matches none of these names. It
            ' is not reset between tokens of the same job.
            If (cmbFRC.Text = "Pushbutton") Then
                FRCCode = "PB"
            ElseIf (cmbFRC.Text = "Barcode") Then
                FRCCode = "IB"
            ElseIf (cmbFRC.Text = "Magstripe") Then
                FRCCode = "MS"
            ElseIf (cmbFRC.Text = "Proxcard") Then
                FRCCode = "PX"
            End If

            Printer6.CurrentX = x
            ' Pushbutton and barcode codes show 2 characters from position 13; the
            ' others show 4.
            If FRCCode = "PB" Or FRCCode = "IB" Then
                ' Pushbutton and barcode setup codes show 14 characters. The other methods show
                ' 16.
                Printer6.PrintLine("Setup Cd " & Mid(txtFRC.Text, 1, 4) & " " & Mid(txtFRC.Text, 5, 4) & " " & Mid(txtFRC.Text, 9, 4) & " " & Mid(txtFRC.Text, 13, 2) & "   " & FRCCode)
            Else
                Printer6.PrintLine("Setup Cd " & Mid(txtFRC.Text, 1, 4) & " " & Mid(txtFRC.Text, 5, 4) & " " & Mid(txtFRC.Text, 9, 4) & " " & Mid(txtFRC.Text, 13, 4) & " " & FRCCode)
            End If

            Printer6.CurrentX = x
            ' The firmware line is aligned with the same left x as the serial and setup lines.
            Printer6.PrintLine("FW Version " & FormatFwVersionMfrPerSsn(_fwVersion, sSerNum))

            ' Add MAC and RPFW to FW label (WOL-530 m)
            Dim macRpfwTexts = New List(Of String)
            ' Add MAC Text
            If Not String.IsNullOrEmpty(lblMAC.Caption) Then
                macRpfwTexts.Add("MAC: " + lblMAC.Caption)
            End If

            ' Add RPFW Text
            If Not String.IsNullOrEmpty(RPFW) Then
                macRpfwTexts.Add("RPFW: " + RPFW)
            End If

            ' Combine MAC and RPFW into one line of text with ", " as the delimiter
            If macRpfwTexts.Count > 0 Then
                Dim macAndRpfw = String.Join(", ", macRpfwTexts)
                Printer6.CurrentX = x
                Printer6.PrintLine(macAndRpfw)
            End If
        End If

        ' "c" prints only the grouped serial. "c+" also prints the setup code lower down, at 0.69
        ' inch.
        If (InStr(WhatNext, "c") <> 0) Then
            '******************************
            ' print  setup cd,FW,S/N 
            '******************************
            x = XinchToPix(0.087)
            Printer6.FontName = "Courier New"
            Printer6.FontSize = 7.25
            Printer6.CurrentY = YinchToPix(0.394)
            Printer6.CurrentX = CInt(x)
            Printer6.PrintLine("Serial # " & Strings.Left(sSerNum, 4) & " " & Mid(sSerNum, 5, 4) & " " & Mid(sSerNum, 9, 4) & " " & Strings.Right(sSerNum, 4))
            If InStr(WhatNext, "c+") <> 0 Then

                If (cmbFRC.Text = "Pushbutton") Then
                    FRCCode = "PB"
                ElseIf (cmbFRC.Text = "Barcode") Then
                    FRCCode = "IB"
                ElseIf (cmbFRC.Text = "Magstripe") Then
                    FRCCode = "MS"
                ElseIf (cmbFRC.Text = "Proxcard") Then
                    FRCCode = "PX"
                End If

                Printer6.CurrentY = YinchToPix(0.69)
                Printer6.CurrentX = x
                If FRCCode = "PB" Or FRCCode = "IB" Then
                    Printer6.PrintLine("Setup Cd " & Mid(txtFRC.Text, 1, 4) & " " & Mid(txtFRC.Text, 5, 4) & " " & Mid(txtFRC.Text, 9, 4) & " " & Mid(txtFRC.Text, 13, 2) & "   " & FRCCode)
                Else
                    Printer6.PrintLine("Setup Cd " & Mid(txtFRC.Text, 1, 4) & " " & Mid(txtFRC.Text, 5, 4) & " " & Mid(txtFRC.Text, 9, 4) & " " & Mid(txtFRC.Text, 13, 4) & " " & FRCCode)
                End If

            End If
        End If

        ' Builds a comma-separated data string for the QR control: the serial, three seeded
        ' fields, the setup code, and the dates. With "e", each field passes through CryptBarCode
        ' and a checksum is prepended.
        If InStr(WhatNext, "d") <> 0 Or InStr(WhatNext, "e") <> 0 Then
            '******************************
            ' print data only 
            '******************************

            If InStr(WhatNext, "d") > 0 And InStr(WhatNext, "+") = 0 Then
                ' The "non encrypted" caption is printed only for "d" tokens without a "+".
                s = "non encrypted"
                Printer6.FontName = "Arial"
                Printer6.FontBold = True
                Printer6.FontSize = 7.25
                Printer6.CurrentX = XCenter - (Printer6.TextWidth(s) / 2)
                Printer6.PrintLine(s)
            End If
            ' The serial is padded to 16 characters with "F".
            s = PadString(sSerNum, 16, "F", 0)
            If InStr(WhatNext, "e") <> 0 Then
                CryptBarCode(s, sCryptPassword, 0)
            End If
            BarPattern = s
            s = BarcodeSeed
            If InStr(WhatNext, "e") <> 0 Then
                CryptBarCode(s, sCryptPassword, 0)
            End If
            BarPattern = BarPattern & "," & s
            s = BarcodeSeed
            If InStr(WhatNext, "e") <> 0 Then
                CryptBarCode(s, sCryptPassword, 0)
            End If
            ' For lock types other than "61", the two-character suffixes are added after
            ' encryption, so they stay readable.
            If (Not (LockToBeProgrammed.IsSSNID("61"))) Then
                s = s & "00"
            End If
            BarPattern = BarPattern & "," & s
            s = PadString(txtFRC.Text, 16, "F", 0)
            If InStr(WhatNext, "e") <> 0 Then
                CryptBarCode(s, sCryptPassword, 0)
            End If
            'crypt setup code
            If (Not (LockToBeProgrammed.IsSSNID("61"))) Then
                ' The input-method code follows the encrypted setup code. An unknown method gives
                ' "00".
                If (cmbFRC.Text = "Pushbutton") Then
                    s = s & "PB"
                ElseIf (cmbFRC.Text = "Barcode") Then
                    s = s & "IB"
                ElseIf (cmbFRC.Text = "Magstripe") Then
                    s = s & "MS"
                ElseIf (cmbFRC.Text = "Proxcard") Then
                    s = s & "PX"
                Else
                    s = s & "00"
                End If
            End If
            BarPattern = BarPattern & "," & s
            s = BarcodeSeed
            If InStr(WhatNext, "e") <> 0 Then
                CryptBarCode(s, sCryptPassword, 0)
            End If
            If (Not (LockToBeProgrammed.IsSSNID("61"))) Then
                s = s & "00"
            End If
            s = s & "0"
            BarPattern = BarPattern & "," & s
            ' Only lock type "61" gets the trailing "01", in place of the per-field suffixes.
            If LockToBeProgrammed.IsSSNID("61") Then
                BarPattern = BarPattern & "01"
            End If

            'adds firmware date and manufacture date
            s = ""
            ' Each date becomes month and day, each zero-padded to two digits, followed by the
            ' year. Month 3 gives "03" and day 14 gives "14". The firmware date comes first, then
            ' the manufacture date.
            If (_fwDate <> "") Then

                'had to make alt syntax to deal w/ january!!
                If (Len(CStr(Month(CDate(_fwDate)))) = 1) Then
                    s = s & "0" & CStr(Month(CDate(_fwDate)))
                Else
                    s = s & CStr(Month(CDate(_fwDate)))
                End If

                If (Len(CStr(Microsoft.VisualBasic.DateAndTime.Day(CDate(_fwDate)))) = 1) Then
                    s = s & "0" & CStr(Microsoft.VisualBasic.DateAndTime.Day(CDate(_fwDate)))
                Else
                    s = s & CStr(Microsoft.VisualBasic.DateAndTime.Day(CDate(_fwDate)))
                End If
                s = s & CStr(Year(CDate(_fwDate)))
            End If
            'if manuf date
            If (lblMD.Caption <> "") Then
                ' The manufacture date is read from the label caption using CDate. Its text must
                ' therefore be a date that CDate can read.
                If (Len(CStr(Month(CDate(lblMD.Caption)))) = 1) Then
                    s = s & "0" & CStr(Month(CDate(lblMD.Caption)))
                Else
                    s = s & CStr(Month(CDate(lblMD.Caption)))
                End If

                If (Len(CStr(Microsoft.VisualBasic.DateAndTime.Day(CDate(lblMD.Caption)))) = 1) Then
                    s = s & "0" & CStr(Microsoft.VisualBasic.DateAndTime.Day(CDate(lblMD.Caption)))
                Else
                    s = s & CStr(Microsoft.VisualBasic.DateAndTime.Day(CDate(lblMD.Caption)))
                End If
                s = s & CStr(Year(CDate(lblMD.Caption)))
            End If

            ' Firmware date followed by manufacture date gives up to 16 digits, which is then
            ' padded with "0" to 16. When both dates are empty, the field
            ' is padding only.
            s = PadString(s, 16, "0", 1)
            If InStr(WhatNext, "e") <> 0 Then
                CryptBarCode(s, sCryptPassword, 0)
            End If
            BarPattern = BarPattern & "," & s

            ' The checksum is computed over the whole comma-joined string. It is prepended only in
            ' encrypted mode.
            If InStr(WhatNext, "e") <> 0 Then
                BarPattern = DoChecksum(BarPattern) & BarPattern
            End If
            ' Setting Message with a trailing carriage return feeds the QR control. Its Picture is
            ' then painted below.
            TALBarCd1.Message = BarPattern & vbCr

            'Position QR Code under rest of info.
            'Accommodate space required by other information.
            If (Printer6.CurrentY < YinchToPix(0.06)) Then
                Printer6.CurrentY = YinchToPix(0.06)
            End If

            Dim QRImgSize As Single = CSng((TrueYinch - Printer6.CurrentY) * 0.95)
            Printer6.PaintPicture(TALBarCd1.Picture, (XCenter - (QRImgSize / 2)), Printer6.CurrentY, QRImgSize, QRImgSize,,,,, &HCC0020)
        End If

        If (InStr(WhatNext, "A") <> 0) Then
            '******************************
            'print logo
            '******************************
            Dim Offset As Single
            ' TrueYinch / 10 is a gap of one tenth of an inch above the logo.
            Offset = TrueYinch / 10
            Dim anImg = New Bitmap(IO.File.OpenRead(String.Concat(GetAppPath(), "\Images\label.bmp")))

            'When printing image, set width (notice double parentheses)
            Dim dblWidth = CSng(((TrueXinch * 60) \ 100))
            ' The logo is 60% of the label width, and its height is scaled to keep the image's
            ' aspect ratio. For example, 600 pixels gives a width of 360, so a 200×100 image is
            ' drawn 180 pixels tall.
            Dim dblHeight = (CSng(CLng(dblWidth * anImg.Height)) / anImg.Width)

            Printer6.PaintPicture(anImg, XCenter - CLng(dblWidth) / 2, Printer6.CurrentY + Offset, dblWidth, dblHeight,,,,, &HCC0020)
            'So finally setCurrent Y to the end of the printed image.
            Printer6.CurrentY = CLng(Printer6.CurrentY + Offset + dblHeight + YinchToPix(0.06))
        End If

        ' The web address line is centered so that its bottom edge is at 0.97 inch.
        If (InStr(WhatNext, "W") <> 0) Then
            '******************************
            'print company web address
            '******************************
            s = "WWW.CABINETCO.EXAMPLE"
            Printer6.FontName = "Courier New"
            Printer6.FontBold = True
            Printer6.FontSize = 7.25
            Printer6.CurrentY = YinchToPix(0.97) - Printer6.TextHeight(s)
            Printer6.CurrentX = XCenter - (Printer6.TextWidth(s) / 2)
            Printer6.PrintLine(s)
        End If

        ' These names apply only when the whole token equals the key, unlike the other blocks,
        ' which match single characters.
        Dim yLabels As New Dictionary(Of String, String) From {
                                                    {"n1", "Standard"},
                                                    {"n2", "Mini"},
                                                    {"n3", "CSU"}
                                                  }

        If yLabels.ContainsKey(WhatNext) Then
            yLabels.TryGetValue(WhatNext, LockTypeLabel)
            Printer6.FontName = "Courier New"
            Printer6.FontBold = True
            Printer6.FontSize = GetMaxFontToFit(bounds, LockTypeLabel)
            Printer6.CurrentX = XCenter - (Printer6.TextWidth(LockTypeLabel) / 2)
            Printer6.PrintLine(LockTypeLabel)
        End If

        ' Every token, including the last one, ends its page here before the loop takes the next
        ' token.
        Printer6.NewPage()
        GoTo Back2LoopItemsOnLabel

DoneWithLabels:
        'set print options back as they were prior to starting print loop
        Printer6.PrintQuality = PresentFontOldSize
        ' The saved print quality is restored before EndDoc sends the job to the printer.
        Printer6.EndDoc()
        Exit Sub
Fail:
        ' The message shows the tokens still waiting and the current token. Resume Next then
        ' continues with the statement after the one that failed.
        MsgBox6(Err().Number & " " & Err().Description & vbCrLf & "WhatToPrint: " & WhatToPrint & " WhatNext: " & WhatNext & " sSerNum: " & sSerNum, , "In PrintLabel")
        Resume Next
    End Sub
End Class
