' Implements nested case-insensitive dictionaries that share structure under a copy-on-write
' scheme, together with diff, union and merge operations and a length-prefixed string
' serialization with a parse cache. Each dictionary stores its share mode and an identifier under
' numeric keys, and every loop skips those entries by treating only string keys as data. Cloning
' an unshared or shared dictionary returns the same instance, after marking an unshared one as
' shared. A private copy is made only when jjc_AsWritableDict or jjc_GetMutableSubDict needs to
' write to a shared dictionary. Diff, union and merge reuse whole subdictionaries wherever the
' result would be equal to an input.
Option Strict Off ' This line disables strict type checking
Option Explicit On

Imports System.Collections.Generic
Imports DorteTia.VB6Library
Module modJJColPriv
    ''' <summary>
    ''' Metadata keys are Singles rather than strings, so subscriptAsString returns "" for them and
    ''' every key loop skips them as data.
    ''' </summary>
    Public Const jjC_ShareFlag As Single = 1
    Public Const jjc_DictID As Single = 3
    ''' <summary>
    ''' Module-wide state: the dictionary counters used to build IDs, plus the optional list that
    ''' records every dictionary created.
    ''' </summary>
    Public jjc As New zzjcGlobals

    ''' <summary>
    ''' Only writes to the application log and does not raise, so callers carry on after an error is
    ''' reported.
    ''' </summary>
    Sub ColError(msg As String)
        clsAppLogging.LogToFile(msg, clsAppLogging.SOURCE_APP.MainApp)
    End Sub

    ''' <summary>
    ''' Returns defaultValue only when thing is Empty; if the types differ it logs the mismatch and
    ''' returns Nothing instead of the default.
    ''' </summary>
    Public Function jjc_ValOrDefault(thing As Object, defaultValue As Object, name As String) As Object
        If IsEmpty6(thing) Then
            Return defaultValue
        ElseIf VarType6(thing) <> VarType6(defaultValue) Then
            ColError("Expected type " & CStr(VarType6(defaultValue)) & " but (" & name & ") is " & CStr(VarType6(thing)))
            Return Nothing
        Else
            Return thing
        End If
    End Function

    ''' <summary>
    ''' Like jjc_ValOrDefault, but an Empty value is itself an error: it is logged and Nothing is
    ''' returned.
    ''' </summary>
    Public Function jjc_ValType(thing As Object, sampleInstance As Object, name As String) As Object
        If IsEmpty6(thing) Then
            ColError("Property (" & name & ") does not exist")
            Return Nothing
        ElseIf VarType6(thing) <> VarType6(sampleInstance) Then
            ColError("Expected type " & CStr(VarType6(sampleInstance)) & " but (" & name & ") is " & CStr(VarType6(thing)))
            Return Nothing
        Else
            Return thing
        End If
    End Function

    ''' <summary>
    ''' Every dictionary gets a share mode and an ID of the form "#series.count". For example, with
    ''' NumDictseries 2 and NumDicts 4 beforehand, the ID becomes "#2.5".
    ''' </summary>
    Public Function jjc_NewDictionary(shareMode As jjc_ShareModes) As VB6Dictionary
        Dim newDict As New VB6Dictionary
        newDict.CompareMode = Scripting.CompareMethod.TextCompare   'all keys are case insensitive

        newDict(jjC_ShareFlag) = shareMode
        jjc.NumDicts += 1
        newDict(jjc_DictID) = "#" & jjc.NumDictseries & "." & jjc.NumDicts
        jjc_NewDictionary = newDict
        If jjc.AllDictsCreated IsNot Nothing Then
            jjc.AllDictsCreated.Add(newDict)
        End If
    End Function

    ''' <summary>
    ''' Builds an indented text listing in sorted key order. A nested dictionary prints its ID and
    ''' share flag on its own line, then recurses two spaces deeper.
    ''' </summary>
    Public Function jjc_dumpDict(indent As Short, theDict As VB6Dictionary) As String
        On Error GoTo Catch1
        Dim sbResult As System.Text.StringBuilder
        sbResult = New System.Text.StringBuilder("", 500)
        Dim Keys() As Object = theDict.Keys
        Dim Items() As Object = theDict.Items
        jjc_SortKeysAndItems(Keys, Items)
        Dim i As Integer
        For i = 0 To theDict.Count - 1
            ' Metadata keys are skipped here, so only string keys are listed.
            If subscriptAsString(Keys, i) = "" Then Continue For
            If IsObject6(Items(i)) Then
                Dim subDict As VB6Dictionary
                subDict = Items(i)
                sbResult.AppendLine(Space(indent) & Keys(i) & " (dir " & subDict(jjc_DictID) & "/" & subDict(jjC_ShareFlag) & ")")
                sbResult.Append(jjc_dumpDict(indent + 2, subDict))
            Else
                sbResult.AppendLine(Space(indent) & Keys(i) & "/" & Items(i))
            End If
        Next
        jjc_dumpDict = sbResult.ToString
        Erase6(Keys)
        Erase6(Items)
        Exit Function

Catch1:
        ' Re-raises the original error number, adding how far the output had got to the message.
        Err.Raise(Err.Number, , "In jjc_dumpDict with sbResult LENGTH = " & sbResult.Length _
            & " and last chars = " & Right(sbResult.ToString, 20) & vbCrLf & Err.Description)
    End Function

    ''' <summary>
    ''' Callers use the returned Boolean to choose the subdictionary branch, while Dest receives the
    ''' item in both cases.
    ''' </summary>
    Function jjc_CopyVariantRL(ByRef Dest As Object, Src As Object) As Boolean
        'this does the same thing as Dest = Src
        'but works even if Src is Nothing. Returns True if Src is Object
        If IsObject6(Src) Then
            Dest = Src
            Return True
        Else
            Dest = Src
            Return False
        End If
    End Function

    ''' <summary>
    ''' theDict is ByRef so that a dictionary created lazily here replaces the caller's Nothing
    ''' variable. This is how the diff builds its result only when something is added.
    ''' </summary>
    Public Sub jjc_addToNewDict(ByRef theDict As VB6Dictionary, key As String, Item As Object)
        If theDict Is Nothing Then
            theDict = jjc_NewDictionary(jjc_ShareModes.unshared)
        End If
        theDict(key) = Item
    End Sub

    ''' <summary>
    ''' Values must have the same VarType. Objects are equal only when they are the same instance,
    ''' and other values are compared with "=".
    ''' </summary>
    Private Function variantsEqual(variant1 As Object, variant2 As Object) As Boolean
        variantsEqual = False
        If VarType6(variant1) = VarType6(variant2) Then
            If IsObject6(variant1) Then
                If variant1 Is variant2 Then
                    Return True
                End If
            Else
                If variant1 = variant2 Then
                    Return True
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Removes from a working copy of inThis's keys the entries that match notInThis. Scalars that
    ''' are equal are always dropped, diffType 1 drops every shared scalar key, and diffType 2 drops
    ''' keys that notInThis lacks. Example: inThis {a:1,b:2,c:3} and notInThis {a:1,b:5} give
    ''' {b:2,c:3} for type 0, {c:3} for type 1 and {b:2} for type 2.
    ''' </summary>
    Public Function jjc_DictionaryDiff(inThis As VB6Dictionary, notInThis As VB6Dictionary, diffType As Short) As VB6Dictionary
        Dim dictDiff As VB6Dictionary
        Dim subDiff As VB6Dictionary
        Dim Keys() As Object
        Dim Items() As Object
        Dim akey As String = ""
        Dim aValue As Object = Nothing
        ' Nothing means "no difference". Recursive callers rely on this to drop the key entirely.
        If inThis Is notInThis Or inThis Is Nothing Then
            Return Nothing
        End If
        If notInThis Is Nothing Then
            Return inThis
        End If
        Keys = inThis.Keys
        Items = inThis.Items
        Dim allEqual As Boolean = True
        Dim i As Integer
        For i = 0 To inThis.Count - 1
            subDiff = Nothing
            akey = subscriptAsString(Keys, i)
            ' Blanking a key with Empty excludes it from the copy pass below.
            If akey = "" Then
                Keys(i) = Empty6
            ElseIf jjc_CopyVariantRL(aValue, Items(i)) Then
                'value is a subdict: pass it down recursively
                If notInThis.Exists(akey) Then
                    subDiff = jjc_DictionaryDiff(aValue, notInThis.Item(akey), diffType)
                    If subDiff Is Nothing Then 'subdicts are equal and akey not wanted
                        Keys(i) = Empty6 'no need to look further
                        allEqual = False
                    ElseIf subDiff IsNot aValue Then 'akey has differences in a subdict
                        jjc_addToNewDict(dictDiff, akey, subDiff)
                        Keys(i) = Empty6 'no need to look further
                        allEqual = False
                    End If
                ElseIf diffType = 2 Then   'return only akeys not in other
                    Keys(i) = Empty6 'no need to look further
                    allEqual = False
                End If
            ElseIf notInThis.Exists(akey) Then
                If diffType = 1 Or variantsEqual(aValue, notInThis.Item(akey)) Then
                    allEqual = False
                    'there is a maximum match, no need to look further
                    Keys(i) = Empty6
                End If
            ElseIf diffType = 2 Then   'return only akeys not in other
                Keys(i) = Empty6 'no need to look further
                allEqual = False
            End If
        Next
        ' allEqual stays True only while no key was dropped. In that case inThis is returned
        ' unchanged, and a recursive caller recognizes this by identity and keeps the whole
        ' subdictionary.
        If allEqual Then  'akeys in both with same values
            jjc_DictionaryDiff = inThis
        Else
            ' If every key was dropped, dictDiff was never created and Nothing is returned.
            For i = 0 To UBound6(Keys)
                If Not IsEmpty6(Keys(i)) Then
                    If IsObject6(Items(i)) Then
                        'we either need a different clone that copies to all levels
                        ' unshared,  or: item could be shared  and shared
                        ' dictionaries have one level with the usual key types
                        ' (immutable) pointing to items with chosen key and sub-dict values
                        jjc_addToNewDict(dictDiff, Keys(i), jjc_CloneDict(Items(i)))
                    Else
                        jjc_addToNewDict(dictDiff, Keys(i), Items(i))
                    End If
                End If
            Next
            jjc_DictionaryDiff = dictDiff
        End If
        Erase6(Keys)
        Erase6(Items)
    End Function

    ''' <summary>
    ''' Expects the value at key to be a dictionary. When jjc_AsWritableDict has to copy a shared
    ''' subdictionary, the copy replaces the stored one so later writes reach the parent. A missing
    ''' key gets a new mutable subdictionary.
    ''' </summary>
    Public Function jjc_GetMutableSubDict(theDict As VB6Dictionary, key As String) As VB6Dictionary
        If theDict.Exists(key) Then
            Dim otherDict As VB6Dictionary = theDict(key)
            Dim newDict As VB6Dictionary = jjc_AsWritableDict(otherDict)
            If otherDict IsNot newDict Then
                theDict(key) = newDict
            End If
            Return newDict
        Else
            Dim subDict As VB6Dictionary = jjc_NewDictionary(jjc_ShareModes.mutable)
            theDict(key) = subDict
            Return subDict
        End If
    End Function
    ''' <summary>
    ''' Example: priority {a:1} and other {a:2,b:3} give a new {a:1,b:3} with matchType 0. Priority
    ''' {a:1,b:3} and other {b:3} return priority itself with matchType 1, unless priority is
    ''' mutable and other does not equal the result.
    ''' </summary>
    Public Function jjc_DictionaryUnion(priority As VB6Dictionary, other As VB6Dictionary, ByRef matchType As Short) _
                                                                                        As VB6Dictionary
        '/ matchType is composed bitwise of only these values: 1=equal to priority, 2=equal to other.
        '/ if matchtype = 3 then both are identical (may not be same instance).
        Dim dictSum As VB6Dictionary
        Dim subSum As VB6Dictionary
        Dim i As Integer
        Dim pKeys() As Object
        Dim pItems() As Object
        Dim oKeys() As Object
        Dim oItems() As Object
        Dim pkey As String = ""
        Dim subMatchType As Short
        If priority Is Nothing Then
            jjc_DictionaryUnion = jjc_CloneDict(other)
            matchType = 2 ' other is all of result
            Exit Function
        ElseIf other Is Nothing Then
            jjc_DictionaryUnion = jjc_CloneDict(priority)
            matchType = 1 'priority is all of result
            Exit Function
        ElseIf priority Is other Then
            jjc_DictionaryUnion = jjc_CloneDict(priority)
            matchType = 3
            Exit Function
        End If
        pKeys = priority.Keys
        pItems = priority.Items
        oKeys = other.Keys
        oItems = other.Items
        Dim pEqualsSum As Boolean = True
        Dim oEqualsSum As Boolean = True
        Dim oValue As Object = Nothing
        For i = 0 To UBound6(pKeys)
            pkey = subscriptAsString(pKeys, i)
            If pkey = "" Then
                pKeys(i) = Empty6
            ElseIf IsObject6(pItems(i)) Then 'we have a subdict in priority
                If other.Exists(pkey) Then
                    If jjc_CopyVariantRL(oValue, other(pkey)) Then
                        ' Subdictionaries present in both inputs are united recursively, and the
                        ' child's match bits clear the parent's flags. The merged child replaces
                        ' the pItems entry so the build pass uses it.
                        subSum = jjc_DictionaryUnion(pItems(i), oValue, subMatchType)
                        If (subMatchType And 1) = 0 Then pEqualsSum = False
                        If (subMatchType And 2) = 0 Then oEqualsSum = False
                        pItems(i) = subSum
                    Else
                        oEqualsSum = False
                    End If
                Else
                    oEqualsSum = False
                End If
            Else  'higher priority item is not a subdict
                If other.Exists(pkey) Then
                    If Not variantsEqual(pItems(i), other(pkey)) Then
                        oEqualsSum = False
                    End If
                Else
                    oEqualsSum = False
                End If
            End If
        Next
        ' Keys that priority also has, compared case-insensitively through priority.Exists, are
        ' blanked so priority's value wins and dictSum.Add never sees a duplicate. A key found
        ' only in other means priority alone cannot be the result.
        For i = 0 To UBound6(oKeys)
            If VarType6(oKeys(i)) = vbString Then
                If priority.Exists(oKeys(i)) Then
                    oKeys(i) = Empty6
                Else
                    pEqualsSum = False
                End If
            End If
        Next
        ' An input that already equals the union is returned as is, so no new dictionary is
        ' created. A mutable priority is passed over here so that other is preferred if it also
        ' matches.
        If pEqualsSum And priority(jjC_ShareFlag) <> jjc_ShareModes.mutable Then
            jjc_DictionaryUnion = priority
        ElseIf oEqualsSum Then
            jjc_DictionaryUnion = other
        ElseIf pEqualsSum Then
            jjc_DictionaryUnion = priority
        Else
            ' A fresh result clones object values, which marks them as shared rather than copying
            ' them, so the inputs and the result can hold the same subdictionaries.
            dictSum = jjc_NewDictionary(jjc_ShareModes.unshared)
            For i = 0 To UBound6(pKeys)
                If Not IsEmpty6(pKeys(i)) Then
                    If IsObject6(pItems(i)) Then 'this is another shared dictionary
                        dictSum.Add(pKeys(i), jjc_CloneDict(pItems(i)))
                    Else
                        dictSum.Add(pKeys(i), pItems(i))
                    End If
                End If
            Next
            For i = 0 To UBound6(oKeys)
                pkey = subscriptAsString(oKeys, i)
                If pkey <> "" Then
                    If IsObject6(oItems(i)) Then 'this is another shared dictionary
                        dictSum.Add(pkey, jjc_CloneDict(oItems(i)))
                    Else
                        dictSum.Add(pkey, oItems(i))
                    End If
                End If
            Next
            jjc_DictionaryUnion = dictSum
        End If
        matchType = 0
        If pEqualsSum Then matchType = matchType Or 1
        If oEqualsSum Then matchType = matchType Or 2
        Erase6(pKeys)
        Erase6(pItems)
        Erase6(oKeys)
        Erase6(oItems)
    End Function

    ''' <summary>
    ''' Writes into destDict in place. Subdictionaries present on both sides are merged recursively
    ''' into a writable version of dest's child. Scalars overwrite existing dest values only when
    ''' srcPriority is True.
    ''' </summary>
    Public Sub jjc_MergeIntoDictionary(destDict As VB6Dictionary, srcDict As VB6Dictionary, srcPriority As Boolean)
        Dim smallI As Integer
        Dim aVal As Object = Nothing
        Dim Keys() As Object
        Dim Items() As Object
        Dim akey As String = ""
        ' The error is only logged; the merge still goes ahead.
        If destDict(jjC_ShareFlag) <> jjc_ShareModes.mutable Then
            ColError("Attempt to merge into non-mutable dictionary")
        End If
        Keys = srcDict.Keys
        Items = srcDict.Items
        For smallI = 0 To srcDict.Count - 1
            akey = subscriptAsString(Keys, smallI)
            If akey <> "" Then
                If jjc_CopyVariantRL(aVal, Items(smallI)) Then
                    'value is a subdict
                    If destDict.Exists(akey) Then
                        'akey exists in both
                        jjc_MergeIntoDictionary(jjc_GetMutableSubDict(destDict, akey), aVal, srcPriority)
                    Else
                        'dests doesn't have akey, copy the src val (even if !srcPriority)
                        destDict(akey) = jjc_CloneDict(aVal)
                    End If
                ElseIf srcPriority Then
                    'copy since src has priority even is akey exists in dest
                    destDict(akey) = aVal
                ElseIf Not destDict.Exists(akey) Then
                    'dest has priority for both existing and non-existing akeys
                    destDict(akey) = aVal
                End If
            End If
        Next
        Erase6(Keys)
        Erase6(Items)
    End Sub

    ''' <summary>
    ''' Each string key becomes one self-delimiting record, typed by a prefix: "*" for a nested
    ''' dictionary serialized recursively, "%" for an Integer and "$" for an escaped string. Values
    ''' of other types produce no record.
    ''' </summary>
    Public Function jjc_DictToStringOldStyle(srcDict As VB6Dictionary) As String
        Dim sbResult As System.Text.StringBuilder
        sbResult = New System.Text.StringBuilder("", 500)
        Dim i As Integer
        Dim valsofar() As String
        ReDim valsofar(0 To srcDict.Count - 1)
        'Make a copy of the keys and values so adding more won't disturb them
        Dim Keys() As Object = srcDict.Keys
        Dim Items() As Object = srcDict.Items
        Dim akey As String = ""
        Dim aValue As Object = Nothing
        On Error GoTo Catch1 'can't use Resume
        For i = 0 To srcDict.Count - 1
            akey = subscriptAsString(Keys, i)
            If akey <> "" Then
                If jjc_CopyVariantRL(aValue, Items(i)) Then
                    valsofar(i) = jjc_keyValPairOldStyle(akey, "*" & jjc_DictToStringOldStyle(aValue))
                ElseIf VarType6(aValue) = vbInteger Then
                    valsofar(i) = jjc_keyValPairOldStyle(akey, "%" & aValue)
                ElseIf VarType6(aValue) = vbString Then
                    valsofar(i) = jjc_keyValPairOldStyle(akey, "$" & stringToBlob(CStr(aValue)))
                End If
            End If
        Next
        ' Records are joined in the dictionary's key order; skipped slots contribute nothing.
        For i = 0 To srcDict.Count - 1
            sbResult.Append(valsofar(i))
        Next
        jjc_DictToStringOldStyle = sbResult.ToString
        Erase6(valsofar)
        Erase6(Keys)
        Erase6(Items)
        Exit Function

Catch1:
        Err.Raise(Err.Number, , "In jjc_DictToStringOldStyle with LENGTH = " & sbResult.Length + Len6(valsofar(i)) _
                  & " and i = " & i & " count = " & srcDict.Count & vbCrLf & Err.Description)
    End Function

    ''' <summary>
    ''' Parses the output of jjc_DictToStringOldStyle. A cached dictionary for the same string is
    ''' returned only after it has been marked as shared. A cached mutable dictionary may have
    ''' changed since it was cached, so it is evicted and the string is parsed again.
    ''' </summary>
    Public Function jjc_StringToDict(st As String, cache As VB6Dictionary) As VB6Dictionary
        Dim tlen As Integer
        Dim eq As Integer
        Dim sc As Integer
        Dim bsc As Integer
        Dim sval As String = ""
        Dim key As String = ""
        If cache IsNot Nothing Then
            If cache.Exists(st) Then
                Dim cachedDict As VB6Dictionary = cache.Item(st)
                If cachedDict(jjC_ShareFlag) = jjc_ShareModes.sharedimmutable Then
                    Return cachedDict
                ElseIf cachedDict(jjC_ShareFlag) = jjc_ShareModes.unshared Then
                    jjc_MarkDictAsShared(cachedDict)
                    Return cachedDict
                Else
                    cache.Remove(st)
                End If
            End If
        End If
        Dim newDict As VB6Dictionary = jjc_NewDictionary(jjc_ShareModes.unshared)
        ' The nested serialization is stored with a leading "*", which is stripped before records
        ' are read.
        If Left(st, 1) = "*" Then st = Mid(st, 2)
        bsc = 1
        Do While bsc < Len6(st) - 2
            ' Val reads the leading digits of a record as its total length, and a length of 0 ends
            ' parsing.
            tlen = Val(Mid(st, bsc, 8))
            If tlen = 0 Then
                Exit Do
            End If
            sc = InStr(bsc, st, "{")
            ' eq points at the type prefix just after the first "=". Example "7{k=%5}": sc=2 and
            ' eq=5, so the key is "k", the prefix is "%", sval is "5", and the next record starts
            ' at bsc=8.
            eq = InStr(bsc, st, "=") + 1
            key = blobToString(Mid(st, sc + 1, eq - sc - 2))
            sval = Mid(st, eq + 1, bsc + tlen - eq - 2)
            Select Case Mid(st, eq, 1)
                Case "*"
                    Dim subDict As VB6Dictionary = jjc_StringToDict(sval, cache)
                    ' Nested results are cached under their own text only when shorter than 10000
                    ' characters. They are cached as unshared and become shared on their first
                    ' cache hit.
                    If cache IsNot Nothing And Len6(sval) < 10000 Then cache(sval) = subDict
                    newDict(key) = subDict
                Case "$"
                    newDict(key) = blobToString(sval)
                Case "%"
                    newDict(key) = CInt(Val(sval))
            End Select
            bsc = bsc + tlen
        Loop
        Return newDict
    End Function

    ''' <summary>
    ''' Produces "&lt;n&gt;{key=value}", where n is the record's total length including n's own
    ''' digits, so the reader can jump from record to record.
    ''' </summary>
    Private Function jjc_keyValPairOldStyle(key As String, value As String) As String
        Dim sbRes1 As New System.Text.StringBuilder("", 60)
        On Error GoTo Catch1
        ' The key is escaped, so "=" never appears inside a key and the reader's first "="
        ' after the prefix ends the key.
        sbRes1.Append("{" & stringToBlob(key) & "=" & value & "}")
        '       ^^^^^^^ necassary if total string >= 10,000 chars
        Dim sbRes2 As New System.Text.StringBuilder("", sbRes1.Length + 5)
        Dim sbRes3 As New System.Text.StringBuilder("", sbRes1.Length + 5)
        sbRes2.Append(CStr(sbRes1.Length + 1) & sbRes1.ToString)
        ' Repeats until prefixing the current length no longer changes it. Example: a 9-character
        ' body first gets "10" (11 characters), then "11" (still 11), and the loop stops.
        Do
            sbRes3.Clear()
            sbRes3.Append(sbRes2.Length)
            sbRes3.Append(sbRes1.ToString)
            If sbRes2.Length = sbRes3.Length Then
                Exit Do
            End If
            sbRes2.Clear()
            sbRes2.Append(sbRes3.ToString)
        Loop
        Return sbRes3.ToString
Catch1:
        Err.Raise(Err.Number, , "In jjc_keyValPairOldStyle; sbRes3.length = " & sbRes3.Length & vbCrLf _
              & Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Turns an unshared dictionary and its unshared subdictionaries into shared-immutable ones, so
    ''' later writers have to copy them. A mutable dictionary is only reported as an error.
    ''' </summary>
    Public Sub jjc_MarkDictAsShared(src As VB6Dictionary)
        'this is correct in that it doesn't
        'remove sharedImmutable flags and it won't convert
        'unshared subdict of mutable dict (such as after CopyVariantRL)
        Dim K() As Object, I() As Object
        Dim Share As Integer
        If Not src(jjC_ShareFlag).Equals("") Then
            Share = src(jjC_ShareFlag)
        End If

        If Share = jjc_ShareModes.unshared Then
            K = src.Keys
            I = src.Items
            ' Share is reused as the loop index here; the flag has already been tested, and it is
            ' set directly afterwards.
            For Share = 0 To src.Count - 1
                If subscriptAsString(K, Share) <> "" Then
                    If IsObject6(I(Share)) Then
                        'note: this is AFTER conversion of unshared, no need to recurse for sharedImmutable,
                        'but the algorightm does no harm
                        If TypeOf I(Share) Is VB6Dictionary Then
                            jjc_MarkDictAsShared(I(Share))
                        End If
                    End If
                End If
            Next
            src(jjC_ShareFlag) = jjc_ShareModes.sharedimmutable
        ElseIf Share = jjc_ShareModes.sharedimmutable Then
            Erase6(K)
            Erase6(I)
            Exit Sub
        Else
            'nested flag bits > 0 was mutable. That's an error
            ColError("subDict of unshared dict was mutable")
        End If
        Erase6(K)
        Erase6(I)
    End Sub

    ''' <summary>
    ''' Cloning is by reference for unshared and shared dictionaries: the unshared one is marked
    ''' shared first, then the same instance is returned. Only a mutable source is copied, into a
    ''' new unshared dictionary whose subdictionaries are cloned in the same way. Object values that
    ''' are not dictionaries are left out of the copy.
    ''' </summary>
    Public Function jjc_CloneDict(src As VB6Dictionary) As VB6Dictionary
        Dim Share As Integer
        Dim K() As Object, I() As Object
        If src Is Nothing Then
            ' For Nothing, a bare dictionary with no share flag or ID is returned.
            jjc_CloneDict = New VB6Dictionary
            Exit Function
        End If
        If Not src(jjC_ShareFlag).Equals("") Then
            Share = src(jjC_ShareFlag)
        End If
        If Share = jjc_ShareModes.unshared Then
            jjc_MarkDictAsShared(src)
            jjc_CloneDict = src
        ElseIf Share = jjc_ShareModes.sharedimmutable Then
            jjc_CloneDict = src
        Else
            K = src.Keys
            I = src.Items
            Dim NewOne As VB6Dictionary = jjc_NewDictionary(jjc_ShareModes.unshared)
            For Share = 0 To src.Count - 1
                If Not subscriptAsString(K, Share) = "" Then
                    If IsObject6(I(Share)) Then
                        If TypeOf I(Share) Is VB6Dictionary Then
                            Dim subDict As VB6Dictionary
                            subDict = I(Share)
                            NewOne(K(Share)) = jjc_CloneDict(subDict)
                        End If
                    Else
                        NewOne(K(Share)) = I(Share)
                    End If
                End If
            Next
            jjc_CloneDict = NewOne
        End If
        Erase6(K)
        Erase6(I)
    End Function

    ''' <summary>
    ''' An unshared dictionary is switched to mutable in place, and a mutable one is returned as is.
    ''' A shared one is copied one level deep into a new mutable dictionary, so its subdictionaries
    ''' stay shared until jjc_GetMutableSubDict copies them.
    ''' </summary>
    Public Function jjc_AsWritableDict(src As VB6Dictionary) As VB6Dictionary
        '/ returns mutable copy of dictionary for UPSERT_VARIANT and subdict of mutable only
        Dim Res As VB6Dictionary
        Dim Share As Short
        Dim I As Integer
        Dim K() As Object, V() As Object
        If Not src(jjC_ShareFlag).Equals("") Then Share = src(jjC_ShareFlag)
        If Share = jjc_ShareModes.unshared Then
            src(jjC_ShareFlag) = jjc_ShareModes.mutable
            jjc_AsWritableDict = src
        ElseIf Share = jjc_ShareModes.mutable Then
            jjc_AsWritableDict = src
        Else
            K = src.Keys
            V = src.Items
            Res = jjc_NewDictionary(jjc_ShareModes.mutable)
            For I = 0 To src.Count - 1
                If subscriptAsString(K, I) <> "" Then
                    If Not IsObject6(V(I)) Then
                        Res(K(I)) = V(I)
                    Else
                        Res(K(I)) = V(I)
                    End If
                End If
            Next
            jjc_AsWritableDict = Res
        End If
        Erase6(K)
        Erase6(V)
    End Function

    ''' <summary>
    ''' Returns "" for non-string keys, which covers the metadata keys and the slots blanked with
    ''' Empty by the diff and union.
    ''' </summary>
    Private Function subscriptAsString(ByVal arr() As Object, ByVal Index As Integer) As String
        If VarType6(arr(Index)) = vbString Then
            subscriptAsString = arr(Index)
        Else
            subscriptAsString = ""
        End If
    End Function

    ''' <summary>
    ''' Applies one permutation to both arrays, so each item stays paired with its key after
    ''' sorting.
    ''' </summary>
    Public Sub jjc_SortKeysAndItems(ByRef Keys() As Object, ByRef Items() As Object)
        Dim perm() As Integer
        perm = GetPermutation(Keys)
        Keys = Permute(Keys, perm)
        Items = Permute(Items, perm)
        Erase6(perm)
    End Sub

    ''' <summary>
    ''' "~" is escaped first so the "~" introduced by the later replacements is not escaped a second
    ''' time. Escaping "=" keeps the parser's first "=" at the end of the key.
    ''' </summary>
    Private Function stringToBlob(st As String) As String
        st = Replace(st, "~", "~>")
        st = Replace(st, "|", "~<")
        st = Replace(st, "=", "~}")
        stringToBlob = st
    End Function
    Private Function blobToString(st As String) As String
        Dim eq As Integer
        Do
            eq = InStr(eq + 1, st, "~")
            If eq = 0 Or eq = Len6(st) Then Exit Do
            ' Each "~" plus the next character becomes that character's code XOR 64: ">" gives
            ' "~", "<" gives "|" and "}" gives "=". The search resumes past the decoded character,
            ' so a decoded "~" is not decoded again, and a trailing "~" is left as it is.
            st = Left(st, eq - 1) & Chr(Asc(Mid(st, eq + 1, 1)) Xor 64) & Mid(st, eq + 2)
        Loop
        blobToString = st
    End Function

End Module
