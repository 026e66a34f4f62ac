' Holds process-wide settings for the ADO layer, each with a default; every member is Shared, so a
' change affects all callers in the process. ThrowOnUnsupportedMembers alone falls back to
' VB6Config until it is set explicitly.
Imports System.ComponentModel
Imports DorteTia.VB6Library

Public Class ADOConfig

  Private Shared m_SynchronizingObject As ISynchronizeInvoke

  Public Shared OracleSupport As Boolean = True

  Public Shared Property LibraryKind As ADOLibraryKind = ADOLibraryKind.OleDb

  Public Shared Property SynchronizingObject As ISynchronizeInvoke
    Get
      Return m_SynchronizingObject
    End Get
    Set(ByVal value As ISynchronizeInvoke)
      m_SynchronizingObject = value
    End Set
  End Property

  ''' <summary>
  ''' Typed Object so that Nothing can mean "never set", which a Boolean cannot express.
  ''' </summary>
  Private Shared m_ThrowOnUnsupportedMembers As Object = Nothing

  ''' <summary>
  ''' Ob ein Fehler bei nicht unterstützten Membern geworfen wird, 
  ''' oder ob die Member ohne Fehlermeldung ignoriert werden.
  ''' </summary>
  Public Shared Property ThrowOnUnsupportedMembers As Boolean
    Get
      If m_ThrowOnUnsupportedMembers Is Nothing Then
        ' Until the setter runs, the value tracks VB6Config, so later changes there still apply
        ' here.
        Return VB6Config.ThrowOnUnsupportedMembers
      Else
        Return (m_ThrowOnUnsupportedMembers IsNot Nothing) AndAlso CBool(m_ThrowOnUnsupportedMembers)
      End If
    End Get
    Set(ByVal value As Boolean)
      ' Any assignment, even False, stores a boxed value and ends the VB6Config fallback; this
      ' property offers no way back to Nothing.
      m_ThrowOnUnsupportedMembers = value
    End Set
  End Property

  Public Shared Property IgnoreDataSchema As Boolean = False

  Public Shared Property EnforceConstraintsOnLoad As Boolean = False

  Public Shared Property BatchUpdatesSetAllValues As Boolean = False

  Public Shared Property AllowImplicitUpdateBatch As Boolean = True

  ''' <summary>
  ''' ADO eigene Fehlerbehandlung. Bei einem neuen Command/InfoMessage 
  ''' der Connection werden die Errors gelöscht.
  ''' </summary>
  Public Shared Property ClearErrorsOnInfoMessage As Boolean = True

  Public Shared Property DisposeRecordsetOnClose As Boolean = True

  ' ODBC
  Private Shared m_ODBCForceCursorClient As Boolean = False

  ''' <summary>
  ''' A plain wrapper over its backing field, which starts as False.
  ''' </summary>
  Public Shared Property ODBCForceCursorClient As Boolean
    Get
      Return m_ODBCForceCursorClient
    End Get
    Set(ByVal value As Boolean)
      m_ODBCForceCursorClient = value
    End Set
  End Property

End Class
