Imports System.Collections.Generic
Imports ADODB


' VB6DataSoruceWrapper can wrap a standard 6.3 ADODB.Recordset
'
Friend Class VB6DataSourceWrapper
    Implements IVB6DataSource

    ''' <summary>
    ''' Used only as an identity key: GetWrapperByDataSource compares it with Is.
    ''' </summary>
    Private m_DataSource As Object
    ''' <summary>
    ''' WithEvents moves the event handlers to whatever recordset is assigned, including through
    ''' UnderlyingRecordset. The Wrappers key does not change with it.
    ''' </summary>
    Private WithEvents m_Recordset As Recordset
    Private m_BoundControls As New List(Of IVB6BoundControl)

    ' new members not present in 6.0 DataSource objects
    '
    Public Event DataSourceOpen As EventHandler Implements IVB6DataSource.DataSourceOpen
    Public Event DataSourceClose As EventHandler Implements IVB6DataSource.DataSourceClose

    ' NOTE: we used a dictionary to store Recordset/object pairs, but then we noticed that
    '       a recordset can't rely on a WeakReference... so we did a compromise by keeping the
    '       Recordset->Wrapper association weak and holding a Recordset reference in the 
    '       Wrapper itself
    '
    Private Shared Wrappers As New Dictionary(Of Recordset, WeakReference)

    ' factory method
    '
    Public Shared Function Create(ByVal recordset As Recordset, Optional ByVal dataSource As Object = Nothing) As VB6DataSourceWrapper
        ' The purge runs only once more than 50 entries exist. It then runs on every Create
        ' while the count stays above 50, each time a full scan.
        If Wrappers.Count > 50 Then
            ' when there are more than 50 objects in the list, let's try
            ' to remove unreferenced objects
            PurgeDictionary()
        End If
        ' create the wrapper if not found
        Dim res As VB6DataSourceWrapper = Nothing
        Dim wr As WeakReference = Nothing
        If Wrappers.TryGetValue(recordset, wr) Then
            res = TryCast(wr.Target, VB6DataSourceWrapper)
        End If
        If res Is Nothing Then
            ' before pairing the new wrapper with its RS, see if the passed dataSource already has 
            ' actually some other BoundControls, and if yes, patch that DS to the original recordset
            Dim replacedWrapper As VB6DataSourceWrapper = GetWrapperByDataSource(dataSource)

            ' GetWrapperByDataSource must run before this wrapper is registered, so it finds
            ' the previous wrapper for the same dataSource and drops that entry.
            res = New VB6DataSourceWrapper(recordset, dataSource)
            Wrappers(recordset) = New WeakReference(res)

            If replacedWrapper IsNot Nothing Then
                ' Copied so the loop stays valid if assigning DataSource changes the old
                ' wrapper's control list.
                Dim controlsToRebind As List(Of IVB6BoundControl) = New List(Of IVB6BoundControl)(replacedWrapper.BoundControls)
                For Each b As IVB6BoundControl In controlsToRebind
                    b.DataSource = dataSource
                Next
            End If
        End If
        Return res
    End Function

    Private Shared Function GetWrapperByDataSource(ByVal dataSource As Object) As VB6DataSourceWrapper
        ' A Nothing dataSource never matches, so no controls are rebound.
        If dataSource Is Nothing Then
            Return Nothing
        End If
        Dim foundKey As Recordset = Nothing
        Dim wrp As VB6DataSourceWrapper = Nothing
        For Each de As KeyValuePair(Of Recordset, WeakReference) In Wrappers
            Dim current As VB6DataSourceWrapper = TryCast(de.Value.Target, VB6DataSourceWrapper)
            ' Only the first live wrapper holding the same dataSource reference is taken.
            If (current IsNot Nothing) AndAlso (current.m_DataSource Is dataSource) Then
                wrp = current
                foundKey = de.Key
                Exit For
            End If
        Next
        If foundKey IsNot Nothing Then
            Wrappers.Remove(foundKey)
        End If
        Return wrp
    End Function

    Private Shared Sub PurgeDictionary()
        ' Dead keys are collected first because a Dictionary cannot be changed while it is
        ' being enumerated.
        Dim keysToRemove As New List(Of Recordset)
        For Each de As KeyValuePair(Of Recordset, WeakReference) In Wrappers
            Dim current As VB6DataSourceWrapper = TryCast(de.Value.Target, VB6DataSourceWrapper)
            If current Is Nothing Then
                keysToRemove.Add(de.Key)
            End If
        Next
        For Each keyToRemove As Recordset In keysToRemove
            Wrappers.Remove(keyToRemove)
        Next
    End Sub

    Public Sub New(ByVal recordset As Recordset, ByVal dataSource As Object)
        m_Recordset = recordset
        Me.m_DataSource = dataSource
    End Sub

    ' expose fields/properties
    '

    Public ReadOnly Property Recordset() As Recordset
        Get
            Return m_Recordset
        End Get
    End Property

    ' expose Recordset as an Object, so it can be unwrapped by DataSourceBehavior in Controls
    '
    Private Property UnderlyingRecordset() As Object
        Get
            Return Recordset
        End Get
        Set(ByVal value As Object)
            m_Recordset = TryCast(value, Recordset)
        End Set
    End Property

    Protected ReadOnly Property BoundControls() As List(Of IVB6BoundControl)
        Get
            Return m_BoundControls
        End Get
    End Property

    ' expose DataSource events
    '
    Private Sub Recordset_MoveComplete(ByVal adReason As EventReasonEnum, ByVal pError As ADODB.Error, ByRef adStatus As EventStatusEnum, ByVal pRecordset As Recordset) Handles m_Recordset.MoveComplete
        ' One failing control marks the move as adStatusErrorsOccurred, but the other controls
        ' are still updated.
        UpdateBoundControls(adStatus)
    End Sub

    Private Sub Recordset_WillMove(ByVal adReason As EventReasonEnum, ByRef adStatus As EventStatusEnum, ByVal pRecordset As Recordset) Handles m_Recordset.WillMove
        ' Control values are written into the current record before the move. DataChanged is
        ' cleared per control, and an exception stops the remaining controls.
        UpdateRecordsetFields(adStatus)
    End Sub

    Private Sub Recordset_RecordsetChangeComplete(ByVal adReason As EventReasonEnum, ByVal pError As ADODB.Error, ByRef adStatus As EventStatusEnum, ByVal pRecordset As Recordset) Handles m_Recordset.RecordsetChangeComplete
        ' Only Requery and Close raise events; every other change reason is ignored.
        If adReason = EventReasonEnum.adRsnRequery Then
            OnDataSourceOpen()
        ElseIf adReason = EventReasonEnum.adRsnClose Then
            OnDataSourceClose()
        End If
    End Sub

    Protected Overridable Sub OnDataSourceOpen()
        RaiseEvent DataSourceOpen(Me, EventArgs.Empty)
    End Sub

    Protected Overridable Sub OnDataSourceClose()
        RaiseEvent DataSourceClose(Me, EventArgs.Empty)
    End Sub

    ' copy values from the RS field to the control
    '
    Private Sub UpdateBoundControl(ByVal ctrl As IVB6BoundControl) Implements IVB6DataSource.UpdateBoundControl
        VB6Utils.UpdateBoundControl(Recordset, ctrl)
    End Sub

    ' copy values from the Text of the control to RS field
    '
    Private Sub UpdateDataSource(ByVal ctrl As IVB6BoundControl) Implements IVB6DataSource.UpdateDataSource
        VB6Utils.UpdateDataSource(Recordset, ctrl, BoundControls)
    End Sub

    ' called whenever the recordset changes its position
    ' updates all bound Controls with values in the Field
    '
    Private Sub UpdateBoundControls(ByRef adStatus As EventStatusEnum)
        For Each ctrl As IVB6BoundControl In BoundControls
            Try
                VB6Utils.UpdateBoundControl(Recordset, ctrl)
            Catch ex As Exception
                adStatus = EventStatusEnum.adStatusErrorsOccurred
            End Try
        Next
    End Sub

    ' stores the value in every control in the RS Field
    '
    Private Sub UpdateRecordsetFields(ByRef adStatus As EventStatusEnum)
        For Each ctrl As IVB6BoundControl In BoundControls
            VB6Utils.UpdateDataSource(Recordset, ctrl, Nothing)
            ctrl.DataChanged = False
        Next ctrl
    End Sub

End Class
