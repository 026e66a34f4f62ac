' Checks the product license through an external licensing DLL and, when the product is unlicensed
' or in trial, shows a registration form and can run a registration wizard from a second DLL.
' SwAuthorized is the entry point. It moves the working directory to the application folder and
' initialises the licensing library against LockView.lic, retrying once after reinstalling the
' service. It then requests authorization and verifies the DLL with a challenge that Challenge32
' also computes locally, keeping the outcome in the shared bCkAuthorized flag. CallCasper sets up
' the wizard's text, options, custom fields and a product keyed by the machine's site code, runs
' the wizard and saves any returned site key. Failures are turned into readable text by
' LogCkErrMsg.
Imports DorteTia.VB6Library
Imports System.IO
Imports System.Runtime.InteropServices
Imports ZenteBex.LockView.Helpers

Module modCrypKey

    Public Const CASPER_URL = "http://licensing.lockvendor.example/casper"
    Public Const CASPER_EMAIL = "lockview_register@lockvendor.example"
    Public Const CASPER_EMAIL_SUBJECT = "Registration Request"
    Public Const SUPPORT_INFO = "* BrasaLor Security Products *" & vbCrLf &
                                "phone: 555.555.0100 (Mon-Fri 8am to 5pm US Central)" & vbCrLf &
                                "email: techsupport@lockvendor.example" & vbCrLf &
                                "web:   www.lockvendor.example"
    Public Const SUPPORT_PHONE = "555.555.0100"

    ''' <summary>
    ''' SwAuthorized resets this to False at the start of every call and returns its final value, so
    ''' it only reflects the most recent check.
    ''' </summary>
    Public bCkAuthorized As Boolean
    Public Const CKMK = "YOUR_CRYPKEY_MASTER_KEY"
    Public Const CKUK = "YOUR_CRYPKEY_USER_KEY"
    ''' <summary>
    ''' PASS_NUM and COMPANY_NUM feed Challenge32, whose result must equal CKChallenge32's for
    ''' DLLChallenge32 to report success.
    ''' </summary>
    Public Const PASS_NUM As Integer = 0
    Public Const COMPANY_NUM As Integer = 0

    ''' <summary>
    ''' SwAuthorized passes the license file path, the two keys, 0 and 40, and treats any negative
    ''' return as an initialisation failure.
    ''' </summary>
    Public Declare Function InitCrypkey Lib "crp32dll.dll" (ByVal filepath As String, ByVal MasterKey As String, ByVal UserKey As String, _
                                                            ByVal floppy As Integer, ByVal checktime As Integer) As Integer

    ''' <summary>
    ''' Receives the same two random numbers as Challenge32; DLLChallenge32 compares the two
    ''' results.
    ''' </summary>
    Public Declare Function CKChallenge32 Lib "crp32dll.dll" (ByVal Random1 As Integer, ByVal Random2 As Integer) As Integer

    Public Declare Function ReadyToTryDays Lib "crp32dll.dll" _
                (ByVal oplevel As Integer, ByVal numdays As Integer, ByVal version As Integer, ByVal Copies As Integer) As Integer

    ''' <summary>
    ''' SwAuthorized passes 0 when the registration form is forced and 1 otherwise; only a return of
    ''' 0 leads to the challenge check.
    ''' </summary>
    Public Declare Function GetAuthorization2 Lib "crp32dll.dll" (ByVal Decrement As Integer) As Integer

    ''' <summary>
    ''' Fills its four arguments by reference; GetTrialString and InTrial read authopt as 1 for a
    ''' day-limited trial, 2 for a run-limited trial and anything else as full licensing.
    ''' </summary>
    Public Declare Function GetRestrictionInfo Lib "crp32dll.dll" _
                (ByRef authopt As Integer, ByRef Start_date As Integer, _
                ByRef num_allowed As Integer, ByRef Num_used As Integer) As Integer

    ''' <summary>
    ''' CallCasper passes the value of a 64-character VB6FixedString as the buffer for the site
    ''' code.
    ''' </summary>
    Public Declare Function GetSiteCode Lib "crp32dll.dll" (ByVal siteCode As String) As Integer

    Public Declare Function SaveSiteKey Lib "crp32dll.dll" (ByVal SiteKey As String) As Integer

    Public Declare Function GetLevel Lib "crp32dll.dll" _
            (ByVal definedOptions As Integer) As Integer

    Public Declare Function GetOption Lib "crp32dll.dll" _
            (ByVal definedOptions As Integer, ByVal optionNum As Integer) As Integer


    ''' <summary>
    ''' LogCkErrMsg passes an 80-character fixed string as the text buffer for the explanation.
    ''' </summary>
    Public Declare Function ExplainErr2 Lib "crp32dll.dll" (ByVal functioncode As Integer, ByVal errcode As Integer, ByVal text As String) As Integer

    Public Declare Function EndCrypkey Lib "crp32dll.dll" () As Integer

    Public Declare Function KillLicense Lib "crp32dll.dll" (ByVal ConfirmCode As String) As Integer

    '*****************************  Casper functions ********************************
    Public Declare Sub CasperSetPersonalRequiredBits Lib "casper.dll" Alias "CasperSetPersonalRequiredBits" (ByRef casPRB As CasperPersonalRequiredBits)
    ''' <summary>
    ''' CallCasper saves the site key when this returns 2 and logs the error when it returns a
    ''' negative value.
    ''' </summary>
    Public Declare Function CasperWizard3 Lib "casper.dll" (ByVal windowHandle As Integer, _
        ByRef casper As CasperPurchase, ByRef options As CasperOptions2, ByVal allowAutoEmail As Integer, ByVal allowManualEmail As Integer) As Integer
    Public Declare Sub CasperClearProducts Lib "casper.dll" ()
    Public Declare Sub CasperAddProduct Lib "casper.dll" _
            (ByVal siteCode As String, ByVal ProductCode As String, _
             ByVal Description As String, ByVal price As String)
    Public Declare Function CasperSetStrings Lib "casper.dll" _
                    (ByVal casStrSize As Integer, ByRef casStrings As CasperStrings) As Integer
    Public Declare Sub CasperSetFieldDefaults Lib "casper.dll" _
                    (ByRef casFD As CasperFieldDefaults)
    ''' <summary>
    ''' Takes exactly ten items, matching the ten fields that ConfigCasperInputItems builds.
    ''' </summary>
    Public Declare Function CasperSetInputItems Lib "casper.dll" _
       (ByRef item1 As CasperInputItem, ByRef item2 As CasperInputItem, _
        ByRef item3 As CasperInputItem, ByRef item4 As CasperInputItem, _
        ByRef item5 As CasperInputItem, ByRef item6 As CasperInputItem, _
        ByRef item7 As CasperInputItem, ByRef item8 As CasperInputItem, _
        ByRef item9 As CasperInputItem, ByRef item10 As CasperInputItem) As Integer


    ''' <summary>
    ''' Returns True only when authorization returns 0 and the DLL answers the challenge correctly,
    ''' or when bAlwaysShowFrmReg is set and the form has been shown. Every exit path restores the
    ''' caller's current directory.
    ''' </summary>
    Function SwAuthorized(Optional ByVal bAlwaysShowFrmReg As Boolean = False) As Boolean
        Dim rstatus As Integer
        Dim ret As Integer
        Dim cur_dir As String = ""
        Dim licPath As String = ""
        Dim TriedCkService As Boolean

        On Error GoTo ErrH

        Application.UseWaitCursor = True
        bCkAuthorized = False

        ' Get current application path and set the current directory to it
        cur_dir = CurDir6("")
        Directory.SetCurrentDirectory(modErrorLogging.GetAppPath())

        licPath = GetAppPath() & "\LockView.lic"

' Retry target; TriedCkService ensures the jump back here happens at most once.
initCk:
        rstatus = InitCrypkey(licPath, CKMK, CKUK, 0, 40)

        If rstatus < 0 Then
            LogThisIDE("InitCrypkey() returned fail code: " & rstatus.ToString, "Crypkey", True, "ERROR")

            'Try Reinstalling the CrypKey service and relaunching 
            If rstatus = -24 And Not TriedCkService Then
                ' While the service reinstall runs, errors jump to the service message rather than
                ' the generic handler. The generic handler is restored before the retry.
                On Error GoTo CkServiceMsg
                LogThisIDE("Attempting CrypService install", "CrypKey", True, "ERROR")
                LaunchCrypkeyService()
                On Error GoTo ErrH
                ' Gives the reinstalled service three seconds to start before initialisation is
                ' attempted again.
                Threading.Thread.Sleep(3000)
                TriedCkService = True
                GoTo initCk
            End If
            ' Reached for any negative code other than a first -24, including -24 after the retry.
            GoTo CkServiceMsg
        End If

        ' Check if authorization is granted.
        If bAlwaysShowFrmReg Then
            rstatus = GetAuthorization2(0)
        Else
            rstatus = GetAuthorization2(1)
        End If

        ' A zero status still has to pass the challenge; any other status shows the registration
        ' form with that status.
        Select Case rstatus
            Case 0
                ' DLLChallenge32 returns -1 on mismatch, which is nonzero and therefore exits with
                ' the flag still False.
                ret = DLLChallenge32()
                If ret Then
                    LogThisIDE("CKChallenge Function Failed!", "CrypKey", True, "ERROR")
                    GoTo getOut
                Else
                    bCkAuthorized = True

                    ' Even when authorized, the form is shown during a trial or when the caller
                    ' asks for it.
                    If bAlwaysShowFrmReg Or InTrial() Then
                        Application.UseWaitCursor = False
                        ' The form receives the authorization status as text through its Tag.
                        frmRegister.Tag = CStr(rstatus)
                        frmRegister.Show(1)
                    End If
                End If
            Case Else
                Application.UseWaitCursor = False
                frmRegister.Tag = CStr(rstatus)
                frmRegister.Show(1)
                ' When the form was forced, the result counts as authorized once the form closes,
                ' whatever the status was.
                If bAlwaysShowFrmReg Then bCkAuthorized = True
        End Select

' Common exit for success, failed challenge and the service message.
getOut:
        'restore the original directory
        Application.UseWaitCursor = False
        SwAuthorized = bCkAuthorized
        Directory.SetCurrentDirectory(cur_dir)
        Exit Function

' Reports and logs any unexpected runtime error, then returns the flag as it stood.
ErrH:
        Application.UseWaitCursor = False
        MsgBox6(Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly, "In SwAuthorized")
        LogThisIDE("In SwAuthorized: " & Err.Number & " " & Err.Description, "Crypkey", True, "ERROR")
        ' Ignores errors here so that a failing directory restore cannot re-enter this handler.
        On Error Resume Next
        Directory.SetCurrentDirectory(cur_dir)
        SwAuthorized = bCkAuthorized
        Exit Function

' Shown when initialisation cannot succeed. The failure is logged with function code 8, and
' control then falls through to getOut, which returns False.
CkServiceMsg:
        MsgBox6("The product licensing service is not functioning." & vbCrLf & vbCrLf &
          "A computer reboot may be required. If rebooting does not help," & vbCrLf &
          "please contact your vendor for support.", MsgBoxStyle.Critical, "Cannot Continue!")

        LogCkErrMsg(8, rstatus)
        GoTo getOut
    End Function

    ''' <summary>
    ''' Runs Privilege.exe with arguments such as InstallCrypSvc "C:\App\setupex.exe" (format slot 1
    ''' is a quote, slot 0 the path) and waits for it. Failures are only logged, so SwAuthorized
    ''' retries regardless.
    ''' </summary>
    Private Sub LaunchCrypkeyService()

        Dim p As Process = Nothing

        Try

            Dim root As String = GetAppPath()
            p = Process.Start(New ProcessStartInfo() With {
                                          .FileName = root & "\Privilege.exe",
                                          .Arguments = String.Format("InstallCrypSvc {1}{0}{1}", root & "\setupex.exe", ControlChars.Quote),
                                          .CreateNoWindow = True
                              })

            ' Polls in five-second slices until the process exits, with no overall limit.
            Do While Not p.WaitForExit(5000)
            Loop
            If p.ExitCode <> 0 Then
                LogThisIDE("LaunchCrypkeyService Process ExitCode: " & p.ExitCode, "", True, "ERROR")
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            ' Releases the process handle on both the success and exception paths.
            If p IsNot Nothing Then p.Close()
        End Try

    End Sub

    '************************************************************************
    '* Get the message to display as to whether or not we are in trial and
    '* the type of trial
    Function GetTrialString() As String
        ' Builds a status line from the restriction info. For example, authopt 1 with Num_used 3
        ' and num_allowed 30 gives "Day 3 of 30 day trial license".
        Dim mystatus As Integer ' GetAuthorization variable
        Dim authopt As Integer
        Dim Start_date As Integer
        Dim num_allowed As Integer
        Dim Num_used As Integer

        'First we have to determine whether we are in trialware and, if so
        'the type of trial and how many uses/days are remaining
        'Always check in case we have registered in trialware
        mystatus = GetRestrictionInfo(authopt, Start_date, _
               num_allowed, Num_used)

        ' If we failed to get the info, return
        If mystatus <> 0 Then
            Return "Failed to get trial license details"
        End If

        ' Otherwise process it
        If authopt = 1 Then
            Return "Day " & Num_used & " of " & num_allowed & " day trial license"
        ElseIf authopt = 2 Then
            Return "Run # " & Num_used & " of " & num_allowed & " run trial license"
        Else
            Return "Product is fully licensed"
        End If

    End Function

    '************************************************************************
    '* Tell if we are in a trial period or not
    Function InTrial() As Boolean
        ' The return code of GetRestrictionInfo is ignored, so if the call fails and leaves
        ' authopt at 0, this reports no trial.
        Dim authopt As Integer
        Dim Start_date As Integer
        Dim num_allowed As Integer
        Dim Num_used As Integer

        GetRestrictionInfo(authopt, Start_date, num_allowed, Num_used)
        InTrial = authopt <> 0

    End Function

    ''' <summary>
    ''' Sets only the wizard titles, welcome text and serial-number prompts. The welcome text uses
    ''' the wizard's inline font tags to draw bullet characters.
    ''' </summary>
    Private Sub ConfigCasperStrings(ByRef str As CasperStrings)
        str.WizardTitleRegister = "LockView Registration Wizard"
        str.WelcomeTitle = "LockView Registration Wizard"
        str.WelcomeTextNetFmt = "The LockView Registration Wizard gives you the ability to register your software in seconds over the internet. It will:" & vbNewLine & vbNewLine & _
            "  <font Symbol>·<regular>  Gather and encrypt the required information" & vbNewLine & vbNewLine & _
            "  <font Symbol>·<regular>  Use the internet to send this information to our authorization center" & vbNewLine & vbNewLine & _
            "  <font symbol>·<regular>  Automatically register your product " & vbNewLine & vbNewLine & _
            "If an internet connection is not available the wizard will guide you through an email registration process" & vbNewLine & vbNewLine & _
            "Press the 'Next' button below to continue."
        str.SerialIntro = "Enter the 12-Digit Crypkey Serial Number found on the LockView USB flash drive WITH SPACES (Example: 1234 5678 9012)." & vbNewLine & _
                          "NOTE: This number is your Registration ID for LockView. " & vbNewLine & _
                          "Keep it in a safe place!  It will be needed if you run into a registration issue or need to transfer your license to a new PC."
        str.SerialNumber = "Crypkey Serial Number (with spaces)"
        str.NoSerialNumber = "The Crypkey Serial Number cannot be left blank."
    End Sub

    ''' <summary>
    ''' Leaves serial-number entry as the only accepted payment path and skips the purchase summary.
    ''' The three Zero fields are explicitly cleared.
    ''' </summary>
    Private Sub ConfigCasperOptions(ByRef opt As CasperOptions2)
        opt.WizardBitmap = 0
        opt.AcceptCreditCard = 0  'Must buy from Brasalor
        opt.AcceptSerialNumber = 1
        opt.AcceptMasterCard = 0  'Must buy from Brasalor
        opt.AcceptVisa = 0  'Must buy from Brasalor
        opt.AcceptAmericanExpress = 0 'Must buy from Brasalor
        opt.SkipPurchaseSummary = 1
        opt.Flags = 1
        opt.Zero1 = 0
        opt.Zero2 = 0
        opt.Zero3 = 0
    End Sub

    ''' <summary>
    ''' Builds ten labelled custom fields and hands them to the wizard. Indices 0, 1, 2 and 8, whose
    ''' labels end in "*", get InputType 2; the rest get 1.
    ''' </summary>
    Private Sub ConfigCasperInputItems()
        Dim items() As CasperInputItem = CreateArray6(Of CasperInputItem)(0, 10)
        Dim casFd As New CasperFieldDefaults(True)
        Dim i As Short
        Dim sVal As String = ""
        Dim casPRB As CasperPersonalRequiredBits
        Dim ret As Integer

        Try
            'Add an array of custom fields
            For i = 0 To 9
                Select Case i
                    Case 0
                        sVal = "Primary contact name: *"
                    Case 1
                        sVal = "Primary Contact Phone: *"
                    Case 2
                        sVal = "Secondary contact name: *"
                    Case 3
                        sVal = "IT contact:"
                    Case 4
                        sVal = "Operating system:"
                    Case 5
                        sVal = "SQL Version:"
                    Case 6
                        sVal = "BrasaLor eLock Model(s):"
                    Case 7
                        sVal = "Quantity purchased:"
                    Case 8
                        sVal = "Date of purchase: *"
                    Case 9
                        sVal = "Primary use of product:"
                End Select
                items(i).Description = sVal
                If (i = 0) Or (i = 1) Or (i = 2) Or (i = 8) Then
                    items(i).InputType = 2
                Else
                    items(i).InputType = 1
                End If
            Next

            ' Any return other than 1 is only logged; field defaults are still applied afterwards.
            ret = CasperSetInputItems(items(0), items(1), items(2), items(3), items(4), items(5), items(6), items(7), items(8), items(9))
            If ret <> 1 Then
                LogThisIDE("CasperSetInputItems returned error", "CrypKey", True, "ERROR")
            End If
            ' Pre-fills the tenth custom input with "Yes".
            casFd.CustomInputs(9) = "Yes"
            CasperSetFieldDefaults(casFd)

            ' Personal required bits are set, from a default structure, only when a debugger is
            ' attached.
            If System.Diagnostics.Debugger.IsAttached Then
                CasperSetPersonalRequiredBits(casPRB)
            End If

        Catch ex As Exception
            LogThisIDE(ex)
        End Try

    End Sub

    '****************************************************************************
    '* Call for implementation of registration wizard
    Function CallCasper() As Integer
        ' Returns the wizard's result code, or -6 if anything in the block throws.
        Dim casPurch As New CasperPurchase(True)
        Dim casStr As CasperStrings
        Dim casOpts As CasperOptions2
        Dim SiteCode As New VB6FixedString(64)
        Dim ret2 As Integer

        Try
            CasperClearProducts()
            'Store information to be passed to Casper in a CasperPurchase structure
            casPurch.Currency = "US Dollars"
            casPurch.Url = CASPER_URL
            casPurch.Email = CASPER_EMAIL
            casPurch.Subject = CASPER_EMAIL_SUBJECT
            ConfigCasperStrings(casStr)
            ' Passes the marshalled size of the structure together with the structure itself so
            ' the DLL can read it.
            ret2 = CasperSetStrings(Marshal.SizeOf(casStr), casStr)
            ConfigCasperOptions(casOpts)
            'Customer's perm. Site code should be returned here 
            ret2 = GetSiteCode(SiteCode.Value)
            If ret2 <> 0 Then
                'Log the error and bail out
                LogCkErrMsg(2, ret2)
                ' Raised inside the Try, so it reaches the Catch, shows a modal error and ends
                ' with -6.
                Err.Raise(-1003, , "GetSiteCode() returned error " & ret2 & " in CallCasper")
            End If

            ConfigCasperInputItems()
            ' The product is registered against the site code that was just read.
            CasperAddProduct(SiteCode.Value, "LockView Product", "LockView Test Add Product", "$1.00")

            ' The wait cursor is cleared while the user interacts with the wizard and set again
            ' afterwards.
            Application.UseWaitCursor = False
            ret2 = CasperWizard3(Nothing, casPurch, casOpts, 1, 1)
            Application.UseWaitCursor = True

            If ret2 = 2 Then
                SaveThisSiteKey(casPurch.SiteKey)
            ElseIf ret2 < 0 Then
                LogThisIDE("casPurch Error String: " & casPurch.ErrorMessage, "CrypKey", False, "ERROR")
                LogCkErrMsg(5, ret2)
            End If

            CallCasper = ret2
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
            GoTo bailOut
        End Try
        Exit Function

bailOut:
        CallCasper = -6
    End Function

    ''' <summary>
    ''' A negative result is logged with a non-empty message, so LogCkErrMsg also shows the error to
    ''' the user.
    ''' </summary>
    Sub SaveThisSiteKey(ByVal sSiteKey As String)
        Dim ret As Integer

        LogThisIDE("Saving SiteKey: " & sSiteKey, "CrypKey", True, "ERROR")
        ret = SaveSiteKey(sSiteKey)
        If ret < 0 Then
            LogCkErrMsg(3, ret, "SaveThisSiteKey")
        End If
    End Sub


    '************************************************************************
    '********************   Show an Error msg from the Error code
    Sub LogCkErrMsg(ByVal func As Integer, ByVal err As Integer, Optional ByVal msg As String = "")
        ' The function codes used in this module are 2 (site code), 3 (saving the site key), 5
        ' (wizard) and 8 (initialisation). A non-empty msg only switches on the modal box; its
        ' text is not displayed.
        Dim ret As Integer
        Dim errtext As New VB6FixedString(80)

        ret = ExplainErr2(func, err, errtext.Value)

        LogThisIDE("In Function Code " & func & " : Error Code " & err & vbCrLf & errtext.Value, "CrypKey", True, "ERROR")
        If msg <> "" Then
            FormHelper.ModalMsgError(err & " " & errtext.Value)
        End If


    End Sub

    '********************* DLL INIT
    Function DLLChallenge32() As Integer
        ' Returns 0 when the local and DLL challenge results match and -1 otherwise. Each random
        ' value is 32766 * Rnd() + 1 rounded by CShort, which falls between 1 and 32767.
        Dim rand1 As Short
        Dim rand2 As Short
        Dim authCode As Integer
        Dim originalChallenge As Integer

        rand1 = CShort(32766 * Rnd() + 1)
        rand2 = CShort(32766 * Rnd() + 1)

        originalChallenge = Challenge32(rand1, rand2)

        ' The next two lines meant for compiled versions only
        Randomize()
        authCode = CKChallenge32(rand1, rand2)

        If originalChallenge <> authCode Then
            DLLChallenge32 = -1
        Else
            DLLChallenge32 = 0
        End If

    End Function

    ''' <summary>
    ''' For temp from 2 to 10, multiplies pass by the two sums of integer quotients, reducing both
    ''' operands modulo 32769. With both constants at 0 and rand1 = 1, the step at temp 2 multiplies
    ''' by 1 \ 2 = 0, so the result is 0.
    ''' </summary>
    Function Challenge32(ByVal rand1 As Integer, ByVal rand2 As Integer) As Integer
        Dim temp As Short
        Dim pass As Integer
        Dim PasS_No As Integer
        Dim Company_No As Integer
        Dim Pass_No2 As Integer


        temp = 2
        pass = 1
        PasS_No = PASS_NUM
        Pass_No2 = PasS_No / 2
        Company_No = COMPANY_NUM
        While temp < 11
            pass = (pass Mod 32769) * ((rand1 \ temp Mod 32769) + (Company_No \ temp Mod 32769))
            pass = (pass Mod 32769) * ((rand2 \ temp Mod 32769) + (Pass_No2 \ temp Mod 32769))
            temp += 1
        End While


        Challenge32 = pass
    End Function

End Module
