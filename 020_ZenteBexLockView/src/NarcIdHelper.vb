' Exposes database-held settings to a property grid. NarcIdSettingsFwReasons maps six Boolean
' properties onto Fate rows matched by Description. Each get or set opens its own ContextSql, so
' every read queries the database and every write is saved at once. NarcIdSettingsContainers
' displays the names of non-deleted containers as its text. Its Editor attribute sends editing to
' ContainerTypeEditor, which opens a modal DevExpress dialog hosting NarcIdContainersDialog and
' hands back the value it was given. Its Containers flag lives only in memory.
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports System.ComponentModel
Imports System.Drawing.Design

''' <summary>
''' The expandable converter lets the grid open this object into its six sub-properties and use
''' ToString as the collapsed text.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter))>
Public Class NarcIdSettingsFwReasons
    <Browsable(True)>
    <DisplayName("Broken")>
    Public Property Broken As Boolean
        Get
            ' The string passed must equal a Fate row's Description exactly. If no row matches,
            ' the getter reads False and the setter does nothing.
            Return GetVal("Broken")
        End Get
        Set(value As Boolean)
            SetVal("Broken", value)
        End Set
    End Property

    <Browsable(True)>
    <DisplayName("Consumed")>
    Public Property Consumed As Boolean
        Get
            Return GetVal("Consumed")
        End Get
        Set(value As Boolean)
            SetVal("Consumed", value)
        End Set
    End Property

    <Browsable(True)>
    <DisplayName("Incident")>
    Public Property Incident As Boolean
        Get
            Return GetVal("Incident")
        End Get
        Set(value As Boolean)
            SetVal("Incident", value)
        End Set
    End Property

    <Browsable(True)>
    <DisplayName("Lost")>
    Public Property Lost As Boolean
        Get
            Return GetVal("Lost")
        End Get
        Set(value As Boolean)
            SetVal("Lost", value)
        End Set
    End Property

    <Browsable(True)>
    <DisplayName("Transfer")>
    Public Property Transfer As Boolean
        Get
            Return GetVal("Transfer")
        End Get
        Set(value As Boolean)
            SetVal("Transfer", value)
        End Set
    End Property

    <Browsable(True)>
    <DisplayName("Expired")>
    Public Property Expired As Boolean
        Get
            Return GetVal("Expired")
        End Get
        Set(value As Boolean)
            SetVal("Expired", value)
        End Set
    End Property

    ''' <summary>
    ''' Takes the first Fate whose Description matches. A missing row returns False, the same as an
    ''' inactive one, so callers cannot tell the two apart.
    ''' </summary>
    Private Function GetVal([Fate] As String) As Boolean
        Using ctx = New ContextSql
            Dim fte = [ctx].Fates.FirstOrDefault(Function(e As Fate) e.Description = [Fate])

            If fte IsNot Nothing Then
                Return fte.Active
            End If
        End Using

        Return False
    End Function

    ''' <summary>
    ''' Saves only when a matching row exists. Otherwise the value is dropped and the getter goes on
    ''' reporting False.
    ''' </summary>
    Private Sub SetVal([Fate] As String, [Active] As Boolean)
        Using ctx = New ContextSql
            Dim fte = [ctx].Fates.FirstOrDefault(Function(e As Fate) e.Description = [Fate])

            If fte IsNot Nothing Then
                fte.Active = [Active]
                [ctx].SaveChanges()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Each getter below runs its own query, so one call makes six database round trips. With
    ''' Broken and Lost active the result is "Broken, Lost".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim lst As New List(Of String)

        If [Broken] Then lst.Add("Broken")
        If [Consumed] Then lst.Add("Consumed")
        If [Incident] Then lst.Add("Incident")
        If [Lost] Then lst.Add("Lost")
        If [Transfer] Then lst.Add("Transfer")
        If Expired Then lst.Add("Expired")

        Return String.Join(", ", lst)
    End Function
End Class

<TypeConverter(GetType(ExpandableObjectConverter))>
<Editor(GetType(ContainerTypeEditor), GetType(UITypeEditor))>
Public Class NarcIdSettingsContainers
    ''' <summary>
    ''' Held in memory only; no database read or write touches it.
    ''' </summary>
    Private _Containers As Boolean

    <Browsable(True)>
    <DisplayName("Containers")>
    Public Property Containers As Boolean
        Get
            Return _Containers
        End Get
        Set(value As Boolean)
            _Containers = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Dim ret As String

        Using ctx = New ContextSql
            ' Joins names of containers whose Deleted is False in the order the query returns
            ' them, e.g. "Main, Spare".
            ret = String.Join(", ", ctx.Containers.Where(Function(e As lvupdate.Models.ContextSQL.Container) e.Deleted = False).Select(Function(e As lvupdate.Models.ContextSQL.Container) e.ContainerName).ToList)
        End Using

        Return ret
    End Function
End Class

Public Class ContainerTypeEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
        Dim frm = New View.Dialogs.NarcIdContainersDialog
        Dim args = New DevExpress.XtraEditors.XtraDialogArgs() With {
            .Content = frm,
            .Caption = "Containers"
        }
        DevExpress.XtraEditors.XtraDialog.Show(args)

        ' The dialog's outcome is not read, and the incoming value goes back unchanged, so the
        ' grid gets no new value from this editor.
        Return value
    End Function
End Class
