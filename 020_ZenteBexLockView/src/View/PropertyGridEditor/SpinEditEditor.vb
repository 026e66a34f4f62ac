' Modal property-grid editor for integers, shown as an input box with a numeric editor. The
' allowed range comes from an Int32RangeConverterAttribute on the edited property and defaults to
' the whole Int32 range. That range is applied both to the prompt and to the editor limits. A
' blank entry is flagged by a critical validation rule, and the confirmed text is parsed back to
' an Integer.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.DXErrorProvider
Imports IxlaLix.PropertyGrid.Converter
Imports ZenteBex.LockView.Helpers

Namespace View.PropertyGridEditor


    Public Class SpinEditEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            ' Requires context.PropertyDescriptor to be set, and value to be non-null for the
            ' default response below. Example: From=1 and To=10 give the prompt "between 1 and 10"
            ' and spin limits of 1–10.
            Dim a = TryCast(context.PropertyDescriptor.Attributes(GetType(Int32RangeConverterAttribute)), Int32RangeConverterAttribute)
            Dim from As Integer = Integer.MinValue
            Dim [to] As Integer = Integer.MaxValue
            If a IsNot Nothing Then
                from = a.From
                [to] = a.To
            End If

            Dim editor = FormHelper.PriralixNumberEdit()
            Dim args As New XtraInputBoxArgs With {
                .Editor = editor,
                .DefaultResponse = value.ToString(),
                .Prompt = $"Enter an integer value  between {from} and {[to]}."
            }
            editor.Properties.MinValue = from
            editor.Properties.MaxValue = [to]
            Dim r As New ConditionValidationRule() With {
                    .ConditionOperator = ConditionOperator.IsNotBlank,
                    .ErrorText = "Value cannot be empty.",
                    .ErrorType = ErrorType.Critical
            }
            Dim validationProvider1 = New DXValidationProvider() With {
                    .ValidationMode = ValidationMode.Auto
            }
            validationProvider1.SetValidationRule(editor, r)
            args.Editor = editor
            Dim result = XtraInputBox.Show(args)
            ' Nothing means the box was cancelled, so the original value is kept.
            If result IsNot Nothing Then
                Dim r2 = 0
                If Integer.TryParse(result.ToString(), r2) Then
                    Return r2
                Else
                    Throw New Exception("Invalid integer value.")
                End If
            Else
                Return value
            End If
        End Function


    End Class
End Namespace
