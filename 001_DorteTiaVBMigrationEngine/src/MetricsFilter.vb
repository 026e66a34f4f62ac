' Describes one named metrics query: a DataView row-filter expression with placeholders, the item
' kinds it targets, and whether a grid is shown. ToString returns the title.
Imports System.Runtime.InteropServices

Public Class MetricsFilter
  Public Title As String = ""
  Public Filter As String = ""
  Public TargetItemTypes As String = ""
  Public ShowGrid As Boolean = True

  Public Sub New(ByVal mTitle As String, ByVal mFilter As String, ByVal itemTypes As String, Optional ByVal mShowGrid As Boolean = True)
    Title = mTitle
    Filter = mFilter
    TargetItemTypes = itemTypes
    ShowGrid = mShowGrid
  End Sub

  Public Overrides Function ToString() As String
    Return Title
  End Function

End Class
