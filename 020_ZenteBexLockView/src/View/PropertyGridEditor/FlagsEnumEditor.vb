' Property-grid editor that only requests the drop-down editing style; editing the value itself is
' left to the base UITypeEditor behaviour.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Namespace View.PropertyGridEditor


    Public Class FlagsEnumEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function

    End Class
End Namespace
