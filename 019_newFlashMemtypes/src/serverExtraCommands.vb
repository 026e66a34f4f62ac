''' <summary>
''' Reports locks with more than one unsealed flash page, writing lines through a caller's delegate
''' via output, which applies String.Format. A query collects distinct LockSN values with subId 0;
''' allLocks is True, so every serial passes the filter. Pages from 131072 to 196607 count only if
''' their data has at least 16 bytes and the value read at offset 2 equals 65025. Such a page counts
''' as unsealed when byte 0 is nonzero, otherwise as sealed. For flagged locks, each unsealed page
''' is listed with its first 8 bytes in hex and the highest index below 4096 not holding 0xFF. Any
''' exception ends the scan with one message.
''' </summary>
Class serverExtraCommands
    Delegate Sub ReportOutputFunction(format As String)
    Public Shared Sub output(reportProc As ReportOutputFunction, format As String, ParamArray params() As Object)
        reportProc(String.Format(format, params))
    End Sub


    Public Shared Sub ScanAllLocksForUnsealedBlocks(connString As String, reportProc As ReportOutputFunction)
        Dim allLocks As Boolean = True
        Try
            output(reportProc, "ScanAllLocksForUnsealedBlocks: Starting")
            Dim lockList As New List(Of String)
            Using jsql As jsql = modMisc.newJSQL(connString)
                jsql.startCommand("SELECT DISTINCT LockSN FROM lsLockBin where subId=0")
                Using rdr As IDataReader = jsql.doReader(Nothing)
                    While rdr.Read()
                        Dim lockSN As String = rdr(0).ToString
                        If allLocks Or lockSN.Contains("000033") OrElse lockSN.Contains("000032") OrElse lockSN.Contains("000071") Then
                            lockList.Add(rdr(0).ToString)
                        End If
                    End While
                End Using

                For Each lockSN As String In lockList
                    Dim pageCount As Integer = 0
                    Dim sealedCount As Integer = 0
                    Dim unsealedCount As Integer = 0
                    jsql.startCommand("SELECT Page,changeCount,Data from lsLockBin where Page >=131072 and Page <196608 and lockSN=@@lockSN and subId=0")
                    jsql.addParam("@@lockSN", lockSN)
                    Using rdr As IDataReader = jsql.doReader(Nothing)
                        While rdr.Read()
                            Dim pagData As Byte() = clsNewFlash.memPage.stringToDat(rdr(2).ToString())
                            If pagData.Length >= 16 Then
                                Dim pdro As New modMisc.datRO(pagData, 2)
                                Dim tweenCount As Integer = pdro.getUI()
                                pdro.getSL()
                                If tweenCount = 65025 Then
                                    If pagData(0) <> 0 Then
                                        unsealedCount = unsealedCount + 1
                                    Else
                                        sealedCount = sealedCount + 1
                                    End If
                                End If
                            End If
                            pageCount = pageCount + 1
                        End While
                    End Using
                    If unsealedCount > 1 Then
                        output(reportProc, "{0} result: {1} unsealed; {2} sealed pages ({3})", lockSN, unsealedCount, sealedCount, pageCount)
                        jsql.startCommand("SELECT Page,changeCount,Data from lsLockBin where Page >=131072 and Page <196608 and lockSN=@@lockSN and subId=0")
                        jsql.addParam("@@lockSN", lockSN)
                        Using rdr As IDataReader = jsql.doReader(Nothing)
                            While rdr.Read()
                                Dim pagData As Byte() = clsNewFlash.memPage.stringToDat(rdr(2).ToString())
                                If pagData.Length >= 16 Then
                                    Dim pdro As New modMisc.datRO(pagData, 2)
                                    Dim tweenCount As Integer = pdro.getUI()
                                    pdro.getSL()
                                    If tweenCount = 65025 Then
                                        If pagData(0) <> 0 Then
                                            Dim highestNonzero As Integer = 0
                                            For i As Integer = 0 To pagData.Length - 1
                                                If i < 4096 AndAlso pagData(i) <> &HFFS Then highestNonzero = i
                                            Next
                                            output(reportProc, "Page {0}:{1} -> {2}", rdr(0), modMisc.hexArr(pagData, 0, 8), highestNonzero)
                                        Else
                                            sealedCount = sealedCount + 1
                                        End If
                                    End If
                                End If
                                pageCount = pageCount + 1
                            End While
                        End Using
                    End If
                Next
                output(reportProc, "ALL DONE!")
            End Using
        Catch ex As Exception
            output(reportProc, "ScanAllLocksForUnsealedBlocks exception: {0}", ex.ToString)
        End Try
    End Sub
End Class
