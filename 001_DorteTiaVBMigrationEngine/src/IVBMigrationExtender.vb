''' <summary>
''' Extender contract: Connect takes ExtenderData, and Notify takes ExtenderData plus an
''' OperationInfo.
''' </summary>
Public Interface IVBMigrationExtender
    Sub Connect(ByVal data As ExtenderData)
    Sub Notify(ByVal data As ExtenderData, ByVal info As OperationInfo)
End Interface
