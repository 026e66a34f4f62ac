' Dialog for choosing an ODBC data source: cmbDSNs is filled by modGlobal.RefreshCmbDSN on load,
' on Refresh and after Browse. OK stores the choice in Dsn and clears bCancel, Cancel closes
' without touching either, and a failed load sets bCancel.
Imports DorteTia.VB6Library.VB6Methods

Partial Friend Class frmDBLocation

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Me.ObjectIsInitializing = False
    End Sub

    Private Sub cmdBrowse_Click() Handles cmdBrowse.Click
        On Error GoTo Broked

        ' Opens the Windows ODBC Data Source Administrator applet, then reloads the list so
        ' sources added there can appear.
        Shell("rundll32.exe shell32.dll,Control_RunDLL odbccp32.cpl", CType(5, AppWinStyle))
        modGlobal.RefreshCmbDSN(cmbDSNs, "")
        cmbDSNs.Refresh()
        DoEvents6()
        Exit Sub

Broked:
        ' Failures here are only logged; the user sees no message.
        LogThisIDE("In frmDbLocation:Browse: " & Err().Number & " " & Err().Description, "", True, "ERROR")
    End Sub

    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOK_Click() Handles cmdOK.Click
        ' An empty selection keeps the dialog open.
        If cmbDSNs.Text = "" Then
            MsgBox6("You must select a DSN to continue.", vbExclamation, "Please Select a DSN")
            Exit Sub
        End If
        bCancel = False
        ' Choosing "Main" gives Dsn "LockView5-Main".
        Dsn = "LockView5-" & cmbDSNs.Text
        Me.Close()
    End Sub

    Private Sub cmdRefresh_Click() Handles cmdRefresh.Click
        On Error GoTo WhatHappened
        modGlobal.RefreshCmbDSN(cmbDSNs, "")
        Exit Sub

WhatHappened:
        MsgBox6("Error opening available Data Source names." & vbCr _
& "Please ensure MDAC (Microsoft Data Access Components) is installed correctly." & vbCr & vbCr _
& Err().Description, vbCritical + vbOKOnly, Err().Number)
        Exit Sub
    End Sub

    Private Sub Form_Load() Handles MyBase.Load
        Try
            modGlobal.RefreshCmbDSN(cmbDSNs, "")
        Catch ex As Exception
            ' Marks the dialog as cancelled while the form stays open.
            bCancel = True
            Helpers.FormHelper.ModalMsgError(ex)
        End Try
    End Sub

End Class
