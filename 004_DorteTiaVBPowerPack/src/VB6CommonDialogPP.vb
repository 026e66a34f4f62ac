Option Strict On
Imports System.ComponentModel
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.MSComDlg

''' <summary>
''' Represents the VB6 CommonDialog control
''' </summary>
''' <remarks>
''' </remarks>
<ToolboxItem(True), VB6ObjectAttribute("MSComDlg.CommonDialog", DefaultMember:="Action", _
 IgnoreMembers:="Left|Top|Width|Height", _
 DependsOnAssemblies:="Microsoft.VisualBasic.PowerPacks.Vs.dll", Priority:=ControlPriority)> _
Public Class VB6CommonDialogPP
  Inherits VB6Library.VB6Component

  Private m_OpenFileDialog As System.Windows.Forms.OpenFileDialog
  ''' <summary>
  ''' Underlying .NET's OpenFileDialog
  ''' </summary>
  ''' <remarks>
  ''' If this property is Nothing during execution of ShowOpen then
  ''' a default instance is created
  ''' </remarks>
  Public Property OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Get
      Return m_OpenFileDialog
    End Get
    Set(ByVal value As System.Windows.Forms.OpenFileDialog)
      m_OpenFileDialog = value
    End Set
  End Property

  Private m_SaveFileDialog As System.Windows.Forms.SaveFileDialog
  ''' <summary>
  ''' Underlying .NET's SaveFileDialog
  ''' </summary>
  ''' <remarks>
  ''' If this property is Nothing during execution of ShowSave then
  ''' a default instance is created
  ''' </remarks>
  Public Property SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Get
      Return m_SaveFileDialog
    End Get
    Set(ByVal value As System.Windows.Forms.SaveFileDialog)
      m_SaveFileDialog = value
    End Set
  End Property

  Private m_ColorDialog As System.Windows.Forms.ColorDialog
  ''' <summary>
  ''' Underlying .NET's ColorDialog
  ''' </summary>
  ''' <remarks>
  ''' If this property is Nothing during execution of ShowColor then
  ''' a default instance is created
  ''' </remarks>
  Public Property ColorDialog As System.Windows.Forms.ColorDialog
    Get
      Return m_ColorDialog
    End Get
    Set(ByVal value As System.Windows.Forms.ColorDialog)
      m_ColorDialog = value
    End Set
  End Property

  Private m_FontDialog As System.Windows.Forms.FontDialog
  ''' <summary>
  ''' Underlying .NET's FontDialog
  ''' </summary>
  ''' <remarks>
  ''' If this property is Nothing during execution of ShowFont then
  ''' a default instance is created
  ''' </remarks>
  Public Property FontDialog As System.Windows.Forms.FontDialog
    Get
      Return m_FontDialog
    End Get
    Set(ByVal value As System.Windows.Forms.FontDialog)
      m_FontDialog = value
    End Set
  End Property

  Private m_PrintDialog As System.Windows.Forms.PrintDialog
  ''' <summary>
  ''' Underlying .NET's PrintDialog
  ''' </summary>
  ''' <remarks>
  ''' If this property is Nothing during execution of ShowPrinter then
  ''' a default instance is created
  ''' </remarks>
  Public Property PrintDialog As System.Windows.Forms.PrintDialog
    Get
      Return m_PrintDialog
    End Get
    Set(ByVal value As System.Windows.Forms.PrintDialog)
      m_PrintDialog = value
    End Set
  End Property

  '' saves the current directory (if the cdlOFNNoChangeDir flag is set)
  Private saveCurrDir As String

  ''' <summary>
  ''' Main method used to invoke dialog boxes
  ''' </summary>
  ''' <remarks>
  ''' Different than Microsoft's implementation, that declares the
  ''' Action property with read/write access and updates properties
  ''' sheet when the component is being designed.
  ''' </remarks>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public WriteOnly Property Action As Integer
    Set(ByVal value As Integer)
      Select Case value
        Case 1
          ShowOpen()
        Case 2
          ShowSave()
        Case 3
          ShowColor()
        Case 4
          ShowFont()
        Case 5
          ShowPrinter()
        Case 6
          ShowHelp()
        ' Only values 1 to 6 are accepted; anything else raises the invalid-property-value
        ' error.
        Case Else
          VB6Errors.InvalidPropertyValue()
      End Select
    End Set
  End Property

  Private Function TestFlag(ByVal bit As Integer) As Boolean
    ' True if any bit of the mask is set in Flags.
    Return (Me.Flags And bit) <> 0
  End Function

  ''' <summary>
  ''' Sets or clears only the bits of the mask and leaves every other bit of Flags as it was.
  ''' </summary>
  Private Sub SetFlag(ByVal bit As Integer, ByVal value As Boolean)
    If value Then
      Me.Flags = Me.Flags Or bit
    Else
      Me.Flags = Me.Flags And Not bit
    End If
  End Sub


  '' handles CancelError property, handles the IsMsgBoxActive flag
  Private Function ShowCommonDialog(ByVal dlg As CommonDialog) As Boolean
    Dim result As DialogResult
    Try
      ' The flag is set for the whole modal call, and the Finally resets it even when ShowDialog
      ' throws, so it never stays set after the dialog closes.
      VB6Support.IsMsgBoxActive = True
      result = dlg.ShowDialog()
    Finally
      VB6Support.IsMsgBoxActive = False
    End Try

    ' throw an exception if CancelError is True
    If result <> Windows.Forms.DialogResult.OK AndAlso _
          Me.CancelError Then
      Err.Raise(ErrorConstants.cdlCancel, , "Cancel was selected")
    End If

    Return (result = System.Windows.Forms.DialogResult.OK)
  End Function

  ''' <summary>
  ''' Shows the Open file dialog box
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  Public Sub ShowOpen()
    Dim dlg As OpenFileDialog = Me.OpenFileDialog
    ' A caller-supplied dialog is reused with its other settings intact. Otherwise a fresh one
    ' is built on every call and is not stored in the property.
    If dlg Is Nothing Then
      dlg = New OpenFileDialog()
    End If

    '' setup generic properties and validate settings
    InitializeFileDialog(dlg)

    '' must check the Flags property
    dlg.Multiselect = Not ((Me.Flags And FileOpenConstants.cdlOFNAllowMultiselect) = 0)
    dlg.CheckFileExists = Not ((Me.Flags And FileOpenConstants.cdlOFNFileMustExist) = 0)
    ' The read-only box is shown only while bit 4 is clear. Bit 1 pre-checks it and gets the
    ' user's answer back after the dialog closes.
    dlg.ShowReadOnly = ((Me.Flags And FileOpenConstants.cdlOFNHideReadOnly) = 0)
    dlg.ReadOnlyChecked = Not ((Me.Flags And FileOpenConstants.cdlOFNReadOnly) = 0)

    '' show this dialog to the client
    If Not ShowCommonDialog(dlg) Then Exit Sub

    '' now we have to update the FileName and Flags properties
    If Not dlg.Multiselect Then
      '' update the FileName and Flags properties
      ProcessFileResult(dlg)

      '' update ReadOnly flag in Flags property
      If dlg.ReadOnlyChecked Then
        Me.Flags = Me.Flags Or FileOpenConstants.cdlOFNReadOnly
      Else
        Me.Flags = Me.Flags And Not FileOpenConstants.cdlOFNReadOnly
      End If
    Else
      '' update the FileName property
      '' by concatenating the filenames in the FileNames array
      Dim sb As New System.Text.StringBuilder()
      ' Bit 524288 selects the NUL-separated format. For C:\d\a.txt and C:\d\b.txt it gives
      ' "C:\d" & ChrW(0) & "a.txt" & ChrW(0) & "b.txt": the folder, then the bare names. A single
      ' file keeps its full path.
      If (Me.Flags And FileOpenConstants.cdlOFNExplorer) <> 0 Then
        '' new style, filenames separated with NULLs
        If dlg.FileNames.Length() = 1 Then
          sb.Append(dlg.FileNames(0))
        Else
          sb.Append(System.IO.Path.GetDirectoryName(dlg.FileNames(0)))
          Dim i As Integer
          For i = 0 To dlg.FileNames.Length() - 1
            sb.Append(ChrW(0)).Append(System.IO.Path.GetFileName(dlg.FileNames(i)))
          Next
        End If
      Else
        '' old style (separated with spaces)
        sb.Append(System.IO.Path.GetDirectoryName(dlg.FileNames(0)))
        Dim i As Integer
        For i = 0 To dlg.FileNames.Length() - 1
          '' resulting string can't be longer than MaxFileSize
          sb.Append(" ").Append(System.IO.Path.GetFileName(VB6Utils.GetShortFileName(dlg.FileNames(i))))
        Next
      End If

      Me.FileName = sb.ToString()
      ' Truncation applies only when MaxFileSize is positive. With the default 260, a
      ' 300-character result is cut to its first 260 characters; 0 or a negative value leaves it
      ' whole.
      If (Me.MaxFileSize > 0) AndAlso (Me.MaxFileSize < Me.FileName.Length) Then
        Me.FileName = Me.FileName.Substring(0, Me.MaxFileSize)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Shows the Save As file dialog box
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  Public Sub ShowSave()
    Dim dlg As SaveFileDialog = Me.SaveFileDialog
    If dlg Is Nothing Then
      dlg = New SaveFileDialog()
    End If

    '' setup generic properties and validate settings
    InitializeFileDialog(dlg)

    '' process properties not yet used in InitializeFileDialog
    dlg.CheckFileExists = Not ((Me.Flags And FileOpenConstants.cdlOFNCreatePrompt) = 0)
    dlg.OverwritePrompt = Not ((Me.Flags And FileOpenConstants.cdlOFNOverwritePrompt) = 0)

    '' show this dialog to the client
    If Not ShowCommonDialog(dlg) Then Exit Sub

    '' update properties affected by the user's input
    ProcessFileResult(dlg)
  End Sub

  '' ShowOpen() and ShowSave() use this method to execute dialogs
  Private Sub InitializeFileDialog(ByVal dlg As FileDialog)
    '' assign properties
    dlg.DefaultExt = Me.DefaultExt
    dlg.Title = Me.DialogTitle
    dlg.FileName = Me.FileName
    dlg.InitialDirectory = Me.InitDir
    If Not String.IsNullOrEmpty(Me.Filter) Then
      ' If assigning Filter throws, the exception is swallowed and FilterIndex is skipped, so
      ' the dialog keeps whatever filter it already had.
      Try
        Dim f As String = Me.Filter
        '' remove ending | sign if any
        If f.EndsWith("|") Then
          f = f.Substring(0, f.Length - 1)
        End If
        '' add *.* if necessary
        Dim s() As String = f.Split("|"c)
        ' An odd count of parts means the last description has no pattern. "Text|*.txt|" loses
        ' its trailing bar, splits into 2 parts and stays unchanged; "Text|*.txt|All" splits
        ' into 3, so it becomes "Text|*.txt|All|*.*".
        If s.Length Mod 2 <> 0 Then
          f &= "|*.*"
        End If
        dlg.Filter = f
        dlg.FilterIndex = Me.FilterIndex
      Catch ex As Exception
        '' setting a wrong Filter may throw
      End Try
    End If

    '' handle the ShowHelp flag
    dlg.ShowHelp = ((Me.Flags And FileOpenConstants.cdlOFNHelpButton) <> 0)

    '' handled flags
    dlg.DereferenceLinks = ((Me.Flags And FileOpenConstants.cdlOFNNoDereferenceLinks) = 0)
    dlg.ValidateNames = ((Me.Flags And FileOpenConstants.cdlOFNNoValidate) = 0)
    dlg.RestoreDirectory = ((Me.Flags And FileOpenConstants.cdlOFNNoChangeDir) <> 0)
    dlg.CheckPathExists = ((Me.Flags And FileOpenConstants.cdlOFNPathMustExist) <> 0)

    '' NOTE: the following flags are exceptions that can be handled 
    ''   within ProcessFileResult() after the dialog is executed

    '' currently not handled is cdlOFNCreatePrompt, i.e. if output 
    ''    FileName doesn't exist, prompt the user for creation

    '' clear the cdlOFNExtensionDifferent flag
    Me.Flags = Me.Flags And Not FileOpenConstants.cdlOFNExtensionDifferent

    '' save the current dir
    saveCurrDir = System.IO.Directory.GetCurrentDirectory()
  End Sub

  '' this handles the common flags,
  '' by updating output properties such as FileName, Flags, etc.
  '' ShowOpen() and ShowSave() call this to update properties after the
  '' dialog is executed
  Private Sub ProcessFileResult(ByVal dlg As FileDialog)
    '' update the output properties
    Me.FileName = dlg.FileName
    ' FileTitle is the name part alone, e.g. "a.txt" for C:\d\a.txt.
    m_FileTitle = System.IO.Path.GetFileName(dlg.FileName)

    '' handle the default Flags values
    If Me.DefaultExt.Length > 0 Then
      ' The comparison ignores case, and it only runs when DefaultExt is non-empty.
      If System.IO.Path.GetExtension(Me.FileName).TrimStart("."c).ToLower() <> Me.DefaultExt.TrimStart("."c).ToLower() Then
        '' set the cdlOFNExtensionDifferent flag
        '' (as if user typed a wrong extension)
        Me.Flags = Me.Flags Or FileOpenConstants.cdlOFNExtensionDifferent
      End If
    End If

    '' make it writable if necessary
    If ((Me.Flags And FileOpenConstants.cdlOFNNoReadOnlyReturn) <> 0) AndAlso _
          (Me.FileName.Length > 0) AndAlso System.IO.File.Exists(Me.FileName) Then
      Dim attr As System.IO.FileAttributes = System.IO.File.GetAttributes(Me.FileName)
      If (attr And System.IO.FileAttributes.ReadOnly) <> 0 Then
        ' Only the ReadOnly attribute is removed; all other attributes are written back
        ' unchanged. Nothing happens unless bit 32768 is set and the file already exists.
        System.IO.File.SetAttributes(Me.FileName, attr And (Not System.IO.FileAttributes.ReadOnly))
      End If
    End If

    '' update the FilterIndex property (may have been modified with Explorer-like dialogs)
    m_FilterIndex = CShort(dlg.FilterIndex)

    '' set the current dir back if necessary
    If (Me.Flags And FileOpenConstants.cdlOFNNoChangeDir) <> 0 Then
      System.IO.Directory.SetCurrentDirectory(saveCurrDir)
    End If
  End Sub

  ''' <summary>
  ''' Shows the Color dialog box
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  Public Sub ShowColor()
    Dim dlg As ColorDialog = Me.ColorDialog
    If dlg Is Nothing Then
      dlg = New ColorDialog()
    End If

    '' setup properties
    dlg.ShowHelp = TestFlag(ColorConstants.cdlCCHelpButton)
    dlg.AllowFullOpen = Not TestFlag(ColorConstants.cdlCCPreventFullOpen)
    dlg.FullOpen = TestFlag(ColorConstants.cdlCCFullOpen)
    ' The dialog starts from Color only when bit 1 is set, but after OK Color is always
    ' overwritten with the user's choice.
    If TestFlag(ColorConstants.cdlCCRGBInit) Then dlg.Color = Me.Color

    '' show the dialog and process results
    If Not ShowCommonDialog(dlg) Then Exit Sub
    Me.Color = dlg.Color
  End Sub

  ''' <summary>
  ''' Shows the font dialog box
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  Public Sub ShowFont()
    ' 3670016 is the sum of bits 524288, 1048576 and 2097152; any one of them raises before a
    ' dialog is built.
    If TestFlag(3670016) Then
      Throw New NotSupportedException("cdlCFNoFaceSel, cdlCFNoSizeSel, and cdlCFNoStyleSel flags aren't supported")
    End If

    Dim dlg As FontDialog = Me.FontDialog
    If dlg Is Nothing Then
      dlg = New FontDialog()
    End If

    '' setup properties
    Dim fs As FontStyle = Nothing
    If Me.FontBold Then fs = fs Or FontStyle.Bold
    If Me.FontItalic Then fs = fs Or FontStyle.Italic
    If Me.FontUnderline Then fs = fs Or FontStyle.Underline
    If Me.FontStrikeThru Then fs = fs Or FontStyle.Strikeout
    dlg.Font = New Drawing.Font(Me.FontName, Me.FontSize, fs)
    dlg.Color = Me.Color

    dlg.AllowVectorFonts = Not TestFlag(FontsConstants.cdlCFNoVectorFonts)
    dlg.AllowSimulations = Not TestFlag(FontsConstants.cdlCFNoSimulations)
    dlg.FixedPitchOnly = TestFlag(FontsConstants.cdlCFFixedPitchOnly)
    dlg.FontMustExist = TestFlag(FontsConstants.cdlCFForceFontExist)
    dlg.ShowApply = TestFlag(FontsConstants.cdlCFApply)
    ' Bit 256 turns on both the color list and the effects, so one of them can't be enabled
    ' without the other.
    dlg.ShowColor = TestFlag(FontsConstants.cdlCFEffects)
    dlg.ShowEffects = TestFlag(FontsConstants.cdlCFEffects)
    dlg.ShowHelp = TestFlag(FontsConstants.cdlCFHelpButton)
    ' Size limits apply only with bit 8192 set, and a zero Max or Min leaves the dialog's own
    ' limit in place.
    If TestFlag(FontsConstants.cdlCFLimitSize) Then
      If Me.Max <> 0 Then dlg.MaxSize = Me.Max
      If Me.Min <> 0 Then dlg.MinSize = Me.Min
    End If

    '' show the dialog and process results
    If Not ShowCommonDialog(dlg) Then Exit Sub
    Me.FontName = dlg.Font.Name
    Me.FontSize = dlg.Font.Size
    Me.FontBold = dlg.Font.Bold
    Me.FontItalic = dlg.Font.Italic
    Me.FontUnderline = dlg.Font.Underline
    Me.FontStrikeThru = dlg.Font.Strikeout
    Me.Color = dlg.Color
  End Sub

  ''' <summary>
  ''' Invokes the Print dialog box 
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  Public Sub ShowPrinter()
    Dim dlg As PrintDialog = Me.PrintDialog
    If dlg Is Nothing Then
      dlg = New PrintDialog()
    End If

    ' A new PrintDocument is created on every call, so the printer settings start from a fresh
    ' document rather than from any earlier selection.
    dlg.Document = New System.Drawing.Printing.PrintDocument()
    Dim ps As System.Drawing.Printing.PrinterSettings = dlg.Document.PrinterSettings

    '' setup dialog properties as per this CommonDialog's properties
    ps.Copies = Me.Copies
    ps.FromPage = Me.FromPage
    ps.ToPage = Me.ToPage
    ps.MinimumPage = Me.Min
    ps.MaximumPage = Me.Max
    ps.Collate = TestFlag(PrinterConstants.cdlPDCollate)
    ps.PrintRange = Functions.IIF(TestFlag(PrinterConstants.cdlPDSelection), Drawing.Printing.PrintRange.Selection, Drawing.Printing.PrintRange.AllPages)

    dlg.AllowPrintToFile = Not (TestFlag(PrinterConstants.cdlPDDisablePrintToFile) OrElse TestFlag(PrinterConstants.cdlPDHidePrintToFile))
    dlg.AllowSelection = Not TestFlag(PrinterConstants.cdlPDNoSelection)
    dlg.ShowHelp = TestFlag(PrinterConstants.cdlPDHelpButton)
    dlg.AllowSomePages = Not TestFlag(PrinterConstants.cdlPDNoPageNums)

    ' Page numbers survive only when some-pages is allowed (bit 8 clear) and bit 2 is set; in
    ' every other case all four page fields are zeroed.
    If Not dlg.AllowSomePages OrElse Not TestFlag(PrinterConstants.cdlPDPageNums) Then
      '' page numbers don't make sense in this case
      ps.FromPage = 0
      ps.ToPage = 0
      ps.MinimumPage = 0
      ps.MaximumPage = 0
    End If

    dlg.UseEXDialog = True

    ps.PrintToFile = TestFlag(PrinterConstants.cdlPDPrintToFile)

    '' show dialog to the client
    If Not ShowCommonDialog(dlg) Then Exit Sub

    Me.FromPage = CShort(ps.FromPage)
    Me.ToPage = CShort(ps.ToPage)
    Me.Orientation = Functions.IIF(Not dlg.Document.DefaultPageSettings.Landscape, _
        PrinterOrientationConstants.cdlPortrait, PrinterOrientationConstants.cdlLandscape)
    ' The chosen copy count is copied back only when bit 262144 is set; otherwise Copies is
    ' reset to 1.
    Me.Copies = Functions.IIF(TestFlag(PrinterConstants.cdlPDUseDevModeCopies), ps.Copies, CShort(1))
    SetFlag(PrinterConstants.cdlPDCollate, ps.Collate)
    SetFlag(PrinterConstants.cdlPDPrintToFile, ps.PrintToFile)
    SetFlag(PrinterConstants.cdlPDAllPages, ps.PrintRange = Drawing.Printing.PrintRange.AllPages)
    SetFlag(PrinterConstants.cdlPDSelection, ps.PrintRange = Drawing.Printing.PrintRange.Selection)
    SetFlag(PrinterConstants.cdlPDPageNums, ps.PrintRange = Drawing.Printing.PrintRange.SomePages)
    '' save the new printer name
    m_PrinterName = ps.PrinterName

    '' set the selected printer as the default, if necessary
    If PrinterDefault AndAlso Not ps.IsDefaultPrinter Then
      Dim printerObj As Object = VB6UtilsPP.GetClientPrinter()
      ' The method name is bound by reflection with only NonPublic and Instance flags, so it
      ' must stay a non-public instance method named SetPrinterByName on the object
      ' GetClientPrinter returns; the compiler does not check this name.
      printerObj.GetType.InvokeMember("SetPrinterByName", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.InvokeMethod _
          Or Reflection.BindingFlags.Instance, Nothing, printerObj, New Object() {ps.PrinterName})
    End If
  End Sub

  ''' <summary>
  ''' Invokes the Windows Help engine (WinHelp or HtmlHelp)
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  Public Sub ShowHelp()
    Dim parent As Control = DirectCast(Me.ParentForm, Control)

    If Not UsesHtmlHelp() Then
      '' old WinHelp
      Select Case Me.HelpCommand
        ' For these two commands WinHelp receives HelpKey as a string; every other command
        ' passes the numeric HelpContext.
        Case 257, 261
          VB6Utils.WinHelpShow(parent.Handle, Me.HelpCommand, Me.HelpFile, Me.HelpKey)
        Case Else
          VB6Utils.WinHelpShow(parent.Handle, Me.HelpCommand, Me.HelpFile, Me.HelpContext)
      End Select
    Else
      '' use HtmlHelp
      Select Case CType(Me.HelpCommand, HelpConstants)
        Case HelpConstants.HELP_FINDER
          System.Windows.Forms.Help.ShowHelpIndex(parent, Me.HelpFile)
        Case HelpConstants.HELP_CONTEXTPOPUP
          '' the popup is displayed at a fixed position
          System.Windows.Forms.Help.ShowPopup(parent, Me.HelpKey, New Drawing.Point(100, 100))
        Case HelpConstants.HELP_CONTENTS
          System.Windows.Forms.Help.ShowHelp(parent, Me.HelpFile, System.Windows.Forms.HelpNavigator.TableOfContents)
        Case HelpConstants.HELP_CONTEXT
          System.Windows.Forms.Help.ShowHelp(parent, Me.HelpFile, System.Windows.Forms.HelpNavigator.TopicId, Me.HelpContext)
        Case HelpConstants.HELP_KEY
          System.Windows.Forms.Help.ShowHelp(parent, Me.HelpFile, System.Windows.Forms.HelpNavigator.Topic, Me.HelpKey)
        Case HelpConstants.HELP_INDEX
          System.Windows.Forms.Help.ShowHelp(parent, Me.HelpFile, System.Windows.Forms.HelpNavigator.Index)
        ' Commands with no mapping open the help index, just like HELP_FINDER.
        Case Else
          '' let the help engine decide what content page is to be displayed
          System.Windows.Forms.Help.ShowHelpIndex(parent, Me.HelpFile)
      End Select
    End If
  End Sub

#Region "Properties implementation"

  Private m_CancelError As Boolean = False
  ''' <summary>
  ''' Specifies whether an error is generated when a user clicks Cancel
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  <Category("Behavior"), DefaultValue(False)> _
  Public Property CancelError As Boolean
    Get
      Return m_CancelError
    End Get
    Set(ByVal value As Boolean)
      m_CancelError = value
    End Set
  End Property

  Private m_DefaultExt As String = ""
  ''' <summary>
  ''' Specifies the default extension for output filenames
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  <Category("Behavior"), DefaultValue("")> _
  Public Property DefaultExt As String
    Get
      Return m_DefaultExt
    End Get
    Set(ByVal value As String)
      m_DefaultExt = Functions.FixNullString(value)
    End Set
  End Property

  Private m_DialogTitle As String = ""
  ''' <summary>
  ''' Sets or returns the dialog box title
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  <Category("Appearance"), DefaultValue(""), Localizable(True)> _
  Public Property DialogTitle As String
    Get
      Return m_DialogTitle
    End Get
    Set(ByVal value As String)
      m_DialogTitle = Functions.FixNullString(value)
    End Set
  End Property

  Private m_FileName As String = ""
  ''' <summary>
  ''' Sets or returns the name of the output file
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  <Category("Behavior"), DefaultValue("")> _
  Public Property FileName As String
    Get
      Return m_FileName
    End Get
    Set(ByVal value As String)
      m_FileName = Functions.FixNullString(value)
    End Set
  End Property

  Private m_FileTitle As String = ""
  ''' <summary>
  ''' Returns the name of the selected file
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property FileTitle As String
    Get
      Return m_FileTitle
    End Get
    Set(ByVal value As String)
      ' Assigning always raises a read-only error; internal code writes m_FileTitle directly.
      VB6Errors.ReadOnlyProperty()
    End Set
  End Property

  Private m_Filter As String = ""
  ''' <summary>
  ''' Returns or sets the file types that are displayed in the dialog box
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  <Category("Behavior"), DefaultValue("")> _
  Public Property Filter As String
    Get
      Return m_Filter
    End Get
    Set(ByVal value As String)
      m_Filter = Functions.FixNullString(value)
    End Set
  End Property

  Private m_FilterIndex As Short = 0
  ''' <summary>
  ''' Sets or returns which of the file types in the .Filter string is displayed in the dialog box as default
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  <Category("Behavior"), DefaultValue(CShort(0))> _
  Public Property FilterIndex As Short
    Get
      Return m_FilterIndex
    End Get
    Set(ByVal value As Short)
      m_FilterIndex = value
    End Set
  End Property

  '''
  ''' Flags
  ''' 

  Private m_Flags As Integer = 0
  ''' <summary>
  ''' Sets or returns values that specify the dialog box's display options
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  <Category("Behavior"), DefaultValue(0)> _
  Public Property Flags As Integer
    Get
      Return m_Flags
    End Get
    Set(ByVal value As Integer)
      m_Flags = value
    End Set
  End Property

  Private m_InitDir As String = ""
  ''' <summary>
  ''' Sets or returns the initial directory to be used when the dialog box is displayed
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  <Category("Behavior"), DefaultValue("")> _
  Public Property InitDir As String
    Get
      Return m_InitDir
    End Get
    Set(ByVal value As String)
      m_InitDir = Functions.FixNullString(value)
    End Set
  End Property

  Private m_MaxFileSize As Short = 260
  ''' <summary>
  ''' Sets the maximum filename length
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  <Category("Behavior"), DefaultValue(CShort(260))> _
  Public Property MaxFileSize As Short
    Get
      Return m_MaxFileSize
    End Get
    Set(ByVal value As Short)
      m_MaxFileSize = value
    End Set
  End Property

  '''
  ''' Color properties
  ''' 
  Private m_Color As System.Drawing.Color = System.Drawing.Color.Black
  <Category("Behavior"), Localizable(True)> _
  Public Property Color As System.Drawing.Color
    Get
      Return m_Color
    End Get
    Set(ByVal value As System.Drawing.Color)
      m_Color = value
    End Set
  End Property
  ''' <summary>
  ''' Indicates whether the Background property has been modified and returns it to its default value
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Sub ResetColor()
    Me.m_Color = System.Drawing.Color.Black
  End Sub
  ''' <summary>
  ''' Indicates whether the Background property should be stored in the form
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeColor() As Boolean
    ' Black must match both the field initializer and ResetColor; otherwise the designer stores
    ' or drops Color incorrectly.
    Return Not Me.m_Color.Equals(System.Drawing.Color.Black)
  End Function

  '''
  ''' FontName, FontSize, FontBold, FontItalic, FontStrikethru, FontUnderline
  '''

  Private m_FontName As String = ""
  ''' <summary>
  ''' Sets or returns the font name
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  <Category("Font"), DefaultValue(""), Localizable(True)> _
  Public Property FontName As String
    Get
      Return m_FontName
    End Get
    Set(ByVal value As String)
      m_FontName = Functions.FixNullString(value)
    End Set
  End Property

  Private m_FontSize As Single = 8
  ''' <summary>
  ''' Sets or returns the font size
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  <Category("Font"), DefaultValue(8), Localizable(True)> _
  Public Property FontSize As Single
    Get
      Return m_FontSize
    End Get
    Set(ByVal value As Single)
      m_FontSize = value
    End Set
  End Property

  Private m_FontBold As Boolean = False
  ''' <summary>
  ''' Sets or returns whether or not characters are displayed as boldface
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  <Category("Font"), DefaultValue(False), Localizable(True)> _
  Public Property FontBold As Boolean
    Get
      Return m_FontBold
    End Get
    Set(ByVal value As Boolean)
      m_FontBold = value
    End Set
  End Property

  Private m_FontItalic As Boolean = False
  ''' <summary>
  ''' Sets or returns whether or not characters are displayed as italic style
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  <Category("Font"), DefaultValue(False), Localizable(True)> _
  Public Property FontItalic As Boolean
    Get
      Return m_FontItalic
    End Get
    Set(ByVal value As Boolean)
      m_FontItalic = value
    End Set
  End Property

  Private m_FontStrikeThru As Boolean = False
  ''' <summary>
  ''' Sets or returns whether or not characters are displayed as strike-through
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  <Category("Font"), DefaultValue(False), Localizable(True)> _
  Public Property FontStrikeThru As Boolean
    Get
      Return m_FontStrikeThru
    End Get
    Set(ByVal value As Boolean)
      m_FontStrikeThru = value
    End Set
  End Property

  Private m_FontUnderline As Boolean = False
  ''' <summary>
  ''' Sets or returns whether or not characters are displayed as underlined
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  <Category("Font"), DefaultValue(False), Localizable(True)> _
  Public Property FontUnderline As Boolean
    Get
      Return m_FontUnderline
    End Get
    Set(ByVal value As Boolean)
      m_FontUnderline = value
    End Set
  End Property

  '' various properties
  Private m_Max As Short = 0
  <Category("Behavior"), DefaultValue(CShort(0)), Localizable(True)> _
  Public Property Max As Short
    Get
      Return m_Max
    End Get
    Set(ByVal value As Short)
      m_Max = value
    End Set
  End Property

  <Category("Behavior"), DefaultValue(CShort(0)), Localizable(True)> _
  Private m_Min As Short = 0
  Public Property Min As Short
    Get
      Return m_Min
    End Get
    Set(ByVal value As Short)
      m_Min = value
    End Set
  End Property

  Private m_Copies As Short = 1
  <Category("Behavior"), DefaultValue(CShort(1)), Localizable(True)> _
  Public Property Copies As Short
    Get
      Return m_Copies
    End Get
    Set(ByVal value As Short)
      m_Copies = value
    End Set
  End Property

  Private m_FromPage As Short = 0
  <Category("Behavior"), DefaultValue(CShort(0)), Localizable(True)> _
  Public Property FromPage As Short
    Get
      Return m_FromPage
    End Get
    Set(ByVal value As Short)
      m_FromPage = value
    End Set
  End Property

  Private m_hDC As Integer = 0
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public ReadOnly Property hDC() As Integer
    Get
      Return m_hDC
    End Get
  End Property

  Private m_Orientation As PrinterOrientationConstants = PrinterOrientationConstants.cdlPortrait
  <Category("Behavior"), DefaultValue(GetType(PrinterOrientationConstants), "1"), Localizable(True)> _
  Public Property Orientation As PrinterOrientationConstants
    Get
      Return m_Orientation
    End Get
    Set(ByVal value As PrinterOrientationConstants)
      m_Orientation = value
    End Set
  End Property

  Private m_PrinterDefault As Boolean = True
  <Category("Behavior"), DefaultValue(True), Localizable(True)> _
  Public Property PrinterDefault As Boolean
    Get
      Return m_PrinterDefault
    End Get
    Set(ByVal value As Boolean)
      m_PrinterDefault = value
    End Set
  End Property

  Private m_ToPage As Short = 0
  <Category("Behavior"), DefaultValue(CShort(0)), Localizable(True)> _
  Public Property ToPage As Short
    Get
      Return m_ToPage
    End Get
    Set(ByVal value As Short)
      m_ToPage = value
    End Set
  End Property

  Private m_HelpCommand As Short = 0
  <Category("Behavior"), DefaultValue(CShort(0)), Localizable(True)> _
  Public Property HelpCommand As Short
    Get
      Return m_HelpCommand
    End Get
    Set(ByVal value As Short)
      m_HelpCommand = value
    End Set
  End Property

  Private m_HelpContext As Integer = 0
  <Category("Behavior"), DefaultValue(0), Localizable(True)> _
  Public Property HelpContext As Integer
    Get
      Return m_HelpContext
    End Get
    Set(ByVal value As Integer)
      m_HelpContext = value
    End Set
  End Property

  Private m_HelpFile As String = ""
  <Category("Behavior"), DefaultValue(""), Localizable(True)> _
  Public Property HelpFile As String
    Get
      Return m_HelpFile
    End Get
    Set(ByVal value As String)
      m_HelpFile = Functions.FixNullString(value)
    End Set
  End Property

  Private m_HelpKey As String = ""
  <Category("Behavior"), DefaultValue(""), Localizable(True)> _
  Public Property HelpKey As String
    Get
      Return m_HelpKey
    End Get
    Set(ByVal value As String)
      m_HelpKey = Functions.FixNullString(value)
    End Set
  End Property

  ''' <summary>
  ''' Indicates whether the component should use the new (compiled) HTML help file or the old (uncompiled) WinHlp32.exe
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  Private Function UsesHtmlHelp() As Boolean
    ' Only a HelpFile ending in ".hlp" goes to WinHelp; every other name goes to HtmlHelp.
    Return Not Functions.EndsWithAnyOf(HelpFile, ".hlp")
  End Function

#End Region

  Private m_PrinterName As String = ""  '' member variable that stores the PrinterName

  Public Function PrinterName() As String
    Return m_PrinterName
  End Function

  ''' <summary>
  ''' Returns the printer object whose device name matches the selected printer name
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  Public Function GetPrinter() As VB6PrinterPP
    Dim printers As New VB6PrintersPP()
    For Each printer As VB6PrinterPP In printers
      ' Names are trimmed on both sides before comparing. Nothing is returned when no installed
      ' printer matches.
      If Functions.EqualStrings(printer.DeviceName.Trim(), PrinterName().Trim()) Then
        Return printer
      End If
    Next
    Return Nothing
  End Function

#Region "Auto-generated type conversion operators"
  Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6CommonDialogPP
    Return VB6Variant.ConvertToType(Of VB6CommonDialogPP)(var)
  End Operator
  Public Shared Widening Operator CType(ByVal obj As VB6CommonDialogPP) As VB6Variant
    Return VB6Variant.ConvertFromType(Of VB6CommonDialogPP)(obj)
  End Operator
#End Region

End Class
