' Collects a DSN name and an Access database path, then registers an ODBC entry for them. Label2's
' caption picks the mode: "Existing Database Path:" requires a file that already exists, and any
' other caption requires a new file, which is created from a template. Browse fills txtFilename
' through a file dialog, and OK checks the inputs again before acting. The result is left in the
' shared sAddedNewDSN, which Load and Cancel clear and OK sets.
Option Strict Off
Option Explicit On

Imports DorteTia.VB6Library
Friend Class frmAddNewDSN
	Inherits DorteTia.VB6Library.VB6Form

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Me.ObjectIsInitializing = False
    End Sub
	
    Private Sub cmdBrowse_Click() Handles cmdBrowse.Click
        On Error GoTo ErrHandler
        Dim myFSO As New DorteTia.VB6Library.VB6FileSystemObject
        ' Re-shows the dialog until a file passes the mode's existence check. Leaving only happens
        ' through Exit Do or an error.
        Do
            If Label2.Caption = "Existing Database Path:" Then
                CommonDialog1.DialogTitle = "Select the Database File:"

                CommonDialog1.InitDir = GetDataPath()
                CommonDialog1.ShowOpen()
                ' A name still containing the "*.mdb" pattern means no real file was chosen, so
                ' the loop simply shows the dialog again.
                If InStr(1, CommonDialog1.FileName, "*.mdb") Then
                    'do nothing
                ElseIf myFSO.FileExists(CommonDialog1.FileName) Then
                    txtFilename.Text = CommonDialog1.FileName
                    txtFilename.SetFocus()

                    Exit Do
                Else
                    MsgBox6("File does not exist, please enter a new database filename.", MsgBoxStyle.Exclamation)
                    ' Resetting to the pattern keeps the next pass from starting on the rejected
                    ' name.
                    CommonDialog1.FileName = "*.mdb"
                End If
            Else
                CommonDialog1.DialogTitle = "Create New Database File As:"
                CommonDialog1.Filter = "Microsoft Access Database (*.mdb)|*.mdb"

                CommonDialog1.InitDir = GetDataPath()
                CommonDialog1.FileName = "*.mdb"
                CommonDialog1.ShowSave()
                If InStr(1, CommonDialog1.FileName, "*.mdb") Then
                    'do nothing
                ElseIf Not myFSO.FileExists(CommonDialog1.FileName) Then
                    txtFilename.Text = CommonDialog1.FileName
                    txtFilename.SetFocus()

                    Exit Do
                Else
                    MsgBox6("File already exists, please enter a new database filename.", MsgBoxStyle.Exclamation)
                    CommonDialog1.FileName = "*.mdb"
                End If
            End If
        Loop
        Exit Sub
        ErrHandler:
        ' Errors numbered 32755 end the browse silently. Other errors are shown and logged.
        If Err.Number <> 32755 Then
            MsgBox6(Err.Description, MsgBoxStyle.Exclamation, Err.Number)
            LogThisIDE("In AddNewDSN cmdBrowse: " & Err.Number & " " & Err.Description, "", True, "ERROR")
        End If
    End Sub

    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        sAddedNewDSN = ""

        Unload6(Me)
    End Sub

    Private Sub cmdOK_Click() Handles cmdOK.Click
        Dim myFSO As New DorteTia.VB6Library.VB6FileSystemObject
        Dim i As Short

        If txtDSNName.Text = "" Then
            MsgBox6("You must enter a DSN name.", MsgBoxStyle.Exclamation)
            txtDSNName.SetFocus()
            Exit Sub
        End If

        If txtFilename.Text = "" Then
            MsgBox6("You must name the database file for the new DSN.", MsgBoxStyle.Exclamation)
            txtFilename.SetFocus()
            Exit Sub
        End If

        ' A name matching any entry already listed in frmOptions.cmbDSNs is refused. The
        ' comparison is exact and case-sensitive.
        For i = 0 To frmOptions.cmbDSNs.ListCount - 1
            If txtDSNName.Text = frmOptions.cmbDSNs.Items(i).ToString Then
                MsgBox6("That DSN name is already in use.  Please enter a different DSN name.", MsgBoxStyle.Exclamation)
                txtDSNName.SetFocus()
                Exit Sub
            End If
        Next i

        ' This repeats Browse's existence checks because txtFilename can also be typed directly.
        If Label2.Caption = "Existing Database Path:" Then
            If Not myFSO.FileExists(txtFilename.Text) Then
                MsgBox6("File does not exist, please enter a new database filename.", MsgBoxStyle.Exclamation)
                txtFilename.SetFocus()
                Exit Sub
            End If
        Else
            If myFSO.FileExists(txtFilename.Text) Then
                MsgBox6("File already exists, please enter a new database filename.", MsgBoxStyle.Exclamation)
                txtFilename.SetFocus()
                Exit Sub
            Else
                ' A new database is a copy of LockView5.tpl from the application folder, written
                ' with overwrite on.
                myFSO.CopyFile(GetAppPath() & "\LockView5.tpl", txtFilename.Text, True)
            End If
        End If

        ' The prefix is added only if sAddedNewDSN lacks it. Since Load clears the value, a name
        ' like "Sales" normally becomes "LockView5-Sales".
        If InStr(sAddedNewDSN, "LockView5-") = 0 Then sAddedNewDSN = "LockView5-" & txtDSNName.Text

        Dim startInfo As New Diagnostics.ProcessStartInfo
        startInfo.FileName = "CreateAccessODBC"
        ' The form closes even when this fails, and sAddedNewDSN is then cleared.
        If Not CreateAccessODBC(sAddedNewDSN, txtFilename.Text) Then
            MessageBox.Show("Failed to Create ODBC Entry for the DSN", "Sorry...")
            sAddedNewDSN = ""
        End If

        Unload6(Me)
    End Sub

    Private Sub Form_Load() Handles MyBase.Load

        ' Clearing on load means a stale name from an earlier use is never returned.
        sAddedNewDSN = ""
    End Sub
End Class
