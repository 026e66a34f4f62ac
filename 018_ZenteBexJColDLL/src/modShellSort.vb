' GetPermutation Shell-sorts a copy of the string keys together with their original indices and
' returns those indices in sorted order. Permute then applies that order to another array.
' Elements that are not strings stay Nothing, which VB string comparison treats as an empty
' string, so they sort first.
Option Explicit On

Imports DorteTia.VB6Library

Module modShellSort
    ' Permutation
    ' This module provides an in-place Shell Sort that sorts an array of strings.
    ' It also generates an array of permutations integers which can be used to
    ' this sort to parallel arrays.
    '
    Public Function GetPermutation(ByVal srcKeys As Object) As Integer()
        Dim h As Integer
        Dim UB As Integer
        Dim i As Integer
        Dim j As Integer
        Dim pval As String = ""
        Dim pi As Integer
        ' Assumes the source array starts at index 0.
        UB = VB6ArrayMethods.UBound6(srcKeys, 1)
        Dim keys(UB) As String
        Dim idxs(UB) As Integer
        For i = 0 To UB
            If VB6Methods.VarType6(srcKeys(i)) = vbString Then
                keys(i) = srcKeys(i)
            End If
            idxs(i) = i
        Next
        '
        ' shell sort
        '
        h = 1
        ' Builds the gap sequence 1, 4, 13, 40 and so on; with UB = 20 it stops at 40, which
        ' passes no elements, and then sorts with gaps of 13, 4 and 1.
        Do While h < UB : h = h * 3 + 1 : Loop
        Do While h >= 1
            For i = h To UB
                pval = keys(i)
                pi = idxs(i)
                If pval < keys(i - h) Then
                    j = i
                    Do
                        keys(j) = keys(j - h)
                        idxs(j) = idxs(j - h)
                        j = j - h
                    Loop While (j >= h) AndAlso (pval < keys(j - h))
                    keys(j) = pval
                    idxs(j) = pi
                End If
            Next
            h = h \ 3
        Loop
        ' Element i holds the original position of the i-th smallest key; for example, keys
        ' {"b","a","c"} give {1,0,2}.
        GetPermutation = VB6Support.CloneArray6(idxs, False)
        VB6ArrayMethods.Erase6(keys)
        VB6ArrayMethods.Erase6(idxs)
    End Function

    Public Function Permute(ByVal Src As Object, ByVal Permutation() As Integer) As Object
        Dim i As Integer
        Dim result As Object = Src
        ' The result is sized to the permutation's bounds, and each element i is taken from
        ' Src(Permutation(i)).
        VB6ArrayMethods.Redim6(result, New Integer() {0, VB6ArrayMethods.UBound6(Permutation, 1)})
        For i = 0 To VB6ArrayMethods.UBound6(Permutation, 1)
            If VB6VariantMethods.IsObject6(Src(Permutation(i))) Then
                result(i) = Src(Permutation(i))
            Else
                result(i) = Src(Permutation(i))
            End If
        Next
        Return result
    End Function
End Module
