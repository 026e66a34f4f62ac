
''' <summary>VB6CommonDialogPP shows the real dialog; a timer presses its button.</summary>
Public Class CommonDialogTests

    Private Shared Function FindButton(c As Control, texts As String()) As Button
        For Each k As Control In c.Controls
            Dim b = TryCast(k, Button)
            If b IsNot Nothing AndAlso Array.IndexOf(texts, b.Text) >= 0 Then Return b
            Dim r = FindButton(k, texts)
            If r IsNot Nothing Then Return r
        Next
        Return Nothing
    End Function

    ''' <summary>Presses the first of these buttons that the open dialog shows.</summary>
    Private Shared Function Press(ParamArray texts() As String) As Timer
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               If Application.OpenForms.Count = 0 Then Return
                               Dim b = FindButton(Application.OpenForms(Application.OpenForms.Count - 1), texts)
                               If b IsNot Nothing Then t.Stop() : b.PerformClick()
                           End Sub
        t.Start()
        Return t
    End Function

    <Fact>
    Public Sub ShowOpenReturnsFileNameTitleAndExtensionFlag()
        ' A folder of its own: the dialog lists the file's folder, and listing the large shared temp
        ' folder, Mono's file view under Xvfb at times fails to paint (X BadAlloc) and closes the dialog.
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "cdlg_" & Guid.NewGuid().ToString("N"))).FullName
        Dim file = Path.Combine(dir, "a.csv")
        IO.File.WriteAllText(file, "a")
        Dim dlg As New VB6CommonDialogPP With {.FileName = file, .Filter = "CSV|*.csv|All", .DefaultExt = "csv"}
        Using Press("Open", "&Open")
            dlg.ShowOpen()
        End Using
        Assert.Equal(file, dlg.FileName)
        Assert.Equal(Path.GetFileName(file), dlg.FileTitle)
        Assert.Equal(0, dlg.Flags And 1024)
        dlg.DefaultExt = "txt"
        Using Press("Open", "&Open")
            dlg.ShowOpen()
        End Using
        Assert.Equal(1024, dlg.Flags And 1024)
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>Explorer-style multiselect (flags 512 and 524288) with two files: the folder, then each name after a NUL.</summary>
    <Fact>
    Public Sub ShowOpenExplorerMultiselectGivesFolderThenNames()
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "cdlg_" & Guid.NewGuid().ToString("N"))).FullName
        IO.File.WriteAllText(Path.Combine(dir, "a.csv"), "a")
        IO.File.WriteAllText(Path.Combine(dir, "b.csv"), "b")
        Dim dlg As New VB6CommonDialogPP With {.InitDir = dir, .FileName = """a.csv"" ""b.csv""", .Flags = 512 Or 524288}
        Using Press("Open", "&Open")
            dlg.ShowOpen()
        End Using
        Assert.Equal(dir & ChrW(0) & "a.csv" & ChrW(0) & "b.csv", dlg.FileName)
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub ShowColorStartsFromColorWithRgbInitFlag()
        Dim dlg As New VB6CommonDialogPP With {.Flags = 1, .Color = Color.FromArgb(255, 0, 0)}
        Using Press("OK")
            dlg.ShowColor()
        End Using
        Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb(), dlg.Color.ToArgb())
    End Sub

    ''' <summary>Shows the color dialog, notes whether its custom colors button can be pressed, then presses OK.</summary>
    Private Shared Function CustomColorsEnabled(dlg As VB6CommonDialogPP) As Boolean
        Dim enabled As Boolean? = Nothing
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               If Application.OpenForms.Count = 0 Then Return
                               Dim f = Application.OpenForms(Application.OpenForms.Count - 1)
                               Dim define = FindButton(f, {"Define Custom Colors >>"})
                               Dim ok = FindButton(f, {"OK"})
                               If define Is Nothing OrElse ok Is Nothing Then Return
                               t.Stop() : enabled = define.Enabled : ok.PerformClick()
                           End Sub
        Using t
            t.Start()
            dlg.ShowColor()
        End Using
        Assert.True(enabled.HasValue)
        Return enabled.Value
    End Function

    <Fact>
    Public Sub ShowColorAllowsCustomColorsUnlessPreventFullOpenIsSet()
        Assert.True(CustomColorsEnabled(New VB6CommonDialogPP()))
        Assert.False(CustomColorsEnabled(New VB6CommonDialogPP With {.Flags = 4}))
    End Sub

    <Fact>
    Public Sub ShowPrinterReportsThePortraitPageAsPortrait()
        Dim dlg As New VB6CommonDialogPP()
        Using Press("Print", "&Print", "OK")
            dlg.ShowPrinter()
        End Using
        Assert.NotEqual("", dlg.PrinterName())
        Assert.Equal(MSComDlg.PrinterOrientationConstants.cdlPortrait, dlg.Orientation)
    End Sub

    <Fact>
    Public Sub GetPrinterBeforeAnyPrinterDialogFindsNone()
        Assert.Null(New VB6CommonDialogPP().GetPrinter())
    End Sub

    Private Shared Function ErrorNumberOf(action As Action) As Integer
        Try
            action()
        Catch ex As Exception
            Return Err.Number
        End Try
        Return 0
    End Function

    <Fact>
    Public Sub CancelRaisesErrorWhenCancelErrorIsSet()
        Dim dlg As New VB6CommonDialogPP With {.CancelError = True}
        Using Press("Cancel")
            Assert.Equal(32755, ErrorNumberOf(Sub() dlg.ShowColor()))
        End Using
    End Sub

    <Fact>
    Public Sub BadActionAndFileTitleAssignmentRaiseErrors()
        Dim dlg As New VB6CommonDialogPP()
        Assert.Equal(380, ErrorNumberOf(Sub() dlg.Action = 9))
        Assert.Equal(383, ErrorNumberOf(Sub() dlg.FileTitle = "x"))
    End Sub

End Class
