''' <summary>
''' LockView's Wizards, More Windows codes and Read/Write Lock (no lock connected), as an operator
''' drives them from the main form. Rows these tests write carry the tag H-wiz.
''' </summary>
Public Class WizardsAndMoreTests
    Private Const WizUser As String = "H-wiz-user"

    Shared Sub New()
        LockViewSession.Prepare()
    End Sub

    ''' <summary>Clicks the button of a window whose caption is text (as "&amp;Yes" shows "Yes").</summary>
    Private Shared Sub ClickButton(f As Control, text As String)
        For Each c As Control In f.Controls
            If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = text Then CType(c, Button).PerformClick() : Return
            ClickButton(c, text)
        Next
    End Sub

    ''' <summary>Walks the User wizard from the Wizards window as an operator does: a new user
    ''' named WizUser with a PIN typed twice, No to each question, Save on the summary, back to the
    ''' Wizards window and on to the main form (Manual Mode); a page that does not move on is left
    ''' by Exit. Notes the pages shown with their headers; returns the message boxes closed.</summary>
    Private Shared Function WalkUserWizard(pin As String, pinAgain As String, pages As List(Of String), heads As Dictionary(Of String, String)) As List(Of String)
        Dim nextClicked As Boolean
        Return LockViewSession.WithModalsClosed(
            Sub()
                Dim m = LogIn()
                m.mnuWizards.PerformClick()
                m.Close()
            End Sub,
            Function(f)
                Dim ws = TryCast(f, frmWizards)
                If ws IsNot Nothing Then
                    ' The User wizard is chosen as the window opens; Next opens it (once).
                    If Not nextClicked Then
                        nextClicked = True
                        ws.BeginInvoke(Sub() ws.cmdNext.PerformClick())
                    ElseIf Not Application.OpenForms.OfType(Of frmWiz).Any() Then
                        ws.BeginInvoke(Sub() ws.cmdExpert.PerformClick())
                    End If
                    Return True
                End If
                Dim w = TryCast(f, frmWiz)
                If w Is Nothing Then Return False
                If sCurrPanelName = "" Then Activate(w) : Return True
                ' a message box over the wizard is answered first
                If Application.OpenForms.Cast(Of Form).Any(Function(x) x.GetType().Name = "MessageBoxForm") Then Return True
                ' The buttons are clicked after this tick, so that a message box they open is closed.
                Dim page = sCurrPanelName
                If pages.LastOrDefault() = page Then
                    If w.cmdEvent(2).Enabled Then w.BeginInvoke(Sub() w.cmdEvent(0).PerformClick())  ' Exit
                    Return True
                End If
                pages.Add(page)
                heads(page) = w.rtbHead.Text
                Select Case page
                    Case "LUname" : w.txt(0).Text = WizUser : w.txt(1).Text = "Wizard Walker"
                    Case "CredEnterPINManual" : w.txt(0).Text = pin : w.txt(1).Text = pinAgain
                End Select
                w.BeginInvoke(Sub()
                                  Select Case page
                                      Case "SuperYN", "SpecialYN", "AccessYN", "AnotherYN" : w.cmdYN(1).PerformClick()   ' No
                                      Case "Summary" : w.cmdEvent(3).PerformClick()                                       ' Save
                                      Case "WhatNext" : w.cmd(2).PerformClick()                                           ' Wizard Main
                                      Case Else : w.cmdEvent(2).PerformClick()                                            ' Next >>
                                  End Select
                              End Sub)
                Return True
            End Function)
    End Function

    <Fact>
    Public Sub UserWizardAddsAUserPageByPage()
        Sql("DELETE FROM UserDef WHERE UserName = @p0", WizUser)
        Dim pages As New List(Of String), heads As New Dictionary(Of String, String)
        WalkUserWizard("739104", "739104", pages, heads)

        Assert.Equal({"UserWizMode", "LUname", "CredType", "CredEnterPIN1", "CredEnterPINManual", "SuperYN", "SpecialYN", "Summary", "AccessYN", "AnotherYN", "WhatNext"}, pages)
        Assert.Contains(WizUser, heads("CredType"))
        Assert.Equal("Wizard Walker", Sql("SELECT FullName FROM UserDef WHERE UserName = @p0 AND Deleted = 0", WizUser))
    End Sub

    ''' <summary>The Lock wizard walked to its temperature page (Manual Configuration, No to the
    ''' questions but Yes to special attributes and to a temperature lock): with a minimum typed and
    ''' the maximum left blank, Celsius shows the minimum and the maximum's default of 10 converted
    ''' from Fahrenheit. The wizard is left by Exit, so no lock is saved.</summary>
    <Fact>
    Public Sub LockWizardCelsiusDefaultsABlankMaximum()
        Dim pages As New List(Of String), minMax As String() = Nothing, nextClicked As Boolean
        ' As in a new LockView process: no wizard page shown yet, no Read/Write window open (an
        ' earlier test's flags outlive its LockView).
        sCurrPanelName = "" : IsReadWriteOpen = False
        Dim closed = LockViewSession.WithModalsClosed(
            Sub()
                Dim m = LogIn()
                m.mnuWizards.PerformClick()
                m.Close()
            End Sub,
            Function(f)
                Dim ws = TryCast(f, frmWizards)
                If ws IsNot Nothing Then
                    ' The Lock wizard's picture is clicked, then Next opens it (once).
                    If Not nextClicked Then
                        nextClicked = True
                        ws.BeginInvoke(Sub()
                                           GetType(Microsoft.VisualBasic.PowerPacks.Shape).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(ws.shpLocks, {EventArgs.Empty})
                                           ws.cmdNext.PerformClick()
                                       End Sub)
                    ElseIf Not Application.OpenForms.OfType(Of frmWiz).Any() Then
                        ws.BeginInvoke(Sub() ws.cmdExpert.PerformClick())
                    End If
                    Return True
                End If
                Dim w = TryCast(f, frmWiz)
                If w Is Nothing Then Return False
                If sCurrPanelName = "" Then Activate(w) : Return True
                If Application.OpenForms.Cast(Of Form).Any(Function(x) x.GetType().Name = "MessageBoxForm") Then Return True
                ' A page that does not move on (the temperature page after Celsius) is noted and left by Exit.
                Dim page = sCurrPanelName
                If pages.LastOrDefault() = page Then
                    If minMax Is Nothing Then minMax = {w.txtMin.Text, w.txtMax.Text}
                    w.BeginInvoke(Sub() w.cmdEvent(0).PerformClick())                                    ' Exit
                    Return True
                End If
                pages.Add(page)
                Select Case page
                    Case "LUname" : w.txt(0).Text = "H-wiz-lock"
                    Case "EnterSnSetupCode" : w.txt(0).Text = "4900000000000021" : w.txt(1).Text = "4921"
                    Case "TempConfig" : w.txtMin.Text = "50" : w.txtMax.Text = ""
                End Select
                w.BeginInvoke(Sub()
                                  Select Case page
                                      Case "AutoManual" : w.opt(1).PerformClick() : w.cmdEvent(2).PerformClick()   ' Manual Configuration, Next >>
                                      Case "AuxSwitchYN", "LanYN", "LockOutYN" : w.cmdYN(1).PerformClick()         ' No
                                      Case "SpecialYN", "TempLockYN" : w.cmdYN(0).PerformClick()                   ' Yes
                                      Case "TempConfig" : w.optC.PerformClick()                                     ' Celsius
                                      Case Else : w.cmdEvent(2).PerformClick()                                      ' Next >>
                                  End Select
                              End Sub)
                Return True
            End Function)
        sCurrPanelName = ""   ' and none shown for the next test's wizard

        Assert.Equal("TempConfig", pages.Last())
        Assert.Equal({"10.0", "-12.2"}, minMax)   ' 50 and 10 degrees Fahrenheit in Celsius
        Assert.DoesNotContain(closed, Function(s) s.Contains("Error"))
    End Sub

    <Fact>
    Public Sub MoreWindowsCodeOpensItsWindow()
        Dim docsOpen As Boolean
        LockViewSession.WithModalsClosed(
            Sub()
                Dim m = LogIn()
                m.mnuMore.PerformClick()
                docsOpen = Application.OpenForms.OfType(Of Global.ZenteBex.LockView.View.Forms.DocsForm)().Any()
                m.Close()
            End Sub,
            Function(f) TypeInput(f, "docs"))
        Assert.True(docsOpen)
    End Sub

    ''' <summary>Types the answer into LockView's input box and clicks OK.</summary>
    Private Shared Function TypeInput(f As Form, answer As String) As Boolean
        If Not f.Text.EndsWith(" - Input") Then Return False
        For Each c In AllControls(f)
            If c.GetType().Name = "TextEdit" Then CObj(c).EditValue = answer
        Next
        ClickButton(f, "OK")
        Return True
    End Function

    <Fact>
    Public Sub UnknownMoreWindowsCodeOpensNothingAndIsLogged()
        Dim before As Integer
        Dim after As Integer
        LockViewSession.WithModalsClosed(
            Sub()
                Dim m = LogIn()
                before = Application.OpenForms.Count
                m.mnuMore.PerformClick()
                after = Application.OpenForms.Count
                m.Close()
            End Sub,
            Function(f) TypeInput(f, "h-wiz-no-such-code"))
        Assert.Equal(before, after)
        Assert.EndsWith("INFO|More Windows: no window answers the code entered.", File.ReadAllLines(Path.Combine(ZenteBex.clsAppLogging.GetLoggingPath(), "Lockview.log")).Last(Function(l) l.Contains("More Windows")))
    End Sub

    <Fact>
    Public Sub ReadWriteListsALocksAuditTrailAndDeletesIt()
        Sql("DELETE FROM EntryLog WHERE SessionID = @p0; DELETE FROM EntryLogHistory WHERE SessionID = @p0", "H-wiz-S1")
        Sql("INSERT INTO EntryLogHistory (SessionID, LastNumber, DateTimeRead, Archived, LockSN, LockName) VALUES (@p0, 1, GETDATE(), 0, 'H-wiz-SN', 'H-wiz-lock')", "H-wiz-S1")
        Sql("INSERT INTO EntryLog (SessionID, Username, TypeofAccess, DateOfEntry, TimeOfEntry, LockSN) VALUES (@p0, @p1, 'PIN', GETDATE(), GETDATE(), 'H-wiz-SN')", "H-wiz-S1", WizUser)
        Dim listed As New List(Of String)
        LockViewSession.WithModalsClosed(
            Sub()
                Dim m = LogIn()
                m.mnuReadWriteLock.PerformClick()
                Dim rw = Application.OpenForms.OfType(Of eLock2_frmReadWrite)().Single()
                rw.SSTab1.Tab = 2                                        ' the Audit Trail page
                For i As Short = 0 To rw.lstEntryLog.ListCount - 1
                    listed.Add(rw.lstEntryLog.List(i))
                Next
                Dim mine = listed.FindIndex(Function(s) s.StartsWith("H-wiz-lock"))
                If mine >= 0 Then
                    rw.lstEntryLog.ListIndex = mine
                    rw.lstEntryLog.Selected(mine) = True
                    rw.cmdDeleteLockLog.PerformClick()
                End If
                m.Close()
            End Sub,
            Function(f)
                ' The operator answers Yes to the delete question.
                If Not f.Text.EndsWith(" - Question") OrElse Not f.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Any(Function(fi) TypeOf fi.GetValue(f) Is String AndAlso CStr(fi.GetValue(f)).Contains("permanently delete")) Then Return False
                ClickButton(f, "Yes")
                Return True
            End Function)
        Assert.Contains(listed, Function(s) s.StartsWith("H-wiz-lock"))
        Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM EntryLogHistory WHERE SessionID = @p0", "H-wiz-S1")))
        Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM EntryLog WHERE SessionID = @p0", "H-wiz-S1")))
    End Sub

    ''' <summary>Read/Write Lock's View Archive lists the archived sessions, not the current ones
    ''' (which the Audit Trail page lists and its Delete there would remove).</summary>
    <Fact>
    Public Sub ReadWriteArchiveListsOnlyArchivedSessions()
        Sql("DELETE FROM EntryLogHistory WHERE SessionID IN (@p0, @p1)", "H-wiz-S1", "H-wiz-S2")
        Sql("INSERT INTO EntryLogHistory (SessionID, LastNumber, DateTimeRead, Archived, LockSN, LockName) VALUES (@p0, 1, GETDATE(), 0, 'H-wiz-SN', 'H-wiz-lock'), (@p1, 1, GETDATE(), 1, 'H-wiz-SN', 'H-wiz-archived')", "H-wiz-S1", "H-wiz-S2")
        Dim listed As List(Of String) = Nothing
        Try
            LockViewSession.WithModalsClosed(
                Sub()
                    Dim m = LogIn()
                    m.mnuReadWriteLock.PerformClick()
                    Dim rw = Application.OpenForms.OfType(Of eLock2_frmReadWrite)().Single()
                    rw.SSTab1.Tab = 2                                        ' the Audit Trail page
                    rw.cmdViewArchive.PerformClick()
                    Dim archive = Application.OpenForms.OfType(Of Global.ZenteBex.LockView.View.Forms.AuditArchiveForm)().Single()
                    Dim gc = CType(archive.GetType().GetField("_gc1", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(archive), DevExpress.XtraGrid.GridControl)
                    Dim until = Now.AddSeconds(30)
                    While gc.DataSource Is Nothing AndAlso Now < until
                        Application.DoEvents()
                        Threading.Thread.Sleep(100)
                    End While
                    listed = NarcIdTests.Rows(gc)
                    archive.Close()
                    m.Close()
                End Sub)
        Finally
            Sql("DELETE FROM EntryLogHistory WHERE SessionID IN (@p0, @p1)", "H-wiz-S1", "H-wiz-S2")
        End Try
        Assert.Contains(listed, Function(s) s.StartsWith("H-wiz-archived|"))
        Assert.DoesNotContain(listed, Function(s) s.StartsWith("H-wiz-lock|"))
    End Sub
End Class
