Imports System.Runtime.InteropServices

''' <summary>
''' Sequential layout keeps declaration order in memory. Adding, removing or reordering any of these
''' 118 string fields shifts every later field.
''' </summary>
<StructLayout(LayoutKind.Sequential)>
Friend Structure CasperStrings
    ' original names
    Public WizardTitlePurchase As String ' IDS_WIZARDTITPUR     - Title when purchasing an update     
    Public WizardTitleRegister As String ' IDS_WIZARDTITREG     - Title when registering for full version
    Public Cancel As String ' IDS_CANCEL          - Cancel button in all wizard pages
    ''' <summary>
    ''' Brackets escape the keyword Next; the field itself is simply named Next.
    ''' </summary>
    Public [Next] As String ' IDS_NEXT            - Next button in all wizard pages
    Public Previous As String ' IDS_PREV            - Previous page button in all wizard pages
    Public Yes As String ' IDS_YES             - Yes button and also after email conf
    Public No As String ' IDS_NO              - No button and also after email conf
    Public OK As String ' IDS_OK              - OK button and also after email conf
    Public Finish As String ' IDS_FINISH          - Final button when everything is finished
    ''' <summary>
    ''' Brackets escape the keyword Error; the field is named Error.
    ''' </summary>
    Public [Error] As String ' IDS_ERROR           - "Error" heading in case of any errors
    Public PressNext As String ' IDS_PRESSNEXT      - Press next to move to next page (w/o the direction)
    Public CancelConfirm As String ' IDS_CANCELCONFIRM   - Made sure the user wants to exit
    Public CurrencyDescription As String ' IDS_CURRENCYDESCRIP - International currency names
    Public NoPubKey As String ' IDS_NOPUBKEY        - NO msg v binary public key
    Public NoInetCli As String ' IDS_NOINETCLI      - No internet client defined to send email
    Public NoWebBrowser As String ' IDS_NOWEBBROWSER    - No Web browser found on system to launch a page
    ' Page 1: prompt for email address with verification
    Public EmailVerifyTitle As String    ' Email address confirm title
    Public EmailVerifyInstruction As String  ' Ask user to verify email
    Public EmailVerifyYouEntered As String   ' Confirm you entered a given address
    Public EmailVerifyRightConfirm As String ' Confirm that this is the right address?
    ' ' Page 2: Welcome page
    Public WelcomeTitle As String         ' Welcome page title
    ''' <summary>
    ''' Fields ending in Fmt hold format strings, so their placeholders must keep matching the
    ''' values formatted into them.
    ''' </summary>
    Public WelcomeTextEmailFmt As String ' Welcome page text (format string)
    Public WelcomeTextNetFmt As String  ' Welcome page text (format string)
    ' Page 3: Summary page
    Public SummaryInstructionsFmt As String   ' Summary page instructions
    Public SummaryProductCode As String    ' Summary page product code header
    Public SummaryDescription As String     ' Summary page description heading
    Public SummaryPrice As String         ' Summary page price heading
    Public SummaryCost As String       ' Summary page cost heading
    Public PayMethodFmt As String          ' Format string for buy method - leave room for selected
    ' Page 4a: SerialNumber
    Public HaveSerialNumber As String
    Public SerialIntro     As String ' before serialnum/ccard
    Public SerialGoBack As String ' SerialNum and CreditCard must go back
    Public SerialNumber As String ' Serial: xxxxxx-xxxxxx-xxxxxxx-xx
    Public EmailAddress As String ' Email: <email address entered>
    Public NoSerialNumber As String ' Please enter a serial number
    Public NoEmailAddress As String ' Please enter an email address
    Public BadEmailAddress As String ' <email address> is not a proper email address.
    'Page 4b: CreditCard Entry
    Public CreditCardInstructions As String
    Public CreditCardType As String
    Public CreditCardVisa As String
    Public CreditCardMasterCard As String
    Public CreditCardAmExp As String
    Public CreditCardName As String
    Public CreditCardNumber As String
    Public CreditCardExpiration As String
    Public CreditCardNoName As String ' You did not enter a name
    Public CreditCardNoNumber As String
    Public CreditCardNoType As String ' Select Amex, MasterCard, or Visa
    Public CreditCardNoDate As String ' Expiration Date
    Public CreditCardBadNumber As String
    ''' <summary>
    ''' Personal-detail labels continue here without a page heading. Their position in the layout
    ''' still counts like any other field.
    ''' </summary>
    Public PersIntro As String
    Public PersFirstName As String
    Public PersLastName As String
    Public PersCompany As String
    Public PersAddress As String
    Public PersMoreAddress As String
    Public PersCity As String
    Public PersState As String
    Public PersCode As String
    Public PersCountry As String
    Public PersPhone As String
    Public PersFax As String
    Public PersEmail As String
    Public PersEmpty As String
    ''' <summary>
    ''' Tax, net-send and email groups follow directly. Keep each field in place rather than
    ''' regrouping by page.
    ''' </summary>
    Public TaxCountryQuestion As String
    Public TaxStateQuestion As String
    Public TaxIntro As String
    Public TaxProductCost As String
    Public TaxTotalCost As String
    Public NetSendIntro As String
    Public NetSendBadSerial As String
    Public NetSendFail As String
    Public NetSendSuccess As String
    Public AskForEmail As String
    Public EmailMethodIntroFmt As String
    Public EmailMethodManual As String
    Public EmailMethodHelp As String
    Public AutoEmailIntro As String
    Public AutoEmailStatus As String
    Public AutoEmailStatusConnect As String
    Public AutoEmailStatusEst As String
    Public AutoEmailStatusDis As String
    Public AutoEmailStatusDone As String
    Public AutoEmailFailureErr As String
    Public ManualEmailToFmt As String
    Public ManualEmailSubFmt As String
    Public ManualEmailBodyFmt As String
    Public VerifyEmailIntro As String
    Public VerifyEmailEntered As String
    Public VerifyEmailIsCorrect As String
    Public FinalTextEmailFmt As String
    Public FinalTextDirectFmt As String
    ''' <summary>
    ''' The Error group also holds success texts (ErrorSuccess, ErrorSuccessEmail), so do not treat
    ''' the prefix as failure-only.
    ''' </summary>
    Public ErrorBadResponse As String
    Public ErrorBadFormat As String
    Public ErrorInternalConvert As String
    Public ErrorSuccess As String
    Public ErrorPubKey As String
    Public ErrorNoProducts As String
    Public ErrorUnknownOption As String
    Public ErrorNoInetCli As String
    Public ErrorNoSendMethod As String
    Public ErrorUserCanceled As String
    Public ErrorSuccessEmail As String
    Public PayBySerialNumber As String
    Public PayByCreditCard As String
    Public PayByPayPal As String
    Public PayPalIDError As String
    Public Step1 As String
    Public Step1Instructions As String
    Public Step1PayPal As String
    Public Step2 As String
    Public Step2Instructions As String
    Public Step2SiteKey As String
    Public PayPalSiteKeyNotPaid As String
    Public PayPalSiteKeyBadID As String
    Public PayPalSiteKeyError As String
    Public PayPalTimeoutError As String
    ''' <summary>
    ''' Last field. Anything added after it still changes the total size of the structure.
    ''' </summary>
    Public Notice As String
End Structure

''' <summary>
''' Sequential layout of 11 Integer fields, each 4 bytes: 44 bytes, with FirstName at offset 0 and
''' Fax at offset 40.
''' </summary>
<StructLayout(LayoutKind.Sequential)>
Friend Structure CasperPersonalRequiredBits
    ' original names
    Public FirstName As Integer
    ''' <summary>
    ''' Each field keeps a fixed 4-byte slot. Changing a type to Boolean or Short would move every
    ''' later offset.
    ''' </summary>
    Public LastName As Integer
    Public Company As Integer
    Public Address As Integer
    Public AdditionalAddress As Integer
    Public City As Integer
    Public PostalCode As Integer
    Public State As Integer
    Public Country As Integer
    Public Phone As Integer
    Public Fax As Integer
End Structure

''' <summary>
''' 11 Integers give 44 bytes. WizardBitmap is at offset 0 and Flags at offset 28.
''' </summary>
<StructLayout(LayoutKind.Sequential)>
Friend Structure CasperOptions2
    Public WizardBitmap As Integer
    Public AcceptCreditCard As Integer
    Public AcceptSerialNumber As Integer
    Public AcceptMasterCard As Integer
    Public AcceptVisa As Integer
    Public AcceptAmericanExpress As Integer
    Public SkipPurchaseSummary As Integer
    Public Flags As Integer
    ''' <summary>
    ''' Zero1 to Zero3 keep their slots at offsets 32, 36 and 40. Removing them shrinks the
    ''' structure to 32 bytes.
    ''' </summary>
    Public Zero1 As Integer
    Public Zero2 As Integer
    Public Zero3 As Integer
End Structure
