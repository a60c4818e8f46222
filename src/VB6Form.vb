' A Windows Forms form that reproduces the Visual Basic 6 form object model: twip-based geometry,
' user scale modes, immediate-mode drawing (Line, Circle, PSet, Print) with an optional AutoRedraw
' back buffer, and the VB6 sequence of Load, Activate, Deactivate, QueryUnload and Unload events.
' Each drawing method gets a surface from AllocateGraphics, converts scale coordinates to pixels
' through RatioX/RatioY, the scale origin and the menu height, draws, hands the surface to
' ReleaseGraphics and moves CurrentX/CurrentY. With AutoRedraw the surface is a persistent buffer
' that OnPaint copies to the window; otherwise OnPaint raises the VB6 Paint event. WndProc and the
' activation overrides share the static DeactivatedFormPending so that a form's Deactivate is
' raised only when another form's activation arrives. Close, OnFormClosing, OnFormClosed and Show
' track closing state so that a closed form can be shown again after its controls are rebuilt.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports DorteTia.VB6Library.Events

<VB6Object("VB.Form", InheritedMembers:="ControlBox|Controls|Enabled|Font|Hide|Icon|KeyPreview|Name|ShowInTaskbar|Tag|Visible|Refresh",
           DefaultMember:="Controls", IgnoreMembers:="LinkTopic|NegotiateMenus|LockControls", TranslateProperties:="Controls=Controls6")>
<DefaultEvent("Load")>
Public Partial Class VB6Form
    Inherits Form
    Implements IVB6ControlContainer, IVB6ComponentContainer

    '*** static fields
    Private Shared DeactivatedFormPending As VB6Form

    '*** instance fields
    Protected HasBeenLoaded As Boolean
    ''' <summary>
    ''' Set by OnFormClosed and cleared by Show, which on seeing it clears Controls and calls
    ''' InitializeComponents before showing the form again.
    ''' </summary>
    Protected HasBeenClosed As Boolean
    ''' <summary>
    ''' Records who started a close: WndProc marks ClosingByUI on message 16 and Close marks
    ''' ClosingByCode; OnFormClosing reads it to choose the QueryUnload mode and then sets it back
    ''' to NonClosing.
    ''' </summary>
    Friend FormCloseStatus As FormClosingStatus
    ''' <summary>
    ''' True while the constructor runs InitializeComponent; setters such as BackColor and
    ''' WindowState, SetUserScaleMode and OnActivated read it through ObjectIsInitializing to defer
    ''' or skip side effects during that phase.
    ''' </summary>
    Private m_ObjectIsInitializing As Boolean
    ''' <summary>
    ''' Nonzero while WndProc is swallowing messages; it holds the message number that ends the run,
    ''' and that message is swallowed as well.
    ''' </summary>
    Private IgnoreUntilThisMsg As Integer
    ''' <summary>
    ''' Makes the Alt interception in WndProc happen once; only ResetVariables clears it again.
    ''' </summary>
    Private AltHasBeenProcessed As Boolean
    ''' <summary>
    ''' Backing list for Components6; ResetVariables empties it.
    ''' </summary>
    Private m_Components6 As New List(Of Component)
    Private m_InitializeOnReload As Boolean = True
    ''' <summary>
    ''' Cache passed to VB6Utils.GetTransparentControls; ControlAdded_Handler sets it to Nothing
    ''' whenever a VB6Image or VB6Label joins or leaves the form, so the list is not reused after
    ''' such a change.
    ''' </summary>
    Private m_TransparentControls As List(Of Control)
    ''' <summary>
    ''' Built lazily by the LightweightControls getter and kept until its setter or ResetVariables
    ''' sets it back to Nothing.
    ''' </summary>
    Private m_LightweightControls As List(Of VB6LightweightControl)
    ''' <summary>
    ''' The requested ControlBox value, kept apart from the base property because UpdateFormBorder
    ''' copies it to the base form only when the resulting border is not None.
    ''' </summary>
    Private m_ControlBox As Boolean
    Private m_BorderStyle As VBRUN.FormBorderStyleConstants = VBRUN.FormBorderStyleConstants.vbSizable
    ''' <summary>
    ''' Read only at design time; at run time MdiChild reports the base IsMdiChild instead.
    ''' </summary>
    Private m_MdiChild As Boolean
    Private m_Moveable As Boolean
    Private m_StartUpPosition As VBRUN.StartUpPositionConstants = VBRUN.StartUpPositionConstants.vbStartUpWindowsDefault
    ''' <summary>
    ''' Last requested VB6 window state; Show and OnVisibleChanged re-apply it from here when a
    ''' maximize was deferred.
    ''' </summary>
    Private m_WindowState As VBRUN.FormWindowStateConstants = VBRUN.FormWindowStateConstants.vbNormal
    ''' <summary>
    ''' True when an MDI child asked to be maximized during initialization; cleared by whichever of
    ''' Show or OnVisibleChanged applies the state first.
    ''' </summary>
    Private isWindowStatePending As Boolean = False
    ' ratios between the current scale units and pixels
    Private RatioX As Single = Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX()
    ''' <summary>
    ''' RatioX and RatioY are scale units per pixel: ScaleWidth is the client width in pixels times
    ''' RatioX, and ToPixelsX divides by it. They start at twips per pixel because the initial
    ''' ScaleMode is twips, and in user mode only the ScaleWidth/ScaleHeight setters change them.
    ''' </summary>
    Private RatioY As Single = Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelY()
    Private m_ScaleMode As VBRUN.ScaleModeConstants = VBRUN.ScaleModeConstants.vbTwips
    ''' <summary>
    ''' Scale coordinates of the client area's top-left corner; ToPixelsX/ToPixelsY subtract them
    ''' and FromPixelsX/FromPixelsY add them back.
    ''' </summary>
    Private m_ScaleLeft As Single = 0
    Private m_ScaleTop As Single = 0
    Private m_AutoRedraw As Boolean
    ' these variable are protected because are accessed by VB6MdiContainer class
    ' NOTE: they CAN'T be protected readonly variables, as VB won't allow inheritance
    Protected AutoRedrawContext As BufferedGraphicsContext
    ''' <summary>
    ''' Created by AllocateGraphics on first use while AutoRedraw is True, using AutoRedrawContext
    ''' and AutoRedrawRect; once it exists OnPaint copies it to the window on each repaint.
    ''' </summary>
    Protected AutoRedrawGraphics As BufferedGraphics
    Protected AutoRedrawRect As Rectangle
    ''' <summary>
    ''' True only while ClearGraphics runs.
    ''' </summary>
    Friend ChildrenMustIgnoreEraseBackground As Boolean
    ''' <summary>
    ''' Pen position in scale units; each graphic method leaves it at the last point it drew, and
    ''' Cls moves it back to the scale origin.
    ''' </summary>
    Private m_CurrentX As Single
    Private m_CurrentY As Single
    Private m_DrawStyle As VBRUN.DrawStyleConstants = VBRUN.DrawStyleConstants.vbSolid
    ''' <summary>
    ''' Pen width in pixels: PSet converts it with FromPixelsX to get a length in scale units.
    ''' </summary>
    Private m_DrawWidth As Short = 1
    Private m_FillColor As Color = Color.Black
    ''' <summary>
    ''' With the transparent default, Circle draws only the outline and skips its fill brush.
    ''' </summary>
    Private m_FillStyle As VBRUN.FillStyleConstants = VBRUN.FillStyleConstants.vbFSTransparent
    ''' <summary>
    ''' Returned by the ForeColor override and used for Print text and as the default colour of Line
    ''' and Circle; the base ForeColor is not written by that override.
    ''' </summary>
    Private m_ForeColor As Color = MyBase.ForeColor
    Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault
    Private m_MouseIcon As Bitmap
    ''' <summary>
    ''' Used by PrintString to test whether the next token is a line break.
    ''' </summary>
    Private Shared crlfArr() As Char = {ControlChars.Cr, ControlChars.Lf}
    ''' <summary>
    ''' One-shot flag set by RenderPicture and consumed by the next OnPaint, which then neither
    ''' re-renders the buffer nor raises Paint.
    ''' </summary>
    Private IgnorePaintEvent As Boolean
    ''' <summary>
    ''' True while Form_Paint handlers run, so that drawing inside them does not invalidate the form
    ''' again and cause an endless chain of repaints.
    ''' </summary>
    Private IgnoreInvalidate As Boolean
    ''' <summary>
    ''' Makes the first OnPaint after construction or ResetVariables return before raising Paint.
    ''' </summary>
    Private FirstPaintEvent As Boolean
    Private IgnoreActivate As Boolean
    ''' <summary>
    ''' IgnoreActivate and IgnoreDeactivate are one-shot flags set by WndProc and cleared by the
    ''' next OnActivated or OnDeactivate they suppress.
    ''' </summary>
    Private IgnoreDeactivate As Boolean
    ''' <summary>
    ''' Re-entrancy guard: True while an Activate or Deactivate handler runs, so focus changes made
    ''' inside the handler raise no nested Activate or Deactivate on this form.
    ''' </summary>
    Private IgnoreActivateAndDeactivate As Boolean
    ''' <summary>
    ''' Guard that stops OnFormClosing from re-entering while a QueryUnload or Unload handler is
    ''' running.
    ''' </summary>
    Friend FormIsUnloading As Boolean
    ''' <summary>
    ''' Shared across all forms; True only for the duration of an OnFormClosing call whose reason is
    ''' ApplicationExitCall.
    ''' </summary>
    Friend Shared ApplicationIsExiting As Boolean
    ''' <summary>
    ''' Passed to VB6Utils.CreatePen by Line and Circle; the DrawMode property neither reads nor
    ''' writes it.
    ''' </summary>
    Private m_DrawMode As VBRUN.DrawModeConstants
    Private m_hDCGraphics As Graphics
    ''' <summary>
    ''' Nonzero while a device context obtained through hDC is checked out of m_hDCGraphics;
    ''' RenderAutoRedrawGraphics, Point and ReleaseHdc test it as a Boolean.
    ''' </summary>
    Private m_hDC As Integer
    Private m_HelpContextID As Integer
    Private m_WhatsThisHelp As Boolean
    ''' <summary>
    ''' Mirrored to AllowDrop by the OLEDropMode setter.
    ''' </summary>
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    '*** constructors
    Public Sub New()
        ' Order matters: ResetVariables sets the field defaults, the Initialize hook runs before
        ' any designer code, and ObjectIsInitializing is True only around InitializeComponent.
        MyBase.New()
        ResetVariables()
        ' The Initialize hook and the background layout change run only at run time, never inside
        ' the designer.
        If Not VB6Utils.IsDesignMode Then
            ' handles VB6 native Initialize event
            Form_Initialize_VB6()
            ' this line assures that this form won't appear flickering
            ' when repainted and its Visible set to True after a while
            BackgroundImageLayout = ImageLayout.None
        End If
        ' While this is True the BackColor setter skips Cls, SetUserScaleMode keeps the scale
        ' origin, an MDI child's maximize is deferred, OnActivated returns early and
        ' EventsAreDisabled reports True.
        m_ObjectIsInitializing = True
        InitializeComponent()
        m_ObjectIsInitializing = False
    End Sub

    '*** methods

    ' this method mimics the Form_Initialize event of VB
    Protected Overridable Sub Form_Initialize_VB6()
    End Sub

    ' this method mimics the Form_Terminate event of VB
    Protected Overridable Sub Form_Terminate_VB6()
    End Sub

    ' this method is invoked when the form is reloaded after being closed
    Protected Overridable Sub InitializeComponents()
    End Sub

    ''' <summary>
    ''' Puts the VB6 state back to its defaults; the constructor calls it before anything else. It
    ''' does not touch RatioX/RatioY, HasBeenClosed, InitializeOnReload or the shared fields.
    ''' </summary>
    Protected Sub ResetVariables()
        m_AutoRedraw = False
        m_Components6.Clear()
        m_BorderStyle = VBRUN.FormBorderStyleConstants.vbSizable
        m_ControlBox = True
        m_CurrentX = 0
        m_CurrentY = 0
        m_DrawStyle = VBRUN.DrawStyleConstants.vbSolid
        m_DrawWidth = 1
        ' Matches the DrawMode property, which always reports Blackness.
        m_DrawMode = VBRUN.DrawModeConstants.vbBlackness
        m_FillColor = Color.Black
        m_FillStyle = VBRUN.FillStyleConstants.vbFSTransparent
        ' Reset to the system text colour here, while the field initializer takes the base form's
        ' ForeColor.
        m_ForeColor = SystemColors.ControlText
        m_hDC = 0
        m_hDCGraphics = Nothing
        m_HelpContextID = 0
        m_LightweightControls = Nothing
        m_MdiChild = False
        m_MouseIcon = Nothing
        m_MousePointer = VBRUN.MousePointerConstants.vbDefault
        m_Moveable = True
        m_ObjectIsInitializing = False
        m_OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropNone
        m_ScaleMode = VBRUN.ScaleModeConstants.vbTwips
        m_ScaleLeft = 0
        m_ScaleTop = 0
        m_StartUpPosition = VBRUN.StartUpPositionConstants.vbStartUpWindowsDefault
        m_TransparentControls = Nothing
        m_WhatsThisHelp = False
        m_WindowState = VBRUN.FormWindowStateConstants.vbNormal
        FormIsUnloading = False
        IgnoreUntilThisMsg = 0
        AltHasBeenProcessed = False
        IgnoreActivate = False
        IgnoreDeactivate = False
        IgnorePaintEvent = False
        ' The first OnPaint after a reset returns before raising Paint.
        FirstPaintEvent = True
        AutoRedrawContext = Nothing
        AutoRedrawGraphics = Nothing
        AutoRedrawRect = Rectangle.Empty
        ' Cleared so that the next PerformLoad runs its full Load sequence.
        HasBeenLoaded = False
    End Sub

    ''' <summary>
    ''' The public setter lets code outside the constructor open or close the initialization phase,
    ''' with the same effects on setters and events.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ObjectIsInitializing As Boolean
        Get
            Return m_ObjectIsInitializing
        End Get
        Set(ByVal value As Boolean)
            m_ObjectIsInitializing = value
        End Set
    End Property

    ''' <summary>
    ''' Filters raw window messages at run time: an Alt mnemonic run is swallowed, activation
    ''' messages are reordered into VB6 Activate/Deactivate semantics, close messages mark a UI
    ''' close, and moving is blocked when Moveable is False. Messages that are not swallowed reach
    ''' the base WndProc at the end.
    ''' </summary>
    <DebuggerStepThrough()>
    Protected Overrides Sub WndProc(ByRef m As Message)
        If VB6Utils.IsDesignMode Then
            ' never intercept messages in design time
            Call MyBase.WndProc(m)
        Else
            ' Only the first message 296 seen while Alt is the only modifier held starts the run,
            ' because AltHasBeenProcessed stops later ones. The starting message itself is not
            ' swallowed: it continues to the Select below and to the base WndProc.
            If Not AltHasBeenProcessed And (m.Msg = 296) AndAlso ModifierKeys = Keys.Alt Then
                ' this is the case that the user has pressed the Alt key and we are going to
                ' look for mnemonic key - the next message will receive the key and finally will define
                ' if the keydown needs to be translated in a menu click
                ' we need to ignore all the messages between now and the next one (included)
                ' to avoid producing side effects
                IgnoreUntilThisMsg = 20
                ' Once set, every message except number 20 is dropped by the next branch until
                ' number 20 arrives.
                AltHasBeenProcessed = True
            ElseIf IgnoreUntilThisMsg Then
                ' we are still ignoring messages
                If m.Msg <> IgnoreUntilThisMsg Then Exit Sub
                ' The ending message resets the counter and is swallowed like those before it; any
                ' nonzero counter keeps this branch active, since VB treats a nonzero Integer as
                ' True.
                IgnoreUntilThisMsg = 0
                Exit Sub
            End If

            ' intercept Activate and Deactive events from the LParam field
            Select Case m.Msg
            ' Only activation messages with a zero LParam are reinterpreted here; all others pass
            ' straight to the base WndProc.
            Case WM_ACTIVATE
                If m.LParam = IntPtr.Zero Then
                    ' Deactivation: the Deactivate event is deferred by recording this form in the
                    ' shared DeactivatedFormPending and making OnDeactivate skip the base
                    ' notification that follows.
                    If m.WParam = IntPtr.Zero Then
                        ' a form is being deactivated
                        ' don't fire the Deactivate event now, wait until the *next* Activate event arrives
                        ' (unless a form belonging to another application gets the focus)
                        IgnoreDeactivate = True
                        DeactivatedFormPending = Me
                    ElseIf DeactivatedFormPending IsNot Nothing Then
                        ' The same form is being activated again: its deactivation was never
                        ' reported, so the matching Activate is suppressed too and the pair
                        ' cancels out.
                        If DeactivatedFormPending Is Me Then
                            IgnoreActivate = True
                        Else
                            ' Another form is being activated: the pending form now gets LostFocus
                            ' (only when it has no focusable child controls) and then Deactivate,
                            ' before this form's base WndProc raises Activate.
                            If Not VB6Utils.HasFocusableChildControls(DeactivatedFormPending) Then
                                VB6Utils.DispatchEvent(DeactivatedFormPending, "LostFocus")
                            End If
                            VB6Utils.DispatchEvent(DeactivatedFormPending, "Deactivate")
                        End If
                        ' Cleared in both branches so that a pending deactivation is reported at
                        ' most once.
                        DeactivatedFormPending = Nothing
                    End If
                End If
            ' Marks a user-initiated close unless Close already marked it as code-initiated, and
            ' suppresses the Deactivate that closing the window brings.
            Case 16
                ' user has clicked on "close" button
                If FormCloseStatus = FormClosingStatus.NonClosing Then FormCloseStatus = FormClosingStatus.ClosingByUI
                IgnoreDeactivate = True
            Case WM_SYSCOMMAND
                ' When Moveable is False, a system command whose WParam is 61456 is dropped before
                ' the base WndProc sees it.
                If Not Moveable Then
                    If m.WParam.ToInt32 = 61456 Then Exit Sub
                End If
            Case WM_NCLBUTTONDOWN
                ' When Moveable is False, a non-client left button press with WParam 2 is dropped,
                ' so the base WndProc never acts on it.
                If Not Moveable Then
                    If m.WParam.ToInt32 = 2 Then Exit Sub
                End If
            End Select

            ' All messages not swallowed above reach the base class here, including the one that
            ' started an Alt run.
            MyBase.WndProc(m)
        End If
    End Sub

    ''' <summary>
    ''' Live list, not a copy: callers add to and remove from the same list that ResetVariables
    ''' clears.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Components6 As List(Of Component) Implements IVB6ComponentContainer.Components6
        Get
            Return m_Components6
        End Get
    End Property

    ''' <summary>
    ''' Returns the designer's components container field as the .NET side of
    ''' IVB6ComponentContainer.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ComponentsNET As IContainer Implements IVB6ComponentContainer.ComponentsNET
        Get
            Return components
        End Get
    End Property

    ''' <summary>
    ''' Private, so the tooltip component is reachable only through the IVB6ComponentContainer
    ''' interface.
    ''' </summary>
    Private ReadOnly Property TooltipControl As ToolTip Implements IVB6ComponentContainer.TooltipControl
        Get
            Return ToolTip1
        End Get
    End Property

    ''' <summary>
    ''' True inside the designer and during InitializeComponent.
    ''' </summary>
    Public Function EventsAreDisabled() As Boolean
        Return VB6Utils.IsDesignMode OrElse ObjectIsInitializing
    End Function

    Public Property InitializeOnReload As Boolean
        Get
            Return m_InitializeOnReload
        End Get
        Set(ByVal value As Boolean)
            m_InitializeOnReload = value
        End Set
    End Property

    ''' <summary>
    ''' The getter passes the cached list and the Controls collection to
    ''' VB6Utils.GetTransparentControls on every read; the setter replaces the cache.
    ''' </summary>
    Protected Friend Property TransparentControls As List(Of Control) Implements IVB6ControlContainer.TransparentControls
        Get
            Return VB6Utils.GetTransparentControls(m_TransparentControls, Controls)
        End Get
        Set(ByVal value As List(Of Control))
            m_TransparentControls = value
        End Set
    End Property

    ''' <summary>
    ''' Handles both ControlAdded and ControlRemoved; only images and labels drop the cached
    ''' transparent-control list.
    ''' </summary>
    Private Sub ControlAdded_Handler(ByVal sender As Object, ByVal e As ControlEventArgs) Handles Me.ControlAdded, Me.ControlRemoved
        If TypeOf e.Control Is VB6Image OrElse TypeOf e.Control Is VB6Label Then
            m_TransparentControls = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The first read after the cache is Nothing builds the list with
    ''' VB6Utils.GetLightweightControls; later reads return the same list until it is reset.
    ''' </summary>
    Friend Property LightweightControls As List(Of VB6LightweightControl) Implements IVB6ComponentContainer.LightweightControls
        Get
            If m_LightweightControls Is Nothing Then m_LightweightControls = VB6Utils.GetLightweightControls(Me)
            Return m_LightweightControls
        End Get
        Set(ByVal value As List(Of VB6LightweightControl))
            m_LightweightControls = value
        End Set
    End Property

    ''' <summary>
    ''' A new VB6ControlCollection wrapper is built on every read, so Count and each loop in
    ''' PerformLoad build their own.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Controls6 As VB6ControlCollection
        Get
            Return New VB6ControlCollection(Me)
        End Get
    End Property

    ''' <summary>
    ''' The count of Controls6 narrowed with CType to Short.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Count As Short
        Get
            Return CType(Controls6.Count, Short)
        End Get
    End Property

    ''' <summary>
    ''' Returns the base ActiveControl typed as Object.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ActiveControl As Object
        Get
            Return MyBase.ActiveControl
        End Get
    End Property

    ''' <summary>
    ''' Overloads the base Icon only to attach the VB6 category, binary-format and default-value
    ''' attributes; reads and writes go to the base property.
    ''' </summary>
    <Category("Appearannce")>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0)>
    <DefaultValue(GetType(Icon), Nothing)>
    Public Overloads Property Icon As Icon
        Get
            Return MyBase.Icon
        End Get
        Set(ByVal value As Icon)
            MyBase.Icon = value
        End Set
    End Property

    ''' <summary>
    ''' The popup appears at the mouse position in client coordinates unless both x and y are
    ''' supplied; Single.MinValue marks an omitted coordinate, so passing just one of them is
    ''' ignored. Supplied values go through ScaleCoordsToPixels, so the scale origin and menu height
    ''' apply.
    ''' </summary>
    Public Overloads Sub PopupMenu(ByVal menu As VB6Menu, Optional ByVal flags As VBRUN.MenuControlConstants = VBRUN.MenuControlConstants.vbPopupMenuLeftAlign,
                                   Optional ByVal x As Single = Single.MinValue, Optional ByVal y As Single = Single.MinValue,
                                   Optional ByVal boldCommand As Object = Nothing)
        ' the coordinates are relative to the top left corner of the current form
        Dim pt As Point = PointToClient(MousePosition)
        ' but can be overridden by coords scaled to the current scale
        If x <> Single.MinValue AndAlso y <> Single.MinValue Then pt = ScaleCoordsToPixels(x, y)
        VB6Utils.ShowPopupMenu(Me, menu, flags, pt, boldCommand)
    End Sub

    ''' <summary>
    ''' Left, Top, Width and Height are always in twips whatever ScaleMode is: reads convert base
    ''' pixels to twips and writes convert back, rounding with CInt. At 15 twips per pixel, a base
    ''' Left of 200 reads as 3000, and writing 1510 stores CInt(100.67) = 101 pixels.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Left As Single
        Get
            Return ScaleX(MyBase.Left, VBRUN.ScaleModeConstants.vbPixels, VBRUN.ScaleModeConstants.vbTwips)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = CInt(ScaleX(value, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels))
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Top As Single
        Get
            Return ScaleY(MyBase.Top, VBRUN.ScaleModeConstants.vbPixels, VBRUN.ScaleModeConstants.vbTwips)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = CInt(ScaleY(value, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels))
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Width As Single
        Get
            Return ScaleX(MyBase.Width, VBRUN.ScaleModeConstants.vbPixels, VBRUN.ScaleModeConstants.vbTwips)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = CInt(ScaleX(value, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels))
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Height As Single
        Get
            Return ScaleY(MyBase.Height, VBRUN.ScaleModeConstants.vbPixels, VBRUN.ScaleModeConstants.vbTwips)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = CInt(ScaleY(value, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels))
        End Set
    End Property

    ''' <summary>
    ''' Only left is required; each omitted argument (Single.MinValue) keeps the current twips
    ''' value. All four are converted to pixels and applied in one SetBounds call.
    ''' </summary>
    Public Shadows Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue,
                     Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        SetBounds(CInt(ScaleX(left, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels)), CInt(ScaleY(top, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels)),
                  CInt(ScaleX(width, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels)), CInt(ScaleY(height, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels)))
    End Sub

    ''' <summary>
    ''' 0 brings the form to the front; any other value sends it to the back.
    ''' </summary>
    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        If position = 0 Then BringToFront() Else SendToBack()
    End Sub

    ''' <summary>
    ''' Re-applies the border after changing the caption, because UpdateFormBorder removes the
    ''' border when the caption is empty and ControlBox is False.
    ''' </summary>
    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
            UpdateFormBorder(BorderStyle)
        End Set
    End Property

    ''' <summary>
    ''' Stores the request and re-evaluates the border, which both decides whether a border exists
    ''' and copies the value to the base ControlBox.
    ''' </summary>
    <Category("Appearance")>
    <Browsable(True)>
    <Localizable(True)>
    <DefaultValue(True)>
    <RefreshProperties(RefreshProperties.All)>
    Public Overloads Property ControlBox As Boolean
        Get
            Return m_ControlBox
        End Get
        Set(ByVal value As Boolean)
            m_ControlBox = value
            UpdateFormBorder(BorderStyle)
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the designer so that only the VB6 BorderStyle is persisted; UpdateFormBorder
    ''' writes through this property.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FormBorderStyle As FormBorderStyle
        Get
            Return MyBase.FormBorderStyle
        End Get
        Set(ByVal value As FormBorderStyle)
            MyBase.FormBorderStyle = value
        End Set
    End Property

    ''' <summary>
    ''' The value goes through UpdateFormBorder before it is stored, so the base border reflects it
    ''' by the time the field changes.
    ''' </summary>
    <Browsable(False)>
    Public Property BorderStyle As VBRUN.FormBorderStyleConstants
        Get
            Return m_BorderStyle
        End Get
        Set(ByVal value As VBRUN.FormBorderStyleConstants)
            UpdateFormBorder(value)
            m_BorderStyle = value
        End Set
    End Property

    ''' <summary>
    ''' Maps a VB6 border constant to the Windows Forms border, taking ControlBox and the caption
    ''' into account; called by the BorderStyle, Text and ControlBox setters and by PerformLoad.
    ''' </summary>
    Private Sub UpdateFormBorder(ByVal vb6Style As VBRUN.FormBorderStyleConstants)
        If VB6Utils.IsDesignMode Then
            ' keep the requested style at design time
        ElseIf vb6Style = VBRUN.FormBorderStyleConstants.vbBSNone OrElse (Not ControlBox AndAlso Text.Length = 0) Then
            ' A form with no control box and an empty caption gets no border whatever style was
            ' asked for: ControlBox False, Text "" and vbSizable map to None.
            vb6Style = VBRUN.FormBorderStyleConstants.vbBSNone
        ElseIf vb6Style = VBRUN.FormBorderStyleConstants.vbBSNone Then
            vb6Style = VBRUN.FormBorderStyleConstants.vbFixedDouble
        End If
        ' Starts from None so that a constant not handled below still leaves a defined value after
        ' VB6Errors.InvalidPropertyValue is called.
        Dim newStyle As FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Select Case vb6Style
            Case VBRUN.FormBorderStyleConstants.vbBSNone
                newStyle = Windows.Forms.FormBorderStyle.None
            Case VBRUN.FormBorderStyleConstants.vbFixedSingle
                newStyle = Windows.Forms.FormBorderStyle.FixedSingle
            Case VBRUN.FormBorderStyleConstants.vbSizable
                newStyle = Windows.Forms.FormBorderStyle.Sizable
            Case VBRUN.FormBorderStyleConstants.vbFixedDouble
                newStyle = Windows.Forms.FormBorderStyle.FixedDialog
            Case VBRUN.FormBorderStyleConstants.vbFixedToolWindow
                newStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
            Case VBRUN.FormBorderStyleConstants.vbSizableToolWindow
                newStyle = Windows.Forms.FormBorderStyle.SizableToolWindow
            ' Any constant outside the six handled cases is passed to
            ' VB6Errors.InvalidPropertyValue.
            Case Else
                VB6Errors.InvalidPropertyValue(Nothing)
        End Select
        ' The base property is assigned only when the style actually changes.
        If FormBorderStyle <> newStyle Then
            FormBorderStyle = newStyle
        End If
        ' The base ControlBox is left alone for borderless forms.
        If newStyle <> Windows.Forms.FormBorderStyle.None Then MyBase.ControlBox = ControlBox
    End Sub

    ''' <summary>
    ''' Stored as the base BackgroundImage; each assignment calls ClearGraphics(False), which clears
    ''' the surface, re-renders the picture and redraws the lightweight controls.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0)>
    Public Property Picture As Image
        Get
            Return BackgroundImage
        End Get
        Set(ByVal value As Image)
            BackgroundImage = value
            ClearGraphics(False)
        End Set
    End Property

    ''' <summary>
    ''' Puts Picture on screen through the current drawing surface; does nothing when Picture is
    ''' Nothing.
    ''' </summary>
    Private Sub RenderPicture()
        If Picture Is Nothing Then Exit Sub
        ' Metafiles are stretched to the form; other images are drawn at their own size, so
        ' OnPaint redraws them itself.
        BackgroundImageLayout = IIf(TypeOf Picture Is Imaging.Metafile, ImageLayout.Stretch, ImageLayout.None)
        Dim borderSize As Size = VB6Utils.GetBorderSize(Me)
        Dim gr As Graphics = AllocateGraphics(Nothing)
        ' With AutoRedraw the picture is copied into the buffer, sized to the outer form size
        ' minus the border, and the lightweight controls are drawn over it; otherwise an existing
        ' buffer, if any, is rendered onto the window surface.
        If AutoRedraw Then
            ' in case both Picture and Autoredraw properties have been filled, the autoredraw has the precedence
            ' but the picture will be moved to it, so that the need to refresh the picture is preserved
            gr.DrawImage(Picture, 0, 0, MyBase.Width - borderSize.Width, MyBase.Height - borderSize.Height)
            VB6Utils.RefreshLightweightControls(Me, gr)
        Else
            RenderAutoRedrawGraphics(gr)
        End If
        ReleaseGraphics(gr)
        ' skip the Paint event that the next invalidation causes
        IgnorePaintEvent = True
        ' The invalidation still repaints, but the IgnorePaintEvent flag keeps that repaint from
        ' raising Paint or re-rendering the buffer.
        InvalidateMe()
    End Sub

    ''' <summary>
    ''' Returns False when no AutoRedraw buffer exists and True after copying it onto gr.
    ''' </summary>
    Private Function RenderAutoRedrawGraphics(ByVal gr As Graphics) As Boolean
        If AutoRedrawGraphics IsNot Nothing Then
            ' A checked-out hDC is handed back first, because a Graphics cannot be drawn on while
            ' its device context is out; a fresh handle is taken again after rendering and stored
            ' in m_hDC.
            If m_hDC Then m_hDCGraphics.ReleaseHdc()
            AutoRedrawGraphics.Render(gr)
            If m_hDC Then m_hDC = m_hDCGraphics.GetHdc().ToInt32()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Snapshot of the persistent drawing: AutoRedraw is forced True so that AllocateGraphics
    ''' returns (creating if needed) the buffer, the AutoRedrawRect region is copied into a new
    ''' bitmap, and the previous flag is restored. The caller owns the returned bitmap.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Image As Image
        Get
            Dim autoRedrawValue As Boolean = AutoRedraw
            AutoRedraw = True
            Dim gr As Graphics = AllocateGraphics(Nothing)
            Dim bmp As New Bitmap(AutoRedrawRect.Width, AutoRedrawRect.Height, gr)
            Using newgr As Graphics = Graphics.FromImage(bmp)
                APIWrappers.CopyGraphics(gr, newgr, AutoRedrawRect)
            End Using
            AutoRedraw = autoRedrawValue
            Return bmp
        End Get
    End Property

    ''' <summary>
    ''' MaxButton and MinButton pass straight through to the base MaximizeBox and MinimizeBox.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property MaxButton As Boolean
        Get
            Return MyBase.MaximizeBox
        End Get
        Set(ByVal value As Boolean)
            MyBase.MaximizeBox = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property MinButton As Boolean
        Get
            Return MyBase.MinimizeBox
        End Get
        Set(ByVal value As Boolean)
            MyBase.MinimizeBox = value
        End Set
    End Property

    ''' <summary>
    ''' At run time, setting True makes VB6MdiForm.Instance the MDI parent and False removes the
    ''' parent; the getter then reports the base IsMdiChild rather than the stored request.
    ''' </summary>
    <Category("Behavior")>
    <DefaultValue(False)>
    Public Overloads Property MdiChild As Boolean
        Get
            If VB6Utils.IsDesignMode Then
                Return m_MdiChild
            Else
                Return MyBase.IsMdiChild
            End If
        End Get
        Set(ByVal value As Boolean)
            m_MdiChild = value
            If VB6Utils.IsDesignMode Then Exit Property
            If value Then
                ' ensure that IsMdiChild returns true so that inheritors know that MdiForm is required
                MyBase.MdiParent = VB6MdiForm.Instance
            Else
                MyBase.MdiParent = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read by WndProc, which drops the move command and caption drag messages while it is False.
    ''' </summary>
    <Category("Behavior")>
    <DefaultValue(True)>
    Public Property Moveable As Boolean
        Get
            Return m_Moveable
        End Get
        Set(ByVal value As Boolean)
            m_Moveable = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the VB6 constant to a FormStartPosition; CenterScreen and CenterParent are recomputed
    ''' by PerformLoad itself. An unknown value goes to VB6Errors.InvalidPropertyValue, after which
    ''' the field and StartPosition are still assigned, with Manual as the position.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property StartUpPosition As VBRUN.StartUpPositionConstants
        Get
            Return m_StartUpPosition
        End Get
        Set(ByVal value As VBRUN.StartUpPositionConstants)
            Dim newstartupPosition As FormStartPosition = FormStartPosition.Manual
            Select Case value
                Case VBRUN.StartUpPositionConstants.vbStartUpManual
                    newstartupPosition = FormStartPosition.Manual
                Case VBRUN.StartUpPositionConstants.vbStartUpOwner
                    newstartupPosition = FormStartPosition.CenterParent
                Case VBRUN.StartUpPositionConstants.vbStartUpScreen
                    newstartupPosition = FormStartPosition.CenterScreen
                Case VBRUN.StartUpPositionConstants.vbStartUpWindowsDefault
                    newstartupPosition = FormStartPosition.WindowsDefaultLocation
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
            m_StartUpPosition = value
            StartPosition = newstartupPosition
        End Set
    End Property

    ''' <summary>
    ''' At run time the getter reads the live base state, so a user maximize or minimize is reported
    ''' even though m_WindowState was not written.
    ''' </summary>
    <Browsable(False)>
    <DefaultValue(GetType(VBRUN.FormWindowStateConstants), "0")>
    Public Overloads Property WindowState() As VBRUN.FormWindowStateConstants
        Get
            If VB6Utils.IsDesignMode Then
                Return m_WindowState
            Else
                Select Case MyBase.WindowState
                    Case FormWindowState.Minimized
                        Return VBRUN.FormWindowStateConstants.vbMinimized
                    Case FormWindowState.Maximized
                        Return VBRUN.FormWindowStateConstants.vbMaximized
                    Case Else
                        Return VBRUN.FormWindowStateConstants.vbNormal
                End Select
            End If
        End Get
        Set(ByVal value As VBRUN.FormWindowStateConstants)
            m_WindowState = value
            If VB6Utils.IsDesignMode Then Exit Property

            ' we can't restore/maximize a child MDI form if MdiForm itself is invisible and form is still initializing
            If IsMdiChild AndAlso ObjectIsInitializing AndAlso value = VBRUN.FormWindowStateConstants.vbMaximized Then
                ' do what Windows Forms doesn't do: if MdiForm isn't Visible, set the pending flag
                ' (this doesn't apply to run time assignments, after child form's initialization)
                isWindowStatePending = True
            Else
                ' set the right property of the Windows Forms engine
                Select Case value
                    ' Any value other than minimized or maximized restores the window to normal.
                    Case VBRUN.FormWindowStateConstants.vbMinimized
                        MyBase.WindowState = FormWindowState.Minimized
                    Case VBRUN.FormWindowStateConstants.vbMaximized
                        MyBase.WindowState = FormWindowState.Maximized
                    Case Else
                        MyBase.WindowState = FormWindowState.Normal
                End Select
            End If
        End Set
    End Property

    '*** Scale properties and events

    <Category("Scale")>
    <DefaultValue(1)>
    Public Property ScaleMode As VBRUN.ScaleModeConstants Implements IVB6ControlContainer.ScaleMode
        Get
            Return m_ScaleMode
        End Get
        Set(ByVal value As VBRUN.ScaleModeConstants)
            ' Goes through SetUserScaleMode, which also recomputes RatioX/RatioY for every mode
            ' except user and resets the origin after initialization.
            SetUserScaleMode(value)
        End Set
    End Property

    ''' <summary>
    ''' Changing the origin switches to user mode first; SetUserScaleMode resets the origin only
    ''' when the mode actually changes, and the new value is stored afterwards so the reset cannot
    ''' wipe it.
    ''' </summary>
    <Category("Scale")>
    <DefaultValue(0.0F)>
    Public Property ScaleLeft As Single
        Get
            Return m_ScaleLeft
        End Get
        Set(ByVal value As Single)
            If value = ScaleLeft Then Exit Property
            SetUserScaleMode()
            m_ScaleLeft = value
        End Set
    End Property

    ''' <summary>
    ''' The ShouldSerialize methods follow the designer convention: the origin is persisted only in
    ''' user mode and only when nonzero, and width and height only in user mode.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeScaleLeft() As Boolean
        Return ScaleMode = VBRUN.ScaleModeConstants.vbUser AndAlso ScaleLeft <> 0
    End Function

    <Category("Scale")>
    <DefaultValue(0.0F)>
    Public Property ScaleTop As Single
        Get
            Return m_ScaleTop
        End Get
        Set(ByVal value As Single)
            If value = ScaleTop Then Exit Property
            SetUserScaleMode()
            m_ScaleTop = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeScaleTop() As Boolean
        Return ScaleMode = VBRUN.ScaleModeConstants.vbUser AndAlso ScaleTop <> 0
    End Function

    ''' <summary>
    ''' RatioX stays fixed while the form resizes, so ScaleWidth follows the client width: with
    ''' RatioX 0.5, a 400-pixel client reads 200 and a 600-pixel client reads 300. Setting 100 on a
    ''' 400-pixel client gives RatioX 0.25, and a negative value gives a negative ratio and a
    ''' mirrored x axis.
    ''' </summary>
    <Category("Scale")>
    Public Property ScaleWidth As Single
        Get
            Return ClientRectangle.Width * RatioX
        End Get
        Set(ByVal value As Single)
            If value = ScaleWidth Then Exit Property
            SetUserScaleMode()
            RatioX = value / ClientRectangle.Width
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeScaleWidth() As Boolean
        Return ScaleMode = VBRUN.ScaleModeConstants.vbUser
    End Function

    <Category("Scale")>
    Public Property ScaleHeight As Single
        Get
            Return ClientRectangle.Height * RatioY
        End Get
        Set(ByVal value As Single)
            If value = ScaleHeight Then Exit Property
            SetUserScaleMode()
            RatioY = value / ClientRectangle.Height
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeScaleHeight() As Boolean
        Return ScaleMode = VBRUN.ScaleModeConstants.vbUser
    End Function

    ''' <summary>
    ''' Stores the new mode and, at run time and only when it differs from the old one, resets the
    ''' origin (unless initializing) and recomputes the ratios. Switching to user mode keeps the
    ''' current ratios, so the scale stays as it was until ScaleWidth or ScaleHeight is set.
    ''' </summary>
    Private Sub SetUserScaleMode(Optional ByVal newScaleMode As VBRUN.ScaleModeConstants = VBRUN.ScaleModeConstants.vbUser)
        Dim oldScaleMode As Integer = ScaleMode
        m_ScaleMode = newScaleMode
        If VB6Utils.IsDesignMode Then Return
        ' don't continue if the new scale mode didn't change
        If oldScaleMode = CInt(newScaleMode) Then Return

        If Not ObjectIsInitializing Then
            m_ScaleLeft = 0
            m_ScaleTop = 0
        End If

        ' set the ratios, except in user mode (for which the RatioX and RatioY
        ' values must not be computed but set by the end user)
        If newScaleMode <> VBRUN.ScaleModeConstants.vbUser Then
            ' UnitToPixelRatio returns units per pixel for the chosen mode, matching the meaning
            ' of RatioX and RatioY.
            RatioX = VB6Utils.UnitToPixelRatio(newScaleMode, True)
            RatioY = VB6Utils.UnitToPixelRatio(newScaleMode, False)
        End If
    End Sub

    ''' <summary>
    ''' Implements the container's Invalidate through InvalidateMe, so the IgnoreInvalidate rule
    ''' applies.
    ''' </summary>
    Private Sub InvalidateUnrelated() Implements IVB6ControlContainer.Invalidate
        InvalidateMe()
    End Sub

    ''' <summary>
    ''' With no arguments the scale returns to twips. With four, (x1, y1) becomes the top-left
    ''' corner and (x2, y2) the bottom-right: on a 400x200-pixel client, Scale 0, 0, 200, 100 gives
    ''' RatioX 0.5 and RatioY 0.5. Any other count throws ArgumentException.
    ''' </summary>
    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Scale(ByVal ParamArray args() As Single)
        If args.Length = 0 Then
            ' reset to the default VB6 twip scale
            SetUserScaleMode(VBRUN.ScaleModeConstants.vbTwips)
        ElseIf args.Length = 4 Then
            ' Whichever setter first changes a value switches to user mode, and the later setters
            ' find the mode already set, so the origin assigned here is not reset by them.
            ScaleLeft = args(0)
            ScaleTop = args(1)
            ScaleWidth = args(2) - args(0)
            ScaleHeight = args(3) - args(1)
        Else
            Throw New ArgumentException("Invalid number of arguments")
        End If
    End Sub

    ''' <summary>
    ''' ScaleX and ScaleY convert a length between two scale modes; with both modes omitted they
    ''' convert from mode 8 to the current ScaleMode.
    ''' </summary>
    Public Function ScaleX(ByVal width As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleX
        Return ScaleXY(width, fromScale, toScale, True)
    End Function

    Public Function ScaleY(ByVal height As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleY
        Return ScaleXY(height, fromScale, toScale, False)
    End Function

    ''' <summary>
    ''' Returns the value unchanged inside the designer. A value in fromScale divided by that mode's
    ''' units per pixel gives pixels, and times toScale's units per pixel gives the result: at 15
    ''' twips per pixel, 1500 twips become 100 pixels. A mode of 0 on either side raises error 5.
    ''' </summary>
    Private Function ScaleXY(ByVal value As Single, ByVal fromScale As Integer, ByVal toScale As Integer, ByVal xAxis As Boolean) As Single
        If Me.DesignMode Then Return value
        If fromScale < 0 AndAlso toScale < 0 Then
            fromScale = 8
            toScale = ScaleMode
        ElseIf fromScale < 0 OrElse toScale < 0 Then
            ' Supplying only one of the two modes raises error 448.
            Err.Raise(448)
        ElseIf fromScale < 0 Then
            fromScale = ScaleMode
        ElseIf toScale < 0 Then
            toScale = ScaleMode
        End If
        If fromScale = 0 OrElse toScale = 0 Then Err.Raise(5)
        ScaleXY = value / VB6Utils.UnitToPixelRatio(fromScale, xAxis) * VB6Utils.UnitToPixelRatio(toScale, xAxis)
    End Function

    ''' <summary>
    ''' Turns a scale x into a pixel column, or a scale width into pixels when isSize is True (the
    ''' origin is not subtracted). With ScaleLeft 100 and RatioX 0.5, x 150 maps to CInt(50 / 0.5) =
    ''' 100 pixels.
    ''' </summary>
    Friend Function ToPixelsX(ByVal x As Single, Optional ByVal isSize As Boolean = False) As Integer
        If Not isSize Then x -= ScaleLeft
        Return CInt(x / RatioX)
    End Function

    Private Function ToPixelsX1(ByVal x As Single, Optional ByVal isSize As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsX
        Return Me.ToPixelsX(x, isSize)
    End Function

    ''' <summary>
    ''' Positions also get the main menu height added, because the client area here includes the
    ''' menu; sizes and ignoreMenu callers skip it.
    ''' </summary>
    Friend Function ToPixelsY(ByVal y As Single, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Integer
        If Not isSize Then y -= ScaleTop
        Dim pY As Integer = CInt(y / RatioY)
        If Not isSize AndAlso Not ignoreMenu Then
            pY += VB6Utils.GetMainMenuHeight(Me)
        End If
        Return pY
    End Function

    Private Function ToPixelsY1(ByVal y As Single, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsY
        Return Me.ToPixelsY(y, isSize, ignoreMenu)
    End Function

    ''' <summary>
    ''' Inverse of ToPixelsX: pixels times RatioX, plus ScaleLeft for positions; 100 pixels with
    ''' RatioX 0.5 and ScaleLeft 100 give 150.
    ''' </summary>
    Friend Function FromPixelsX(ByVal x As Integer, Optional ByVal isSize As Boolean = False) As Single
        FromPixelsX = x * RatioX
        If Not isSize Then FromPixelsX += ScaleLeft
    End Function

    Private Function FromPixelsX1(ByVal x As Integer, Optional ByVal isSize As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsX
        Return Me.FromPixelsX(x, isSize)
    End Function

    ''' <summary>
    ''' Inverse of ToPixelsY: the menu height is removed before the pixel value is scaled, so a
    ''' point just below the menu maps back to ScaleTop.
    ''' </summary>
    Friend Function FromPixelsY(ByVal y As Integer, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Single
        If Not isSize AndAlso Not ignoreMenu Then
            y -= VB6Utils.GetMainMenuHeight(Me)
        End If
        FromPixelsY = y * RatioY
        If Not isSize Then FromPixelsY += ScaleTop
    End Function

    Private Function FromPixelsY1(ByVal y As Integer, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsY
        Return Me.FromPixelsY(y, isSize, ignoreMenu)
    End Function

    ''' <summary>
    ''' Converts a scale-coordinate point to a pixel Point by calling ToPixelsX and ToPixelsY with
    ''' the same flags.
    ''' </summary>
    Friend Function ScaleCoordsToPixels(ByVal x As Single, ByVal y As Single, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Point
        Dim pX As Integer = ToPixelsX(x, isSize)
        Dim pY As Integer = ToPixelsY(y, isSize, ignoreMenu)
        Dim pt As New Point(pX, pY)
        Return pt
    End Function

    ''' <summary>
    ''' Converts a pixel point back to scale coordinates through FromPixelsX and FromPixelsY.
    ''' </summary>
    Friend Function PixelsToScaleCoords(ByVal x As Integer, ByVal y As Integer, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As PointF
        Dim sX As Single = FromPixelsX(x, isSize)
        Dim sY As Single = FromPixelsY(y, isSize, ignoreMenu)
        Dim sPtF As New PointF(sX, sY)
        Return sPtF
    End Function

    '*** Graphic properties and methods

    <DefaultValue(False)>
    <Category("Behavior")>
    Public Property AutoRedraw As Boolean
        Get
            Return m_AutoRedraw
        End Get
        Set(ByVal value As Boolean)
            ' Only the flag changes: an existing buffer is neither created nor released here and
            ' OnPaint keeps copying it, but AllocateGraphics returns window surfaces while the
            ' flag is False.
            m_AutoRedraw = value
        End Set
    End Property

    ''' <summary>
    ''' Repaints the form from scratch: clears the window to BackColor, then either re-renders the
    ''' saved buffer (preserveSavedGraphics) or clears the buffer and re-renders the picture, then
    ''' redraws lightweight controls, all with window redraw suspended, and finally refreshes once.
    ''' </summary>
    Private Sub ClearGraphics(ByVal preserveSavedGraphics As Boolean)
        ChildrenMustIgnoreEraseBackground = True
        ' disable redrawing because we don't care how many times the control (and its children)
        ' is repainted, only the final result 
        SetRedrawFlag(False)
        ' Drawn on a window Graphics, not AllocateGraphics, so the clear reaches the screen even
        ' when AutoRedraw is True.
        Using gr As Graphics = CreateGraphics()
            ' clear the background
            gr.Clear(BackColor)
            If AutoRedrawGraphics IsNot Nothing Then
                If preserveSavedGraphics Then
                    ' support for Class_Paint event: redraw the saved bitmap and G() variable
                    RenderAutoRedrawGraphics(gr)
                Else
                    ' for the Cls method we lose the old content
                    AutoRedrawGraphics.Graphics.Clear(BackColor)
                    RenderPicture()
                End If
            Else
                ' render the picture from scratch
                RenderPicture()
            End If
            ' redraw all the lightweight controls, copying them onto this form
            ' (they don't have a window of their own, and therefore are cleared when the container clears itself)
            VB6Utils.RefreshLightweightControls(Me, gr)
        End Using
        ' Redraw is turned back on before RefreshMe, otherwise the final refresh would draw
        ' nothing.
        SetRedrawFlag(True)
        RefreshMe()
        ChildrenMustIgnoreEraseBackground = False
    End Sub

    ''' <summary>
    ''' Sends the redraw message directly to the base WndProc, bypassing this form's filtering; it
    ''' is skipped for invisible forms.
    ''' </summary>
    Private Sub SetRedrawFlag(ByVal enabled As Boolean)
        If Not Visible Then Exit Sub
        Dim msg As Message = Message.Create(Handle, WM_SETREDRAW, IIf(enabled, New IntPtr(1), IntPtr.Zero), IntPtr.Zero)
        MyBase.WndProc(msg)
    End Sub

    ''' <summary>
    ''' The Graphics to draw on: the AutoRedraw buffer, made on first use, or a new one for the
    ''' window; ReleaseGraphics takes it back.
    ''' </summary>
    Protected Function AllocateGraphics(Optional ByVal defaultGraphics As Graphics = Nothing) As Graphics Implements IVB6ControlContainer.AllocateGraphics
        ' Without AutoRedraw every call returns a new window Graphics that ReleaseGraphics
        ' disposes; with it every call returns the same buffer Graphics, which ReleaseGraphics
        ' keeps and just invalidates. AutoRedraw must therefore have the same value at release as
        ' at allocation.
        If Not AutoRedraw Then Return CreateGraphics()
        ' The buffer is created once, using AutoRedrawContext and AutoRedrawRect, and then reused
        ' until ResetVariables clears it.
        If AutoRedrawGraphics Is Nothing Then AutoRedrawGraphics = VB6Utils.CreateAutoRedrawBuffer(Me, AutoRedrawContext, AutoRedrawRect)
        Return AutoRedrawGraphics.Graphics
    End Function

    ''' <summary>
    ''' With AutoRedraw the buffer is kept and the form is invalidated so OnPaint copies it to the
    ''' screen; otherwise the window Graphics is disposed.
    ''' </summary>
    Protected Sub ReleaseGraphics(ByVal gr As Graphics)
        If AutoRedraw Then
            InvalidateMe()
        Else
            gr.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Interface entry that forwards to ReleaseGraphics.
    ''' </summary>
    Private Sub ReleaseGraphics1(ByVal gr As Graphics) Implements IVB6ControlContainer.ReleaseGraphics
        Me.ReleaseGraphics(gr)
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property CurrentX As Single
        Get
            Return m_CurrentX
        End Get
        Set(ByVal value As Single)
            m_CurrentX = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property CurrentY As Single
        Get
            Return m_CurrentY
        End Get
        Set(ByVal value As Single)
            m_CurrentY = value
        End Set
    End Property

    <Category("Behavior")>
    <Localizable(True)>
    <DefaultValue(GetType(VBRUN.DrawStyleConstants), "0")>
    Public Property DrawStyle As VBRUN.DrawStyleConstants
        Get
            Return m_DrawStyle
        End Get
        Set(ByVal value As VBRUN.DrawStyleConstants)
            m_DrawStyle = value
        End Set
    End Property

    <Category("Behavior")>
    <Localizable(True)>
    <DefaultValue(CShort(1))>
    Public Property DrawWidth As Short
        Get
            Return m_DrawWidth
        End Get
        Set(ByVal value As Short)
            ' Values below 1 are passed to VB6Errors.InvalidPropertyValue before the assignment.
            If value < 1 Then VB6Errors.InvalidPropertyValue(Nothing)
            m_DrawWidth = value
        End Set
    End Property

    <Category("Behavior")>
    <Localizable(True)>
    Public Property FillColor As Color
        Get
            Return m_FillColor
        End Get
        Set(ByVal value As Color)
            m_FillColor = value
        End Set
    End Property

    ''' <summary>
    ''' FillColor is persisted only when it differs from the black default.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeFillColor() As Boolean
        Return Not FillColor.Equals(Color.Black)
    End Function

    <Category("Behavior")>
    <DefaultValue(GetType(VBRUN.FillStyleConstants), "1")>
    Public Property FillStyle As VBRUN.FillStyleConstants
        Get
            Return m_FillStyle
        End Get
        Set(ByVal value As VBRUN.FillStyleConstants)
            m_FillStyle = value
        End Set
    End Property

    ''' <summary>
    ''' With AutoRedraw False any saved buffer is re-rendered rather than erased; with AutoRedraw
    ''' True the buffer is cleared and the picture redrawn.
    ''' </summary>
    Public Sub Cls()
        ' The pen moves to the origin only after ClearGraphics has finished, because with
        ' AutoRedraw its redraw of the picture must not see the new position.
        ClearGraphics(AutoRedraw = False)
        ' reset the pen position
        ' (must be done *after* ClearGraphics when AutoRedraw is True)
        CurrentX = ScaleLeft
        CurrentY = ScaleTop
    End Sub

    ''' <summary>
    ''' Draws a circle, ellipse, arc or pie in scale units; a negative arc angle also draws the ray
    ''' from the centre to that end, and the pen ends at the centre. Omitted color means ForeColor
    ''' and Step makes the centre relative to CurrentX/CurrentY.
    ''' </summary>
    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Circle(ByVal options As VBRUN.GraphicsOptions, ByVal x As Single, ByVal y As Single, ByVal radius As Single,
                      Optional ByVal color As Object = Nothing, Optional ByVal arcStart As Double = 0, Optional ByVal arcEnd As Double = 2 * Math.PI,
                      Optional ByVal aspect As Single = 1.0)
        If color Is Nothing Then color = ForeColor
        ' relative coordinates
        If (options And VBRUN.GraphicsOptions.Step) <> 0 Then
            x += CurrentX
            y += CurrentY
        End If

        Dim radiusX, radiusY As Single
        Dim startX, startY As Single
        Dim endX, endY As Single
        radiusX = radius
        radiusY = radius
        ' The aspect ratio shrinks one radius, never enlarges one: radius 100 with aspect 0.5
        ' gives a 100x50 ellipse, and aspect 2 gives 50x100.
        If aspect < 1 Then
            radiusY *= aspect
        ElseIf aspect > 1 Then
            radiusX /= aspect
        End If
        startX = x - radiusX
        startY = y - radiusY
        endX = x + radiusX
        endY = y + radiusY
        ' convert to pixels
        Dim center As Point = ScaleCoordsToPixels(x, y)
        ' The bounding box corners are converted separately, so the rectangle follows the scale,
        ' including a negative one.
        Dim pStart As Point = ScaleCoordsToPixels(startX, startY)
        Dim pEnd As Point = ScaleCoordsToPixels(endX, endY)
        ' Min and Abs keep width and height positive when a negative ScaleWidth or ScaleHeight
        ' puts the converted corners in reverse order.
        Dim rect As New Rectangle(Math.Min(pStart.X, pEnd.X), Math.Min(pStart.Y, pEnd.Y),
                                  Math.Abs(pEnd.X - pStart.X), Math.Abs(pEnd.Y - pStart.Y))
        ' in VB6 a perfect circle may have an ugly ellipse edge
        ' one of neighbouring pixel is cut off to hide the ellipsis style
        If aspect = 1 AndAlso rect.Width <> rect.Height Then
            ' A circle whose box comes out one or two pixels taller than wide is squared on its
            ' width and recentred vertically: width 20 with height 22 becomes a 20x20 box moved
            ' down by one pixel.
            rect = New Rectangle(rect.X, rect.Y + (rect.Height - rect.Width) \ 2, rect.Width, rect.Width)
        End If
        Dim gr As Graphics = AllocateGraphics(Nothing)

        ' A full turn (0 to 2 pi) takes the fast path without rays; a fill is drawn before the
        ' outline only when FillStyle is not transparent.
        If arcStart = 0 AndAlso arcEnd = 2 * Math.PI Then
            ' optimized version for drawing complete ellipses
            If FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent Then
                Using br As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
                    gr.FillEllipse(br, rect)
                End Using
            End If
            Using pn As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, m_DrawMode, FillColor, FillStyle, LineCap.Flat)
                gr.DrawEllipse(pn, rect)
            End Using
        Else
            ' The sign only selects whether to draw a ray; the magnitude is the angle.
            Dim drawStartRay As Boolean = (arcStart < 0)
            Dim drawEndRay As Boolean = (arcEnd < 0)
            ' convert the angles from VB style to .NET style
            arcStart = (2 * Math.PI) - Math.Abs(arcStart)
            arcEnd = (2 * Math.PI) - Math.Abs(arcEnd)
            ' VB6 angles run counterclockwise while GDI+ runs clockwise, hence 2 pi minus each
            ' angle: arcStart 0 and arcEnd pi/2 become 2 pi and 3 pi/2, so the arc starts at 270
            ' degrees and sweeps 90 degrees over the upper-right quarter.
            Dim sweepAngle As Double = arcStart - arcEnd
            If sweepAngle < 0 Then sweepAngle += (2 * Math.PI)

            ' fill the pie only if both rays are drawn
            If drawStartRay AndAlso drawEndRay AndAlso FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent Then
                ' The pie is filled only when both rays are drawn, so an open arc never gets a
                ' fill.
                Using br As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
                    gr.FillPie(br, rect, ToDegrees(arcEnd), ToDegrees(sweepAngle))
                End Using
            End If
            Using pn As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, m_DrawMode, FillColor, FillStyle, LineCap.Flat)
                gr.DrawArc(pn, rect, ToDegrees(arcEnd), ToDegrees(sweepAngle))
                ' Ray ends come from EvalLineEndPoint with the converted angles and the same
                ' aspect, so they meet the arc.
                If drawStartRay Then gr.DrawLine(pn, center, EvalLineEndPoint(x, y, radius, aspect, arcStart))
                If drawEndRay Then gr.DrawLine(pn, center, EvalLineEndPoint(x, y, radius, aspect, arcEnd))
            End Using
        End If

        ' Returns the surface before moving the pen, following the AllocateGraphics pairing.
        ReleaseGraphics(gr)
        ' update the control *pen* position
        CurrentX = x
        CurrentY = y
    End Sub

    ''' <summary>
    ''' Converts a polar offset from (x, y) into a pixel point, using the same aspect shrinking as
    ''' Circle and flipping an axis whose scale is negative, since the angle is in screen terms.
    ''' </summary>
    Private Function EvalLineEndPoint(ByVal x As Single, ByVal y As Single, ByVal length As Single, ByVal aspect As Single, ByVal radians As Double) As Point
        Dim radiusX As Single = CSng(length * Math.Cos(radians))
        Dim radiusY As Single = CSng(length * Math.Sin(radians))
        If ScaleWidth < 0 Then radiusX = -radiusX
        If ScaleHeight < 0 Then radiusY = -radiusY
        If aspect < 1 Then
            radiusY *= aspect
        ElseIf aspect > 1 Then
            radiusX /= aspect
        End If
        Return ScaleCoordsToPixels(x + radiusX, y + radiusY)
    End Function

    ''' <summary>
    ''' One-point form: the line starts at CurrentX/CurrentY. A Step flag here is meant for the end
    ''' point, so it is rewritten as Step2 before delegating; with CurrentX 10, Line Step to (5, 5)
    ''' ends at (15, 15).
    ''' </summary>
    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Line(ByVal options As VBRUN.GraphicsOptions, ByVal x2 As Single, ByVal y2 As Single, Optional ByVal color As Integer = Integer.MinValue)
        ' normalize the options value
        If (options And VBRUN.GraphicsOptions.Step) <> 0 Then
            ' Step is removed so that the start, already taken from CurrentX/CurrentY, is not
            ' offset a second time.
            options = (options And Not VBRUN.GraphicsOptions.Step) Or VBRUN.GraphicsOptions.Step2
        End If
        ' delegate to the 5-arguments overload
        Call Line(options, CurrentX, CurrentY, x2, y2, If(color = Integer.MinValue, Nothing, CObj(color)))
    End Sub

    ''' <summary>
    ''' Step makes the start relative to CurrentX/CurrentY and Step2 makes the end relative to the
    ''' start; Box draws an outline and BoxFilled a solid rectangle in the line colour. The pen
    ''' always ends at the final end point.
    ''' </summary>
    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Line(ByVal options As VBRUN.GraphicsOptions, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, Optional ByVal color As Object = Nothing)
        If color Is Nothing Then color = ForeColor

        If (options And VBRUN.GraphicsOptions.Step) <> 0 Then
            x1 += CurrentX
            y1 += CurrentY
        End If
        If (options And VBRUN.GraphicsOptions.Step2) <> 0 Then
            x2 += x1
            y2 += y1
        End If
        ' convert from current scale
        Dim p1 As Point = ScaleCoordsToPixels(x1, y1)
        Dim p2 As Point = ScaleCoordsToPixels(x2, y2)
        ' The box rectangle is normalized from the two pixel points, so the corners may be given
        ' in any order.
        Dim rect As New Rectangle(Math.Min(p1.X, p2.X), Math.Min(p1.Y, p2.Y),
                                  Math.Abs(p2.X - p1.X), Math.Abs(p2.Y - p1.Y))
        Dim gr As Graphics = AllocateGraphics(Nothing)
        ' Box is tested first, so when both flags are present only the outline is drawn.
        If (options And VBRUN.GraphicsOptions.Box) <> 0 Then
            ' draw a rectangle
            Using pn As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, m_DrawMode, FillColor, FillStyle, LineCap.Flat)
                gr.DrawRectangle(pn, rect)
            End Using
        ElseIf (options And VBRUN.GraphicsOptions.BoxFilled) <> 0 Then
            ' draw a filled rectangle, using the pen's color and the vbFSSolid style
            Using br As Brush = VB6Utils.CreateBrush(color, VBRUN.FillStyleConstants.vbFSSolid)
                gr.FillRectangle(br, rect)
            End Using
        Else
            ' draw a line
            Using pn As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, m_DrawMode, FillColor, FillStyle, LineCap.Round)
                ' Plain lines use round caps while boxes and circles use flat ones.
                gr.DrawLine(pn, p1, p2)
            End Using
        End If
        ReleaseGraphics(gr)
        ' update the control *pen* position
        CurrentX = x2
        CurrentY = y2
    End Sub

    ''' <summary>
    ''' Draws a dot as a horizontal line DrawWidth pixels long starting at (x, y); Step2 makes the
    ''' end relative, so CurrentX ends DrawWidth pixels to the right of x and CurrentY at y.
    ''' </summary>
    <VB6Annotation(GraphicMethod:=True)>
    Public Sub PSet(ByVal options As VBRUN.GraphicsOptions, ByVal x As Single, ByVal y As Single, Optional ByVal color As Integer = Integer.MinValue)
        ' DrawWidth is in pixels, so it is converted to a scale-unit length with isSize True,
        ' leaving out the origin.
        Dim x2 As Single = FromPixelsX(DrawWidth, True)
        Line(options Or VBRUN.GraphicsOptions.Step2, x, y, x2, 0, color)
    End Sub

    ''' <summary>
    ''' Reads the colour of the pixel at a scale point from the current surface: the buffer when
    ''' AutoRedraw is True, the window otherwise.
    ''' </summary>
    Public Function Point(ByVal x As Single, ByVal y As Single) As Integer
        Dim p As Point = ScaleCoordsToPixels(x, y)
        Dim gr As Graphics = AllocateGraphics(Nothing)
        ' An hDC held through the hDC property is handed back first so the surface's own device
        ' context can be taken, then a new one is taken for the caller afterwards.
        If m_hDC Then m_hDCGraphics.ReleaseHdc()
        Dim value As Integer = APIWrappers.GetPixelColor(gr.GetHdc(), p.X, p.Y, Me)
        gr.ReleaseHdc()
        If m_hDC Then m_hDC = m_hDCGraphics.GetHdc().ToInt32()
        ReleaseGraphics(gr)
        Return value
    End Function

    ''' <summary>
    ''' Prints the arguments and then a line break, which moves CurrentX to ScaleLeft and CurrentY
    ''' down one text line.
    ''' </summary>
    Public Sub PrintLine(ByVal ParamArray arguments() As Object)
        Print(arguments)
        Print(vbCrLf)
    End Sub

    ''' <summary>
    ''' Text is gathered into a buffer and drawn in runs by PrintString; a TabInfo argument first
    ''' flushes the buffer and then moves CurrentX. Drawing starts at CurrentX/CurrentY and leaves
    ''' them after the printed text.
    ''' </summary>
    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Print(ByVal ParamArray arguments() As Object)
        Dim gr As Graphics = AllocateGraphics(Nothing)

        ' FitBlackBox and Near alignment let glyphs reach the edges of their box and anchor the
        ' text at the pen position.
        Dim sf As New StringFormat(StringFormatFlags.FitBlackBox)
        sf.LineAlignment = StringAlignment.Near

        ' the StringFormat.GenericTypographic method doesn't take into account
        ' the space at the beginning and end of a line
        ' create the StringBuilder object that is used to output to the form
        Dim sb As New System.Text.StringBuilder

        Using textBrush As New SolidBrush(ForeColor)
            For Each value As Object In arguments
                ' The pending text must be drawn before the pen moves, or it would appear at the
                ' new tab position.
                If TypeOf value Is TabInfo Then
                    ' first print all the accumulated characters
                    PrintString(sb, gr, textBrush, sf)
                    ' then eats all the Tab info arguments
                    Dim tb As TabInfo = DirectCast(value, TabInfo)
                    ' Comma spacing: the pen moves to the next multiple of one and a half times
                    ' the width of 15 spaces, measured from 0 rather than ScaleLeft. With that
                    ' width 900 and CurrentX 1000, CurrentX becomes 1000 + 900 - 100 = 1800.
                    If tb.Column < 0 Then
                        ' spacing method: next multiple of 15 spaces
                        Dim s As String = New String(" "c, 15)
                        Dim spaceW As Single = TextWidth(s) * 1.5!
                        CurrentX += spaceW - (CurrentX Mod spaceW)
                    Else
                        ' tabulation method: next tabulation position
                        Dim s As String = New String(" "c, Math.Max(tb.Column - 1, 0))
                        ' Tab(n) puts the pen one and a half times the width of n - 1 spaces from
                        ' 0; when that is left of the pen the text moves to the next line first.
                        ' With Tab(11), ten spaces 400 wide give 600.
                        Dim x As Single = TextWidth(s) * 1.5!
                        If x < CurrentX Then
                            CurrentY += TextHeight("Gg")
                        End If
                        CurrentX = x
                    End If
                Else
                    ' Every other argument is appended as its display string; embedded line breaks
                    ' and tabs are handled by PrintString.
                    Dim txt As String = VB6Utils.GetDisplayString(value)
                    sb.Append(txt)
                End If
            Next

            ' print the remaining string (if any)
            PrintString(sb, gr, textBrush, sf)
        End Using

        ReleaseGraphics(gr)
    End Sub

    ''' <summary>
    ''' Splits the buffer into line breaks, tabs and runs of other characters and processes them in
    ''' order: breaks move the pen to ScaleLeft and one line down, tabs advance to the next stop,
    ''' and runs are drawn at the pen. The buffer is emptied, so the caller can keep appending.
    ''' </summary>
    Private Sub PrintString(ByVal sb As System.Text.StringBuilder, ByVal gr As Graphics, ByVal textBrush As Brush, ByVal strFormat As StringFormat)
        ' exit if there's nothing to print
        If sb.Length = 0 Then Exit Sub
        ' a sort of tokenizer that splits text in line breaks, tabs and runs of other characters
        Dim lines As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches(sb.ToString, "\r\n|\r|\n|\t|[^\r\n\t]+", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' the StringBuilder can be reused for the next iteration
        sb.Length = 0

        ' "ab" + Tab + "c" + CrLf gives four tokens: "ab" is drawn, the tab moves the pen, "c" is
        ' drawn, and the break starts a new line.
        For i As Integer = 0 To lines.Count - 1
            Dim nextLine As String = lines(i).Value
            Select Case nextLine
                ' have we reached the end of line?
                Case ControlChars.Cr, ControlChars.Lf, ControlChars.CrLf
                    ' A lone Cr, a lone Lf and CrLf each count as one line break.
                    CurrentX = ScaleLeft
                    CurrentY += TextHeight("Gg")
                    Continue For

                ' A tab draws nothing; it only moves the pen to the next multiple of one and a
                ' half times the width of 8 spaces.
                Case ControlChars.Tab
                    ' VB6 standard: simulate a space of 8 characters and don't print this token
                    Dim s As String = New String(" "c, 8)
                    Dim x As Single = TextWidth(s) * 1.5!
                    ' With a stop of 600 and CurrentX 700, CurrentX becomes 700 + 600 - 100 =
                    ' 1200.
                    CurrentX += x - (CurrentX Mod x)
                Case Else
                    ' convert from current scale
                    Dim pt As Point = ScaleCoordsToPixels(CurrentX, CurrentY)
                    ' print the next word or string
                    gr.DrawString(nextLine, Font, textBrush, pt.X, pt.Y, strFormat)
                    ' A run followed by a line break does not move the pen, since the break resets
                    ' CurrentX anyway; the last run of the buffer does, so later Print calls
                    ' continue on the same line.
                    If (i = lines.Count - 1) OrElse (lines(i + 1).Value.IndexOfAny(crlfArr) < 0) Then
                        ' advance the cursor if it is not followed by a line break
                        CurrentX += TextWidth(nextLine)
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Copies an image region onto the form. The destination starts at (x1, y1) in scale
    ''' coordinates; the source offset and size are scale lengths converted without origin or menu.
    ''' A negative width2 or height2 means up to the image's right or bottom edge, and an omitted
    ''' Width1 or height1 means the same size as the source, so no stretching.
    ''' </summary>
    Public Sub PaintPicture(ByVal picture As Image, ByVal x1 As Single, ByVal y1 As Single, Optional ByVal Width1 As Single = Single.MinValue, Optional ByVal height1 As Single = Single.MinValue, Optional ByVal x2 As Single = 0, Optional ByVal y2 As Single = 0, Optional ByVal width2 As Single = -1, Optional ByVal height2 As Single = -1, Optional ByVal opcode As VBRUN.DrawModeConstants = VBRUN.DrawModeConstants.vbNop)
        Dim gr As Graphics = AllocateGraphics(Nothing)
        Dim noIgnoreMenu As Boolean = Not TypeOf Me Is VB6Form
        ' The destination is a form position, so the scale origin applies.
        Dim pStart As Point = ScaleCoordsToPixels(x1, y1, ignoreMenu:=noIgnoreMenu)
        ' The source point is a place in the picture: no scale origin and no menu bar.
        Dim pStart2 As Point = ScaleCoordsToPixels(x2, y2, isSize:=True)
        Dim pSize, pSize2 As Point
        ' With a 200-pixel-wide image and x2 converting to 50 pixels, an omitted width2 gives a
        ' 150-pixel source width.
        If width2 < 0 Then
            pSize2.X = picture.Width - pStart2.X
        Else
            pSize2.X = ToPixelsX(width2, True)
        End If
        If height2 < 0 Then
            pSize2.Y = picture.Height - pStart2.Y
        Else
            pSize2.Y = ToPixelsY(height2, True)
        End If
        ' Single.MinValue marks an omitted destination size, which then copies the source size.
        If Width1 = Single.MinValue Then pSize.X = pSize2.X Else pSize.X = ToPixelsX(Width1, True)
        If height1 = Single.MinValue Then pSize.Y = pSize2.Y Else pSize.Y = ToPixelsY(height1, True)
        gr.DrawImage(picture, New RectangleF(pStart.X, pStart.Y, pSize.X, pSize.Y),
                     New RectangleF(pStart2.X, pStart2.Y, pSize2.X, pSize2.Y), GraphicsUnit.Pixel)
        ReleaseGraphics(gr)
    End Sub

    ''' <summary>
    ''' Returns the width of the widest line in the text, measured in pixels on the current surface
    ''' and converted to a scale length. Lines are split at Cr or CrLf.
    ''' </summary>
    Public Function TextWidth(ByVal text As String) As Single
        ' compute the minimum width that can contain the (possibly multiple-line) text
        Dim maxWidth As Single = 0
        ' A bare Lf is not a split point, so it stays inside a line.
        Dim lines() As String = System.Text.RegularExpressions.Regex.Split(text, "\r\n?")
        Dim sf As StringFormat = StringFormat.GenericTypographic
        sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        Dim gr As Graphics = AllocateGraphics(Nothing)
        ' The rendering hint is changed only for measuring and put back, because with AutoRedraw
        ' gr is the persistent buffer and the hint would otherwise carry over to later drawing.
        Dim oldHint As System.Drawing.Text.TextRenderingHint = gr.TextRenderingHint
        gr.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        For Each singleLine As String In lines
            maxWidth = Math.Max(maxWidth, gr.MeasureString(singleLine, Font, 9999, sf).Width)
        Next
        gr.TextRenderingHint = oldHint
        ReleaseGraphics(gr)

        ' Abs keeps the result positive when ScaleWidth is negative.
        Return Math.Abs(FromPixelsX(CInt(maxWidth), True))
    End Function

    ''' <summary>
    ''' Returns the sum of the line heights, each rounded to whole pixels, converted to a scale
    ''' length without the menu offset; Print and PrintString use the height of "Gg" as one line.
    ''' </summary>
    Public Function TextHeight(ByVal text As String) As Single
        ' compute the minimum height that can contain the (possibly multiple-line) text
        Dim totalHeight As Single = 0
        Dim lines() As String = System.Text.RegularExpressions.Regex.Split(text, "\r\n?")
        Dim sf As StringFormat = StringFormat.GenericTypographic
        sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        Dim gr As Graphics = AllocateGraphics(Nothing)
        Dim oldHint As System.Drawing.Text.TextRenderingHint = gr.TextRenderingHint
        gr.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        For Each singleLine As String In lines
            totalHeight += CInt(gr.MeasureString(singleLine, Font, 9999, sf).Height)
        Next
        gr.TextRenderingHint = oldHint
        ReleaseGraphics(gr)

        Return Math.Abs(FromPixelsY(CInt(totalHeight), True))
    End Function

    ''' <summary>
    ''' Captures the client area as it appears on screen, including any window overlapping it, draws
    ''' the capture on Printer6 at its pixel size converted to twips, and ends the print document at
    ''' once.
    ''' </summary>
    Public Sub PrintForm()
        Using gr As Graphics = CreateGraphics()
            Dim formRect As Rectangle = ClientRectangle
            Using bmp As New Bitmap(formRect.Width, formRect.Height, gr)
            Using gr2 As Graphics = Graphics.FromImage(bmp)
                ' CopyFromScreen reads screen pixels, so the form must be visible and uncovered
                ' for a faithful copy.
                gr2.CopyFromScreen(PointToScreen(New Point(formRect.Left, formRect.Top)), New Point(0, 0), New Size(formRect.Width, formRect.Height))
            End Using
            Printer6.PaintPicture(bmp, 0, 0, bmp.Width * Screen6.TwipsPerPixelX, bmp.Height * Screen6.TwipsPerPixelY, -32768, -32768, -32768, -32768, 0)
            Printer6.EndDoc()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' At run time, after initialization, changing the colour runs Cls, which repaints the surface
    ''' in the new colour and moves the pen back to the origin.
    ''' </summary>
    Public Overrides Property BackColor As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            MyBase.BackColor = value
            If VB6Utils.IsDesignMode Then Exit Property
            If Not ObjectIsInitializing Then Cls()
        End Set
    End Property

    ''' <summary>
    ''' Kept in its own field instead of the base property; Print and the graphic methods read it
    ''' through this property.
    ''' </summary>
    Public Overrides Property ForeColor As Color
        Get
            Return m_ForeColor
        End Get
        Set(ByVal value As Color)
            m_ForeColor = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontName As String
        Get
            Return Font.Name
        End Get
        Set(ByVal value As String)
            ' Font objects cannot be modified, so name and size changes build a new Font that
            ' keeps the other two attributes; assigning the current value does nothing.
            If value = FontName Then Exit Property
            Font = New Font(value, Font.Size, Font.Style)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontSize As Single
        Get
            Return Font.Size
        End Get
        Set(ByVal value As Single)
            If value = FontSize Then Exit Property
            Font = New Font(Font.Name, value, Font.Style)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontBold As Boolean
        Get
            ' The four style getters read the Font of the base Form; the setters go through
            ' VB6Utils.SetVB6FontStyle.
            Return CType(Me, Form).Font.Bold
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontItalic As Boolean
        Get
            Return CType(Me, Form).Font.Italic
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontStrikethru As Boolean
        Get
            Return CType(Me, Form).Font.Strikeout
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontUnderline As Boolean
        Get
            Return CType(Me, Form).Font.Underline
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

    ''' <summary>
    ''' Reading always gives True, and only True is accepted; the property exists so code written
    ''' for VB6 still compiles.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.FontTransparent)>
    <Obsolete("FontTransparent property isn't supported. Assigning False to this property throws an exception.")>
    Public Overloads Property FontTransparent As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            If Not value Then VB6Errors.UnsupportedMember(Me, "FontTransparent property isn't supported. Assigning False to this property throws an exception.")
        End Set
    End Property

    ''' <summary>
    ''' Palette, PaletteMode, Appearance, ClipControls, DrawMode, LinkMode and LinkTopic are stubs:
    ''' each returns one fixed value and passes any other assigned value to
    ''' VB6Errors.UnsupportedMember.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.Palette)>
    <Obsolete("The Palette property isn't supported. Assigning a non-Nothing value to this property throws an exception.")>
    Public Shadows Property Palette As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The Palette property isn't supported. Assigning a non-Nothing value to this property throws an exception.")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.PaletteMode)>
    <Obsolete("The PaletteMode property isn't supported. Assigning a non-zero value to this property throws an exception.")>
    Public Overloads Property PaletteMode As VBRUN.PaletteModeConstants
        Get
            Return VBRUN.PaletteModeConstants.vbPaletteModeHalftone
        End Get
        Set(ByVal value As VBRUN.PaletteModeConstants)
            If value <> VBRUN.PaletteModeConstants.vbPaletteModeHalftone Then VB6Errors.UnsupportedMember(Me, "The PaletteMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
        End Set
    End Property

    ''' <summary>
    ''' The cursor is updated from the new pointer and the current MouseIcon before the field
    ''' changes; the MouseIcon setter does the same with the current pointer.
    ''' </summary>
    <Browsable(False)>
    <DefaultValue(GetType(VBRUN.MousePointerConstants), "0")>
    Public Property MousePointer As VBRUN.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As VBRUN.MousePointerConstants)
            VB6Utils.SetMouseCursor(value, m_MouseIcon, Me.Cursor)
            m_MousePointer = value
        End Set
    End Property

    <Browsable(False)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0)>
    <DefaultValue(GetType(Bitmap), Nothing)>
    Public Property MouseIcon As Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As Bitmap)
            VB6Utils.SetMouseCursor(m_MousePointer, value, Me.Cursor)
            m_MouseIcon = value
        End Set
    End Property

    ''' <summary>
    ''' Each input override runs the base handler first, so .NET handlers see the event before the
    ''' VB6 one is dispatched by name.
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler
    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        VB6Utils.DispatchEvent(Me, "Click")
    End Sub

    Public Shadows Event DblClick As VB6EventHandler
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6Utils.DispatchEvent(Me, "DblClick")
    End Sub

    ''' <summary>
    ''' The mouse overrides pass the original MouseEventArgs to VB6Utils.DispatchMouseEvent along
    ''' with the event name.
    ''' </summary>
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Shadows Event MouseUp As VB6MouseEventHandler
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Shadows Event MouseMove As VB6MouseEventHandler
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.Appearance)>
    <Obsolete("The Appearance property isn't supported. Assignigning a zero value throws an exception.")>
    Public Overloads Property Appearance As VB6AppearanceConstants
        Get
            Return VB6AppearanceConstants.ThreeD
        End Get
        Set(ByVal value As VB6AppearanceConstants)
            If value <> VB6AppearanceConstants.ThreeD Then VB6Errors.UnsupportedMember(Me, "The Appearance property isn't supported. Assignigning a zero value throws an exception.")
        End Set
    End Property

    ''' <summary>
    ''' The key events pass only KeyCode to VB6Utils.DispatchKeyEvent, without the modifier bits of
    ''' KeyData.
    ''' </summary>
    Public Shadows Event KeyDown As VB6KeyEventHandler
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e.KeyCode)
    End Sub

    Public Shadows Event KeyUp As VB6KeyEventHandler
    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e.KeyCode)
    End Sub

    Public Shadows Event KeyPress As VB6KeyPressEventHandler
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    ''' <summary>
    ''' True only for RightToLeft.Yes; Inherit reads as False.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property RightToLeft As Boolean
        Get
            Return MyBase.RightToLeft = Windows.Forms.RightToLeft.Yes
        End Get
        Set(ByVal value As Boolean)
            MyBase.RightToLeft = IIf(value, Windows.Forms.RightToLeft.Yes, Windows.Forms.RightToLeft.No)
        End Set
    End Property

    ''' <summary>
    ''' Activates the form window rather than focusing a control.
    ''' </summary>
    Public Shadows Sub SetFocus()
        MyBase.Activate()
    End Sub

    Public Shadows Event Paint As VB6EventHandler
    ''' <summary>
    ''' Decides what reaches the screen on a repaint: the first paint raises nothing, a paint caused
    ''' by RenderPicture restores nothing, and otherwise the buffer or the unstretched picture is
    ''' drawn back and, when AutoRedraw is False, Paint is raised. Lightweight controls are drawn
    ''' last in every case except the first paint.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)

        ' Returns before the lightweight controls are drawn as well.
        If FirstPaintEvent Then
            ' the first Paint event won't raise the Form_Paint event
            ' because when the form has no border it repaints itself extra time
            FirstPaintEvent = False
            Exit Sub
        ElseIf IgnorePaintEvent Then
            ' this is a request after an Invalidate triggered from within the
            ' Picture or AutoRedraw property
            IgnorePaintEvent = False
        Else
            ' The buffer is restored whenever one exists, even after AutoRedraw has been set back
            ' to False.
            If AutoRedrawGraphics IsNot Nothing Then
                ' restore the AutoRedraw graphics if any
                RenderAutoRedrawGraphics(e.Graphics)
                ' otherwise if there's a background picture, redraw it
            ElseIf Picture IsNot Nothing AndAlso Me.BackgroundImageLayout = ImageLayout.None Then
                ' The picture starts below the main menu, because the client area here includes
                ' the menu.
                e.Graphics.DrawImage(Picture, 0, VB6Utils.GetMainMenuHeight(Me))
            End If
            ' call Form_Paint only if AutoRedraw is false
            If Not AutoRedraw Then
                Try
                    ' Graphic calls from the Paint handler invalidate nothing while this is True,
                    ' which would otherwise queue another Paint right away.
                    IgnoreInvalidate = True
                    VB6Utils.DispatchEvent(Me, "Paint")
                Finally
                    IgnoreInvalidate = False
                End Try
            End If
        End If
        ' refresh lightweight controls as well
        VB6Utils.RefreshLightweightControls(Me, e.Graphics)
    End Sub

    ''' <summary>
    ''' RefreshMe repaints synchronously and InvalidateMe only schedules a repaint; both do nothing
    ''' while Paint handlers run.
    ''' </summary>
    Private Sub RefreshMe()
        If Not IgnoreInvalidate Then
            Refresh()
        End If
    End Sub

    Private Sub InvalidateMe()
        If Not IgnoreInvalidate Then
            Invalidate()
        End If
    End Sub

    Public Event Resize As VB6EventHandler
    ''' <summary>
    ''' Resize is raised only for visible forms; PerformLoad raises it explicitly once after Load.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        If Visible Then VB6Utils.DispatchEvent(Me, "Resize")
    End Sub

    ''' <summary>
    ''' Marking ClosingByCode first makes OnFormClosing report vbFormCode; WndProc marks a UI close
    ''' only from NonClosing, so this mark survives the close message.
    ''' </summary>
    Public Shadows Sub Close()
        FormCloseStatus = FormClosingStatus.ClosingByCode
        ' A form loaded but never shown has no window, and MyBase.Close would only dispose it: it
        ' gets QueryUnload and Unload here, a Cancel keeps it, and it leaves Forms.
        If Not IsHandleCreated Then
            Dim e As New FormClosingEventArgs(CloseReason.None, False)
            OnFormClosing(e)
            If e.Cancel Then Return
            If VB6Methods.Forms6 IsNot Nothing Then VB6Methods.Forms6.LoadedForms.Remove(Me)
        End If
        MyBase.Close()
    End Sub

    ''' <summary>
    ''' Walks down nested container controls to the innermost active control and raises its
    ''' Validating through the protected OnValidating; when there is no such control, or it has
    ''' CausesValidation False, nothing is validated.
    ''' </summary>
    Public Sub ValidateControls()
        ' Mono's ContainerControl.Validate validates nothing, so the active control raises its
        ' Validating, and with it Validate, here; a Cancel raises 380.
        Dim ctrl As Control = MyBase.ActiveControl
        ' Stops at the first control that is not a container or has no active control of its own.
        Do While TypeOf ctrl Is ContainerControl AndAlso CType(ctrl, ContainerControl).ActiveControl IsNot Nothing
            ctrl = CType(ctrl, ContainerControl).ActiveControl
        Loop
        Dim e As New CancelEventArgs()
        If ctrl IsNot Nothing AndAlso ctrl.CausesValidation Then GetType(Control).GetMethod("OnValidating", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ctrl, {e})
        If e.Cancel Then VB6Errors.InvalidPropertyValue(Nothing)
    End Sub

    Public Shadows Event GotFocus As VB6EventHandler
    Public Shadows Event LostFocus As VB6EventHandler
    Public Shadows Event Activate As VB6EventHandler
    ''' <summary>
    ''' Raises Activate and then GotFocus, the latter only when the form has no focusable child
    ''' controls. It returns early during initialization, while a MsgBox is up, inside another
    ''' Activate or Deactivate handler, or once after WndProc set IgnoreActivate.
    ''' </summary>
    Protected Overrides Sub OnActivated(ByVal e As EventArgs)
        MyBase.OnActivated(e)
        If Not VB6Utils.IsDesignMode Then
            If ObjectIsInitializing Then Exit Sub
            ' ignore possible pending activations that occur with MsgBox
            If VB6Methods.MsgBoxActive Then Exit Sub
            ' Checked before the one-shot flag, so a suppressed activation inside a handler does
            ' not use up IgnoreActivate.
            If IgnoreActivateAndDeactivate Then Exit Sub
            If IgnoreActivate Then
                IgnoreActivate = False
                Exit Sub
            End If
            Try
                IgnoreActivateAndDeactivate = True
                VB6Utils.DispatchEvent(Me, "Activate")
            Finally
                IgnoreActivateAndDeactivate = False
            End Try
            ' GotFocus is raised after the handler, outside the re-entrancy guard.
            If Not VB6Utils.HasFocusableChildControls(Me) Then
                VB6Utils.DispatchEvent(Me, "GotFocus")
            End If
        End If
    End Sub

    Public Shadows Event Deactivate As VB6EventHandler
    ''' <summary>
    ''' Mirror of OnActivated in reverse order: LostFocus (when there are no focusable children)
    ''' comes before Deactivate. The one-shot IgnoreDeactivate set by WndProc makes this a no-op
    ''' when the deactivation is deferred or the form is closing.
    ''' </summary>
    Protected Overrides Sub OnDeactivate(ByVal e As EventArgs)
        MyBase.OnDeactivate(e)
        If Not VB6Utils.IsDesignMode Then
            ' ignore any deactivation that is the logical consequence of a MsgBox
            If VB6Methods.MsgBoxActive Then Exit Sub
            If IgnoreActivateAndDeactivate Then Exit Sub
            If IgnoreDeactivate Then
                IgnoreDeactivate = False
                Exit Sub
            End If
            If Not VB6Utils.HasFocusableChildControls(Me) Then
                VB6Utils.DispatchEvent(Me, "LostFocus")
            End If
            Try
                IgnoreActivateAndDeactivate = True
                VB6Utils.DispatchEvent(Me, "Deactivate")
            Finally
                IgnoreActivateAndDeactivate = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shows the form modelessly, or modally when modal is nonzero. A form closed earlier is
    ''' rebuilt first, an MDI child makes sure the MDI form is showing, and a top-level form shown
    ''' when no message loop runs starts one with Application.Run, so that call returns only after
    ''' the form closes.
    ''' </summary>
    Public Overloads Sub Show(Optional ByVal modal As Integer = 0, Optional ByVal owner As Form = Nothing)
        ' nothing happens if the form is already visible
        If Visible Then Exit Sub
        ' Rebuilding is needed because closing disposes the previous controls; HasBeenLoaded is
        ' cleared so that PerformLoad runs the Load sequence again.
        If HasBeenClosed Then
            ' if the form was previously closed unload it 
            HasBeenClosed = False
            HasBeenLoaded = False
            ' clean up all the existing controls
            Controls.Clear()
            ' reload the form's components
            InitializeComponents()
        End If

        ' if it is an MDI form, make sure that the MdiForm is loaded
        If IsMdiChild AndAlso Not VB6MdiForm.Instance.Visible Then
            ' After the MDI form is shown, a maximize deferred during initialization can take
            ' effect.
            VB6MdiForm.Instance.Show(0, Nothing)
            ' apply the WindowState here if it was deferred earlier
            If isWindowStatePending Then
                isWindowStatePending = False
                WindowState = m_WindowState
            End If
        End If
        ' Ownership is removed again by OnFormClosed.
        If owner IsNot Nothing Then owner.AddOwnedForm(Me)
        ' RunningLoops also counts loops that the existing comment says Mono reports as not
        ' running, so a second top-level Show inside a running loop does not start a nested
        ' Application.Run.
        If Not Application.MessageLoop AndAlso RunningLoops = 0 AndAlso Not IsMdiChild Then
            RunningLoops += 1
            Try
                Application.Run(Me)
            Finally
                RunningLoops -= 1
            End Try
        ElseIf modal = 0 OrElse Me.Modal Then
            ' A modal request for a form already showing modally is downgraded to a plain Show.
            MyBase.Show()
        Else
            MyBase.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' The message loops that the library runs: the start-up form's, or one that Show started.
    ''' Mono leaves Application.MessageLoop False after a dialog although the loop still runs.
    ''' </summary>
    Friend Shared RunningLoops As Integer

    ''' <summary>
    ''' Leaves the owner before the base handler runs, then sets HasBeenClosed so that the next Show
    ''' rebuilds the form.
    ''' </summary>
    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        If Owner IsNot Nothing Then Owner.RemoveOwnedForm(Me)
        MyBase.OnFormClosed(e)
        HasBeenClosed = True
    End Sub

    Public Shadows Event Load As VB6EventHandler
    ''' <summary>
    ''' The base Load handlers run before the VB6 Load sequence in PerformLoad.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        PerformLoad()
    End Sub

    ''' <summary>
    ''' Runs the VB6 load sequence once per load at run time: fit an MDI child into the MDI client,
    ''' centre the form, set up the menu and border, refresh background images, join Forms6, raise
    ''' Load, refresh data controls, raise Resize, and auto-show an MDI child. HasBeenLoaded guards
    ''' against a second run until Show clears it after a close.
    ''' </summary>
    Friend Sub PerformLoad()
        If Not VB6Utils.IsDesignMode Then
            If HasBeenLoaded Then Exit Sub
            HasBeenLoaded = True

            ' if Left, Top or Width and Height extend beyond the MDI form's ClientRectangle, adjust dimensions
            ' (NOTE: we must do this here, in the Load event, because the MdiClient isn't initialized before)
            If IsMdiChild AndAlso WindowState = VBRUN.FormWindowStateConstants.vbNormal Then
                Dim rect As Rectangle = VB6MdiForm.Instance.ClientRectangle
                Dim formLocation As Point = Me.Location
                ' The form is shrunk to fit with a 4-pixel margin: with an 800x600 client, a
                ' 900x500 form at (100, 50) becomes 696x446.
                If Bounds.Right > rect.Width - 4 OrElse Bounds.Height > rect.Height - 4 Then
                    Try
                        ' Math.Min may leave a negative or too-small size, so a failing assignment
                        ' is ignored and the form keeps its size.
                        Me.Size = New Size(Math.Min(Size.Width, rect.Width) - formLocation.X - 4, Math.Min(Size.Height, rect.Height) - formLocation.Y - 4)
                    Catch
                        ' this is necessary because in VB you can have impossible positions
                    End Try
                End If
            End If
            ' if the center must be computed...
            If StartPosition = FormStartPosition.CenterScreen Then
                ' The form is centred on the primary screen: an 800x600 form on a 1920x1080 screen
                ' goes to (560, 240).
                Dim parentRect As Rectangle = Screen.PrimaryScreen.Bounds
                Location = New Point((parentRect.Width - Size.Width) \ 2, (parentRect.Height - Size.Height) \ 2)
            ElseIf StartPosition = FormStartPosition.CenterParent AndAlso Owner IsNot Nothing Then
                Dim parentRect As Rectangle = Owner.Bounds
                ' CenterParent is computed against the owner's bounds only when an owner exists;
                ' without one the base start position is left as it is.
                Location = New Point(parentRect.Left + (parentRect.Width - Size.Width) \ 2, parentRect.Top + (parentRect.Height - Size.Height) \ 2)
            End If

            ' check that the MainMenuStrip is properly initialized at load time
            Dim vb6MenuStrip As VB6MainMenu = TryCast(Me.MainMenuStrip, VB6MainMenu)
            ' The menu strip's visibility is refreshed once the menu items exist.
            If Not VB6Utils.IsDesignMode AndAlso vb6MenuStrip IsNot Nothing Then
                vb6MenuStrip.UpdateVisible()
            End If

            ' ensure that the form border is correctly set
            UpdateFormBorder(BorderStyle)

            ' if some VB6Images are used as background pictures, make them visible by reassigning their picture
            For Each ctrl As Object In Controls6
                Dim imageCtrl As VB6Image = TryCast(ctrl, VB6Image)
                ' Reassigning the same picture runs the VB6Image setter again so that images used
                ' as backgrounds become visible.
                If imageCtrl IsNot Nothing Then imageCtrl.Picture = imageCtrl.Picture
            Next

            ' this line of code was NOT inserted in the ctor to avoid spurious Activate and Deactivate events
            If VB6Methods.Forms6 IsNot Nothing AndAlso Not VB6Methods.Forms6.LoadedForms.Contains(Me) Then
                ' The form joins Forms6 before Load is raised, so the Load handler can already
                ' find it there.
                VB6Methods.Forms6.LoadedForms.Add(Me)
            End If
            ' call the Form_Load sub
            VB6Utils.DispatchEvent(Me, "Load")
            ' make sure that Data controls are refreshed properly, if required
            For Each ctrl As Object In Controls6
                ' Data controls flagged while Load ran are refreshed once it returns.
                Dim dataControl As VB6DataControlBase = TryCast(ctrl, VB6DataControlBase)
                If dataControl IsNot Nothing AndAlso dataControl.RefreshPending Then
                    dataControl.Refresh()
                End If
            Next

            ' call the Form_Resize event *before* entering the Form_Activate event 
            VB6Utils.DispatchEvent(Me, "Resize")
            ' Visual Basic automatically show child MDI forms after Form_Load returns
            If IsMdiChild AndAlso VB6MdiForm.Instance.AutoShowChildren Then Show(0, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Applies a window state deferred during initialization as soon as visibility changes, and
    ''' removes a hidden form from Forms6.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If VB6Utils.IsDesignMode Then Exit Sub

        ' apply a window state that was deferred during initialization
        If isWindowStatePending Then
            isWindowStatePending = False
            WindowState = m_WindowState
        End If

        ' force removing the form if hidden
        ' (done here to prevent doing it twice in case of MDI child forms)
        If Not Visible AndAlso VB6Methods.Forms6 IsNot Nothing AndAlso VB6Methods.Forms6.LoadedForms.Contains(Me) Then
            ' Hiding a form takes it out of Forms6; PerformLoad adds it back on its next load.
            VB6Methods.Forms6.LoadedForms.Remove(Me)
        End If
    End Sub

    Public Shadows Event QueryUnload As VB6QueryUnloadEventHandler
    Public Shadows Event Unload As VB6ByrefShortEventHandler
    ''' <summary>
    ''' Maps the .NET close reason to a VB6 unload mode, runs the .NET FormClosing handlers, then
    ''' raises QueryUnload and, if it did not cancel, Unload. Either handler cancels by setting its
    ''' first argument to a nonzero value: a QueryUnload Cancel of 1 skips Unload and keeps the form
    ''' open. The VB6 events can add a cancel but never clear one set by .NET handlers.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        ' makes us safe wrt recursive references
        If FormIsUnloading Then Exit Sub
        ' Set before any handler runs, so that a Close or Unload called from inside QueryUnload or
        ' Unload returns immediately.
        FormIsUnloading = True
        ' different sub-value and event order depending if form is unloaded by code
        Dim unloadMode As VBRUN.QueryUnloadConstants
        ' The close reason supplies the default mode; a close started by Close is overridden to
        ' vbFormCode after this Select.
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                unloadMode = VBRUN.QueryUnloadConstants.vbFormControlMenu
            Case CloseReason.TaskManagerClosing
                unloadMode = VBRUN.QueryUnloadConstants.vbAppTaskManager
            Case CloseReason.MdiFormClosing
                unloadMode = VBRUN.QueryUnloadConstants.vbFormMDIForm
            Case CloseReason.WindowsShutDown
                unloadMode = VBRUN.QueryUnloadConstants.vbAppWindows
            Case CloseReason.FormOwnerClosing
                unloadMode = VBRUN.QueryUnloadConstants.vbFormOwner
            Case CloseReason.ApplicationExitCall
                ' at design time, this value is returned for UserClosing 
                ' whereas at runtime it is used when the form is closed via Application.Exit
                unloadMode = VBRUN.QueryUnloadConstants.vbFormControlMenu
                ' Stays True only until the Finally below, so code reached from the QueryUnload
                ' and Unload handlers can tell an application exit.
                ApplicationIsExiting = True
            Case CloseReason.None
                unloadMode = VBRUN.QueryUnloadConstants.vbFormCode
        End Select
        ' adjust the unload mode if the form was closed via a Close method
        If FormCloseStatus = FormClosingStatus.ClosingByCode Then unloadMode = VBRUN.QueryUnloadConstants.vbFormCode
        ' Reset before the handlers run, so a later close starts from NonClosing even if this one
        ' is cancelled.
        FormCloseStatus = FormClosingStatus.NonClosing
        Try
            MyBase.OnFormClosing(e)
            Dim cancelUnload As Short
            Dim args() As Object
            cancelUnload = 0
            ' The arguments travel in an array so that handlers can write the cancel value back,
            ' which is read again from the same slot.
            args = New Object() {cancelUnload, CShort(unloadMode)}
            VB6Utils.DispatchEvent(CType(Me, VB6Form), "QueryUnload", args)
            cancelUnload = CShort(args(0))
            ' Short compared with False: Unload runs only when the QueryUnload handler left the
            ' value at zero.
            If cancelUnload = False Then
                args = New Object() {cancelUnload}
                VB6Utils.DispatchEvent(CType(Me, VB6Form), "Unload", args)
                cancelUnload = CShort(args(0))
            End If
            ' Any nonzero value from either handler cancels the close.
            If cancelUnload Then e.Cancel = True
        Finally
            ' Both flags are cleared even when a handler throws.
            FormIsUnloading = False
            ApplicationIsExiting = False
        End Try
    End Sub

    ''' <summary>
    ''' Notifies VB6HiddenStartupForm after the base Closed handlers run.
    ''' </summary>
    Protected Overrides Sub OnClosed(ByVal e As EventArgs)
        MyBase.OnClosed(e)
        VB6HiddenStartupForm.NotifyFormClosed(Me)
    End Sub

    ''' <summary>
    ''' Reading Handle creates the window if it does not exist yet.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd As Integer
        Get
            Return Handle.ToInt32()
        End Get
    End Property

    ''' <summary>
    ''' Caption is Text, so setting it also re-applies the border through the Text setter.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Caption As String
        Get
            Return Text
        End Get
        Set(ByVal value As String)
            Text = value
        End Set
    End Property

    <Browsable(False)>
    <Obsolete("The ClipControls property isn't supported. Writing a True value to this property throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.ClipControls)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property ClipControls As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then VB6Errors.UnsupportedMember(Me, "The ClipControls property isn't supported. Writing a True value to this property throws an exception.")
        End Set
    End Property

    ''' <summary>
    ''' Reading always gives Blackness; the value that graphic methods actually use is the private
    ''' m_DrawMode.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.DrawMode)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <Obsolete("DrawMode property isn't supported and always returns 1-Blackness. Assigning any value other than 1 throws an exception.")>
    Public Overloads Property DrawMode As VBRUN.DrawModeConstants
        Get
            Return VBRUN.DrawModeConstants.vbBlackness
        End Get
        Set(ByVal value As VBRUN.DrawModeConstants)
            If value <> VBRUN.DrawModeConstants.vbBlackness Then VB6Errors.UnsupportedMember(Me, "DrawMode property isn't supported and always returns 1-Blackness. Assigning any value other than 1 throws an exception.")
        End Set
    End Property

    ''' <summary>
    ''' Always False; hDC below hands out a device context on request instead.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.HasDC)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <Obsolete("The HasDC property isn't supported and always returns False.")>
    Public ReadOnly Property HasDC As Boolean
        Get
            Return False ' always return False
        End Get
    End Property

    ''' <summary>
    ''' The first read takes a device context from AllocateGraphics and keeps it until ReleaseHdc;
    ''' later reads return the same handle, and drawing methods hand it back briefly when they need
    ''' the surface.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.hDC)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property hDC As Integer
        Get
            If m_hDC = 0 Then
                m_hDCGraphics = AllocateGraphics(Nothing)
                m_hDC = m_hDCGraphics.GetHdc().ToInt32()
            End If
            Return m_hDC
        End Get
    End Property

    ''' <summary>
    ''' Returns the device context and then the Graphics through ReleaseGraphics, so with AutoRedraw
    ''' the form is invalidated and otherwise the Graphics is disposed; nothing happens when no
    ''' handle is held.
    ''' </summary>
    Public Sub ReleaseHdc()
        If m_hDC Then
            m_hDCGraphics.ReleaseHdc(New IntPtr(m_hDC))
            ReleaseGraphics(m_hDCGraphics)
            m_hDC = 0
        End If
    End Sub

    <DefaultValue(0)>
    <Category("Help")>
    <Localizable(True)>
    Public Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property

    ''' <summary>
    ''' WhatsThisButton and WhatsThisHelp stay consistent: showing the button turns the help on, and
    ''' turning the help off hides the button. Neither setter triggers the other a second time, so
    ''' there is no loop.
    ''' </summary>
    <DefaultValue(False)>
    <Category("Help")>
    <Localizable(True)>
    Public Overloads Property WhatsThisButton As Boolean
        Get
            Return MyBase.HelpButton
        End Get
        Set(ByVal value As Boolean)
            MyBase.HelpButton = value
            If value AndAlso Not WhatsThisHelp Then WhatsThisHelp = True
        End Set
    End Property

    <DefaultValue(False)>
    <Category("Help")>
    <Localizable(True)>
    Public Property WhatsThisHelp As Boolean
        Get
            Return m_WhatsThisHelp
        End Get
        Set(ByVal value As Boolean)
            m_WhatsThisHelp = value
            If Not value AndAlso WhatsThisButton Then WhatsThisButton = False
        End Set
    End Property

    ''' <summary>
    ''' Base help handling runs only when VB6Utils.ShowHelp returns False.
    ''' </summary>
    Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
        If Not VB6Utils.ShowHelp(Me, App6.HelpFile, Handle, HelpContextID, 0) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Public Sub WhatsThisMode()
        APIWrappers.WhatsThisMode(Handle)
    End Sub

    Public Shadows Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Shadows Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Shadows Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Shadows Event OLESetData As VB6OLESetDataEventHandler

    ''' <summary>
    ''' Any mode other than vbOLEDropNone makes the form accept drops.
    ''' </summary>
    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0")>
    <Localizable(True)>
    <Category("Behavior")>
    Public Shadows Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            AllowDrop = value <> VBRUN.OLEDropConstants.vbOLEDropNone
        End Set
    End Property

    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    ''' <summary>
    ''' The drag overrides run the base handler and then raise OLEDragOver with the matching state,
    ''' or OLEDragDrop on a drop.
    ''' </summary>
    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        MyBase.OnDragEnter(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        MyBase.OnDragOver(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
    End Sub

    ''' <summary>
    ''' DragLeave carries no data or position, so the VB6 handler receives empty drag arguments with
    ''' every effect allowed.
    ''' </summary>
    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
        ' create a dummy argument
        Dim e2 As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        VB6Utils.DispatchOLEDragOverEvent(Me, e2, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
        MyBase.OnDragDrop(e)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    ''' <summary>
    ''' DragDrop and DragOver are declared but no code here raises them; OLE drag and drop uses the
    ''' OLE events instead.
    ''' </summary>
    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.DragDrop)>
    <Obsolete("DragDrop event isn't supported.")>
    Public Shadows Event DragDrop As VB6DragDropEventHandler

    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.DragOver)>
    <Obsolete("DragOver event isn't supported.")>
    Public Shadows Event DragOver As VB6DragOverEventHandler

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.LinkMode)>
    <Obsolete("The LinkMode property isn't supported. Assigning a non-zero value to this property throws an exception")>
    Public Overloads Property LinkMode As Short
        Get
            Return 0
        End Get
        Set(ByVal value As Short)
            If value <> 0 Then VB6Errors.UnsupportedMember(Me, "The LinkMode property isn't supported. Assigning a non-zero value to this property throws an exception")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.LinkTopic)>
    <Obsolete("The LinkTopic property isn't supported. Assigning a non-empty value to this property throws an exception")>
    Public Overloads Property LinkTopic As String
        Get
            Return ""
        End Get
        Set(ByVal value As String)
            If Not String.IsNullOrEmpty(value) Then VB6Errors.UnsupportedMember(Me, "The LinkTopic property isn't supported. Assigning a non-empty value to this property throws an exception")
        End Set
    End Property

    ''' <summary>
    ''' The Link events are declared so that code written for VB6 still compiles; no code here
    ''' raises them.
    ''' </summary>
    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.LinkClose)>
    <Obsolete("The LinkClose event isn't supported.")>
    Public Shadows Event LinkClose As VB6EventHandler
    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.LinkError)>
    <Obsolete("The LinkError event isn't supported.")>
    Public Shadows Event LinkError As VB6ByrefShortEventHandler
    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.LinkNotify)>
    <Obsolete("The LinkNotify event isn't supported.")>
    Public Shadows Event LinkNotify As VB6EventHandler
    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.LinkOpen)>
    <Obsolete("The LinkOpen event isn't supported.")>
    Public Shadows Event LinkOpen As VB6ByrefShortEventHandler
    <VB6Annotation(WarningID:=VB6WarningID.LinkExecuteEvent)>
    <Obsolete("The LinkExecute event isn't supported")>
    Public Shadows Event LinkExecute As VB6LinkExecuteEventHandler

End Class
