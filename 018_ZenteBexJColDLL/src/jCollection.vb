Imports System.Runtime.InteropServices
Imports DorteTia.VB6Library

''' <summary>
''' ProgId and VB6Object fix the COM-visible name "JColDLL.jCollection". Late-bound clients
''' create the object by this string, so renaming it breaks them.
''' </summary>
<ProgId("JColDLL.jCollection")>
<VB6Object("JColDLL.jCollection")>
Public Class jCollection
    '//
    '// Representations of a collection:
    '//
    '//  Initial declaration (no file reference yet):
    '//
    '//      myParent              = [something]   // am I a child or top-level?
    '//      myRef                 = nothing       // my collection
    '//      bindingAncestor       = nothing       // my binding ancestor
    '//
    '//  Child-level nothing-bound (file not loaded):
    '//
    '//      myParent              = [something]   // am I a child or top-level?
    '//      myRef                 = nothing       // my collection
    '//      bindingAncestor       = [something]   // my binding ancestor
    '//
    '//  Child-level bound node (loaded, known LMC):
    '//
    '//      myParent              = [something]   // am I a child or top-level?
    '//      myRef                 = [dictionary]  // my collection
    '//      bindingAncestor       = [something]   // my binding ancestor
    '//
    '//  Child-level bound leaf (loaded, known LMC):
    '//
    '//      myParent              = [something]   // am I a child or top-level?
    '//      myRef                 = nothing       // my collection
    '//      bindingAncestor       = [something]   // my binding ancestor
    '//
    '//  Top-level client-owned collection bound or not:
    '//
    '//      myParent              = nothing       // am I a child or top-level?
    '//      myRef                 = [dictionary]  // my collection
    '//      bindingAncestor       = nothing       // my binding ancestor
    '//
    '// The preferred way of accessing values in a jCollection
    '// ------------------------------------------------------
    '// v = MyCollection.Find("Path.To.Value").value
    '//
    '// if no path - use Find()
    '// if path - use st/i explicitly
    '// "_" is treated as a regular character in jColPaths.
    '// "." is the delimeter in jColPaths
    '// "!" is the 'immediate child of' indicator in jColPaths.
    '//

    '// ==========================================================
    '//   Public functions
    '// ==========================================================

    '//==========================================================
    '// Value access. Good for long paths.
    '//==========================================================

    Public Property st As String  ' Type 4
        Get
            st = jjc_ValType(value, "", LongName)
        End Get
        Set(value As String)
            Me.value = value               ' string
        End Set
    End Property
    Public Function sst(ByVal st As String) As String
        Return jjc_ValOrDefault(value, st, LongName)
    End Function

    Public Property i As Integer
        Get
            i = jjc_ValType(value, 0, LongName)
        End Get
        Set(value As Integer)
            Me.value = value
        End Set
    End Property

    Public Function ii(Optional ByVal i As Integer = 0) As Integer
        Return jjc_ValOrDefault(value, i, LongName)
    End Function

    '//==========================================================
    '// Value access. Good for single values.
    '//==========================================================

    ' Access values
    Public Function Find(ByVal path As String) As jCollection
        ' i is an Object, so the first "i + 1" treats the unset value as 0. This makes i count
        ' parts from 1, which the isLast test relies on.
        Dim parts() As String, theChild As Object, traversing As Object, i As Object, isLast As Object
        parts = path.Split("."c)
        theChild = Nothing ' jCollection
        traversing = True ' the state of being viable
        For Each v As String In parts
            i = i + 1
            ' Only the first path part is looked up at this level. Each later part is looked
            ' up in the child found so far. Example: for "a.b.c", "a" is checked here, then
            ' "b" in a, then "c" in b.
            If traversing AndAlso Contains(v) Then
                theChild = Me(v)
                traversing = False
            Else
                If (Not traversing) AndAlso theChild.Contains(v) Then
                    ' Each step builds a fresh unbound child through qi, so Find never binds
                    ' or creates anything.
                    theChild = theChild.qi(v)
                Else
                    Find = Nothing
                    Exit Function
                End If
            End If

            ' A scalar in the middle of a path ends the search. If "a.b" holds a string,
            ' "a.b.c" returns Nothing.
            isLast = (i = parts.Length)
            If (Not isLast) AndAlso theChild.value.GetType Is GetType(Integer) Then
                Find = Nothing
                Exit Function
            End If
            If (Not isLast) AndAlso theChild.value.GetType Is GetType(String) Then
                Find = Nothing
                Exit Function
            End If
        Next
        ' If any part is missing, Find returns Nothing rather than raising an error.
        Find = theChild
    End Function

    Public Function FindFirst(Of T)(ByVal path As String) As T
        Dim o As Object, e As Object
        o = Find(path)
        e = o IsNot Nothing
        ' When the path resolves and T is Integer or String, the child's stored value is
        ' returned instead of the jCollection.
        If e AndAlso (o.GetType Is GetType(jCollection) AndAlso GetType(T) = GetType(Integer)) Then
            FindFirst = CType(o.value, T)
        ElseIf e AndAlso (o.GetType Is GetType(jCollection) AndAlso GetType(T) = GetType(String)) Then
            FindFirst = CType(o.value, T)
        Else
            FindFirst = CType(o, T)
        End If
    End Function

    Public Function FindFirst(Of T)(ByVal path As String, ByVal [default] As T) As T
        ' Any T other than Integer or String throws. [default] is used whenever the lookup
        ' yields Nothing.
        If GetType(T) = GetType(Integer) Then
            Return CType(If(FindFirst(Of jCollection)(path)?.value, CType([default], Object)), T)
        ElseIf GetType(T) = GetType(String) Then
            Return CType(If(FindFirst(Of String)(path), CType([default], Object)), T)
        Else
            Throw New Exception("Unsupported type.")
        End If
    End Function

    ''' <summary>
    ''' Returns False when the path does not already exist. SetFirst writes only existing
    ''' Integer or String targets and never creates keys.
    ''' </summary>
    Public Function SetFirst(Of T)(ByVal path As String, ByVal val As T) As Boolean
        Dim o As Object, e As Object
        o = Find(path)
        e = o IsNot Nothing
        If e AndAlso (o.GetType Is GetType(jCollection) AndAlso GetType(T) = GetType(Integer)) Then
            o.i = val
            SetFirst = True
        ElseIf e AndAlso (o.GetType Is GetType(jCollection) AndAlso GetType(T) = GetType(String)) Then
            o.st = val
            SetFirst = True
        Else
            SetFirst = False
        End If
    End Function

    '//==========================================================
    ' Add a name and value.
    '//==========================================================

    Public Sub AddInt(ByVal key As String, ByVal value As Integer)
        setChildValue(key, value)
    End Sub

    Public Sub AddString(ByVal key As String, ByVal value As String)
        setChildValue(key, value)
    End Sub

    '//==========================================================
    ' Add another collection to me
    '//==========================================================

    '//----------------------------------------------------------------------
    '// Add a list to the collection. If the target already exists,
    '// then union the two lists, overwriting the original items
    '// if there is a conflict.
    '//----------------------------------------------------------------------
    Public Sub AddList(ByVal key As String, ByVal theList As jCollection)
        Dim curKey As VB6Dictionary, outKey As VB6Dictionary, writable As Short
        ' bindWrite runs before the Nothing check, so even a Nothing list binds this node, and
        ' its ancestors, for writing.
        curKey = bindWrite()
        If theList Is Nothing Then Return
        If curKey.Exists(key) Then
            ' writable is reset to 0 before every union. A nonzero value afterwards causes the
            ' union result to go through jjc_CloneDict before it is stored.
            writable = 0
            outKey = jjc_DictionaryUnion(theList.bindRead(), curKey(key), writable)
            If writable Then
                outKey = jjc_CloneDict(outKey)
            End If
            curKey(key) = outKey
        Else
            ' A new key stores the result of jjc_CloneDict, not theList's own dictionary.
            curKey.Add(key, jjc_CloneDict(theList.bindRead()))
        End If
    End Sub

    '//==========================================================
    ' Info about a collection
    '//==========================================================

    ' Return true if the item exists at this level
    Public Function Contains(ByVal key As String) As Boolean
        Dim refDict As VB6Dictionary
        ' peekBindRead is used so that asking whether a key exists never binds this node.
        refDict = peekBindRead()
        If refDict Is Nothing Then
            Contains = False
        Else
            Contains = refDict.Exists(key)
        End If
    End Function

    '// Return the number of items at this level.
    '// NOTE: Originally implemented to return the total number of items in a tree.
    Public Function Count() As Integer
        Dim keys() As Object, i As Integer, limit As Integer, cnt As Integer
        Dim dict As VB6Dictionary
        dict = peekBindRead()
        If dict Is Nothing Then
            Count = 0
        Else
            cnt = 0
            keys = dict.Keys()
            ' For an empty dictionary UBound6 is -1 and the loop does not run.
            limit = VB6ArrayMethods.UBound6(keys, 1)
            For i = 0 To limit
                ' Only string keys count. Dictionaries also hold numeric keys (dictName reads
                ' 3.0F, vs reads 1.0F), and these are excluded here and in GenEnumerator.
                If VB6Methods.VarType6(keys(i)) = vbString Then cnt = cnt + 1
            Next
            Count = cnt
        End If
        VB6ArrayMethods.Erase6(keys)
    End Function

    ' Return name of this collection or this item
    Public ReadOnly Property name As String
        Get
            name = myName
        End Get
    End Property

    '===
    ' This routine should be deprecated...
    ' Legacy code dumped the existing collection's top node to a string
    Public Function dumpString() As String
        Dim dict As VB6Dictionary
        dict = peekBindRead()
        If dict Is Nothing Then
            dumpString = ""
        Else
            dumpString = jjc_DictToStringOldStyle(dict)
        End If
    End Function

    Public ReadOnly Property dictName As String
        Get
            If myRef Is Nothing Then
                ' The unbound branch uses peekBindRead so that asking for a name never binds.
                If peekBindRead() Is Nothing Then
                    dictName = "(nothing)"
                Else
                    ' Key 3.0F holds the dictionary's name.
                    dictName = "(unbound:" & peekBindRead()(jjc_DictID) & ")"
                End If
            Else
                dictName = myRef(jjc_DictID)
            End If
        End Get
    End Property

    Public ReadOnly Property LongName As String
        Get
            ' A child's name is built from its parent's, joined with "!". Example: "{d}!a!b"
            ' for child b of child a of the top dictionary d. A top-level collection with no
            ' dictionary yields Nothing.
            If myParent IsNot Nothing Then
                LongName = myParent.LongName & "!" & myName
            ElseIf myRef IsNot Nothing Then
                LongName = "{" & dictName & "}"
            End If
        End Get
    End Property

    ' Child accessor by name
    <DispId(0)>
    Default Public ReadOnly Property qi(<[Optional], DefaultParameterValue("")> ByVal str As String) As jCollection
        Get
            ' Every access returns a new, unbound object. Two calls with the same name give
            ' distinct objects that share data only through the tree, and nothing is added to
            ' the dictionary until a write binds.
            Dim child As New jCollection()
            child.InitChild(Me, str)
            qi = child
        End Get
    End Property

    ' Dump this collection with binding information
    Public Function vs(Optional ByVal indent As Short = 0) As String
        Dim bindInfo As String = ""
        If VB6VariantMethods.IsEmpty6(indent) Then
            indent = 0
        End If
        ' bindRead is used here, so dumping a node binds it for reading as a side effect. "WB"
        ' appears when bindingAncestor is Nothing.
        Dim dict As VB6Dictionary = bindRead()
        If dict Is Nothing Then
            vs = Space(indent) & "???" & vbCrLf
        Else
            If bindingAncestor Is Nothing Then
                bindInfo = "WB"
            Else
                bindInfo = "(" & bindingAncestor.LongName & "/" & bindingAncestor.dictName & ")"
            End If
            vs = Space(indent) & LongName & " (dict " & dictName & "/" & dict(jjC_ShareFlag) & "/" & bindInfo & "):" & vbCrLf & jjc_dumpDict(CShort(indent + 2), dict)
        End If
    End Function

    Public ReadOnly Property Nodes As Collection
        Get
            ' Nodes are items holding objects; leaves are all other items.
            Return GenEnumerator(True, False)
        End Get
    End Property

    Public ReadOnly Property Leaves As Collection
        Get
            Return GenEnumerator(False, True)
        End Get
    End Property

    Public ReadOnly Property NodesAndLeaves As Collection
        Get
            Return GenEnumerator(True, True)
        End Get
    End Property

    ' Return a detached, writable copy of this collection
    Public Function clone() As jCollection
        Dim copy As New jCollection()
        Dim dict As VB6Dictionary = bindRead()
        ' The copy has no parent, so it is top-level and later writes do not reach this tree.
        copy.InitDetached(jjc_AsWritableDict(jjc_CloneDict(dict)))
        Return copy
    End Function

    ' Remove a named item at this level
    Public Sub removeName(ByVal key As String)
        ' bindWrite runs even if the key is absent, so removing a missing name still creates
        ' this branch in the parent chain.
        Dim dict As VB6Dictionary = bindWrite()
        If dict.Exists(key) Then
            dict.Remove(key)
        End If
    End Sub

    ' Remove this collection from its parent and unbind it
    Public Sub ZAP()
        If myParent IsNot Nothing Then
            ' Removing the entry binds the parent for writing.
            Dim parentDict As VB6Dictionary = myParent.bindWrite()
            If parentDict.Exists(myName) Then
                parentDict.Remove(myName)
            End If
        End If
        ' myParent and myName are kept. Later reads look myName up in the parent again and
        ' find nothing unless it is re-added.
        myRef = Nothing
        bindingAncestor = Nothing
    End Sub

    '//==========================================================
    ' Prepare collection for operations below this, probably
    '//==========================================================
    Public Function mk() As jCollection
        ' Forces the branch into existence along the parent chain and returns Me, so calls can
        ' chain, e.g. c("a").mk().
        bindWrite()
        mk = Me
    End Function

    '//==========================================================
    ' Other functions
    '//==========================================================

    Public Sub importString(ByVal st As String, Optional ByRef cache As VB6Dictionary = Nothing)
        Dim incoming As VB6Dictionary
        If cache Is Nothing Then
            ' cache is ByRef. A cache created here is handed back to the caller and can be
            ' reused on the next import.
            cache = New VB6Dictionary()
        End If
        ' Import is supposed to make the current collection like the
        ' st is pointing to.  There's two cases:
        If Left(st, 1) = "*" Then
            ' A single leading "*" is dropped before parsing.
            st = Mid(st, 2)
        End If
        ' First case - if I'm top-level, create a new collection.
        If myParent Is Nothing Then
            ' A top-level collection replaces its whole dictionary instead of merging.
            InitDetached(jjc_AsWritableDict(jjc_StringToDict(st, cache)))
        Else
            incoming = jjc_StringToDict(st, cache)
            If bindRead() Is Nothing Then
                ' A child with no existing dictionary installs the parsed one under its name
                ' in the parent. An existing one is merged, passing True.
                myParent.bindWrite()(myName) = jjc_AsWritableDict(incoming)
            Else
                jjc_MergeIntoDictionary(bindWrite(), incoming, True)
            End If
        End If
    End Sub

    '//==========================================================
    ' value - get and set value here - used as Find(path).value
    ' prefer use of st/i properties
    '//==========================================================

    '//==========================================================
    ' Return value if item is pointing at a node and exists as a child
    ' object. Otherwise return true and do not write variant.
    '// This is a utility function for implementing the IDispatch. Scalar values.
    '//==========================================================
    Public Property value() As Object
        Get
            If myParent Is Nothing Then
                ColError("Can't get value at top level")
            Else
                ' Reads through the parent's peekBindRead, so getting a value never binds. A
                ' missing key or unbound parent yields Empty.
                myParent.getChildValue(myName, value)
            End If
        End Get
        Set(ByVal Value As Object)
            If myParent Is Nothing Then
                ColError("Can't set value at top level")
                Exit Property
            End If
            ' Writing binds the parent and every ancestor for writing.
            myParent.setChildValue(myName, Value)
        End Set
    End Property

    '//==========================================================
    ' Private and local
    '//==========================================================

    Public Sub getChildValue(ByVal key As String, ByRef value As Object)
        Dim whichDict As VB6Dictionary
        whichDict = peekBindRead()
        If whichDict Is Nothing Then
            value = VB6VariantMethods.Empty6  ' Return empty variant
        Else
            If whichDict.Exists(key) Then
                Call jjc_CopyVariantRL(value, whichDict(key))
            Else
                value = VB6VariantMethods.Empty6
            End If
        End If
    End Sub

    '//==========================================================
    ' Remember value and whether it was last modified or not.
    '//==========================================================
    Public Sub setChildValue(ByVal key As String, ByVal v As Object)
        ' Overwrites any existing item under key, whether a scalar or a sub-dictionary.
        bindWrite()(key) = v
    End Sub

    '// Does not bind, ever
    Public Function peekSubRead(ByVal key As String) As VB6Dictionary
        Dim refDict As VB6Dictionary
        refDict = peekBindRead()
        If refDict Is Nothing Then
            peekSubRead = Nothing
        ElseIf refDict.Exists(key) Then
            peekSubRead = refDict(key)
        Else
            peekSubRead = Nothing
        End If
    End Function

    '//----------------------------------------------------------------------
    '// Get Sub-Dictionary as Read-Access.
    '//----------------------------------------------------------------------
    ' Returns a read-only copy of the dictionary keyed by the key provided,
    '   or nothing.
    Public Function subRead(ByVal key As String) As VB6Dictionary
        Dim imptDict As VB6Dictionary
        imptDict = bindRead()
        If imptDict Is Nothing Then
            subRead = Nothing
        ElseIf imptDict.Exists(key) Then
            ' Unlike peekSubRead, this binds this node for reading first.
            subRead = imptDict(key)
        Else
            subRead = Nothing
        End If
    End Function

    '// Note - we will never get a "mutable" bind to sub dict - which is desired.

    Public Function subWrite(ByVal key As String) As VB6Dictionary
        ' Going through bindWrite means the parent chain is write-bound before the
        ' sub-dictionary is fetched.
        subWrite = jjc_GetMutableSubDict(bindWrite(), key)
    End Function

    Public Sub InitDetached(ByVal newRef As VB6Dictionary)
        myParent = Nothing
        myName = ""
        myRef = newRef
        bindingAncestor = Nothing
    End Sub

    Public Sub InitChild(ByVal parent As jCollection, ByVal name As String)
        myParent = parent
        myName = name
        myRef = Nothing
        bindingAncestor = Nothing
    End Sub

    Public Function GenEnumerator(ByVal nodes As Boolean, ByVal leaves As Boolean) As Collection
        Dim tRef As VB6Dictionary, c As jCollection, ci As Short
        Dim tCol As New Collection, tKeys() As Object, items() As Object, thisName As String
        thisName = ""
        tRef = bindRead()
        If tRef Is Nothing Then Return tCol
        ' tKeys and items are read from the same dictionary so they stay paired by index; ci
        ' must index both.
        tKeys = tRef.Keys()
        items = tRef.Items()
        For ci = 0 To tRef.Count - 1
            If VB6VariantMethods.IsObject6(items(ci)) Then
                If nodes Then
                    If VB6Methods.VarType6(tKeys(ci)) = vbString Then
                        c = New jCollection()
                        thisName = tKeys(ci)
                        ' Children are returned unbound, so they read their data only when
                        ' first used.
                        c.InitChild(Me, thisName)
                        tCol.Add(c)
                    End If
                End If
            Else
                If leaves Then
                    If VB6Methods.VarType6(tKeys(ci)) = vbString Then
                        c = New jCollection()
                        thisName = tKeys(ci)
                        c.InitChild(Me, thisName)
                        tCol.Add(c)
                    End If
                End If
            End If
        Next
        GenEnumerator = tCol
        VB6ArrayMethods.Erase6(tKeys)
        VB6ArrayMethods.Erase6(items)
    End Function

    Private myRef As VB6Dictionary
    Public bindingAncestor As jCollection
    Private myParent As jCollection
    Private myName As String = ""
    ''' <summary>
    ''' Setting this False would let a read-bound node whose ancestor is its own binding
    ''' ancestor return its cached myRef instead of re-reading through its parent.
    ''' </summary>
    Private Const DisableReadBinding As Boolean = True

    '// Get dictionary to read
    '// A: mid-level node which is itself un-bound
    '//   UNBOUND - don't want to bind, but want to know if valid
    '//   (currently myname is not defined)
    '// CE: read a child of an unbound node
    '//   For-each example when read on demand is implemented.
    '// C: read a child of a dictionary reference will get you an unbound node
    '// B: top node - always an existing collection (might be empty dict(1))
    '//   BOUND OR UNBOUND - only want existing value.
    Public Function peekBindRead() As VB6Dictionary
        If myRef Is Nothing Then
            If myParent IsNot Nothing Then
                peekBindRead = myParent.peekSubRead(myName)
            End If
        ElseIf (bindingAncestor IsNot Nothing) AndAlso (DisableReadBinding Or Not (bindingAncestor.bindingAncestor Is bindingAncestor)) Then
            ' bindRead sets bindingAncestor only in the branch where myParent exists, so
            ' myParent is set whenever this line is reached that way.
            peekBindRead = myParent.peekSubRead(myName)
        Else
            ' UH-OH - something else is sharing a branch of this tree - ignore the change from above.
            '  Usually, this candidate will have been fully bound at some point before.
            ' CE: This can not be nothing-bound, it would have bound and copied/referenced parents.
            ' B: Does not occur for top node.
            peekBindRead = myRef
        End If
    End Function

    '// Get dictionary to read (and make sure that it is right).
    '// A: mid-level node which is itself un-bound (or moved tree)
    '// CE: read a child of an unbound node (or changed immediate parent tree)
    '// For-each example when read on demand is implemented.
    '// C: read a child of a dictionary reference will get you an unbound node
    '// B: top node - always an existing collection (might be empty dict(1))
    Public Function bindRead() As VB6Dictionary
        If myRef Is Nothing Then
            If myParent IsNot Nothing Then
                ' NOTE: this can not be nothing-bound, it would have bound and returned/referenced copy of parents.
                myRef = myParent.subRead(myName)
                ' A node under a write-bound or top-level parent becomes its own binding
                ' ancestor. Deeper nodes inherit their parent's. A non-Nothing bindingAncestor
                ' is what marks myRef as a read view.
                If myParent.bindingAncestor Is Nothing Then
                    bindingAncestor = Me
                Else
                    bindingAncestor = myParent.bindingAncestor
                End If
            End If
        ElseIf (bindingAncestor IsNot Nothing) AndAlso (DisableReadBinding Or Not (bindingAncestor.bindingAncestor Is bindingAncestor)) Then
            ' UH-OH - something else is sharing a branch of this tree - ignore the change from above.
            ' Usually, this candidate will have been fully bound at some point before.
            ' NOTE: this can not be nothing-bound, it would have bound and returned/referenced copy of parents.
            ' Also, does not apply to top node.
            myRef = myParent.subRead(myName)
            If myParent.bindingAncestor Is Nothing Then
                bindingAncestor = Me
            Else
                bindingAncestor = myParent.bindingAncestor
            End If
        End If
        bindRead = myRef
    End Function

    '// A.  myref = nothing, parent = something.
    '// B.  myref = nothing, parent = nothing - never.
    '// C.  myref = something, parent = nothing.
    '// CE.  myref = something, parent = something - never.
    Public Function bindWrite() As VB6Dictionary
        ' The node rebinds when it has no dictionary or when its dictionary came from a read
        ' bind. Clearing bindingAncestor marks it write-bound, so later calls reuse myRef.
        ' Each parent's subWrite calls its own bindWrite, so a write binds every ancestor up
        ' to the top.
        If (myRef Is Nothing) Or (bindingAncestor IsNot Nothing) Then
            If myParent Is Nothing Then
                myRef = jjc_NewDictionary(jjc_ShareModes.mutable)
            Else
                myRef = myParent.subWrite(myName)
            End If
            bindingAncestor = Nothing
        End If
        bindWrite = myRef
    End Function

    Shared Sub New()
        ' Runs once before any instance is made, so the VB6 support library is ready before
        ' any VB6Dictionary is used.
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

End Class
