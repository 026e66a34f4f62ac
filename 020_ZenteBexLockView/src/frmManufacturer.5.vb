' Prints, exports and validates the manufacturer preset grid and the entry fields of
' frmManufacturer. The print button picks a layout from the current view: PrintLocks for the data
' view, and PrintConfig or PrintConfigs for the config view. All three write to Printer6 only
' after SetPrinter succeeds, and they share MakeRowString and MultiRowPrint to build fixed-width
' lines. The save-to-file button writes the same grid rows through MakeRowString to a text file.
' The Save/Edit button uses its caption to switch between read-only and editing modes; in saving
' mode it runs Autocorrect and ValidateEntries before asking for a preset name and calling
' SavePreset.
Imports DorteTia.VB6Library
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.LockConfigurationExtensions

Partial Friend Class frmManufacturer

    Inherits VB6Form

    '================================================================================================================
    ' --- Constants            --- Constants            --- Constants            --- Constants            ---
    '================================================================================================================

#Region "Constants"


#End Region

    '================================================================================================================
    ' --- Private Variables    --- Private Variables    --- Private Variables    --- Private Variables    ---
    '================================================================================================================

#Region "Variables"

#End Region

    '================================================================================================================
    ' --- Public Properties    --- Public Properties    --- Public Properties    --- Public Properties    ---
    '================================================================================================================

#Region "Properties"

#End Region

#Region "Controls"

    ''' <summary>
    ''' ValidateEntries reads these two fields only when the lock to be programmed is type 4. The
    ''' tilt alarm time must then lie between 0 and 59880 seconds and the open time between 60 and
    ''' 64800 seconds.
    ''' </summary>
    Public WithEvents txtTiltAlarmTime As VB6TextBox
    Public WithEvents txtOpenTime As VB6TextBox

#End Region

    '================================================================================================================
    ' --- Private Methods      --- Private Methods      --- Private Methods      --- Private Methods      ---
    '================================================================================================================

    '================================================================================================================
    ' --- PRINT FUNCTIONS      --- PRINT FUNCTIONS      --- PRINT FUNCTIONS      --- PRINT FUNCTIONS      ---
    '================================================================================================================

#Region "PRINT FUNCTIONS"

    ''' <summary>
    ''' Row 0 of grdManuf holds the column names, so Rows = 1 means no presets and Rows = 2 means a
    ''' single preset. In the config view with several rows, the user picks all configurations
    ''' (Yes), the selected row (No) or Cancel, and bConfigOrConfigs then selects PrintConfigs or
    ''' PrintConfig. Font and landscape orientation are set once here, before the chosen print
    ''' routine runs.
    ''' </summary>
    Private Sub cmdPrint_Click() Handles cmdPrint.Click

        Dim sPageHeader As String
        Dim sView As String
        Dim bConfigOrConfigs As Boolean

        Try
            ' Cannot print if there are no presets
            If grdManuf.Rows = 1 Then
                FormHelper.ModalMsgError("Nothing to Print!")
                Exit Sub
            End If

            If _view <> ViewState.View_Config Then
                sView = "Data"
            Else
                sView = "Config"
                ' Cannot use print all if there is only 1 preset
                If (grdManuf.Rows = 2) Then
                    ' With a single preset, selecting row 1 lets PrintConfig, which reads
                    ' grdManuf.Row, print it without asking.
                    grdManuf.Row = 1
                    bConfigOrConfigs = False
                Else
                    Select Case FormHelper.ModalYesNoCancel("Print All Configurations?" & vbNewLine &
                                          "Select 'Yes' to print all configurations," & vbNewLine &
                                          "select 'No' to print only the selected row.")
                        Case MsgBoxResult.Cancel
                            Exit Sub
                        Case MsgBoxResult.Yes
                            bConfigOrConfigs = True
                        Case Else
                            bConfigOrConfigs = False
                    End Select
                End If
            End If

            ' When SetPrinter returns False, printing stops before any printer setting or output
            ' is touched.
            If (SetPrinter("") = False) Then
                Exit Sub
            End If

            grdManuf.PictureType = ZenteBex.MSHFlexGrid.PictureTypeSettings.flexPictureColor

            Printer6.Orientation = vbPRORLandscape
            Printer6.FontName = "Courier New"
            Printer6.FontSize = 8
            Printer6.FontItalic = True
            Printer6.FontBold = True

            ' Build page header string
            sPageHeader = "View " & sView & "   -   Printed: " & modGlobal.ShowDate(Now, True, False) & "   -   By: " & OperatorName

            If sView = "Data" Then
                PrintLocks(sPageHeader)
            Else
                If bConfigOrConfigs = False Then
                    PrintConfig(sPageHeader)
                Else
                    PrintConfigs(sPageHeader)
                End If
            End If

        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Prints every data row of the grid and repeats the page header, the bold column-name line and
    ''' a dashed divider at the top of each page. Rows are built with a 140-character break width,
    ''' so a long row continues on an indented second line.
    ''' </summary>
    Private Sub PrintLocks(header As String)

        Dim row As Int16, rowString As String, rowcount As Int16

        Try
            For row = 1 To grdManuf.Rows - 1
                If rowcount = 0 Then
                    Printer6.FontItalic = True
                    Printer6.PrintLine(header)
                    Printer6.FontItalic = False

                    Printer6.FontBold = True
                    ' In the data layout with breaks = 140, the running column widths are 16, 32,
                    ' 48, 64, 80, 85, 95, 105, 115, 125 and 135. Adding the last 24-wide column
                    ' gives 159, which passes 140, so that column moves to a second line that
                    ' starts with four spaces and a bar.
                    rowString = MakeRowString("Data", 0, , 140)
                    Printer6.PrintLine(rowString)
                    ' With a divider character the cell text is not read, so the row index only
                    ' sets nothing but the column count. No break width is passed, so the divider
                    ' stays on one line.
                    rowString = MakeRowString("Data", row, "-")
                    Printer6.PrintLine(rowString)
                    Printer6.FontBold = False
                End If
                rowString = MakeRowString("Data", row, , 140)
                Printer6.PrintLine(rowString)

                ' Each row counts as two printed lines. After the 31st row on a page rowcount
                ' reaches 62 and passes 60, so the next row starts a new page with the headers
                ' printed again.
                rowcount += 2
                If rowcount > 60 Then
                    rowcount = 0
                    Printer6.NewPage()
                End If
            Next
            Printer6.EndDoc()
            FormHelper.ModalMsgInfo("Print Successful!")
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Prints the selected row turned sideways. Each grid column becomes one line holding its name
    ''' from row 0 and the cell value, padded to 20 and 40 characters under a two-column heading.
    ''' </summary>
    Private Sub PrintConfig(header As String)

        Dim rowString As String = ""
        Dim row As Int16
        Dim col As Int16
        Dim colHeader As String = " Column Name       |    Value"
        Dim colHeader2 As String = "-------------------|----------------------------------|     "
        Dim header1 As String = ""
        Dim value As String = ""

        row = grdManuf.Row

        ' Print the page header and column headers
        Printer6.FontItalic = True
        Printer6.PrintLine(header)
        Printer6.FontItalic = False

        Printer6.FontBold = True
        Printer6.PrintLine(colHeader)
        Printer6.PrintLine(colHeader2)

        With grdManuf
            For col = 0 To .Cols - 1
                header1 = .TextMatrix(0, col)
                value = .TextMatrix(row, col)
                value = StripCrLf(value)

                ' Only column 2 can wrap. A value longer than 35 characters goes through
                ' MultiRowPrint with an empty second value, so only the left half of each wrapped
                ' line carries text.
                If col = 2 And Len6(value) > 35 Then
                    Dim s As String = ""
                    MultiRowPrint(header1, value, s)
                Else
                    rowString = ""
                    rowString = PadString(header1, 20, " ", 1) & PadString(value, 40, " ", 1)
                    Printer6.PrintLine(rowString)
                End If
            Next
        End With

        Printer6.EndDoc()
        FormHelper.ModalMsgInfo("Print Successful!")
    End Sub

    ''' <summary>
    ''' Prints all presets two per page, side by side. Each page pairs grid rows row and row + 1 and
    ''' prints one line per column with both values. rowcount is the number of data rows: with 5
    ''' presets the pages hold rows 1 and 2, then 3 and 4, then row 5 alone because 5 is not less
    ''' than rowcount.
    ''' </summary>
    Private Sub PrintConfigs(sPageHeader As String)

        Dim rowString As String = ""
        Dim row As Int16
        Dim col As Int16
        Dim rowcount As Int16
        Dim colHeader As String = " Column Name       |    Value"
        Dim colHeader2 As String = "-------------------|----------------------------------|     -------------------|----------------------------------|"
        Dim header1 As String = ""
        Dim value As String = ""
        Dim value2 As String = ""

        ' The left heading is padded to 60 characters, the width of one name-and-value pair (20 +
        ' 40), so the right heading starts above the second configuration.
        colHeader = PadString(" Column Name       |    Value", 60, " ", 1) & colHeader

        rowcount = grdManuf.Rows - 1
        For row = 1 To rowcount Step 2
            Printer6.FontItalic = True
            Printer6.PrintLine(sPageHeader)
            Printer6.FontItalic = False
            Printer6.FontBold = True

            Printer6.PrintLine(colHeader)
            Printer6.PrintLine(colHeader2)

            With grdManuf
                For col = 0 To .Cols - 1

                    header1 = .TextMatrix(0, col)

                    value = .TextMatrix(row, col)
                    value2 = ""
                    If row < rowcount Then
                        ' value2 stays empty for the unpaired last row, which also keeps the right
                        ' half blank in MultiRowPrint.
                        value2 = .TextMatrix(row + 1, col)
                    End If
                    value = StripCrLf(value)
                    value2 = StripCrLf(value2)

                    ' Column 2 wraps when either value is longer than 35 characters. Both values
                    ' then go through MultiRowPrint together, so their chunks stay on the same
                    ' lines.
                    If col = 2 And (Len6(value) > 35 Or Len6(value2) > 35) Then
                        MultiRowPrint(header1, value, value2)
                    Else
                        rowString = ""
                        rowString = PadString(header1, 20, " ", 1) & PadString(value, 40, " ", 1)
                        If row < rowcount Then
                            rowString = rowString & PadString(header1, 20, " ", 1)
                            rowString = rowString & PadString(value2, 40, " ", 1)
                        End If
                        Printer6.PrintLine(rowString)
                    End If
                Next
            End With
            ' Every pair ends its own page, including the last pair, before EndDoc sends the job.
            Printer6.NewPage()
        Next
        Printer6.EndDoc()
        FormHelper.ModalMsgInfo("Print Successful!")
    End Sub

    ''' <summary>
    ''' Splits two values into 35-character chunks and prints them side by side, one line per chunk.
    ''' All three arguments are ByRef and are consumed, so the caller's variables come back with the
    ''' name blanked and the values cut down. The shorter value is first padded to the longer length
    ''' so both run out on the same pass. Example: a 50-character value1 and a 10-character value2
    ''' give two lines, holding characters 1–35 and 36–50, with the name on the first line only.
    ''' </summary>
    Private Sub MultiRowPrint(ByRef sRowName As String, ByRef sRowVal1 As String, ByRef sRowVal2 As String)

        ' Pre-pad the strings so the extra rows line up.
        Dim s As String = ""
        Dim Len1 As Int16 = Len6(sRowVal1)
        Dim Len2 As Int16 = Len6(sRowVal2)
        Dim PrintStr1 As String = ""
        Dim PrintStr2 As String = ""

        If Len1 > Len2 Then
            sRowVal2 = PadString(sRowVal2, Len1, " ", 1)
        Else
            sRowVal1 = PadString(sRowVal1, Len2, " ", 1)
        End If
        Do
            s = ""
            PrintStr1 = Strings.Left(sRowVal1, 35)
            PrintStr2 = Strings.Left(sRowVal2, 35)
            s = PadString(sRowName, 20, " ", 1)
            s = s & PadString(PrintStr1, 40, " ", 1)
            ' When the second value is only spaces, its name column is blanked too, so a
            ' single-value print shows the name once, on the left.
            If (Len6(Trim(sRowVal2)) < 1) Then sRowName = ""
            s = s & PadString(sRowName, 20, " ", 1)
            s = s & PadString(PrintStr2, 40, " ", 1)
            Printer6.PrintLine(s)
            sRowName = ""
            ' Mid from position 36 drops the chunk just printed. The loop ends once value1 is
            ' empty, and because it is a Do...Loop Until, at least one line prints even for an
            ' empty value.
            sRowVal1 = Mid(sRowVal1, 36)
            sRowVal2 = Mid(sRowVal2, 36)
        Loop Until Len6(sRowVal1) < 1

    End Sub

#End Region

    '================================================================================================================
    ' --- GlobalSetFuncts      --- GlobalSetFuncts      --- GlobalSetFuncts      --- GlobalSetFuncts      ---
    '================================================================================================================

#Region "FILE I/O"

    ''' <summary>
    ''' Writes the grid to a text file the user chooses. The file holds a header line with the view,
    ''' time and operator, then row 0 with the column names, a dashed divider, and each data row.
    ''' Every row is a set of bar-separated fixed-width fields from MakeRowString, with no line
    ''' breaks. The suggested file name is "View", then the view name, then the date as six digits
    ''' for year, month and day.
    ''' </summary>
    Private Sub cmdSave_Click() Handles cmdSaveGridToFile.Click

        Dim Viewing As String = ""
        Dim DataLine As String = ""
        Dim i As Int16
        Dim sFileName As String = ""

        On Error GoTo cmdSave_Click_Err

        If _view <> ViewState.View_Config Then
            Viewing = "Data"
        Else
            Viewing = "Config"
        End If

        DataLine = ""

        dlgDatabase.DialogTitle = "Save File As:"
        dlgDatabase.Filter = "Text (*.txt)|*.txt"
        dlgDatabase.FileName = "View" & Viewing & Date.Now.ToString("yyMMdd") & ".txt"

        dlgDatabase.ShowSave()

        sFileName = dlgDatabase.FileName

        ' File number 1 is opened for output and is closed both on success and in the error
        ' handler.
        FileOpen6(1, sFileName, OpenMode.Output)

        ' Build page header string and write it to the file
        FilePrintLine6(1, "View " & Viewing & "   -   File Saved: " & ShowDate(Now, True, False) & "   -   By: " & OperatorName)

        For i = 0 To grdManuf.Rows - 1
            DataLine = MakeRowString(Viewing, i, "")
            FilePrintLine6(1, DataLine)
            ' Only concerned with the first data row because it will show the column names.
            If i = 0 Then
                DataLine = MakeRowString(Viewing, i, "-")
                FilePrintLine6(1, DataLine)
            End If
        Next

        ' End data block
        FileClose6(1)

        FormHelper.ModalMsgInfo("Save Successful!")
        Exit Sub

cmdSave_Click_Err:
        FileClose6(1)
        ' On error 32755 the handler closes the file and leaves without a message. Any other error
        ' is reported with its description.
        If Err.Number <> 32755 Then
            FormHelper.ModalMsgError("Save Failed!" & vbNewLine & vbNewLine & Err.Description)
        End If
    End Sub

    ''' <summary>
    ''' Builds one grid row as a bar-separated line, with a fixed width per column taken from the
    ''' "Data" layout or the config layout. A non-empty divider fills every field with that
    ''' character instead of cell text. A positive breaks value wraps the line when the running sum
    ''' of column widths passes it. Errors inside are skipped under On Error Resume Next.
    ''' </summary>
    Private Function MakeRowString(type As String, row As Int16, Optional devider As String = "", Optional breaks As Int16 = 0) As String

        Dim RowString As String = ""
        Dim Temp As String = ""

        On Error Resume Next

        Dim i As Int16
        Dim j As Int16
        Dim ColumnLenArray() As Int16

        If type = "Data" Then
            ColumnLenArray = New Int16() {16, 16, 16, 16, 16, 5, 10, 10, 10, 10, 10, 24}
        Else
            ColumnLenArray = New Int16() {3, 14, 16, 12, 8, 16, 8, 16, 8, 9, 8, 13, 6, 4, 12, 13, 8, 8, 8, 5, 10, 12, 7, 10, 10, 9, 10, 11, 9, 10, 11, 9, 10, 11, 9, 10, 11, 9, 10, 11, 10, 11, 9, 9, 10, 9}
        End If

        ' MSHFlexGrid.TextMatrix(<row>,<col>) -- first row is 0 and first col is 0
        i = UBound6(ColumnLenArray, 1)
        ' When the layout lists more columns than the grid has, the last index is cut to the
        ' grid's last column and the mismatch is logged. When it lists fewer, the extra grid
        ' columns are left out of the line.
        If i > grdManuf.Cols - 1 Then
            ' Let the logs reveal bad values
            LogThisIDE("Grid and Array indices do not match in MakeRowString!", "", True, "ERROR")
            ' Provide a usable return value
            i = grdManuf.Cols - 1
        End If

        RowString = ""

        j = 0
        Dim Total As Int16 = 0
        Do
            ' Total counts only column widths, not the bar separators. After a break it restarts
            ' at 5, the width of the four-space, one-bar prefix, plus the width of the column that
            ' moved.
            If breaks > 0 Then
                Total = Total + ColumnLenArray(j)
                If Total > breaks Then
                    Total = 5 + ColumnLenArray(j)
                    RowString = RowString & vbCrLf & "    |"
                End If
            End If

            ' At column 0 the string is reset to a single leading bar, so each line starts with
            ' "|" and each field ends with one.
            If j = 0 Then
                RowString = "|"
            End If

            If devider <> "" Then
                RowString = RowString & PadString("", ColumnLenArray(j), devider, 1) & "|"
            Else
                ' Line breaks are stripped from the cell text so that a multi-line cell cannot
                ' split the fixed-width line.
                Temp = StripCrLf(grdManuf.TextMatrix(row, j))
                RowString = RowString & PadString(Temp, ColumnLenArray(j), " ", 1) & "|"
            End If

            j = j + 1
        Loop While j <= i

        Return RowString

    End Function

#End Region

    ''' <summary>
    ''' Checks the edit fields in order and stops at the first failure with a message, usually
    ''' putting focus on that field and returning False. Spaces are removed from txtUC and txtFRC
    ''' and the FW flag is uppercased in place, so these fields change even when validation fails.
    ''' Any exception, such as a non-hex FW flag read by HubConsistent for a hub product, ends in
    ''' the generic error message and False.
    ''' </summary>
    Private Function ValidateEntries() As Boolean
        Dim sRCType As String = ""
        ' The position of a character in this list selects the rule. InStr gives 0 for a character
        ' not in the list, 1 for '+' and 2 for 'B'; the other listed characters need no further
        ' check.
        Dim ValidPrintList As String = "+Babcdemn ACfFGWXZ_123"

        Try
            txtUC.Text = StrHelper.Replace(txtUC.Text, " ", "")  ' we don't allow spaces in spID.

            txtFWFlag.Text = UCase(txtFWFlag.Text)

            ' See if FW Flag is 4 chars long.
            If Len6(txtFWFlag.Text) <> 4 Then
                FormHelper.ModalMsgError("FW Flag must be a 4-digit hex value (default is '0000').")
                txtFWFlag.SetFocus()
                Return False
            End If

            Dim i As Int16
            Dim j As Int16

            ' Now validate the Printstring
            If mpm_custom.Value = True Then
                ' The custom label string is scanned from its last character back to its first.
                For i = Len6(mpm_printWhat.Text) To 1 Step -1
                    j = InStr(1, ValidPrintList, Mid(mpm_printWhat.Text, i, 1))
                    If j = 0 Then
                        FormHelper.ModalMsgError(Mid(mpm_printWhat.Text, i, 1) & " is an invalid character in the custom label string")
                        mpm_printWhat.SetFocus()
                        Return False
                    ElseIf j = 1 Then
                        ' A '+' must follow 'a', 'c' or 'd', so "a+" passes and "b+" fails.
                        If InStr(1, "acd", Mid(mpm_printWhat.Text, i - 1, 1)) = 0 Then
                            FormHelper.ModalMsgError(Mid(mpm_printWhat.Text, i - 1, 1) & " is an invalid character in front of the '+'" & vbNewLine &
                                      "symbol in the custom label string")
                            mpm_printWhat.SetFocus()
                            Return False
                        End If
                    ElseIf j = 2 Then
                        ' barcode so ensure it is preceded and followed by a space or start or end.
                        ' B must have spaces before and after it.
                        If (i > 1) AndAlso Mid(mpm_printWhat.Text, i - 1, 1) <> " " Then
                            ' This message appears when the character before 'B' is not a space.
                            ' 'B' must stand alone, with a space or the start of the string before
                            ' it and a space or the end after it, so "a B c" passes and "aB"
                            ' fails.
                            FormHelper.ModalMsgError("Custom barcode 'B' cannot be combined with any other item on a label." & vbNewLine &
                                                 "Please ensure 'B' is preceded by a space in the custom print string.")
                            Return False
                        End If
                        If (i < Len6(mpm_printWhat.Text) AndAlso Mid(mpm_printWhat.Text, i + 1, 1) <> " ") Then
                            FormHelper.ModalMsgError("Custom barcode 'B' cannot be combined with any other item on a label." & vbNewLine &
                                                 "Please ensure 'B' is followed by a space in the custom print string.")
                            Return False
                        End If
                    End If
                Next i
            End If

            If LockToBeProgrammed.IsLockType(4) Then
                ' Val reads a leading number and gives 0 for blank or non-numeric text. A blank
                ' open time therefore fails here, while a blank tilt alarm time passes.
                If (Val(txtOpenTime.Text) < 60 Or Val(txtOpenTime.Text) > 64800) Then
                    FormHelper.ModalMsgError("Lock Open Time must be a number between 60 and 64800 seconds.")
                    txtOpenTime.SetFocus()
                    Return False
                End If

                ' tilt alarm time must be 0 to 59880
                If (Val(txtTiltAlarmTime.Text) < 0 Or Val(txtTiltAlarmTime.Text) > 59880) Then
                    FormHelper.ModalMsgError("Tilt Alarm Time must be a number between 0 and 59880 seconds.")
                    txtTiltAlarmTime.SetFocus()
                    Return False
                End If
            End If

            ' Verify Lockout is the correct format
            Dim lockOut As String
            ' Two forms are accepted. "12/3/4" has length 6 with slashes at 3 and 5, which are
            ' length − 3 and length − 1; "1/2/3" has length 5 with slashes at 2 and 4. OrElse
            ' stops at the first failing test, so when no slash is found the Left call never runs
            ' with a negative length.
            lockOut = Trim(txtLockout.Text)
            Dim loLen As Int16
            Dim loSlash1 As Int16
            Dim loSlash2 As Int16
            loLen = Len6(lockOut)
            loSlash1 = InStr(1, lockOut, "/")
            loSlash2 = InStr(loSlash1 + 1, lockOut, "/")
            If loSlash1 <> loLen - 3 OrElse loSlash2 <> loLen - 1 OrElse loLen < 5 OrElse loLen > 6 OrElse
                Not IsNumeric6(Strings.Left(lockOut, loSlash1 - 1)) OrElse
                Not IsNumeric6(Mid(lockOut, loSlash1 + 1, 1)) OrElse
                Not IsNumeric6(Strings.Right(lockOut, 1)) Then
                FormHelper.ModalMsgInfo("Lockout must be in the form of 'x/y/z' where x is one or two digits," & vbNewLine &
                                        "and y and z are single digit numbers")
                txtLockout.SetFocus()
                Return False
            End If

            ' Verify the PRC is the correct format.
            sRCType = GetCredTypeFromLabel(cmbFRC.Text)

            ' Verify FRC pushbutton is only numeric values.
            If sRCType <> "EA" And sRCType <> "" Then
                ' This message appears for any credential type from the combo label other than
                ' "EA" or no type. After this check, ValidCred decides on the space-stripped code,
                ' and a False result from it ends validation without a message of this function's
                ' own.
                FormHelper.ModalMsgInfo("Only Pushbutton Setup Codes are acceptable in this lock." & vbNewLine &
                                         "Please configure with a numeric pushbutton Setup Code.")

                Return False
            End If

            'The Credential entered by the user in cmbFRC may be IR, PB or DS and in txtFRC
            ' will be in the proper format for the type. The value IZ is not an acceptable
            ' Special Combination Factory Reset Combination.
            txtFRC.Text = StrHelper.Replace(txtFRC.Text, " ", "")

            ' Verify that the credential is the correct format for this factory reset
            ' in relation to the lock type.
            If ValidCred(txtFRC.Text, sRCType, False) = False Then Return False

            ' Check for hub / non-hub inconsistency:
            If (HubConsistent() = False) Then
                FormHelper.ModalMsgError("A discrepancy exists between the FW Flag and Latch Config settings;" & vbNewLine &
                                         "One sets lock as a Hub lock, the other does not..." & vbNewLine &
                                         "Please configure FW Flag and Latch Config so either both or neither set lock as Hub.")
                Return False
            End If

            If IxtavioConsistent() = False Then
                FormHelper.ModalMsgError("Ixtavio Flag x0100 is valid only with Lock Type 'OEM'..." & vbNewLine &
                                         "Please correct the FW Flag or Lock Type.")
                Return False
            End If

            Return True

        Catch ex As Exception
            FormHelper.ModalMsgError("An error occurred while validating your entries." & vbNewLine &
                                     "Please review your entries and correct any errors")
            Return False
        End Try

    End Function

    Private Function IxtavioConsistent() As Boolean
        ' This returns False only when the Ixtavio flag is set and the lock is not SSNID "52".
        ' Without the flag, any lock passes.
        If IsIxtavioFlag() AndAlso Not LockToBeProgrammed.IsSSNID("52") Then
            Return False
        End If
        Return True
    End Function

    Private Function HubConsistent() As Boolean

        If Product.IsHub Then
            ' The FW flag is read as hex, so "0010" gives 16 and sets the hub bit &H10. A hub
            ' product needs this bit and a Multilatch LatchFunc to agree, either both or neither,
            ' while non-hub products always pass.
            Dim flagIsHub As Boolean = CBool(CLng("&H" & txtFWFlag.Text) And &H10L)
            ' AndAlso keeps qi from being called when LatchToBe has no "LatchFunc" entry.
            Dim latchIsHub As Boolean = LatchToBe.Contains("LatchFunc") AndAlso LatchToBe.qi("LatchFunc").Contains("Multilatch")
            Return flagIsHub = latchIsHub
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The button caption holds the mode. "Save As..." means the form is being edited and this
    ''' click saves; any other caption switches the form into editing. Errors are skipped under On
    ''' Error Resume Next.
    ''' </summary>
    Private Sub cmdSaveEdit_Click() Handles cmdSaveOrEditPreset.Click

        Dim sNewPresetName As String = ""

        On Error Resume Next

        If cmdSaveOrEditPreset.Caption = "Save As..." Then ' Saving

            ' 1st, check for field validation and return focus to the blank or
            '  illegal field if necessary
            Autocorrect()
            If (ValidateEntries() = False) Then
                Exit Sub
            End If

            If cmbPresets.Text = NoneSelected Then
                sNewPresetName = ""
            Else
                sNewPresetName = cmbPresets.Text
            End If

            ' The prompt repeats until a usable name is given. An empty result after RemoveKfl
            ' leaves without saving, and the NoneSelected placeholder name is refused.
            Do
                sNewPresetName = FormHelper.ModalInput("Save as: ", sNewPresetName)
                sNewPresetName = RemoveKfl(sNewPresetName)
                If sNewPresetName = "" Then
                    Exit Sub
                ElseIf sNewPresetName = NoneSelected Then
                    FormHelper.ModalMsgError("Illegal configuration name.")
                    sNewPresetName = ""
                Else
                    Exit Do
                End If
            Loop

            ' Passing the name that we want to save into the SavePreset routine
            If SavePreset(sNewPresetName) Then

                ' This runs only after a successful save: it reloads the customer list and returns
                ' the form to read-only with Edit and Delete buttons. If the save fails, the form
                ' stays in editing mode.
                ReloadCmbCustomer()

                ' Controls now set as read-only or disabled, as appropriate
                EnableControls(False)

                cmdSaveOrEditPreset.Enabled = True
                cmdSaveOrEditPreset.Caption = "Edit"

                cmdDelCanx.Enabled = True
                cmdDelCanx.Caption = "Delete"

            End If
        Else
            ' Entering edit mode enables the fields, turns Delete into Cancel and stamps today's
            ' date as the modification date.
            cmdSaveOrEditPreset.Caption = "Save As..."
            cmdDelCanx.Caption = "Cancel"
            txtFRC.Enabled = True
            EnableControls(True)
            cmdDelCanx.Enabled = True
            txtDateModified.Text = Today()
            lblStatus.Caption = "Editing Configuration"
        End If

    End Sub

End Class
