Imports DevExpress.XtraBars

Namespace View.Forms
''' <summary>
''' Carries lock and user identifiers with a status bar item link.
''' </summary>
Public Class BcpArgs

  Public Property Lt As String ' lock type
  Public Property Sc As String ' system code
  Public Property Sn As String ' lock sn
  Public Property ThisSn As String ' lock sn + system code

  Public Property Uc As String ' user code

  Public Property Status As BarItemLink

End Class
End Namespace
