' Republishes the protected shared font conversions of the Windows Forms ActiveX host as public
' shared functions, each forwarding directly to the base class.
Imports Sys = System
Imports SysWin = System.Windows
Imports SysForms = System.Windows.Forms

Friend Class AxHostSupport : Inherits SysForms.AxHost

  ' makes protected functions public
  Public Sub New()

    ' An empty class ID satisfies the base constructor.
    MyBase.New("")

  End Sub
  Public Shared Shadows Function GetFontFromIFontDisp(font As Object) As Sys.Drawing.Font

    Return SysForms.AxHost.GetFontFromIFontDisp(font)

  End Function
  Public Shared Shadows Function GetIFontDispFromFont(font As Sys.Drawing.Font) As Object

    Return SysForms.AxHost.GetIFontDispFromFont(font)

  End Function

End Class
