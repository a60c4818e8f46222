''' <summary>
''' The ID representing a specific warning that may occurr during conversion
''' </summary>
Public Enum VB6WarningID

    ''' <summary>
    ''' Zero is the only value whose last hex digit is not 1, 2, 4 or 8, and it is the value an
    ''' unassigned VB6WarningID variable holds.
    ''' </summary>
    None = &H0 'No warning happened

    'Language
    ByrefArgumentInPropertyGet = &H104
    ''' <summary>
    ''' Dropping the last hex digit leaves a number that rises by one down this section, for example
    ''' &amp;H104 gives &amp;H10, &amp;H114 gives &amp;H11 and &amp;H124 gives &amp;H12, while the
    ''' last digit varies on its own.
    ''' </summary>
    ByrefArgumentInPropertyLet = &H114
    ByrefArgumentInPropertySet = &H124
    DifferentScopeInPropertyLetSet = &H131
    ArgumentWithDifferentNameInPropertySet = &H141
    DefaultPropertyWithZeroArguments = &H154
    AddressOfUsedInStandardMethod = &H168
    GosubInsideSingleLineIf = &H172
    DefaultFormReferenceInSameForm = &H181
    UnknownFixedLengthStringSize = &H198
    SuppressWithEventsWithFonts = &H1A8
    FontChangedEventHandlerNotInvoked = &H1B8
    ForEachOnMultidimArray = &H1C2
    SetFontWeight = &H1D4
    GetFontWeight = &H1E4
    AliasedDeclare = &H1F1
    ''' <summary>
    ''' Here that leading number carries from &amp;H1F to &amp;H20, as in &amp;H1F1 followed by
    ''' &amp;H201.
    ''' </summary>
    UnableToAutoDispose = &H201
    ByValForByrefArgument = &H218
    GosubInsideFor = &H228
    UnsupportedProperty = &H238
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
    WrongDeclareOverloads = &H328
    UnableToTranslateCurrentStatement = &H338
    AssignmentToDefaultFormInstance = &H341
    MissingGetDefaultMember = &H354
    MissingSetDefaultMember = &H364
    DeclareForVisualBasicRuntime = &H378
    ''' <summary>
    ''' The leading number jumps from &amp;H37 in &amp;H378 to &amp;H50 here, so it is not
    ''' contiguous across the list; VB accepts duplicate enum values silently, so a new member's
    ''' value must be checked against every other one.
    ''' </summary>
    UnusedMember = &H501
    UnusedMemberRecursive = &H511
    UnreachableCode = &H521
    ReplaceableDeclare = &H531
    UnnecessaryTerminateMethod = &H541
    UnassignedParameter = &H551
    MissingAs = &H561
    UnreferencedTypeLib = &H571

    'Visual Basic Functions
    AscB = &H1004
    ''' <summary>
    ''' Members in this section span &amp;H1004 to &amp;H1FC8 and, for the App, Screen and similar
    ''' members, &amp;H8001 to &amp;H8208.
    ''' </summary>
    ChrB = &H1014
    InputB = &H1024
    InstrB = &H1034
    LeftB = &H1044
    LenB = &H1054
    MidB = &H1064
    RightB = &H1074
    LoadPicture = &H1084
    SavePicture = &H1094
    LoadResString = &H10A2
    LoadResPicture = &H10B2
    LoadResData = &H10C2
    IMEStatus = &H10F8
    VarPtr = &H1118
    StrPtr = &H1128
    ObjPtr = &H1138
    CursorsNotSupported = &H1148
    IconsNeedConversion = &H1154
    Calendar = &H1168
    DragIcon = &H1208
    DragMode = &H1218
    Drag = &H1228
    DragDrop = &H1238
    DragOver = &H1248
    LinkItem = &H12E8
    LinkTimeout = &H12F8
    LinkExecute = &H1308
    LinkPoke = &H1318
    LinkRequest = &H1328
    LinkSend = &H1338
    LinkMode = &H1348
    LinkTopic = &H1358
    LinkClose = &H1368
    LinkError = &H1378
    LinkNotify = &H1388
    LinkOpen = &H1398
    LinkExecuteEvent = &H13A8
    Appearance = &H1408
    ClipControls = &H1428
    DataBindings = &H1438
    DrawMode = &H1448
    FontTransparent = &H1458
    HasDC = &H1468
    hDC = &H1478
    Image = &H1488
    ''' <summary>
    ''' The brackets are needed because Object is a keyword; qualified uses such as
    ''' VB6WarningID.Object need none.
    ''' </summary>
    [Object] = &H1498
    Palette = &H14A8
    PaletteMode = &H14B8
    Label_WordWrap = &H1508
    Menu_NegotiatePosition = &H1518
    Picture_DefaultMember = &H1558
    Frame_BorderStyle = &H1568
    ''' <summary>
    ''' These &amp;H8xxx values sit between &amp;H1598-range and &amp;H16xx-range members in the
    ''' list, so sorting by value puts them after every other member, the largest of which is
    ''' &amp;H2334.
    ''' </summary>
    App_LogEvent = &H8001
    App_Title = &H8018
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
    Screen_MousePointer = &H80F8
    Screen_MouseIcon = &H8108
    ContextInfo_GetTransaction = &H8118
    ObjectContext_Count = &H8128
    SecurityProperty_GetDirectCreatorName = &H8138
    SecurityProperty_GetOriginalCreatorName = &H8148
    ObjectConstruct_ConstructString = &H8158
    IMTxAS_SafeRef = &H8168
    IMTxAS_RecycleSurrogate = &H8178
    ''' <summary>
    ''' With no As clause the underlying type is Integer, so &amp;H8208, which is 33288, fits; a
    ''' Short tops out at 32767.
    ''' </summary>
    Encoder_EncodeScriptFile = &H8208
    ''' <summary>
    ''' Values drop back to &amp;H1608 here, so list order and numeric order differ.
    ''' </summary>
    ProgressBar_Negotiate = &H1608
    ProgressBar_Orientation = &H1618
    ProgressBar_BorderStyle = &H1628
    TreeView_DropHighlight = &H1634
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
    ListView_ColumnHeaderIcons = &H17C8
    ListView_FlatScrollBar = &H17D8
    ListView_TextBackground = &H17E8
    ListView_Ghosted = &H17F8
    ListSubItem_ToolTipText = &H1808
    ListSubItem_ReportIcon = &H1818
    ImageList_BackColor = &H1828
    ImageList_Draw = &H1838
    ImageList_ExtractIcon = &H1848
    UpDown_AutoBuddy = &H1858
    FlatScrollBar_Appearance = &H1868
    FlatScrollBar_Arrows = &H1878
    DTPicker_CallbackKeyDown = &H1888
    DTPicker_Format = &H1898
    DTPicker_FormatSize = &H18A8
    Slider_Text = &H18B8
    MaskEditBox_MaxLength = &H18C8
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
    ''' <summary>
    ''' The leading number runs up to &amp;H1DF and then continues at &amp;H1F0 with
    ''' WebBrowser_UpdatePageStatus.
    ''' </summary>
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

    'UserControl
    UserControl_Extender = &H2004
    UserControl_ContainedControls = &H2018
    UserControl_DataMembers = &H2028
    UserControl_ClipBehavior = &H2038
    UserControl_MaskPicture = &H2048
    UserControl_MaskColor = &H2058
    UserControl_AsyncRead = &H2068
    UserControl_CancelAsyncRead = &H2078
    UserControl_AccessKeys = &H2088
    UserControl_HitBehavior = &H20A8
    UserControl_HyperLink = &H20B8
    UserControl_PropertyPages = &H20C8
    UserControl_AccessKeyPress = &H20D8
    UserControl_AsyncReadProgress = &H20E8
    UserControl_AsyncReadComplete = &H20F8
    UserControl_GetDataMember = &H2108
    UserControl_HitTest = &H2118

    'Top-Level Interfaces
    AmbientProperties_MessageReflect = &H2208
    AmbientProperties_Palette = &H2218
    AmbientProperties_ShowGrabHandles = &H2228
    AmbientProperties_ShowHatching = &H2238
    AmbientProperties_TextAlign = &H2248
    AmbientProperties_UIDead = &H2258

    'UserDocument
    UserDocument_Scroll = &H2308
    UserDocument_SetViewport = &H2318
    UserDocument_ObsoleteProperties = &H2328
    ''' <summary>
    ''' Converting an Integer with CType gives a VB6WarningID even when no member has that value,
    ''' such as &amp;H105, so code reading these values should allow for unnamed ones.
    ''' </summary>
    UserDocument_ViewportProperties = &H2334
End Enum
