' Wraps the Windows Forms WebBrowser so that code written against the SHDocVwCtl WebBrowser
' ActiveX interface still compiles and runs against a .NET control. Properties that have a .NET
' counterpart delegate to base members. Navigation and command methods are forwarded late-bound to
' ActiveXInstance through Functions.InvokeMethod. Properties with no counterpart only keep their
' assigned value in private fields. Each overridden On... method that raises a VB6-style event
' calls the base method first, so .NET handlers run before the VB6-style ones, which are raised by
' name through the dispatcher classes. The IVB6Control, help, drag/drop and focus regions route
' positioning, help and errors through VB6Utils, VB6Methods.App6 and VB6Errors.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports DorteTia.VB6Library.Events
Imports System.Drawing.Design
Imports SHDocVwCtl


''' <summary>
''' DefaultEvent makes StatusTextChange the designer's default event. The VB6Object attribute ties
''' the class to the SHDocVwCtl.WebBrowser name, names Application as its default member, and lists
''' in IgnoreMembers, separated by "|", the member names to ignore.
''' </summary>
<DefaultEvent("StatusTextChange"), _
VB6Object("SHDocVwCtl.WebBrowser", DefaultMember:="Application", IgnoreMembers:="ExtentX|ExtentY|ViewMode|AutoArrange|NoClientEdge|AlignLeft|NoWebView|HideFileNames|SingleClick|SingleSelection|NoFolders|Transparent|ViewID|Location")> _
Public Class VB6WebBrowser
    Inherits System.Windows.Forms.WebBrowser
    Implements IVB6Control


#Region "Interface"

    ''' <summary>
    ''' The VB2005 WebBrowser doesn't support an address bar
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The AddressBar property isn't supported. This replacement property retains the value assigned to it, but has no effect."), _
   VB6Annotation(WarningID:=VB6WarningID.WebBrowser_AddressBar)> _
    Public Property AddressBar() As Boolean
        Get
            Return m_AddressBar
        End Get
        Set(ByVal value As Boolean)
            m_AddressBar = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as True; the getter and setter above are the only code that reads or writes it.
    ''' </summary>
    Private m_AddressBar As Boolean = True

    ''' <summary>
    ''' Isn't supported, always returns a fixed description string
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_Application), _
    Obsolete("The Application property isn't supported. This replacement property always returns Nothing."), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Application() As Object
        Get
            ' Returns the same fixed string on every call, whatever the control's state;
            ' Application is also the DefaultMember named in the class attribute.
            Return "Microsoft Web Browser Control"
        End Get
    End Property


    ''' <summary>
    ''' WebBrowser.IsBusy
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Busy() As Boolean
        Get
            ' Maps the VB6 name Busy onto the inherited IsBusy, so it reports True while the
            ' browser is still loading.
            Return MyBase.IsBusy
        End Get
    End Property

    ''' <summary>
    ''' Returns the document in its native form
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Document() As Object
        Get
            ' The type is fetched at run time and Document is read late-bound, so callers get the
            ' ActiveX document object rather than the base class's HtmlDocument wrapper. Because
            ' the property is Shadows, code that holds the control typed as the base WebBrowser
            ' still gets HtmlDocument. If ActiveXInstance is Nothing, GetType throws here.
            Dim axType As System.Type = ActiveXInstance.GetType()
            Return axType.InvokeMember("Document", System.Reflection.BindingFlags.GetProperty, Nothing, ActiveXInstance, Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Returns the exe's path and name
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property FullName() As String
        Get
            ' Builds the path from VB6Methods.App6 rather than asking the browser. For example,
            ' Path "dir" and EXEName "Tool" give "dir\Tool.exe"; Path.Combine supplies the
            ' separator.
            Return IO.Path.Combine(VB6Methods.App6.Path, VB6Methods.App6.EXEName & ".exe")
        End Get
    End Property


    ''' <summary>
    ''' Fullscreen isn't supported; the value is retained and any change
    ''' raises an OnFullScreen event
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The FullScreen property isn't supported. This replacement property retains the value assigned to it, but has no effect."), _
        VB6Annotation(WarningID:=VB6WarningID.WebBrowser_FullScreen)> _
    Public Property FullScreen() As Boolean
        Get
            Return m_FullScreen
        End Get
        Set(ByVal value As Boolean)
            ' The event fires only on a real change: assigning True twice raises OnFullScreen
            ' once.
            If value <> m_FullScreen Then
                m_FullScreen = value
                ' The field is stored before the event is raised, so a handler that reads
                ' FullScreen sees the new value.
                VB6BooleanEventDispatcher.Raise(Me, "OnFullScreen", value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts as False, so the first assignment of True raises OnFullScreen and an assignment of
    ''' False does not.
    ''' </summary>
    Private m_FullScreen As Boolean = False

    ''' <summary>
    ''' Returns the document title
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property LocationName() As String
        Get
            ' Same value as the inherited DocumentTitle.
            Return DocumentTitle
        End Get
    End Property

    ''' <summary>
    ''' Returns the current URL
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property LocationURL() As String
        Get
            ' Before any navigation, Url is Nothing and an empty string is returned instead of
            ' throwing on ToString.
            If Url Is Nothing Then Return String.Empty
            Return Url.ToString()
        End Get
    End Property

    ''' <summary>
    ''' MenuBar isn't supported; the value is retained and any change
    ''' raises an OnMenuBar event
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The MenuBar property isn't supported. This replacement property retains the value assigned to it, but has no effect."), _
        VB6Annotation(WarningID:=VB6WarningID.WebBrowser_MenuBar)> _
    Public Property MenuBar() As Boolean
        Get
            Return m_MenuBar
        End Get
        Set(ByVal value As Boolean)
            If value <> m_MenuBar Then
                m_MenuBar = value
                VB6BooleanEventDispatcher.Raise(Me, "OnMenuBar", value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts as True, so assigning False raises OnMenuBar(False) and assigning True first raises
    ''' nothing.
    ''' </summary>
    Private m_MenuBar As Boolean = True

    ''' <summary>
    ''' The offline property isn't supported; the value is retained but has no effect
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The Offline property isn't supported. This replacement property retains the value assigned to it, but has no effect."), _
     VB6Annotation(WarningID:=VB6WarningID.WebBrowser_Offline)> _
    Public Property Offline() As Boolean
        Get
            Return m_Offline
        End Get
        Set(ByVal value As Boolean)
            m_Offline = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as False; only the Offline getter and setter use it.
    ''' </summary>
    Private m_Offline As Boolean = False

    ''' <summary>
    ''' Returns the exe's path
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Path() As String
        Get
            Return VB6Methods.App6.Path
        End Get
    End Property

    ''' <summary>
    ''' WebBrowser.ReadyState
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property ReadyState() As tagREADYSTATE
        Get
            ' CType converts the base ReadyState enum by its underlying numeric value, so each
            ' member maps to whichever tagREADYSTATE member shares its number.
            Return CType(MyBase.ReadyState, tagREADYSTATE)
        End Get
    End Property

    ''' <summary>
    ''' The VB2005 WebBrowser doesn't support RegisterAsBrowser
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The RegisterAsBrowser property isn't supported. This replacement property retains the value assigned to it, but has no effect."), _
        VB6Annotation(WarningID:=VB6WarningID.WebBrowser_RegisterAsBrowser)> _
    Public Property RegisterAsBrowser() As Boolean
        Get
            Return m_RegisterAsBrowser
        End Get
        Set(ByVal value As Boolean)
            m_RegisterAsBrowser = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as False; only the RegisterAsBrowser getter and setter use it.
    ''' </summary>
    Private m_RegisterAsBrowser As Boolean = False

    ''' <summary>
    ''' WebBrowser.AllowWebBrowserDrop
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property RegisterAsDropTarget() As Boolean
        Get
            ' Unlike the retained-only properties around it, this one has an effect: it reads and
            ' writes the inherited AllowWebBrowserDrop.
            Return AllowWebBrowserDrop
        End Get
        Set(ByVal value As Boolean)
            AllowWebBrowserDrop = value
        End Set
    End Property

    ''' <summary>
    ''' The VB2005 WebBroser control is always resizable
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The Resizable property isn't supported. This replacement property retains the value assigned to it, but has no effect."), _
      VB6Annotation(WarningID:=VB6WarningID.WebBrowser_Resizable)> _
    Public Property Resizable() As Boolean
        Get
            Return m_Resizable
        End Get
        Set(ByVal value As Boolean)
            m_Resizable = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as True; only the Resizable getter and setter use it.
    ''' </summary>
    Private m_Resizable As Boolean = True

    ''' <summary>
    ''' WebBrowser.ScriptErrorSuppressed
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Silent() As Boolean
        Get
            ' Silent is a VB6 alias for ScriptErrorsSuppressed; setting it changes how the base
            ' control handles script errors.
            Return ScriptErrorsSuppressed
        End Get
        Set(ByVal value As Boolean)
            ScriptErrorsSuppressed = value
        End Set
    End Property

    ''' <summary>
    ''' StatusBar isn't supported; the value is retained and any change
    ''' raises an OnStatusBar event
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The StatusBar property isn't supported. This replacement property retains the value assigned to it, but has no effect."), _
      VB6Annotation(WarningID:=VB6WarningID.WebBrowser_StatusBar)> _
    Public Property StatusBar() As Boolean
        Get
            Return m_StatusBar
        End Get
        Set(ByVal value As Boolean)
            If value <> m_StatusBar Then
                m_StatusBar = value
                VB6BooleanEventDispatcher.Raise(Me, "OnStatusBar", value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts as True, so the first assignment of False raises OnStatusBar(False).
    ''' </summary>
    Private m_StatusBar As Boolean = True

    ''' <summary>
    ''' TheaterMode isn't supported; the value is retained and any change
    ''' raises an OnTheaterMode event
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The TheaterMode property isn't supported. This replacement property retains the value assigned to it, but has no effect."), _
   VB6Annotation(WarningID:=VB6WarningID.WebBrowser_TheaterMode)> _
    Public Property TheaterMode() As Boolean
        Get
            Return m_TheaterMode
        End Get
        Set(ByVal value As Boolean)
            If value <> m_TheaterMode Then
                m_TheaterMode = value
                VB6BooleanEventDispatcher.Raise(Me, "OnTheaterMode", value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts as False, so the first assignment of True raises OnTheaterMode(True).
    ''' </summary>
    Private m_TheaterMode As Boolean = False

    ''' <summary>
    ''' Not of type boolean; the value is retained and any change raises the
    ''' OnToolBar event
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The Toolbar property isn't supported. This replacement property retains the value assigned to it, but has no effect."), _
    VB6Annotation(WarningID:=VB6WarningID.WebBrowser_Toolbar)> _
    Public Property ToolBar() As Integer
        Get
            Return m_ToolBar
        End Get
        Set(ByVal value As Integer)
            ' Change detection compares integers, but the event carries only value <> 0. For
            ' example, going from 1 to 2 raises OnToolBar(True) although the on/off state is
            ' unchanged, going from 2 to 0 raises OnToolBar(False), and assigning the current
            ' value raises nothing.
            If value <> m_ToolBar Then
                m_ToolBar = value
                VB6BooleanEventDispatcher.Raise(Me, "OnToolBar", value <> 0)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts as 1, so the initial state reported through OnToolBar would be True.
    ''' </summary>
    Private m_ToolBar As Integer = 1

    ''' <summary>
    ''' Returns False
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property TopLevelContainer() As Boolean
        Get
            ' Fixed at False, whatever form or container hosts the control.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' WebBrowser.DocumentType
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Type() As String
        Get
            ' Returns the inherited DocumentType string for the loaded document.
            Return DocumentType
        End Get
    End Property

    Public Sub Navigate(ByVal url As String, Optional ByVal Flags As Object = Nothing, Optional ByVal TargetFrameName As Object = Nothing, Optional ByVal PostData As Object = Nothing, Optional ByVal Headers As Object = Nothing)
        ' Forwarded late-bound to the ActiveX Navigate method, with omitted optional arguments
        ' passed as Nothing. Unlike the base Navigate overloads, this form carries flags, post
        ' data and headers through to the ActiveX object.
        Call Functions.InvokeMethod(ActiveXInstance, "Navigate", url, Flags, TargetFrameName, PostData, Headers)
    End Sub

    Public Sub Navigate2(ByVal URL As Object, Optional ByVal Flags As Object = Nothing, Optional ByVal TargetFrameName As Object = Nothing, Optional ByVal PostData As Object = Nothing, Optional ByVal Headers As Object = Nothing)
        ' URL is an Object so that a non-string value reaches the ActiveX Navigate2 unchanged.
        Call Functions.InvokeMethod(ActiveXInstance, "Navigate2", URL, Flags, TargetFrameName, PostData, Headers)
    End Sub

    Public Function GetProperty(ByVal prop As String) As Object
        ' Reads a named value through the ActiveX GetProperty method; the result is returned as an
        ' untyped Object.
        Return Functions.InvokeMethod(ActiveXInstance, "GetProperty", prop)
    End Function

    Public Sub PutProperty(ByVal prop As String, ByVal Value As Object)
        ' Writes the named value through the ActiveX PutProperty method, the counterpart of
        ' GetProperty above.
        Call Functions.InvokeMethod(ActiveXInstance, "PutProperty", prop, Value)
    End Sub

    Public Sub ExecWB(ByVal cmdID As SHDocVwCtl.OLECMDID, ByVal cmdexecopt As SHDocVwCtl.OLECMDEXECOPT, Optional ByVal pvaIn As Object = Nothing, Optional ByRef pvaOut As Object = Nothing)
        ' The arguments are packed into one array so that the same array object can be inspected
        ' after the call.
        Dim Args As Object() = {cmdID, cmdexecopt, pvaIn, pvaOut}

        Functions.InvokeMethod(ActiveXInstance, "ExecWB", Args)

        ' pvaOut is read back from slot 3 of the array. Any value the invocation writes into that
        ' slot reaches the caller's ByRef variable; if nothing is written, pvaOut keeps the value
        ' that was passed in.
        pvaOut = Args(3)
    End Sub

    Public Function QueryStatusWB(ByVal cmdID As SHDocVwCtl.OLECMDID) As SHDocVwCtl.OLECMDF
        ' The late-bound result is converted to OLECMDF by numeric value; a Nothing result
        ' converts to the enum's zero value.
        Return CType(Functions.InvokeMethod(ActiveXInstance, "QueryStatusWB", cmdID), SHDocVwCtl.OLECMDF)
    End Function

    ''' <summary>
    ''' WebBrowser.Refresh
    ''' </summary>
    Public Overloads Sub Refresh2(Optional ByVal Level As Object = Nothing)
        ' An omitted Level calls the parameterless base Refresh.
        If Level Is Nothing Then
            MyBase.Refresh()
        Else
            ' Otherwise Level must convert to WebBrowserRefreshOption; a boxed number maps by
            ' value, and a value that cannot convert throws InvalidCastException.
            MyBase.Refresh(CType(Level, System.Windows.Forms.WebBrowserRefreshOption))
        End If
    End Sub

    ''' <summary>
    ''' WebBrowser.PointToClient
    ''' </summary>
    Public Sub ClientToWindow(ByRef pcx As Integer, ByRef pcy As Integer)
        ' Treats the ByRef pair as screen coordinates and overwrites both with client coordinates.
        ' For example, with the client area's origin at screen (100, 50), passing (130, 80) yields
        ' (30, 30).
        Dim res As System.Drawing.Point = PointToClient(New System.Drawing.Point(pcx, pcy))
        pcx = res.X
        pcy = res.Y
    End Sub

    ''' <summary>
    ''' Quit always raises an OnQuit event
    ''' </summary>
    Public Sub Quit()
        ' Raises OnQuit only; the control is not closed or disposed here.
        VB6EventDispatcher.Raise(Me, "OnQuit")
    End Sub

    Public Sub ShowBrowserBar(ByVal pvaClsid As Object, Optional ByVal pvarShow As Object = Nothing, Optional ByVal pvarSize As Object = Nothing)
        ' Forwarded late-bound to the ActiveX ShowBrowserBar, with omitted arguments passed as
        ' Nothing.
        Call Functions.InvokeMethod(ActiveXInstance, "ShowBrowserBar", pvaClsid, pvarShow, pvarSize)
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_BeforeNavigate2)> _
    Public Event BeforeNavigate2 As VB6BeforeNavigate2EventHandler
    ''' <summary>
    ''' The base call runs first, so .NET Navigating handlers see the request before BeforeNavigate2
    ''' is raised.
    ''' </summary>
    Protected Overrides Sub OnNavigating(ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs)
        MyBase.OnNavigating(e)

        ' Arguments are passed positionally: Nothing for the browser object, the target URL, flags
        ' 0, the frame name, Nothing for post data and headers, and the current e.Cancel value.
        VB6BeforeNavigate2EventDispatcher.Raise(Me, "BeforeNavigate2", Nothing, e.Url, 0, e.TargetFrameName, Nothing, Nothing, e.Cancel)
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_NavigateComplete2)> _
    Public Event NavigateComplete2 As VB6DocumentCompleteEventHandler
    Protected Overrides Sub OnNavigated(ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs)
        MyBase.OnNavigated(e)

        ' NavigateComplete2 reuses the DocumentComplete handler type and is raised with Nothing as
        ' the browser object and the navigated Url.
        VB6DocumentCompleteEventDispatcher.Raise(Me, "NavigateComplete2", Nothing, e.Url)
    End Sub

    ''' <summary>
    ''' This event and the six declared after it have no Raise call anywhere in this class. They
    ''' exist so that migrated handlers for them still compile.
    ''' </summary>
    <Obsolete("The ClientToHostWindow,OnVisible,WindowSetHeight,WindowSetLeft,WindowSetTop,WindowSetWidth,WindowSetResizable events are never raised if the control is hosted on a VB2005 form"), _
    VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents)> _
    Public Event ClientToHostWindow As VB6ClientToHostWindowEventHandler

    <Obsolete("The ClientToHostWindow,OnVisible,WindowSetHeight,WindowSetLeft,WindowSetTop,WindowSetWidth,WindowSetResizable events are never raised if the control is hosted on a VB2005 form"), _
    VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents)> _
    Public Event OnVisible As VB6BooleanEventHandler

    <Obsolete("The ClientToHostWindow,OnVisible,WindowSetHeight,WindowSetLeft,WindowSetTop,WindowSetWidth,WindowSetResizable events are never raised if the control is hosted on a VB2005 form"), _
     VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents)> _
    Public Event WindowSetHeight As VB6IntegerEventHandler

    <Obsolete("The ClientToHostWindow,OnVisible,WindowSetHeight,WindowSetLeft,WindowSetTop,WindowSetWidth,WindowSetResizable events are never raised if the control is hosted on a VB2005 form"), _
    VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents)> _
    Public Event WindowSetLeft As VB6IntegerEventHandler

    <Obsolete("The ClientToHostWindow,OnVisible,WindowSetHeight,WindowSetLeft,WindowSetTop,WindowSetWidth,WindowSetResizable events are never raised if the control is hosted on a VB2005 form"), _
    VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents)> _
    Public Event WindowSetTop As VB6IntegerEventHandler

    <Obsolete("The ClientToHostWindow,OnVisible,WindowSetHeight,WindowSetLeft,WindowSetTop,WindowSetWidth,WindowSetResizable events are never raised if the control is hosted on a VB2005 form"), _
    VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents)> _
    Public Event WindowSetWidth As VB6IntegerEventHandler

    <Obsolete("The ClientToHostWindow,OnVisible,WindowSetHeight,WindowSetLeft,WindowSetTop,WindowSetWidth,WindowSetResizable events are never raised if the control is hosted on a VB2005 form"), _
    VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents)> _
    Public Event WindowSetResizable As VB6BooleanEventHandler

    ''' <summary>
    ''' Raised only by the FullScreen setter when its value changes.
    ''' </summary>
    Public Event OnFullScreen As VB6BooleanEventHandler

    ''' <summary>
    ''' Raised only by the MenuBar setter when its value changes.
    ''' </summary>
    Public Event OnMenuBar As VB6BooleanEventHandler

    ''' <summary>
    ''' Raised only by Quit.
    ''' </summary>
    Public Event OnQuit As VB6EventHandler

    ''' <summary>
    ''' Raised only by the StatusBar setter when its value changes.
    ''' </summary>
    Public Event OnStatusBar As VB6BooleanEventHandler

    ''' <summary>
    ''' Raised only by the TheaterMode setter when its value changes.
    ''' </summary>
    Public Event OnTheaterMode As VB6BooleanEventHandler

    ''' <summary>
    ''' Raised only by the ToolBar setter, with the Integer value reduced to value &lt;&gt; 0.
    ''' </summary>
    Public Event OnToolBar As VB6BooleanEventHandler

    ''' <summary>
    ''' Both history overrides below raise this single event, so handlers must check the first
    ''' argument to tell which command changed.
    ''' </summary>
    Public Event CommandStateChange As VB6CommandStateChangeEventHandler
    Protected Overrides Sub OnCanGoBackChanged(ByVal e As System.EventArgs)
        MyBase.OnCanGoBackChanged(e)

        ' A change in back-navigation availability is reported with command 2 and the current
        ' CanGoBack.
        VB6CommandStateChangeEventDispatcher.Raise(Me, "CommandStateChange", 2, CanGoBack)
    End Sub

    Protected Overrides Sub OnCanGoForwardChanged(ByVal e As System.EventArgs)
        MyBase.OnCanGoForwardChanged(e)

        ' A change in forward-navigation availability is reported with command 1 and the current
        ' CanGoForward.
        VB6CommandStateChangeEventDispatcher.Raise(Me, "CommandStateChange", 1, CanGoForward)
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_DocumentComplete)> _
    Public Event DocumentComplete As VB6DocumentCompleteEventHandler
    Protected Overrides Sub OnDocumentCompleted(ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        MyBase.OnDocumentCompleted(e)

        ' Raised after the base handlers, with Nothing for both the browser object and the URL.
        VB6DocumentCompleteEventDispatcher.Raise(Me, "DocumentComplete", Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' DownloadBegin and DownloadComplete are not raised by this class; OnFileDownload below raises
    ''' FileDownload and FileDownload2 instead.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_DownloadBegin), _
    Obsolete("The DownloadBegin event is not supported. You may use the FileDownload event however.")> _
    Public Event DownloadBegin As VB6EventHandler

    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_DownloadComplete), _
    Obsolete("The DownloadComplete event is not supported. You may use the FileDownload event however.")> _
    Public Event DownloadComplete As VB6EventHandler

    ''' <summary>
    ''' NavigateError and the following events through WindowClosing are declared only, with no
    ''' Raise call in this class, so handlers attached to them never run from here.
    ''' </summary>
    <Obsolete("The NavigateError event is not supported."), _
    VB6Annotation(WarningID:=VB6WarningID.WebBrowser_NavigateError)> _
    Public Event NavigateError As VB6NavigateErrorEventHandler


    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_PrintTemplateInstantiation), _
    Obsolete("The PrintTemplateInstantiation event is not supported.")> _
    Public Event PrintTemplateInstantiation As VB6WebBrowserObjectEventHandler

    <Obsolete("The PrintTemplateTeardown event is not supported."), _
       VB6Annotation(WarningID:=VB6WarningID.WebBrowser_PrintTemplateTeardown)> _
    Public Event PrintTemplateTeardown As VB6WebBrowserObjectEventHandler

    <Obsolete("The PrivacyImpactedStateChange event is not supported."), _
       VB6Annotation(WarningID:=VB6WarningID.WebBrowser_PrivacyImpactedStateChange)> _
    Public Event PrivacyImpactedStateChange As VB6BooleanEventHandler

    <Obsolete("The PropertyChange event is not supported."), _
     VB6Annotation(WarningID:=VB6WarningID.WebBrowser_PropertyChange)> _
    Public Event PropertyChange As VB6StringEventHandler

    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_SetPhishingFilterStatus), _
   Obsolete("The SetPhishingFilterStatus event is not supported.")> _
    Public Event SetPhishingFilterStatus As VB6IntegerEventHandler

    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_SetSecureLockIcon), _
   Obsolete("The SetSecureLockIcon event is not supported.")> _
    Public Event SetSecureLockIcon As VB6IntegerEventHandler

    <Obsolete("The TitleChange event is not supported."), _
      VB6Annotation(WarningID:=VB6WarningID.WebBrowser_TitleChange)> _
    Public Event TitleChange As VB6StringEventHandler

    <Obsolete("The UpdatePageStatus event is not supported."), _
        VB6Annotation(WarningID:=VB6WarningID.WebBrowser_UpdatePageStatus)> _
    Public Event UpdatePageStatus As VB6UpdatePageStatusEventHandler

    <Obsolete("The WindowClosing event is not supported."), _
VB6Annotation(WarningID:=VB6WarningID.WebBrowser_WindowClosing)> _
    Public Event WindowClosing As VB6WindowClosingEventHandler

    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_FileDownload)> _
    Public Event FileDownload As VB6FileDownloadEventHandler
    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_FileDownload)> _
    Public Event FileDownload2 As VB6CancelEventHandler
    Protected Overrides Sub OnFileDownload(ByVal e As System.EventArgs)
        MyBase.OnFileDownload(e)

        ' Raised with the fixed values True and False rather than anything taken from e.
        VB6FileDownloadEventDispatcher.Raise(Me, "FileDownload", True, False)
        ' FileDownload2 is raised second, after every FileDownload handler has returned, with a
        ' Cancel value of False.
        VB6CancelEventDispatcher.Raise(Me, "FileDownload2", False)
    End Sub


    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_NewWindow2)> _
    Public Event NewWindow2 As VB6NewWindow2EventHandler
    Protected Overrides Sub OnNewWindow(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnNewWindow(e)

        ' Raised after the base handlers, with Nothing as the new-window object and the current
        ' e.Cancel.
        VB6NewWindow2EventDispatcher.Raise(Me, "NewWindow2", Nothing, e.Cancel)
    End Sub

    Public Event ProgressChange As VB6ProgressChangeEventHandler
    Protected Overrides Sub OnProgressChanged(ByVal e As System.Windows.Forms.WebBrowserProgressChangedEventArgs)
        ' Any exception from the base call or from the dispatch is caught and dropped here, so it
        ' does not propagate out of the progress notification.
        Try
            MyBase.OnProgressChanged(e)
            ' CInt converts the Long progress values to Integer; a value outside the Integer range
            ' throws, and that exception is dropped by the Catch block.
            VB6ProgressChangeEventDispatcher.Raise(Me, "ProgressChange", CInt(e.CurrentProgress), CInt(e.MaximumProgress))
        Catch ex As Exception

        End Try
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_StatusTextChange)> _
    Public Event StatusTextChange As VB6StringEventHandler
    Protected Overrides Sub OnStatusTextChanged(ByVal e As System.EventArgs)
        MyBase.OnStatusTextChanged(e)

        ' Raised with a Nothing string; a handler that needs the text can read the inherited
        ' StatusText property.
        VB6StringEventDispatcher.Raise(Me, "StatusTextChange", CStr(Nothing))
    End Sub

#End Region

#Region "IVB6Control"
    ''' <summary>
    ''' VB6's ToolTipText property
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Overloads Property ToolTipText() As String
        Get
            ' The tooltip text is stored and read through VB6Utils, not in a field of this class.
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    Public Overloads Property Name() As String Implements IVB6Component.Name
        Get
            ' Passes straight through to Control.Name; the property exists to implement
            ' IVB6Component.Name.
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property


    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property Index() As System.Int16 Implements IVB6Component.Index
        Get
            ' The index is computed by VB6Utils from this control as an IVB6Component, not stored
            ' here.
            Return VB6Utils.GetControlIndex(DirectCast(Me, IVB6Component))
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Shadows Property Container() As System.Object Implements IVB6Control.Container
        Get
            ' Container reads through VB6Utils, and assigning a new value moves the control with
            ' VB6Utils.ChangeContainer.
            Return VB6Utils.GetControlContainer(DirectCast(Me, IVB6Control))
        End Get
        Set(ByVal value As System.Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Shadows ReadOnly Property Parent() As System.Object Implements IVB6Component.Parent
        Get
            ' Shadows Control.Parent, so callers typed as this class get whatever
            ' VB6Utils.GetControlParent returns instead of the Windows Forms parent.
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property


    <Browsable(False), _
   VB6Annotation(WarningID:=VB6WarningID.DataBindings), Obsolete("The DataBindings property isn't supported and always returns Nothing.")> _
    Public Shadows ReadOnly Property DataBindings() As VB6DataBindings
        Get
            ' Always returns Nothing, so callers must not dereference the result.
            Return Nothing
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Overloads Property Left() As Single
        Get
            ' Left is in the container's VB6 units. The getter and setter pass the same flag value
            ' to FromPixelX and ToPixelX, so a value read and written back goes through matching
            ' conversions.
            Return VB6Utils.FromPixelX(DirectCast(Me, IVB6Control), MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(DirectCast(Me, IVB6Control), value, False)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Overloads Property Top() As Single
        Get
            ' Top uses the same paired-flag pattern as Left, through FromPixelY and ToPixelY.
            Return VB6Utils.FromPixelY(DirectCast(Me, IVB6Control), MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(DirectCast(Me, IVB6Control), value, False, False)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Overloads Property Width() As Single
        Get
            ' Width passes True where Left passes False; its getter and setter still use matching
            ' flags.
            Return VB6Utils.FromPixelX(DirectCast(Me, IVB6Control), MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(DirectCast(Me, IVB6Control), value, True)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Overloads Property Height() As Single
        Get
            ' Height passes True for the first flag, as Width does, and False for the second, as
            ' Top does.
            Return VB6Utils.FromPixelY(DirectCast(Me, IVB6Control), MyBase.Height, True, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Height = VB6Utils.ToPixelY(DirectCast(Me, IVB6Control), Value, True, False)
        End Set
    End Property

    Public Overloads Sub Move( _
ByVal left As Single, _
Optional ByVal top As Single = System.Single.MinValue, _
Optional ByVal width As Single = System.Single.MinValue, _
Optional ByVal height As Single = System.Single.MinValue)

        ' Single.MinValue marks an omitted argument. For example, Move(100) keeps the current Top,
        ' Width and Height read through the converting properties above, and an explicit
        ' Single.MinValue is treated as omitted too.
        If top = System.Single.MinValue Then
            top = Me.Top
        End If
        If width = System.Single.MinValue Then
            width = Me.Width
        End If
        If height = System.Single.MinValue Then
            height = Me.Height
        End If

        ' All four values are converted back to pixels and applied in one SetBounds call, so the
        ' control is repositioned and resized together rather than through four separate property
        ' changes.
        SetBounds( _
        VB6Utils.ToPixelX(DirectCast(Me, IVB6Control), left, False), _
        VB6Utils.ToPixelY(DirectCast(Me, IVB6Control), top, False, False), _
        VB6Utils.ToPixelX(DirectCast(Me, IVB6Control), width, True), _
        VB6Utils.ToPixelY(DirectCast(Me, IVB6Control), height, True, False))
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        ' Only 0 brings the control to the front; any other value, including negative numbers,
        ' sends it to the back.
        If position = 0 Then
            BringToFront()
        Else
            SendToBack()
        End If
    End Sub

    Public Sub SetFocus()
        ' The Boolean result of Focus is discarded, so the caller cannot tell whether focus moved.
        Focus()
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property hWnd() As Integer
        Get
            ' Reading Handle creates the window handle if it does not exist yet.
            Return MyBase.Handle.ToInt32
        End Get
    End Property

    <Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself."), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False), _
    VB6Annotation(WarningID:=VB6WarningID.Object)> _
    Public ReadOnly Property [Object]() As Object
        Get
            ' Returns the control itself instead of a separate ActiveX object.
            Return Me
        End Get
    End Property

    Public Event Validate As VB6CancelEventHandler
    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        ' Runs after the base Validating handlers and receives the same e, so a Validate handler
        ' sees and can change the Cancel value they left.
        VB6Utils.DispatchValidate(DirectCast(Me, IVB6Control), e)
    End Sub

#End Region

#Region "VB6 Help Support"

    ''' <summary>
    ''' Stored only; it is read when help is shown through ShowWhatsThis or OnHelpRequested.
    ''' </summary>
    Private m_HelpContextID As Integer

    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get

        Set(ByVal Value As Integer)
            m_HelpContextID = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed together with HelpContextID to the VB6Utils help calls.
    ''' </summary>
    Private m_WhatsThisHelpID As Integer

    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get

        Set(ByVal Value As Integer)
            m_WhatsThisHelpID = Value
        End Set
    End Property

    Sub ShowWhatsThis()
        ' Uses the application help file from VB6Methods.App6 and both help IDs; the window Handle
        ' is passed, so a handle is created if none exists.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overloads Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' When VB6Utils.ShowHelp reports True, the base method is skipped, so .NET HelpRequested
        ' handlers do not run; otherwise the base behaviour follows.
        If Not VB6Utils.ShowHelp(DirectCast(Me, IVB6Control), VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

#End Region

#Region "VB6 Drag/Drop support"

    ''' <summary>
    ''' Not supported. Assigning a non-null value to this property throws an exception.
    ''' </summary>
    ''' <value></value>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
        VB6Annotation(WarningID:=VB6WarningID.DragIcon), Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")> _
    Public Overloads Property DragIcon() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            ' Assigning Nothing is accepted silently and any other image goes to
            ' VB6Errors.UnsupportedMember; the getter always returns Nothing.
            If Not value Is Nothing Then
                VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Not supported. Assigning a non-zero value to this property throws an exception.
    ''' </summary>
    ''' <value></value>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.DragMode)> _
    Public Overloads Property DragMode() As VBRUN.DragModeConstants
        Get
            Return VBRUN.DragModeConstants.vbManual
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' vbManual is accepted silently because it is also the value the getter always
            ' returns; any other mode goes to VB6Errors.UnsupportedMember.
            If value <> VBRUN.DragModeConstants.vbManual Then
                VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Not supported. Invkoing this method throws an exception.
    ''' </summary>
    ''' <param name="action"></param>
    ''' <remarks></remarks>
    <Obsolete("The Drag method isn't supported. Invoking this method throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.Drag)> _
    Public Overloads Sub Drag(Optional ByVal action As System.Object = Nothing)
        ' Every call goes to VB6Errors.UnsupportedMember, whatever action is passed.
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    ''' <summary>
    ''' Shadows the base DragDrop with the VB6 handler type; this class never raises it.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.DragDrop), _
     Obsolete("DragDrop event isn't supported."), Browsable(False)> _
    Public Shadows Event DragDrop As VB6DragDropEventHandler

    ''' <summary>
    ''' Shadows the base DragOver with the VB6 handler type; this class never raises it either.
    ''' </summary>
    <Obsolete("DragOver event isn't supported."), _
          VB6Annotation(WarningID:=VB6WarningID.DragOver), _
          Browsable(False)> _
    Public Shadows Event DragOver As VB6DragOverEventHandler

#End Region

#Region "VB6 focus support"

    ''' <summary>
    ''' Shadows Control.GotFocus with a VB6-style handler type, raised by name from OnGotFocus.
    ''' </summary>
    Public Shadows Event GotFocus As VB6EventHandler

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        ' Raised after the base call, so handlers attached through the base class run first.
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    ''' <summary>
    ''' Shadows Control.LostFocus in the same way GotFocus is shadowed above.
    ''' </summary>
    Public Shadows Event LostFocus As VB6EventHandler

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        ' Raised after the base call, matching the order used in OnGotFocus.
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

#End Region

End Class
