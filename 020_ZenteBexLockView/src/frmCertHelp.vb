' A help dialog that shows fixed text about network, certificate and private-key requirements.
' Form_Load fills the rich text box once. Form_Resize keeps that box filling the form with the OK
' button centred below it. OK unloads the form.
Imports DorteTia.VB6Library

Friend Class frmCertHelp

    ''' <summary>
    ''' Runs once before the first instance is created, so the VB6 support library is ready before
    ''' any designer code uses it.
    ''' </summary>
    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        'This call is required by the designer.
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Me.ObjectIsInitializing = False
    End Sub

    Private Sub cmdOK_Click() Handles cmdOK.Click
        VB6Methods.Unload6(Me)
    End Sub

    Private Sub Form_Load() Handles MyBase.Load

        ' The text is fixed and is not built from any input, and each item ends with vbCrLf so it
        ' shows on its own line.
        rtbHelp.Text = "General requirements:" & vbCrLf _
            & "  -Using Ethernet Modules? Please disable Spanning Tree on switch ports." & vbCrLf _
            & "  -Cisco LEAP is not supported" & vbCrLf _
            & "  -PEM format required (Base64 encoded)" & vbCrLf _
            & "  -Multi-Cert files may be used but only the first certificate of the file is loaded" & vbCrLf _
            & "  -Private Keys must be in PKCS#1 (RSA) encrypted format" & vbCrLf _
            & "  -Username Examples: username@fqdn, domain\username" & vbCrLf _
            & "  -Domain\Username is Required when using Enterprise Security. The domain\username should match the username within the certificate (if using certificates)" & vbCrLf _
            & "  -Root Server Certificate is REQUIRED (if using Root Server CA); Subordinate CA certificates are not acceptable" & vbCrLf _
            & vbCrLf _
            & "Details:" & vbCrLf _
            & "  -A Cert's data consists of BEGIN and END lines, plus what lies between" & vbCrLf _
            & "  -The first line of a Cert begins with '-----BEGIN'" & vbCrLf _
            & "  -The first line of a Private Key begins with '-----BEGIN RSA'" & vbCrLf _
            & "  -Both end with a line which starts with '-----END'" & vbCrLf _
            & "  -Any lines outside of the first detected BEGIN and END lines are ignored." & vbCrLf _
            & "  -Each line must be delimited by one or more of <CR>, <LF> and/or SPACE"

    End Sub

    Private Sub Form_Resize() Handles MyBase.Resize
        ' Fixed margins leave room for the button and border: a form 5000 high and 6000 wide gives
        ' a box 3845 by 5730.
        rtbHelp.Height = Height - 1155
        rtbHelp.Width = Width - 270

        cmdOK.Top = rtbHelp.Top + rtbHelp.Height + 105
        ' Integer division centres the button: a form 6000 wide and a button 1215 wide give Left =
        ' 3000 - 607 = 2393.
        cmdOK.Left = (Width \ 2) - (cmdOK.Width \ 2)
    End Sub

End Class
