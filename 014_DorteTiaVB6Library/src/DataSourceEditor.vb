''' <summary>
''' Gives a bound control's data source a design-time drop-down picker. EditValue fills a new
''' ListBox with the names of the designer container's components that are both Controls and
''' IVB6DataSource, and preselects the one the edited control already uses. It then hands the list
''' to the editor service, and ValueChanged closes the drop-down once the selection changes. The
''' chosen name is mapped back to its component through a name table.
''' </summary>
Public Class DataSourceEditor
    Inherits System.Drawing.Design.UITypeEditor
    Private m_EditorService As System.Windows.Forms.Design.IWindowsFormsEditorService = Nothing
    Private m_Candidates As Hashtable = Nothing
    Private m_List As ListBox = Nothing

    Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        ' Without a context there is no container to scan, so the drop-down style is offered only
        ' when a context exists.
        If (Not context Is Nothing) Then Return System.Drawing.Design.UITypeEditorEditStyle.DropDown
        Return MyBase.GetEditStyle(context)
    End Function

    Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        If Not context Is Nothing AndAlso Not provider Is Nothing Then
            m_EditorService = provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService))
            If Not m_EditorService Is Nothing Then
                ' Buscamos el control que contiene el diseñador activo
                Dim ctrl As IVB6BoundControl = context.Instance
                m_List = New ListBox
                m_Candidates = New Hashtable
                Dim n As Integer = 0
                For Each comp As System.ComponentModel.Component In context.Container.Components
                    If TypeOf comp Is IVB6DataSource AndAlso TypeOf comp Is Control Then
                        ' Component.ToString gives the site name, a space and the type in
                        ' brackets, so cutting one character before '[' leaves the name: "Data1
                        ' [X.Data]" has '[' at 6 and yields "Data1".
                        Dim sCompName As String = comp.ToString.Substring(0, comp.ToString.IndexOf("["c) - 1)
                        m_Candidates(sCompName) = comp
                        m_List.Items.Add(sCompName)
                        If comp.Equals(ctrl.DataSource) Then m_List.SelectedIndex = n
                        n += 1
                    End If
                Next
                ' The handler is attached after the preselection, so setting SelectedIndex above
                ' does not close the drop-down at once.
                AddHandler m_List.SelectedValueChanged, AddressOf ValueChanged
                m_EditorService.DropDownControl(m_List)
                ' With no candidates, or none picked, the property keeps its current value.
                If m_List.SelectedItem Is Nothing Then Return value
                Return m_Candidates(m_List.SelectedItem.ToString)
            End If
        End If
        Return MyBase.EditValue(context, provider, value)
    End Function

    Private Sub ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Not m_EditorService Is Nothing Then
            m_EditorService.CloseDropDown()
        End If
    End Sub
End Class
