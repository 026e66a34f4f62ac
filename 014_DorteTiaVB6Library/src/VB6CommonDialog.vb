Imports System.Windows.Forms

''' <summary>A non-visual control that emulates the VB6 CommonDialog control but encapsulates its functionality in calls to the .NET Framework common dialog boxes.</summary>
''' <remarks>The following features are not supported and will raise an exception if used:
''' <list type="bullet">
''' <item>the <c>cdlCFNoFaceSel</c>, <c>cdlCFNoSizeSel</c>, and <c>cdlCFNoStyleSel</c> flags of the Flags property and of the ShowFont method</item>
''' </list></remarks>
<VB6Object("MSComDlg.CommonDialog", DefaultMember:="Action", _
            IgnoreMembers:="Left|Top|Width|Height"), System.ComponentModel.ToolboxItem(True)> _
Public Class VB6CommonDialog
  Inherits VB6Component

  ''' <summary>
  ''' When one of these is Nothing, each Show call builds a new dialog that is not stored, so
  ''' dialog state is kept between calls only for instances assigned through the properties.
  ''' </summary>
  Private m_OpenFileDialog As OpenFileDialog
  Private m_SaveFileDialog As SaveFileDialog
  Private m_ColorDialog As ColorDialog
  Private m_FontDialog As FontDialog
  Private m_PrintDialog As PrintDialog

  ''' <summary>
  ''' Written by InitializeFileDialog and read by EnforceNewDirectory.
  ''' </summary>
  Private saveCurrDir As String  ' directory before the file dialog was displayed

  ''' <summary>
  ''' Declared as Object for late binding. It is created on the first ShowPrinter call and reused
  ''' after that.
  ''' </summary>
  Private VB6Dialog As Object  ' VB6 Common Dialog control used to host Printer dialog

  ''' <summary>Gets or sets the <see cref="T:System.Windows.Forms.OpenFileDialog"/> used to simulate the <c>Open</c> common dialog. When this property is Nothing the OpenFileDialog class is created on demand.</summary>
  Public Property OpenFileDialog() As OpenFileDialog
    Get
      Return m_OpenFileDialog
    End Get
    Set(ByVal value As OpenFileDialog)
      m_OpenFileDialog = value
    End Set
  End Property

  ''' <summary>Gets or sets the <see cref="T:System.Windows.Forms.SaveFileDialog"/> used to simulate the <c>Save As</c> common dialog. When this property is Nothing the SaveFileDialog class is created on demand.</summary>
  Public Property SaveFileDialog() As SaveFileDialog
    Get
      Return m_SaveFileDialog
    End Get
    Set(ByVal value As SaveFileDialog)
      m_SaveFileDialog = value
    End Set
  End Property

  ''' <summary>Gets or sets the <see cref="T:System.Windows.Forms.ColorDialog"/> used to simulate the <c>Color</c> common dialog. When this property is Nothing the ColorDialog class is created on demand.</summary>
  Public Property ColorDialog() As ColorDialog
    Get
      Return m_ColorDialog
    End Get
    Set(ByVal value As ColorDialog)
      m_ColorDialog = value
    End Set
  End Property

  ''' <summary>Gets or sets the <see cref="T:System.Windows.Forms.FontDialog"/> used to simulate the <c>Font</c> common dialog. When this property is Nothing the FontDialog class is created on demand.</summary>
  Public Property FontDialog() As FontDialog
    Get
      Return m_FontDialog
    End Get
    Set(ByVal value As FontDialog)
      m_FontDialog = value
    End Set
  End Property

  ''' <summary>Gets or sets the <see cref="T:System.Windows.Forms.PrintDialog"/> used to simulate the <c>Print</c> common dialog. When this property is Nothing the PrintDialog class is created on demand.</summary>
  Public Property PrintDialog() As PrintDialog
    Get
      Return m_PrintDialog
    End Get
    Set(ByVal value As PrintDialog)
      m_PrintDialog = value
    End Set
  End Property

  ''' <summary>
  ''' This is the DefaultMember, so legacy code such as "dlg = 1" lands here. Values 1 to 6 map to
  ''' the Show methods, and anything else raises the invalid-property-value error. It is hidden
  ''' from the designer so that it is never serialized.
  ''' </summary>
  <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public WriteOnly Property Action() As Integer
    Set(ByVal Value As Integer)
      Select Case Value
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
        Case Else
          VB6Errors.InvalidPropertyValue(Nothing)
      End Select
    End Set
  End Property

  ''' <summary>Displays the specified dialog and raise an exception if CancelError is True and the dialog is cancelled.</summary>
  Private Function ShowCommonDialog(ByVal dlg As CommonDialog) As Boolean
    Dim rv As DialogResult

    ' Try/Finally makes sure IsMsgBoxActive is cleared even when ShowDialog throws; otherwise
    ' Timers would stay blocked for the rest of the run.
    Try
      ' enter a critical section to disallow Timers
      VB6Support.IsMsgBoxActive = True
      ' display the dialog
      rv = dlg.ShowDialog()
    Finally
      VB6Support.IsMsgBoxActive = False
    End Try

    ' raise the cancel error if requested
    If rv <> DialogResult.OK AndAlso CancelError Then
      ' The error is raised only after the Finally block has cleared IsMsgBoxActive, so a
      ' caller's error handler never runs while Timers are still held back. With CancelError
      ' False, a cancel just returns False and every property keeps its earlier value.
      Err.Raise(32755, , "Cancel was selected")
    End If

    ' Only DialogResult.OK counts as success; the Show methods copy results back only when this
    ' returns True.
    Return rv = DialogResult.OK

  End Function

  ''' <summary>Simulates the effect of Action =1 in VB6.</summary>
  Public Sub ShowOpen()
    ' reuse a cached OpenFileDialog object or create a new one
    Dim dlg As OpenFileDialog = Me.OpenFileDialog()
    ' The new instance is not stored back, so it is discarded after this call.
    If dlg Is Nothing Then dlg = New OpenFileDialog()

    ' set common properties
    InitializeFileDialog(dlg)

    dlg.Multiselect = (Flags And MSComDlg.FileOpenConstants.cdlOFNAllowMultiselect) <> 0
    dlg.CheckFileExists = (Flags And MSComDlg.FileOpenConstants.cdlOFNFileMustExist) <> 0
    ' The flag has inverted meaning: the read-only checkbox is shown unless cdlOFNHideReadOnly
    ' is set.
    dlg.ShowReadOnly = (Flags And MSComDlg.FileOpenConstants.cdlOFNHideReadOnly) = 0
    dlg.ReadOnlyChecked = (Flags And MSComDlg.FileOpenConstants.cdlOFNReadOnly) <> 0

    ' display dialog and exit if result isn't OK
    If Not ShowCommonDialog(dlg) Then Exit Sub

    ' The ReadOnly flag, FilterIndex and the cdlOFNExtensionDifferent check are updated only in
    ' the single-select branch. With multiselect those values keep what they held before the
    ' dialog was shown.
    If Not dlg.Multiselect Then
      ' process the FileName property
      ProcessFileResult(dlg)

      ' update Flags property to reflect ReadOnlyChecked
      If dlg.ReadOnlyChecked Then
        Flags = Flags Or MSComDlg.FileOpenConstants.cdlOFNReadOnly
      Else
        Flags = Flags And Not MSComDlg.FileOpenConstants.cdlOFNReadOnly
      End If
    Else
      ' format the FileName in the VB6 way if multiselect is true
      Dim sb As New System.Text.StringBuilder()

      ' Explorer format puts the folder first, then bare file names each preceded by a null
      ' char, e.g. "C:\Data" & NUL & "a.txt" & NUL & "b.txt" for two files. A single file keeps
      ' its full path.
      If (Flags And MSComDlg.FileOpenConstants.cdlOFNExplorer) <> 0 Then
        ' .NET default are long file names, so we don't need to use GetShortFileName
        If dlg.FileNames.Length = 1 Then
          sb.Append(dlg.FileNames(0))
        Else
          sb.Append(System.IO.Path.GetDirectoryName(dlg.FileNames(0)))
          For i As Integer = 0 To dlg.FileNames.Length - 1
            ' long file names are separated by null chars
            sb.Append(ControlChars.NullChar).Append(System.IO.Path.GetFileName(dlg.FileNames(i)))
          Next
        End If
      Else
        ' save the current directory in short name format
        Dim currDir As String = APIWrappers.GetShortFileName(System.IO.Path.GetDirectoryName(dlg.FileNames(0)))
        sb.Append(currDir)
        ' A root directory such as "C:\" already ends with the separator, and this check keeps
        ' it from being doubled.
        If Not currDir.EndsWith(System.IO.Path.DirectorySeparatorChar) Then sb.Append(System.IO.Path.DirectorySeparatorChar)
        If dlg.FileNames.Length > 1 Then sb.Append(" ")
        ' short file names are separated by spaces
        sb.Append(System.IO.Path.GetFileName(APIWrappers.GetShortFileName(dlg.FileNames(0))))
        For i As Integer = 1 To dlg.FileNames.Length - 1
          ' the filename to be appended is a short filename
          sb.Append(" ").Append(System.IO.Path.GetFileName(APIWrappers.GetShortFileName(dlg.FileNames(i))))
        Next
      End If

      ' finally assign the property value
      Me.FileName = sb.ToString()

      ' truncate filename if necessary
      If MaxFileSize > 0 AndAlso MaxFileSize < FileName.Length Then
        FileName = FileName.Substring(0, MaxFileSize)
      End If

      If dlg.FileNames.Length = 1 Then
        ' when only one file is returned, set the FileTitle property just like we do for SaveAs dialog
        m_FileTitle = System.IO.Path.GetFileName(dlg.FileNames(0))
      Else
        ' when more than one file is returned, clear the FileTitle property
        m_FileTitle = ""
      End If

      ' enforce the new directory
      EnforceNewDirectory(dlg.FileNames(0))
    End If

  End Sub

  ''' <summary>Simulates the effect of Action =2 in VB6.</summary>
  Public Sub ShowSave()
    ' reuse a cached SaveFileDialog object or create a new one
    Dim dlg As SaveFileDialog = Me.SaveFileDialog()
    If dlg Is Nothing Then dlg = New SaveFileDialog()

    ' set common properties
    InitializeFileDialog(dlg)

    dlg.CreatePrompt = (Flags And MSComDlg.FileOpenConstants.cdlOFNCreatePrompt) <> 0
    dlg.OverwritePrompt = (Flags And MSComDlg.FileOpenConstants.cdlOFNOverwritePrompt) <> 0

    ' display dialog and exit if result isn't OK
    If Not ShowCommonDialog(dlg) Then Exit Sub

    ' assign result properties
    ProcessFileResult(dlg)
  End Sub

  ''' <summary>Initializes a FileDialog object, typically OpenFileDialog and SaveFileDialog, with the current property values.</summary>
  Private Sub InitializeFileDialog(ByVal dlg As FileDialog)
    ' A cached dialog is reused, so every setting is written on each call; otherwise values from
    ' an earlier show would leak into this one.
    dlg.DefaultExt = DefaultExt
    dlg.Title = DialogTitle
    dlg.FileName = FileName
    dlg.InitialDirectory = InitDir

    'initialize the Filter property
    If Not String.IsNullOrEmpty(Filter) Then
      Try
        Dim newFilter As String = Filter
        ' remove trailing pipe char if any
        If newFilter.EndsWith("|") Then newFilter = newFilter.Substring(0, newFilter.Length - 1)
        Dim pieces As String() = newFilter.Split("|"c)
        ' an odd number of pieces means that the last description has no pattern, so *.* is appended
        If (pieces.Length Mod 2) <> 0 Then newFilter &= "|*.*"
        dlg.Filter = newFilter
        ' FilterIndex is set after Filter because it indexes into the filter list just assigned.
        ' If either assignment throws, the dialog keeps its previous filter settings.
        dlg.FilterIndex = FilterIndex
      Catch ex As Exception
        ' just ignore random exceptions when updating the Filter value
      End Try
    End If

    dlg.ShowHelp = (Flags And MSComDlg.FileOpenConstants.cdlOFNHelpButton) <> 0
    dlg.DereferenceLinks = (Flags And MSComDlg.FileOpenConstants.cdlOFNNoDereferenceLinks) = 0
    dlg.ValidateNames = (Flags And MSComDlg.FileOpenConstants.cdlOFNNoValidate) = 0
    ' With cdlOFNNoChangeDir, the dialog restores the directory itself, and EnforceNewDirectory
    ' restores saveCurrDir as well.
    dlg.RestoreDirectory = (Flags And MSComDlg.FileOpenConstants.cdlOFNNoChangeDir) <> 0
    dlg.CheckPathExists = (Flags And MSComDlg.FileOpenConstants.cdlOFNPathMustExist) <> 0

    ' reset the cdlOFNExtensionDifferent flag
    Flags = Flags And Not MSComDlg.FileOpenConstants.cdlOFNExtensionDifferent

    ' This directory is captured before the dialog can change it. EnforceNewDirectory restores
    ' it, so InitializeFileDialog must run before any call to EnforceNewDirectory.
    saveCurrDir = System.IO.Directory.GetCurrentDirectory()
  End Sub

  ''' <summary>Assigns the result properties of an OpenFileDialog or SaveFileDialog.</summary>
  Private Sub ProcessFileResult(ByVal dlg As FileDialog)
    FileName = dlg.FileName
    m_FileTitle = System.IO.Path.GetFileName(dlg.FileName)

    ' if the user specified a default extension and the returned file has a different extension, set the flag
    If DefaultExt.Length > 0 AndAlso System.IO.Path.GetExtension(FileName).TrimStart("."c).ToLower() <> DefaultExt.TrimStart("."c).ToLower() Then
      Flags = Flags Or MSComDlg.FileOpenConstants.cdlOFNExtensionDifferent
    End If

    ' If cdlOFNNoReadOnlyReturn is set, remove read-only attributes on file
    If (Flags And MSComDlg.FileOpenConstants.cdlOFNNoReadOnlyReturn) <> 0 AndAlso _
        FileName.Length > 0 AndAlso System.IO.File.Exists(FileName) Then
      Dim attrs As System.IO.FileAttributes = System.IO.File.GetAttributes(FileName)
      If (attrs And System.IO.FileAttributes.ReadOnly) <> 0 Then
        System.IO.File.SetAttributes(FileName, attrs And Not System.IO.FileAttributes.ReadOnly)
      End If
    End If

    ' update the Filterindex property
    m_FilterIndex = CShort(dlg.FilterIndex)

    ' enforce the new directory
    EnforceNewDirectory(FileName)
  End Sub

  ''' <summary>
  ''' This changes the process-wide current directory, which affects every relative path in the
  ''' application. An empty file name leaves it unchanged unless cdlOFNNoChangeDir is set.
  ''' </summary>
  Private Sub EnforceNewDirectory(ByVal filename As String)
    ' restore current directory before the dialog was displayed, if setting is in effect
    If (Flags And MSComDlg.FileOpenConstants.cdlOFNNoChangeDir) <> 0 Then
      System.IO.Directory.SetCurrentDirectory(saveCurrDir)
    ElseIf Not String.IsNullOrEmpty(filename) Then
      ' otherwise move to the directory of the selected file
      System.IO.Directory.SetCurrentDirectory(System.IO.Path.GetDirectoryName(filename))
    End If
  End Sub

  ''' <summary>Simulates the effect of Action =3 in VB6.</summary>
  Public Sub ShowColor()
    ' reuse a cached ColorDialog object or create a new one
    Dim dlg As ColorDialog = Me.ColorDialog()
    If dlg Is Nothing Then dlg = New ColorDialog()

    ' process the Flags values
    dlg.ShowHelp = (Flags And MSComDlg.ColorConstants.cdlCCHelpButton) <> 0
    dlg.AllowFullOpen = (Flags And MSComDlg.ColorConstants.cdlCCPreventFullOpen) = 0
    dlg.FullOpen = (Flags And MSComDlg.ColorConstants.cdlCCFullOpen) <> 0
    ' Without cdlCFRGBInit, the dialog starts from its own current color, which on a cached
    ' dialog is the last color picked.
    If (Flags And MSComDlg.ColorConstants.cdlCCRGBInit) <> 0 Then
      ' initial color is specified only if the cdlCCRGBInit flag is set
      dlg.Color = Color
    End If

    ' display dialog and exit if result isn't OK
    If Not ShowCommonDialog(dlg) Then Exit Sub

    ' process the result
    Color = dlg.Color
  End Sub

  ''' <summary>Simulates the effect of Action =4 in VB6.</summary>
  Public Sub ShowFont()
    ' throw a NotSupportedException for unsupported flag values
    If (Flags And (MSComDlg.FontsConstants.cdlCFNoFaceSel Or _
        MSComDlg.FontsConstants.cdlCFNoSizeSel Or MSComDlg.FontsConstants.cdlCFNoStyleSel)) <> 0 Then
      Throw New NotSupportedException("cdlCFNoFaceSel, cdlCFNoSizeSel, and cdlCFNoStyleSel flags aren't supported")
    End If

    ' reuse a cached FontDialog object or create a new one
    Dim dlg As FontDialog = Me.FontDialog()
    If dlg Is Nothing Then dlg = New FontDialog()

    ' set the initial font
    Dim style As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular
    If FontBold Then style = style Or System.Drawing.FontStyle.Bold
    If FontItalic Then style = style Or System.Drawing.FontStyle.Italic
    If FontUnderline Then style = style Or System.Drawing.FontStyle.Underline
    If FontStrikeThru Then style = style Or System.Drawing.FontStyle.Strikeout
    dlg.Font = New System.Drawing.Font(FontName, FontSize, style)
    dlg.Color = Color

    ' process the Flags values
    dlg.AllowVectorFonts = (Flags And MSComDlg.FontsConstants.cdlCFNoVectorFonts) = 0
    dlg.AllowSimulations = (Flags And MSComDlg.FontsConstants.cdlCFNoSimulations) = 0
    dlg.FixedPitchOnly = (Flags And MSComDlg.FontsConstants.cdlCFFixedPitchOnly) <> 0
    dlg.FontMustExist = (Flags And MSComDlg.FontsConstants.cdlCFForceFontExist) <> 0
    dlg.ShowApply = (Flags And MSComDlg.FontsConstants.cdlCFApply) <> 0
    ' cdlCFEffects drives both the color list and the effects checkboxes, so they are always
    ' shown or hidden together.
    dlg.ShowColor = (Flags And MSComDlg.FontsConstants.cdlCFEffects) <> 0
    dlg.ShowEffects = (Flags And MSComDlg.FontsConstants.cdlCFEffects) <> 0
    dlg.ShowHelp = (Flags And MSComDlg.FontsConstants.cdlCFHelpButton) <> 0
    ' process the limits
    If (Flags And MSComDlg.FontsConstants.cdlCFLimitSize) <> 0 Then
      If Max <> 0 Then dlg.MaxSize = Max
      If Min <> 0 Then dlg.MinSize = Min
    End If

    ' display dialog and exit if result isn't OK
    If Not ShowCommonDialog(dlg) Then Exit Sub

    ' sync FontXXX property values
    FontName = dlg.Font.Name
    FontSize = dlg.Font.Size
    FontBold = dlg.Font.Bold
    FontItalic = dlg.Font.Italic
    FontUnderline = dlg.Font.Underline
    FontStrikeThru = dlg.Font.Strikeout
    Color = dlg.Color
  End Sub

  ''' <summary>Simulates the effect of Action =5 in VB6.</summary>
  Public Sub ShowPrinter()
    ' create the VB6 CommonDialog control the first time the printer dialog is requested
    If VB6Dialog Is Nothing Then
      Try
        ' The control is created late-bound on first use and kept in VB6Dialog. A failed
        ' creation becomes an ApplicationException, and VB6Dialog stays Nothing so the next call
        ' tries again.
        VB6Dialog = CreateObject("MSComDlg.CommonDialog")
      Catch ex As Exception
        Throw New ApplicationException("The Microsoft Common Dialog Control ActiveX control, required for the printer dialogs, is missing.")
      End Try
    End If

    ' sync the property values with the VB6 object
    VB6Dialog.CancelError = CancelError
    VB6Dialog.Copies = Copies
    VB6Dialog.DialogTitle = DialogTitle
    VB6Dialog.Flags = Flags
    VB6Dialog.FromPage = FromPage
    VB6Dialog.Max = Max
    VB6Dialog.Min = Min
    VB6Dialog.Orientation = Orientation
    VB6Dialog.PrinterDefault = PrinterDefault
    VB6Dialog.ToPage = ToPage

    ' Every exception from the control is handled as a cancel. With CancelError False, the
    ' method returns quietly and none of the properties are synced back.
    Try
      ' show the VB6 printer dialog
      VB6Dialog.ShowPrinter()
    Catch ex As Exception
      ' raise the cancel error if requested
      If CancelError Then Err.Raise(32755, , "Cancel was selected")
      Exit Sub
    End Try

    ' sync back values
    CancelError = VB6Dialog.CancelError
    Copies = VB6Dialog.Copies
    DialogTitle = VB6Dialog.DialogTitle
    Flags = VB6Dialog.Flags
    FromPage = VB6Dialog.FromPage
    Max = VB6Dialog.Max
    Min = VB6Dialog.Min
    ' The late-bound value comes back as Object, so it goes through CInt before the cast to the
    ' enum.
    Orientation = CType(CInt(VB6Dialog.Orientation), MSComDlg.PrinterOrientationConstants)
    PrinterDefault = VB6Dialog.PrinterDefault
    ToPage = VB6Dialog.ToPage
    ' hDC has no setter, and this is the only place its value changes.
    m_hDC = VB6Dialog.hDC

    ' the .NET Framework PrintDialog doesn't give you the DEVMODE values, so we resort to this trick
    If PrinterDefault Then
      ' NOTE: this value is correct only if PrinterDefault property is True
      Dim printerName As String = VB6Utils.GetDefaultPrinterName()
      Dim printer As Object = VB6Utils.GetClientPrinter()
      printer.GetType().InvokeMember("SetPrinterByName", System.Reflection.BindingFlags.Instance Or _
            System.Reflection.BindingFlags.InvokeMethod Or System.Reflection.BindingFlags.NonPublic, _
            Nothing, printer, New Object() {printerName})
    End If

  End Sub

  ''' <summary>Initializes a PrintDialog object with the current Flags value.</summary>
  Private Sub ShowPrinterDialog()
    If (Flags And (MSComDlg.PrinterConstants.cdlPDReturnDC Or _
          MSComDlg.PrinterConstants.cdlPDReturnIC Or MSComDlg.PrinterConstants.cdlPDUseDevModeCopies)) <> 0 Then
      Throw New NotSupportedException("cdlPDReturnDC, cdlPDReturnIC, and cdlPDUseDevModeCopies flags aren't supported")
    End If

    ' reuse a cached PrintDialog object or create a new one
    Dim dlg As PrintDialog = Me.PrintDialog()
    If dlg Is Nothing Then dlg = New PrintDialog()

    ' process the Flags values
    dlg.ShowHelp = (Flags And MSComDlg.PrinterConstants.cdlPDHelpButton) <> 0
    dlg.UseEXDialog = True
    dlg.AllowPrintToFile = (Flags And MSComDlg.PrinterConstants.cdlPDHidePrintToFile) = 0
    dlg.AllowSelection = (Flags And MSComDlg.PrinterConstants.cdlPDNoSelection) = 0

  End Sub

  ''' <summary>Simulates the effect of Action =6 in VB6.</summary>
  Public Sub ShowHelp()
    ' in .NET Framework you display Help from a Control object
    Dim ctl As Control = DirectCast(Me.ParentForm, Control)

    ' win help is invoked when the help file is an .hlp file
    If Not Me.UsesHtmlHelp() Then
      ' Only the key-based commands 257 and 261 send HelpKey; every other command sends
      ' HelpContext.
      Select Case HelpCommand
        Case 257, 261  ' cdlHelpKey, cdlHelpPartialKey
          APIWrappers.WinHelpShow(ctl.Handle, HelpCommand, HelpFile, HelpKey)
        Case Else
          APIWrappers.WinHelpShow(ctl.Handle, HelpCommand, HelpFile, HelpContext)
      End Select
    Else    ' html help
      Select Case HelpCommand
        Case 3  ' cdlHelpIndex
          System.Windows.Forms.Help.ShowHelpIndex(ctl, HelpFile)
        Case 258  ' cdlHelpCommandHelp
          ' HelpKey is shown as the popup text at the fixed point (100, 100).
          System.Windows.Forms.Help.ShowPopup(ctl, HelpKey, New System.Drawing.Point(100, 100))
        Case 3  ' cdlHelpContents
          System.Windows.Forms.Help.ShowHelp(ctl, HelpFile, HelpNavigator.TableOfContents)
        Case 1  ' cdlHelpContext
          System.Windows.Forms.Help.ShowHelp(ctl, HelpFile, HelpNavigator.TopicId, HelpContext)
        Case 257  ' cdlHelpKey
          System.Windows.Forms.Help.ShowHelp(ctl, HelpFile, HelpNavigator.Topic, HelpKey)
        Case 3  ' cdlHelpFinder
          System.Windows.Forms.Help.ShowHelp(ctl, HelpFile, HelpNavigator.Index)
        ' Any command not matched above opens the help index.
        Case Else   ' all other cases
          System.Windows.Forms.Help.ShowHelpIndex(ctl, HelpFile)
      End Select

    End If
  End Sub

#Region " Properties "

  ''' <summary>Returns or sets a value that determines whether an error is generated when the user presses the Cancel button.</summary>
  <System.ComponentModel.DefaultValue(False), _
   System.ComponentModel.Category("Behavior")> _
  Public Property CancelError() As Boolean
    Get
      Return m_CancelError
    End Get
    Set(ByVal Value As Boolean)
      m_CancelError = Value
    End Set
  End Property
  Private m_CancelError As Boolean = False

  ''' <summary>Gets or sets the default extension that Windows appends to a file name.</summary>
  <System.ComponentModel.DefaultValue(""), _
  System.ComponentModel.Category("Behavior")> _
  Public Property DefaultExt() As String
    Get
      Return m_DefaultExt
    End Get
    Set(ByVal Value As String)
      m_DefaultExt = Functions.FixNullString(Value)
    End Set
  End Property
  Private m_DefaultExt As String = ""

  ''' <summary>Returns or sets a string to be used as the dialog box title. Its default value is "Open" for the Open dialog box and "Save As" for the Save dialog box.</summary>
  <System.ComponentModel.DefaultValue(""), _
   System.ComponentModel.Category("Appearance"), _
   System.ComponentModel.Localizable(True)> _
  Public Property DialogTitle() As String
    Get
      Return m_DialogTitle
    End Get
    Set(ByVal Value As String)
      m_DialogTitle = Functions.FixNullString(Value)
    End Set
  End Property
  Private m_DialogTitle As String = ""

  ''' <summary>Returns or sets the string that specifies the path and filename that are initially displayed in the Open dialog box.</summary>
  <System.ComponentModel.Category("Behavior"), _
   System.ComponentModel.DefaultValue("")> _
  Public Property FileName() As String
    Get
      Return m_FileName
    End Get
    Set(ByVal Value As String)
      m_FileName = Functions.FixNullString(Value)
    End Set
  End Property
  Private m_FileName As String = ""

  ''' <summary>Returns the name of the selected file only, without path information at run time. This property is not available at design time.</summary>
  <System.ComponentModel.Browsable(False), _
   System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property FileTitle() As String
    Get
      Return m_FileTitle
    End Get
    Set(ByVal Value As String)
      ' The setter always raises the read-only error; only the file dialogs write m_FileTitle.
      VB6Errors.ReadOnlyProperty(Nothing)
    End Set
  End Property
  Private m_FileTitle As String = ""

  ''' <summary>Returns or sets the Filter property determines the filters that appear in the file type combo box.</summary>
  <System.ComponentModel.DefaultValue(""), _
  System.ComponentModel.Category("Behavior")> _
  Public Property Filter() As String
    Get
      Return m_Filter
    End Get
    Set(ByVal Value As String)
      m_Filter = Functions.FixNullString(Value)
    End Set
  End Property
  Private m_Filter As String = ""

  ''' <summary>Returns or sets a value containing the index number of the default filter at run time.</summary>
  <System.ComponentModel.DefaultValue(CType(0, Short)), _
  System.ComponentModel.Category("Behavior")> _
  Public Property FilterIndex() As Short
    Get
      Return m_FilterIndex
    End Get
    Set(ByVal Value As Short)
      m_FilterIndex = Value
    End Set
  End Property
  Private m_FilterIndex As Short = 0

  ''' <summary>Returns or sets values that control various characteristics of a dialog box.</summary>
  <System.ComponentModel.DefaultValue(0), _
   System.ComponentModel.Category("Behavior")> _
  Public Property Flags() As Integer
    Get
      Return m_Flags
    End Get
    Set(ByVal Value As Integer)
      m_Flags = Value
    End Set
  End Property
  Private m_Flags As Integer = 0

  ''' <summary>Returns or sets the string that specifies the initial directory when the dialog box is first displayed.</summary>
  <System.ComponentModel.DefaultValue(""), _
  System.ComponentModel.Category("Behavior")> _
  Public Property InitDir() As String
    Get
      Return m_InitDir
    End Get
    Set(ByVal Value As String)
      m_InitDir = Functions.FixNullString(Value)
    End Set
  End Property
  Private m_InitDir As String = ""

  ''' <summary>Specifies the maximum filename length that can be returned to the FileName or FileTitle properties, including the terminating null character.</summary>
  <System.ComponentModel.DefaultValue(CType(260, Short)), _
  System.ComponentModel.Category("Behavior")> _
  Public Property MaxFileSize() As Short
    Get
      Return m_MaxFileSize
    End Get
    Set(ByVal Value As Short)
      m_MaxFileSize = Value
    End Set
  End Property
  ''' <summary>
  ''' 260 must match the DefaultValue attribute, or the designer will serialize the default.
  ''' </summary>
  Private m_MaxFileSize As Short = 260

  ' Color property

  ''' <summary>Returns or sets the color selected.</summary>
  <System.ComponentModel.Category("Behavior"), _
   System.ComponentModel.Localizable(True)> _
  Public Property Color() As System.Drawing.Color
    Get
      Return m_Color
    End Get
    Set(ByVal Value As System.Drawing.Color)
      m_Color = Value
    End Set
  End Property
  Private m_Color As System.Drawing.Color = System.Drawing.Color.Black

  ''' <summary>
  ''' This and ShouldSerializeColor follow the designer's Reset/ShouldSerialize pattern: Color is
  ''' serialized only when it isn't Black. Keep Black in step with the field initializer.
  ''' </summary>
  <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Sub ResetColor()
    m_Color = System.Drawing.Color.Black
  End Sub
  <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Function ShouldSerializeColor() As Boolean
    Return (m_Color.Equals(System.Drawing.Color.Black) = False)
  End Function

  ' Font properties

  ''' <summary>Display the name of the selected font.</summary>
  <System.ComponentModel.Category("Font"), _
  System.ComponentModel.Localizable(True), _
  System.ComponentModel.DefaultValue("")> _
  Public Property FontName() As String
    Get
      Return m_FontName
    End Get
    Set(ByVal Value As String)
      m_FontName = Functions.FixNullString(Value)
    End Set
  End Property
  Private m_FontName As String = ""

  ''' <summary>Displays the size of the selected font.</summary>
  <System.ComponentModel.Category("Font"), _
  System.ComponentModel.Localizable(True), _
  System.ComponentModel.DefaultValue(8)> _
  Public Property FontSize() As Single
    Get
      Return m_FontSize
    End Get
    Set(ByVal Value As Single)
      m_FontSize = Value
    End Set
  End Property
  ''' <summary>
  ''' 8 must match the DefaultValue attribute above, for the same reason.
  ''' </summary>
  Private m_FontSize As Single = 8

  ''' <summary>Displays or sets whether font is bold.</summary>
  <System.ComponentModel.Category("Font"), _
  System.ComponentModel.Localizable(True), _
  System.ComponentModel.DefaultValue(False)> _
  Public Property FontBold() As Boolean
    Get
      Return m_FontBold
    End Get
    Set(ByVal Value As Boolean)
      m_FontBold = Value
    End Set
  End Property
  Private m_FontBold As Boolean = False

  ''' <summary>Displays or sets whether font is italic.</summary>
  <System.ComponentModel.Category("Font"), _
  System.ComponentModel.Localizable(True), _
  System.ComponentModel.DefaultValue(False)> _
  Public Property FontItalic() As Boolean
    Get
      Return m_FontItalic
    End Get
    Set(ByVal Value As Boolean)
      m_FontItalic = Value
    End Set
  End Property
  Private m_FontItalic As Boolean = False

  ''' <summary>Displays or sets whether font is strikethru.</summary>
  <System.ComponentModel.Category("Font"), _
  System.ComponentModel.Localizable(True), _
  System.ComponentModel.DefaultValue(False)> _
  Public Property FontStrikeThru() As Boolean
    Get
      Return m_FontStrikeThru
    End Get
    Set(ByVal Value As Boolean)
      m_FontStrikeThru = Value
    End Set
  End Property
  Private m_FontStrikeThru As Boolean = False

  ''' <summary>Displays or sets whether font is underlined.</summary>
  <System.ComponentModel.Category("Font"), _
  System.ComponentModel.Localizable(True), _
  System.ComponentModel.DefaultValue(False)> _
  Public Property FontUnderline() As Boolean
    Get
      Return m_FontUnderline
    End Get
    Set(ByVal Value As Boolean)
      m_FontUnderline = Value
    End Set
  End Property
  Private m_FontUnderline As Boolean = False

  ''' <summary>Indicates the selected maximum font size.</summary>
  <System.ComponentModel.Category("Behavior"), _
  System.ComponentModel.Localizable(True), _
  System.ComponentModel.DefaultValue(CType(0, Short))> _
  Public Property Max() As Short
    Get
      Return m_Max
    End Get
    Set(ByVal Value As Short)
      m_Max = Value
    End Set
  End Property
  Private m_Max As Short = 0

  ''' <summary>Indicates the selected minimum font size.</summary>
  Public Property Min() As Short
    Get
      Return m_Min
    End Get
    Set(ByVal Value As Short)
      m_Min = Value
    End Set
  End Property
  <System.ComponentModel.Category("Behavior"), _
   System.ComponentModel.Localizable(True), _
   System.ComponentModel.DefaultValue(CType(0, Short))> _
  Private m_Min As Short = 0

  ''' <summary> Indicates the selected number of copies to print.</summary>
  <System.ComponentModel.Category("Behavior"), _
  System.ComponentModel.Localizable(True), _
  System.ComponentModel.DefaultValue(CType(1, Short))> _
  Public Property Copies() As Short
    Get
      Return m_Copies
    End Get
    Set(ByVal Value As Short)
      m_Copies = Value
    End Set
  End Property
  Private m_Copies As Short = 1

  ''' <summary>Indicates the page number entered as the starting page of the print range.</summary>
  <System.ComponentModel.Category("Behavior"), _
  System.ComponentModel.Localizable(True), _
  System.ComponentModel.DefaultValue(CType(0, Short))> _
  Public Property FromPage() As Short
    Get
      Return m_FromPage
    End Get
    Set(ByVal Value As Short)
      m_FromPage = Value
    End Set
  End Property
  Private m_FromPage As Short = 0

  ''' <summary>Returns the Device Context selected by the printer dialog control at run time and is based on the printer selected and property settings.</summary>
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
   System.ComponentModel.Browsable(False)> _
  Public ReadOnly Property hDC() As Integer
    Get
      Return m_hDC
    End Get
  End Property
  Private m_hDC As Integer = 0

  ''' <summary>Returns or sets the value that determines the orientation of the output.</summary>
  <System.ComponentModel.Category("Behavior"), _
   System.ComponentModel.Localizable(True), _
   System.ComponentModel.DefaultValue(GetType(MSComDlg.PrinterOrientationConstants), "1")> _
  Public Property Orientation() As MSComDlg.PrinterOrientationConstants
    Get
      Return m_Orientation
    End Get
    Set(ByVal Value As MSComDlg.PrinterOrientationConstants)
      m_Orientation = Value
    End Set
  End Property
  Private m_Orientation As MSComDlg.PrinterOrientationConstants = MSComDlg.PrinterOrientationConstants.cdlPortrait

  ''' <summary>Returns or sets the default printer as the selected printer.</summary>
  <System.ComponentModel.Category("Behavior"), _
   System.ComponentModel.Localizable(True), _
   System.ComponentModel.DefaultValue(True)> _
  Public Property PrinterDefault() As Boolean
    Get
      Return m_PrinterDefault
    End Get
    Set(ByVal Value As Boolean)
      m_PrinterDefault = Value
    End Set
  End Property
  ''' <summary>
  ''' True by default, so a successful ShowPrinter also switches the client printer to the default
  ''' printer.
  ''' </summary>
  Private m_PrinterDefault As Boolean = True

  ''' <summary>Indicates the page number as the ending page of the print range.</summary>
  <System.ComponentModel.Category("Behavior"), _
   System.ComponentModel.Localizable(True), _
   System.ComponentModel.DefaultValue(CType(0, Short))> _
  Public Property ToPage() As Short
    Get
      Return m_ToPage
    End Get
    Set(ByVal Value As Short)
      m_ToPage = Value
    End Set
  End Property
  Private m_ToPage As Short = 0

  ''' <summary>Returns or sets the type of Help requested.</summary>
  <System.ComponentModel.Category("Behavior"), _
  System.ComponentModel.Localizable(True), _
  System.ComponentModel.DefaultValue(CType(0, Short))> _
  Public Property HelpCommand() As Short
    Get
      Return m_HelpCommand
    End Get
    Set(ByVal Value As Short)
      m_HelpCommand = Value
    End Set
  End Property
  Private m_HelpCommand As Short = 0

  ''' <summary>Returns or sets the Help context ID number.</summary>
  <System.ComponentModel.Category("Behavior"), _
   System.ComponentModel.Localizable(True), _
   System.ComponentModel.DefaultValue(0)> _
  Public Property HelpContext() As Integer
    Get
      Return m_HelpContext
    End Get
    Set(ByVal Value As Integer)
      m_HelpContext = Value
    End Set
  End Property
  Private m_HelpContext As Integer = 0

  ''' <summary>Returns or sets the Help file.</summary>
  <System.ComponentModel.Category("Behavior"), _
  System.ComponentModel.Localizable(True), _
  System.ComponentModel.DefaultValue("")> _
  Public Property HelpFile() As String
    Get
      Return m_HelpFile
    End Get
    Set(ByVal Value As String)
      m_HelpFile = Functions.FixNullString(Value)
    End Set
  End Property
  Private m_HelpFile As String = ""

  ''' <summary>Returns or sets the keyword that identifies the requested Help topic.</summary>
  <System.ComponentModel.Category("Behavior"), _
  System.ComponentModel.Localizable(True), _
  System.ComponentModel.DefaultValue("")> _
  Public Property HelpKey() As String
    Get
      Return m_HelpKey
    End Get
    Set(ByVal Value As String)
      m_HelpKey = Functions.FixNullString(Value)
    End Set
  End Property
  Private m_HelpKey As String = ""

#End Region

#Region " Private methods "

  ''' <summary>Returns True if the current HelpFile doesn't have the .hlp extension.</summary>
  Private Function UsesHtmlHelp() As Boolean
    ' Any HelpFile not ending in ".hlp", including an empty one, is sent to HTML Help.
    Return Not Functions.EndsWithAnyOf(Me.HelpFile, New String() {".hlp"})
  End Function

#End Region

#Region " Interaction with VB6 code "

  ''' <summary>Initializes a VB6CommonDialog object from a VB6Variant (typically a VB6 CommonDialog object) if possible.</summary>
  Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6CommonDialog
    ' delegate to ConvertToType function for a safer call
    Return VB6Variant.ConvertToType(Of VB6CommonDialog)(var)
  End Operator

  ''' <summary>Initializes a VB6Variant from a VB6CommonDialog object.</summary>
  Public Shared Widening Operator CType(ByVal obj As VB6CommonDialog) As VB6Variant
    ' Conversion is delegated to VB6Variant so that the rules match the other VB6 wrapper types.
    Return VB6Variant.ConvertFromType(Of VB6CommonDialog)(obj)
  End Operator

#End Region
End Class
