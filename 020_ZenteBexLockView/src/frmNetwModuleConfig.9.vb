' Declares the form's controls for certificate and key file settings: browse and clear buttons
' with their labels for client CA, a second client CA, the radius CA and the client private key,
' plus enterprise username and password labels. It also defines an enum that records which action
' to take on a certificate.
Partial Friend Class frmNetwModuleConfig
	Inherits DorteTia.VB6Library.VB6Form
#Region "Designer-Designed Controls"
	''' <summary>
	''' WithEvents lets Handles clauses bind directly to these buttons' events.
	''' </summary>
	Public WithEvents cmdClearClientCA2 As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents cmdBrowseClientCA2 As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents lblClientCA2 As DorteTia.VB6Library.VB6Label
    Public WithEvents cmdBrowseRadCA As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdClearRCA As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdClearCPK As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdClearCCA As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdBrowseClientPrivKey As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdBrowseClientCA As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lblRadiusCA As DorteTia.VB6Library.VB6Label
    Public WithEvents lblPrivKey As DorteTia.VB6Library.VB6Label
    Public WithEvents lblClientCA As DorteTia.VB6Library.VB6Label
    Public WithEvents lblEntPW As DorteTia.VB6Library.VB6Label
    Public WithEvents lblEntUname As DorteTia.VB6Library.VB6Label
#End Region

    ''' <summary>
    ''' catDoNothing is 0, the Integer default, so an unassigned CertActionType variable means no
    ''' save or clear.
    ''' </summary>
    Friend Enum CertActionType As Integer
        catDoNothing = 0
        catSaveCert = 1
        catClearCert = 2
    End Enum
End Class
