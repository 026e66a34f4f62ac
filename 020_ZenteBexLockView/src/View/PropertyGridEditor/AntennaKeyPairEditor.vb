' Modal property-grid editor for a List(Of String) of antenna/power pairs, shown as a multi-line
' input box with the help text as its prompt. On confirm, the text is split into lines, limited to
' eight, and each line is validated. Any bad line throws instead of returning, so the property is
' left unchanged. Cancelling returns the original value.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports ZenteBex.LockView.Helpers

Namespace View.PropertyGridEditor

    Public Class AntennaKeyPairEditor
        Inherits UITypeEditor

        Public Const HelpText As String =
"Enter up to 8 pairs of Antenna-Number and Power-Level on each line. The Antenna Number must be a valid number between 1 and 4, and the Power Level must be a valid number between 900 and 3300. Each Antenna-Number/Power-Level pair should be separated by a comma, like this: 2,2700."
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If provider IsNot Nothing Then provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService))
            ' The current list, or an empty one, is joined with newlines to prefill the memo.
            Dim result = XtraInputBox.Show(New XtraInputBoxArgs With {.DefaultResponse = String.Join(Environment.NewLine, If(TryCast(value, List(Of String)), New List(Of String)())), .Editor = FormHelper.PriralixMemoControl(), .Prompt = HelpText})
            If result IsNot Nothing Then
                result = CStr(result).Split(Environment.NewLine).ToList()
                If (TryCast(result, List(Of String))).Count > 8 Then Throw New ArgumentOutOfRangeException(NameOf(result), "Up to 8 lines are supported.")
                For Each line As String In result
                    ' Only this trimmed copy is validated; the returned list keeps each line as
                    ' typed.
                    line = line.Trim()
                    ValidateLine(line)
                Next

                Return result
            End If

            Return value
        End Function

        Private Sub ValidateLine(line As String)
            Dim itemsInLine = line.Split(","c)
            If itemsInLine.Length <> 2 Then Throw New FormatException($"Input must contain exactly two numbers separated by a comma. Line: '{line}'")


            ' CDbl runs before the integer parse, so text like "x" fails here with a cast error,
            ' while "2.5" passes the range check but fails the parse below. Example: "2,2700"
            ' passes, since 2 is within 1–4 and 2700 is within 900–3300.
            If CDbl(itemsInLine.ElementAt(0)) < 1 OrElse CDbl(itemsInLine.ElementAt(0)) > 4 Then Throw New FormatException($"Valid antenna number is between 1-4. Line: '{line}'")
            If CDbl(itemsInLine.ElementAt(1)) < 900 OrElse CDbl(itemsInLine.ElementAt(1)) > 3300 Then Throw New FormatException($"Valid antenna power level  is between 900-3300. Line: '{line}'")

            For Each itemS As String In itemsInLine
                Dim item As Integer
                If Not Integer.TryParse(itemS, item) Then Throw New FormatException($"'{itemS}' is not a valid number.")
                If item < 0 OrElse item > 65535 Then Throw New ArgumentOutOfRangeException(NameOf(line), $"'{item}' is out of the valid range (0 to 65535).")
            Next
        End Sub

    End Class

End Namespace
