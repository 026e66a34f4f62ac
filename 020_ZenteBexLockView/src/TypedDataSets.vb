' The typed datasets that the NARC iD forms bind to (dsNarcDef, dsDrugAT, dsIncidents): their .xsd
' and generated dataset code were missing; their tables and columns are those of the table
' adapters beside them (dsNarcDefTableAdapters, dsDrugATTableAdapters) and of the database tables.

''' <summary>Typed dataset base: a DataSet holding the named tables with their columns.</summary>
Public MustInherit Class TypedDataSetBase
    Inherits DataSet

    Protected Sub New(name As String)
        DataSetName = name
    End Sub

    Protected Function AddTable(Of T As {DataTable, New})(name As String, ParamArray columns() As Object) As T
        Dim table As New T
        table.TableName = name
        For i As Integer = 0 To columns.Length - 1 Step 2
            table.Columns.Add(CStr(columns(i)), CType(columns(i + 1), Type))
        Next
        Tables.Add(table)
        Return table
    End Function
End Class

Public Class dsNarcDef
    Inherits TypedDataSetBase

    Public Class DrugsDataTable
        Inherits DataTable
    End Class

    Public ReadOnly Drugs As DrugsDataTable
    Public ReadOnly DrugTypes As DataTable
    Public ReadOnly Containers As DataTable

    Public Sub New()
        MyBase.New("dsNarcDef")
        Drugs = AddTable(Of DrugsDataTable)("Drugs", "TagNumber", GetType(String), "DrugTypeID", GetType(Integer),
            "ContainerID", GetType(Integer), "Manufacturer", GetType(String), "Lot", GetType(String),
            "AddDate", GetType(Date), "AddBy", GetType(String), "ModifyDate", GetType(Date), "ModifyBy", GetType(String),
            "IncidentNumber", GetType(String), "EPC", GetType(String), "CurrentState", GetType(Integer),
            "Deleted", GetType(Boolean), "ReasonInactive", GetType(String), "Active", GetType(Boolean),
            "ExpirationDate", GetType(Date))
        DrugTypes = AddTable(Of DataTable)("DrugTypes", "ID", GetType(Integer), "NarcName", GetType(String),
            "NarcName6", GetType(String), "Deleted", GetType(Boolean))
        Containers = AddTable(Of DataTable)("Containers", "ID", GetType(Integer), "ContainerName", GetType(String),
            "Deleted", GetType(Boolean))
    End Sub
End Class

Public Class dsDrugAT
    Inherits TypedDataSetBase

    Public Class DrugLogsDataTable
        Inherits DataTable
    End Class

    Public ReadOnly DrugLogs As DrugLogsDataTable

    Public Sub New()
        MyBase.New("dsDrugAT")
        DrugLogs = AddTable(Of DrugLogsDataTable)("DrugLogs", "ID", GetType(Integer), "TagNumber", GetType(String),
            "IncidentNumber", GetType(String), "LockSN", GetType(String), "Username", GetType(String),
            "TypeOfAccess", GetType(String), "AccessCodeUsed", GetType(String), "Status", GetType(String),
            "EventDate", GetType(Date), "InsertDate", GetType(Date), "LockName", GetType(String))
    End Sub
End Class

Public Class dsIncidents
    Inherits TypedDataSetBase

    Public ReadOnly Incidents As DataTable

    Public Sub New()
        MyBase.New("dsIncidents")
        Incidents = AddTable(Of DataTable)("Incidents", "IncidentNumber", GetType(String), "IncidentDate", GetType(Date),
            "Details", GetType(String), "AddBy", GetType(String), "AddDate", GetType(Date),
            "ModifyBy", GetType(String), "ModifyDate", GetType(Date), "Deleted", GetType(Boolean))
    End Sub
End Class

''' <summary>Table adapter of a table that the forms only bind to (nothing fills it through here).</summary>
Public Class TableAdapterBase
    Inherits System.ComponentModel.Component

    Public Property ClearBeforeFill As Boolean = True
End Class

Namespace dsNarcDefTableAdapters
    Public Class ContainersTableAdapter
        Inherits TableAdapterBase
    End Class

    Public Class DrugTypesTableAdapter
        Inherits TableAdapterBase
    End Class

    ''' <summary>Holds the dataset's table adapters and the order in which an update runs.</summary>
    Public Class TableAdapterManager
        Inherits System.ComponentModel.Component

        Public Enum UpdateOrderOption
            InsertUpdateDelete = 0
            UpdateInsertDelete = 1
        End Enum

        Public Property BackupDataSetBeforeUpdate As Boolean
        Public Property Connection As System.Data.IDbConnection
        Public Property ContainersTableAdapter As ContainersTableAdapter
        Public Property DrugsTableAdapter As DrugsTableAdapter
        Public Property DrugTypesTableAdapter As DrugTypesTableAdapter
        Public Property IncidentsTableAdapter As dsIncidentsTableAdapters.IncidentsTableAdapter
        Public Property UpdateOrder As UpdateOrderOption
    End Class
End Namespace

Namespace dsIncidentsTableAdapters
    Public Class IncidentsTableAdapter
        Inherits TableAdapterBase
    End Class
End Namespace
