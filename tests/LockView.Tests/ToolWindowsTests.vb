''' <summary>
''' Tool windows from frmMain: the More Windows codes DOCS, PROXI and PROXIDEC (typed into LockView's
''' input box as WizardsAndMoreTests does) and the Notifier settings' tabs.
''' </summary>
Public Class ToolWindowsTests
    Shared Sub New()
        LockViewSession.Prepare()
    End Sub

    ''' <summary>Logs in and asks More Windows for code; work runs in the window it opens (a modeless
    ''' one), onModal in the modal windows; then LockView exits.</summary>
    Friend Shared Function MoreWindows(code As String, work As Action, Optional onModal As Func(Of Form, Boolean) = Nothing) As List(Of String)
        Return LockViewSession.WithModalsClosed(Sub()
                                                    Dim m = LogIn()
                                                    m.mnuMore.PerformClick()
                                                    NarcIdTests.Pump(2)
                                                    work()
                                                    m.Close()
                                                End Sub,
                                                Function(f)
                                                    If Not f.Text.EndsWith(" - Input") Then Return onModal IsNot Nothing AndAlso onModal(f)
                                                    For Each c In NarcIdTests.FindAll(f).OfType(Of DevExpress.XtraEditors.TextEdit)()
                                                        c.EditValue = code
                                                    Next
                                                    NarcIdTests.FindAll(f).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "OK").PerformClick()
                                                    Return True
                                                End Function)
    End Function

    <Fact>
    Public Sub DocsAndProxiOpenWithoutErrors()
        Dim opened As New List(Of String)
        Dim closed = MoreWindows("docs", Sub()
                                             For Each f In Application.OpenForms.OfType(Of Global.ZenteBex.LockView.View.Forms.DocsForm)().ToList()
                                                 opened.Add(f.GetType().Name)
                                                 f.Close()
                                             Next
                                         End Sub)
        closed.AddRange(MoreWindows("proxi", Sub()
                                             End Sub,
                                    Function(f)
                                        If Not TypeOf f Is Global.ZenteBex.LockView.View.Forms.ProxilatorForm Then Return False
                                        opened.Add(f.GetType().Name)
                                        f.Close()
                                        Return True
                                    End Function))
        Assert.DoesNotContain(closed, Function(s) s.Contains("rror") OrElse s.Contains("not supported"))
        Assert.Equal({"DocsForm", "ProxilatorForm"}, opened)
    End Sub

    ''' <summary>PROXIDEC: the operator picks the 26-bit format (the one shown as the window opens)
    ''' and a card is scanned (LockServ's %C line); the decoder shows its card number and facility code.</summary>
    <Fact>
    Public Sub ProxDecoderDecodesA26BitCardInThePickedFormat()
        ' facility 100 and card 12345 where the 26-bit format reads them (bits 3 and 11 of its 27)
        Dim bits = "001" & Convert.ToString(100, 2).PadLeft(8, "0"c) & Convert.ToString(12345, 2).PadLeft(16, "0"c)
        Dim scan = "%C0000z" & IxlaLix.Extension.MyExtensions.BinaryStringToBase64(bits, 42) & "AC" & vbCrLf
        Dim decoded As String = Nothing
        Dim closed = MoreWindows("proxidec", Sub()
                                             End Sub,
                                 Function(f)
                                                 If f.GetType().Name <> "ProxilatorDecoderForm" Then Return False
                                                 If decoded IsNot Nothing Then f.Close() : Return True
                                                 Dim fields = f.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                                                 Dim combo = NarcIdTests.FindAll(CType(fields.Single(Function(x) x.Name = "_ctrlCf").GetValue(f), Control)).OfType(Of ComboBox)().Single()
                                                 ' the drop-down list's pick; of the item already shown it raises SelectedIndexChanged alone
                                                 Dim pick = combo.FindStringExact("26 bit (H10301)")
                                                 If combo.SelectedIndex <> pick Then combo.SelectedIndex = pick Else GetType(ComboBox).GetMethod("OnSelectedIndexChanged", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(combo, {EventArgs.Empty})
                                                 ModTCP.Buff = scan
                                                 ModTCP.ProcessTcpData()
                                                 decoded = CType(fields.Single(Function(x) x.Name = "_ctrlCsn").GetValue(f), Control).Text & "|" & CType(fields.Single(Function(x) x.Name = "_ctrlCFc").GetValue(f), Control).Text
                                                 Return True
                                             End Function)
        Assert.DoesNotContain(closed, Function(s) s.Contains("rror"))
        Assert.Equal("Dec: 12345, Bin: 0011000000111001|Dec: 100, Bin: 01100100", decoded)
    End Sub

    ''' <summary>The Notifier settings' tab headers are drawn in the button face color (their
    ''' captions on it), not black.</summary>
    <Fact>
    Public Sub NotifierSettingsTabHeadersAreDrawnInTheButtonFaceColor()
        Dim header As Drawing.Color = Nothing, exiting = False
        LockViewSession.WithModalsClosed(Sub()
                                             Dim m = LogIn()
                                             m.mnuAlert.PerformClick()
                                             m.Close()
                                         End Sub,
                                         Function(f)
                                             Dim cfg = TryCast(f, frmMsgServiceConfig)
                                             If cfg Is Nothing Then Return False
                                             If exiting Then Return True
                                             exiting = True
                                             Dim tabs As TabControl = cfg.SSTab1
                                             Using bmp As New Drawing.Bitmap(tabs.Width, tabs.Height)
                                                 tabs.DrawToBitmap(bmp, New Drawing.Rectangle(Drawing.Point.Empty, bmp.Size))
                                                 Dim r = tabs.GetTabRect(1)
                                                 header = bmp.GetPixel(r.X + 3, r.Y + r.Height \ 2)
                                             End Using
                                             cfg.BeginInvoke(Sub() cfg.cmdExit.PerformClick())
                                             Return True
                                         End Function)
        Assert.Equal(Drawing.SystemColors.Control.ToArgb(), header.ToArgb())
    End Sub
End Class
