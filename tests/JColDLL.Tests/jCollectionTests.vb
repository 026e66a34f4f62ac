Public Class jCollectionTests

    <Fact>
    Public Sub AddedValuesReadBack()
        Dim jc As New jCollection
        jc.AddInt("count", 3)
        jc.AddString("name", "Front door")

        Assert.Equal(3, jc("count").i)
        Assert.Equal("Front door", jc("NAME").st)
        Assert.Equal(2, jc.Count())
    End Sub

    <Fact>
    Public Sub FindFollowsAPath()
        Dim jc As New jCollection
        jc("lock")("latch").i = 2

        Assert.Equal(2, jc.Find("lock.latch").i)
        Assert.Null(jc.Find("lock.door"))
    End Sub

    <Fact>
    Public Sub FindStopsAtAValueInMidPath()
        Dim jc As New jCollection
        jc.AddString("name", "Front door")

        Assert.Null(jc.Find("name.first"))
    End Sub

    <Fact>
    Public Sub ChildThatDoesNotExistListsNoLeaves()
        Dim jc As New jCollection
        jc.AddString("name", "Front door")

        Assert.Equal(0, jc("TimeRest").Leaves.Count)
    End Sub

    <Fact>
    Public Sub ExportedStringImportsAsTheSameTree()
        Dim jc As New jCollection
        jc.AddString("a=b|c~", "x=y")
        jc("sub")("n").i = 7
        Dim text As String = jc.dumpString()

        Dim copy As New jCollection
        copy.importString(text)

        Assert.Equal("x=y", copy("a=b|c~").st)
        Assert.Equal(7, copy.Find("sub.n").i)
        Assert.Equal(text, copy.dumpString())
    End Sub

    <Fact>
    Public Sub StringValueWithATildeReadsBackUnchanged()
        Dim jc As New jCollection
        jc.AddString("FromName", "Ann~Lee")

        Dim copy As New jCollection
        copy.importString(jc.dumpString())

        Assert.Equal("Ann~Lee", copy("FromName").st)
    End Sub

    <Fact>
    Public Sub ImportIntoAChildMergesWithWhatItHolds()
        Dim source As New jCollection
        source.AddInt("b", 2)
        Dim jc As New jCollection
        jc("lock")("a").i = 1

        jc("lock").importString(source.dumpString())

        Assert.Equal(1, jc.Find("lock.a").i)
        Assert.Equal(2, jc.Find("lock.b").i)
    End Sub

    <Fact>
    Public Sub UnionKeepsBothAndPriorityWins()
        Dim priority As New jCollection
        priority.AddInt("a", 1)
        priority.AddString("shared", "P")
        Dim other As New jCollection
        other.AddInt("b", 2)
        other.AddString("shared", "O")

        Dim u = New zzjcGlobals().union(priority, other)

        Assert.Equal(1, u("a").i)
        Assert.Equal(2, u("b").i)
        Assert.Equal("P", u("shared").st)
    End Sub

    <Fact>
    Public Sub UnionEqualToAnInputIsACopyOfIt()
        Dim priority As New jCollection
        priority.AddInt("a", 1)
        priority.AddInt("b", 2)
        Dim other As New jCollection
        other.AddInt("a", 1)

        Dim u = New zzjcGlobals().union(priority, other)
        u.AddInt("c", 3)

        Assert.Equal(2, u("b").i)
        Assert.False(priority.Contains("c"))
    End Sub

    <Fact>
    Public Sub DiffKeepsWhatTheOtherLacksOrHoldsOtherwise()
        Dim a = Sample(1, 2, 3)
        Dim b = Sample(1, 5)

        Dim d = New zzjcGlobals().diff(a, b, 0)

        Assert.False(d.Contains("x"))
        Assert.Equal(2, d("y").i)
        Assert.Equal(3, d("z").i)
    End Sub

    <Fact>
    Public Sub DiffTypeOneDropsEveryKeyTheOtherHas()
        Dim d = New zzjcGlobals().diff(Sample(1, 2, 3), Sample(1, 5), 1)

        Assert.Equal(1, d.Count())
        Assert.Equal(3, d("z").i)
    End Sub

    <Fact>
    Public Sub DiffTypeTwoKeepsOnlyChangedValues()
        Dim d = New zzjcGlobals().diff(Sample(1, 2, 3), Sample(1, 5), 2)

        Assert.Equal(1, d.Count())
        Assert.Equal(2, d("y").i)
    End Sub

    <Fact>
    Public Sub DiffOfEqualTreesIsNothing()
        Dim a = Sample(1, 2, 3)

        Assert.Null(New zzjcGlobals().diff(a, a.clone(), 0))
    End Sub

    ''' <summary>Values under the keys x, y, z in that order.</summary>
    Private Shared Function Sample(ParamArray values() As Integer) As jCollection
        Dim jc As New jCollection
        For i = 0 To values.Length - 1
            jc.AddInt("xyz"(i), values(i))
        Next
        Return jc
    End Function
End Class
