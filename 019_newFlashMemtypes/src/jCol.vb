''' <summary>
''' A named tree of values: lists of children, integers and strings. Its text form is the one the
''' database's lock images (LockIs/LockWas) use: each entry "N{key=Tvalue}", N the entry's whole
''' length, T "*" for a list, "%" for an integer, "$" for a string (keys and strings escaped by
''' blobTranslators). Names are compared without regard to case. Reading a missing child gives an
''' empty one, which becomes real when a value or list is put into it.
''' </summary>
Friend Class jCol
    Implements IEnumerable(Of jCol)

    Public Const typeEmpty As Integer = 0
    Public Const typeList As Integer = 1
    Public Const typeInt As Integer = 2
    Public Const typeString As Integer = 4

    Public myName As String = ""
    Public myType As Integer = typeEmpty
    Public myValue As Object
    Protected children As New qdictionary(Of String, jCol)
    Private myParent As jCol
    ''' <summary>Text imported but not parsed yet; checkClean parses it.</summary>
    Private pendingImport As String

    Public ReadOnly Property name As String
        Get
            Return myName
        End Get
    End Property

    Private dirty As Boolean
    ''' <summary>Set after children were removed; checkClean then drops the emptied ones.</summary>
    Public Property needsCleaning As Boolean
        Get
            Return pendingImport IsNot Nothing OrElse dirty
        End Get
        Set(value As Boolean)
            dirty = value
        End Set
    End Property

    ''' <summary>Parses an imported text that has not been read yet.</summary>
    Public Sub checkClean()
        If dirty Then
            dirty = False
            For Each k As String In children.Where(Function(kv) kv.Value.myType = typeEmpty).Select(Function(kv) kv.Key).ToList
                children.Remove(k)
            Next
        End If
        If pendingImport Is Nothing Then Return
        Dim st As String = pendingImport
        pendingImport = Nothing
        parseInto(Me, st)
    End Sub

    Public Sub ImportString(ByVal st As String)
        children.Clear()
        myType = typeList
        If st IsNot Nothing AndAlso st.StartsWith("*") Then st = st.Substring(1)
        pendingImport = If(st, "")
    End Sub

    Private Shared Sub parseInto(target As jCol, st As String)
        Dim bsc As Integer = 1
        Do While bsc < Len(st) - 2
            Dim tlen As Integer = CInt(Val(Mid(st, bsc, 8)))
            If tlen = 0 Then Exit Do
            Dim sc As Integer = InStr(bsc, st, "{")
            Dim eq As Integer = InStr(bsc, st, "=") + 1
            Dim key As String = blobToString(Mid(st, sc + 1, eq - sc - 2))
            Dim sval As String = Mid(st, eq + 1, bsc + tlen - eq - 2)
            Select Case Mid(st, eq, 1)
                Case "*"
                    Dim child As jCol = target.qi(key)
                    child.ImportString(sval)
                    child.checkClean()
                Case "$"
                    target.addItem(key, blobToString(sval), typeString)
                Case "%"
                    target.addItem(key, CInt(Val(sval)), typeInt)
            End Select
            bsc += tlen
        Loop
    End Sub

    Public Function dumpString() As String
        checkClean()
        Dim sb As New Text.StringBuilder
        For Each kv As KeyValuePair(Of String, jCol) In children
            Dim c As jCol = kv.Value
            Dim v As String
            Select Case c.myType
                Case typeList : v = "*" & c.dumpString()
                Case typeInt : v = "%" & CInt(c.myValue).ToString
                Case typeString : v = "$" & stringToBlob(CStr(c.myValue))
                Case Else : Continue For
            End Select
            Dim body As String = "{" & stringToBlob(c.myName) & "=" & v & "}"
            Dim n As Integer = body.Length + 1
            While (n.ToString & body).Length <> n
                n = (n.ToString & body).Length
            End While
            sb.Append(n.ToString).Append(body)
        Next
        Return sb.ToString
    End Function

    ''' <summary>The named child; a missing one is made empty and becomes real once written.</summary>
    Public Function qi(ByVal name As String) As jCol
        checkClean()
        Dim c As jCol = Nothing
        If Not children.TryGetValue(name, c) Then
            c = New jCol With {.myName = name, .myParent = Me}
            children.Add(name, c)
        End If
        Return c
    End Function

    Public Function get_qi(ByVal name As String) As jCol
        Return qi(name)
    End Function

    Public Function Contains(ByVal name As String) As Boolean
        checkClean()
        Dim c As jCol = Nothing
        Return children.TryGetValue(name, c) AndAlso c.myType <> typeEmpty
    End Function

    Public Function Count() As Integer
        checkClean()
        Return children.Values.Where(Function(c) c.myType <> typeEmpty).Count
    End Function

    ''' <summary>Makes this node a list (and its parents) and returns it.</summary>
    Public Function mk() As jCol
        If myType <> typeList Then
            myType = typeList
            myValue = Nothing
        End If
        If myParent IsNot Nothing AndAlso myParent.myType <> typeList Then myParent.mk()
        Return Me
    End Function

    Private Sub setValue(v As Object, t As Integer)
        If myType = typeList Then children.Clear()
        myValue = v
        myType = t
        If myParent IsNot Nothing Then myParent.mk()
    End Sub

    Public Property st As String
        Get
            If myType = typeString OrElse myType = typeInt Then Return CStr(myValue)
            Return ""
        End Get
        Set(value As String)
            setValue(value, typeString)
        End Set
    End Property

    ''' <summary>The integer value, or def when there is none.</summary>
    Public Property i(Optional ByVal def As Integer = 0) As Integer
        Get
            If myType = typeInt Then Return CInt(myValue)
            If myType = typeString AndAlso IsNumeric(myValue) Then Return CInt(myValue)
            Return def
        End Get
        Set(value As Integer)
            setValue(value, typeInt)
        End Set
    End Property

    ''' <summary>The string value, or def when there is none.</summary>
    Default Public ReadOnly Property stOr(ByVal def As String) As String
        Get
            If myType = typeString OrElse myType = typeInt Then Return CStr(myValue)
            Return def
        End Get
    End Property

    Public Sub addItem(ByVal name As String, ByVal value As Object, ByVal type As Integer)
        Dim c As jCol = qi(name)
        c.setValue(value, type)
    End Sub

    ''' <summary>Puts a copy of col under name.</summary>
    Public Sub addList(ByVal name As String, ByVal col As jCol)
        addListNC(name, col.clone)
    End Sub

    ''' <summary>Puts col itself (not a copy) under name.</summary>
    Public Sub addListNC(ByVal name As String, ByVal col As jCol)
        checkClean()
        col.checkClean()
        col.myName = name
        col.myParent = Me
        col.myType = typeList
        children(name) = col
        mk()
    End Sub

    ''' <summary>Removes this node from its parent.</summary>
    Public Sub ZAP()
        If myParent IsNot Nothing Then myParent.children.Remove(myName)
        myType = typeEmpty
        children.Clear()
    End Sub

    Public Function clone() As jCol
        checkClean()
        Dim r As New jCol With {.myName = myName, .myType = myType, .myValue = myValue}
        For Each kv As KeyValuePair(Of String, jCol) In children
            If kv.Value.myType = typeList Then
                r.addListNC(kv.Key, kv.Value.clone)
            ElseIf kv.Value.myType <> typeEmpty Then
                r.addItem(kv.Key, kv.Value.myValue, kv.Value.myType)
            End If
        Next
        Return r
    End Function

    Public Overrides Function ToString() As String
        Return vs()
    End Function

    ''' <summary>The tree as indented lines "name/value", lists as "name:".</summary>
    Public Function vs(Optional ByVal indent As Integer = 0) As String
        Dim sb As New Text.StringBuilder
        For Each c As jCol In Me
            If c.myType = typeList Then
                sb.AppendLine(Space(indent) & c.myName & ":")
                sb.Append(c.vs(indent + 2))
            Else
                sb.AppendLine(Space(indent) & c.myName & "/" & CStr(c.myValue))
            End If
        Next
        Return sb.ToString
    End Function

    Private Shared Function sameValue(a As jCol, b As jCol) As Boolean
        Return a.myType = b.myType AndAlso Object.Equals(a.myValue, b.myValue)
    End Function

    ''' <summary>
    ''' What inThis holds that notInThis lacks, or Nothing when there is nothing. diffType 1 drops
    ''' every value notInThis also names, 2 keeps only names notInThis lacks, others drop only the
    ''' equal values.
    ''' </summary>
    Public Shared Function jcDiff(ByVal inThis As jCol, ByVal notInThis As jCol, ByVal diffType As Short) As jCol
        If inThis Is Nothing OrElse inThis Is notInThis Then Return Nothing
        If notInThis Is Nothing Then Return inThis.clone
        Dim r As New jCol With {.myName = inThis.myName, .myType = typeList}
        For Each c As jCol In inThis
            If notInThis.Contains(c.myName) Then
                Dim o As jCol = notInThis.qi(c.myName)
                If c.myType = typeList Then
                    If o.myType = typeList Then
                        Dim sd As jCol = jcDiff(c, o, diffType)
                        If sd IsNot Nothing Then r.addListNC(c.myName, sd)
                    ElseIf diffType <> 2 Then
                        r.addList(c.myName, c)
                    End If
                ElseIf diffType <> 1 AndAlso diffType <> 2 AndAlso Not sameValue(c, o) Then
                    r.addItem(c.myName, c.myValue, c.myType)
                End If
            ElseIf c.myType = typeList Then
                r.addList(c.myName, c)
            Else
                r.addItem(c.myName, c.myValue, c.myType)
            End If
        Next
        If r.Count = 0 Then Return Nothing
        Return r
    End Function

    ''' <summary>Everything in either; where both hold a value, set1's wins.</summary>
    Public Shared Function jcUnion(ByVal set1 As jCol, ByVal set2 As jCol) As jCol
        If set1 Is Nothing Then Return If(set2 Is Nothing, New jCol, set2.clone)
        If set2 Is Nothing Then Return set1.clone
        Dim r As jCol = set1.clone
        For Each o As jCol In set2
            If Not r.Contains(o.myName) Then
                If o.myType = typeList Then r.addList(o.myName, o) Else r.addItem(o.myName, o.myValue, o.myType)
            ElseIf o.myType = typeList AndAlso r.qi(o.myName).myType = typeList Then
                r.addListNC(o.myName, jcUnion(set1.qi(o.myName), o))
            End If
        Next
        Return r
    End Function

    ''' <summary>What both hold: lists met in both, and values equal in both.</summary>
    Public Shared Function jcSect(ByVal set1 As jCol, ByVal set2 As jCol) As jCol
        Dim r As New jCol With {.myType = typeList}
        If set1 Is Nothing OrElse set2 Is Nothing Then Return r
        For Each c As jCol In set1
            If set2.Contains(c.myName) Then
                Dim o As jCol = set2.qi(c.myName)
                If c.myType = typeList AndAlso o.myType = typeList Then
                    r.addListNC(c.myName, jcSect(c, o))
                ElseIf sameValue(c, o) Then
                    r.addItem(c.myName, c.myValue, c.myType)
                End If
            End If
        Next
        Return r
    End Function

    Public Function GetEnumerator() As IEnumerator(Of jCol) Implements IEnumerable(Of jCol).GetEnumerator
        checkClean()
        Return children.Values.Where(Function(c) c.myType <> typeEmpty).ToList.GetEnumerator
    End Function

    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
End Class

''' <summary>
''' get_i is the name some callers give the i getter; Visual Basic can't call a property's accessor
''' by that name, so it is joined here to i.
''' </summary>
Friend Module jColAccessors
    <Runtime.CompilerServices.Extension>
    Public Function get_i(ByVal col As jCol, ByVal def As Integer) As Integer
        Return col.i(def)
    End Function
End Module
