''' <summary>
''' Declares the enumerations used by the library's trace, form, graphics, binding and conversion
''' code. AppTraceOptions holds single-bit flags that are meant to be combined. VB6WarningID maps
''' each warning name to a fixed hexadecimal code. The other enums are small sets of choices, and
''' several of them add alias names that share the value of a main member. Where no value is
''' written, members count up from 0 in declaration order, so reordering them changes the numbers
''' they stand for.
''' </summary>
<VB6Object("VB6TraceLib.AppTraceOptions")>
Public Enum AppTraceOptions
    ''' <summary>
    ''' None is the value a field of this type has until it is set.
    ''' </summary>
    None = 0
    ''' <summary>
    ''' Each value is a single bit, so options combine with Or and are tested with And: IndentTrace
    ''' Or ShowTime Or OmitFile is 1 + 2 + 16 = 19, and (19 And ShowTime) &lt;&gt; 0 confirms that
    ''' ShowTime is set.
    ''' </summary>
    IndentTrace = 1
    ShowTime = 2
    IncludeTerminate = 4
    IncludeImplicit = 8
    OmitFile = 16
    ''' <summary>Append to the trace file instead of starting it anew; the first free bit.</summary>
    FileAppend = 32
    ''' <summary>
    ''' Values jump from 32 to 256, leaving bits 64 and 128 free. A new option must take a bit no
    ''' other member uses.
    ''' </summary>
    AutoGC = 256
    ''' <summary>
    ''' Combining every option gives 1 + 2 + 4 + 8 + 16 + 32 + 256 + 512 = 831, with no bit shared
    ''' between members.
    ''' </summary>
    FastWrite = 512
End Enum
''' <summary>
''' Friend scope limits the closing state to this assembly. NonClosing is 0, so it is the state a
''' new field of this type starts in.
''' </summary>
Friend Enum FormClosingStatus
    NonClosing = 0
    ClosingByCode = 1
    ClosingByUI = 2
End Enum
''' <summary>
''' The values are sequential rather than bit flags, so exactly one behavior is chosen.
''' ThrowIfError, as 0, is the default for an unset field.
''' </summary>
Public Enum GraphicClearBehavior
    ThrowIfError = 0
    IgnoreErrors = 1
    UseFillRectangle = 2
End Enum
''' <summary>
''' Represents the warning id
''' </summary>
Public Enum VB6WarningID
    ''' <summary>
    ''' Visual Basic accepts duplicate enum values without complaint, so any new code must be
    ''' checked against every existing member before it is added.
    ''' </summary>
    None = 0
    ByrefArgumentInPropertyGet = &H104
    ByrefArgumentInPropertyLet = &H114
    ByrefArgumentInPropertySet = &H124
    DifferentScopeInPropertyLetSet = &H131
    ArgumentWithDifferentNameInPropertySet = &H141
    DefaultPropertyWithZeroArguments = &H154
    DifferentDefaultValuesInProperties = &H164
    GosubInsideSingleLineIf = &H172
    DefaultFormReferenceInSameForm = &H181
    UnknownFixedLengthStringSize = &H198
    SuppressWithEventsWithFonts = &H1A8
    FontChangedEventHandlerNotInvoked = &H1B8
    ForEachOnMultidimArray = &H1C4
    SetFontWeight = &H1D1
    GetFontWeight = &H1E1
    AliasedDeclare = &H1F1
    UnableToAutoDispose = &H201
    CreatedAliasedMethod = &H211
    GosubInsideFor = &H228
    UnreadableProperty = &H238
    IgnoredIfBlock = &H244
    DefaultDataEnvironmentReferenceInSameClass = &H251
    VariableTransformedIntoProperty = &H261
    AliasedPropertyAdded = &H271
    AliasedPropertyRequired = &H288
    UnableToExtractBinaryProperty = &H298
    GoSubKeyword = &H2A4
    AddinsNotSupported = &H2B8
    UnsupportedControl = &H2C8
    UnsupportedPropertyPage = &H2D8
    UnsupportedUserDocument = &H2E8
    UnsupportedDesigner = &H2F8
    UnsupportedCompileTimeExpression = &H304
    CommentedAsInvalid = &H311
    AssignedParamArray = &H328
    UnableToTranslateCurrentStatement = &H338
    AssignmentToDefaultFormInstance = &H341
    MissingGetDefaultMember = &H354
    MissingSetDefaultMember = &H364
    AddressOfUsedInStandardMethod = &H378
    ApiImproperlyUsed = &H384
    UnsupportedProperty = &H394
    UnsupportedMethod = &H3A4
    UnsupportedEvent = &H3B4
    FixOptionalParams = &H3C1
    ByrefVB6Variant = &H3D4
    DeepCloningMayBeRequired = &H3E2
    ConversionPreventsByrefSemantics = &H3F4
    InnerObjectArrayAssumed = &H404
    UdtAssignmentToVB6Variant = &H414
    LocalizedResourceFile = &H424
    ObjectSerializationCode = &H432
    ObjectDeserializationCode = &H442
    ObjectPooling = &H452
    DataEnvironmentLoadUnload = &H464
    CantUseRefParamsInLambdas = &H478
    OnErrorGotoZeroInsideLambda = &H488
    NextStatementMightThrow = &H498
    TryCatchNotFunctionallyEquivalent = &H4A8
    ResumeStatementConvertedToGoto = &H4B8
    UnsupportedResumeNext = &H4C8
    UnsupportedOnErrorGotoZero = &H4D8
    UnableToUseTryCatch = &H4E8
    DeclareForVisualBasicRuntime = &H4F8
    UnusedMember = &H501
    UnusedMemberRecursive = &H511
    UnreachableCode = &H521
    ReplaceableDeclare = &H531
    UnnecessaryTerminateMethod = &H541
    UnassignedParameter = &H551
    MissingAs = &H561
    ConcatenationInLoop = &H571
    MergedIfs = &H581
    ReturnWithoutGoSubs = &H5A1
    ImplicitlyDeclared = &H5B1
    ''' <summary>
    ''' The codes are not contiguous: they jump from &amp;H5B1 to &amp;H6E1 here and from &amp;H7F1
    ''' to &amp;H1024 two lines on. The gaps cannot be assumed to be free for reuse elsewhere, so
    ''' the whole list must be searched.
    ''' </summary>
    ComTypeLib = &H6E1
    UnreachableCodeRemoved = &H6F1
    UnusedMemberRemoved = &H701
    UnusedMemberRecursiveRemoved = &H711
    UnnecessaryInitializeMethod = &H721
    GeneratedOverloads = &H731
    GeneratedInferredType = &H741
    UnreferencedTypeLib = &H7F1
    InputB = &H1024
    LeftB = &H1044
    LenB = &H1054
    MidB = &H1064
    RightB = &H1074
    LoadPicture = &H1084
    SavePicture = &H1094
    LoadResString = &H10A2
    LoadResPicture = &H10B2
    LoadResData = &H10C2
    UnableToApplyThreadStatic = &H10D8
    IMEStatus = &H10F8
    VarPtr = &H1118
    StrPtr = &H1128
    ObjPtr = &H1138
    CursorsNotSupported = &H1148
    IconsNeedConversion = &H1154
    LSet_Structures = &H1168
    EraseInsideMethod = &H1174
    Calendar = &H1178
    UnableToInsertPreCallStatements = &H12D8
    UnableToInsertPostCallStatements = &H12E8
    LinkTimeout = &H12F8
    LinkError = &H1378
    Appearance = &H1408
    ClipControls = &H1428
    DataBindings = &H1438
    DrawMode = &H1448
    FontTransparent = &H1458
    HasDC = &H1468
    hDC = &H1478
    ''' <summary>
    ''' Object is a Visual Basic keyword, so the member name is bracketed; code still refers to it
    ''' as VB6WarningID.Object.
    ''' </summary>
    [Object] = &H1494
    Palette = &H14A8
    PaletteMode = &H14B8
    Label_WordWrap = &H1508
    Menu_NegotiatePosition = &H1518
    Frame_BorderStyle = &H1568
    ''' <summary>
    ''' From here the codes move into the &amp;H8000 range, but position does not follow value:
    ''' ProgressBar_Negotiate further down drops back to &amp;H1608. A lookup or sort must therefore
    ''' use the numbers, not the declaration order.
    ''' </summary>
    App_LogEvent = &H8001
    App_Title = &H8018
    App_UnattendedApp = &H8024
    App_NonModalAllowed = &H8038
    App_TaskVisible = &H8048
    App_RetainedProject = &H8058
    App_OleRequestPendingMsgText = &H8064
    App_OleRequestPendingMsgTitle = &H8074
    App_OleRequestPendingTimeout = &H8084
    App_OleServerBusyMsgText = &H8094
    App_OleServerBusyMsgTitle = &H80A4
    App_OleServerBusyRaiseError = &H80B4
    App_OleServerBusyTimeout = &H80C4
    Screen_FontCount = &H80D4
    Screen_Fonts = &H80E4
    Screen_MousePointer = &H80F4
    Screen_MouseIcon = &H8108
    ContextInfo_GetTransaction = &H8118
    ObjectContext_Count = &H8128
    SecurityProperty_GetDirectCreatorName = &H8138
    SecurityProperty_GetOriginalCreatorName = &H8148
    ObjectConstruct_ConstructString = &H8154
    IMTxAS_SafeRef = &H8168
    IMTxAS_RecycleSurrogate = &H8178
    Encoder_EncodeScriptFile = &H8208
    ''' <summary>
    ''' This code sits numerically between Frame_BorderStyle (&amp;H1568) and
    ''' TreeView_CreateDragImage (&amp;H1648), even though it is listed after the &amp;H8208 entry.
    ''' </summary>
    ProgressBar_Negotiate = &H1608
    ProgressBar_Orientation = &H1618
    ProgressBar_BorderStyle = &H1628
    TreeView_CreateDragImage = &H1648
    ToolBar_BorderStyle = &H1658
    ToolBar_Controls = &H1668
    ToolBar_DisabledImageList = &H1678
    ToolBar_Change = &H1688
    ToolBar_HotImageList = &H1698
    ToolBar_Style = &H16A8
    ToolBar_Customize = &H16B8
    ToolBar_SaveToolbar = &H16C8
    ToolBar_RestoreToolbar = &H16D8
    TabStrip_MultiSelect = &H16E8
    TabStrip_Separators = &H16F8
    TabStrip_TabMinWidth = &H1708
    TabStrip_TabStyle = &H1718
    TabStrip_DeselectAll = &H1728
    TabStrip_HighLighted = &H1738
    Slider_SelectRange = &H1748
    Slider_SelStart = &H1758
    Slider_SelLength = &H1768
    Slider_TextPosition = &H1778
    Slider_ClearSel = &H1788
    TreeView_StartLabelEdit = &H1794
    ListView_ColumnHeaderIcons = &H17C8
    ListView_FlatScrollBar = &H17D8
    ListView_TextBackground = &H17E8
    ListView_Ghosted = &H17F8
    ListSubItem_ToolTipText = &H1808
    ListSubItem_ReportIcon = &H1818
    ListView_Picture = &H1824
    ImageList_Draw = &H1838
    UpDown_AutoBuddy = &H1858
    FlatScrollBar_Appearance = &H1868
    FlatScrollBar_Arrows = &H1878
    DTPicker_CallbackKeyDown = &H1888
    DTPicker_Format = &H1898
    DTPicker_FormatSize = &H18A8
    Slider_Text = &H18B8
    MaskEditBox_MaxLength = &H18C8
    MonthView_BackColor = &H18E8
    MonthView_Appearance = &H18F8
    ''' <summary>
    ''' At &amp;H1B08 this value is above the SSTab codes that follow it (&amp;H1904 onward), so the
    ''' MonthView group is not numerically contiguous.
    ''' </summary>
    MonthView_BorderStyle = &H1B08
    SSTab_ShowFocusRect = &H1904
    SSTab_TabsPerRow = &H1918
    SSTab_Style = &H1928
    SSTab_WordWrap = &H1934
    SSTab_Picture = &H1944
    SSTab_TabPicture = &H1954
    SSTab_TabEnabled = &H1968
    SSTab_TabVisible = &H1978
    SSTab_BackColor = &H1984
    RichTextBox_DisableNoScroll = &H19A8
    RichTextBox_OleObjects = &H19B8
    RichTextBox_SelPrint = &H19C8
    RichTextBox_AutoVerbMenu = &H19D4
    FileSystemObject_GetStandardStream = &H1B18
    FileSystemObject_ShareName = &H1B28
    DataGrid_DataFormats = &H1C04
    WebBrowser_BeforeNavigate2 = &H1D04
    WebBrowser_NavigateComplete2 = &H1D14
    WebBrowser_DocumentComplete = &H1D24
    WebBrowser_DownloadBegin = &H1D34
    WebBrowser_DownloadComplete = &H1D44
    WebBrowser_FileDownload = &H1D54
    WebBrowser_NavigateError = &H1D68
    WebBrowser_NewWindow2 = &H1D78
    WebBrowser_PrintTemplateInstantiation = &H1D88
    WebBrowser_PrintTemplateTeardown = &H1D98
    WebBrowser_PrivacyImpactedStateChange = &H1DA8
    WebBrowser_PropertyChange = &H1DB8
    WebBrowser_SetPhishingFilterStatus = &H1DC8
    WebBrowser_SetSecureLockIcon = &H1DD8
    WebBrowser_StatusTextChange = &H1DE8
    WebBrowser_TitleChange = &H1DF8
    WebBrowser_UpdatePageStatus = &H1F08
    WebBrowser_WindowClosing = &H1F18
    WebBrowser_AddressBar = &H1F28
    WebBrowser_Application = &H1F38
    WebBrowser_FullScreen = &H1F48
    WebBrowser_MenuBar = &H1F58
    WebBrowser_Offline = &H1F68
    WebBrowser_RegisterAsBrowser = &H1F78
    WebBrowser_Resizable = &H1F88
    WebBrowser_StatusBar = &H1F98
    WebBrowser_TheaterMode = &H1FA8
    WebBrowser_Toolbar = &H1FB8
    WebBrowser_ObsoleteEvents = &H1FC8
    UserControl_Extender = &H2004
    UserControl_ContainedControls = &H2018
    UserControl_DataMembers = &H2028
    UserControl_ClipBehavior = &H2038
    UserControl_MaskPicture = &H2048
    UserControl_MaskColor = &H2058
    UserControl_AsyncRead = &H2068
    UserControl_CancelAsyncRead = &H2078
    UserControl_AccessKeys = &H2088
    UserControl_IgnoredEvent = &H2094
    UserControl_HitBehavior = &H20A8
    UserControl_HyperLink = &H20B8
    UserControl_PropertyPages = &H20C8
    UserControl_AccessKeyPress = &H20D8
    UserControl_AsyncReadProgress = &H20E8
    UserControl_AsyncReadComplete = &H20F8
    UserControl_GetDataMember = &H2108
    UserControl_HitTest = &H2118
    AmbientProperties_MessageReflect = &H2208
    AmbientProperties_Palette = &H2218
    AmbientProperties_ShowGrabHandles = &H2228
    AmbientProperties_ShowHatching = &H2238
    AmbientProperties_TextAlign = &H2248
    AmbientProperties_UIDead = &H2258
    UserDocument_Scroll = &H2308
    UserDocument_SetViewport = &H2318
    UserDocument_ObsoleteProperties = &H2328
    UserDocument_ViewportProperties = &H2334
    SSOption_DblClick = &H3008
    ''' <summary>
    ''' PartialImplementation (&amp;H3018) comes after SSOption_DblClick (&amp;H3008) and is the
    ''' last member, but it is not the largest code, since the App_ and Screen_ groups use
    ''' &amp;H8000 and above.
    ''' </summary>
    PartialImplementation = &H3018
End Enum
''' <summary>
''' No values are written, so the members count up from None = 0 to RequiresDump = 10. Inserting a
''' member in the middle shifts the numbers of every member after it.
''' </summary>
Public Enum VB6BinaryFormat
    None
    ShortString
    LongString
    StringArray
    StringArray2
    Bindings
    ByteArray0
    ByteArray1
    ByteArray2
    Custom
    RequiresDump
End Enum
''' <summary>
''' Flat is 0 and ThreeD is 1. Each alias shares its main member's value, so converting a value back
''' to text may return any of the names with that value.
''' </summary>
Public Enum VB6AppearanceConstants
    Flat
    ThreeD
    ' other names that the designers use
    vbFlat = Flat : ccFlat = Flat : Vb2D = Flat : Flat2D = Flat : vb6Flat = Flat : VB6_FLAT = Flat : vb6appearanceFlat = Flat : vb0Flat = Flat : VB6_0_Flat = Flat
    ''' <summary>
    ''' Every 3D alias equals ThreeD, so comparing against any of them, or against 1, gives the same
    ''' result.
    ''' </summary>
    vb3D = ThreeD : VB6_3D = ThreeD : vb6appearance3D = ThreeD : VB6_1_3D = ThreeD : vb1ThreeD = ThreeD
End Enum
Public Enum VB6BackStyleConstants
    Transparent
    Opaque
    ' other names that the designers use
    vbTransparent = Transparent : vb6BKTransparent = Transparent : VB6_TRANSPARENT = Transparent : VB6TransparentConst = Transparent
    ''' <summary>
    ''' vbOpaque is the only alias for Opaque (1), while Transparent (0) has four aliases.
    ''' </summary>
    vbOpaque = Opaque
End Enum
Public Enum VB6BorderStyleConstants
    None
    FixedSingle
    ' other names that the designers use
    vbBSNone = None : vb6NoBorder = None : vb6None = None : ccNone = None : VB6_NONE = None
    ''' <summary>
    ''' These aliases equal FixedSingle (1), and the ones on the line above equal None (0), so a
    ''' comparison with either constant covers all its spellings.
    ''' </summary>
    vbFixedSingle = FixedSingle : VB6_FIXED_SINGLE = FixedSingle : vb6FixedSingle = FixedSingle : vb6borderStyleFixedSingle = FixedSingle
End Enum
''' <summary>
''' The VBRUN.ScaleModeConstants values under the name that LockView's printing code uses.
''' </summary>
Public Enum VB6ScaleMode
    ''' <summary>
    ''' Each value is copied from VBRUN.ScaleModeConstants, so it follows that enum rather than
    ''' repeating the number here.
    ''' </summary>
    vbPixels = VBRUN.ScaleModeConstants.vbPixels
    vbInches = VBRUN.ScaleModeConstants.vbInches
End Enum
''' <summary>
''' Custom is set to 0 explicitly, and the members after it count up as 1, 2 and 3.
''' </summary>
Public Enum VB6ResFormat
    Custom = 0
    LongString
    Picture
    NestedPicture
End Enum
Public Enum PropertyAssignmentKind
    ''' <summary>
    ''' Let and Set are Visual Basic keywords, so both names are bracketed. Let, as 0, is the
    ''' default for an unset field.
    ''' </summary>
    [Let] = 0
    [Set] = 1
End Enum
''' <summary>
''' Identifies the image format for use by the <seealso cref="Image"/> property.
''' </summary>
Public Enum ImgFormat
    ''' <summary>
    ''' specifies that the control hasn't been loaded with an image.
    ''' </summary>
    Unknown = 0
    ''' <summary>
    ''' specifies that the control is displaying a bitmap. Windows bitmaps can be device independent or device dependent.
    ''' </summary>
    Bitmap = 1
    ''' <summary>
    ''' specifies that the control has an associated icon.
    ''' </summary>
    Icon = 2
    ''' <summary>
    ''' specifies that the control has an associated cursor.
    ''' </summary>
    Cursor = 3
End Enum
