Public Class AppLoggingTests

    <Fact>
    Public Sub LogLineLandsInTheLogFile()
        Dim line = "test line " & Guid.NewGuid().ToString()
        clsAppLogging.LogToFile(line, clsAppLogging.SOURCE_APP.Notifier)
        Dim text = File.ReadAllText(Path.Combine(clsAppLogging.GetLoggingPath(), "Notifier.log"))
        Assert.Contains(line, text)
    End Sub

    <Fact>
    Public Sub OneArgumentLogGoesToTheDefaultLog()
        Dim line = "default log " & Guid.NewGuid().ToString()
        clsAppLogging.LogToFile(line)
        Assert.Contains(line, File.ReadAllText(Path.Combine(clsAppLogging.GetLoggingPath(), "TalneVel.log")))
    End Sub

    <Fact>
    Public Sub OverSizeLogIsArchivedBeforeTheNextLine()
        Dim folder = clsAppLogging.GetLoggingPath()
        For Each old In Directory.GetFiles(folder, "ArchiveTest*")
            File.Delete(old)
        Next
        Dim logFile = Path.Combine(folder, "ArchiveTest.log")
        File.WriteAllText(logFile, New String("x"c, 300001))
        clsAppLogging.LogToFile("after archive", "ArchiveTest")
        Assert.Equal("after archive", File.ReadAllText(logFile).TrimEnd())
        Dim archived = Directory.GetFiles(folder, "ArchiveTest_*.log")
        Assert.Single(archived)
        Assert.Equal(300001, New FileInfo(archived(0)).Length)
    End Sub

    <Fact>
    Public Sub ThreadsWritingAtOnceEachGetTheirLineIn()
        Dim tag = Guid.NewGuid().ToString()
        Dim logFile = Path.Combine(clsAppLogging.GetLoggingPath(), "ThreadsTest.log")
        File.Delete(logFile)
        Dim failures As New Concurrent.ConcurrentBag(Of Exception)
        Dim threads = Enumerable.Range(0, 8).Select(Function(t) New Threading.Thread(
            Sub()
                For i = 0 To 49
                    Try
                        clsAppLogging.LogToFile(tag & " " & t & "/" & i, "ThreadsTest")
                    Catch ex As Exception
                        failures.Add(ex)
                    End Try
                Next
            End Sub)).ToList()
        threads.ForEach(Sub(th) th.Start())
        threads.ForEach(Sub(th) th.Join())
        Assert.Empty(failures)
        Assert.Equal(400, File.ReadAllLines(logFile).Count(Function(l) l.StartsWith(tag)))
    End Sub

End Class
