' Shows the entry log of one lock session or one user in a grid, and lets the operator print it or
' save it as CSV, fixed-width text or XLS. The form's Tag picks the mode: its first character goes
' to Subject ("L" for a lock, otherwise a user) and the rest goes to SubjectID. On first
' activation the form asks the connected lock for pending logs, builds SQL from the select, from
' and where helpers, and binds the result to grdEntryLog. Lock and user modes return different
' column sets, so the printers, savers and formatters switch on Subject and use fixed column
' positions that must stay in step with GetBaseSelectClause. The print and row-by-row save
' routines read from the grid view, not the database, so they follow the rows and order shown on
' screen.
Imports System.IO
Imports System.Text
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.ExList
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.MSHFlexGrid

''' <summary>
''' Per-instance state is filled in by Form_Activate, and the print and save handlers expect
''' Activate and LoadGrid to have run first.
''' </summary>
Friend Class frmEntryLog
#Region " Global Declaration Section "

    ''' <summary>
    ''' Lock serial read from EntryLogHistory.LockSN for the session in SubjectID. It stays empty in
    ''' user mode and when no history row exists. It names saved files and decides whether the
    ''' connected lock is asked for its logs.
    ''' </summary>
    Private MyLSN As String = ""
    ''' <summary>
    ''' Everything after the first character of Tag: a SessionID in lock mode, a Username in user
    ''' mode. It always goes into SQL with apostrophes doubled, so O'Neil becomes O''Neil inside the
    ''' literal.
    ''' </summary>
    Private SubjectID As String = ""
    ''' <summary>
    ''' First character of Tag. Most methods test only for "L", while GetBaseWhereClause tests for
    ''' "U", so any other letter gets the user column layout but a SessionID filter.
    ''' </summary>
    Private Subject As String = ""
    ''' <summary>
    ''' Set in Form_Activate from the lock serial in lock mode, or from DefaultLocktype in user
    ''' mode.
    ''' </summary>
    Private ByLogLockType As Byte

    ''' <summary>
    ''' Re-entry guard for Form_Activate. It is cleared only when activation throws, so the grid
    ''' loads on the first successful activation and later activations return at once.
    ''' </summary>
    Private Busy As Boolean
    ''' <summary>
    ''' Lock-mode log table, EntryLog or EntryLogArchive, chosen by SetLockGlobals. MakeGridSQL
    ''' reads it, so SetLockGlobals must run before the first LoadGrid in lock mode.
    ''' </summary>
    Private sLockLogTableName As String = ""

#End Region

    ''' <summary>
    ''' Runs once before the first instance is built, so the VB6 support library is ready before
    ''' designer code or any Printer6 or VB6FileMethods call.
    ''' </summary>
    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    ''' <summary>
    ''' Builds the designer controls through InitializeComponents, which keeps ObjectIsInitializing
    ''' set for the duration of InitializeComponent.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Me.ObjectIsInitializing = False
    End Sub

    Private Sub cmdClose_Click() Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns each column's FieldName in the view's column order. For the bound grid these are the
    ''' SQL aliases such as "Lock Name", so they serve both as report headers and as keys for
    ''' GetRowCellValue. The array has one slot more than there are columns, and that last slot
    ''' stays Nothing. If enumeration throws, the slots filled so far are returned after logging.
    ''' </summary>
    Private Function GetFieldNameArray(gv As DevExpress.XtraGrid.Views.Grid.GridView) As String()
        Dim sHeaderArray(gv.Columns.Count) As String
        Dim idx As Integer = 0

        ' this is where you can weed out columns you may not want to print
        Try
            For Each c As DevExpress.XtraGrid.Columns.GridColumn In gv.Columns
                sHeaderArray(idx) = c.FieldName
                idx += 1
            Next
        Catch ex As Exception
            LogThisIDE(ex)
        End Try

        Return sHeaderArray
    End Function

    ''' <summary>
    ''' Prints the lock-mode grid to Printer6 as a fixed-width table: a title, a header row of field
    ''' names, a dashed rule and one line per data row. Widths 16, 16, 16, 20, 20, 16, 16 make 120
    ''' characters plus 8 bars, 128 per line, which the dashed rule matches. Changing any width
    ''' means changing the rule too.
    ''' </summary>
    Private Sub PrintLockLog()
        Dim sHeader As String = ""
        Dim sHeader2 As String = ""
        Dim sHeader3 As String = ""
        Dim sHeader4 As String = ""
        Dim sHeader5 As String = ""
        Dim sHeader6 As String = ""
        Dim sHeader7 As String = ""
        Dim sHeader8 As String = ""

        ' check with the user and confirm the printer setup
        If SetPrinter("") = False Then
            ' Backing out of printer setup returns before any Printer6 setting changes, so no job
            ' is started and EndDoc is not called.
            Exit Sub
        End If

        Try

            grdEntryLog.PictureType = PictureTypeSettings.flexPictureColor

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' desired print of avail records
            Printer6.Orientation = 2
            Printer6.FontName = "Courier New"
            Printer6.FontSize = 8
            Printer6.FontItalic = True
            Printer6.FontBold = True

            ' The title states when this session was read from the lock; only the first matching
            ' history row is used.
            Dim sSql As String = "SELECT DateTimeRead FROM EntryLogHistory WHERE SessionID = '" & SubjectID.Replace("'", "''") & "'"

            Dim Source As String = ""
            Using RS As ADORecordset = ExecuteQuery(db, sSql)
                ' With no history row Source stays empty and the title goes straight to
                ' "Printed:".
                If Not RS.EOF Then
                    Source = "Read from lock: " & ShowDate(CDate(RS.Fields("DateTimeRead").Value), True, True) & "   -   "
                Else
                    Source = ""
                End If
            End Using

            Printer6.PrintLine(vbCr & vbCr & "Log Entry Report   -   " & Source & "Printed: " & ShowDate(Now, True, False) & "   -   By: " & OperatorName & vbCr & vbCr)

            Printer6.FontItalic = False

            ' Cells are read from the grid view, not re-queried, so the printout follows the
            ' sorting, filtering and grouping the user applied on screen.
            Dim gv = DirectCast(grdEntryLog.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            Dim sHeaderArray() As String = GetFieldNameArray(gv)

            ' about 62 letters across the page
            sHeader = "|" & PadString(sHeaderArray(0), 16, " ", 1) & "|"
            sHeader2 = PadString(sHeaderArray(1), 16, " ", 1) & "|"
            sHeader3 = PadString(sHeaderArray(2), 16, " ", 1) & "|"
            sHeader4 = PadString(sHeaderArray(3), 20, " ", 1) & "|"
            sHeader5 = PadString(sHeaderArray(4), 20, " ", 1) & "|"
            sHeader6 = PadString(sHeaderArray(5), 16, " ", 1) & "|"
            sHeader7 = PadString(sHeaderArray(6), 16, " ", 1) & "|"
            Printer6.PrintLine(sHeader & sHeader2 & sHeader3 & sHeader4 & sHeader5 & sHeader6 & sHeader7)
            Printer6.PrintLine("|----------------|----------------|----------------|--------------------|--------------------|----------------|----------------|")
            Printer6.FontBold = False

            ' GetVisibleRowHandle maps each visible index to a row handle. Group rows are skipped,
            ' so only data rows print, in on-screen order.
            For i As Integer = 0 To gv.RowCount - 1
                Dim RowHandle As Integer = gv.GetVisibleRowHandle(i)

                If Not gv.IsGroupRow(RowHandle) Then
                    sHeader = "|" & PadString(CStr(gv.GetRowCellValue(RowHandle, sHeaderArray(0))), 16, " ", 1) & "|"
                    sHeader2 = PadString(CStr(gv.GetRowCellValue(RowHandle, sHeaderArray(1))), 16, " ", 1) & "|"
                    sHeader3 = PadString(CStr(gv.GetRowCellValue(RowHandle, sHeaderArray(2))), 16, " ", 1) & "|"
                    sHeader4 = PadString(CStr(gv.GetRowCellValue(RowHandle, sHeaderArray(3))), 20, " ", 1) & "|"
                    sHeader5 = PadString(CStr(gv.GetRowCellValue(RowHandle, sHeaderArray(4))), 20, " ", 1) & "|"
                    ' Column 5 is Date of Entry in the lock layout. The date cell and the time
                    ' cell are both formatted from this one value, so column 6 is only used for
                    ' its header.
                    Dim dt As Date = gv.GetRowCellValue(RowHandle, sHeaderArray(5))
                    sHeader6 = PadString(dt.ToString(DISPLAY_DATEFORMAT), 16, " ", 1) & "|"
                    sHeader7 = PadString(dt.ToString(DISPLAY_TIMEFORMAT), 16, " ", 1) & "|"
                    Printer6.PrintLine(sHeader & sHeader2 & sHeader3 & sHeader4 & sHeader5 & sHeader6 & sHeader7)
                End If
            Next

        Catch ex As Exception
            ModalMsgError(ex)
        Finally
            ' Ends the job whether the loop finished or a row threw, so a started print job is
            ' always closed with the lines already sent.
            Printer6.EndDoc()
        End Try


    End Sub

    ''' <summary>
    ''' User-mode counterpart of PrintLockLog with six columns. Widths 16, 16, 16, 40, 16, 16 make
    ''' 120 characters plus 7 bars, 127 per line, and the title has no read-from-lock part.
    ''' </summary>
    Private Sub PrintUserLog()
        Dim sHeader As String = ""
        Dim sHeader2 As String = ""
        Dim sHeader3 As String = ""
        Dim sHeader4 As String = ""
        Dim sHeader5 As String = ""
        Dim sHeader6 As String = ""

        ' check with the user and confirm the printer setup
        If SetPrinter("") = False Then
            Exit Sub
        End If

        Try

            grdEntryLog.PictureType = PictureTypeSettings.flexPictureColor

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' desired print of avail records
            Printer6.Orientation = 2
            Printer6.FontName = "Courier New"
            Printer6.FontSize = 8
            Printer6.FontItalic = True
            Printer6.FontBold = True

            Printer6.PrintLine(vbCr & vbCr & "User Entry Report   -   Printed: " & ShowDate(Now, True, False) & "   -   By: " & OperatorName & vbCr & vbCr)

            Printer6.FontItalic = False

            ' Corrects Bug No.206
            Dim gv = DirectCast(grdEntryLog.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            Dim sHeaderArray() As String = GetFieldNameArray(gv)

            ' about 62 letters across the page
            sHeader = "|" & PadString(sHeaderArray(0), 16, " ", 1) & "|"
            sHeader2 = PadString(sHeaderArray(1), 16, " ", 1) & "|"
            sHeader3 = PadString(sHeaderArray(2), 16, " ", 1) & "|"
            sHeader4 = PadString(sHeaderArray(3), 40, " ", 1) & "|"
            sHeader5 = PadString(sHeaderArray(4), 16, " ", 1) & "|"
            sHeader6 = PadString(sHeaderArray(5), 16, " ", 1) & "|"
            Printer6.PrintLine(sHeader & sHeader2 & sHeader3 & sHeader4 & sHeader5 & sHeader6)
            Printer6.PrintLine("|----------------|----------------|----------------|----------------------------------------|----------------|----------------|")
            Printer6.FontBold = False

            For i As Integer = 0 To gv.RowCount - 1
                Dim RowHandle As Integer = gv.GetVisibleRowHandle(i)

                If Not gv.IsGroupRow(RowHandle) Then
                    sHeader = "|" & PadString(CStr(gv.GetRowCellValue(RowHandle, sHeaderArray(0))), 16, " ", 1) & "|"
                    sHeader2 = PadString(CStr(gv.GetRowCellValue(RowHandle, sHeaderArray(1))), 16, " ", 1) & "|"
                    sHeader3 = PadString(CStr(gv.GetRowCellValue(RowHandle, sHeaderArray(2))), 16, " ", 1) & "|"
                    sHeader4 = PadString(CStr(gv.GetRowCellValue(RowHandle, sHeaderArray(3))), 40, " ", 1) & "|"
                    ' In the user layout Date of Entry sits at index 4, one place left of the lock
                    ' layout, because there is no Event Notes column.
                    Dim dt As Date = gv.GetRowCellValue(RowHandle, sHeaderArray(4))
                    sHeader5 = PadString(dt.ToString(DISPLAY_DATEFORMAT), 16, " ", 1) & "|"
                    sHeader6 = PadString(dt.ToString(DISPLAY_TIMEFORMAT), 16, " ", 1) & "|"
                    Printer6.PrintLine(sHeader & sHeader2 & sHeader3 & sHeader4 & sHeader5 & sHeader6)
                End If
            Next
        Catch ex As Exception
            ModalMsgError(ex)
        Finally
            Printer6.EndDoc()
        End Try
    End Sub

    ''' <summary>
    ''' Any Subject other than "L" prints the user layout.
    ''' </summary>
    Private Sub cmdPrint_Click() Handles cmdPrint.Click
        If Subject = "L" Then
            PrintLockLog()
        Else
            PrintUserLog()
        End If
    End Sub

    ''' <summary>
    ''' Show(1) opens the save-type chooser modally, so chosenDocType is read only after it closes.
    ''' A value matching none of the three branches saves nothing.
    ''' </summary>
    Private Sub cmdSave_Click() Handles cmdSave.Click
        frmLogSaveType.Show(1)

        If chosenDocType = Doctype.Csv Then
            SaveExcel()
        ElseIf chosenDocType = Doctype.Text Then
            SaveText()
        ElseIf chosenDocType = Doctype.Xls Then
            SaveExcelXls()
        End If
    End Sub

    ''' <summary>
    ''' Writes the grid view as comma-separated lines through VB6 file number 1. The suggested name
    ''' is GetLockName's result for MyLSN in lock mode, or SubjectID in user mode, followed by "_",
    ''' six yyMMdd digits and ".csv".
    ''' </summary>
    Private Sub SaveExcel()
        Dim sHeader As String = ""
        Dim sHeader2 As String = ""
        Dim sHeader3 As String = ""
        Dim sHeader4 As String = ""
        Dim sHeader5 As String = ""
        Dim sHeader6 As String = ""
        Dim sHeader7 As String = ""
        Dim sSaveFilename As String = ""

        Try
            With CommonDialog1
                .Flags = 2
                .Filter = "Comma-separated value (*.csv)|*.csv"
                .InitDir = GetDataPath()
                If Subject = "L" Then
                    .FileName = GetLockName(MyLSN, True) & "_" & DateTime.Now.ToString("yyMMdd") & ".csv"
                Else
                    .FileName = SubjectID & "_" & DateTime.Now.ToString("yyMMdd") & ".csv"
                End If

                ' The Catch treats an exception mentioning "Cancel was selected" as a cancel and
                ' stays silent; any other exception is reported.
                .ShowSave()
                sSaveFilename = CommonDialog1.FileName
            End With

            ' All three row-by-row savers use file number 1 and close it in Finally. That close
            ' also runs when the dialog was cancelled before the file was opened.
            VB6FileMethods.FileOpen6(1, sSaveFilename, OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1)

            Dim gv = DirectCast(grdEntryLog.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            Dim sHeaderArray() As String = GetFieldNameArray(gv)

            ' about 62 letters across the page
            sHeader = sHeaderArray(0)
            sHeader2 = "," & sHeaderArray(1)
            sHeader3 = "," & sHeaderArray(2)
            sHeader4 = "," & sHeaderArray(3)
            sHeader5 = "," & sHeaderArray(4)
            sHeader6 = "," & sHeaderArray(5)
            ' The header has seven fields in lock mode and six in user mode, where sHeader7 stays
            ' empty.
            If Subject = "L" Then
                sHeader7 = "," & sHeaderArray(6)
            End If
            VB6FileMethods.FilePrintLine6(1, sHeader & sHeader2 & sHeader3 & sHeader4 & sHeader5 & sHeader6 & sHeader7)

            For i As Integer = 0 To gv.RowCount - 1
                Dim RowHandle As Integer = gv.GetVisibleRowHandle(i)

                If Not gv.IsGroupRow(RowHandle) Then
                    ' The leading "" & turns the first cell object into text. Later fields are
                    ' joined with bare commas, one per header field.
                    sHeader = "" & gv.GetRowCellValue(RowHandle, sHeaderArray(0))
                    sHeader2 = "," & gv.GetRowCellValue(RowHandle, sHeaderArray(1))
                    sHeader3 = "," & gv.GetRowCellValue(RowHandle, sHeaderArray(2))
                    sHeader4 = "," & gv.GetRowCellValue(RowHandle, sHeaderArray(3))
                    ' Picks Date of Entry for the layout in use, index 5 for a lock or 4 for a
                    ' user. The date and time fields are both formatted from it.
                    Dim dt As Date = gv.GetRowCellValue(RowHandle, sHeaderArray(If(Subject = "L", 5, 4)))
                    If Subject = "L" Then
                        ' Lock mode keeps Event Notes at index 4 as the fifth field, ahead of date
                        ' and time.
                        sHeader5 = "," & gv.GetRowCellValue(RowHandle, sHeaderArray(4))
                        sHeader6 = "," & dt.ToString(DISPLAY_DATEFORMAT)
                        sHeader7 = "," & dt.ToString(DISPLAY_TIMEFORMAT)
                    Else
                        sHeader5 = "," & dt.ToString(DISPLAY_DATEFORMAT)
                        sHeader6 = "," & dt.ToString(DISPLAY_TIMEFORMAT)
                        ' Cleared so a user row has six fields, like its header.
                        sHeader7 = ""
                    End If
                    VB6FileMethods.FilePrintLine6(1, sHeader & sHeader2 & sHeader3 & sHeader4 & sHeader5 & sHeader6 & sHeader7)
                End If
            Next

            ' Reached only when every row was written without an exception.
            ModalMsgInfo("File " & sSaveFilename & " saved.")

        Catch ex As Exception
            If Not ex.Message.Contains("Cancel was selected") Then
                ModalMsgError(ex)
            End If
        Finally
            VB6FileMethods.FileClose6(1)
        End Try

    End Sub

    ''' <summary>
    ''' Fixed-width text version of the user report. Widths 14, 14, 14, 70, 13, 13 make 138
    ''' characters plus 7 bars, 145 per line, which the dashed rule below matches. It sits under a
    ''' title with the creation time and operator.
    ''' </summary>
    Private Sub SaveTextUser()

        Dim sHeader As String = ""
        Dim sHeader2 As String = ""
        Dim sHeader3 As String = ""
        Dim sHeader4 As String = ""
        Dim sHeader5 As String = ""
        Dim sHeader6 As String = ""
        Dim sSaveFileName As String = ""

        Try

            With CommonDialog1
                .Flags = 2
                .Filter = "Text (*.txt)|*.txt"
                .InitDir = GetDataPath()
                .FileName = SubjectID & "_" & DateTime.Now.ToString("yyMMdd") & ".txt"
                .ShowSave()
                sSaveFileName = CommonDialog1.FileName
            End With

            VB6FileMethods.FileOpen6(1, sSaveFileName, OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1)

            VB6FileMethods.FilePrintLine6(1, "User Entry Report   -   Created: " & ShowDate(Now, True, False) & "   -   By: " & OperatorName & vbCrLf & vbCrLf)

            Dim gv = DirectCast(grdEntryLog.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            Dim sHeaderArray() As String = GetFieldNameArray(gv)

            ' about 62 letters across the page
            sHeader = "|" & PadString(sHeaderArray(0), 14, " ", 1) & "|"
            sHeader2 = PadString(sHeaderArray(1), 14, " ", 1) & "|"
            sHeader3 = PadString(sHeaderArray(2), 14, " ", 1) & "|"
            sHeader4 = PadString(sHeaderArray(3), 70, " ", 1) & "|"
            sHeader5 = PadString(sHeaderArray(4), 13, " ", 1) & "|"
            sHeader6 = PadString(sHeaderArray(5), 13, " ", 1) & "|"
            VB6FileMethods.FilePrintLine6(1, sHeader & sHeader2 & sHeader3 & sHeader4 & sHeader5 & sHeader6)
            VB6FileMethods.FilePrintLine6(1, "|--------------|--------------|--------------|----------------------------------------------------------------------|-------------|-------------|")

            For i As Integer = 0 To gv.RowCount - 1
                Dim RowHandle As Integer = gv.GetVisibleRowHandle(i)

                If Not gv.IsGroupRow(RowHandle) Then
                    sHeader = "|" & PadString(CStr(gv.GetRowCellValue(RowHandle, sHeaderArray(0))), 14, " ", 1) & "|"
                    sHeader2 = PadString(CStr(gv.GetRowCellValue(RowHandle, sHeaderArray(1))), 14, " ", 1) & "|"
                    sHeader3 = PadString(CStr(gv.GetRowCellValue(RowHandle, sHeaderArray(2))), 14, " ", 1) & "|"
                    sHeader4 = PadString(CStr(gv.GetRowCellValue(RowHandle, sHeaderArray(3))), 70, " ", 1) & "|"
                    ' The date and time cells both come from Date of Entry at index 4.
                    Dim dt As Date = gv.GetRowCellValue(RowHandle, sHeaderArray(4))
                    sHeader5 = PadString(dt.ToString(DISPLAY_DATEFORMAT), 13, " ", 1) & "|"
                    sHeader6 = PadString(dt.ToString(DISPLAY_TIMEFORMAT), 13, " ", 1) & "|"
                    VB6FileMethods.FilePrintLine6(1, sHeader & sHeader2 & sHeader3 & sHeader4 & sHeader5 & sHeader6)
                End If
            Next

            ModalMsgInfo("File " & sSaveFileName & " saved.")

        Catch ex As Exception
            If Not ex.Message.Contains("Cancel was selected") Then
                ModalMsgError(ex)
            End If
        Finally
            VB6FileMethods.FileClose6(1)
        End Try
    End Sub

    ''' <summary>
    ''' Lock-mode text report. Widths 14, 14, 14, 40, 30, 13, 13 make 138 characters plus 8 bars,
    ''' 146 per line. The 30-wide fifth column holds Event Notes.
    ''' </summary>
    Private Sub SaveTextLock()

        Dim sHeader As String = ""
        Dim sHeader2 As String = ""
        Dim sHeader3 As String = ""
        Dim sHeader4 As String = ""
        Dim sHeader5 As String = ""
        Dim sHeader6 As String = ""
        Dim sHeader7 As String = ""
        Dim sSaveFileName As String = ""

        Try

            With CommonDialog1
                .Flags = 2
                .Filter = "Text (*.txt)|*.txt"
                .InitDir = GetDataPath()
                ' The default file name uses the lock name for MyLSN, not the SessionID.
                .FileName = GetLockName(MyLSN, True) & "_" & DateTime.Now.ToString("yyMMdd") & ".txt"
                .ShowSave()
                sSaveFileName = CommonDialog1.FileName
            End With

            VB6FileMethods.FileOpen6(1, sSaveFileName, OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1)

            VB6FileMethods.FilePrintLine6(1, "Log Entry Report   -   Created: " & ShowDate(Now, True, False) & "   -   By: " & OperatorName & vbCrLf & vbCrLf)

            Dim gv = DirectCast(grdEntryLog.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            Dim sHeaderArray() As String = GetFieldNameArray(gv)

            ' about 62 letters across the page
            sHeader = "|" & PadString(sHeaderArray(0), 14, " ", 1) & "|"
            sHeader2 = PadString(sHeaderArray(1), 14, " ", 1) & "|"
            sHeader3 = PadString(sHeaderArray(2), 14, " ", 1) & "|"
            sHeader4 = PadString(sHeaderArray(3), 40, " ", 1) & "|"
            sHeader5 = PadString(sHeaderArray(4), 30, " ", 1) & "|"
            sHeader6 = PadString(sHeaderArray(5), 13, " ", 1) & "|"
            sHeader7 = PadString(sHeaderArray(6), 13, " ", 1) & "|"
            VB6FileMethods.FilePrintLine6(1, sHeader & sHeader2 & sHeader3 & sHeader4 & sHeader5 & sHeader6 & sHeader7)
            VB6FileMethods.FilePrintLine6(1, "|--------------|--------------|--------------|----------------------------------------|------------------------------|-------------|-------------|")

            For i As Integer = 0 To gv.RowCount - 1
                Dim RowHandle As Integer = gv.GetVisibleRowHandle(i)

                If Not gv.IsGroupRow(RowHandle) Then
                    sHeader = "|" & PadString(CStr(gv.GetRowCellValue(RowHandle, sHeaderArray(0))), 14, " ", 1) & "|"
                    sHeader2 = PadString(CStr(gv.GetRowCellValue(RowHandle, sHeaderArray(1))), 14, " ", 1) & "|"
                    sHeader3 = PadString(CStr(gv.GetRowCellValue(RowHandle, sHeaderArray(2))), 14, " ", 1) & "|"
                    sHeader4 = PadString(CStr(gv.GetRowCellValue(RowHandle, sHeaderArray(3))), 40, " ", 1) & "|"
                    sHeader5 = PadString(CStr(gv.GetRowCellValue(RowHandle, sHeaderArray(4))), 30, " ", 1) & "|"
                    ' Index 5 is Date of Entry. The time cell is formatted from it too, so index 6
                    ' supplies only the header.
                    Dim dt As Date = gv.GetRowCellValue(RowHandle, sHeaderArray(5))
                    sHeader6 = PadString(dt.ToString(DISPLAY_DATEFORMAT), 13, " ", 1) & "|"
                    sHeader7 = PadString(dt.ToString(DISPLAY_TIMEFORMAT), 13, " ", 1) & "|"
                    VB6FileMethods.FilePrintLine6(1, sHeader & sHeader2 & sHeader3 & sHeader4 & sHeader5 & sHeader6 & sHeader7)
                End If
            Next

            ModalMsgInfo("File " & sSaveFileName & " saved.")

        Catch ex As Exception
            If Not ex.Message.Contains("Cancel was selected") Then
                ModalMsgError(ex)
            End If
        Finally
            VB6FileMethods.FileClose6(1)
        End Try
    End Sub

    ''' <summary>
    ''' Routes to the lock or user text layout by Subject.
    ''' </summary>
    Private Sub SaveText()
        If Subject = "L" Then
            SaveTextLock()
        Else
            SaveTextUser()
        End If
    End Sub

    ''' <summary>
    ''' Lets the grid export itself to XLS instead of walking rows, so no column indices are fixed
    ''' here. No file number is opened, so there is no Finally.
    ''' </summary>
    Private Sub SaveExcelXls()

        Dim sSaveFilename As String

        Try
            With CommonDialog1
                .Flags = 2

                .Filter = "XLS (*.xls)|*.xls"
                .InitDir = GetDataPath()
                If Subject = "L" Then
                    .FileName = GetLockName(MyLSN, True) & "_" & DateTime.Now.ToString("yyMMdd") & ".xls"
                Else
                    .FileName = SubjectID & "_" & DateTime.Now.ToString("yyMMdd") & ".xls"
                End If

                .ShowSave()
                sSaveFilename = CommonDialog1.FileName
            End With

            ' Cancel and any export failure both land in the Catch; only a failure is reported.
            grdEntryLog.ExportToXls(sSaveFilename)
            ModalMsgInfo("File " & sSaveFilename & " saved.")

        Catch ex As Exception
            If Not ex.Message.Contains("Cancel was selected") Then
                ModalMsgError(ex)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Joins the three clause builders; each returns text ending in a space, so plain concatenation
    ''' stays valid. For lock session ABC with archived history the result reads SELECT … FROM
    ''' EntryLogArchive AS EL, EntryLogHistory AS ELH WHERE ELH.SessionID = EL.SessionID AND
    ''' StatusCode &lt;&gt; '1C' AND ELH.SessionID = 'ABC' ORDER BY EL.RecordID DESC, newest first.
    ''' </summary>
    Private Function MakeGridSQL() As String
        Dim sSQL As String = ""

        Dim sSelectClause As String = GetBaseSelectClause()
        Dim sWhereClause = GetBaseWhereClause()

        ' Lock mode uses the table SetLockGlobals chose. User mode reads only EntryLogArchive when
        ' the checkbox is checked and only EntryLog otherwise.
        If Subject = "L" Then
            sSQL = sSelectClause & GetBaseFromClause(sLockLogTableName) & sWhereClause & "ORDER BY EL.RecordID DESC"
        ElseIf chkInclArchivedUser.Checked Then
            sSQL = sSelectClause & GetBaseFromClause("EntryLogArchive") & sWhereClause & "ORDER BY EL.RecordID DESC"
        Else
            sSQL = sSelectClause & GetBaseFromClause("EntryLog") & sWhereClause & "ORDER BY EL.RecordID DESC"
        End If

        Return sSQL
    End Function

    ''' <summary>
    ''' Lists the log table beside EntryLogHistory with no join condition. The condition is in
    ''' GetBaseWhereClause, so the two must be used together.
    ''' </summary>
    Private Function GetBaseFromClause(table As String) As String
        Return "FROM " & table & " AS EL, EntryLogHistory AS ELH "
    End Function

    Private Function GetBaseWhereClause() As String
        Dim sWhereClause As String
        ' Rows with StatusCode 1C are always left out. The history join supplies LockName in both
        ' layouts.
        sWhereClause = "WHERE ELH.SessionID = EL.SessionID AND StatusCode <> '1C' "
        ' A user is matched on Username across every session; any other Subject is matched on one
        ' SessionID.
        If Subject = "U" Then
            sWhereClause = sWhereClause & "AND Username = '" & SubjectID.Replace("'", "''") & "' "
        Else
            sWhereClause = sWhereClause & "AND ELH.SessionID = '" & SubjectID.Replace("'", "''") & "' "
        End If

        Return sWhereClause
    End Function

    ''' <summary>
    ''' This column order fixes every hard-wired index in the form. Lock mode gives Lock Name, User
    ''' Name, Type of Access, Status, Event Notes, Date of Entry, Time of Entry, RecordID and
    ''' StatusCode (0–8). User mode drops Event Notes and swaps the first two (0–7).
    ''' </summary>
    Private Function GetBaseSelectClause() As String
        ' scale field does not exist currently in the log , so don't even bother
        Dim sSelectClause As String = ""

        If Subject = "L" Then
            ' Both branches build the same Event Notes column, with IIF for Access and CASE
            ' otherwise. Each maps the XYESX marker to 'TBD', keeps non-empty ExtraData and turns
            ' anything else into ''.
            If IsAccessDb Then
                sSelectClause = "SELECT ELH.LockName AS [Lock Name], Username AS [User Name], TypeofAccess AS [Type of Access], Status, " &
                        "IIF(ExtraData='XYESX','TBD',IIF(LEN(ExtraData)>0, ExtraData,'')) AS [Event Notes], " &
                        "DateOfEntry AS [Date of Entry], TimeOfEntry AS [Time of Entry], EL.RecordID, StatusCode "
            Else
                sSelectClause = "SELECT ELH.LockName AS [Lock Name], Username AS [User Name], TypeofAccess AS [Type of Access], Status, " &
                        "CASE WHEN ExtraData='XYESX' THEN 'TBD' WHEN LEN(ExtraData)>0 THEN ExtraData ELSE '' END AS [Event Notes], " &
                        "DateOfEntry AS [Date of Entry], TimeOfEntry AS [Time of Entry], EL.RecordID, StatusCode "
            End If
        Else
            sSelectClause = "SELECT Username AS [User Name], ELH.LockName AS [Lock Name], TypeofAccess AS [Type of Access], Status, " &
                    "DateOfEntry AS [Date of Entry], TimeOfEntry AS [Time of Entry], EL.RecordID, StatusCode "
        End If

        Return sSelectClause
    End Function

    ''' <summary>
    ''' Hides RecordID and StatusCode with zero width, which keeps StatusCode in the data for
    ''' gv1RowClick. It then best-fits the visible columns and gives Status, column 3 in both
    ''' layouts, a fixed width of 4500.
    ''' </summary>
    Private Sub FormatGridColumns()
        Dim dateCol, timeCol As Integer
        If Subject = "L" Then
            grdEntryLog.ColWidth(7) = 0
            grdEntryLog.ColWidth(8) = 0
            dateCol = 5
            timeCol = 6
        Else
            grdEntryLog.ColWidth(6) = 0
            grdEntryLog.ColWidth(7) = 0
            dateCol = 4
            timeCol = 5
        End If

        grdEntryLog.BestFitCol(timeCol)

        grdEntryLog.BestFitCol(0)
        grdEntryLog.BestFitCol(1)
        grdEntryLog.BestFitCol(2)
        grdEntryLog.ColWidth(3) = 4500

        grdEntryLog.BestFitCol(dateCol)

        grdEntryLog.BestFitCol(timeCol)
    End Sub

#Region "Bug No. KC-0360"

    ''' <summary>
    ''' Reads the session's lock serial and archive flag from EntryLogHistory into MyLSN and
    ''' sLockLogTableName. With no row it falls back to an empty serial and the live EntryLog table.
    ''' On a database error it only logs and leaves both fields as they were, and Cleanup closes the
    ''' recordset on every path.
    ''' </summary>
    Private Sub SetLockGlobals()
        On Error GoTo DBErr

        Dim rs As New ADORecordset
        rs.Open("SELECT LockSN, Archived FROM EntryLogHistory WHERE SessionID='" & SubjectID.Replace("'", "''") & "'", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
        If rs.EOF Then
            MyLSN = ""
            sLockLogTableName = "EntryLog"
        Else
            MyLSN = CStr(rs.Fields("LockSN").Value)
            ' A true Archived flag sends MakeGridSQL to EntryLogArchive.
            If CBool(rs.Fields("Archived").Value) = True Then
                sLockLogTableName = "EntryLogArchive"
            Else
                sLockLogTableName = "EntryLog"
            End If
        End If

        GoTo Cleanup

DBErr:
        LogThisIDE("In SetLockGlobals: " & Err.Number & " " & Err.Description, "", True, "ERROR")
        GoTo Cleanup

Cleanup:
        ' Errors from Close are ignored, so cleanup finishes even when Open never succeeded.
        On Error Resume Next
        rs.Close()
        rs = Nothing

    End Sub

#End Region

    ''' <summary>
    ''' Asks the lock with serial LSN for its logs, then polls lsLog about once a second, at most
    ''' ten times, until no row for that serial has Ready = 0. It then processes the ready logs
    ''' locally, whether or not the count reached zero. The wait can block the calling thread for
    ''' roughly 10 seconds (10 × 1001 ms).
    ''' </summary>
    Private Sub ProcessConnectedLockLogs(LSN As String)
        ' dots are processed in mdiForm's TCPSCKT() sub
        If StrHelper.IsNothingOrEmpty(LSN) Then Exit Sub

        'thinking lock unicity is messing with this...
        'sending request to connected lock, even if the lock has been found elsewhere
        modLockServ.UpdateLockSn(LSN, LockRequestToSend.SendLogs, False)

        Dim loops As Integer

        For loops = 0 To 9
            ' Apostrophes in the serial are doubled to keep it inside the literal.
            Dim count As Integer = Utility.GetSqlScalar(String.Concat("SELECT COUNT(*) FROM lsLog WHERE LockSN='", LSN.Replace("'", "''"), "' AND Ready = 0"))
            ' Zero pending rows ends the wait early.
            If count = 0 Then
                Exit For
            End If
            System.Threading.Thread.Sleep(1001)
        Next

        'process the logs that are ready
        modLockServ.ProcessLogsLocally()

    End Sub

    ''' <summary>
    ''' One-time setup: splits Tag, picks up pending lock logs, then binds and formats the grid.
    ''' SetLockGlobals must set MyLSN and sLockLogTableName before the serial comparison,
    ''' InsertLogReviewed and LoadGrid use them, and FormatGridColumns needs the columns LoadGrid
    ''' creates.
    ''' </summary>
    Private Sub Form_Activate() Handles Me.Activate
        Try
            If Busy = True Then Exit Sub
            Busy = True
            Application.UseWaitCursor = True
            ' DoEvents lets the wait cursor appear before the blocking work below.
            VB6Methods.DoEvents6()

            ' The minimum size is given in twips and converted to pixels; at 15 twips per pixel,
            ' 13575 × 7035 becomes 905 × 469.
            Me.MinimumSize = New Drawing.Size(13575 / Screen6.TwipsPerPixelX, 7035 / Screen6.TwipsPerPixelY)

            ' A Tag of "UABC" gives Subject "U" and SubjectID "ABC"; "L" followed by a SessionID
            ' gives lock mode.
            Subject = Strings.Left(CStr(Tag), 1)
            SubjectID = Mid(CStr(Tag), 2)
            ' Fetched before the mode split because both branches use it.
            Dim ConnectedSN As String = ModTCP.GetConnectedSnFirst()

            If Subject = "L" Then
                SetLockGlobals()

                ' but only if it's the one connected in the first place
                ' (as long as it has gone through the hardware ID process...)
                If MyLSN = ConnectedSN Then
                    ' If no history row was found, an empty MyLSN can equal an empty ConnectedSN,
                    ' but ProcessConnectedLockLogs returns at once for an empty serial.
                    ProcessConnectedLockLogs(MyLSN)
                End If
                ' Derived from the serial, so it depends on SetLockGlobals having run.
                ByLogLockType = Utility.GetByteLockTypeFromSN(MyLSN)
                ' Records an AUDIT review entry for this session and its log table when the lock
                ' view loads.
                InsertLogReviewed("AUDIT", MyLSN, SubjectID, sLockLogTableName)
            Else
                ' User mode requests logs from the connected lock without matching it to the user;
                ' an empty serial skips the request.
                ProcessConnectedLockLogs(ConnectedSN)
                ByLogLockType = DefaultLocktype
                ' Only user mode offers the archive checkbox. Lock mode takes its table from the
                ' history row instead.
                chkInclArchivedUser.Visible = True
            End If

            grdEntryLog.ShowGroupPanel = True
            grdEntryLog.ColumnAutoWidth = True
            grdEntryLog.AllowFilter = True

            LoadGrid()
            FormatGridColumns()

            Dim gv As DevExpress.XtraGrid.Views.Grid.GridView = grdEntryLog.NetObject.MainView
            gv.OptionsSelection.EnableAppearanceFocusedRow = False

        Catch ex As Exception
            ' Errors are logged, not shown, and Busy is reset so the next activation retries the
            ' whole setup.
            LogThisIDE(ex)
            Busy = False
        Finally
            Application.UseWaitCursor = False
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the three buttons a fixed 950 above the form's bottom edge; errors from setting Top
    ''' are ignored.
    ''' </summary>
    Private Sub Form_Resize() Handles MyBase.Resize
        On Error Resume Next
        cmdClose.Top = Me.Height - 950
        cmdPrint.Top = Me.Height - 950
        cmdSave.Top = Me.Height - 950
    End Sub

    ''' <summary>
    ''' Passes the closed form to Unload6 for VB6-style unload handling.
    ''' </summary>
    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        VB6Methods.Unload6(Me)
    End Sub

    ''' <summary>
    ''' Rebinds the grid to a fresh query while keeping the user's view layout. The layout is saved
    ''' to a memory stream, the new data is bound and formatted, then the layout is restored.
    ''' BeginUpdate and EndUpdate bracket the work, and EndUpdate sits in Finally so a failed query
    ''' doesn't leave the grid in update mode.
    ''' </summary>
    Private Sub LoadGrid()

        Try

            ' FormatGridData replaces this caption with the record count, so after a failure
            ' before that point it stays as is.
            Caption = "LOADING... please wait"

            Dim ms As New MemoryStream
            grdEntryLog.MainView.SaveLayoutToStream(ms)
            ' Rewound so RestoreLayoutFromStream reads from the start.
            ms.Seek(0, SeekOrigin.Begin)

            grdEntryLog.BeginUpdate()

            Using RS = GetWaitForRS(MakeGridSQL(), 60)
                ' The grid is bound to RS.Copy() rather than RS, which the Using block disposes
                ' right after.
                grdEntryLog.DataSource = RS.Copy()
            End Using

            FormatGridData()

            grdEntryLog.MainView.RestoreLayoutFromStream(ms)
            ms.Seek(0, SeekOrigin.Begin)

        Catch ex As Exception
            ModalMsgError(ex)
        Finally
            grdEntryLog.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Sets the caption with the record count and attaches date and time mask editors to Date of
    ''' Entry and Time of Entry (5/6 for a lock, 4/5 for a user). It also rewrites reviewed Status
    ''' entries through DecryptLogReviewed.
    ''' </summary>
    Private Sub FormatGridData()
        Dim NumberOfRecords, RecordCounter As Integer
        Dim dateCol, timeCol As Integer

        ' Rows includes row 0, which the loop below skips, so with Rows = 11 the caption shows 10
        ' and rows 1 to 10 are checked.
        NumberOfRecords = grdEntryLog.Rows - 1
        If Subject = "L" Then
            dateCol = 5
            timeCol = 6
            Caption = "Lock Audit Trail - Total Records Displayed: " & NumberOfRecords
        Else
            dateCol = 4
            timeCol = 5
            Caption = "User Audit Trail - Total Records Displayed: " & NumberOfRecords
        End If

        'Format fields as date or time fields
        Dim dateRepo As New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
        dateRepo.Mask.EditMask = DISPLAY_DATEFORMAT
        dateRepo.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.DateTime
        dateRepo.Mask.UseMaskAsDisplayFormat = True
        Dim gridview = CType(grdEntryLog.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
        gridview.Columns(dateCol).ColumnEdit = dateRepo

        Dim timeRepo As New DevExpress.XtraEditors.Repository.RepositoryItemTimeEdit
        timeRepo.Mask.EditMask = DISPLAY_TIMEFORMAT
        timeRepo.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.DateTime
        timeRepo.Mask.UseMaskAsDisplayFormat = True
        ' Filtering is switched off for the time column only.
        Dim col As DevExpress.XtraGrid.Columns.GridColumn = gridview.Columns(timeCol)
        col.ColumnEdit = timeRepo
        col.OptionsFilter.AllowFilter = False
        ' not capable of grouping correctly
        col.OptionsColumn.AllowGroup = DevExpress.Utils.DefaultBoolean.[False]

        'Decrypt Reviewed messages
        For RecordCounter = 1 To NumberOfRecords
            ' Column 3 is Status in both layouts. A value counts as reviewed when characters 6 to
            ' 9 read "revd"; for example "ABCDErevd…" matches, because Mid counts from 1.
            If Mid(grdEntryLog.TextMatrix(RecordCounter, 3), 6, 4) = "revd" Then
                grdEntryLog.TextMatrix(RecordCounter, 3) = DecryptLogReviewed(grdEntryLog.TextMatrix(RecordCounter, 3))
            End If
        Next
    End Sub


    ' added 4/18/16
    Private Sub ShowDrugPopup(tagId As String)

        ' Looks up the tag in Drugs and shows, in one message box, its container, add date and
        ' user, the optional incident number and the last reported state. An unknown tag gives an
        ' error message and nothing else.
        Using rs = ExecuteQuery(db, "SELECT * FROM Drugs WHERE TagNumber = '" & tagId.Replace("'", "''") & "'")
            If rs.EOF Then
                ModalMsgError($"Narc tag: {tagId} not in database!")
                Return
            End If

            Dim sb As New StringBuilder

            If Not IsDBNull(rs.Fields("ContainerID").Value) Then
                ' The container line is added only when ContainerID is not null, so otherwise the
                ' message starts with the add-date line.
                Dim BoxName As String = Utility.GetSqlString("SELECT ContainerName FROM Containers WHERE ID = " & rs.Fields("ContainerID").Value)
                sb.Append($"{ "Container"}: {BoxName}")
            End If

            ' The :f format prints the add date as a full date with short time.
            sb.Append(vbCrLf & $"{ "Narc Added"} - {rs.Fields("AddDate").Value:f}")

            sb.Append(vbCrLf & $"{ "Added By"} - {rs.Fields("AddBy").Value}")

            ' The incident line appears only when the IncidentOn setting is on.
            Dim inciOn As Boolean = CStr(SettingsHelper.DbGet("IncidentOn", False))
            If inciOn = True Then
                sb.Append(vbCrLf & $"{ "Incident Number"} - {rs.Fields("IncidentNumber").Value}")
            End If

            sb.Append($"{vbCrLf & "Last Report"}...{vbCrLf} {rs.Fields("CurrentState").Value}")

            ' to show just tag then open parenthesis automatically is appended
            ' in function because the 2nd par is an Object.
            ModalMsgInfo($"{sb.ToString()}{tagId}")

        End Using
    End Sub

    ' added 4/18/16
    Private Sub gv1RowClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowClickEventArgs) Handles GridView1.RowClick
        ' Only rows whose hidden StatusCode is "1B*" react to a click, and their Event Notes cell
        ' is taken as the tag number. Event Notes exists only in the lock layout, and any
        ' exception here is logged rather than shown.
        Try
            Dim view As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(Me.grdEntryLog.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            ' Group rows carry no cell values, so clicks on them are ignored.
            If Not view.IsGroupRow(e.RowHandle) Then
                Dim cellTag As String = view.GetRowCellValue(e.RowHandle, "StatusCode").ToString()
                If cellTag = "1B*" Then
                    Dim narcId As String = view.GetRowCellValue(e.RowHandle, "Event Notes").ToString()
                    ShowDrugPopup(narcId)
                End If
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the grid so MakeGridSQL picks up the new checkbox state, and LoadGrid keeps the
    ''' user's layout.
    ''' </summary>
    Private Sub chkInclArchivedUser_CheckedChanged(sender As Object, e As EventArgs) Handles chkInclArchivedUser.CheckedChanged
        LoadGrid()
    End Sub
End Class
