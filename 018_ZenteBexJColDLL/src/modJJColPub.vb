' Holds the shared dictionary counters and the collection of all created dictionaries, and
' provides the diff and union of two jCollections. Each operation reads both inputs' dictionaries
' through bindRead and lets modJJColPriv compute the result. It clones the result when it may
' still be an input's dictionary, makes it writable, and wraps it in a new detached jCollection.
Imports DorteTia.VB6Library

Module modJJColPub
    Public jjc_NumDicts As Integer
    Public jjc_NumDictSeries As Integer
    Public jjc_AllDictsCreated As Collection

    ''' <summary>
    ''' Starts a new series: the series number goes up by one and the per-series dictionary count
    ''' goes back to zero.
    ''' </summary>
    Public Sub jCol_Next_Series()
        jjc_NumDictSeries += 1
        jjc_NumDicts = 0
    End Sub

    Public Function jCol_Diff(ByVal inThis As jCollection, ByVal notInThis As jCollection, ByVal diffType As Short) As jCollection
        ' A Nothing collection passes a Nothing dictionary on to the helper.
        Dim inThisDict As VB6Dictionary = inThis?.bindRead
        Dim notInThisDict As VB6Dictionary = notInThis?.bindRead
        Dim resultsDict As VB6Dictionary
        resultsDict = modJJColPriv.jjc_DictionaryDiff(inThisDict, notInThisDict, diffType)
        If resultsDict Is Nothing Then
            ' Leaves the function's return value at Nothing.
            Exit Function
        End If
        ' When the diff hands back the first input's own dictionary, it is cloned so the new
        ' collection does not share storage with inThis.
        If resultsDict Is inThisDict Then
            resultsDict = modJJColPriv.jjc_CloneDict(resultsDict)
        End If
        resultsDict = modJJColPriv.jjc_AsWritableDict(resultsDict)
        jCol_Diff = New jCollection
        jCol_Diff.InitDetached(resultsDict)
    End Function

    Public Function jCol_Union(ByVal priority As jCollection, ByVal other As jCollection) As jCollection
        Dim priorityDict As VB6Dictionary = priority?.bindRead
        Dim otherDict As VB6Dictionary = other?.bindRead
        Dim resultsDict As VB6Dictionary
        Dim flags As Short
        resultsDict = modJJColPriv.jjc_DictionaryUnion(priorityDict, otherDict, flags)
        If resultsDict Is Nothing Then
            Exit Function
        End If
        ' Any nonzero flags value set by the union triggers a clone before the result is made
        ' writable.
        If flags Then
            resultsDict = modJJColPriv.jjc_CloneDict(resultsDict)
        End If
        resultsDict = modJJColPriv.jjc_AsWritableDict(resultsDict)
        jCol_Union = New jCollection
        jCol_Union.InitDetached(resultsDict)
    End Function

End Module
