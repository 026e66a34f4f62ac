' Sums row counts over every table in a DataSet, giving 0 when the DataSet is Nothing.
Imports System.Data

Public Module DataSetHelper
    Public Function CountRows(ds As DataSet) As Integer
        If (ds Is Nothing) Then
            Return 0
        End If

        Dim t As Integer = 0

        For Each tbl As Object In ds.Tables
            t += tbl.Rows.Count
        Next
        Return t
    End Function
End Module
