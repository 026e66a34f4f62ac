Public Class VB6LibraryTests

    Private Shared Function VbErrorNumber(action As Action) As Integer
        Try
            action()
        Catch ex As Exception
            Return Err.Number
        End Try
        Return 0
    End Function

    <Fact>
    Public Sub TwipsOfAControlBecomePixelsOfItsForm()
        Using f As New TestForm()
            Dim tpp As Single = SupportMethods.TwipsPerPixelX()
            Assert.Equal(CInt(1500 / tpp), VB6Utils.ToPixelX(f.txtName, 1500, False))
            Assert.Equal(100 * tpp, VB6Utils.FromPixelX(f.txtName, 100, True))
            f.ScaleMode = VBRUN.ScaleModeConstants.vbPixels
            Assert.Equal(1500, VB6Utils.ToPixelX(f.txtName, 1500, False))
        End Using
    End Sub

    <Fact>
    Public Sub PictureBoxScalesItsControlsInItsOwnScaleMode()
        Using f As New VB6Form()
            Dim pic As New VB6PictureBox()
            Dim txt As New VB6TextBox()
            f.Controls.Add(pic)
            pic.Controls.Add(txt)
            pic.ScaleMode = VBRUN.ScaleModeConstants.vbPoints
            ' a point is 20 twips
            Assert.Equal(CInt(72 * 20 / SupportMethods.TwipsPerPixelX()), VB6Utils.ToPixelX(txt, 72, False))
            pic.ScaleMode = VBRUN.ScaleModeConstants.vbPixels
            Assert.Equal(72, VB6Utils.ToPixelX(txt, 72, False))
        End Using
    End Sub

    <Fact>
    Public Sub FormControlsRaiseTheirVB6EventsAndKeepTheirValues()
        Using f As New TestForm()
            f.txtName.Text = "Door 1"
            Assert.Equal(1, f.ChangeCount)
            Assert.Equal("Door 1", f.txtName.Text)

            f.chkActive.Value = VBRUN.CheckBoxConstants.vbChecked
            Assert.Equal(1, f.ChkClicks)
            Assert.Equal(VBRUN.CheckBoxConstants.vbChecked, f.chkActive.Value)
            Assert.True(f.chkActive.Checked)

            f.cboKind.AddItem("Lock")
            f.cboKind.AddItem("Cabinet")
            f.cboKind.ListIndex = 1
            Assert.Equal(1, f.CboClicks)
            Assert.Equal("Cabinet", f.cboKind.Text)

            f.chkDay(1).Value = VBRUN.CheckBoxConstants.vbChecked
            Assert.Equal(New Short() {1}, f.DayClicks.ToArray())
            Assert.Equal(CShort(1), f.chkDay_001.Index)
        End Using
    End Sub

    <Fact>
    Public Sub RichTextBoxTakesTextAndRefusesALeadingNullChar()
        Using rtb As New VB6RichTextBox()
            rtb.Text = "Door 1"
            Assert.Equal("Door 1", rtb.Text)
            Assert.Equal(7, VbErrorNumber(Sub() rtb.Text = ControlChars.NullChar & "x"))
            Assert.Equal("Door 1", rtb.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RichTextBoxTakesRtfAsRtfAndPlainTextAsText()
        Using rtb As New VB6RichTextBox()
            rtb.ErrorOnInvalidRtf = True
            rtb.TextRTF = "{\rtf1\ansi Door \b 1\b0}"
            Assert.Equal("Door 1", rtb.Text.TrimEnd())
            rtb.TextRTF = "Log of door 2"
            Assert.Equal("Log of door 2", rtb.Text)
            rtb.SelStart = 13
            rtb.SelText = ": C:\Locks\Door2.log"
            Assert.Equal("Log of door 2: C:\Locks\Door2.log", rtb.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RichTextBoxSpanFindsItsEndFromTheStartAndFromTheEnd()
        Using rtb As New VB6RichTextBox()
            rtb.Text = "Door 12, Cabinet"
            rtb.SelStart = 0
            rtb.Span("Dor")
            Assert.Equal("Door", rtb.SelText)
            rtb.SelStart = rtb.Text.Length
            rtb.Span("Cabinet", False)
            Assert.Equal("Cabinet", rtb.SelText)
        End Using
    End Sub

    <Fact>
    Public Sub RichTextBoxUpToStopsBeforeTheFirstCharacterOfTheSet()
        Using rtb As New VB6RichTextBox()
            rtb.Text = "Door 12, Cabinet"
            rtb.SelStart = 0
            rtb.UpTo("0123456789")
            Assert.Equal(5, rtb.SelStart)
        End Using
    End Sub

    <Fact>
    Public Sub ChooseIsOneBasedAsInVB6()
        Assert.Equal("Door", VB6Methods.Choose6(1, "Door", "Cabinet"))
        Assert.Equal("Cabinet", VB6Methods.Choose6(2, "Door", "Cabinet"))
    End Sub

    <Fact>
    Public Sub KeyPressHandlerCancelsOrReplacesTheKey()
        Using f As New TestForm()
            Dim digit As New KeyPressEventArgs("5"c)
            VB6Utils.DispatchKeyPressEvent(f.txtName, digit)
            Assert.True(digit.Handled)
            Dim letter As New KeyPressEventArgs("a"c)
            VB6Utils.DispatchKeyPressEvent(f.txtName, letter)
            Assert.False(letter.Handled)
            Assert.Equal("A"c, letter.KeyChar)
        End Using
    End Sub

    <Fact>
    Public Sub ListBoxItemRemovedByCodeRaisesNoClick()
        Dim f As New VB6Form(), lst As New VB6ListBox()
        f.Controls.Add(lst)
        Dim clicks As Integer, listIndex As Integer
        AddHandler lst.Click, Sub() clicks += 1
        AddHandler f.Shown, Sub()
                                lst.AddItem("Door 1")
                                lst.AddItem("Door 2")
                                lst.ListIndex = 1
                                lst.RemoveItem(1)
                                listIndex = lst.ListIndex
                                f.Close()
                            End Sub
        Application.Run(f)
        ' only the ListIndex set by code clicks, as in VB6; removing the selected item does not
        Assert.Equal(-1, listIndex)
        Assert.Equal(1, clicks)
    End Sub

    <Fact>
    Public Sub ImageComboKeepsItemsOfEqualTextApart()
        Using ic As New VB6ImageCombo()
            ic.ComboItems.Add(, , "Door")
            ic.ComboItems.Add(, , "Cabinet")
            ic.ComboItems.Add(, , "Door")
            ic.ComboItems.Remove(3)
            Assert.Equal(2, ic.Items.Count)
            Assert.Equal("Door", ic.Items(0).ToString())
            Assert.Equal("Cabinet", ic.Items(1).ToString())
        End Using
    End Sub

    <Fact>
    Public Sub ImageComboItemSelectedFalseDeselectsOnlyThatItem()
        Using ic As New VB6ImageCombo()
            ic.ComboItems.Add(, , "Door")
            ic.ComboItems.Add(, , "Cabinet")
            ic.ComboItems(2).Selected = True
            ic.ComboItems(1).Selected = False
            Assert.Same(ic.ComboItems(2), ic.SelectedItem)
            ic.ComboItems(2).Selected = False
            Assert.Null(ic.SelectedItem)
        End Using
    End Sub

    <Fact>
    Public Sub ListImageAddedMidListTakesItsSlotAndKey()
        Dim il As New VB6ImageList()
        il.ImageList = New ImageList()
        Dim picture = Function(c As Color)
                          Dim bmp As New Bitmap(16, 16)
                          Using g = Graphics.FromImage(bmp)
                              g.Clear(c)
                          End Using
                          Return bmp
                      End Function
        il.ListImages.Add(-1, "red", picture(Color.Red))
        il.ListImages.Add(-1, "green", picture(Color.Lime))
        il.ListImages.Add(1, "blue", picture(Color.Blue))
        Assert.Equal(1, il.ListImages("blue").Index)
        Dim keys(2) As String
        il.ImageList.Images.Keys.CopyTo(keys, 0)
        Assert.Equal(New String() {"blue", "red", "green"}, keys)
        Assert.Equal(Color.Blue.ToArgb(), DirectCast(il.ImageList.Images(0), Bitmap).GetPixel(8, 8).ToArgb())
        Assert.Equal(Color.Lime.ToArgb(), DirectCast(il.ImageList.Images(2), Bitmap).GetPixel(8, 8).ToArgb())
    End Sub

    <Fact>
    Public Sub CheckedListTakesAMultiSelectMode()
        Using lst As New VB6WLCheckedList()
            lst.MultiSelect = VBRUN.MultiSelectConstants.vbMultiSelectExtended
            Assert.Equal(VBRUN.MultiSelectConstants.vbMultiSelectExtended, lst.MultiSelect)
            lst.MultiSelect = VBRUN.MultiSelectConstants.vbMultiSelectNone
            Assert.Equal(VBRUN.MultiSelectConstants.vbMultiSelectNone, lst.MultiSelect)
        End Using
    End Sub

    <Fact>
    Public Sub PropertyBagContentsReadBackOnlyTheBagsOwnTypes()
        Dim bag As New VB6PropertyBag()
        bag.WriteProperty("Caption", "Door 1")
        bag.WriteProperty("Count", 3)
        bag.WriteProperty("BackColor", Color.Red)
        Dim copy As New VB6PropertyBag()
        copy.Contents = bag.Contents
        Assert.Equal("Door 1", copy.ReadProperty("CAPTION"))
        Assert.Equal(3, copy.ReadProperty("Count"))
        Assert.Equal(Color.Red, copy.ReadProperty("BackColor"))
        ' bytes of a bag that holds some other serializable type are not read
        bag.WriteProperty("Version", New Version(1, 2))
        Assert.ThrowsAny(Of Runtime.Serialization.SerializationException)(Sub() copy.Contents = bag.Contents)
        Assert.Null(copy.ReadProperty("Version"))
    End Sub

    <Fact>
    Public Sub CheckBoxRefusesAValueOutsideVB6Range()
        Using chk As New VB6CheckBox()
            Assert.Equal(380, VbErrorNumber(Sub() chk.Value = CType(5, VBRUN.CheckBoxConstants)))
            Assert.Equal(VBRUN.CheckBoxConstants.vbUnchecked, chk.Value)
        End Using
    End Sub

    <Fact>
    Public Sub MissingControlArrayElementIsError340()
        Using f As New TestForm()
            Assert.Equal(340, VbErrorNumber(Sub() f.chkDay(7).Value = VBRUN.CheckBoxConstants.vbChecked))
        End Using
    End Sub

    <Fact>
    Public Sub StringHelpersWorkAsInVB6()
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        Assert.Equal("1234.50", Format6(1234.5, "0.00"))
        Assert.Equal("  abc", Format6("abc", "@@@@@"))
        Assert.Equal("abc  ", Format6("abc", "!@@@@@"))
        Assert.Equal("ell", Mid6("Hello", 2, 3))
        Assert.Equal(5, Len6("Hello"))
    End Sub

    <Fact>
    Public Sub SetParamArrayIsCalledThroughTheHelpersClass()
        Dim door As String = Nothing, cabinet As String = Nothing
        VB6Helpers.SetParamArray(New String() {"Door 1", "Cabinet 2"}, door, cabinet)
        Assert.Equal("Cabinet 2", cabinet)
    End Sub

    <Fact>
    Public Sub VariantConvertsGoodInputAndRefusesBadInput()
        Dim v As VB6Variant = CVar6("12")
        Assert.Equal(12, CInt6(v))
        Assert.Equal(4, CInt6(" 3.5 "))
        Assert.ThrowsAny(Of InvalidCastException)(Sub() CInt6(CVar6("twelve")))
    End Sub

    <Fact>
    Public Sub VariantModKeepsItsOperandsInOrder()
        Dim v As VB6Variant = 7
        Assert.Equal(1, CInt6(v Mod CShort(3)))
        Assert.Equal(3, CInt6(CShort(3) Mod v))
    End Sub

    <Fact>
    Public Sub FileSystemObjectWritesAndReadsATextFile()
        Dim folder = Path.Combine(Path.GetTempPath(), "vb6lib-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Try
            Dim fso As New VB6FileSystemObject()
            Dim file = fso.BuildPath(folder, "Locks.txt")
            Dim ts = fso.CreateTextFile(file)
            ts.WriteLine("Lock 1")
            ts.Write("Lock 2")
            ts.Close()
            Assert.True(fso.FileExists(file))
            Dim rd = fso.OpenTextFile(file)
            Assert.Equal("Lock 1", rd.ReadLine())
            Assert.Equal("Lock 2", rd.ReadAll())
            rd.Close()
            ' file names in a folder's Files are keys without regard to case
            Assert.Equal("Locks.txt", fso.GetFolder(folder).Files("LOCKS.TXT").Name)
            Assert.Equal(5, VbErrorNumber(Sub() fso.GetFolder(folder).Files("missing.txt").ToString()))
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub ListViewSortsItsItemsAndKeepsTheSelection()
        Using f As New VB6Form()
            Dim inner As New ListView()
            f.Controls.Add(inner)
            Dim lv As New VB6ListView()
            lv.ListView = inner
            lv.ListItems.Add(-1, "k3", "Zeta")
            lv.ListItems.Add(-1, "k1", "Alpha")
            lv.ListItems.Add(-1, "k2", "Mid")
            ' the first item added to an empty list is selected
            Assert.Equal("Zeta", lv.SelectedItem.Text)
            lv.Sorted = True
            Assert.Equal("Alpha", lv.ListItems(1).Text)
            Assert.Equal("Zeta", lv.ListItems(3).Text)
            lv.SelectedItem = lv.ListItems("k2")
            Assert.Equal("Mid", lv.SelectedItem.Text)
        End Using
    End Sub

    <Fact>
    Public Sub LineControlIsDrawnOnItsForm()
        Using f As New VB6Form()
            f.ScaleMode = VBRUN.ScaleModeConstants.vbPixels
            f.ClientSize = New Size(120, 80)
            f.BackColor = Color.White
            Dim line As New VB6Line()
            line.ParentForm = f
            line.BorderColor = Color.Blue
            line.BorderWidth = 2
            line.X1 = 10 : line.Y1 = 40 : line.X2 = 110 : line.Y2 = 40
            Using bmp As New Bitmap(f.Size.Width, f.Size.Height)
                f.DrawToBitmap(bmp, New Rectangle(Point.Empty, f.Size))
                Dim blue As Integer = 0
                For x = 0 To bmp.Width - 1
                    For y = 0 To bmp.Height - 1
                        If bmp.GetPixel(x, y).ToArgb() = Color.Blue.ToArgb() Then blue += 1
                    Next
                Next
                ' a horizontal line 100 pixels long and 2 wide
                Assert.InRange(blue, 180, 220)
            End Using
            line.Visible = False
            Using bmp As New Bitmap(f.Size.Width, f.Size.Height)
                f.DrawToBitmap(bmp, New Rectangle(Point.Empty, f.Size))
                Assert.NotEqual(Color.Blue.ToArgb(), bmp.GetPixel(60, 40).ToArgb())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AutoRedrawFormKeepsWhatLineDraws()
        Using f As New VB6Form()
            f.ScaleMode = VBRUN.ScaleModeConstants.vbPixels
            f.ClientSize = New Size(120, 80)
            f.BackColor = Color.White
            f.AutoRedraw = True
            f.Line(VBRUN.GraphicsOptions.BoxFilled, 10, 10, 60, 50, ColorTranslator.ToOle(Color.Red))
            Using bmp As New Bitmap(f.Size.Width, f.Size.Height)
                f.DrawToBitmap(bmp, New Rectangle(Point.Empty, f.Size))
                ' the filled box from (10,10) to (60,50) is 50 x 40 red pixels, wherever the
                ' platform puts the client area in the bitmap
                Dim red As Integer = 0
                For x = 0 To bmp.Width - 1
                    For y = 0 To bmp.Height - 1
                        If bmp.GetPixel(x, y).ToArgb() = Color.Red.ToArgb() Then red += 1
                    Next
                Next
                Assert.Equal(50 * 40, red)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AutoRedrawPictureBoxKeepsWhatLineDrawsUntilCls()
        Using f As New VB6Form()
            Dim pic As New VB6PictureBox()
            f.Controls.Add(pic)
            pic.ScaleMode = VBRUN.ScaleModeConstants.vbPixels
            pic.ClientSize = New Size(100, 60)
            pic.BackColor = Color.White
            pic.AutoRedraw = True
            pic.DrawWidth = 3
            ' OLE colors: &HFF is red, &HFF0000 blue
            pic.Line(VBRUN.GraphicsOptions.vbGraphicsDefault, 0, 30, pic.ScaleWidth, 30, &HFF)
            pic.Line(VBRUN.GraphicsOptions.vbBoxFilled, 10, 5, 20, 15, &HFF0000)
            Assert.Equal(&HFF, pic.Point(50, 31))
            Assert.Equal(&HFF0000, pic.Point(15, 10))
            Assert.Equal(&HFFFFFF, pic.Point(50, 20))
            Assert.Equal(-1, pic.Point(pic.ScaleWidth, 10))
            Using bmp As New Bitmap(pic.Size.Width, pic.Size.Height)
                pic.DrawToBitmap(bmp, New Rectangle(Point.Empty, pic.Size))
                Dim red As Integer = 0
                For x = 0 To bmp.Width - 1
                    For y = 0 To bmp.Height - 1
                        If bmp.GetPixel(x, y).ToArgb() = Color.Red.ToArgb() Then red += 1
                    Next
                Next
                ' a line 100 pixels long and 3 wide is on the screen
                Assert.InRange(red, 250, 320)
            End Using
            pic.Cls()
            Assert.Equal(&HFFFFFF, pic.Point(50, 30))
        End Using
    End Sub

    <Fact>
    Public Sub FormMouseAndKeyEventsReachItsHandlers()
        Using f As New VB6Form()
            f.ScaleMode = VBRUN.ScaleModeConstants.vbPixels
            Dim seen As PointF = PointF.Empty
            AddHandler f.MouseMove, Sub(ByRef b As Short, ByRef s As Short, ByRef x As Single, ByRef y As Single) seen = New PointF(x, y)
            VB6Utils.DispatchMouseEvent(f, New MouseEventArgs(MouseButtons.None, 0, 30, 20, 0), "MouseMove")
            Assert.Equal(New PointF(30, 20), seen)
            AddHandler f.KeyPress, Sub(ByRef k As Short) k = 0
            Dim key As New KeyPressEventArgs("a"c)
            VB6Utils.DispatchKeyPressEvent(f, key)
            Assert.True(key.Handled)
        End Using
    End Sub

    <Fact>
    Public Sub FormShownInsideARunningLoopReturnsAtOnce()
        Dim outer As New VB6Form(), inner As New VB6Form()
        Dim returned As Boolean
        AddHandler outer.Shown, Sub()
                                    inner.Show()
                                    returned = inner.Visible
                                    inner.Close()
                                    outer.Close()
                                End Sub
        Application.Run(outer)
        Assert.True(returned)
    End Sub

End Class
