' Loads the containers not marked deleted from the given context and returns them as a binding
' list for data-bound controls.
Imports System.ComponentModel
Imports System.Data.Entity
Imports ZenteBex.lvupdate.Models.ContextSQL

Public NotInheritable Class ContainersController

    Private Sub New()

        Throw New Exception("Can't initialize this class.")

    End Sub

    Public Shared Async Function GetAsBinding(ByVal DbContext As ContextSql) As Task(Of BindingList(Of lvupdate.Models.ContextSQL.Container))


        Await DbContext.Containers.Where(Function(e) (e.Deleted = False)).LoadAsync()

        ' Local holds every container the context already tracks, so ones loaded earlier by other
        ' queries appear here too.
        Return DbContext.Containers.Local.ToBindingList


    End Function

End Class 'ContainersController
