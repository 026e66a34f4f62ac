' An About dialog: on load it shows an image read from the Images folder under the application
' path, puts the build version and date in the caption and sets the short height. The license
' button switches between short and tall heights, and the register button may close the form after
' a message.
Imports DorteTia.VB6Library
Imports ZenteBex.LockView.Helpers

Partial Class frmAbout

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <DebuggerStepThrough()> Public Sub New()
        MyBase.New()

        InitializeComponents()
    End Sub

    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True

        InitializeComponent()

        MyBase.ObjectIsInitializing = False
    End Sub

    ''' <summary>
    ''' True while the form is at its tall height of 6860; Form_Load resets it to False, so the
    ''' first license click expands the form.
    ''' </summary>
    Dim bLic As Boolean

    Private Sub cmdLicense_Click() Handles cmdLicense.Click

        If bLic = False Then
            bLic = True
            Me.Height = 6860.0
        Else
            bLic = False
            Me.Height = 4550.0
        End If
    End Sub

    Private Sub cmdRegister_Click() Handles cmdRegister.Click

        If SwAuthorized(True) = False Then
            VB6Methods.MsgBox6("You have successfully returned the product license.", MsgBoxStyle.OkOnly, "Lockview Will Now Terminate")
            Me.Close()
        End If

    End Sub

    Private Sub Form_Load() Handles MyBase.Load

        bLic = False
        Picture1.Picture = New Bitmap(IO.File.OpenRead(GetAppPath() & "\Images\about.bmp"))
        Caption = "LockView " & EnvHelper.GetBuildVersion(False) & "   build: " & EnvHelper.GetBuildDate()
        Me.Height = 4550.0

    End Sub

    Private Sub Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        VB6Methods.Unload6(Me)

    End Sub

    Private Sub MessageOK_Click() Handles MessageOK.Click

        Me.Close()

    End Sub

End Class
