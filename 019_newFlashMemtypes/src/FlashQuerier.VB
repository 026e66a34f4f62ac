Friend Module LockviewPopupRequester
    Public Sub RequestLockviewPopup(st As String)
        Using jsq = newJSQL(ConnectString2)
            jsq.startCommand("INSERT INTO DbKeys (DbKeyName, DbKeyValue) VALUES('DbMsgBox',@@MSG)")
            jsq.addParam("@@MSG", st)
            jsq.doCmd(Nothing)
        End Using
    End Sub

End Module

Friend Class frmNewFlashQuerier

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        CtlNestView1.myQuerier = _myQuerier
    End Sub

    Dim _myQuerier As New newFlashQuerier
    Public Property theLock As clsNewFlash
        Set(value As clsNewFlash)
            _myQuerier.theLock = value
        End Set
        Get
            Return _myQuerier.theLock
        End Get
    End Property
End Class

Friend Class newFlashQuerier
    Implements ctlNestView.iQueryCollection
    Public theLock As clsNewFlash

    Sub New()

    End Sub
    Public Function queryIt(ByRef theQuery As String) As IEnumerable(Of String) Implements ctlNestView.iQueryCollection.queryIt
        Try
            Dim sl As New List(Of String)
            If theQuery = "" Then
                sl.Add("BLANK QUERY")
                Return sl
            End If
            If UCase(theQuery) = "M" Then
                For Each k In theLock.pages
                    sl.Add(String.Format("P{0:X6} {1:X8}", k.Key, k.Value.seqCount))
                Next
                ' generate some info about blank-page layers
            ElseIf UCase(theQuery) = "BSCAN" Then
                Dim testPage As New clsNewFlash.memPage
                Dim BlankMin As UInt32 = UInt32.MaxValue
                Dim BlankMax As UInt32 = 0
                Dim [nothing](-1) As Byte
                testPage.writeDatwithfill([nothing], 0, 0, 0, 256, 256)
                Dim s = testPage.datSt
                For Each k In theLock.pages
                    If k.Key >= &H10000 And k.Key < &H20000 Then
                        If k.Value.datSt <> s Then
                            If k.Value.seqCount < BlankMin Then BlankMin = k.Value.seqCount
                        End If
                    End If
                Next
                For Each k In theLock.pages
                    If k.Key >= &H10000 And k.Key < &H20000 Then
                        If k.Value.datSt = s Then
                            If k.Value.seqCount < BlankMin AndAlso k.Value.seqCount > BlankMax Then BlankMax = k.Value.seqCount
                        End If
                    End If
                Next
                sl.Add($"**Blank-page info {BlankMin}/{BlankMax}")
            ElseIf UCase(theQuery(0)) = "P"c Then
                Dim pnum As Integer
                Dim thePage As clsNewFlash.memPage
                Dim theDat() As Byte
                If theQuery.Length < 7 Then
                    If Not Integer.TryParse(theQuery.Substring(1), Globalization.NumberStyles.AllowHexSpecifier, Nothing, pnum) Then
                        sl.Add("*Invalid format")
                        Return sl
                    End If
                Else
                    pnum = Integer.Parse(theQuery.Substring(1, 6), Globalization.NumberStyles.AllowHexSpecifier)
                End If
                thePage = Nothing

                If theLock.pages.tryGetValue(pnum, thePage) Then
                    thePage = theLock.pages(pnum)
                    theDat = thePage.datAsReadonly
                    theQuery = String.Format("P{0:X6} {1:X8}", pnum, thePage.seqCount)

                    ' dump it out
                    Dim rsp As New Text.StringBuilder(200)
                    For ln = 0 To theDat.Length - 1 Step 32
                        Dim lenx = theDat.Length - ln
                        If lenx > 32 Then lenx = 32
                        rsp.Length = 0
                        rsp.AppendFormat("*{0:X4} {1}", ln, hexArr(theDat, ln, lenx))
                        sl.Add(rsp.ToString)
                    Next
                Else
                    sl.Add(String.Format("*Page {0:X6} not found", pnum))
                End If
            End If
            Return sl
        Catch ex As Exception
            Return {"*" & ex.ToString}
        End Try
    End Function
End Class

Friend Class zDUMMY2
End Class
