' Accumulates one lock's temperature readings as a string of 4-character words, the first taken at
' FirstRdgTime and each later one RdgPeriod minutes after the one before. Append folds each
' incoming record into that series. It first flushes the held data through InsertTempLog when the
' record's reading period differs or DataTooLong reports true. It flushes again and starts a fresh
' series when MergeNewTempData refuses the new block. StoreTemperatureData flushes whatever is
' currently held.
Imports DorteTia.VB6Library

Partial Public Module modAuditProcessing

#Region "Temp Logging"

    Partial Private Class TemperatureLogger
        Public Property LSN As String
        Public Property RdgPeriod As Short
        Public Property FirstRdgTime As DateTime
        Public Property TempData As String
        Public Property HiLimit As Double
        Public Property LowLimit As Double
        Public Property InPeriod As Short
        Public Property OutPeriod As Short
        Public Property TempAlarm As Short
        Public Property TzOffset As Short
        Public ReadOnly Property LastReadingTime As DateTime
            Get
                If HasData Then
                    ' Each reading takes 4 characters. For example, 12 characters hold 3 readings,
                    ' and with RdgPeriod 5 the last reading falls 10 minutes after FirstRdgTime.
                    Dim n As Integer = TempData.Length \ 4
                    Return DateAdd6("n", (n - 1) * RdgPeriod, FirstRdgTime)
                Else
                    Return FirstRdgTime
                End If
            End Get
        End Property
        Public ReadOnly Property HasData As Boolean
            Get
                ' True once at least one full 4-character reading is held.
                Return TempData.Length > 3
            End Get
        End Property
        Sub Append(str As String, [date] As Date)
            Dim timestamp As DateTime
            Try
                Dim datastr As String = ""
                Dim tmpRdgPeriod = GetDataRdgPeriod(str)
                ' A change of reading period means the held series can't be extended, so it is
                ' written out before RdgPeriod is replaced below.
                If tmpRdgPeriod <> RdgPeriod Then
                    InsertTempLog()
                ElseIf DataTooLong() Then
                    InsertTempLog()
                End If
                ' Set before parsing so the series that follows uses the record's period,
                ' whichever branch ran above.
                RdgPeriod = tmpRdgPeriod
                Dim newFirstRdgTime As Date = GetRawFRT(Left$(str, 2), [date])
                ParseData(str, newFirstRdgTime, datastr, timestamp)
                ' When the merge fails, the held series is flushed and the parsed block becomes a
                ' new series with its own start time.
                If Not MergeNewTempData(datastr, timestamp) Then
                    InsertTempLog()
                    TempData = datastr
                    FirstRdgTime = timestamp
                    RdgPeriod = tmpRdgPeriod
                End If

            Catch ex As Exception
                LogThisIDE_LVU(ex)
            End Try
        End Sub
        Public Sub StoreTemperatureData()
            InsertTempLog()
        End Sub
        Sub New(lockSN As String, dHi As Single, dLo As Single, iIn As Short, iOut As Short, iTempAlarm As Short, iTzOffset As Short)
            LSN = lockSN
            RdgPeriod = 0
            TempData = ""
            HiLimit = dHi
            LowLimit = dLo
            InPeriod = iIn
            OutPeriod = iOut
            TempAlarm = iTempAlarm
            TzOffset = iTzOffset
        End Sub
        Sub New()
            LSN = ""
            RdgPeriod = 0
            TempData = ""
            HiLimit = 999
            LowLimit = 9
            InPeriod = 99
            OutPeriod = 3
            TempAlarm = 0
            TzOffset = 0
        End Sub
    End Class

#End Region

End Module
