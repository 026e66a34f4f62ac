' Action asks the user for one digit in a modal prompt and, when the text is numeric and below 10,
' saves it through clsSysParamUtil.SetRegistry under "SNPRE". Action returns True whether the
' value was saved or dropped, and Trigger fires only when Cmd equals "SETSNPRE".
Imports DorteTia.VB6Library
Imports ZenteBex.LockView.Helpers
Imports objSysParamUtil = ZenteBex.lvSysParamUtil.clsSysParamUtil

Namespace Codez
    ''' <summary>
    ''' Stores the SmartSN prefix digit under the registry key "SNPRE".
    ''' </summary>
    Public Class SmartSnPrefixCode
        Implements ICode

        Public ReadOnly Property Code As String Implements ICode.Code
            Get
                Return "SETSNPRE"
            End Get
        End Property
        Public ReadOnly Property Label As String Implements ICode.Label
            Get
                Return "SmartSN Prefix"
            End Get
        End Property
        Public ReadOnly Property Description As String Implements ICode.Description
            Get
                ' This is only the text shown to the user; the code accepts any numeric value
                ' under 10, not just 7 or 9.
                Return "SN prefix typically 7 or 9."
            End Get
        End Property
        Public Property Cmd As String Implements ICode.Cmd
        Public Function Action() As Boolean Implements ICode.Action
            Dim s As String

            s = FormHelper.ModalInput("Enter a single numeric digit (must be less than 10):", "")
            ' IsNumeric6 runs first so that Val is only applied to numeric text; Val of "abc"
            ' would give 0 and pass the under-10 test.
            If VB6Methods.IsNumeric6(s) Then
                ' Numeric text with Val under 10 is stored exactly as typed, e.g. "7". Input such
                ' as "12" is dropped without any message.
                If Val(s) < 10 Then objSysParamUtil.SetRegistry("SNPRE", s)
            End If

            Return True
        End Function
        Public Function Trigger() As Boolean Implements ICode.Trigger
            Return (Cmd = Code)
        End Function
        ''' <summary>
        ''' Excluded both from export and from the More Windows list.
        ''' </summary>
        Public Function IsExportable() As Boolean Implements ICode.IsExportable
            Return False
        End Function
        Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
            Return False
        End Function
    End Class
End Namespace
